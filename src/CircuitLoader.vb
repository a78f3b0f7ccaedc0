' Reads the circuit list from tblCircuits through a database engine that the loader creates and
' owns, turning each row into a Circuit value. A failed query raises ConnectionException, and null
' columns become empty strings. Dispose releases the engine, so the loader belongs in a Using
' block.
Imports System.Collections.Generic

Friend Class CircuitLoader
    Implements ICircuitLoader, IDisposable

    ''' <summary>
    ''' DISTINCT drops rows whose three columns all repeat.
    ''' </summary>
    Private Const LoadSql As String = "SELECT DISTINCT Circ_strCode, Circ_strName, Circ_strAccountCode FROM tblCircuits"

    Private ReadOnly _dbEngine As Vista.Data.DCEngine

    Public Sub New(connectionInfo As Vista.Data.ConnectionInfo)
        _dbEngine = New Vista.Data.DCEngine(connectionInfo)
    End Sub

    Public Function LoadCircuits() As IEnumerable(Of Circuit) Implements ICircuitLoader.LoadCircuits
        Dim dclist As Vista.Data.DCList = Nothing
        Dim circuits As New List(Of Circuit)()
        If Not _dbEngine.GetList(LoadSql, dclist) Then
            Throw New ConnectionException(String.Format("Error loading Circuit list, SQL = {0}", LoadSql))
        End If

        While dclist.MoveNext()
            circuits.Add(New Circuit(CStr(dclist.FieldValueNoNull("Circ_strCode", "")),
                                     CStr(dclist.FieldValueNoNull("Circ_strName", "")),
                                     CStr(dclist.FieldValueNoNull("Circ_strAccountCode", ""))))
        End While

        ' The list is fully built here, so it stays readable after the engine is disposed.
        Return circuits
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _dbEngine.Dispose()
    End Sub
End Class
