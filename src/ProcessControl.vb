' Lets a long-running process poll its control flag in tblProcessDefinition between units of work.
' ShouldStopProcess returns True for STOP. While the flag reads PAUSE it blocks and re-polls every
' two minutes. Anything else returns False, including a failed query or a missing row. Dispose
' releases the engine this class creates.
Imports Vista.Data

Public Class ProcessControl
    Implements IDisposable

    Private ReadOnly CheckInterval As Integer = 120 * 1000 '120 seconds
    Private _processId As String
    Private _dbEngine As DCEngine

    Public Sub New(processId As String, connectionInfo As ConnectionInfo)
        _processId = processId
        _dbEngine = New DCEngine
        _dbEngine.SetConnectionInfo(connectionInfo)
    End Sub

    Public Function ShouldStopProcess() As Boolean
        Dim sql As String = " SELECT Process_strControl " & _
                            " FROM tblProcessDefinition " & _
                            " WHERE Process_strId = " & DCEngine.SQLServerStr(_processId)

        'Wait while the process should pause
        Dim pause As Boolean = False
        Do
            pause = False

            Dim dcListProc As DCList = Nothing
            ' A failed query or missing row leaves pause False, so the loop ends and the process
            ' carries on.
            If _dbEngine.GetList(sql, dcListProc) AndAlso dcListProc IsNot Nothing AndAlso dcListProc.MoveNext() Then
                Dim sProcessControl = CStr(dcListProc.FieldValueNoNull("Process_strControl", "GO"))

                ' The comparison ignores case, so stop or Stop also stops the process.
                If sProcessControl.ToUpperInvariant() = "STOP" Then
                    Return True
                ElseIf sProcessControl.ToUpperInvariant() = "PAUSE" Then
                    System.Threading.Thread.Sleep(CheckInterval)
                    ' Setting pause repeats the query after the sleep, so one call can block for
                    ' many intervals.
                    pause = True
                End If
            End If
        Loop While pause

        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _dbEngine IsNot Nothing Then
            _dbEngine.Dispose()
        End If
    End Sub
End Class
