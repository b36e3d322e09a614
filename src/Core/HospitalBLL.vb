Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class HospitalBLL
        ''' <summary>The hospital settings.</summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim _list As New List(Of HospitalDto)
            ' Every row of the hospital table becomes one settings object, in the order the query
            ' returns them; the page takes the first.
            For Each _row As DataRow In GetTable("SELECT ho_decimal, hon_inventorydecimal FROM hospital").Rows
                ' Both columns are converted to Decimal on assignment.
                _list.Add(New HospitalDto With {.HospitalDecimal = _row("ho_decimal"), .Hon_Inventorydecimal = _row("hon_inventorydecimal")})
            Next
            Return _list
        End Function
    End Class
End Namespace
