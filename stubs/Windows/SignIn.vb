' Stand-in for the sign-in page of the larger program (a sign-in service is not rebuilt here): it
' puts the user that the query string names into the session and sends the browser back.
Public Class SignInHandler
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim query As Specialized.NameValueCollection = context.Request.QueryString
        For Each name As String In {"UserID", "FirstName", "Surname", "PassiveNode"}
            context.Session(name) = query(name)
        Next
        context.Response.Redirect(query("ReturnUrl"))
    End Sub
End Class
