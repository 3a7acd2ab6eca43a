' Stand-in for the bank's sign-in service: signs in the user that the request names, then opens the page.
' SignIn.aspx?userId=U1001&orgElementId=ORG01
Public Class SignIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Pelravia.Bank.SessionHelper.User = New Pelravia.Bank.User With {.UserId = context.Request("userId"), .OrgElementId = context.Request("orgElementId")}
        context.Response.Redirect("TransactionReceipt.aspx")
    End Sub

End Class
