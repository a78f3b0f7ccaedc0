Module Program
    ''' <summary>
    ''' Sets each KEY=value argument as a property, then runs the task. Exits 1 when it fails.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim task = New CircuitExtractTask()
        For Each arg In args
            Dim pair = arg.Split("="c, 2)
            task.Properties(pair(0)) = pair(1)
        Next
        Console.WriteLine(task.PropertyList)
        Dim succeeded = task.Execute()
        Console.WriteLine(task.LastExecMsg)
        Return If(succeeded, 0, 1)
    End Function
End Module
