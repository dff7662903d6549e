Imports System.IO
Imports System.Web

Namespace Cylaza.Sysatro.CAS
    Public Class GenFunction
        ' Appends the time, the message and the exception to Log/ErrorLog.txt under the site.
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userName As String, ByVal formName As String)
            Dim logFolder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "Log")
            Directory.CreateDirectory(logFolder)
            File.AppendAllText(Path.Combine(logFolder, "ErrorLog.txt"),
                Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " " & userName & " " & formName & vbCrLf & ex.ToString() & vbCrLf)
        End Sub
    End Class
End Namespace
