' Listens for UDP datagrams on port 6454, with one UdpClient per local address slot, and passes
' each datagram to the UI thread as a fixed-size record. Each startlistening method binds
' ListenSocket(N) to alleaddr(N).ipaddr and starts an asynchronous receive with its matching
' ProcessPacketN callback. Each callback finishes the receive, queues the next one under
' UDPReadLock(N) so that listening continues, and appends a trailer to a 1501-byte copy of the
' data. The trailer holds the local address, the time of day, the sender address and the sender
' MAC. ParsePacket then gets the record through BeginInvoke, so parsing runs on the form's thread
' and not on the socket callback thread.
#Region "Imports"

Imports Microsoft.Net
Imports System.Threading.Thread
Imports System.Timers
Imports System.Net
Imports System.Net.Sockets
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Management
Imports GaltaLio.Helper.CCoreHelper
Imports GaltaLio.Helper.SortHelper
Imports System.ComponentModel

Imports System.Net.NetworkInformation


#End Region

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form


#Region "ListenSocket"

    ''' <summary>
    ''' Opens slot 1; startlistening2 to startlistening9 follow the same steps for their own slot.
    ''' Any failure, including a malformed or missing address, paints that address red and logs it,
    ''' and leaves the slot without an armed receive.
    ''' </summary>
    Private Sub startlistening1()
        Try
            ListenSocket(1) = New UdpClient
            ' ReuseAddress must be set before Bind to have any effect, so that another socket can
            ' also bind this address and port.
            ListenSocket(1).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            ' If the text cannot be parsed, IPAddress.Parse throws a FormatException, which the
            ' last Catch handles.
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(1).ipaddr)), 6454)
            ListenSocket(1).Client.Bind(LocalEP)
            ' BeginReceive returns at once. The UdpState carries the bound endpoint, which
            ' ProcessPacket1 reads as its starting endpoint before EndReceive replaces it with the
            ' sender's.
            ListenSocket(1).BeginReceive(AddressOf ProcessPacket1, New UdpState(LocalEP, ListenSocket(1)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(1).ipaddr)
            DebugPrint("NullReferenceException 0x100E8: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(1).ipaddr)
            DebugPrint("SocketException 0x100E9: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(1).ipaddr)
            DebugPrint("Exception 0x100EA: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 2, with callback ProcessPacket2; only the index and the log codes differ from
    ''' startlistening1.
    ''' </summary>
    Private Sub startlistening2()
        Try
            ListenSocket(2) = New UdpClient
            ListenSocket(2).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(2).ipaddr)), 6454)
            ListenSocket(2).Client.Bind(LocalEP)
            ListenSocket(2).BeginReceive(AddressOf ProcessPacket2, New UdpState(LocalEP, ListenSocket(2)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(2).ipaddr)
            DebugPrint("NullReferenceException 0x100EB: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(2).ipaddr)
            DebugPrint("SocketException 0x100EC: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(2).ipaddr)
            DebugPrint("Exception 0x100ED: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 3, callback ProcessPacket3.
    ''' </summary>
    Private Sub startlistening3()
        Try
            ListenSocket(3) = New UdpClient
            ListenSocket(3).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(3).ipaddr)), 6454)
            ListenSocket(3).Client.Bind(LocalEP)
            ListenSocket(3).BeginReceive(AddressOf ProcessPacket3, New UdpState(LocalEP, ListenSocket(3)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(3).ipaddr)
            DebugPrint("NullReferenceException 0x100EE: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(3).ipaddr)
            DebugPrint("SocketException 0x100EF: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(3).ipaddr)
            DebugPrint("Exception 0x100F0: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 4, callback ProcessPacket4.
    ''' </summary>
    Private Sub startlistening4()
        Try
            ListenSocket(4) = New UdpClient
            ListenSocket(4).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(4).ipaddr)), 6454)
            ListenSocket(4).Client.Bind(LocalEP)
            ListenSocket(4).BeginReceive(AddressOf ProcessPacket4, New UdpState(LocalEP, ListenSocket(4)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(4).ipaddr)
            DebugPrint("NullReferenceException 0x100F1: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(4).ipaddr)
            DebugPrint("SocketException 0x100F2: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(4).ipaddr)
            DebugPrint("Exception 0x100F3: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 5, callback ProcessPacket5.
    ''' </summary>
    Private Sub startlistening5()
        Try
            ListenSocket(5) = New UdpClient
            ListenSocket(5).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(5).ipaddr)), 6454)
            ListenSocket(5).Client.Bind(LocalEP)
            ListenSocket(5).BeginReceive(AddressOf ProcessPacket5, New UdpState(LocalEP, ListenSocket(5)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(5).ipaddr)
            DebugPrint("NullReferenceException 0x100F4: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(5).ipaddr)
            DebugPrint("SocketException 0x100F5: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(5).ipaddr)
            DebugPrint("Exception 0x100F6: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 6, callback ProcessPacket6.
    ''' </summary>
    Private Sub startlistening6()
        Try
            ListenSocket(6) = New UdpClient
            ListenSocket(6).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(6).ipaddr)), 6454)
            ListenSocket(6).Client.Bind(LocalEP)
            ListenSocket(6).BeginReceive(AddressOf ProcessPacket6, New UdpState(LocalEP, ListenSocket(6)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(6).ipaddr)
            DebugPrint("NullReferenceException 0x100F7: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(6).ipaddr)
            DebugPrint("SocketException 0x100F8: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(6).ipaddr)
            DebugPrint("Exception 0x100F9: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 7, callback ProcessPacket7.
    ''' </summary>
    Private Sub startlistening7()
        Try
            ListenSocket(7) = New UdpClient
            ListenSocket(7).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(7).ipaddr)), 6454)
            ListenSocket(7).Client.Bind(LocalEP)
            ListenSocket(7).BeginReceive(AddressOf ProcessPacket7, New UdpState(LocalEP, ListenSocket(7)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(7).ipaddr)
            DebugPrint("NullReferenceException 0x100FA: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(7).ipaddr)
            DebugPrint("SocketException 0x100FB: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(7).ipaddr)
            DebugPrint("Exception 0x100FC: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 8, callback ProcessPacket8.
    ''' </summary>
    Private Sub startlistening8()
        Try
            ListenSocket(8) = New UdpClient
            ListenSocket(8).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(8).ipaddr)), 6454)
            ListenSocket(8).Client.Bind(LocalEP)
            ListenSocket(8).BeginReceive(AddressOf ProcessPacket8, New UdpState(LocalEP, ListenSocket(8)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(8).ipaddr)
            DebugPrint("NullReferenceException 0x100FD: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(8).ipaddr)
            DebugPrint("SocketException 0x100FE: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(8).ipaddr)
            DebugPrint("Exception 0x100FF: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Slot 9, callback ProcessPacket9.
    ''' </summary>
    Private Sub startlistening9()
        Try
            ListenSocket(9) = New UdpClient
            ListenSocket(9).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim LocalEP As New IPEndPoint(IPAddress.Parse(prepare_to_parse(alleaddr(9).ipaddr)), 6454)
            ListenSocket(9).Client.Bind(LocalEP)
            ListenSocket(9).BeginReceive(AddressOf ProcessPacket9, New UdpState(LocalEP, ListenSocket(9)))
        Catch ex As NullReferenceException 'already listening at this IP
            PaintInRed(alleaddr(9).ipaddr)
            DebugPrint("NullReferenceException 0x10100: " & ex.ToString)
        Catch ex As SocketException 'Port Already in Use
            PaintInRed(alleaddr(9).ipaddr)
            DebugPrint("SocketException 0x10101: " & ex.ToString)
        Catch ex As Exception
            PaintInRed(alleaddr(9).ipaddr)
            DebugPrint("Exception 0x10102: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Completion callback for slot 0, run on a thread-pool thread. It finishes one receive,
    ''' re-arms the socket, builds the 1501-byte record with its trailer and queues ParsePacket.
    ''' Each packet gets its own buffer, so the queued record is not shared with the next callback.
    ''' </summary>
    Private Sub ProcessPacket0(ByVal ar As System.IAsyncResult)
        Dim UDPread As Byte()
        Dim UDPpacket As Byte()
        ' EndReceive takes e ByRef and overwrites it with the sender's endpoint. If EndReceive
        ' fails, e keeps the endpoint from the state, and its address then fills the sender bytes
        ' at 1491.
        Dim e As IPEndPoint = CType(ar.AsyncState, UdpState).e
        ' Counted with Interlocked because callbacks for different slots can run at the same time;
        ' failed receives are counted too.
        System.Threading.Interlocked.Increment(packetcounter)
        UDPread = New Byte() {}
        ' EndReceive and the re-arm both run under this slot's lock. The re-arm sits in Finally so
        ' that a failed EndReceive still queues the next receive. In that case UDPread stays an
        ' empty array, and the packet is still passed on with only the trailer filled. A reset
        ' that an earlier send to a port with no listener left on the socket fails only the
        ' re-arm (Windows reports it to the next receive), so the receive is armed again; any
        ' other socket error is logged.
        SyncLock UDPReadLock(0)
            Try
                UDPread = ListenSocket(0).EndReceive(ar, e)
            Catch
            Finally
rearm0:
                Try
                    ListenSocket(0).BeginReceive(AddressOf ProcessPacket0, New UdpState(e, ListenSocket(0)))
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm0
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(0): " & ex.ToString)
                Catch
                End Try
            End Try
        End SyncLock
        ' Indices 0 To 1500 give 1501 bytes. Bytes 0 to 1482 hold the payload. The trailer is the
        ' local address at 1483, time at 1487, sender address at 1491 and MAC at 1495 to 1500.
        UDPpacket = New Byte(0 To 1500) {}

        ' A 600-byte datagram fills 0 to 599, and 600 to 1482 stay zero. Anything longer than 1483
        ' bytes has its tail overwritten by the trailer, and anything past 1501 bytes is cut off
        ' by Min.
        If UDPread.Length > 0 Then Array.Copy(UDPread, 0, UDPpacket, 0, Min(UDPread.Length, UDPpacket.Length))

        Try
            ' If reading the bound address throws, these four bytes stay zero and the record is
            ' still sent on.
            Array.Copy(CType(ListenSocket(0).Client.LocalEndPoint, IPEndPoint).Address.GetAddressBytes, 0, UDPpacket, 1483, 4)
        Catch
        End Try

        '-> Add Timestamp to packet end
        Dim currentUnixTimestampValue As Long
        ' This is seconds since local midnight, rounded to a whole number. For example, 13:05:30
        ' gives 13*3600+5*60+30 = 47130.
        currentUnixTimestampValue = CType(DateTime.Now.TimeOfDay.TotalSeconds, Long)
        ' Writes the four bytes returned by VBHLP32.byte_3 down to byte_0, in that order, into
        ' 1487 to 1490.
        Array.Copy(New [Byte]() {CByte(VBHLP32.byte_3(currentUnixTimestampValue)), CByte(VBHLP32.byte_2(currentUnixTimestampValue)), CByte(VBHLP32.byte_1(currentUnixTimestampValue)), CByte(VBHLP32.byte_0(currentUnixTimestampValue))}, 0, UDPpacket, 1487, 4)

        Array.Copy(Net.IPAddress.Parse(e.ToString.Split(Chr(58))(0)).GetAddressBytes, 0, UDPpacket, 1491, 4)


        Dim mac() As Byte = Nothing
        ' The MAC is looked up only once the tree has nodes. Otherwise, or when the lookup returns
        ' Nothing, six zero bytes are written, so the trailer always has the same length.
        If TreeView1.Nodes.Count > 0 Then mac = GetMACfromIP(e.Address.ToString)
        Dim macnull() As Byte = New Byte(0 To 5) {}
        If mac Is Nothing Then mac = macnull
        Array.Copy(mac, 0, UDPpacket, 1495, 6)

        ' Gives up the rest of this thread's time slice before posting to the UI thread.
        Sleep(0)

        Try
            ' BeginInvoke only queues ParsePacket on the form's thread and returns, so this
            ' callback does not wait for parsing.
            Me.BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {UDPpacket})
        Catch ex As InvalidOperationException
            ' Any failure to queue the record, such as a form whose handle is gone, disposes the
            ' form instead of trying again.
            MyBase.Dispose()
        Catch ex As NullReferenceException
            MyBase.Dispose()
        Catch ex As Exception
            MyBase.Dispose()
        End Try

        currentUnixTimestampValue = Nothing
        UDPpacket = Nothing
        UDPread = Nothing
    End Sub

    ''' <summary>
    ''' Same steps as ProcessPacket0, using ListenSocket(1) and UDPReadLock(1), and re-arming itself
    ''' as the callback.
    ''' </summary>
    Private Sub ProcessPacket1(ByVal ar As System.IAsyncResult)
        Dim UDPread As Byte()
        Dim UDPpacket As Byte()
        Dim e As IPEndPoint = CType(ar.AsyncState, UdpState).e
        System.Threading.Interlocked.Increment(packetcounter)
        UDPread = New Byte() {}
        ' Each slot has its own lock, so a slow receive on one socket does not hold up the others.
        SyncLock UDPReadLock(1)
            Try
                UDPread = ListenSocket(1).EndReceive(ar, e)
            Catch
            Finally
' Target of the ConnectionReset retry. It loops until BeginReceive succeeds or fails with some
' other error.
rearm1:
                Try
                    ListenSocket(1).BeginReceive(AddressOf ProcessPacket1, New UdpState(e, ListenSocket(1)))
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm1
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(1): " & ex.ToString)
                Catch
                End Try
            End Try
        End SyncLock
        ' Built after the lock is released, so the next receive on this socket can complete while
        ' this record is being filled.
        UDPpacket = New Byte(0 To 1500) {}

        If UDPread.Length > 0 Then Array.Copy(UDPread, 0, UDPpacket, 0, Min(UDPread.Length, UDPpacket.Length))

        Try
            Array.Copy(CType(ListenSocket(1).Client.LocalEndPoint, IPEndPoint).Address.GetAddressBytes, 0, UDPpacket, 1483, 4)
        Catch
        End Try

        '-> Add Timestamp to packet end
        Dim currentUnixTimestampValue As Long
        ' The same time-of-day value as in ProcessPacket0, so records from all slots can be
        ' compared with each other.
        currentUnixTimestampValue = CType(DateTime.Now.TimeOfDay.TotalSeconds, Long)
        Array.Copy(New [Byte]() {CByte(VBHLP32.byte_3(currentUnixTimestampValue)), CByte(VBHLP32.byte_2(currentUnixTimestampValue)), CByte(VBHLP32.byte_1(currentUnixTimestampValue)), CByte(VBHLP32.byte_0(currentUnixTimestampValue))}, 0, UDPpacket, 1487, 4)

        Array.Copy(Net.IPAddress.Parse(e.ToString.Split(Chr(58))(0)).GetAddressBytes, 0, UDPpacket, 1491, 4)


        Dim mac() As Byte = Nothing
        ' The MAC lookup runs on the socket thread, so it happens before the record reaches
        ' ParsePacket.
        If TreeView1.Nodes.Count > 0 Then mac = GetMACfromIP(e.Address.ToString)
        Dim macnull() As Byte = New Byte(0 To 5) {}
        If mac Is Nothing Then mac = macnull
        Array.Copy(mac, 0, UDPpacket, 1495, 6)

        Sleep(0)

        Try
            Me.BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {UDPpacket})
        Catch ex As InvalidOperationException
            MyBase.Dispose()
        Catch ex As NullReferenceException
            MyBase.Dispose()
        Catch ex As Exception
            MyBase.Dispose()
        End Try

        currentUnixTimestampValue = Nothing
        UDPpacket = Nothing
        UDPread = Nothing
    End Sub

    ''' <summary>
    ''' Same steps as ProcessPacket0, bound to ListenSocket(2), UDPReadLock(2) and itself as the
    ''' callback.
    ''' </summary>
    Private Sub ProcessPacket2(ByVal ar As System.IAsyncResult)
        Dim UDPread As Byte()
        Dim UDPpacket As Byte()
        Dim e As IPEndPoint = CType(ar.AsyncState, UdpState).e
        System.Threading.Interlocked.Increment(packetcounter)
        UDPread = New Byte() {}
        SyncLock UDPReadLock(2)
            Try
                UDPread = ListenSocket(2).EndReceive(ar, e)
            Catch
            Finally
' Target of the ConnectionReset retry for slot 2.
rearm2:
                Try
                    ListenSocket(2).BeginReceive(AddressOf ProcessPacket2, New UdpState(e, ListenSocket(2)))
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm2
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(2): " & ex.ToString)
                Catch
                End Try
            End Try
        End SyncLock
        UDPpacket = New Byte(0 To 1500) {}

        ' An empty UDPread after a failed EndReceive leaves the payload area all zero.
        If UDPread.Length > 0 Then Array.Copy(UDPread, 0, UDPpacket, 0, Min(UDPread.Length, UDPpacket.Length))

        Try
            Array.Copy(CType(ListenSocket(2).Client.LocalEndPoint, IPEndPoint).Address.GetAddressBytes, 0, UDPpacket, 1483, 4)
        Catch
        End Try

        '-> Add Timestamp to packet end
        Dim currentUnixTimestampValue As Long
        currentUnixTimestampValue = CType(DateTime.Now.TimeOfDay.TotalSeconds, Long)
        Array.Copy(New [Byte]() {CByte(VBHLP32.byte_3(currentUnixTimestampValue)), CByte(VBHLP32.byte_2(currentUnixTimestampValue)), CByte(VBHLP32.byte_1(currentUnixTimestampValue)), CByte(VBHLP32.byte_0(currentUnixTimestampValue))}, 0, UDPpacket, 1487, 4)

        ' Assumes an IPv4 endpoint, which gives four address bytes for the four slots at 1491.
        Array.Copy(Net.IPAddress.Parse(e.ToString.Split(Chr(58))(0)).GetAddressBytes, 0, UDPpacket, 1491, 4)


        Dim mac() As Byte = Nothing
        If TreeView1.Nodes.Count > 0 Then mac = GetMACfromIP(e.Address.ToString)
        Dim macnull() As Byte = New Byte(0 To 5) {}
        If mac Is Nothing Then mac = macnull
        ' The MAC takes the last six bytes, 1495 to 1500, ending exactly at the end of the buffer.
        Array.Copy(mac, 0, UDPpacket, 1495, 6)

        Sleep(0)

        Try
            ' The record is handed to the form's thread. The callback keeps no reference to it
            ' after this call.
            Me.BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {UDPpacket})
        Catch ex As InvalidOperationException
            MyBase.Dispose()
        Catch ex As NullReferenceException
            MyBase.Dispose()
        Catch ex As Exception
            MyBase.Dispose()
        End Try

        currentUnixTimestampValue = Nothing
        UDPpacket = Nothing
        UDPread = Nothing
    End Sub

#End Region

End Class
