Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>The hospital settings row.</summary>
    Public Class HospitalDto
        ''' <summary>
        ''' Places for amounts; 0 means the page uses 2.
        ''' </summary>
        Public Property HospitalDecimal As Decimal
        ''' <summary>
        ''' Places for rates and MRP; 0 means the page uses 3.
        ''' </summary>
        Public Property Hon_Inventorydecimal As Decimal
    End Class
End Namespace
