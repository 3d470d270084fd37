' Uploads a firmware image to a device over UDP in 1024-byte packets, using an
' acknowledge-and-retry handshake, and sends poll and poll-reply packets from each matching local
' interface. SendArtFWMaster drives the upload. It resets the shared fwoffset and calls
' SendFWPacket for a first, several middle and a last packet. After each send it sets firm_ack to
' 170 and pumps DoEvents until firm_ack holds a reply code or a timer limit passes. SendFWPacket
' takes its 1024-byte slice of the image at fwoffset, so the offset may only advance after a
' packet is acknowledged. Poll_Send and SendArtPollReply each walk alleaddr and send through a
' short-lived UdpClient bound to the interface address on port 6454.
Option Strict Off
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices




Imports System.Security.Cryptography
Imports GaltaLio.Helper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form


    

#Region "Declarations"

#End Region

    

    ''' <summary>
    ''' Returns 1 when the last packet is acknowledged, 99 on timeout, 255 on a 255 reply or any
    ''' exception, 17 on a 17 reply, and 0 on any other unexpected reply to the first or a middle
    ''' packet; 238 is only the starting value. A content of 0 selects packet types 0, 1 and 2, and
    ''' any other value selects 3, 4 and 5. Each failure path writes a message to fwresult.
    ''' </summary>
    Public Function SendArtFWMaster(ByVal content As Short, ByVal address As Object, ByVal FWDatatest() As Byte, ByVal FWlengthtest As Integer, ByVal sock As Short) As Short
        SendArtFWMaster = 238
        Dim ubea As String = CCoreHelper.prepare_to_parse(address)
        Dim abbruch As Boolean = False
        Dim echo As Boolean = False
        Dim verify As Boolean = False
        Dim package As Boolean = False
        Dim package_number As Short
        ' pos is Fix(FWlengthtest / 512) + 1. Example: 2000 gives 3.906, then 3, then 4. The
        ' upload sends a first packet, middle packets 1 to 3 (pos - 1) and a last packet, five in
        ' all, at offsets 0, 1024, 2048, 3072 and 4096. The image must therefore hold at least
        ' (pos + 1) * 1024 bytes, here 5120.
        Dim pos As Double = FWlengthtest / 512
        pos = CShort(Fix(pos))
        pos = pos + 1
        Dim sequence As Integer = 0
        ' SendFWPacket reads the image starting at fwoffset, so resetting it here makes every
        ' upload start at byte 0.
        fwoffset = 0

        ' The bar is centred on the form, its Maximum is the number of middle packets, and it
        ' advances only after each middle packet is acknowledged.
        Using mp As New ProgressBar
            mp.Height = 20
            mp.Width = 500
            mp.Location = New Point(Me.Width / 2 - 250, Me.Height / 2 - 10)
            mp.Maximum = pos - 1
            mp.Value = 1 'anfangswert
            mp.Visible = True
            Me.Controls.Add(mp)
            mp.Show()
            mp.BringToFront()
            mp.Refresh()

            ' This counter is lowered in the cleanup Try after End Try. Every Exit Try lands
            ' there, so the count drops again on every path that leaves the first Try normally.
            messagelock += 1

            Try
                Dim t_out As Long
                Dim i As Integer
                ' 170 counts as "no reply yet". Resetting it before each send keeps the
                ' acknowledgement of the previous packet from ending the next wait at once.
                firm_ack = 170 'Reply Default
                If content = 0 Then
                    SendFWPacket(ubea, CShort(0), sequence, FWlengthtest, FWDatatest, sock)
                Else
                    SendFWPacket(ubea, CShort(3), sequence, FWlengthtest, FWDatatest, sock)
                End If

                ' t_out holds the send time. More than one MyTimer unit without a reply triggers
                ' one resend, and a second silent unit sets firm_ack to 99.
                t_out = CCoreHelper.MyTimer
                i = 0

                ' Nothing in this loop changes firm_ack except the timeout branch. The wait ends
                ' when the value changes while DoEvents pumps messages, or when the timer limit
                ' passes.
                Do
                    Application.DoEvents()
                    Waittime(7)
                    If firm_ack = 0 Then Exit Do
                    If firm_ack = 255 Then Exit Do
                    If firm_ack = 17 Then Exit Do
                    If CCoreHelper.MyTimer > t_out + 1 Then
                        ' echo allows exactly one resend of the first packet; the next expiry is
                        ' treated as a timeout.
                        If echo = False Then
                            echo = True
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            If content = 0 Then
                                SendFWPacket(ubea, CShort(0), sequence, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ubea, CShort(3), sequence, FWlengthtest, FWDatatest, sock)
                            End If
                            t_out = CCoreHelper.MyTimer
                        Else
                            firm_ack = 99
                            Exit Do
                        End If
                    End If
                Loop

                ' Results are checked in a fixed order: timeout 99, error 255, error 17, then any
                ' other nonzero value. Each sets fwresult and jumps with Exit Try to the cleanup
                ' block, skipping the rest of the upload.
                If firm_ack = 99 Then
                    fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ubea
                    SendArtFWMaster = 99
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                If firm_ack = 255 Then
                    fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                    SendArtFWMaster = 255
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                If firm_ack = 17 Then
                    fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea
                    SendArtFWMaster = 17
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                If firm_ack <> 0 Then
                    fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                    SendArtFWMaster = 0
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                ' sequence wraps from 255 to 0 because SendFWPacket stores it in the single
                ' BlockID byte via CByte. The offset moves to the next 1024-byte slice only after
                ' an acknowledgement, so every resend repeats the same slice.
                sequence = sequence + 1
                If sequence > 255 Then sequence = 0
                fwoffset = fwoffset + 1024

                ' excape carries a timeout out of the nested retry loops; each enclosing Do checks
                ' it and exits in turn.
                Dim excape As Boolean = False
                ' When pos is 1 this loop runs zero times, and the first packet is followed
                ' directly by the last.
                For package_number = 1 To pos - 1
                    firm_ack = 170 'Reply Default
                    If content = 0 Then
                        SendFWPacket(ubea, CShort(1), sequence, FWlengthtest, FWDatatest, sock)
                    Else
                        SendFWPacket(ubea, CShort(4), sequence, FWlengthtest, FWDatatest, sock)
                    End If
                    i = CCoreHelper.MyTimer

                    ' Retry ladder for a middle packet: the first send plus up to four resends.
                    ' Each resend follows more than one MyTimer unit of silence and is logged with
                    ' one to four asterisks. Silence after the fourth resend gives 99. Unlike the
                    ' first and last packets, this wait does not call Waittime.
                    Do
                        Application.DoEvents()
                        If firm_ack = 0 Then Exit Do
                        If firm_ack = 255 Then Exit Do
                        If firm_ack = 17 Then Exit Do
                        If CCoreHelper.MyTimer > i + 1 Then
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            CCoreHelper.DebugPrint("*")
                            If content = 0 Then
                                SendFWPacket(ubea, CShort(1), sequence, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ubea, CShort(4), sequence, FWlengthtest, FWDatatest, sock)
                            End If
                            i = CCoreHelper.MyTimer

                            Do
                                Application.DoEvents()
                                If firm_ack = 0 Then Exit Do
                                If firm_ack = 255 Then Exit Do
                                If firm_ack = 17 Then Exit Do
                                If CCoreHelper.MyTimer > i + 1 Then
                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                    CCoreHelper.DebugPrint("**")
                                    If content = 0 Then
                                        SendFWPacket(ubea, CShort(1), sequence, FWlengthtest, FWDatatest, sock)
                                    Else
                                        SendFWPacket(ubea, CShort(4), sequence, FWlengthtest, FWDatatest, sock)
                                    End If
                                    i = CCoreHelper.MyTimer

                                    Do
                                        Application.DoEvents()
                                        If firm_ack = 0 Then Exit Do
                                        If firm_ack = 255 Then Exit Do
                                        If firm_ack = 17 Then Exit Do
                                        If CCoreHelper.MyTimer > i + 1 Then
                                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                            CCoreHelper.DebugPrint("***")
                                            If content = 0 Then
                                                SendFWPacket(ubea, CShort(1), sequence, FWlengthtest, FWDatatest, sock)
                                            Else
                                                SendFWPacket(ubea, CShort(4), sequence, FWlengthtest, FWDatatest, sock)
                                            End If
                                            i = CCoreHelper.MyTimer

                                            Do
                                                Application.DoEvents()
                                                If firm_ack = 0 Then Exit Do
                                                If firm_ack = 255 Then Exit Do
                                                If firm_ack = 17 Then Exit Do
                                                If CCoreHelper.MyTimer > i + 1 Then
                                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                                    CCoreHelper.DebugPrint("****")
                                                    If content = 0 Then
                                                        SendFWPacket(ubea, CShort(1), sequence, FWlengthtest, FWDatatest, sock)
                                                    Else
                                                        SendFWPacket(ubea, CShort(4), sequence, FWlengthtest, FWDatatest, sock)
                                                    End If
                                                    i = CCoreHelper.MyTimer

                                                    Do
                                                        Application.DoEvents()
                                                        If firm_ack = 0 Then Exit Do
                                                        If firm_ack = 255 Then Exit Do
                                                        If firm_ack = 17 Then Exit Do
                                                        ' The innermost expiry sets both firm_ack = 99 and
                                                        ' excape, so every outer Do leaves and the checks
                                                        ' below report a timeout.
                                                        If CCoreHelper.MyTimer > i + 1 Then
                                                            firm_ack = 99
                                                            excape = True
                                                            Exit Do
                                                        End If
                                                    Loop
                                                    If excape Then Exit Do
                                                End If
                                            Loop
                                            If excape Then Exit Do
                                        End If
                                    Loop
                                    If excape Then Exit Do
                                End If
                            Loop
                            If excape Then Exit Do
                        End If
                    Loop

                    ' Same result order as for the first packet; any failure aborts the rest of
                    ' the upload.
                    If firm_ack = 99 Then
                        fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ubea
                        SendArtFWMaster = 99
                        i = 0
                        t_out = 0
                        Exit Try
                    End If

                    If firm_ack = 255 Then
                        fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                        SendArtFWMaster = 255
                        i = 0
                        t_out = 0
                        Exit Try
                    End If


                    If firm_ack = 17 Then
                        fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea
                        SendArtFWMaster = 17
                        i = 0
                        t_out = 0
                        Exit Try
                    End If


                    If firm_ack <> 0 Then
                        fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                        SendArtFWMaster = 0
                        i = 0
                        t_out = 0
                        Exit Try
                    End If

                    ' The bar is set only after an acknowledgement, so it shows confirmed packets
                    ' rather than sent ones.
                    mp.Value = package_number

                    sequence = sequence + 1
                    If sequence > 255 Then sequence = 0
                    fwoffset = fwoffset + 1024

                Next package_number

                ' The last packet uses type 2 or 5 and is accepted on reply 1 instead of 0. It
                ' allows more than five MyTimer units before its single resend.
                excape = False
                ' echo is cleared so the last packet gets its own one resend, independent of the
                ' first packet's.
                echo = False
                firm_ack = 170 'Reply Default
                If content = 0 Then
                    SendFWPacket(ubea, CShort(2), sequence, FWlengthtest, FWDatatest, sock)
                Else
                    SendFWPacket(ubea, CShort(5), sequence, FWlengthtest, FWDatatest, sock)
                End If
                t_out = CCoreHelper.MyTimer

                Do
                    Application.DoEvents()
                    Waittime(7)
                    If firm_ack = 1 Then Exit Do
                    If firm_ack = 255 Then Exit Do
                    If firm_ack = 17 Then Exit Do
                    If CCoreHelper.MyTimer > t_out + 5 Then
                        If echo = False Then
                            echo = True
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            If content = 0 Then
                                SendFWPacket(ubea, CShort(2), sequence, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ubea, CShort(5), sequence, FWlengthtest, FWDatatest, sock)
                            End If
                            t_out = CCoreHelper.MyTimer
                        Else
                            firm_ack = 99
                            Exit Do
                        End If
                    End If
                Loop

                If firm_ack = 99 Then
                    fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ubea
                    SendArtFWMaster = 99
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                If firm_ack = 255 Then
                    fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                    SendArtFWMaster = 255
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                If firm_ack = 17 Then
                    fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea
                    SendArtFWMaster = 17
                    i = 0
                    t_out = 0
                    Exit Try
                End If

                ' Reaching firm_ack = 1 is the only way the method returns 1.
                If firm_ack <> 1 Then
                    fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ubea
                    i = 0
                    t_out = 0
                    Exit Try
                Else
                    SendArtFWMaster = 1
                    i = 0
                    t_out = 0
                    Exit Try
                End If

            Catch ex_NullReferenceException As NullReferenceException

                ' Any exception in the upload ends here with 255. That includes a failed read of
                ' the image inside SendFWPacket, which happens outside that method's Try.
                mp.Dispose()

                If content = 0 Then
                    CCoreHelper.DebugPrint("NullReferenceException 0x1010D: " & My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ubea & ex_NullReferenceException.ToString)

                    fwresult = My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ubea & My.Resources.Strings.Str_Siehe_Debug_txt
                End If
                CCoreHelper.DebugPrint("NullReferenceException 0x1010E: " & My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea & ex_NullReferenceException.ToString)

                fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea & My.Resources.Strings.Str_Siehe_Debug_txt
                SendArtFWMaster = 255

            Catch ex As Exception

                mp.Dispose()

                If content = 0 Then
                    CCoreHelper.DebugPrint("Exception 0x1010F: " & My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ubea & ex.ToString)

                    fwresult = My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ubea & My.Resources.Strings.Str_Siehe_Debug_txt
                End If
                CCoreHelper.DebugPrint("Exception 0x10110: " & My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea & ex.ToString)

                fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ubea & My.Resources.Strings.Str_Siehe_Debug_txt
                SendArtFWMaster = 255

            End Try
            ' Runs after every Exit Try and after either catch. It lowers messagelock and removes
            ' the progress bar before the Using block disposes it.
            Try
                messagelock -= 1

                mp.Dispose()

            Catch ex_NullReferenceException As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x10025: " & ex_NullReferenceException.ToString)
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x10026: " & ex.ToString)
            End Try
        End Using 'progressbar
        sequence = 0
        pos = 0
        package_number = 0
        ubea = Nothing
       
        Return SendArtFWMaster
    End Function

