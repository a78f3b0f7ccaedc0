''' <summary>
''' Immutable pair of start and end dates that marks out a run's window.
''' </summary>
Public Structure DateRange

    Public ReadOnly StartDate As DateTime
    Public ReadOnly EndDate As DateTime

    Public Sub New(start As DateTime, finish As DateTime)
        Me.StartDate = start
        Me.EndDate = finish
    End Sub
End Structure
