' Builds streaming-ACN (sACN) DMX packets for 512 channels and sends them by UDP to port 5568, and
' handles the panel's Escape key, header painting and the buttons that fill or animate the channel
' array. Both send methods read the shared kreis levels, scaled by masterscroll, and take priority
' and target address from Mainform, writing through the shared sACNsocket. The effect buttons run
' endless loops on the UI thread that pump messages with Application.DoEvents; clicking the same
' button again clears its flag and ends the loop. Each effect refuses to start while another
' effect flag is set. Escape and Button_1 both close the socket and dispose the object.
Imports System.Net
Imports System.Threading

Partial Public Class Lichtsenden
    Implements IDisposable

#Region "Senden"
    ''' <summary>
    ''' Fills one data packet for universe univ with sequence number seq and sends it; Version
    ''' chooses between a 638-byte layout with a 64-byte source name and a 602-byte layout with a
    ''' 32-byte source name. The universe is split high byte first: univ = 300 (&amp;H12C) gives
    ''' (300 And &amp;HFF00)/256 = 1 and 300 And &amp;HFF = 44. seq and every cid element are stored
    ''' as single bytes, so callers must keep them in 0..255 and pass at least 16 CID entries.
    ''' Failures are only logged through DebugPrint; nothing is returned or rethrown.
    ''' </summary>
    Sub senden_sACN(ByVal Version As acn_version, ByVal univ As Integer, ByVal cid() As Long, ByVal seq As Integer) '100 pct 16 bit
        Dim i_name As Short
        Dim sendeerror As Short
        ' Upper bound 1024 gives 1025 bytes, freshly zeroed on each call; only the first 638 or
        ' 602 bytes are sent.
        Dim sendpaket(1024) As Byte
        Dim ii_p_l As Short
        If Version = acn_version.release Then
            Try
                'Root Header 16 bytes + ACN Packet Identifier + (low byte : high byte LSB first)
                Array.Copy(New Byte() {&H0, &H10, &H0, &H0, &H41, &H53, &H43, &H2D, &H45, &H31, &H2E, &H31, &H37, &H0, &H0, &H0, _
                    &H72, &H6E, &H0, &H0, &H0, &H4}, 0, sendpaket, 0, 22)

                'Source CID (16 bytes)
                Dim ii As Short
                ' Bytes 22..37 carry the source CID, copied element by element from cid.
                For ii = 0 To 15
                    sendpaket(22 + ii) = cid(ii)
                Next

                ' Root Layer
                Array.Copy(New Byte() {&H72, &H58, &H0, &H0, &H0, &H2}, 0, sendpaket, 38, 6)

                'Source Name 64 byte lang .net string 
                Dim ii_name As String
                ii_name = "DALDAREL GaltaLio"

                Dim ii_namelength As Short
                ii_namelength = ii_name.Length
                ' Each character is converted with Asc and written from offset 44 onward; the next
                ' loop pads with zeros so the name field always covers offsets 44..107.
                For i_name = 0 To ii_namelength - 1
                    sendpaket(i_name + 44) = Asc(Mid(ii_name, i_name + 1, 1)) 'Mid is indexed by the character number (1 based)
                Next
                For i_name = ii_namelength To 63
                    sendpaket(i_name + 44) = 0
                Next

                'Priorität, Sequenznummer, Universe
                Array.Copy(New Byte() {Mainform.senden_prio_acn, 0, 0, seq, 0, (univ And &HFF00) / 256, univ And &HFF, _
                    &H72, &HB, &H2, &HA1, &H0, &H0, &H0, &H1, &H2, &H1, &H0}, 0, sendpaket, 108, 18)

                ' Dimmer 1 - 512
                For i_name = 0 To &H1FF
                    ' Channel i goes to offset 126 + i (&H7E), so channels 0..511 land at
                    ' 126..637, each multiplied by masterscroll before it is stored.
                    sendpaket(&H7E + i_name) = kreis(i_name) * masterscroll
                Next

                ' 638 = 126 header bytes plus 512 channel bytes; the priority, sequence and
                ' universe block sits at 108..125, right after the name.
                ii_p_l = 638

                'Kanal
                Try
                    ' The target is Programmeinstellungen.LightIP when it is not Nothing,
                    ' otherwise acn_ip; an unparsable address throws inside this inner Try and is
                    ' only logged, so no packet goes out for that call.
                    Dim sendep As New IPEndPoint(IPAddress.Parse(If(Mainform.Programmeinstellungen.LightIP, acn_ip)), 5568)
                    ' Send reports the number of bytes sent; if Send throws, sendeerror keeps its
                    ' default of 0.
                    sendeerror = sACNsocket.Send(sendpaket, ii_p_l, sendep)
                    sendep = Nothing
                Catch socketEx As Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x90074: " & socketEx.ToString)
                Catch nullEx As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x90075: " & nullEx.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x90076: " & ex.ToString)
                End Try

                If sendeerror = -1 Then
                    ii_namelength = Nothing
                    ii_name = Nothing
                    Exit Try
                End If
                ii_namelength = Nothing
                ii_name = Nothing

            Catch socketEx As Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x90077: " & socketEx.ToString)
            Catch nullEx As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x90078: " & nullEx.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x90079: " & ex.ToString)
            End Try

        Else

            'Version 0.14
            Try
                'Root Header 16 bytes + ACN Packet Identifier + (low byte : high byte LSB first)
                Array.Copy(New Byte() {&H0, &H10, &H0, &H0, &H41, &H53, &H43, &H2D, &H45, &H31, &H2E, &H31, &H37, &H0, &H0, &H0, _
                   &H72, &H4A, &H0, &H0, &H0, &H3}, 0, sendpaket, 0, 22)
                'Source CID (16 bytes)
                Dim ii As Short
                For ii = 0 To 15
                    sendpaket(22 + ii) = cid(ii)
                Next

                ' Root Layer
                Array.Copy(New Byte() {&H72, &H34, &H0, &H0, &H0, &H2}, 0, sendpaket, 38, 6)

                'Source Name 32 byte lang .net string 
                Dim ii_name As String
                ii_name = "DALDAREL GaltaLio"
                Dim ii_namelength As Short
                ii_namelength = ii_name.Length
                ' Same character copy as the release layout, but the name field here is only 32
                ' bytes, offsets 44..75.
                For i_name = 0 To ii_namelength - 1
                    sendpaket(i_name + 44) = Asc(Mid(ii_name, i_name + 1, 1)) 'Mid is indexed by the character number (1 based)
                Next
                For i_name = ii_namelength To 31
                    sendpaket(i_name + 44) = 0
                Next

                'Priorität, Sequenznummer, Universe
                Array.Copy(New Byte() {Mainform.senden_prio_acn, seq, (univ And &HFF00) / 256, univ And &HFF, _
                    &H72, &HA, &H2, &HA1, &H0, &H0, &H0, &H1, &H2, &H0}, 0, sendpaket, 76, 14)

                'Dimmer 1 - 512
                For i_name = 0 To &H1FF
                    ' In this layout channel data starts at offset 90 (&H5A), after the 14-byte
                    ' priority, sequence and universe block at 76..89, so channel 511 lands at
                    ' 601.
                    sendpaket(&H5A + i_name) = kreis(i_name) * masterscroll
                Next

                ' 602 = 90 header bytes plus 512 channel bytes.
                ii_p_l = 602

                'Kanal
                Try
                    Dim sendep As New IPEndPoint(IPAddress.Parse(If(Mainform.Programmeinstellungen.LightIP, acn_ip)), 5568)
                    sendeerror = sACNsocket.Send(sendpaket, ii_p_l, sendep)
                    sendep = Nothing
                Catch socketEx As Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x9007A: " & socketEx.ToString)
                Catch nullEx As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x9007B: " & nullEx.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x9007C: " & ex.ToString)
                End Try

                If sendeerror = -1 Then
                    ii_namelength = Nothing
                    ii_name = Nothing
                    Exit Try
                End If
                ii_namelength = Nothing
                ii_name = Nothing
            Catch socketEx As Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x9007D: " & socketEx.ToString)
            Catch nullEx As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x9007E: " & nullEx.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x9007F: " & ex.ToString)
            End Try
        End If  'version
        i_name = Nothing
        sendeerror = Nothing
        sendpaket = Nothing
        ii_p_l = Nothing
    End Sub

    ''' <summary>
    ''' Builds and sends the same packet as the release branch of senden_sACN, whatever Version
    ''' holds: 638 bytes, a 64-byte name and channel data from offset 126. The same byte-range rules
    ''' apply to seq, univ and cid, and errors are logged with their own codes.
    ''' </summary>
    Sub senden_sACN100(ByVal Version As acn_version, ByVal univ As Integer, ByVal cid() As Long, ByVal seq As Integer) ' 100 pct
        Dim i_name As Short
        Dim sendeerror As Short
        Dim sendpaket(1024) As Byte
        Dim ii_p_l As Short
        Try
            'Root Header 16 bytes + ACN Packet Identifier + (low byte : high byte LSB first)
            Array.Copy(New Byte() {&H0, &H10, &H0, &H0, &H41, &H53, &H43, &H2D, &H45, &H31, &H2E, &H31, &H37, &H0, &H0, &H0, _
                &H72, &H6E, &H0, &H0, &H0, &H4}, 0, sendpaket, 0, 22)

            'Source CID (16 bytes)
            Dim stpi As Short
            For stpi = 0 To 15
                sendpaket(22 + stpi) = cid(stpi)
            Next

            ' Root Layer
            Array.Copy(New Byte() {&H72, &H58, &H0, &H0, &H0, &H2}, 0, sendpaket, 38, 6)

            'Source Name 64 byte lang .net string 
            Dim ii_name As String
            ii_name = "DALDAREL GaltaLio"

            Dim ii_namelength As Short
            ii_namelength = ii_name.Length
            For i_name = 0 To ii_namelength - 1
                sendpaket(i_name + 44) = Asc(Mid(ii_name, i_name + 1, 1)) 'Mid is indexed by the character number (1 based)
            Next
            For i_name = ii_namelength To 63
                sendpaket(i_name + 44) = 0
            Next

            'Priorität, Sequenznummer, Universe
            Array.Copy(New Byte() {Mainform.senden_prio_acn, 0, 0, seq, 0, (univ And &HFF00) / 256, univ And &HFF, _
                &H72, &HB, &H2, &HA1, &H0, &H0, &H0, &H1, &H2, &H1, &H0}, 0, sendpaket, 108, 18)

            ' Dimmer 1 - 512
            For i_name = 0 To &H1FF
                sendpaket(&H7E + i_name) = kreis(i_name) * masterscroll
            Next

            ii_p_l = 638

            'Kanal
            Try
                Dim sendep As New IPEndPoint(IPAddress.Parse(If(Mainform.Programmeinstellungen.LightIP, acn_ip)), 5568)
                sendeerror = sACNsocket.Send(sendpaket, ii_p_l, sendep)
                sendep = Nothing
            Catch socketEx As Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x90080: " & socketEx.ToString)
            Catch nullEx As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x90081: " & nullEx.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x90082: " & ex.ToString)
            End Try

            If sendeerror = -1 Then
                ii_namelength = Nothing
                ii_name = Nothing
                Exit Try
            End If
            ii_namelength = Nothing
            ii_name = Nothing

        Catch socketEx As Net.Sockets.SocketException
            Helper.CCoreHelper.DebugPrint("SocketException 0x90083: " & socketEx.ToString)
        Catch nullEx As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x90084: " & nullEx.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x90085: " & ex.ToString)
        End Try
        i_name = Nothing
        sendeerror = Nothing
        sendpaket = Nothing
        ii_p_l = Nothing
    End Sub
#End Region

#Region "Paint"
    ''' <summary>
    ''' Paints the panel header: a diagonal gradient from the control colour to the dark control
    ''' colour over the area being repainted, then the localized title in bold at (18, 3).
    ''' </summary>
    Private Sub pn_paint_kopf(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myBrush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(e.ClipRectangle, SystemColors.Control, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(myBrush, e.ClipRectangle)
        myBrush.Dispose()
        Using kopffont As Font = MS_CODE.MyFont("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            e.Graphics.DrawString(My.Resources.Strings.Str_Lichtsenden, kopffont, Brushes.Black, 18, 3)
        End Using
    End Sub
#End Region

#Region "Keydown"
    ''' <summary>
    ''' Escape closes the sender: it clears _running, hides pn, disposes jetzt, leaves the multicast
    ''' group for acn_ip, closes the socket and releases one count of Mainform.messagelock before
    ''' disposing this object.
    ''' </summary>
    Sub pn_keydown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me._running = False
            Me.pn.Visible = False
            Me.jetzt.Dispose()
            Me.jetzt = Nothing
            If Me.sACNsocket IsNot Nothing Then
                Try
                    ' Leaving the group can throw; any error is ignored so the socket is still
                    ' closed below.
                    Me.sACNsocket.DropMulticastGroup(IPAddress.Parse(acn_ip))
                Catch Ex As Exception
                End Try
                Me.sACNsocket.Close()
            End If
            Me.sACNsocket = Nothing
            Mainform.messagelock -= 1S
            Me.Dispose()
        End If
    End Sub
