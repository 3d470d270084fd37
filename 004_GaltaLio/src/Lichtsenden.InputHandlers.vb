' Handles the user input of the light-sending form. Two toggle buttons run animations that write
' straight into the 512-cell kreis buffer, read as 16 rows of 32 cells with index = row*32 +
' column, and call View_Refresh after changes. A Start/Stop button joins or leaves an sACN
' multicast group and switches Timer2. Validators for the universe, subnet, net-switch and
' priority text boxes copy accepted values into Mainform's senden_ fields. Both animations loop on
' the UI thread and pump messages with Application.DoEvents, so a second click on the same button
' can clear the flag that ends the loop.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GaltaLio.Helper
Partial Public Class Lichtsenden
    Implements IDisposable
    ''' <summary>
    ''' Toggles the heartbeat animation. A first click enters a loop that never ends by itself; it
    ''' polls heartbeat after every cell write. A second click, dispatched through DoEvents, takes
    ''' the early branch below: it clears kreis and sets heartbeat False, and the running loop then
    ''' jumps to fertig.
    ''' </summary>
    Private Sub Btn_Heartbeat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.exist_inputtext_window = True Then
            Exit Sub
        End If

        ' Refuses to start while another animation mode owns kreis.
        If schrift_on = True Or aufab_on = True Or s16bitaufab_on = True Or laola = True Then Exit Sub
        If heartbeat = True Then
            heartbeat = False
            For k As Int16 = 0 To 511
                kreis(k) = 0
            Next
            Btn_Heartbeat.ForeColor = Color.Black
            Btn_Heartbeat.UseVisualStyleBackColor = True
            View_Refresh()
            Exit Sub
        End If
        heartbeat = True
        Btn_Heartbeat.ForeColor = Color.DarkRed
        ' A 24-step brightness trail: index 0 is the cell at the head, indexes 3 and 4 are
        ' brightest, and index 23 is dark again.
        Dim intensity() As Byte = New Byte() {0, 41, 214, 255, 255, 240, 224, 204, 189, 172, 156, 139, 133, 128, 124, 112, 97, 90, 68, 54, 41, 31, 15, 0}
        ' For each of the 32 columns, a height counted from the bottom row. Column c is drawn at
        ' row 15 - think(c), which is cell 32*(15 - think(c)) + c.
        Dim think() As Byte = New Byte() {1, 2, 4, 13, 15, 1, 3, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 1, 2, 4, 13, 15, 1, 3, 2, 2, 2, 2}
        Btn_Start.Focus()
        Dim i As Int16
        Dim j As Integer
        Dim Push As Int16
        While True
            ' Phase one moves the head across the grid one step every 50 ms. Only j from 256 to
            ' 287 maps to a column (j - 256). Cells more than 23 steps behind the head are set to
            ' 0, and the rest get intensity(i - j). Example i = 260: columns 4, 3, 2, 1, 0 receive
            ' 0, 41, 214, 255, 255, and column 0 lands at 32*(15-1)+0 = 448.
            For i = 257 To 288
                Thread.Sleep(50)
                For j = 0 To i
                    If i - j > intensity.Length - 1 Then
                        If j >= 256 And j < 288 Then

                            If Not kreis Is Nothing Then kreis(32 * (15 - think(j - 256)) + (j - 256)) = 0

                            Application.DoEvents()
                            If heartbeat = False Then GoTo fertig
                        End If
                    Else
                        If j >= 256 And j < 288 Then

                            If Not kreis Is Nothing Then kreis(32 * (15 - think(j - 256)) + (j - 256)) = intensity(i - j)
                            Application.DoEvents()
                            If heartbeat = False Then GoTo fertig
                        End If
                    End If
                Next
                View_Refresh()
            Next
            ' Phase two fades the trail after the head has left the grid. Each Push raises the
            ' intensity index for every remaining column by one and moves the first written column
            ' right by one. Push = 0 gives column 10 intensity(23) = 0 and column 31 intensity(2)
            ' = 214; Push = 21 writes only column 31 with 0; from Push = 22 on no column is
            ' written.
            For Push = 0 To intensity.Length - 1
                Thread.Sleep(50)
                For j = 289 - intensity.Length + 1 + Push To 288
                    If j >= 256 And j < 288 Then

                        If Not kreis Is Nothing Then kreis(32 * (15 - think(j - 256)) + (j - 256)) = intensity(289 - j + Push)
                        Application.DoEvents()
                        If heartbeat = False Then GoTo fertig
                    End If
                Next
                View_Refresh()
            Next
        End While
