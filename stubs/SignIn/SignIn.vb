' Stand-in for the product's sign-in, which is not in this repository: it copies each query-string
' value into the session under the same name, as the real sign-in would put the user's values there,
' and sends the user on to the reset page. It checks no credentials.
Namespace SignIn

    Public Class SignInHandler
        Implements IHttpHandler, IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
            For Each key As String In context.Request.QueryString.AllKeys
                context.Session(key) = context.Request.QueryString(key)
            Next
            context.Response.Redirect("/logins/resetpassword.aspx")
        End Sub
    End Class

End Namespace
