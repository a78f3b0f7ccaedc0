''' <summary>
''' Exception raised when a database list query fails, carrying only a message.
''' </summary>
Public Class ConnectionException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