' Reached only by GoTo once heartbeat is False; the click that stopped the loop has already
' cleared kreis.
fertig:
        think = Nothing
        intensity = Nothing
        View_Refresh()
        Btn_Heartbeat.ForeColor = Color.Black

    End Sub
    ''' <summary>
    ''' Toggles sending. The five text fields are copied to Mainform first. The multicast address is
    ''' rebuilt each time from the ACN universe as 239.255.&lt;high byte&gt;.&lt;low byte&gt;. For
    ''' universe 300: 300 And &amp;HFF00 = 256, /256 = 1, and 300 And &amp;HFF = 44, giving
    ''' 239.255.1.44.
    ''' </summary>
    Private Sub Btn_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.exist_inputtext_window = True Then
            Exit Sub
        End If

        Mainform.senden_univ_acn = Val(TB_Universe_ACN.Text)
        Mainform.senden_prio_acn = Val(TB_Priority_ACN.Text)
        Mainform.senden_univ_art = Val(TB_Universe_Art.Text)
        Mainform.senden_subn_art = Val(TB_Subnet_Art.Text)
        Mainform.senden_netswitch_art = Val(TB_NetSwitch_Art.Text)
        Dim teil2 As String
        Dim teil3 As String

        teil2 = ((Val(TB_Universe_ACN.Text) And &HFF00) / 256).ToString
        teil3 = (Val(TB_Universe_ACN.Text) And &HFF).ToString
        acn_ip = "239.255." & teil2 & "." & teil3

        ' Stopping. The input fields are disabled while sending, so the address rebuilt above
        ' matches the group joined at start. Socket errors are only logged, and the form returns
        ' to its idle state even if leaving the group fails.
        If startflag = True Then
            startflag = False
            View_Refresh()
            Btn_Start.Text = "Start"
            Btn_Start.ForeColor = Color.Black
            Timer2.Enabled = False
            Try
                sACNsocket.DropMulticastGroup(IPAddress.Parse(acn_ip))
            Catch ex As SocketException
                CCoreHelper.DebugPrint("SocketException 0x9008C: " & ex.ToString())
            Catch ex As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x9008D: " & ex.ToString())
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x9008E: " & ex.ToString())
            End Try
            RadioButton1.Enabled = True
            RadioButton2.Enabled = True
            TB_Universe_Art.Enabled = True
            TB_Universe_ACN.Enabled = True
            TB_Subnet_Art.Enabled = True
            TB_Priority_ACN.Enabled = True
            TB_NetSwitch_Art.Enabled = True
            Lb_Universe.Enabled = True
            Lb_Subnet.Enabled = True
            Lb_Priority.Enabled = True
            Lb_NetSwitch.Enabled = True
        Else
            ' Starting. Inputs are locked before joining, so the universe cannot change under the
            ' joined group. Each exception from the join is caught and logged, so Timer2 is
            ' enabled even when joining fails.
            startflag = True
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            TB_Universe_Art.Enabled = False
            TB_Universe_ACN.Enabled = False
            TB_Subnet_Art.Enabled = False
            TB_Priority_ACN.Enabled = False
            TB_NetSwitch_Art.Enabled = False
            Lb_Universe.Enabled = False
            Lb_Subnet.Enabled = False
            Lb_Priority.Enabled = False
            Lb_NetSwitch.Enabled = False
            Btn_Start.Text = "Stop"
            Btn_Start.ForeColor = Color.DarkRed
            Try
                sACNsocket.JoinMulticastGroup(IPAddress.Parse(acn_ip))
            Catch ex As SocketException
                CCoreHelper.DebugPrint("SocketException 0x9008F: " & ex.ToString())
            Catch ex As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x90090: " & ex.ToString())
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x90091: " & ex.ToString())
            End Try
            Timer2.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Toggles the scrolling-text animation with the same exclusion check and stop-by-second-click
    ''' pattern as the heartbeat.
    ''' </summary>
    Private Sub Btn_Schrift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.exist_inputtext_window = True Then
            Exit Sub
        End If
        Dim i As Integer
        If heartbeat = True Or aufab_on = True Or s16bitaufab_on = True Or laola = True Then Exit Sub
        If schrift_on = True Then
            schrift_on = False
            For i = 0 To 511
                If Not kreis Is Nothing Then kreis(i) = 0
            Next
            Btn_Schrift.ForeColor = Color.Black
            Btn_Schrift.UseVisualStyleBackColor = True
            View_Refresh()
            Exit Sub
        End If
        schrift_on = True
        Dim fenstertext As String = Nothing
        Dim Scrolltext As String
        ' With no message in memory, the text comes from the registry value DMXViewText. If that
        ' value is missing, the default prompt is written to the registry instead, and messagetext
        ' is left unchanged for the dialog.
        If Mainform.messagetext Is Nothing Or Mainform.messagetext = "" Then
            Scrolltext = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewText", Nothing)
            If Scrolltext Is Nothing Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewText", Global.GaltaLio.My.Resources.Strings.Str_Bitte_eingeben)
            Else
                Mainform.messagetext = Scrolltext
            End If
            fenstertext = Mainform.messagetext
        Else
            fenstertext = Mainform.messagetext
        End If
        ' A result of AbortRetryIgnore from Inputtext is handled as a cancel: the mode flag is
        ' reset and nothing is drawn.
        If CCoreHelper.Inputtext(fenstertext, MsgBoxStyle.OkCancel) = MsgBoxStyle.AbortRetryIgnore Then
            fenstertext = Global.GaltaLio.My.Resources.Strings.Str_Bitte_eingeben
            schrift_on = False
            Exit Sub
        End If
        Btn_Schrift.ForeColor = Color.DarkRed
        Dim spalte As Short
        Dim zeile As Short
        Dim i_schrift As Short
        Dim spalten_versch As Integer
        set_text(Nothing)
        set_text(Mainform.messagetext)
        i_schrift = 0
        spalten_versch = 0
        Btn_Start.Focus()
        While True
            Application.DoEvents()
            i_schrift = 0
            ' Copies a 16 by 32 window of textfeld, starting at column spalten_versch, into kreis
            ' row by row; row 2, column 5 lands in kreis(69). i_schrift stops counting at 511, the
            ' last index of kreis.
            For zeile = 0 To 15
                For spalte = 0 To 31
                    ' Checked for each cell, so a stop click seen through DoEvents ends the frame
                    ' at once; kreis being Nothing also ends the loop.
                    If kreis Is Nothing OrElse schrift_on = False Then GoTo schrift_fertig
                    kreis(i_schrift) = textfeld(zeile, spalte + spalten_versch)
                    If i_schrift < 511 Then i_schrift = i_schrift + 1
                    If schrift_on = False Then
                        GoTo schrift_fertig
                    End If
                Next
            Next
            ' Frame delay passed to Waittime: 3000 when speed is 0, otherwise 1000 + speed, so
            ' speed 250 gives 1250.
            If Mainform.speed = 0 Then
                Waittime(3000)
            Else
                Waittime(1000 + Mainform.speed)
            End If
            View_Refresh()
            ' Advances the window one column per frame and wraps to 0 once the offset equals
            ' bitpos.
            spalten_versch = spalten_versch + 1
            If spalten_versch = bitpos Then spalten_versch = 0
        End While

