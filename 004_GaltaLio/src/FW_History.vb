<Serializable()> Public Class FW_History
    ''' <summary>
    ''' Indices 0 to 500 hold up to 501 entries in write order; MaxPos counts entries written.
    ''' </summary>
    Private entrystr(500) As String
    Private entrypos As Integer = 0

    Sub New()
    End Sub

    Public Sub Write(ByVal str As String)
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
