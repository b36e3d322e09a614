Namespace Cylaza.Mediware.CAS.Core
    Public Class PharmacyStoreBLL
        ''' <summary>1 where the outlet's monthly process of that type exists for the month of checkDate, else 0.</summary>
        Public Function CheckMonthlyProcessExists(ByVal outletCode As String, ByVal checkDate As Date, ByVal type As String) As Integer
            Dim _dt As DataTable = GetTable("SELECT count(*) FROM monthly_process WHERE ou_code = @p0 AND mp_type = @p1" &
                " AND date_trunc('month', mp_month) = date_trunc('month', @p2::date)", outletCode, type, checkDate.Date)
            Return If(Convert.ToInt32(_dt.Rows(0)(0)) > 0, 1, 0)
        End Function
    End Class
End Namespace
