''' <summary>
''' Wraps any sequence in a new queue holding its items in order.
''' </summary>
Public Module Helpers

    Public Function NewQueue(Of T)(ByVal Entries As IEnumerable(Of T)) As Queue(Of T)
        Return New Queue(Of T)(Entries)
    End Function
End Module
