Friend Module TestDatabase
    ''' <summary>
    ''' A new temporary SQLite file, with the tables of src/Schema.sql unless withSchema is False.
    ''' </summary>
    Function Create(Optional withSchema As Boolean = True) As Vista.Data.ConnectionInfo
        Dim info = New Vista.Data.ConnectionInfo("Data Source=" & IO.Path.GetTempFileName())
        If withSchema Then
            Execute(info, IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "Schema.sql")))
        End If
        Return info
    End Function

    ''' <summary>
    ''' Runs sql with values bound to @p0, @p1, ...; Nothing is bound as NULL.
    ''' </summary>
    Sub Execute(info As Vista.Data.ConnectionInfo, sql As String, ParamArray values As Object())
        Using connection = New SqliteConnection(info.ConnectionString)
            connection.Open()
            Using command = connection.CreateCommand()
                command.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next i
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module

''' <summary>
''' The least a task needs to inherit ProcessTaskMonthEnd.
''' </summary>
Friend Class MonthEndTask
    Inherits ProcessTaskMonthEnd

    Public Overrides ReadOnly Property LastExecMsg() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides Function Execute() As Boolean
        Return True
    End Function
End Class
