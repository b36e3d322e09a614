Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>A damage entry's lines, as the page hands them to the BLL.</summary>
    Public Class DamageMedicineDto
        Public Property DamageMedicne As New List(Of DamageMedicineItemList)
    End Class
End Namespace
