Imports System.Text

Public Class DiagnoseTests

    Private Shared Function DiagPacket(priority As Byte, text As String) As Byte()
        Dim data(17 + text.Length) As Byte
        data(13) = priority
        data(16) = CByte(text.Length \ 256)
        data(17) = CByte(text.Length Mod 256)
        Encoding.ASCII.GetBytes(text).CopyTo(data, 18)
        Return data
    End Function

    <Fact>
    Public Sub DiagnosticMessagesComeBackOldestFirstWithTheirPriority()
        Dim buffer As New StringBuffer()
        buffer.Write(DiagPacket(&H40, "first"))
        Threading.Thread.Sleep(2)
        buffer.Write(DiagPacket(&HE0, "second"))
        Assert.Equal("WARN    first", buffer.Read2())
        Assert.Equal("EMERG   second", buffer.Read2())
    End Sub

End Class
