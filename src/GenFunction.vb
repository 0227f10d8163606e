Imports System.IO
Imports System.Web.Configuration
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction
        ''' <summary>
        ''' Registers the script with the page's ScriptManager, on a full load and on an async
        ''' postback alike, each call under its own key. With waitForReady the script runs once the
        ''' page is ready, otherwise at once.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal waitForReady As Boolean)
            If waitForReady Then script = "$(function(){" & script & "});"
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ''' <summary>
        ''' Appends a dated line to the log file of the setting "LogFile" in Web.config.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            File.AppendAllText(WebConfigurationManager.AppSettings("LogFile"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " | " &
                               ex.ToString().Replace(Environment.NewLine, " ") & " | " & detail1 & " | " & detail2 & Environment.NewLine)
        End Sub
    End Class
End Namespace
