Imports System.Net
Imports System.Net.Sockets

Imports System.ValueType
Imports GaltaLio.MS_CODE

''' <summary>
''' Holds an endpoint and a UDP client together so both can be passed around as one object.
''' </summary>
Public Class UdpState
    Public e As IPEndPoint
    Public u As UdpClient

    Public Sub New(_e As IPEndPoint, _u As UdpClient)
        e = _e
        u = _u
    End Sub
    Public Sub New()

    End Sub
End Class
