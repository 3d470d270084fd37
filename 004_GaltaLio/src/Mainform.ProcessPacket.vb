' Receives UDP datagrams on ListenSocket indices 3 through 9, with one callback per index, and
' passes each datagram to ParsePacket on the form's UI thread. Each callback finishes its pending
' receive and, in a Finally block, arms the next receive on the same socket, so the chain
' continues until a re-arm fails for any reason other than a connection reset. The received bytes
' go into a fixed 1501-byte frame. The tail of that frame holds the local address, the time of
' day, the sender's address and the sender's MAC, and the frame is queued with BeginInvoke. The
' seven methods differ only in their socket and lock index, and all of them increment the shared
' packetcounter.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO.Ports
Imports System.Data.SqlClient


Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

#Region " Deklarace "

#End Region

#Region " Packets "

#Region " Consumer Panel 3"
    ''' <summary>
    ''' Callback for the receive armed on ListenSocket(3); it runs on a worker thread, not the UI
    ''' thread. The UdpState in AsyncState must carry in e the endpoint to receive into, as the
    ''' re-arm below sets it.
    ''' </summary>
    Private Sub ProcessPacket3(ByVal ar As IAsyncResult)
        ' Remote3 starts as the endpoint stored with the pending receive. EndReceive replaces it
        ' with the real sender, but if EndReceive throws, the earlier value stays and the frame's
        ' tail names that endpoint.
        Dim Remote3 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        ' Stays empty unless EndReceive succeeds, so a failed read still produces a frame whose
        ' payload area is all zeros.
        Dim TempPacket3 As Byte() = New Byte(-1) {}
        ' Counted before the read, so failed receives are included too. Interlocked keeps the
        ' count correct while callbacks for different sockets run at the same time.
        Interlocked.Increment(packetcounter)
        ' One lock per socket index. It covers only EndReceive and the next BeginReceive; the
        ' frame is built outside the lock, so that work can overlap with the next callback for
        ' this socket.
        SyncLock UDPReadLock(3)
            Try
                TempPacket3 = ListenSocket(3).EndReceive(ar, Remote3) 'read the data from the UdpClient object
            Catch
            Finally
                ' The re-arm sits in Finally so one bad datagram does not stop listening. If the
                ' socket is closed, BeginReceive throws, the last catch swallows it, and the callback
                ' chain ends. A reset that an earlier send to a port with no listener left on the
                ' socket fails only this call (Windows reports it to the next receive), so the
                ' receive is armed again; any other socket error is logged.
rearm3:
                Try
                    ' A fresh state object per receive, so the pending callback never shares one
                    ' with the callback now running.
                    Dim st As New UdpState()
                    st.e = Remote3
                    st.u = ListenSocket(3)
                    ListenSocket(3).BeginReceive(AddressOf ProcessPacket3, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    ' Jumps back to build a new state object and try again at once; this repeats
                    ' for as long as BeginReceive keeps reporting a reset.
                    GoTo rearm3
                Catch ex As SocketException
                    ' Other socket errors are only logged; after that no receive is pending on
                    ' socket 3 and this callback is not called again.
                    DebugPrint("SocketException in BeginReceive(3): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock
        'ist auch was drauf?
        Dim p3 As Byte() = New Byte(1500) {}
        ' Frame layout: 0-1482 payload, 1483-1486 local address, 1487-1490 time, 1491-1494 sender
        ' address, 1495-1500 MAC. A 1500-byte datagram keeps its first 1483 bytes; a 100-byte one
        ' fills 0-99 and leaves 100-1482 zero.
        If TempPacket3.Length > 0 Then Array.Copy(TempPacket3, 0, p3, 0, Math.Min(TempPacket3.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            ' Once the socket is closed, reading its local endpoint throws and the empty Catch
            ' leaves bytes 1483-1486 zero.
            Array.Copy(DirectCast(ListenSocket(3).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p3, 1483, 4)
        Catch
        End Try
        ' Seconds since local midnight as a Double, rounded into Int64: 13:45:30.6 gives 49530.6
        ' and then 49531. The result stays within 0 to 86400, so four bytes hold it.
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p3, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote3.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p3, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        ' A MAC is looked up only when the tree view has at least one node.
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote3.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        ' When no lookup ran or GetMACfromIP returned Nothing, the six zero bytes of mac are used
        ' instead.
        If mac1 Is Nothing Then mac1 = mac

        ' Exactly six bytes are copied, filling the frame to its last index, 1500.
        Array.Copy(mac1, 0, p3, 1495, 6)

        ' Gives up the rest of this thread's time slice to any other ready thread before the UI
        ' call is queued.
        Threading.Thread.Sleep(0)

        Try
            ' BeginInvoke queues ParsePacket on the UI thread and returns without waiting, so
            ' ParsePacket may run after this method ends. The frame is wrapped in an Object array
            ' because BeginInvoke takes its arguments that way.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p3})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            ' Any failure to queue the call, such as the form's handle being gone after close,
            ' ends in Dispose, as in the two Catch clauses above.
            Dispose()
        End Try
        pT = 0
        ' Clearing the local does not affect the queued ParsePacket call, which holds its own
        ' reference to the same array.
        p3 = Nothing
        TempPacket3 = Nothing
    End Sub 'ProcessPacket3
#End Region

#Region " Producer Panel 4"
    ''' <summary>
    ''' Same steps as ProcessPacket3, but for socket and lock index 4, so ParsePacket gets frames
    ''' with one layout from every socket.
    ''' </summary>
    Private Sub ProcessPacket4(ByVal ar As IAsyncResult)
        Dim Remote4 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket4 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        ' The lock object for index 4 is separate from the others, so callbacks for different
        ' sockets do not block one another.
        SyncLock UDPReadLock(4)
            Try
                TempPacket4 = ListenSocket(4).EndReceive(ar, Remote4) 'read the data from the UdpClient object
            Catch
            Finally
rearm4:
                Try
                    Dim st As New UdpState()
                    st.e = Remote4
                    st.u = ListenSocket(4)
                    ' Passes this same method as the callback, which keeps socket 4 tied to
                    ' ProcessPacket4 for every later datagram.
                    ListenSocket(4).BeginReceive(AddressOf ProcessPacket4, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    ' A reset here means an earlier send failed, not this receive, so arming again
                    ' is enough.
                    GoTo rearm4
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(4): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p4 As Byte() = New Byte(1500) {}
        ' Math.Min caps the copy at 1483 bytes, so the payload never runs into the tail that
        ' starts at index 1483.
        If TempPacket4.Length > 0 Then Array.Copy(TempPacket4, 0, p4, 0, Math.Min(TempPacket4.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            Array.Copy(DirectCast(ListenSocket(4).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p4, 1483, 4)
        Catch
        End Try
        ' Read after the lock is released, so the value records when the frame was built.
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p4, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote4.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p4, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote4.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        Array.Copy(mac1, 0, p4, 1495, 6)
        Threading.Thread.Sleep(0)

        Try
            ' While the form is closing, this call can throw instead of queuing, and the frame is
            ' then dropped.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p4})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p4 = Nothing
        TempPacket4 = Nothing
    End Sub 'ProcessPacket4
#End Region

#Region " Modulator Panel 5"
    ''' <summary>
    ''' Callback for ListenSocket(5); it differs from the other callbacks only in the index used for
    ''' the socket and the lock.
    ''' </summary>
    Private Sub ProcessPacket5(ByVal ar As IAsyncResult)
        Dim Remote5 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket5 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        SyncLock UDPReadLock(5)
            Try
                ' On success, Remote5 becomes the datagram's sender, and the re-arm below carries
                ' that endpoint forward as the next starting value.
                TempPacket5 = ListenSocket(5).EndReceive(ar, Remote5) 'read the data from the UdpClient object
            Catch
            Finally
rearm5:
                Try
                    Dim st As New UdpState()
                    st.e = Remote5
                    st.u = ListenSocket(5)
                    ListenSocket(5).BeginReceive(AddressOf ProcessPacket5, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm5
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(5): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p5 As Byte() = New Byte(1500) {}
        ' An empty datagram and a failed read look the same in the frame: both leave the payload
        ' area zero.
        If TempPacket5.Length > 0 Then Array.Copy(TempPacket5, 0, p5, 0, Math.Min(TempPacket5.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            Array.Copy(DirectCast(ListenSocket(5).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p5, 1483, 4)
        Catch
        End Try
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p5, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote5.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p5, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        ' The lookup uses Remote5.Address, the same sender whose four bytes were just written at
        ' 1491.
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote5.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        Array.Copy(mac1, 0, p5, 1495, 6)

        Threading.Thread.Sleep(0)

        Try
            ' The frame still goes to ParsePacket when the read failed, with zero payload and a
            ' tail built from the earlier endpoint.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p5})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p5 = Nothing
        TempPacket5 = Nothing
    End Sub 'ProcessPacket5
#End Region

#Region " Fake Antenna Panel 6"
    ''' <summary>
    ''' Callback for ListenSocket(6), chained to itself through BeginReceive.
    ''' </summary>
    Private Sub ProcessPacket6(ByVal ar As IAsyncResult)
        Dim Remote6 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket6 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        SyncLock UDPReadLock(6)
            Try
                ' The bare Catch after this line turns every read failure into an empty
                ' TempPacket6 rather than ending the method.
                TempPacket6 = ListenSocket(6).EndReceive(ar, Remote6) 'read the data from the UdpClient object
            Catch
            Finally
