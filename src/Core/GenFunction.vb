Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Helpers shared by the pages: the error log and scripts sent to the browser.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Appends a line with the time, the message, the exception and the two notes to
        ''' App_Data/ErrorLog.txt of the site.
        ''' </summary>
        Public Sub AddToLogFile(ByVal sMessage As String, ByVal ex As Exception, ByVal sNote1 As String, ByVal sNote2 As String)
            Dim sFolder As String = HostingEnvironment.MapPath("~/App_Data")
            Directory.CreateDirectory(sFolder)
            File.AppendAllText(Path.Combine(sFolder, "ErrorLog.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & sMessage & " " & sNote1 & " " & sNote2 & " " & ex.ToString().Replace(Environment.NewLine, " ") & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Registers a script with the page's ScriptManager, so that it runs in the browser after
        ''' a full or an async postback: at startup, or where the form begins.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal sScript As String, ByVal bStartup As Boolean)
            sScript = sScript.TrimEnd() & If(sScript.TrimEnd().EndsWith(";"), "", ";")
            If bStartup Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), sScript, True)
            Else
                ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), sScript, True)
            End If
        End Sub

    End Class
End Namespace
