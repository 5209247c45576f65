Namespace Cylaza.Sysatro.CAS.Domain

    '**********************************************
    'Class name 	: GenFunction
    'Purpose      	: Functions shared by the pages: client scripts and the error log.
    '***********************************************
    Public Class GenFunction

        ' Registers the script as the page's own RunScript does.
        Public Sub RunScript(ByVal page As Page, ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
            If addScriptTag Then
                Script = "$(document).ready(function() {   " + Script + "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
        End Sub

        ' Appends the message and the exception to the log file named by the "LogFile" setting
        ' (relative to the site's folder, or absolute).
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            File.AppendAllText(Path.Combine(HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("LogFile")),
                               Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString & Environment.NewLine)
        End Sub

    End Class

End Namespace
