''' <summary>
''' Tests the date, validation and loading helpers a month-end task inherits, through MonthEndTask,
''' which adds nothing to them. Each test builds its inputs from fixed dates or a fresh SQLite file,
''' except the snap-back test, which works out the expected Fridays from Today. Together, the range
''' tests and the ShouldExtractRun tests pin how a run window is chosen and when a run is due.
''' </summary>
Public Class ProcessTaskMonthEndTests
    Private ReadOnly _task As New MonthEndTask()

    <Fact>
    Sub LoadCircuits_ReadsDistinctRowsWithNullAsEmpty()
        Dim info = TestDatabase.Create()
        ' The two identical C1 rows check that duplicates collapse, and the NULL third column of
        ' C2 must come back as an empty string.
        TestDatabase.Execute(info, "INSERT INTO tblCircuits VALUES (@p0, @p1, @p2), (@p0, @p1, @p2), (@p3, @p4, @p5)",
                             "C1", "North", "A1", "C2", "South", Nothing)

        ' Sorted so the comparison does not depend on the order the rows are read in.
        Dim circuits = _task.LoadCircuits(info).OrderBy(Function(c) c.CircuitCode).ToList()

        Assert.Equal({New Circuit("C1", "North", "A1"), New Circuit("C2", "South", "")}, circuits)
    End Sub

    <Fact>
    Sub LoadCircuits_FailedQueryRaisesConnectionExceptionWithTheSql()
        Dim ex = Assert.Throws(Of ConnectionException)(Function() _task.LoadCircuits(TestDatabase.Create(withSchema:=False)))
        ' The exception message must carry the failed SQL, so with no schema it names the table.
        Assert.Contains("FROM tblCircuits", ex.Message)
    End Sub

    <Fact>
    Sub GetDateRange_FromAGivenDate()
        ' Weekly: the date and the 7 days after it.
        Assert.Equal(New DateRange(#2026-11-11#, #2026-11-18#), _task.GetDateRange(#2026-11-11#, False, False))
        ' Month-end, current month: from the date to the first of the next month.
        Assert.Equal(New DateRange(#2026-11-27#, #2026-12-01#), _task.GetDateRange(#2026-11-27#, True, True))
        ' Month-end otherwise: the 7 days before the first of the date's month.
        Assert.Equal(New DateRange(#2026-10-25#, #2026-11-01#), _task.GetDateRange(#2026-11-27#, True, False))
    End Sub

    <Fact>
    Sub GetDateRange_WithoutADateSnapsBackToAFriday()
        ' (DayOfWeek + 2) Mod 7 is the number of days back to the latest Friday: Friday (5) gives
        ' 0, Saturday (6) gives 1, Thursday (4) gives 6.
        Dim fridayOnOrBefore = Function(d As Date) d.AddDays(-((CInt(d.DayOfWeek) + 2) Mod 7))
        Dim weekFriday = fridayOnOrBefore(Today.AddDays(-7))
        Dim firstOfMonth = New Date(Today.Year, Today.Month, 1)
        Dim monthEndFriday = fridayOnOrBefore(firstOfMonth.AddDays(-1))

        Assert.Equal(New DateRange(weekFriday, weekFriday.AddDays(7)), _task.GetDateRange(Nothing, False, False))
        ' Current-month mode runs from the last Friday on or before the previous month's final day
        ' up to the first of this month.
        Assert.Equal(New DateRange(monthEndFriday, firstOfMonth), _task.GetDateRange(Nothing, True, True))
        ' Otherwise the range is the week ending on that Friday, from six days before it up to the
        ' following day.
        Assert.Equal(New DateRange(monthEndFriday.AddDays(-6), monthEndFriday.AddDays(1)), _task.GetDateRange(Nothing, True, False))
    End Sub

    <Fact>
    Sub ParseSelectedDate_TakesOnlyTheExactFormat()
        Assert.Equal(#2026-11-27#, _task.ParseSelectedDate("yyyy-MM-dd", "2026-11-27").Value)
        Assert.Null(_task.ParseSelectedDate("yyyy-MM-dd", "  "))
        ' A valid date in another format is rejected, not reinterpreted.
        Assert.Null(_task.ParseSelectedDate("yyyy-MM-dd", "27/11/2026"))
    End Sub

    <Fact>
    Sub GetEndDateOfMonth_DropsTheTimeAndKnowsLeapYears()
        Assert.Equal(#2024-02-29#, _task.GetEndDateOfMonth(New Date(2024, 2, 10, 13, 45, 0)))
        Assert.Equal(#2026-02-28#, _task.GetEndDateOfMonth(#2026-02-10#))
    End Sub

    <Fact>
    Sub ShouldExtractRun_OnlyOnTheGivenBusinessDayAfterMonthEnd()
        ' July 2026 ends on a Friday: 2 business days after it is Tuesday 4 August.
        Assert.True(_task.ShouldExtractRun(True, False, #2026-07-31#, #2026-08-01#, #2026-08-04#, 2, False))
        ' Monday 3 August is only one business day after month end, so the run is not due.
        Assert.False(_task.ShouldExtractRun(True, False, #2026-07-31#, #2026-08-01#, #2026-08-03#, 2, False))
    End Sub

    <Fact>
    Sub ShouldExtractRun_ModeFullWeekAndSelectedDateRules()
        ' Outside month-end mode, always.
        Assert.True(_task.ShouldExtractRun(False, False, #2026-07-24#, #2026-07-31#, #2026-01-01#, 2, False))
        ' A selected date skips the day check, but a 7-day range needs allowFullWeek.
        Assert.True(_task.ShouldExtractRun(True, True, #2026-07-31#, #2026-08-01#, #2026-01-01#, 2, False))
        Assert.False(_task.ShouldExtractRun(True, True, #2026-07-24#, #2026-07-31#, #2026-01-01#, 2, False))
        Assert.True(_task.ShouldExtractRun(True, True, #2026-07-24#, #2026-07-31#, #2026-01-01#, 2, True))
    End Sub

    <Fact>
    Sub HasValidBusinessDaysAfterMonthEndValue_NeedsAWholeNumberInMonthEndMode()
        Assert.True(_task.HasValidBusinessDaysAfterMonthEndValue(True, "2"))
        Assert.False(_task.HasValidBusinessDaysAfterMonthEndValue(True, " "))
        ' Nothing fails like blank text, so a missing property fails validation in month-end mode.
        Assert.False(_task.HasValidBusinessDaysAfterMonthEndValue(True, Nothing))
        Assert.False(_task.HasValidBusinessDaysAfterMonthEndValue(True, "two"))
        ' Outside month-end mode, the text is not checked at all.
        Assert.True(_task.HasValidBusinessDaysAfterMonthEndValue(False, "two"))
    End Sub

    <Fact>
    Sub AddBusinessDays_SkipsWeekends()
        Assert.Equal(#2026-08-03#, _task.AddBusinessDays(#2026-07-31#, 1)) ' Friday + 1
        Assert.Equal(#2026-08-03#, _task.AddBusinessDays(#2026-08-01#, 1)) ' Saturday + 1
        ' Negative counts step back over the weekend too.
        Assert.Equal(#2026-07-31#, _task.AddBusinessDays(#2026-08-03#, -1)) ' Monday - 1
        ' Zero leaves the date unchanged even on a weekend, whereas Saturday + 1 lands on Monday.
        Assert.Equal(#2026-08-01#, _task.AddBusinessDays(#2026-08-01#, 0)) ' Saturday + 0
    End Sub
End Class
