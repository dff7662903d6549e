' Stand-in for the hospital system's sign-in, which this project does not have.
' Served at /SignIn.aspx: it stores hocode, UserName and CounterName from its query string
' in the session, where the diet pending report reads them.
Imports System.Web

Public Class SignInStub
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        For Each key As String In New String() {"hocode", "UserName", "CounterName"}
            context.Session(key) = context.Request.QueryString(key)
        Next
        context.Response.Write(HttpUtility.HtmlEncode("Signed in as " & context.Session("UserName") &
            " at counter " & context.Session("CounterName") & " of hospital " & context.Session("hocode") & "."))
    End Sub
End Class
