Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Stand-in for the sign-in of the larger program, which is not part of this project.
''' /SignIn.ashx?UserCode=U&amp;ReturnUrl=... puts U into Session("UserCode") and redirects to ReturnUrl.
''' It checks no password.
''' </summary>
Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Session("UserCode") = context.Request.QueryString("UserCode")
        context.Response.Redirect(context.Request.QueryString("ReturnUrl"))
    End Sub
End Class
