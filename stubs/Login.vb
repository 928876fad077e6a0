' Stand-in for the hospital system's sign-in page, mapped at ~/Login.aspx in web.config:
' it signs the browser in at once as a stand-in user and sends it back to ReturnUrl.
Public Class Login
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Session("UserID") = "standin"
        context.Response.Redirect(If(context.Request("ReturnUrl"), "~/EMR/BilledMedicine.aspx"))
    End Sub
End Class
