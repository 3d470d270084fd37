' Builds small fixed-layout UDP command packets and sends each one to port 6454 at the address
' rip, once for each entry in alleaddr that passes the subnet test. Every sender first builds
' Remote from rip and fills a byte buffer. It then walks alleaddr, creating, binding and closing a
' fresh UdpClient in the shared SendSocket field for each matching interface. The wine flag
' chooses the filter: when set, any interface on the remote's subnet sends; otherwise that
' interface must also equal LocalIP. Failures are logged through DebugPrint with distinct codes,
' and some paths bring the form to the front.
#Region " Imports "

Imports System
Imports Microsoft.VisualBasic
Imports System.Net.Sockets
Imports System.Net

Imports GaltaLio.Languages
Imports GaltaLio.CCoreEnumeration
Imports GaltaLio.Network
Imports GaltaLio.Network.Sockets
Imports GaltaLio.ArtNet.Sockets
Imports GaltaLio.SysInfo
Imports GaltaLio.Converters
Imports GaltaLio.Devices.Devices
Imports GaltaLio.Helper.CCoreHelper

#End Region

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form


#Region " Variables "

#End Region
#Region " Funktionen"


    ''' <summary>
    ''' Sends the current local time as a 24-byte packet. If rip does not parse, Remote stays
    ''' Nothing and the error is only logged. The same parse is repeated inside the loop, so it
    ''' fails there too and the inner handler ends the loop before anything is sent.
    ''' </summary>
    Public Sub Run_Timesync(ByVal rip As String, ByVal LocalIP As IPAddress)
        Dim Remote As IPEndPoint = Nothing
        Try
            Remote = New IPEndPoint(IPAddress.Parse(prepare_to_parse(rip)), 6454)
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x1005D: " + n.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x1005E: " + ex.ToString)
        End Try

        Try
            Dim SendPacket As Byte() = New Byte(1024) {}

            Dim dat As DateTime = DateTime.Now

            ' The first 15 bytes are a fixed header and bytes 15 to 23 hold the time fields, so
            ' the send length below is 15 + 9 = 24 (&H18). The buffer holds 1025 bytes, but only
            ' this prefix is sent.
            Array.Copy(New Byte(14) {65, 114, 116, 45, 78, 101, 116, 0, 0, &H98, 0, &HE, 0, 0, &HAA}, 0, SendPacket, 0, 15)

            ' Field order is second, minute, hour, day, zero-based month, years since 1900 as high
            ' byte then low byte, day of week, then a zero. Example: 14:05:09 on 3 March 2024
            ' gives 9, 5, 14, 3, 2, then 0 and 124, because 2024 - 1900 = 124 and (124 And &HFF00)
            ' >> 8 is 0.
            Array.Copy(New Byte() {CType(dat.Second, Byte), CType(dat.Minute, Byte), CType(dat.Hour, Byte), CType(dat.Day, Byte), CType(dat.Month - 1, Byte), CType((dat.Year - 1900 And 65280) >> 8, Byte), CType(dat.Year - 1900 And 255, Byte), CType(Val(dat.DayOfWeek), Byte), 0}, 0, SendPacket, 15, 9)
            Dim PacketSize As Short = &H18
            Try
                ' An exception in any iteration, such as an address that does not parse, leaves
                ' the loop at once, so later interfaces are not tried. The handlers below only log
                ' it.
                For i As Short = 0 To alleaddr.Length - 1
                    Dim hupx As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr))
                    Dim hupxb As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).subnetaddr))
                    Dim hupxc As IPAddress = IPAddress.Parse(prepare_to_parse(rip))
                    Dim hupy As IPAddress = LocalIP
                    ' With wine set, every interface on the remote's subnet sends its own copy of
                    ' the packet. Otherwise an entry sends only if its address also equals
                    ' LocalIP.
                    If wine Then
                        If SameSubnet(hupx, hupxb, hupxc) Then
                            SendSocket = New UdpClient
                            Try
                                ' ReuseAddress is set before Bind so that binding to port 6454 can
                                ' succeed while another socket already holds that address and
                                ' port; the option must be set before Bind to affect it.
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                ' Binding to the interface's own address makes the datagram leave
                                ' through that interface, with source port 6454.
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                ' Closing in Finally releases the bound address and port even when
                                ' Send throws, so a later call can bind it again.
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        ' And, not AndAlso, evaluates both sides. If LocalIP is Nothing,
                        ' hupy.Equals therefore throws on the first entry and the inner handler
                        ' ends the loop.
                        If SameSubnet(hupx, hupxb, hupxc) And hupy.Equals(hupx) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch n As NullReferenceException
                DebugPrint("NullReferenceException 0x1005F: " + n.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x10060: " + ex.ToString)
            End Try
            SendPacket = Nothing
            PacketSize = 0
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10113: " + n.ToString)
            ' Only this handler reports to the user, with a resource message shown for 1000 in
            ' light pink. The generic handler below only logs and raises the window.
            GaltaLio.Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, System.Drawing.Color.LightPink)
        Catch ex As Exception
            DebugPrint("Exception 0x10061: " + ex.ToString)
            ' Setting TopMost and clearing it again around UpdateZOrder brings the form to the
            ' front without leaving it pinned above other windows.
            TopMost = True
            UpdateZOrder()
            TopMost = False
        End Try
    End Sub

    ''' <summary>
    ''' Sends a 107-byte command whose byte 106 is 4 when on_ is True and 2 otherwise. Returns True
    ''' once the packet is built and the interface loop has run, even if that loop failed and
    ''' logged. Returns False only when the outer block throws.
    ''' </summary>
    Public Function Run_Identify(ByVal rip As String, ByVal on_ As Boolean, ByVal LocalIP As IPAddress) As Boolean
        Dim Remote As IPEndPoint = Nothing
        Try
            Remote = New IPEndPoint(IPAddress.Parse(prepare_to_parse(rip)), 6454)
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10062: " + n.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10063: " + ex.ToString)
        End Try
        Try
            Dim SendPacket As Byte() = New Byte(1024) {}
            ' This 14-byte header differs from the time packet's header. Bytes 14 to 105 are kept
            ' zero so that byte 106 is the only variable field, and PacketSize 107 covers indices
            ' 0 through 106.
            Array.Copy(New Byte(13) {65, 114, 116, 45, 78, 101, 116, 0, 0, &H60, 0, &HE, 0, 0}, 0, SendPacket, 0, 14)
            For i As Short = 14 To 105
                SendPacket(i) = 0
            Next

            If on_ Then
                SendPacket(106) = 4
            Else
                SendPacket(106) = 2
            End If

            Dim PacketSize As Short = 107

            Try
                For i As Short = 0 To alleaddr.Length - 1
                    Dim hupx As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr))
                    Dim hupxb As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).subnetaddr))
                    ' rip is parsed again for every entry, only to feed the subnet test; Remote
                    ' built above remains the send target.
                    Dim hupxc As IPAddress = IPAddress.Parse(prepare_to_parse(rip))
                    Dim hupy As IPAddress = LocalIP
                    If wine Then
                        If SameSubnet(hupx, hupxb, hupxc) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        If SameSubnet(hupx, hupxb, hupxc) And hupy.Equals(hupx) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch n As NullReferenceException
                DebugPrint("NullReferenceException 0x10064: " + n.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x10065: " + ex.ToString)
            End Try
            SendPacket = Nothing
            PacketSize = 0
            Return True
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10114: " + n.ToString)
            GaltaLio.Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, System.Drawing.Color.LightPink)
            TopMost = True
            UpdateZOrder()
            TopMost = False
            Return False
        Catch ex As Exception
            DebugPrint("Exception 0x10066: " + ex.ToString)
            TopMost = True
            UpdateZOrder()
            TopMost = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the same packet and uses the same send path as Run_Identify, with byte 106 fixed at
    ''' 3. Its log codes are the same as those in Run_Identify, so a logged code alone does not show
    ''' which of the two failed.
    ''' </summary>
    Public Function Run_Mute(ByVal rip As String, ByVal LocalIP As IPAddress) As Boolean
        Dim Remote As IPEndPoint = Nothing
        Try
            Remote = New IPEndPoint(IPAddress.Parse(prepare_to_parse(rip)), 6454)
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10062: " + n.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10063: " + ex.ToString)
        End Try
        Try
            Dim SendPacket As Byte() = New Byte(1024) {}
            Array.Copy(New Byte(13) {65, 114, 116, 45, 78, 101, 116, 0, 0, &H60, 0, &HE, 0, 0}, 0, SendPacket, 0, 14)
            For i As Short = 14 To 105
                SendPacket(i) = 0
            Next
            SendPacket(106) = 3

            Dim PacketSize As Short = 107

            Try
                For i As Short = 0 To alleaddr.Length - 1
                    Dim hupx As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr))
                    Dim hupxb As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).subnetaddr))
                    Dim hupxc As IPAddress = IPAddress.Parse(prepare_to_parse(rip))
                    Dim hupy As IPAddress = LocalIP
                    If wine Then
                        If SameSubnet(hupx, hupxb, hupxc) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        ' The same two-part test as in the other senders: when wine is False, the
                        ' interface address must match LocalIP as well as the subnet.
                        If SameSubnet(hupx, hupxb, hupxc) And hupy.Equals(hupx) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch n As NullReferenceException
                DebugPrint("NullReferenceException 0x10064: " + n.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x10065: " + ex.ToString)
            End Try
            SendPacket = Nothing
            PacketSize = 0
            Return True
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10114: " + n.ToString)
            GaltaLio.Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, System.Drawing.Color.LightPink)
            TopMost = True
            UpdateZOrder()
            TopMost = False
            Return False
        Catch ex As Exception
            DebugPrint("Exception 0x10066: " + ex.ToString)
            TopMost = True
            UpdateZOrder()
            TopMost = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a 1088-byte request that carries slot in byte 56. Every other byte after the 17-byte
    ''' header is zero.
    ''' </summary>
    Public Sub Run_PatchRead(ByVal rip As String, ByVal slot As Short, ByVal LocalIP As IPAddress)
        Dim Remote As IPEndPoint = Nothing
        Try
            Remote = New IPEndPoint(IPAddress.Parse(prepare_to_parse(rip)), 6454)
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10067: " + n.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10068: " + ex.ToString)
        End Try

        Try
            ' 1089 bytes are allocated, but PacketSize 1088 sends only indices 0 through 1087.
            Dim SendPacket As Byte() = New Byte(1088) {}

            ' This 17-byte header differs from the headers of the time and identify packets.
            Array.Copy(New Byte(16) {65, 114, 116, 45, 78, 101, 116, 0, &H5C, &H4C, 0, 14, 0, 0, 0, 0, 0}, 0, SendPacket, 0, 17)
            For i As Short = 17 To 55
                SendPacket(i) = 0
            Next
            ' CByte throws OverflowException for a slot outside 0 to 255, for example 300 or -1.
            ' The outer generic handler catches it, logs 0x1006B and raises the window, and
            ' nothing is sent.
            SendPacket(56) = CByte(slot)
            For i As Int32 = 57 To 1087
                SendPacket(i) = 0
            Next

            Dim PacketSize As Short = 1088
            Try
                For i As Short = 0 To alleaddr.Length - 1
                    Dim hupx As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr))
                    Dim hupxb As IPAddress = IPAddress.Parse(prepare_to_parse(alleaddr(i).subnetaddr))
                    Dim hupxc As IPAddress = IPAddress.Parse(prepare_to_parse(rip))
                    Dim hupy As IPAddress = LocalIP
                    If wine Then
                        If SameSubnet(hupx, hupxb, hupxc) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        ' The LocalIP match applies here too, so with wine False only the
                        ' interface equal to LocalIP sends the request.
                        If SameSubnet(hupx, hupxb, hupxc) And hupy.Equals(hupx) Then
                            SendSocket = New UdpClient
                            Try
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'ändert alles
                                Dim h1 As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                                SendSocket.Client.Bind(h1)
                                SendSocket.Send(SendPacket, PacketSize, Remote)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch n As NullReferenceException
                DebugPrint("NullReferenceException 0x10069: " + n.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x1006A: " + ex.ToString)
            End Try
            SendPacket = Nothing
            PacketSize = 0
        Catch n As NullReferenceException
            DebugPrint("NullReferenceException 0x10115: " + n.ToString)
            ' A NullReferenceException in the outer block shows the same user message as the other
            ' senders before raising the window.
            GaltaLio.Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, System.Drawing.Color.LightPink)
            TopMost = True
            UpdateZOrder()
            TopMost = False
        Catch ex As Exception
            DebugPrint("Exception 0x1006B: " + ex.ToString)
            TopMost = True
            UpdateZOrder()
            TopMost = False
        End Try
    End Sub
#End Region

#Region " Unbedingt notwendige Procedures "

    ''' <summary>
    ''' Disposes RInfo if it was created, then ends the application. End terminates the process at
    ''' once, so nothing after it runs.
    ''' </summary>
    Private Sub Mainform_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If RInfo IsNot Nothing Then
            RInfo.Dispose()
        End If
        Application.Exit()
        End
    End Sub
#End Region

End Class
