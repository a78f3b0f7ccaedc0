' Contract for fetching the circuit list, implemented over the database.
Imports System.Collections.Generic

Public Interface ICircuitLoader
    Function LoadCircuits() As IEnumerable(Of Circuit)
End Interface
