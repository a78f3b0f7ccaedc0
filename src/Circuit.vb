''' <summary>
''' Immutable value holding one circuit's code, name and account code, filled from one database row.
''' </summary>
Public Structure Circuit
    Public ReadOnly CircuitCode As String
    Public ReadOnly CircuitName As String
    Public ReadOnly AccountCode As String

    Public Sub New(code As String, name As String, account As String)
        Me.CircuitCode = code
        Me.CircuitName = name
        Me.AccountCode = account
    End Sub
End Structure
