Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web.Hosting
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Common page helpers: the sign-in check, client scripts, dates and the error log.</summary>
    Public Class GenFunction
        ''' <summary>Sends a user who is not signed in to the sign-in page, with the page to return to.</summary>
        Public Sub CheckSession()
            Dim _context As HttpContext = HttpContext.Current
            If _context.Session("UserCode") Is Nothing Then
                _context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(_context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Runs the script in the browser after the full or partial postback; a deferred script runs after the others.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal deferred As Boolean)
            If deferred Then script = "setTimeout(function () { " & script & " }, 0);"
            ScriptManager.RegisterStartupScript(page, page.GetType(), "RunScript" & Guid.NewGuid().ToString("N"), script, True)
        End Sub

        Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
            Return value.ToString(format, CultureInfo.InvariantCulture)
        End Function

        Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function

        ''' <summary>Appends the message and the exception to the log file named by web.config's LogFile setting.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
            Dim _path As String = HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
            File.AppendAllText(_path, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace
