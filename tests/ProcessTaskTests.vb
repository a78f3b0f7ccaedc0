''' <summary>
''' Tests the property bag, logging and a full run of the example task. Properties reads as Nothing
''' before any assignment, names match regardless of case, and PropertyList writes each pair as an
''' upper-case KEY=value;.
''' </summary>
Public Class ProcessTaskTests
    <Fact>
    Sub Properties_AreReadByNameIgnoringCaseAndListedAsPairs()
        Dim task = New MonthEndTask()
        Assert.Null(task.Properties)
        Assert.Equal("", task.PropertyList)

        task.Properties("Mode") = 1
        task.Properties("days") = "2"

        Assert.Equal(1, task.Properties("mode"))
        Assert.Null(task.Properties("other"))
        Assert.Equal(2, task.Properties.Count)
        ' The list is split, the separator is restored and the pairs are sorted, so the check does
        ' not depend on their listed order.
        Assert.Equal({"DAYS=2;", "MODE=1;"}, task.PropertyList.Split(";"c, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) p & ";").OrderBy(Function(p) p))
    End Sub

    <Fact>
    Sub LogMessage_WritesALineAndAFailureNeverEndsTheJob()
        Dim task = New MonthEndTask()
        Dim original = Console.Out
        Dim writer = New IO.StringWriter()
        Try
            Console.SetOut(writer)
            task.LogMessage("Extract", "circuit C1 done")
            Assert.Contains("Extract", writer.ToString())
            Assert.Contains("circuit C1 done", writer.ToString())

            ' Disposing the writer makes the next console write throw, so the test passes only if
            ' LogMessage absorbs that error.
            writer.Dispose()
            task.LogMessage("Extract", "the console is closed")
        Finally
            Console.SetOut(original)
        End Try
    End Sub

    <Fact>
    Sub ExampleTask_RunsAWholeExtract()
        Dim info = TestDatabase.Create()
        TestDatabase.Execute(info, "INSERT INTO tblCircuits VALUES (@p0, @p1, @p2), (@p3, @p4, @p5)", "C1", "North", "A1", "C2", "South", "A2")
        TestDatabase.Execute(info, "INSERT INTO tblProcessDefinition VALUES (@p0, @p1)", "EXTRACT", "GO")
        Dim task = New example.CircuitExtractTask()
        task.Properties("Connection") = info.ConnectionString
        task.Properties("ProcessId") = "EXTRACT"
        task.Properties("MonthEndMode") = "True"
        task.Properties("UseCurrentMonth") = "True"
        task.Properties("BusinessDaysAfterMonthEnd") = "2"
        task.Properties("Date") = "2026-11-27"

        Assert.True(task.Execute())
        ' The selected date skips the business-day check, and the four-day range from 27 November
        ' to 1 December needs no allowFullWeek. Both seeded circuits are logged because the flag
        ' is GO.
        Assert.Equal("2026-11-27 to 2026-12-01, 2 circuits", task.LastExecMsg)
    End Sub
End Class
