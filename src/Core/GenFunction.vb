Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core

    'Helpers the program's pages share
    Public Class GenFunction

        'Sends a request with no signed-in user to the sign-in page, with its way back
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If "" & context.Session("UserCode") = "" Then
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        'Appends a dated line, with the exception's detail when given, to the site's log file
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal pageName As String)
            Dim line As String = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & userCode & " " & pageName & " " & message
            If ex IsNot Nothing Then line &= Environment.NewLine & ex.ToString()
            File.AppendAllText(HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile")), line & Environment.NewLine)
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTag As Boolean)
            If addScriptTag Then
                script = "$(document).ready(function() {   " & script & "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), script, True)
        End Sub

        'Parses text in exactly the given format and says whether it could
        Public Function ConvertToDate(ByVal text As String, ByRef value As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function

    End Class

End Namespace
