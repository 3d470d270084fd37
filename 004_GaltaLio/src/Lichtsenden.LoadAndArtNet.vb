' Sets up the light-sending form and pushes DMX frames onto the network. On load it opens the sACN
' socket, fills 16 bytes of CID from fixed bytes, starttime and MAC, clears the 512 channel levels
' in kreis, and mirrors 32 of them into the vertical sliders and labels, starting at
' HScrollBar1.Value. senden_ArtDMX builds an ArtDmx packet from kreis and hands it to
' Socket_Send_BCast. That method sends the packet on port 6454 through each Mainform.ListenSocket
' whose interface Mainform.SameSubnet pairs with the target address. dispose closes the socket,
' detaches handlers, stops the jetzt timer and frees controls and arrays.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports System.Math
Imports GaltaLio.Helper.CCoreHelper

Partial Public Class Lichtsenden
    Implements IDisposable


    ''' <summary>
    ''' Starte den Art-Net-Stream und kümmere dich um den Socket und das alles...
    ''' </summary>
    Private Sub Lichtsenden_Load()

        ' The socket is opened before anything else. On every failure path the method shows the
        ' message, tears the form down with Dispose, releases one count of Mainform.messagelock
        ' and returns. It has to return because Dispose has just set kreis to Nothing and disposed
        ' pn, so the setup below could not run.
        Try
            sACNsocket = Open_sACN()
        Catch ex As SocketException
            MsgBox(ex.Message.ToString & vbNewLine & My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            DebugPrint("SocketException 0x9006C: " & ex.ToString)
            Exit Sub
        Catch ex As NullReferenceException
            MsgBox(ex.Message.ToString & vbNewLine & My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            DebugPrint("NullReferenceException 0x9006D: " & ex.ToString)
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message.ToString & vbNewLine & My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            DebugPrint("Exception 0x9006E: " & ex.ToString)
            Exit Sub
        End Try


        ' Bytes 0 to 7 of CID are fixed, and bytes 8 and 9 are the low and second byte of
        ' starttime. The loop below copies MAC into bytes 10 to 15. Example: starttime = 4660
        ' (0x1234) gives byte 8 = 0x34 and byte 9 = 4608 / 256 = 0x12.
        Array.Copy(New Byte() {45, 103, &H10, &H0, &H24, &HC1, &H11, &HDD, starttime And 255, (starttime And 65280) / (256)}, 0, CID, 0, 10)
        Dim cnt1 As Int16
        For cnt1 = 0 To 5
            CID(10 + cnt1) = MAC(0 + cnt1)
        Next

        ' All 512 channel levels start at 0, so the sliders and the first frames after load begin
        ' from zero.
        Dim cnt2 As Int16 = 0
        While (cnt2 <= 511)
            kreis(cnt2) = 0
            cnt2 += 1
        End While

        'Start

        HScrollBar1.Value = 0


        ' Exactly one protocol radio button ends up checked: one of two Art-Net choices, or sACN
        ' otherwise. The Art-Net branches show the universe, subnet and net-switch fields and
        ' differ only in which button is checked. The sACN branch shows its own universe field and
        ' a priority field instead. Setting Checked raises CheckedChanged, so any handler attached
        ' to that event runs here.
        If senden_proto_art2 Then
            RadioButton1.Checked = True
            TB_Universe_Art.Visible = True
            TB_Universe_ACN.Visible = False
            TB_Subnet_Art.Visible = True
            TB_NetSwitch_Art.Visible = True
            TB_Priority_ACN.Visible = False
            Lb_Subnet.Visible = True
            Lb_NetSwitch.Visible = True
            Lb_Priority.Visible = False

        ElseIf senden_proto_art10 Then
            RadioButton2.Checked = True
            TB_Universe_Art.Visible = True
            TB_Universe_ACN.Visible = False
            TB_Subnet_Art.Visible = True
            TB_NetSwitch_Art.Visible = True
            TB_Priority_ACN.Visible = False
            Lb_Subnet.Visible = True
            Lb_NetSwitch.Visible = True
            Lb_Priority.Visible = False

        Else

            RadioButton3.Checked = True
            TB_Universe_Art.Visible = False
            TB_Universe_ACN.Visible = True
            TB_Subnet_Art.Visible = False
            TB_NetSwitch_Art.Visible = False
            TB_Priority_ACN.Visible = True
            Lb_Subnet.Visible = False
            Lb_NetSwitch.Visible = False
            Lb_Priority.Visible = True
        End If

        ' Slider n shows kreis(HScrollBar1.Value + n - 1), a window of 32 channels. HScrollBar1
        ' was just set to 0, so this window is kreis(0) to kreis(31), all 0 at this point.
        ' Assigning a Value outside a slider's Minimum to Maximum range throws, so kreis values
        ' must fit the sliders.
        VScrollBar1.Value = kreis(HScrollBar1.Value + 0)
        VScrollBar2.Value = kreis(HScrollBar1.Value + 1)
        VScrollBar3.Value = kreis(HScrollBar1.Value + 2)
        VScrollBar4.Value = kreis(HScrollBar1.Value + 3)
        VScrollBar5.Value = kreis(HScrollBar1.Value + 4)
        VScrollBar6.Value = kreis(HScrollBar1.Value + 5)
        VScrollBar7.Value = kreis(HScrollBar1.Value + 6)
        VScrollBar8.Value = kreis(HScrollBar1.Value + 7)
        VScrollBar9.Value = kreis(HScrollBar1.Value + 8)
        VScrollBar10.Value = kreis(HScrollBar1.Value + 9)

        VScrollBar11.Value = kreis(HScrollBar1.Value + 10)
        VScrollBar12.Value = kreis(HScrollBar1.Value + 11)
        VScrollBar13.Value = kreis(HScrollBar1.Value + 12)
        VScrollBar14.Value = kreis(HScrollBar1.Value + 13)
        VScrollBar15.Value = kreis(HScrollBar1.Value + 14)
        VScrollBar16.Value = kreis(HScrollBar1.Value + 15)
        VScrollBar17.Value = kreis(HScrollBar1.Value + 16)
        VScrollBar18.Value = kreis(HScrollBar1.Value + 17)
        VScrollBar19.Value = kreis(HScrollBar1.Value + 18)
        VScrollBar20.Value = kreis(HScrollBar1.Value + 19)

        VScrollBar21.Value = kreis(HScrollBar1.Value + 20)
        VScrollBar22.Value = kreis(HScrollBar1.Value + 21)
        VScrollBar23.Value = kreis(HScrollBar1.Value + 22)
        VScrollBar24.Value = kreis(HScrollBar1.Value + 23)
        VScrollBar25.Value = kreis(HScrollBar1.Value + 24)
        VScrollBar26.Value = kreis(HScrollBar1.Value + 25)
        VScrollBar27.Value = kreis(HScrollBar1.Value + 26)
        VScrollBar28.Value = kreis(HScrollBar1.Value + 27)
        VScrollBar29.Value = kreis(HScrollBar1.Value + 28)
        VScrollBar30.Value = kreis(HScrollBar1.Value + 29)
        VScrollBar31.Value = kreis(HScrollBar1.Value + 30)
        VScrollBar32.Value = kreis(HScrollBar1.Value + 31)

        ' Labels are 1-based. With HScrollBar1.Value = 0 they read 1 to 32 for kreis(0) to
        ' kreis(31).
        LB_Kreis_0.Text = (HScrollBar1.Value + 1).ToString
        LB_Kreis_1.Text = (HScrollBar1.Value + 2).ToString
        LB_Kreis_2.Text = (HScrollBar1.Value + 3).ToString
        LB_Kreis_3.Text = (HScrollBar1.Value + 4).ToString
        LB_Kreis_4.Text = (HScrollBar1.Value + 5).ToString
        LB_Kreis_5.Text = (HScrollBar1.Value + 6).ToString
        LB_Kreis_6.Text = (HScrollBar1.Value + 7).ToString
        LB_Kreis_7.Text = (HScrollBar1.Value + 8).ToString
        LB_Kreis_8.Text = (HScrollBar1.Value + 9).ToString
        LB_Kreis_9.Text = (HScrollBar1.Value + 10).ToString

        LB_Kreis_10.Text = (HScrollBar1.Value + 11).ToString
        LB_Kreis_11.Text = (HScrollBar1.Value + 12).ToString
        LB_Kreis_12.Text = (HScrollBar1.Value + 13).ToString
        LB_Kreis_13.Text = (HScrollBar1.Value + 14).ToString
        LB_Kreis_14.Text = (HScrollBar1.Value + 15).ToString
        LB_Kreis_15.Text = (HScrollBar1.Value + 16).ToString
        LB_Kreis_16.Text = (HScrollBar1.Value + 17).ToString
        LB_Kreis_17.Text = (HScrollBar1.Value + 18).ToString
        LB_Kreis_18.Text = (HScrollBar1.Value + 19).ToString
        LB_Kreis_19.Text = (HScrollBar1.Value + 20).ToString

        LB_Kreis_20.Text = (HScrollBar1.Value + 21).ToString
        LB_Kreis_21.Text = (HScrollBar1.Value + 22).ToString
        LB_Kreis_22.Text = (HScrollBar1.Value + 23).ToString
        LB_Kreis_23.Text = (HScrollBar1.Value + 24).ToString
        LB_Kreis_24.Text = (HScrollBar1.Value + 25).ToString
        LB_Kreis_25.Text = (HScrollBar1.Value + 26).ToString
        LB_Kreis_26.Text = (HScrollBar1.Value + 27).ToString
        LB_Kreis_27.Text = (HScrollBar1.Value + 28).ToString
        LB_Kreis_28.Text = (HScrollBar1.Value + 29).ToString
        LB_Kreis_29.Text = (HScrollBar1.Value + 30).ToString

        LB_Kreis_30.Text = (HScrollBar1.Value + 31).ToString
        LB_Kreis_31.Text = (HScrollBar1.Value + 32).ToString

        pn.Visible = True
        pn.Focus()     '' Focus auf Panel damit wir die Tastaturbefehle auch abfangen

    End Sub

    ''' <summary>
    ''' Runs the full managed cleanup through dispose(True), then tells the GC not to call a
    ''' finalizer for this object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        dispose(True)
        GC.SuppressFinalize(Me) ' GC: Suppress finalization.
    End Sub
    Protected Overridable Sub dispose(ByVal disposing As Boolean)
        ' The socket is closed and cleared whether disposing is True or False. Clearing it makes a
        ' repeated call skip the Close.
        If Not (sACNsocket Is Nothing) Then sACNsocket.Close()
        sACNsocket = Nothing

        ' Only the managed path removes handlers and frees controls and arrays. Stopping jetzt and
        ' detaching OnTimedEvent before kreis is set to Nothing keeps the timer from ticking later
        ' against the cleared arrays.
        If disposing Then
            ' Free other state (managed objects).

            If Not (jetzt Is Nothing) Then
                jetzt.Enabled = False
                RemoveHandler jetzt.Tick, AddressOf OnTimedEvent
            End If

            RemoveHandler Btn_allean.Click, AddressOf Btn_allean_Click
            RemoveHandler Btn_alleaus.Click, AddressOf Btn_alleaus_Click
            RemoveHandler Btn_aufundab.Click, AddressOf Btn_aufundab_Click
            RemoveHandler Btn_16bitaufab.Click, AddressOf Btn_16bitaufab_Click

            RemoveHandler Btn_Treppe.Click, AddressOf Btn_Treppe_Click
            RemoveHandler Btn_Linien.Click, AddressOf Btn_Linien_Click
            RemoveHandler Btn_Laola.Click, AddressOf Btn_Laola_Click
            RemoveHandler Btn_Start.Click, AddressOf Btn_Start_Click

            RemoveHandler TB_Universe_Art.Leave, AddressOf TB_Universe_Art_Leave
            RemoveHandler TB_Universe_ACN.Leave, AddressOf TB_Universe_ACN_Leave

            RemoveHandler TB_Universe_ACN.KeyDown, AddressOf TB_Universe_ACN_keydown
            RemoveHandler TB_Universe_Art.KeyDown, AddressOf TB_Universe_Art_keydown

            RemoveHandler RadioButton2.CheckedChanged, AddressOf RadioButton2_click
            RemoveHandler RadioButton1.CheckedChanged, AddressOf RadioButton1_click

            RemoveHandler Timer1.Tick, AddressOf Timer1_Tick
            RemoveHandler Timer2.Tick, AddressOf Timer2_Tick

            RemoveHandler MasterScrollBar.ValueChanged, AddressOf MasterScrollBar_Scroll
            RemoveHandler HScrollBar1.ValueChanged, AddressOf HScrollBar1_Scroll
            RemoveHandler VScrollBar1.ValueChanged, AddressOf VScrollBar1_Scroll
            RemoveHandler VScrollBar2.ValueChanged, AddressOf VScrollBar2_Scroll
            RemoveHandler VScrollBar3.ValueChanged, AddressOf VScrollBar3_Scroll
            RemoveHandler VScrollBar4.ValueChanged, AddressOf VScrollBar4_Scroll
            RemoveHandler VScrollBar5.ValueChanged, AddressOf VScrollBar5_Scroll
            RemoveHandler VScrollBar6.ValueChanged, AddressOf VScrollBar6_Scroll
            RemoveHandler VScrollBar7.ValueChanged, AddressOf VScrollBar7_Scroll
            RemoveHandler VScrollBar8.ValueChanged, AddressOf VScrollBar8_Scroll
            RemoveHandler VScrollBar9.ValueChanged, AddressOf VScrollBar9_Scroll
            RemoveHandler VScrollBar10.ValueChanged, AddressOf VScrollBar10_Scroll

            RemoveHandler VScrollBar11.ValueChanged, AddressOf VScrollBar11_Scroll
            RemoveHandler VScrollBar12.ValueChanged, AddressOf VScrollBar12_Scroll
            RemoveHandler VScrollBar13.ValueChanged, AddressOf VScrollBar13_Scroll
            RemoveHandler VScrollBar14.ValueChanged, AddressOf VScrollBar14_Scroll
            RemoveHandler VScrollBar15.ValueChanged, AddressOf VScrollBar15_Scroll
            RemoveHandler VScrollBar16.ValueChanged, AddressOf VScrollBar16_Scroll
            RemoveHandler VScrollBar17.ValueChanged, AddressOf VScrollBar17_Scroll
            RemoveHandler VScrollBar18.ValueChanged, AddressOf VScrollBar18_Scroll
            RemoveHandler VScrollBar19.ValueChanged, AddressOf VScrollBar19_Scroll
            RemoveHandler VScrollBar20.ValueChanged, AddressOf VScrollBar20_Scroll

            RemoveHandler VScrollBar21.ValueChanged, AddressOf VScrollBar21_Scroll
            RemoveHandler VScrollBar22.ValueChanged, AddressOf VScrollBar22_Scroll
            RemoveHandler VScrollBar23.ValueChanged, AddressOf VScrollBar23_Scroll
            RemoveHandler VScrollBar24.ValueChanged, AddressOf VScrollBar24_Scroll
            RemoveHandler VScrollBar25.ValueChanged, AddressOf VScrollBar25_Scroll
            RemoveHandler VScrollBar26.ValueChanged, AddressOf VScrollBar26_Scroll
            RemoveHandler VScrollBar27.ValueChanged, AddressOf VScrollBar27_Scroll
            RemoveHandler VScrollBar28.ValueChanged, AddressOf VScrollBar28_Scroll
            RemoveHandler VScrollBar29.ValueChanged, AddressOf VScrollBar29_Scroll
            RemoveHandler VScrollBar30.ValueChanged, AddressOf VScrollBar30_Scroll
            RemoveHandler VScrollBar31.ValueChanged, AddressOf VScrollBar31_Scroll
            RemoveHandler VScrollBar32.ValueChanged, AddressOf VScrollBar32_Scroll

            ' The scan over Mainform.Controls runs exactly ten times. Each pass disposes every
            ' child still present in any control named "Lichtsenden", so a child not reached in
            ' one pass can be reached in a later one.
            Dim cnt As Int16 = 1
            While cnt <= 10
                For Each element As Control In Mainform.Controls
                    If element.Name.Equals("Lichtsenden") Then
                        For Each elem As Control In element.Controls
                            elem.Dispose()
                            elem = Nothing
                        Next
                    End If
                Next

                cnt += 1
            End While

            pn.Dispose()
            pn = Nothing

            If Not (jetzt Is Nothing) Then
                jetzt.Dispose()
                jetzt = Nothing
            End If


            ' After this, kreis, doublekreis, Muster, pn and jetzt are Nothing on this instance. A
            ' later senden_ArtDMX then hits a NullReferenceException on kreis, which its own
            ' handler logs instead of sending.
            kreis = Nothing
            doublekreis = Nothing
            Muster = Nothing


        Else

        End If
    End Sub

    ''' <summary>
    ''' Wird zum Senden der ArtNetFrames benötigt
    ''' </summary>
    ''' <param name="_data">Bytestream der Daten</param>
    ''' <param name="_len">Länge in Bytes</param>
    ''' <param name="rip">Senderadresse 2.255.255.255 bzw. 10.255.255.255</param>
    Public Sub Socket_Send_BCast(ByVal _data() As Byte, ByVal _len As Integer, ByVal rip As String)

        Dim ipend As IPEndPoint = Nothing          '' für die Socketverbindung zum Senden

        ' If rip cannot be parsed, the method logs the error and returns before any interface is
        ' tried.
        Try
            ' Port 6454 is the Art-Net UDP port.
            ipend = New IPEndPoint(IPAddress.Parse(prepare_to_parse(rip)), 6454)   '' Sender auf Subnetz 2 oder 10 oder ...
        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0x1002E: " & ex.ToString)
            Exit Sub
        Catch ex As Exception
            DebugPrint("Exception 0x1002F: " & ex.ToString)
            Exit Sub
        End Try

        Try
            ' Entries in Mainform.alleaddr are paired by index with Mainform.ListenSocket.
            ' Example: with two interfaces and only one on the target's net, one datagram goes
            ' out. An exception on any entry ends the loop, so later interfaces get nothing for
            ' this frame.
            For lcount As Int16 = 0 To Mainform.alleaddr.Length - 1
                Dim ln1 As System.Net.IPAddress = IPAddress.Parse(prepare_to_parse(CType(Mainform.alleaddr(lcount).ipaddr, String)))
                Dim ln2 As System.Net.IPAddress = IPAddress.Parse(prepare_to_parse(CType(Mainform.alleaddr(lcount).subnetaddr, String)))
                Dim sn As System.Net.IPAddress = IPAddress.Parse(prepare_to_parse(rip))
                If Mainform.SameSubnet(ln1, ln2, sn) Then
                    Mainform.ListenSocket(lcount).Send(_data, _len, ipend)  '' Frame verschicken
                End If
            Next

        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0x10030: " & ex.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10031: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Aktueller Stand wird gesendet, entweder via 10.255... oder 2.255...
    ''' </summary>
    ''' <param name="univ">Universenummer</param>
    ''' <param name="subn">Subnetz</param>
    ''' <param name="netswitch">Netzwerkpunkt</param>
    Public Sub senden_ArtDMX(ByVal univ As Integer, ByVal subn As Integer, ByVal netswitch As Integer, ByVal typ As String)

        Dim i As Int16
        Dim k As Int16
        ' Data holds 1025 bytes, but only the first len = 530 are sent: an 18-byte header followed
        ' by 512 channel bytes.
        Dim Data(1024) As Byte
        Dim len As Int16


        Try

            ' The first 12 bytes are a fixed header. Bytes 12 to 17 below are filled for each
            ' frame.
            Array.Copy(New Byte() {65, 114, 116, 45, 78, 101, 116, 0, 0, 80, 0, 14}, 0, Data, 0, 12)
            ' The sequence byte runs from 1 to 255, wraps back to 1 and is never written as 0.
            ' Example: sendcnt = 255 writes 255 and becomes 256, so the next call writes 1 and
            ' sets sendcnt to 2. A starting value such as 0 also restarts at 1.
            If sendcnt >= 1 And sendcnt < 256 Then
                Data(12) = sendcnt
                sendcnt += 1
            Else
                Data(12) = 1
                sendcnt = 2
            End If
            Data(13) = 0
            ' Byte 14 packs subn into the high nibble and univ into the low nibble. Example: subn
            ' = 1 and univ = 5 give 16 + 5 = 21 (0x15). Both must be 0 to 15 for the sum to fit in
            ' one byte. Byte 15 carries netswitch unchanged.
            Data(14) = (Val(subn) << 4) + Val(univ)
            Data(15) = netswitch
            ' Bytes 16 and 17 give the data length high byte first: 2 * 256 + 0 = 512 channels.
            ' This matches the loop below and len = 530 = 18 + 512.
            Data(16) = 2
            Data(17) = 0
            i = 0
            While (i <= 511)
                ' Each channel is kreis(i) scaled by masterscroll. The product is stored in a
                ' byte, so it has to stay within 0 to 255.
                Data(18 + i) = kreis(i) * masterscroll
                i += 1
            End While

            len = 530


            Try
                ' typ "2" or "10" sends to Mainform.Programmeinstellungen.LightIP when that is not
                ' Nothing, and otherwise to the matching default broadcast address. A set LightIP
                ' therefore overrides both choices. Any other typ sends nothing, and a Nothing typ
                ' raises an exception that is only logged.
                If typ.Equals("2") Then Socket_Send_BCast(Data, len, If(Mainform.Programmeinstellungen.LightIP, "2.255.255.255"))
                If typ.Equals("10") Then Socket_Send_BCast(Data, len, If(Mainform.Programmeinstellungen.LightIP, "10.255.255.255"))
            Catch ex As SocketException
                DebugPrint("SocketException 0x9006F: " & ex.ToString)
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x90070: " & ex.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x90071: " & ex.ToString)
            End Try


        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0x90072: " & ex.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x90073: " & ex.ToString)
        End Try

        i = 0
        k = 0
        Data = Nothing
        len = 0
    End Sub

End Class
