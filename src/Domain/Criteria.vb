Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>Filter handed to a BLL's Retrieve; the hospital settings need none.</summary>
    Public Class Criteria
    End Class
End Namespace
