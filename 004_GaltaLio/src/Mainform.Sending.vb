' Builds and sends UDP packets on port 6454 to network nodes: a status reply carrying name and
' report text, poll requests, and two 107-byte command packets. Every sender works the same way.
' It builds a byte buffer, then walks an adapter list (alleaddr, or the addr argument for
' SendPoll_Unicast) and keeps only adapters whose subnet contains the target. When wine is not
' True, the SendeNachricht, SendPoll_Single, Run_Reset and Run_FactDefs paths also require that
' adapter to equal the given local IP. For each kept adapter they bind a fresh UdpClient to that
' adapter's address on port 6454, send, and close it. Failures are logged through
' CCoreHelper.DebugPrint with a hex tag and never rethrown, so a caller cannot tell whether
' anything was sent.
Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.Encoding
Imports System.Management
Imports Microsoft.Win32
Imports System.Array
Imports System.Runtime.InteropServices
Imports GaltaLio.Checker
Imports GaltaLio.FileIO
Imports GaltaLio.Helper
Imports GaltaLio.ManagementClass
Imports GaltaLio.Protocol
Imports GaltaLio.XMLHelper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    '------------------------------

    Sub SendeNachricht(ByVal rip As String, ByVal news As String, ByVal LocalIP As IPAddress)
        ' Sends the reply buffer once for each qualifying adapter, using the shared SendSocket
        ' field. If rip does not parse, the error is logged and rAddr stays Nothing, but the same
        ' Parse of rip inside the loop throws again, so the loop is abandoned and nothing is sent.
        Dim rAddr As IPEndPoint = Nothing
        Try
            rAddr = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
        Catch ex0 As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x1004A: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x1004B: " + ex.ToString())
        End Try
        ' Declared with upper bound 1024, so the buffer holds 1025 bytes, all zero at start; any
        ' byte not written below is sent as zero.
        Dim ausendebild(1024) As Byte
        Dim daten(4) As Byte
        'ArtPollReply Header aufbauen
        Array.Copy(New Byte() {65, 114, 116, 45, 78, 101, 116, 0, 0, &H21, 0, 0, 0, 0, 54, 25, 1, 3, 0, 0, 0, 0, 0, 0, 83, 76}, 0, ausendebild, 0, 26)
        ' The short name fills bytes 26 to 43. Mid returns "" past the end of txt, and those
        ' positions are padded with &H20. Example: this 17-character text leaves position 18,
        ' which is byte 43, as a space.
        Dim txt As String = "DALDAREL GaltaLio"
        Dim i As Short
        'Kurzname nach ArtPollReply spec füllen
        For i = 1 To 18
            ' Asc turns each character into its code. The byte assignment assumes codes fit in
            ' 0–255.
            If Mid(txt, i, 1) <> "" Then ausendebild(25 + i) = Asc(Mid(txt, i, 1)) Else ausendebild(25 + i) = &H20
        Next
        ' The long name uses bytes 44 to 107, which is 43+i for i = 1 to 64, and shorter text is
        ' space-padded the same way.
        txt = "DALDAREL GaltaLio " + BUILD
        'Langname nach ArtPollReply spec füllen
        For i = 1 To 64
            Dim j As Integer = txt.Length
            If Mid(txt, i, 1) <> "" Then ausendebild(43 + i) = Asc(Mid(txt, i, 1)) Else ausendebild(43 + i) = &H20
            j = 0
        Next
        Dim elapsed As TimeSpan = DateTime.Now.Subtract(initialtime)
        txt = news
        ' Caps news at 63 characters, leaving room for at least one padding byte. A 70-character
        ' message becomes 63 characters plus a space at byte 171. A message of exactly 64
        ' characters passes the test (63 > 63 is False) and fills all 64 bytes.
        If txt.Length - 1 > 63 Then
            txt = txt.Substring(0, 63)
        End If
        'ReportText nach ArtPollReply spec füllen
        For i = 1 To 64
            ' The report text lands in bytes 108 to 171, just before the Net and Subnet bytes at
            ' 172 and 173.
            If Mid(txt, i, 1) <> "" Then ausendebild(107 + i) = Asc(Mid(txt, i, 1)) Else ausendebild(107 + i) = &H20
        Next

        ausendebild(172) = 0 'Net
        ausendebild(173) = 0 'Subnet
        ' Bytes 174–177 are all set to 5 and 178–181 to 8, as fixed values that do not depend on
        ' the adapter.
        For i = 174 To 177
            ausendebild(i) = 5 'Reservierte PortAdressen (4 anlagen, RDM) Wer Data von uns empfangen soll wird in den BindIndex-Puffer gelegt
        Next
        For i = 178 To 181
            ausendebild(i) = 8
        Next
        For i = 182 To 199
            ausendebild(i) = 0 'nur in bindindex 2 steht im DMX Out
        Next
        ' Byte 200 is set on its own. Bytes 201–206 are left for the MAC address, which is written
        ' per adapter in the loop, and the zeroing below resumes at 207.
        ausendebild(200) = 5
        For i = 207 To 238
            ausendebild(i) = 0 'Port 3 (238) ist eigentlich unser local output geht nach DMX Art-Net Router. a. rausgenommen
        Next
        'senderaum Index

        Dim index As Short = 238
        ' index (238) is the byte count passed to Send. Only bytes 0–237 of the buffer go out, so
        ' the write to byte 238 above is never transmitted.
        Try
            Dim x As Short
            ' The whole loop sits in one Try, so an exception on any adapter, such as an
            ' unparsable ipaddr, skips all remaining adapters.
            For x = 0 To alleaddr.Length - 1
                Dim Kompare As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr))
                Dim KompareMask As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).subnetaddr))
                Dim source As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
                Dim localIP_temp As IPAddress = LocalIP

                ' When wine is True, any adapter whose subnet holds the target qualifies.
                ' Otherwise the adapter must also be the one equal to LocalIP, which limits the
                ' reply to a single interface.
                If wine = True Then
                    If SameSubnet(Kompare, KompareMask, source) Then
                        ' Bytes 10–13 are overwritten with this adapter's IPv4 bytes. The buffer
                        ' is shared across iterations, so each qualifying adapter's send carries
                        ' its own address, while the rest of the buffer is unchanged.
                        daten = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)).GetAddressBytes
                        Dim i2 As Short
                        For i2 = 0 To 3
                            ausendebild(10 + i2) = daten(i2)
                        Next
                        Dim t As String = alleaddr(x).macaddr
                        Dim ausgabe(5) As Byte
                        ' The six bytes in ausgabe after get_macadr are copied into bytes 201–206,
                        ' giving each adapter's reply its own MAC.
                        get_macadr(t, ausgabe)
                        For i2 = 0 To 5
                            ausendebild(201 + i2) = ausgabe(i2)
                        Next
                        ' SendSocket is a form-level field reassigned on every match. The Finally
                        ' closes it after each send, so it never stays open across iterations.
                        SendSocket = New UdpClient
                        Try
                            ' ReuseAddress must be set before Bind. Without it, binding to port
                            ' 6454 fails when another socket on this address already holds that
                            ' port.
                            SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                            Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                            ' Binding to the adapter's own address and port fixes the source
                            ' address and port of the packet, so the reply leaves from the
                            ' interface on the target's subnet.
                            SendSocket.Client.Bind(SockEndPkt1)
                            SendSocket.Send(ausendebild, index, rAddr)
                        Finally
                            SendSocket.Close()
                        End Try
                    End If
                Else
                    If SameSubnet(Kompare, KompareMask, source) And localIP_temp.Equals(Kompare) Then
                        daten = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)).GetAddressBytes
                        Dim i2 As Short
                        For i2 = 0 To 3
                            ausendebild(10 + i2) = daten(i2)
                        Next
                        Dim t As String = alleaddr(x).macaddr
                        Dim ausgabe(5) As Byte
                        get_macadr(t, ausgabe)
                        For i2 = 0 To 5
                            ausendebild(201 + i2) = ausgabe(i2)
                        Next
                        SendSocket = New UdpClient
                        Try
                            SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True) 'So können wir mehrere Instanzen zum Laufen bekommen
                            Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                            SendSocket.Client.Bind(SockEndPkt1)
                            SendSocket.Send(ausendebild, index, rAddr)
                        Finally
                            SendSocket.Close()
                        End Try
                    End If
                End If
            Next
        Catch ex0 As NullReferenceException
            ' Errors are only logged here. The caller gets no signal that some or all replies were
            ' not sent.
            CCoreHelper.DebugPrint("NullReferenceException 0x1004C: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x1004D: " + ex.ToString())
        End Try
        elapsed = Nothing
        ausendebild = Nothing
        index = Nothing
        txt = Nothing
        daten = Nothing
    End Sub

    ' ------------------------------------------------------------------------------
    '   Sendet eine Pollanfrage nach der anderen an alle existierenden Geräte
    '   Options:    unicast 
    Public Sub SendPoll_Unicast(ByVal addr As Addr())
        ' Polls every node listed in TreeView1 from each adapter in addr whose subnet contains
        ' that node. A node reachable through two matching adapters is polled twice, and no
        ' local-IP or wine filter applies here.
        Dim x As Short
        Try
            For x = 0 To addr.Length - 1
                Dim Kompare As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(addr(x).ipaddr))
                Dim KompareMask As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(addr(x).subnetaddr))

                ' Each node's Tag is cast to ArtReply. A node with a different Tag throws, is
                ' logged by the outer Catch, and ends polling for all remaining nodes and
                ' adapters.
                For Each node As TreeNode In TreeView1.Nodes
                    Dim send As Boolean = True
                    Dim target As String = CType(node.Tag, ArtReply).IP

                    Dim source As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(target))

                    If SameSubnet(Kompare, KompareMask, source) Then
                        ' Uses a local UdpClient instead of the shared SendSocket field and closes
                        ' it in the Finally after its single send.
                        Dim SendSocketTEMP = New UdpClient
                        Try
                            ' Windows 7-Antwort
                            SendSocketTEMP.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                            ' Binds to Kompare, the adapter address already parsed, so the poll
                            ' comes from port 6454 on the interface that shares the node's subnet.
                            Dim SockEndPktTEMP As New IPEndPoint(Kompare, 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                            SendSocketTEMP.Client.Bind(SockEndPktTEMP)
                            ' When DoDiag equals this node's address, Pollbytes is given DoDiag;
                            ' every other node gets IPAddress.None. In both cases 14 bytes are
                            ' sent.
                            If DoDiag.Equals(source) Then
                                SendSocketTEMP.Send(Pollbytes(True, DoDiag), 14, New IPEndPoint(source, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            Else
                                SendSocketTEMP.Send(Pollbytes(True, IPAddress.None), 14, New IPEndPoint(source, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            End If
                        Finally
                            SendSocketTEMP.Close()
                        End Try
                    End If
                Next

            Next x
        Catch ex0 As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x101D1: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x101D2: " + ex.ToString())
        End Try

    End Sub
    ' ------------------------------------------------------------------------------
    '   Sendet eine Pollanfrage nach der anderen an alle existierenden Geräte im Subnetz
    '   Options:    pollids   true=genau ein gerät   false=alle geräte wurden abgefragt

    Public Sub SendPoll_Single(ByVal index As Integer)
        ' Polls one target taken from IPList by index, using the same adapter selection as
        ' SendeNachricht.
        Dim System_IP As IPAddress = Nothing

        ' IPList.GetIP runs outside the Try, so an exception from it reaches the caller instead of
        ' being logged.
        Dim myread As StringList.Read_Data = IPList.GetIP(index)
        Dim TargetAddr As System.Net.IPEndPoint = New IPEndPoint(myread.TargetDaten, 6454)

        Try
            ' myread.LocalIP is the local address used for the wine-is-not-True filter, and
            ' TargetDaten is both the subnet test address and the destination.
            For x As Short = 0 To alleaddr.Length - 1
                Dim Kompare As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr))
                Dim KompareMask As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).subnetaddr))
                Dim localIP_temp As IPAddress = myread.LocalIP
                If wine = True Then
                    If SameSubnet(Kompare, KompareMask, myread.TargetDaten) Then
                        SendSocket = New UdpClient
                        Try
                            ' Windows 7-Antwort
                            SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                            Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                            SendSocket.Client.Bind(SockEndPkt1)
                            ' Same DoDiag rule as SendPoll_Unicast: only a target equal to DoDiag
                            ' gets the DoDiag-specific 14-byte poll.
                            If DoDiag.Equals(myread.TargetDaten) Then
                                SendSocket.Send(Pollbytes(True, DoDiag), 14, New IPEndPoint(myread.TargetDaten, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            Else
                                SendSocket.Send(Pollbytes(True, IPAddress.None), 14, New IPEndPoint(myread.TargetDaten, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            End If
                        Finally
                            SendSocket.Close()
                        End Try
                    End If
                Else
                    ' With wine not True, only the adapter equal to myread.LocalIP may send, so at
                    ' most one poll goes out unless alleaddr lists that address more than once.
                    If SameSubnet(Kompare, KompareMask, myread.TargetDaten) And localIP_temp.Equals(Kompare) Then
                        SendSocket = New UdpClient
                        Try
                            ' Windows 7-Antwort
                            SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                            Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                            SendSocket.Client.Bind(SockEndPkt1)
                            If DoDiag.Equals(myread.TargetDaten) Then
                                SendSocket.Send(Pollbytes(True, DoDiag), 14, New IPEndPoint(myread.TargetDaten, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            Else
                                SendSocket.Send(Pollbytes(True, IPAddress.None), 14, New IPEndPoint(myread.TargetDaten, 6454)) 'Für jedes einzelne gerät mit IP & Port 6454
                            End If
                        Finally
                            SendSocket.Close()
                        End Try
                    End If
                End If
            Next x
        Catch ex0 As NullReferenceException
            ' All errors in the adapter loop end here, after which no further adapters are tried.
            CCoreHelper.DebugPrint("NullReferenceException 0x10051: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10052: " + ex.ToString())
        End Try


    End Sub

    ''' <summary>
    ''' Sends a 107-byte command packet, with 14 header bytes, zeros, and a command byte at 106, to
    ''' rip from each qualifying adapter, using the same adapter rules as SendeNachricht.
    ''' </summary>
    Public Sub Run_Reset(ByVal rip As String, ByVal LocalIP As IPAddress)
        Dim rAddr As IPEndPoint = Nothing
        Try
            ' If rip fails to parse, rAddr stays Nothing. The later Parse of rip inside the loop
            ' then throws as well, so nothing is sent.
            rAddr = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
        Catch ex0 As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10053: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10054: " + ex.ToString())
        End Try

        Try
            Dim ausendebild(1024) As Byte
            ' A 14-byte fixed header is copied into bytes 0–13, and the rest of the command area
            ' is zeroed explicitly below.
            Array.Copy(New Byte() {65, 114, 116, 45, 78, 101, 116, 0, 0, &H60, 0, &HE, 0, 0}, 0, ausendebild, 0, 14)
            Dim i As Short
            For i = 14 To 105
                ausendebild(i) = 0
            Next

            ' Byte 106 holds the only value that differs between this method and Run_FactDefs,
            ' which writes &HA here instead of &HC.
            ausendebild(106) = &HC 'Reset
            ' index is the send length: 107 bytes covers bytes 0 to 106, so the command byte is
            ' included.
            Dim index As Short = 107 'BindIndex
            Try
                Dim x As Short
                ' Unlike SendeNachricht, the packet carries no per-adapter address or MAC, so the
                ' same buffer goes out unchanged from each qualifying adapter.
                For x = 0 To alleaddr.Length - 1
                    Dim Kompare As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr))
                    Dim KompareMask As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).subnetaddr))
                    Dim source As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
                    Dim localIP_temp As IPAddress = LocalIP

                    If wine = True Then
                        If SameSubnet(Kompare, KompareMask, source) Then
                            SendSocket = New UdpClient
                            Try
                                ' Windows 7-Antwort
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                                Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                                SendSocket.Client.Bind(SockEndPkt1)
                                SendSocket.Send(ausendebild, index, rAddr)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        If SameSubnet(Kompare, KompareMask, source) And localIP_temp.Equals(Kompare) Then
                            SendSocket = New UdpClient
                            Try
                                ' Windows 7-Antwort
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                                Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                                SendSocket.Client.Bind(SockEndPkt1)
                                SendSocket.Send(ausendebild, index, rAddr)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch ex0 As NullReferenceException
                ' The inner Try catches every exception raised in the adapter loop, so the outer
                ' handlers below only see failures from building the buffer.
                CCoreHelper.DebugPrint("NullReferenceException 0x10055: " + ex0.ToString())
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x10056: " + ex.ToString())
            End Try
            ausendebild = Nothing
            index = 0
        Catch ex2 As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10111: " + ex2.ToString())
            ' A NullReferenceException at this level is reported to the user as no device
            ' selected, shown for 1000 with a light pink colour.
            CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, Color.LightPink)
            ' Setting TopMost, updating the Z order, then clearing TopMost brings the form to the
            ' front without leaving it pinned above other windows.
            TopMost = True
            UpdateZOrder()
            TopMost = False
        Catch ex3 As Exception
            CCoreHelper.DebugPrint("Exception 0x10057: " + ex3.ToString())
            TopMost = True
            UpdateZOrder()
            TopMost = False
        End Try
    End Sub

    ''' <summary>
    ''' Builds and sends the same 107-byte command packet as Run_Reset, with byte 106 set to
    ''' &amp;HA. Adapter selection, parsing failures and error handling follow Run_Reset step for
    ''' step.
    ''' </summary>
    Public Sub Run_FactDefs(ByVal rip As String, ByVal LocalIP As IPAddress) 'Default Node lässt sich nicht auswählen für Reset
        Dim rAddr As IPEndPoint = Nothing
        Try
            rAddr = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
        Catch ex0 As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10058: " + ex0.ToString())
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10059: " + ex.ToString())
        End Try
        Try
            Dim ausendebild(1024) As Byte
            Array.Copy(New Byte() {65, 114, 116, 45, 78, 101, 116, 0, 0, &H60, 0, &HE, 0, 0}, 0, ausendebild, 0, 14)
            Dim i As Short
            For i = 14 To 105
                ausendebild(i) = 0
            Next

            ' The comment says Reset, but this value (&HA) is the one thing that sets the packet
            ' apart from Run_Reset's &HC.
            ausendebild(106) = &HA 'Reset
            Dim index As Short = 107 'BindIndex
            Try
                Dim x As Short
                For x = 0 To alleaddr.Length - 1
                    Dim Kompare As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr))
                    Dim KompareMask As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).subnetaddr))
                    Dim source As IPAddress = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
                    Dim localIP_temp As IPAddress = LocalIP
                    If wine = True Then
                        If SameSubnet(Kompare, KompareMask, source) Then
                            SendSocket = New UdpClient
                            Try
                                ' Windows 7-Antwort
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                                Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                                SendSocket.Client.Bind(SockEndPkt1)
                                SendSocket.Send(ausendebild, index, rAddr)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    Else
                        If SameSubnet(Kompare, KompareMask, source) And localIP_temp.Equals(Kompare) Then
                            SendSocket = New UdpClient
                            Try
                                ' Windows 7-Antwort
                                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                                Dim SockEndPkt1 As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(x).ipaddr)), 6454) 'Für jedes einzelne gerät mit IP & Port 6454
                                SendSocket.Client.Bind(SockEndPkt1)
                                SendSocket.Send(ausendebild, index, rAddr)
                            Finally
                                SendSocket.Close()
                            End Try
                        End If
                    End If
                Next
            Catch ex0 As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x1005A: " + ex0.ToString())
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x1005B: " + ex.ToString())
            End Try
            ausendebild = Nothing
            index = 0
        Catch ex2 As NullReferenceException
            ' Same user message and raise-to-front sequence as Run_Reset, so both commands give
            ' the user the same feedback.
            CCoreHelper.DebugPrint("NullReferenceException 0x10112: " + ex2.ToString())
            CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + ". ", 1000, Color.LightPink)
            TopMost = True
            UpdateZOrder()
            TopMost = False
        Catch ex3 As Exception
            ' Other exceptions are logged and the form is brought to the front, but no message is
            ' shown to the user.
            CCoreHelper.DebugPrint("Exception 0x1005C: " + ex3.ToString())
            TopMost = True
            UpdateZOrder()
            TopMost = False
        End Try
    End Sub


End Class
