' Stands in for the outside Vista.Common logger: only the member that visProcessTask calls.

Namespace Vista.Common
    Public Class Config
        ''' <summary>
        ''' Writes one line with the time, appName and msg to the console.
        ''' </summary>
        Public Shared Sub LogMessage(appName As String, msg As String, ex As Exception)
            Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}", Now, appName, msg)
        End Sub
    End Class
End Namespace
