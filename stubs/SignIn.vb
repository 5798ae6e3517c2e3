Imports System.Web
Imports System.Web.SessionState

'Stand-in for the program's sign-in, which is not part of this project. It signs in whoever asks:
'UserCode, UserName, HoCode, OuCode and CnCode come from the query string into the session,
'then the browser goes back to ReturnUrl.
Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        If "" & context.Request.QueryString("UserCode") = "" Then
            context.Response.Write("Sign-in stand-in: give UserCode, UserName, HoCode, OuCode and CnCode in this address's query string.")
            Return
        End If
        For Each key As String In {"UserCode", "UserName", "HoCode", "OuCode", "CnCode"}
            context.Session(key) = context.Request.QueryString(key)
        Next
        context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/Collection/BillAutomation.aspx"), False)
    End Sub

End Class
