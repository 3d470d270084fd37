' Decodes a received sACN data packet, picking one of two layouts by the 32-bit vector at offset
' 18, and exposes the source name, universe and DMX slots as settable properties.
Imports System.Text

Namespace Protocol
Public Class sACN_DMX

    Private strsourcename As String
    Private valUniv As Integer
    ''' <summary>
    ''' Has 513 elements, but only indexes 0 to 511 are filled from the packet.
    ''' </summary>
    Private valdmx(512) As Byte
    Private DMXVector As Long

    Public Sub New(ByVal data As Byte())
        Dim enc As Encoding = Encoding.ASCII
        Dim buf As Byte() = New Byte(1500) {}
        Array.Copy(data, buf, Math.Min(data.Length, buf.Length))
        data = buf

        DMXVector = Mainform.MakeInt32(data, 18)

        ' Vector 3 uses a 32-byte name and earlier universe and data offsets. Any other value uses
        ' the longer layout, and the zero padding keeps its offsets in range for short packets.
        Select Case DMXVector
            Case &H3
                strsourcename = enc.GetString(data, 44, 32)
                ' The universe is big-endian; e.g. bytes 1 and 2 give 258.
                valUniv = data(78) * 256 + data(79)
                For i As Short = 0 To 511 Step 1
                    valdmx(i) = data(90 + i)
                Next i
            Case Else
                strsourcename = enc.GetString(data, 44, 64)
                valUniv = data(113) * 256 + data(114)
                For i As Short = 0 To 511 Step 1
                    valdmx(i) = data(126 + i)
                Next
        End Select

    End Sub

    Public Property DMX As Byte()
        Set(ByVal value As Byte())
            ' Replaces the array itself, so the caller's array becomes the one DMX returns.
            valdmx = value
        End Set
        Get
            Return valdmx
        End Get
    End Property

    Public Property Universe As Integer
        Set(ByVal value As Integer)
            valUniv = value
        End Set
        Get
            Return valUniv
        End Get
    End Property

    Public Property sourcename As String
        Set(ByVal value As String)
            strsourcename = value
        End Set
        Get
            Return strsourcename
        End Get
    End Property


End Class
End Namespace