#Region "ART_FW_DATA senden"

    ''' <summary>
    ''' Builds one 1064-byte packet. Bytes 0 to 13 are a fixed prefix, 14 and 15 hold Typ and
    ''' BlockID, 16 to 19 hold FWLength, 20 to 39 are zero, and 40 to 1063 carry 1024 image bytes
    ''' from fwoffset. The packet goes to ip on UDP port 6454 through ListenSocket(_sock). Send
    ''' errors are only logged, so only the caller's wait for an acknowledgement notices a lost
    ''' packet.
    ''' </summary>
    Public Sub SendFWPacket(ByVal ip As Object, ByVal Typ As Object, ByVal BlockID As Object, ByVal FWLength As Integer, ByVal Data As Object, ByVal _sock As Short)
        Dim ByteArray(1064) As Byte
        Dim tmpword As Short
        'Normale FW length (Firmwarelength)
        Dim byte1 As Long = (FWLength And &HFF000000) / &H1000000
        Dim byte2 As Long = (FWLength And &HFF0000) / &H10000
        Dim byte3 As Long = (FWLength And &HFF00&) / &H100
        Dim byte4 As Long = FWLength And CLng(&HFF&)
        'Header
        Array.Copy(New Byte() {&H41, &H72, &H74, &H2D, _
        &H4E, &H65, &H74, 0, &H0, &HF2, &H0, &HE, &H0, &H0, CByte(Typ), CByte(BlockID)}, 0, ByteArray, 0, 16)
        ByteArray(16) = byte1
        ByteArray(17) = byte2
        ByteArray(18) = byte3
        ByteArray(19) = byte4
        ' k runs from 1 to 20, clearing indices 20 to 39.
        For k As Short = 1 To 20
            ByteArray(k + 19) = 0
        Next

        ' Two bytes per step make a straight copy of Data(fwoffset) through Data(fwoffset + 1023).
        ' A read past the end of Data throws here, outside the Try, to the caller.
        For i As Integer = 0 To 1023 Step 2
                ByteArray(i + 40) = Data(fwoffset + i)
                ByteArray(i + 41) = Data(fwoffset + i + 1)
        Next

        ' &H428 is 1064, so only indices 0 to 1063 of the 1065-element buffer are sent.
        tmpword = &H428

        Try
            ListenSocket(_sock).Send(ByteArray, tmpword, New System.Net.IPEndPoint(System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(CStr(ip))), 6454))
        Catch ex_ObjectDisposedException As ObjectDisposedException
            CCoreHelper.DebugPrint("ObjectDisposedException 0x10027: " & ex_ObjectDisposedException.ToString)
        Catch ex_NullReferenceException As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10028: " & ex_NullReferenceException.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10029: " & ex.ToString)
        End Try

        ByteArray = Nothing
        tmpword = 0
        byte1 = 0
        byte2 = 0
        byte3 = 0
        byte4 = 0
    End Sub

    ''' <summary>
    ''' Sends the 14-byte poll built by Pollbytes to rip from each matching alleaddr entry. If rip
    ''' fails to parse, the method logs it and sends nothing.
    ''' </summary>
    Public Sub Poll_Send(ByVal rip As String, ByVal LocalIP As System.Net.IPAddress)

        Dim EndPoint2 As System.Net.IPEndPoint = Nothing

        Try
            EndPoint2 = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
        Catch ex_NullReferenceException As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x1002A: " & ex_NullReferenceException.ToString)
            Exit Sub
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x1002B: " & ex.ToString)
            Exit Sub
        End Try

        Try

            ' An entry qualifies when SameSubnet accepts its address, its mask and rip, and
            ' LocalIP equals its address. A parse failure on any entry reaches the outer catch, so
            ' later entries are skipped.
            For i As Short = 0 To alleaddr.Length - 1

                Dim ipb1 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(i).ipaddr))
                Dim ipb2 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(i).subnetaddr))
                Dim ipb3 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
                Dim ipb4 As IPAddress = LocalIP

                If SameSubnet(ipb1, ipb2, ipb3) And ipb4.Equals(ipb1) Then

                    ' A fresh UdpClient per matching entry is bound to that entry's address on
                    ' port 6454, so the packet leaves from that interface and port. ReuseAddress
                    ' is set before Bind so the bind can succeed even when another socket already
                    ' holds that port. Finally closes the client even if Bind or Send throws.
                    SendSocket = New System.Net.Sockets.UdpClient()
                    Try
                    SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)

                    Dim Ports As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                    SendSocket.Client.Bind(Ports)

                    ' Pollbytes receives DoDiag only when rip equals DoDiag; every other target
                    ' gets IPAddress.None.
                    If DoDiag.Equals(ipb3) Then
                        SendSocket.Send(Pollbytes(True, DoDiag), 14, EndPoint2)
                    Else
                        SendSocket.Send(Pollbytes(True, Net.IPAddress.None), 14, EndPoint2)
                    End If

                    Finally
                    SendSocket.Close()
                    End Try

                End If
                
            Next

        Catch ex_NullReferenceException As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x1002C: " & ex_NullReferenceException.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x1002D: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a 239-byte reply and sends it to rip once per matching alleaddr entry. Before each
    ''' send, that entry's IPv4 address and MAC are written into the shared buffer.
    ''' </summary>
    Public Sub SendArtPollReply(ByVal rip As String, ByVal LocalIP As System.Net.IPAddress)

        Dim EndPoint2 As System.Net.IPEndPoint = Nothing
        ' A parse failure here is only logged and the method carries on. The loop parses rip
        ' again, so that failure reaches the outer catch before anything is sent.
        Try
            EndPoint2 = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
        Catch ex_NullReferenceException As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10046: " & ex_NullReferenceException.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10047: " & ex.ToString)
        End Try

        Dim ms_ip As Byte() = New Byte(4) {}

        Dim ByteArray(1024) As Byte
        ' A fixed 26-byte start; bytes 10 to 13 inside it are overwritten for each interface
        ' below.
        Array.Copy(New Byte() {&H41, &H72, &H74, &H2D, _
        &H4E, &H65, &H74, 0, &H0, &H21, &H0, &H0, &H0, &H0, &H36, &H19, _
        &H1, &H7, &H0, &H0, &H0, &H0, &H0, &H0, &H53, &H4C}, 0, ByteArray, 0, 26)

        'FF Short Ziel Name  ARTNET Information
        Dim string1 As String = "DALDAREL GaltaLio"
        ' Writes 18 bytes at indices 26 to 43. Mid returns an empty string past the end of the
        ' text, and those positions become spaces (&H20). string1 has 17 characters, so byte 43 is
        ' a space.
        For i As Short = 1 To 18
            If Not Mid(string1, i, 1) = "" Then
                ByteArray(25 + i) = Asc(Mid(string1, i, 1))
            Else
                ByteArray(25 + i) = &H20
            End If
        Next

        'FF LONG Ziel Name ArtNet Information
        Dim string2 As String = "DALDAREL GaltaLio " & BUILD & " (" & My.Computer.Name & ")"
        ' Writes 64 bytes at indices 44 to 107: longer text is cut at 64 characters and shorter
        ' text is padded with spaces.
        For i As Short = 1 To 64
            Dim count1 As Integer = string2.Length
            If Not Mid(string2, i, 1) = "" Then
                ByteArray(43 + i) = Asc(Mid(string2, i, 1))
            Else
                ByteArray(43 + i) = &H20
            End If
            count1 = 0
        Next

        'ArtPollReply
        'FF LONG Ziel Name ArtNet Information
        Dim uptime As TimeSpan = DateTime.Now.Subtract(initialtime)
        ' The status text goes to indices 108 to 171. Split on "." drops the fractional seconds:
        ' an uptime of 2:03:04.5 prints as "02:03:04.5000000" and becomes "02:03:04".
        Dim string3 As String = "#0001 [0001] Up and running for " + uptime.ToString().Split(".")(0)
        For i As Short = 1 To 64
            If Not Mid(string3, i, 1) = "" Then
                ByteArray(107 + i) = Asc(Mid(string3, i, 1))
            Else
                ByteArray(107 + i) = &H20
            End If
        Next

        ' Fixed values fill 172 to 200 and 207 to 238. Indices 201 to 206 are left for the MAC
        ' written per interface.
        ByteArray(172) = 0
        ByteArray(173) = 0
        For i As Short = 174 To 177
            ByteArray(i) = 5
        Next
        For i As Short = 178 To 181
            ByteArray(i) = 8
        Next
        For i As Short = 182 To 199
            ByteArray(i) = 0
        Next
        ByteArray(200) = 5
        For i As Short = 207 To 238
            ByteArray(i) = 0
        Next

        Dim tmpword As Short

        ' 239 bytes, indices 0 to 238, are sent from the 1025-element buffer.
        tmpword = 239

        Try


            For count As Short = 0 To alleaddr.Length - 1

                Dim ipb1 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).ipaddr))
                Dim ipb2 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).subnetaddr))
                Dim ipb3 As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
                Dim ipb4 As IPAddress = LocalIP

                ' When wine is True, every entry whose subnet matches rip sends a reply, whatever
                ' LocalIP is. Otherwise LocalIP must also equal the entry's address, as in
                ' Poll_Send.
                If wine Then
                    If SameSubnet(ipb1, ipb2, ipb3) Then

                        ' For IPv4, GetAddressBytes yields four bytes, copied to indices 10 to 13.
                        ' Both the address and the MAC are rewritten for each sending entry, so no
                        ' earlier entry's values reach a later send.
                        ms_ip = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).ipaddr)).GetAddressBytes
                        For j As Short = 0 To 3
                            ByteArray(10 + j) = ms_ip(j)
                        Next

                        ' get Macadress
                        Dim ms_ma As String = alleaddr(count).macaddr
                        Dim ms_cma As Byte() = New Byte(5) {}
                        ' get_macadr receives the entry's macaddr text and the six-byte array; the
                        ' array's bytes are then copied to indices 201 to 206.
                        get_macadr(ms_ma, ms_cma)
                        For j As Short = 0 To 5
                            ByteArray(201 + j) = ms_cma(j)
                        Next

                        ' Same bind-then-send pattern as Poll_Send, closed in Finally even when
                        ' Bind or Send throws.
                        SendSocket = New System.Net.Sockets.UdpClient()
                        Try
                        SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                        Dim Ports As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).ipaddr)), 6454)
                        SendSocket.Client.Bind(Ports)
                        SendSocket.Send(ByteArray, tmpword, EndPoint2)
                        Finally
                        SendSocket.Close()
                        End Try

                    End If
                Else
                    ' Non-wine path: subnet match plus LocalIP equality, so at most the entries
                    ' whose address equals LocalIP reply.
                    If SameSubnet(ipb1, ipb2, ipb3) And ipb4.Equals(ipb1) Then

                        ms_ip = System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).ipaddr)).GetAddressBytes
                        For j As Short = 0 To 3
                            ByteArray(10 + j) = ms_ip(j)
                        Next

                        ' get Macadress
                        Dim ms_ma As String = alleaddr(count).macaddr
                        Dim ms_cma As Byte() = New Byte(5) {}
                        get_macadr(ms_ma, ms_cma)
                        For j As Short = 0 To 5
                            ByteArray(201 + j) = ms_cma(j)
                        Next

                        SendSocket = New System.Net.Sockets.UdpClient()
                        Try
                        SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                        Dim Ports As New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(count).ipaddr)), 6454)
                        SendSocket.Client.Bind(Ports)
                        SendSocket.Send(ByteArray, tmpword, EndPoint2)
                        Finally
                        SendSocket.Close()
                        End Try

                    End If
                End If

            Next count

        Catch ex_NullReferenceException As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10048: " & ex_NullReferenceException.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10049: " & ex.ToString)
        End Try

        uptime = Nothing
        ByteArray = Nothing
        tmpword = Nothing
        string1 = Nothing
        string2 = Nothing
        string3 = Nothing
        ms_ip = Nothing
    End Sub

#End Region

End Class
