' Decodes a received diagnostic packet from fixed byte offsets into an 8-byte ASCII ID, an opcode,
' version bytes, a priority, two length bytes and a 512-byte payload, which is also kept as an
' ASCII string.
Imports System.Text

Namespace Protocol
Public Class ArtDiagData

    Private valID As String
    Private valOpCode As UInt16
    Private valVersionInfoH As Byte
    Private valVersionInfo As Byte
    Private valPriority As Byte
    Private valLengthHi As Byte
    Private valLengthLo As Byte
    Private valData(511) As Byte
    Private valDiagString As String


    Public Sub New(ByVal data As Byte())
        Dim enc As Encoding = Encoding.ASCII
        ' Copying into a 1501-byte buffer reads short packets as zeros past their end and drops
        ' extra bytes, so the fixed offsets below stay in range.
        Dim buf As Byte() = New Byte(1500) {}
        Array.Copy(data, buf, Math.Min(data.Length, buf.Length))
        data = buf

        'packet type + length
        valID = enc.GetString(data, 0, 8)
        valOpCode = CUShort(BitConverter.ToInt16(data, 8))
        valVersionInfoH = data(10)
        valVersionInfo = data(11)
        valPriority = data(13)
        valLengthHi = data(16)
        valLengthLo = data(17)

        ' All 512 payload bytes are copied whatever the length bytes at 16 and 17 say.
        For i As Short = 0 To 511 Step 1
            valData(i) = data(18 + i)
        Next

        enc = Encoding.ASCII
        valDiagString = enc.GetString(valData, 0, 511)

    End Sub

    Public ReadOnly Property DiagData As Byte()
        Get
            Return valData
        End Get
    End Property

    Public ReadOnly Property Priority As Byte
        Get
            Return valPriority
        End Get
    End Property

    Public ReadOnly Property DiagString As String
        Get
            Return valDiagString
        End Get
    End Property

End Class
End Namespace