#End Region

#Region "Buttons"
    ''' <summary>
    ''' Sets senden_proto_art2 and shows the Art universe, subnet and net-switch fields while hiding
    ''' the sACN universe and priority fields. Like the other handlers here, it does nothing while
    ''' an input text window is open.
    ''' </summary>
    Private Sub RadioButton1_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Me.senden_proto_art2 = True
            Me.senden_proto_art10 = False
            Me.TB_Universe_Art.Visible = True
            Me.TB_Universe_ACN.Visible = False
            Me.TB_Subnet_Art.Visible = True
            Me.TB_NetSwitch_Art.Visible = True
            Me.TB_Priority_ACN.Visible = False
            Me.Lb_Subnet.Visible = True
            Me.Lb_NetSwitch.Visible = True
            Me.Lb_Priority.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same field layout as RadioButton1, but sets senden_proto_art10 instead, so only one of the
    ''' two Art flags is true.
    ''' </summary>
    Private Sub RadioButton2_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Me.senden_proto_art2 = False
            Me.senden_proto_art10 = True
            Me.TB_Universe_Art.Visible = True
            Me.TB_Universe_ACN.Visible = False
            Me.TB_Subnet_Art.Visible = True
            Me.TB_NetSwitch_Art.Visible = True
            Me.TB_Priority_ACN.Visible = False
            Me.Lb_Subnet.Visible = True
            Me.Lb_NetSwitch.Visible = True
            Me.Lb_Priority.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Clears both Art flags and swaps the visible fields to the sACN universe and priority boxes.
    ''' </summary>
    Private Sub RadioButton3_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Me.senden_proto_art2 = False
            Me.senden_proto_art10 = False
            Me.TB_Universe_Art.Visible = False
            Me.TB_Universe_ACN.Visible = True
            Me.TB_Subnet_Art.Visible = False
            Me.TB_NetSwitch_Art.Visible = False
            Me.TB_Priority_ACN.Visible = True
            Me.Lb_Subnet.Visible = False
            Me.Lb_NetSwitch.Visible = False
            Me.Lb_Priority.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Closes only when messagelock is exactly 1, dropping it to 0 first; with any other count the
    ''' click is ignored.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_1.Click
        If Not Mainform.exist_inputtext_window = True Then
            If Mainform.messagelock = 1 Then
                Mainform.messagelock -= 1S
                Helper.CCoreHelper.DebugPrint("Mainform.messagelock32=" & Mainform.messagelock.ToString)
                ' A running effect is stopped by calling its own click handler: with its flag
                ' already true, the handler takes its stop branch, clears the flag and zeros the
                ' channels, and the effect's DoEvents loop then ends.
                If schrift_on = True Then
                    Me.Btn_Schrift_Click(Nothing, Nothing)
                End If

                If aufab_on = True Then
                    Me.Btn_aufundab_Click(Nothing, Nothing)
                End If

                If s16bitaufab_on = True Then
                    Me.Btn_16bitaufab_Click(Nothing, Nothing)
                End If

                If laola = True Then
                    Me.Btn_Laola_Click(Nothing, Nothing)
                End If
                heartbeat = False

                ' Every exception path still calls Close, so the socket is closed whether or not
                ' leaving the multicast group succeeds.
                Try
                    sACNsocket.DropMulticastGroup(IPAddress.Parse(acn_ip))
                    sACNsocket.Close()
                Catch Ex As Net.Sockets.SocketException
                    sACNsocket.Close()
                Catch Ex As NullReferenceException
                    sACNsocket.Close()
                Catch Ex As Exception
                    sACNsocket.Close()
                End Try

                Mainform.TreeView1.SelectedNode = Nothing
                Mainform.Picture1.Visible = False
                Me._running = False
                Me.dispose(True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets all 512 channels to full (255) and redraws; the null check skips the writes if kreis
    ''' does not exist.
    ''' </summary>
    Private Sub Btn_allean_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Dim ll As Short
            For ll = 0 To &H1FF
                If Me.kreis IsNot Nothing Then
                    Me.kreis(ll) = 255
                End If
            Next
            Me.View_Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Sets all 512 channels to 0 and redraws.
    ''' </summary>
    Private Sub Btn_alleaus_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Dim ll As Short
            For ll = 0 To &H1FF
                If Me.kreis IsNot Nothing Then
                    Me.kreis(ll) = 0
                End If
            Next
            Me.View_Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the proportional up/down fade. Starting copies the current levels into doublekreis
    ''' (working values) and Muster (the pattern), finds the highest lit channel, then moves every
    ''' channel up to it between 0 and its Muster level until the flag is cleared. The stop branch
    ''' leaves all channels at 0.
    ''' </summary>
    Private Sub Btn_aufundab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ii As Integer
        Dim i2 As Integer

        If Not Mainform.exist_inputtext_window = True Then
            If schrift_on = True Or s16bitaufab_on = True Or heartbeat = True Or laola = True Then
            Else
                If aufab_on = True Then
                    aufab_on = False
                    Me.Btn_aufundab.ForeColor = Color.Black
                    For ii = 0 To &H1FF
                        If Me.kreis IsNot Nothing Then
                            Me.kreis(ii) = 0
                        End If
                    Next
                    View_Refresh()
                    ' &H200 (512) is past the last channel index and marks that no top channel is
                    ' known; the start branch tests for it.
                    maxkreis = &H200
                Else                        '## Action StartStop
                    aufab_on = True
                    Me.Btn_aufundab.ForeColor = Color.DarkRed
                    For ii = 0 To &H1FF
                        If Me.kreis IsNot Nothing And Me.doublekreis IsNot Nothing Then
                            doublekreis(ii) = kreis(ii)
                            Muster(ii) = kreis(ii)      'einmal zu kopieren reicht für immer so lange nicht alles dunkel wird
                        End If
                    Next
                    ' The scan runs from channel 511 downward, so maxkreis becomes the highest
                    ' channel above zero and maxkreiswert its level; channels above maxkreis are
                    ' never changed by the loop.
                    For i2 = &H1FF To 0 Step -1
                        If Me.kreis IsNot Nothing And Me.doublekreis IsNot Nothing Then
                            If doublekreis(i2) > 0.0R Then
                                maxkreis = i2
                                maxkreiswert = doublekreis(i2)
                                Exit For
                            End If
                        End If
                    Next i2

                    ' If every channel is 0, the scan leaves maxkreis unchanged, so this test
                    ' relies on maxkreis already being &H200 from a stop or from this branch; an
                    ' info message is then shown and the effect does not start.
                    If maxkreis = &H200 Then
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Mindestens_ein_Kreis_muss_gesetzt_sein, 2000, Color.Pink)
                        aufab_on = False
                        Me.View_Refresh()
                        Me.Btn_aufundab.ForeColor = Color.Black
                        maxkreis = &H200
                    Else
                        Dim runter As Boolean = True
                        Me.Btn_Start.Focus()    '##Then Start
                        ' The loop runs on the UI thread and keeps the form responsive through
                        ' DoEvents. A second click clears aufab_on, and the loop stops before it
                        ' writes the next channel.
                        While True
                            Application.DoEvents()
                            If Not Me.aufab_on Then Exit While
                            For i2 = 0 To maxkreis
                                If Not Me.aufab_on Then Exit For
                                If Me.kreis IsNot Nothing And Me.doublekreis IsNot Nothing Then
                                    If runter = True Then                           'runter
                                        ' Each channel moves 2 * _aufab_schrittweite * Muster/255
                                        ' per pass, so all channels reach 0 together and climb
                                        ' back to their own Muster levels together. With a step of
                                        ' 5, a channel at 255 moves 10 per pass and one at 51
                                        ' moves 2; both need 25.5 passes, clamped at the 26th.
                                        Me.doublekreis(i2) = Me.doublekreis(i2) - (2 * Me._aufab_schrittweite * (Me.Muster(i2) / 255))
                                        If Me.doublekreis(i2) < 0.0R Then
                                            Me.doublekreis(i2) = 0.0R
                                        End If
                                        If Me.doublekreis(i2) > 255 Then
                                            Me.doublekreis(i2) = 255
                                        End If
                                        ' kreis gets the truncated value while doublekreis keeps
                                        ' the fraction, so steps below 1 still add up over several
                                        ' passes.
                                        kreis(i2) = Math.Truncate(Me.doublekreis(i2))
                                        Application.DoEvents()
                                    Else                                        'rauf
                                        Me.doublekreis(i2) = Me.doublekreis(i2) + (2 * Me._aufab_schrittweite * (Me.Muster(i2) / 255))
                                        If Me.doublekreis(i2) < 0.0R Then
                                            Me.doublekreis(i2) = 0.0R
                                        End If
                                        If Me.doublekreis(i2) > 255 Then
                                            Me.doublekreis(i2) = 255
                                        End If
                                        Me.kreis(i2) = Math.Truncate(Me.doublekreis(i2))
                                        Application.DoEvents()
                                    End If
                                End If
                            Next
                            If Me.kreis IsNot Nothing And Me.doublekreis IsNot Nothing Then
                                ' Only the top channel maxkreis decides direction: the fade turns
                                ' upward once it reaches 0 and downward once it is back at its
                                ' start level maxkreiswert.
                                If doublekreis(maxkreis) <= 0.0R Then
                                    doublekreis(maxkreis) = 0.0R
                                    runter = False      'rauf
                                End If
                                If doublekreis(maxkreis) >= maxkreiswert Then
                                    doublekreis(maxkreis) = maxkreiswert
                                    runter = True       'runter
                                End If
                            End If
                            ' Pause between passes: Waittime(2000) when speed is 0, otherwise 1000
                            ' + speed, so speed 500 gives Waittime(1500).
                            If Mainform.speed = 0.0R Then               '0 Die Rotationsgeschwindigkeit entspricht der Wartezeit
                                Waittime(2000)
                            Else
                                Waittime(1000 + Mainform.speed)
                            End If
                            View_Refresh()
                        End While               '##Wend Stop
                        Me.View_Refresh()
                        runter = Nothing
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles the 16-bit ramp. Channels form coarse/fine pairs in blocks of four: fine 1 with
    ''' coarse 0 moves by _aufab_schrittweite, fine 3 with coarse 2 by twice that, and likewise 5/4,
    ''' 7/6 and so on. Starting zeros all channels; the loop repeats until a second click clears
    ''' s16bitaufab_on and, unlike the fade, has no wait between passes.
    ''' </summary>
    Private Sub Btn_16bitaufab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ii As Integer
        Dim ii2 As Integer
        Dim kreis1 As Boolean
        Dim kreis0 As Boolean
        Dim kreis1_0runter As Boolean
        Dim kreis0_1runter As Boolean
        If Not Mainform.exist_inputtext_window = True Then
            If schrift_on = True Or aufab_on = True Or heartbeat = True Or laola = True Then
            Else

                If s16bitaufab_on = True Then
                    s16bitaufab_on = False
                    Me.Btn_16bitaufab.ForeColor = Color.Black
                    For ii = 0 To &H1FF
                        If Me.kreis IsNot Nothing Then
                            Me.kreis(ii) = 0
                        End If
                    Next
                    View_Refresh()
                Else                    '##Action StartStop
                    For ii = 0 To &H1FF
                        If Me.kreis IsNot Nothing Then
                            Me.kreis(ii) = 0
                        End If
                    Next
                    s16bitaufab_on = True
                    Me.Btn_16bitaufab.ForeColor = Color.DarkRed
                    Me.Btn_16bitaufab.ForeColor = Color.DarkRed
                    Me.Btn_Start.Focus()            ' Then Start
                    kreis1 = False
                    kreis0 = False
                    While True
                        Application.DoEvents()
                        If Not s16bitaufab_on Then Exit While
                        For ii2 = 1 To 511 Step 4
                            If Me.kreis IsNot Nothing Then
                                If kreis1 = True Then                           '**runter
                                    Me.kreis(ii2) = Me.kreis(ii2) - Me._aufab_schrittweite
                                    ' Falling: when the fine value drops below 0, it is set to 255
                                    ' and the coarse channel loses 1; a coarse value below 0 is
                                    ' held at 0 and the group switches to rising.
                                    If Me.kreis(ii2) < 0 Then
                                        Me.kreis(ii2) = 255
                                        Me.kreis(ii2 - 1) -= 1S
                                        If Me.kreis(ii2 - 1) < 0 Then
                                            Me.kreis(ii2 - 1) = 0S
                                            kreis1_0runter = False
                                        End If
                                    End If
                                Else                                            '**rauf
                                    Me.kreis(ii2) = Me.kreis(ii2) + Me._aufab_schrittweite
                                    ' Rising: when the fine value passes 255, it restarts at 0
                                    ' with the remainder dropped, and the coarse value gains 1.
                                    ' For this first pair the coarse value is capped at 25: with a
                                    ' step of 5, fine 255 becomes 260, so fine goes to 0, coarse
                                    ' 25 goes to 26, is set back to 25 and the group turns.
                                    If Me.kreis(ii2) > 255 Then
                                        Me.kreis(ii2) = 0S
                                        Me.kreis(ii2 - 1) += 1S
                                        If Me.kreis(ii2 - 1) > 25 Then
                                            Me.kreis(ii2 - 1) = 25S
                                            kreis1_0runter = True
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Direction flags are copied only after the whole pass, so every pair in
                        ' the group changes direction on the next pass together.
                        kreis1 = kreis1_0runter
                        For ii2 = 3 To &H1FF Step 4
                            If Me.kreis IsNot Nothing Then
                                If kreis0 = True Then                           '**runter
                                    Me.kreis(ii2) = Me.kreis(ii2) - (2 * Me._aufab_schrittweite)
                                    If Me.kreis(ii2) < 0 Then
                                        Me.kreis(ii2) = 255
                                        Me.kreis(ii2 - 1) -= 1S
                                        If Me.kreis(ii2 - 1) < 0 Then
                                            Me.kreis(ii2 - 1) = 0S
                                            kreis0_1runter = False
                                        End If
                                    End If
                                Else                                            '** rauf
                                    Me.kreis(ii2) = Me.kreis(ii2) + (2 * Me._aufab_schrittweite)
                                    If Me.kreis(ii2) > 255 Then
                                        Me.kreis(ii2) = 0S
                                        Me.kreis(ii2 - 1) += 1S
                                        ' The second pair uses the full coarse range, turning only
                                        ' after coarse passes 255.
                                        If Me.kreis(ii2 - 1) > 255 Then
                                            Me.kreis(ii2 - 1) = 255S
                                            kreis0_1runter = True
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        kreis0 = kreis0_1runter
                        View_Refresh()
                    End While           '##Wend Stop
                    View_Refresh()
                    kreis0 = False
                    kreis1 = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a repeating 8-channel staircase: channel n gets (n Mod 8) * 36, so channels 0..7 hold
    ''' 0, 36, 72 ... 252 and channel 9 holds 36.
    ''' </summary>
    Private Sub Btn_Treppe_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Me.Btn_Start.Focus()
            Dim ll1 As Short
            Dim ll As Short
            For ll = 0 To &H1FF
                If Me.kreis IsNot Nothing Then
                    If ll1 < 8 Then
                        Me.kreis(ll) = ll1 * 36
                    Else
                        Me.kreis(ll) = ll1 * 36 - 1
                    End If
                End If
                ll1 += 1S
                If ll1 = 8 Then ll1 = 0
            Next
            Me.View_Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Alternating lines: even channels 255, odd channels 0; the loop ends at 510 so ll + 1 reaches
    ''' 511 as the last index.
    ''' </summary>
    Private Sub Btn_Linien_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Mainform.exist_inputtext_window = True Then
            Me.Btn_Start.Focus()
            Dim ll As Short
            For ll = 0 To &H1FE Step 2
                If Me.kreis IsNot Nothing Then
                    Me.kreis(ll) = 255
                    Me.kreis(ll + 1) = 0
                End If
            Next
            Me.View_Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Toggles a running wave. An 18-entry brightness table with zero at both ends is swept from
    ''' channel 0 to 511, head at channel start and tail trailing toward channel 0, then run off the
    ''' top end; the cycle repeats until a second click clears laola. Thread.Sleep(50) blocks the UI
    ''' thread between steps, so clicks are handled only at the DoEvents calls.
    ''' </summary>
    Private Sub Btn_Laola_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Wellenmuster() As Byte
        Dim start As Short
        Dim n As Short

        If Not Mainform.exist_inputtext_window = True Then
            If schrift_on = True Or aufab_on = True Or s16bitaufab_on = True Or heartbeat = True Then
            Else
                If Me.laola = True Then
                    Me.laola = False
                    For n = 0 To &H1FF
                        Me.kreis(n) = 0
                    Next
                    Me.Btn_Laola.ForeColor = Color.Black
                    Me.Btn_Laola.UseVisualStyleBackColor = True
                    Me.View_Refresh()
                Else
                    Me.laola = True
                    Me.Btn_Laola.ForeColor = Color.DarkRed
                    Wellenmuster = New Byte() {0, &H29, &HD6, &HFF, &HEB, &HDF, &HBE, &H9B, _
                                            &H7C, &H68, &H53, &H44, &H31, &H25, &H18, &HE, _
                                            &H5, 0}
                    Me.Btn_Start.Focus()
                    While True
                        For start = 0 To &H1FF
                            Thread.Sleep(50)
                            ' Each step rewrites every channel up to start: channel n gets table
                            ' entry start - n, or 0 once it is more than 17 channels behind the
                            ' head. At start = 20, channel 20 gets entry 0, channel 3 gets entry
                            ' 17 and channels 0..2 get 0.
                            For n = 0 To start
                                If start - n > Wellenmuster.Length - 1 Then
                                    If Me.kreis IsNot Nothing Then
                                        Me.kreis(n) = 0       'Hintergrundfarbe
                                    End If
                                Else
                                    If Me.kreis IsNot Nothing Then
                                        Me.kreis(n) = Wellenmuster(start - n)
                                    End If
                                End If
                                Application.DoEvents()
                                ' The GoTo leaves both nested loops and the While at once when a
                                ' click during DoEvents has cleared laola.
                                If Me.laola = False Then GoTo endlauf
                            Next
                            Me.View_Refresh()
                        Next
                        Me.View_Refresh()

                        For start = 0 To Wellenmuster.Length - 1
                            Thread.Sleep(50)
                            ' Exit phase: the last 17 - start channels show the table's tail, with
                            ' channel n getting entry 512 - n + start. With start 0, channel 495
                            ' gets entry 17 and channel 511 gets entry 1; with start 17 the range
                            ' is empty.
                            For n = &H200 - Wellenmuster.Length + 1 + start To &H1FF
                                If Me.kreis IsNot Nothing Then
                                    Me.kreis(n) = Wellenmuster(&H200 - n + start)
                                End If
                                Application.DoEvents()
                                If Me.laola = False Then GoTo endlauf
                            Next
                            Me.View_Refresh()
                        Next
                    End While
endlauf:
                    Wellenmuster = Nothing
                    Me.View_Refresh()
                End If
            End If
        End If
    End Sub

#End Region

End Class
