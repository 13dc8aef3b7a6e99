Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction
        ' Appends a dated line to App_Data/Log.txt of the site.
        Public Sub AddToLogFile(message As String, ex As Exception, userCode As String, formName As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "Log.txt"),
                String.Join(" | ", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), message, ex, userCode, formName) & Environment.NewLine)
        End Sub

        ' Has the browser run the script when the response arrives. ScriptManager does so
        ' after full and UpdatePanel postbacks alike, so the flag changes nothing.
        Public Sub RunScript(page As Page, script As String, isAsyncPostBack As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        End Sub
    End Class
End Namespace
