' Stand-in for the hospital system's sign-in, which is not rebuilt here: pick a user and outlets, and the session
' gets the values that the pages read; then back to the page that asked. It checks no password.
Imports System.Web.SessionState
Imports Cylaza.Mediware.CAS.Core

''' <summary>
''' On a POST whose user, outlet and pharmacy outlet codes all resolve to names, it fills the
''' session values the pages read and redirects to ReturnUrl; otherwise it writes a form listing
''' those codes from the database.
''' </summary>
Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim _request As HttpRequest = context.Request, _session As HttpSessionState = context.Session
        Dim _returnUrl As String = If(_request("ReturnUrl"), "/Indent/DamageMedicine.aspx")
        If _request.HttpMethod = "POST" Then
            Dim _row As DataRow = GetTable("SELECT (SELECT usc_name FROM users WHERE us_code = @p0), (SELECT ou_name FROM outlet WHERE ou_code = @p1)," &
                " (SELECT ou_name FROM outlet WHERE ou_code = @p2), (SELECT ho_code FROM hospital LIMIT 1)",
                _request.Form("User"), _request.Form("Outlet"), _request.Form("PharmacyOutlet")).Rows(0)
            If Not IsDBNull(_row(0)) AndAlso Not IsDBNull(_row(1)) AndAlso Not IsDBNull(_row(2)) Then
                _session("UserCode") = _request.Form("User")
                _session("UserName") = _row(0)
                _session("IndentOutletCode") = _request.Form("Outlet")
                _session("IndentOutletName") = _row(1)
                _session("PHCode") = _request.Form("PharmacyOutlet")
                _session("PHOUTLET") = _row(2)
                _session("HoCode") = _row(3)
                context.Response.Redirect(_returnUrl)
            End If
        End If
        Dim _html As New Text.StringBuilder("<html><head><title>Sign in</title></head><body><form method='post'>")
        _html.Append("<input type='hidden' name='ReturnUrl' value='" & HttpUtility.HtmlAttributeEncode(_returnUrl) & "'/>")
        For Each _field In {"User|SELECT us_code, usc_name FROM users ORDER BY us_code", "Outlet|SELECT ou_code, ou_name FROM outlet ORDER BY ou_code",
                            "PharmacyOutlet|SELECT ou_code, ou_name FROM outlet ORDER BY ou_code"}
            _html.Append("<p>" & _field.Split("|")(0) & " <select name='" & _field.Split("|")(0) & "'>")
            For Each _option As DataRow In GetTable(_field.Split("|")(1)).Rows
                _html.Append("<option value='" & _option(0) & "'>" & HttpUtility.HtmlEncode(_option(1)) & "</option>")
            Next
            _html.Append("</select></p>")
        Next
        context.Response.Write(_html.Append("<input type='submit' value='Sign in'/></form></body></html>").ToString())
    End Sub
End Class
