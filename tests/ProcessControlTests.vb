''' <summary>
''' Tests how ProcessControl reads the control flag in tblProcessDefinition for one process id;
''' ShouldStop opens a control, checks once and disposes it. Only Stop, in any letter case, stops
''' the run: GO, NULL, a missing row and a failed query all let it go on. PAUSE blocks the check, so
''' the second test changes the row to STOP while the call waits and expects True once the flag is
''' read again.
''' </summary>
Public Class ProcessControlTests
    Private Shared Function ShouldStop(info As Vista.Data.ConnectionInfo, processId As String) As Boolean
        Using control As New ProcessControl(processId, info)
            Return control.ShouldStopProcess()
        End Using
    End Function

    <Fact>
    Sub ShouldStopProcess_OnlyOnStopInAnyCase()
        Dim info = TestDatabase.Create()
        TestDatabase.Execute(info, "INSERT INTO tblProcessDefinition VALUES (@p0, @p1), (@p2, @p3), (@p4, @p5)",
                             "A", "Stop", "B", "GO", "C", Nothing)

        Assert.True(ShouldStop(info, "A"))
        Assert.False(ShouldStop(info, "B"))
        Assert.False(ShouldStop(info, "C")) ' NULL reads as GO
        Assert.False(ShouldStop(info, "D")) ' no row
        Assert.False(ShouldStop(TestDatabase.Create(withSchema:=False), "A")) ' failed query
    End Sub

    <Fact>
    Sub ShouldStopProcess_PauseWaitsAndChecksAgain()
        Dim info = TestDatabase.Create()
        TestDatabase.Execute(info, "INSERT INTO tblProcessDefinition VALUES (@p0, @p1)", "A", "PAUSE")

        Dim result = Task.Run(Function() ShouldStop(info, "A"))
        Assert.False(result.Wait(1000))
        TestDatabase.Execute(info, "UPDATE tblProcessDefinition SET Process_strControl = @p0", "STOP")

        ' The flag is read again after the two-minute check interval.
        Assert.True(result.Wait(150 * 1000))
        Assert.True(result.Result)
    End Sub
End Class
