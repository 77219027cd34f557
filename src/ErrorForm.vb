Imports System.Web
Imports System.Web.UI

''' <summary>
''' The page that others send a user to on an error, such as an expired session. It shows the
''' Message of the query string, HTML-encoded, and nothing more.
''' </summary>
Public Class ErrorForm
    Inherits Page

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.Write(HttpUtility.HtmlEncode(Request.QueryString("Message")))
    End Sub
End Class