schrift_fertig:
        View_Refresh()
    End Sub
    ''' <summary>
    ''' Moving focus to the Start button raises Leave on whichever text box had focus, which runs
    ''' that box's validator.
    ''' </summary>
    Private Sub Btn_Start_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Start.MouseHover
        Btn_Start.Focus()
    End Sub
    Private Sub TB_Universe_Art_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub TB_Priority_ACN_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub TB_Subnet_Art_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Private Sub TB_netSwitch_Art_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub


    ''' <summary>
    ''' Each wheel event changes the Art-Net universe text by 1, kept within 0..15; a Delta of 0
    ''' changes nothing. The wheel handlers only edit the text, and Mainform gets the value later
    ''' through Leave, Enter/Escape or Start.
    ''' </summary>
    Private Sub TB_Universe_Art_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Delta < 0 Then
            TB_Universe_Art.Text = (Val(TB_Universe_Art.Text) - 1).ToString
            If Val(TB_Universe_Art.Text) < 0 Then TB_Universe_Art.Text = "0"
        ElseIf e.Delta > 0 Then
            TB_Universe_Art.Text = (Val(TB_Universe_Art.Text) + 1).ToString
            If Val(TB_Universe_Art.Text) > 15 Then TB_Universe_Art.Text = "15"
        Else
        End If

    End Sub
    ''' <summary>
    ''' The ACN universe moves by wheelmax cubed per event, so wheelmax 2 gives steps of 8. The
    ''' result is clamped to 1..65279. wheelcounter counts every call, including one with Delta 0.
    ''' </summary>
    Private Sub TB_Universe_ACN_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Delta < 0 Then
            TB_Universe_ACN.Text = (Val(TB_Universe_ACN.Text) - wheelmax * wheelmax * wheelmax).ToString
            If Val(TB_Universe_ACN.Text) <= 0 Then TB_Universe_ACN.Text = "1"
        ElseIf e.Delta > 0 Then
            TB_Universe_ACN.Text = (Val(TB_Universe_ACN.Text) + wheelmax * wheelmax * wheelmax).ToString
            If Val(TB_Universe_ACN.Text) > 65279 Then TB_Universe_ACN.Text = "65279"
        Else
        End If
        wheelcounter += 1
    End Sub
    ''' <summary>
    ''' Subnet text steps by 1 within 0..15.
    ''' </summary>
    Private Sub TB_Subnet_Art_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta < 0 Then
            TB_Subnet_Art.Text = (Val(TB_Subnet_Art.Text) - 1).ToString
            If Val(TB_Subnet_Art.Text) < 0 Then TB_Subnet_Art.Text = "0"
        ElseIf e.Delta > 0 Then
            TB_Subnet_Art.Text = (Val(TB_Subnet_Art.Text) + 1).ToString
            If Val(TB_Subnet_Art.Text) > 15 Then TB_Subnet_Art.Text = "15"
        Else
        End If
    End Sub
    ''' <summary>
    ''' Net-switch text steps by 1 within 0..127.
    ''' </summary>
    Private Sub TB_NetSwitch_Art_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta < 0 Then
            TB_NetSwitch_Art.Text = (Val(TB_NetSwitch_Art.Text) - 1).ToString
            If Val(TB_NetSwitch_Art.Text) < 0 Then TB_NetSwitch_Art.Text = "0"
        ElseIf e.Delta > 0 Then
            TB_NetSwitch_Art.Text = (Val(TB_NetSwitch_Art.Text) + 1).ToString
            If Val(TB_NetSwitch_Art.Text) > 127 Then TB_NetSwitch_Art.Text = "127"
        Else
        End If
    End Sub

    ''' <summary>
    ''' Priority text steps by 1 within 0..200.
    ''' </summary>
    Private Sub TB_Priority_ACN_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta < 0 Then
            TB_Priority_ACN.Text = (Val(TB_Priority_ACN.Text) - 1).ToString
            If Val(TB_Priority_ACN.Text) < 0 Then TB_Priority_ACN.Text = "0"
        ElseIf e.Delta > 0 Then
            TB_Priority_ACN.Text = (Val(TB_Priority_ACN.Text) + 1).ToString
            If Val(TB_Priority_ACN.Text) > 200 Then TB_Priority_ACN.Text = "200"
        Else
        End If
    End Sub
    ''' <summary>
    ''' Every validator does nothing while Mainform.messagelock is above 1. And binds tighter than
    ''' Or, so input is rejected in two cases. The first is Val giving 0 for text other than "0",
    ''' such as empty or "abc". The second is the value falling outside 0..15. Val reads a leading
    ''' number, so "12abc" is accepted as 12 and the box keeps the extra text.
    ''' </summary>
    Private Sub TB_Universe_Art_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TB_Universe_Art.Leave
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If Val(TB_Universe_Art.Text) = 0 And TB_Universe_Art.Text.Equals("0") = False Or Val(TB_Universe_Art.Text) > 15 Or Val(TB_Universe_Art.Text) < 0 Then
            CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_Universe_Art.Text = "0"
            Mainform.senden_univ_art = "0"
        End If
        Mainform.senden_univ_art = Val(TB_Universe_Art.Text)
    End Sub
    ''' <summary>
    ''' Same check for the ACN universe, with range 1..65279 and reset value 1. It also rebuilds
    ''' acn_ip so the address stays in step with the box.
    ''' </summary>
    Private Sub TB_Universe_ACN_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim teil2 As String
        Dim teil3 As String
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If Val(TB_Universe_ACN.Text) = 0 And TB_Universe_ACN.Text.Equals("0") = False Or Val(TB_Universe_ACN.Text) > 65279 Or Val(TB_Universe_ACN.Text) < 1 Then
            CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_Universe_ACN.Text = "1"
            Mainform.senden_univ_acn = "1"
        End If
        Mainform.senden_univ_acn = Val(TB_Universe_ACN.Text)
        teil2 = ((Val(TB_Universe_ACN.Text) And &HFF00) / 256).ToString
        teil3 = (Val(TB_Universe_ACN.Text) And &HFF).ToString
        acn_ip = "239.255." & teil2 & "." & teil3
    End Sub
    ''' <summary>
    ''' Subnet: range 0..15, reset to 0.
    ''' </summary>
    Private Sub TB_Subnet_Art_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If Val(TB_Subnet_Art.Text) = 0 And TB_Subnet_Art.Text.Equals("0") = False Or Val(TB_Subnet_Art.Text) > 15 Or Val(TB_Subnet_Art.Text) < 0 Then
            CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_Subnet_Art.Text = "0"
            Mainform.senden_subn_art = "0"
        End If
        Mainform.senden_subn_art = Val(TB_Subnet_Art.Text)

    End Sub
    ''' <summary>
    ''' Net switch: range 0..127, reset to 0.
    ''' </summary>
    Private Sub TB_NetSwitch_Art_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If Val(TB_NetSwitch_Art.Text) = 0 And TB_NetSwitch_Art.Text.Equals("0") = False Or Val(TB_NetSwitch_Art.Text) > 127 Or Val(TB_NetSwitch_Art.Text) < 0 Then
            CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_NetSwitch_Art.Text = "0"
            Mainform.senden_netswitch_art = "0"
        End If
        Mainform.senden_netswitch_art = Val(TB_NetSwitch_Art.Text)
    End Sub
    ''' <summary>
    ''' Priority: range 0..200; rejected input is reset to 100 rather than 0.
    ''' </summary>
    Private Sub TB_Prio_ACN_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If Val(TB_Priority_ACN.Text) = 0 And TB_Priority_ACN.Text.Equals("0") = False Or Val(TB_Priority_ACN.Text) > 200 Or Val(TB_Priority_ACN.Text) < 0 Then
            CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_Priority_ACN.Text = "100"
            Mainform.senden_prio_acn = "100"
        End If
        Mainform.senden_prio_acn = Val(TB_Priority_ACN.Text)

    End Sub
    ''' <summary>
    ''' Enter or Escape applies the same validation as the Leave handler. Escape also moves focus to
    ''' Start, which then raises Leave and checks the accepted value a second time.
    ''' </summary>
    Private Sub TB_Universe_ACN_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim teil2 As String
        Dim teil3 As String
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape = True Or e.KeyCode = Keys.Enter = True Then

            If Val(TB_Universe_ACN.Text) = 0 And TB_Universe_ACN.Text.Equals("0") = False Or Val(TB_Universe_ACN.Text) > 65279 Or Val(TB_Universe_ACN.Text) < 1 Then
                CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
                TB_Universe_ACN.Text = "1"
                Mainform.senden_univ_acn = "1"
            End If
            Mainform.senden_univ_acn = Val(TB_Universe_ACN.Text)
            teil2 = ((Val(TB_Universe_ACN.Text) And &HFF00) / 256).ToString
            teil3 = (Val(TB_Universe_ACN.Text) And &HFF).ToString
            acn_ip = "239.255." & teil2 & "." & teil3
        End If
        If e.KeyCode = Keys.Escape = True Then
            Btn_Start.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter/Escape commit for the Art-Net universe, range 0..15.
    ''' </summary>
    Private Sub TB_Universe_Art_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape = True Or e.KeyCode = Keys.Enter = True Then

            If Val(TB_Universe_Art.Text) = 0 And TB_Universe_Art.Text.Equals("0") = False Or Val(TB_Universe_Art.Text) > 15 Or Val(TB_Universe_Art.Text) < 0 Then
                CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
                TB_Universe_Art.Text = "0"
                Mainform.senden_univ_art = "0"
            End If
            Mainform.senden_univ_art = Val(TB_Universe_Art.Text)
        End If
        If e.KeyCode = Keys.Escape = True Then
            Btn_Start.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter/Escape commit for the subnet, range 0..15.
    ''' </summary>
    Private Sub TB_Subnet_Art_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape = True Or e.KeyCode = Keys.Enter = True Then

            If Val(TB_Subnet_Art.Text) = 0 And TB_Subnet_Art.Text.Equals("0") = False Or Val(TB_Subnet_Art.Text) > 15 Or Val(TB_Subnet_Art.Text) < 0 Then
                CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
                TB_Subnet_Art.Text = "0"
                Mainform.senden_subn_art = "0"
            End If
            Mainform.senden_subn_art = Val(TB_Subnet_Art.Text)
        End If
        If e.KeyCode = Keys.Escape = True Then
            Btn_Start.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter/Escape commit for the net switch, range 0..127.
    ''' </summary>
    Private Sub TB_NetSwitch_Art_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape = True Or e.KeyCode = Keys.Enter = True Then

            If Val(TB_NetSwitch_Art.Text) = 0 And TB_NetSwitch_Art.Text.Equals("0") = False Or Val(TB_NetSwitch_Art.Text) > 127 Or Val(TB_NetSwitch_Art.Text) < 0 Then
                CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
                TB_NetSwitch_Art.Text = "0"
                Mainform.senden_netswitch_art = "0"
            End If
            Mainform.senden_netswitch_art = Val(TB_NetSwitch_Art.Text)
        End If
        If e.KeyCode = Keys.Escape = True Then
            Btn_Start.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter/Escape commit for the priority, range 0..200 with reset value 100.
    ''' </summary>
    Private Sub TB_Prio_ACN_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Mainform.messagelock > 1 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Escape = True Or e.KeyCode = Keys.Enter = True Then

            If Val(TB_Priority_ACN.Text) = 0 And TB_Priority_ACN.Text.Equals("0") = False Or Val(TB_Priority_ACN.Text) > 200 Or Val(TB_Priority_ACN.Text) < 0 Then
                CCoreHelper.Info(Global.GaltaLio.My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
                TB_Priority_ACN.Text = "100"
                Mainform.senden_prio_acn = "100"
            End If
            Mainform.senden_prio_acn = Val(TB_Priority_ACN.Text)
        End If
        If e.KeyCode = Keys.Escape = True Then
            Btn_Start.Focus()
        End If
    End Sub
    ''' <summary>
    ''' masterscroll is the bar value divided by 255, so 255 gives 1.0 and 128 about 0.502. Like the
    ''' slider handlers below, it sets Timer2 to 20 ms and enables Timer3.
    ''' </summary>
    Private Sub MasterScrollBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        masterscroll = MasterScrollBar.Value / 255
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub
    ''' <summary>
    ''' The five vertical bars set columns 0 to 4 of the row chosen by HScrollBar1, at index row*32
    ''' + column; row 3 with VScrollBar3 writes kreis(98).
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 0) = VScrollBar1.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub
    Private Sub VScrollBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 1) = VScrollBar2.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub
    Private Sub VScrollBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 2) = VScrollBar3.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub
    Private Sub VScrollBar4_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        kreis(HScrollBar1.Value * 32 + 3) = VScrollBar4.Value
        Timer2.Interval = 20
        Timer3.Enabled = True
    End Sub
    ''' <summary>
    ''' Column 4. Setting the interval before the write makes no difference within this handler.
    ''' </summary>
    Private Sub VScrollBar5_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer2.Interval = 20
        kreis(HScrollBar1.Value * 32 + 4) = VScrollBar5.Value
        Timer3.Enabled = True
    End Sub
End Class