rearm6:
                Try
                    Dim st As New UdpState()
                    st.e = Remote6
                    st.u = ListenSocket(6)
                    ListenSocket(6).BeginReceive(AddressOf ProcessPacket6, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm6
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(6): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p6 As Byte() = New Byte(1500) {}
        ' A datagram of exactly 1483 bytes fills the payload area completely, from index 0 to
        ' index 1482.
        If TempPacket6.Length > 0 Then Array.Copy(TempPacket6, 0, p6, 0, Math.Min(TempPacket6.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            Array.Copy(DirectCast(ListenSocket(6).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p6, 1483, 4)
        Catch
        End Try
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        ' Four bytes big enough for the largest value, 86400, which needs only three of them.
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p6, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote6.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes, 0, p6, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        ' Skipped while the tree view is empty, so frames built before it is filled carry a zero
        ' MAC.
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote6.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        Array.Copy(mac1, 0, p6, 1495, 6)

        Threading.Thread.Sleep(0)

        Try
            ' The only hand-off to the UI; nothing in this method waits for ParsePacket.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p6})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p6 = Nothing
        TempPacket6 = Nothing
    End Sub 'ProcessPacket6
#End Region

#Region " Fake Panel 7"
    ''' <summary>
    ''' Callback for ListenSocket(7), with the same frame building as the other callbacks.
    ''' </summary>
    Private Sub ProcessPacket7(ByVal ar As IAsyncResult)
        Dim Remote7 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket7 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        SyncLock UDPReadLock(7)
            Try
                ' Remote7 is passed by reference and receives the sender of this datagram.
                TempPacket7 = ListenSocket(7).EndReceive(ar, Remote7) 'read the data from the UdpClient object
            Catch
            Finally
rearm7:
                Try
                    Dim st As New UdpState()
                    st.e = Remote7
                    st.u = ListenSocket(7)
                    ListenSocket(7).BeginReceive(AddressOf ProcessPacket7, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm7
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(7): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p7 As Byte() = New Byte(1500) {}
        ' The rest of the 1501-byte array is already zero when it is created, so only the received
        ' bytes need copying.
        If TempPacket7.Length > 0 Then Array.Copy(TempPacket7, 0, p7, 0, Math.Min(TempPacket7.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            ' Index 1483 starts right after the largest payload that can be copied above.
            Array.Copy(DirectCast(ListenSocket(7).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p7, 1483, 4)
        Catch
        End Try
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p7, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote7.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p7, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote7.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        ' The copy ends at index 1500, the last element of p7.
        Array.Copy(mac1, 0, p7, 1495, 6)

        Threading.Thread.Sleep(0)

        Try
            ' The frame reaches ParsePacket on the UI thread in the order the BeginInvoke calls
            ' are queued.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p7})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p7 = Nothing
        TempPacket7 = Nothing
    End Sub 'ProcessPacket7
#End Region

#Region " Fake Panel 8"
    ''' <summary>
    ''' Callback for ListenSocket(8); a failed read still yields a frame for ParsePacket.
    ''' </summary>
    Private Sub ProcessPacket8(ByVal ar As IAsyncResult)
        Dim Remote8 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket8 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        SyncLock UDPReadLock(8)
            Try
                ' Any exception here is swallowed, and the Finally re-arms the receive whether or
                ' not the read succeeded.
                TempPacket8 = ListenSocket(8).EndReceive(ar, Remote8) 'read the data from the UdpClient object
            Catch
            Finally
rearm8:
                Try
                    Dim st As New UdpState()
                    st.e = Remote8
                    st.u = ListenSocket(8)
                    ListenSocket(8).BeginReceive(AddressOf ProcessPacket8, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm8
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(8): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p8 As Byte() = New Byte(1500) {}
        ' With an empty TempPacket8 the copy is skipped, since copying nothing has no effect.
        If TempPacket8.Length > 0 Then Array.Copy(TempPacket8, 0, p8, 0, Math.Min(TempPacket8.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            Array.Copy(DirectCast(ListenSocket(8).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p8, 1483, 4)
        Catch
        End Try
        ' The value wraps back to zero at midnight, so times in later frames can be smaller than
        ' in earlier ones.
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p8, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote8.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p8, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote8.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        ' Bytes 1495-1500 receive either the looked-up MAC or six zeros.
        Array.Copy(mac1, 0, p8, 1495, 6)

        Threading.Thread.Sleep(0)

        Try
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p8})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p8 = Nothing
        TempPacket8 = Nothing
    End Sub 'ProcessPacket8
#End Region

#Region " Fake Panel 9"
    ''' <summary>
    ''' Callback for ListenSocket(9), the highest index handled here.
    ''' </summary>
    Private Sub ProcessPacket9(ByVal ar As IAsyncResult)
        Dim Remote9 As IPEndPoint = CType(ar.AsyncState, UdpState).e
        Dim TempPacket9 As Byte() = New Byte(-1) {}
        Interlocked.Increment(packetcounter)

        SyncLock UDPReadLock(9)
            Try
                TempPacket9 = ListenSocket(9).EndReceive(ar, Remote9) 'read the data from the UdpClient object
            Catch
            Finally
rearm9:
                Try
                    Dim st As New UdpState()
                    st.e = Remote9
                    st.u = ListenSocket(9)
                    ' Unless an exception is thrown, the receive stays armed, and the next
                    ' datagram on socket 9 calls this method again.
                    ListenSocket(9).BeginReceive(AddressOf ProcessPacket9, st)
                Catch ex As SocketException When ex.SocketErrorCode = SocketError.ConnectionReset
                    GoTo rearm9
                Catch ex As SocketException
                    DebugPrint("SocketException in BeginReceive(9): " & ex.ToString)
                Catch

                End Try
            End Try
        End SyncLock

        Dim p9 As Byte() = New Byte(1500) {}
        ' A 2000-byte datagram is cut to its first 1483 bytes; the other 517 are dropped.
        If TempPacket9.Length > 0 Then Array.Copy(TempPacket9, 0, p9, 0, Math.Min(TempPacket9.Length, 1483))
        'Rest der Plugin-Keys mit Nullbytes
        Try
            Array.Copy(DirectCast(ListenSocket(9).Client.LocalEndPoint, System.Net.IPEndPoint).Address.GetAddressBytes, 0, p9, 1483, 4)
        Catch
        End Try
        Dim pT As Int64 = DateTime.Now.TimeOfDay.TotalSeconds
        Array.Copy(New [Byte]() {VBHLP32.byte_3(pT), VBHLP32.byte_2(pT), VBHLP32.byte_1(pT), VBHLP32.byte_0(pT)}, 0, p9, 1487, 4)

        'Sender ip bytes preinitzallised object
        Array.Copy(System.Net.IPAddress.Parse(Remote9.ToString().Split(New [Char]() {":"c})(0)).GetAddressBytes(), 0, p9, 1491, 4)


        'MAC
        Dim mac1 As Byte() = Nothing
        If Me.TreeView1.Nodes.Count > 0 Then mac1 = GetMACfromIP(Remote9.Address.ToString())

        Dim mac As Byte() = New Byte(5) {}
        If mac1 Is Nothing Then mac1 = mac

        ' mac1 must hold at least six bytes for this copy.
        Array.Copy(mac1, 0, p9, 1495, 6)

        Threading.Thread.Sleep(0)

        Try
            ' Exceptions from queuing lead to Dispose of the whole form, not only the end of this
            ' socket's chain.
            BeginInvoke(New Action(Of Byte())(AddressOf ParsePacket), New Object() {p9})
        Catch ex As System.InvalidOperationException
            'auto free ressources on form close
            Dispose()
        Catch ex As System.NullReferenceException
            'auto free ressources on form close
            Dispose()
        Catch ex As Exception
            Dispose()
        End Try
        pT = 0
        p9 = Nothing
        ' TempPacket9 was already copied into p9, so clearing it here loses nothing the queued
        ' call needs.
        TempPacket9 = Nothing
    End Sub 'ProcessPacket9
#End Region

#End Region

End Class
