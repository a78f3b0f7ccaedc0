''' <summary>
''' A month-end extract as a scheduler runs it: its settings arrive as properties.
''' </summary>
Public Class CircuitExtractTask
    Inherits visProcessTask.ProcessTaskMonthEnd

    ''' <summary>
    ''' Holds the message for the last Execute call. It is cleared before the circuit loop, so a
    ''' "Stopped. " prefix can only come from this run.
    ''' </summary>
    Private _lastExecMsg As String = ""

    Public Overrides ReadOnly Property LastExecMsg() As String
        Get
            Return _lastExecMsg
        End Get
    End Property

    Public Overrides Function Execute() As Boolean
        Dim connectionInfo = New Vista.Data.ConnectionInfo(CStr(Properties("Connection")))
        ' A missing property reads as Nothing, so If falls back to False; text such as "True" goes
        ' through CBool.
        Dim monthEndMode = CBool(If(Properties("MonthEndMode"), False))
        Dim daysText = CStr(Properties("BusinessDaysAfterMonthEnd"))
        If Not HasValidBusinessDaysAfterMonthEndValue(monthEndMode, daysText) Then
            _lastExecMsg = "BusinessDaysAfterMonthEnd must be a whole number in month-end mode"
            Return False
        End If
        Dim daysAfterMonthEnd As Integer
        ' The result is ignored. In month-end mode the check above ensures a whole number;
        ' otherwise unparseable text leaves 0.
        Integer.TryParse(daysText, daysAfterMonthEnd)

        Dim selectedDate = ParseSelectedDate("yyyy-MM-dd", If(CStr(Properties("Date")), ""))
        Dim range = GetDateRange(selectedDate, monthEndMode, CBool(If(Properties("UseCurrentMonth"), False)))
        Dim rangeText = String.Format("{0:yyyy-MM-dd} to {1:yyyy-MM-dd}", range.StartDate, range.EndDate)
        If Not ShouldExtractRun(monthEndMode, selectedDate.HasValue, range.StartDate, range.EndDate, Today,
                                daysAfterMonthEnd, CBool(If(Properties("AllowFullWeek"), False))) Then
            _lastExecMsg = "Not due today: " & rangeText
            ' Not being due counts as success, so Program still exits 0.
            Return True
        End If

        Dim done = 0
        _lastExecMsg = ""
        Using control As New visProcessTask.ProcessControl(CStr(Properties("ProcessId")), connectionInfo)
            For Each circuit In LoadCircuits(connectionInfo)
                ' Checked before each circuit. Stopping keeps the count so far, and the run still
                ' returns True.
                If control.ShouldStopProcess() Then
                    _lastExecMsg = "Stopped. "
                    Exit For
                End If
                LogMessage("CircuitExtract", String.Format("{0} {1}: {2}", circuit.CircuitCode, circuit.CircuitName, rangeText))
                done += 1
            Next
        End Using
        ' With Date 2026-11-27 and the current month, this gives "2026-11-27 to 2026-12-01, 2
        ' circuits".
        _lastExecMsg &= String.Format("{0}, {1} circuits", rangeText, done)
        Return True
    End Function
End Class
