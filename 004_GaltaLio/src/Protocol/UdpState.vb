' Bundles a UdpClient and an IPEndPoint into one mutable object so both can be passed around as a
' single value. The properties only store and return the fields, without any checks.
Namespace Protocol
Public Class UdpState
    Private valendpoint As System.Net.IPEndPoint
    Private valclient As System.Net.Sockets.UdpClient

    Public Property endpoint() As System.Net.IPEndPoint
        Get
            Return valendpoint
        End Get
        Set(ByVal value As System.Net.IPEndPoint)
            valendpoint = value
        End Set
    End Property

    Public Property client() As System.Net.Sockets.UdpClient
        Get
            Return valclient
        End Get
        Set(ByVal value As System.Net.Sockets.UdpClient)
            valclient = value
        End Set
    End Property
End Class
End Namespace
