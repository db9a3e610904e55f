' Stand-in for the hospital system's sign-in, which this project does not hold. It puts the outlet
' given as /SignIn.ashx?OutletCode=W1 into the session, as the sign-in does, and opens the page.
Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Session("OutletCode") = context.Request("OutletCode")
        context.Response.Redirect("~/NS/RelieveRequestList.aspx")
    End Sub
End Class
