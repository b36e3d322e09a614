Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>One line of a damage entry: the batch and the damaged quantity.</summary>
    Public Class DamageMedicineItemList
        Public Property Itcode As String
        Public Property Doctype As String
        Public Property Docno As String
        ''' <summary>
        ''' Key of the item_stock row; saving takes PhyQty from that row.
        ''' </summary>
        Public Property ItcSlno As Integer
        Public Property Breakable As String
        Public Property BreakQty As Decimal
        Public Property MrpType As String
        ''' <summary>
        ''' Damaged quantity, stored as the line's qty.
        ''' </summary>
        Public Property PhyQty As Decimal
        ''' <summary>
        ''' The page sets this and ItnPack to 1 when the row's value is blank.
        ''' </summary>
        Public Property ItnStrip As Integer
        Public Property ItnPack As Integer
        Public Property QOH As Decimal
        Public Property QOHLoose As Decimal
        Public Property ItnMrp As Decimal
        Public Property McCode As String
        Public Property TxCode As String
        Public Property ItcBatchNo As String
        ''' <summary>
        ''' Line amount; the page sums these for the entry's total.
        ''' </summary>
        Public Property ItAmount As Decimal
    End Class
End Namespace
