Imports System.IO
Imports System.Web

Namespace Cylaza.Sysatro.CAS.Domain
    Public Class GenFunction
        ''' <summary>
        ''' Appends a dated line with the message, the exception's message and the two further
        ''' strings to App_Data/ErrorLog.txt under the web root.
        ''' </summary>
        Public Sub AddToLogFile(message As String, ex As Exception, info1 As String, info2 As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "ErrorLog.txt"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & " | " & ex.Message & " " & info1 & " " & info2 & Environment.NewLine)
        End Sub
    End Class
End Namespace
