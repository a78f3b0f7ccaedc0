' Base for scheduled tasks. Subclasses supply Execute and its last message, while the base keeps a
' bag of named settings and a logging helper. Names are upper-cased on both read and write, so
' lookups ignore case. The hashtable is created on the first write, and reads before then return
' Nothing.
Imports System.Text

Public MustInherit Class ProcessTask
    ''' <summary>
    ''' The last message from execution of this task. This should
    ''' refer to the most recent execution.
    ''' </summary>
    Public MustOverride ReadOnly Property LastExecMsg() As String

    Public MustOverride Function Execute() As Boolean

    ''' <summary>
    ''' Flattens the settings as KEY=value; pairs in hashtable order, which need not match insertion
    ''' order. Returns an empty string when nothing was set.
    ''' </summary>
    Public ReadOnly Property PropertyList() As String
        Get
            If mhashProps Is Nothing Then
                Return ""
            End If
            Dim sb As New StringBuilder("")
            Dim iDict As IDictionaryEnumerator = mhashProps.GetEnumerator()

            While iDict.MoveNext()
                sb.Append(iDict.Key & "=" & iDict.Value & ";")
            End While

            Return sb.ToString
        End Get
    End Property

    Public ReadOnly Property Properties() As Hashtable
        Get
            Return mhashProps
        End Get
    End Property
    Public Property Properties(ByVal PropertyName As String) As Object
        Get
            If mhashProps Is Nothing Then
                Return Nothing
            Else
                Return mhashProps(PropertyName.ToUpper)
            End If

        End Get
        Set(ByVal Value As Object)

            If mhashProps Is Nothing Then
                mhashProps = New Hashtable
            End If
            mhashProps(PropertyName.ToUpper) = Value
        End Set
    End Property

    Private mhashProps As Hashtable
    Public Sub LogMessage(ByVal appName As String, ByVal msg As String)
        ' Any exception from the logger is swallowed, so a logging failure never propagates into
        ' the task.
        Try
            Vista.Common.Config.LogMessage(appName, msg, Nothing)
        Catch
        End Try

    End Sub

End Class
