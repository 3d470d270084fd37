<Serializable()> Public Class FW_History
    ''' <summary>
    ''' Indices from 0 hold entries in write order and the array grows as needed; MaxPos counts entries written.
    ''' </summary>
    Private entrystr(500) As String
    Private entrypos As Integer = 0

    Sub New()
    End Sub

    Public Sub Write(ByVal str As String)
        If entrypos > UBound(entrystr) Then ReDim Preserve entrystr(entrypos * 2)
        entrystr(entrypos) = str
        entrypos += 1
    End Sub

    Public Function Read(ByVal pos As Integer) As String
        Return entrystr(pos)
    End Function

    Public ReadOnly Property MaxPos() As Integer
        Get
            Return entrypos
        End Get
    End Property

End Class
