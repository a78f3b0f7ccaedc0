' Stands in for the outside Vista.Data database layer, which runs on SQL Server: only the members
' that visProcessTask calls. The SQL goes to SQLite through Microsoft.Data.Sqlite.

Namespace Vista.Data
    Public Class ConnectionInfo
        Public ReadOnly ConnectionString As String

        ''' <summary>
        ''' A SQLite connection string, such as "Data Source=circuits.db".
        ''' </summary>
        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub
    End Class

    Public Class DCEngine
        Implements IDisposable

        Private _connectionInfo As ConnectionInfo
        Private _connection As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionInfo As ConnectionInfo)
            SetConnectionInfo(connectionInfo)
        End Sub

        Public Sub SetConnectionInfo(connectionInfo As ConnectionInfo)
            _connectionInfo = connectionInfo
        End Sub

        ''' <summary>
        ''' The value as an SQL string literal, with any quote inside doubled.
        ''' </summary>
        Public Shared Function SQLServerStr(value As String) As String
            Return "'" & value.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' Reads every row into a new list. Returns False, without throwing, when the database
        ''' reports an error.
        ''' </summary>
        Public Function GetList(sql As String, ByRef list As DCList) As Boolean
            Try
                If _connection Is Nothing Then
                    _connection = New SqliteConnection(_connectionInfo.ConnectionString)
                    _connection.Open()
                End If
                Using command = _connection.CreateCommand()
                    command.CommandText = sql
                    Using reader = command.ExecuteReader()
                        list = New DCList(reader)
                    End Using
                End Using
                Return True
            Catch ex As SqliteException
                Return False
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _connection IsNot Nothing Then
                _connection.Dispose()
            End If
        End Sub
    End Class

    Public Class DCList
        Private ReadOnly _rows As New List(Of Dictionary(Of String, Object))
        Private _index As Integer = -1

        Friend Sub New(reader As SqliteDataReader)
            While reader.Read()
                Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i As Integer = 0 To reader.FieldCount - 1
                    row(reader.GetName(i)) = reader.GetValue(i)
                Next i
                _rows.Add(row)
            End While
        End Sub

        ''' <summary>
        ''' Positioned before the first row until the first call.
        ''' </summary>
        Public Function MoveNext() As Boolean
            If _index < _rows.Count Then
                _index += 1
            End If
            Return _index < _rows.Count
        End Function

        ''' <summary>
        ''' The current row's value by column name, or defaultValue where it is NULL.
        ''' </summary>
        Public Function FieldValueNoNull(columnName As String, defaultValue As Object) As Object
            Dim value = _rows(_index)(columnName)
            Return If(value Is DBNull.Value, defaultValue, value)
        End Function
    End Class
End Namespace
