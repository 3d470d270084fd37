' Handles the main form's buttons, keys and mouse gestures, and saves device replies to XML or CSV
' files. Most button clicks forward to the matching menu-item handler, and Escape on a control
' asks for confirmation before closing. Device replies live in the Tag of TreeView1 nodes.
' Button_set_Click writes the PropertyGrid's edited object back into the selected node's Tag, then
' either saves XML-backed entries or sends the reply and broadcasts a fresh poll over UDP port
' 6454 from the first local address in alleaddr. XMLSave and CSVSave choose their target path the
' same way: a file dialog when no name is given, otherwise a folder picked once and kept in
' akt_snap_path.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Net
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms
Imports System.Management


Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    'for global IP across threads

    '### the following line is the flag


    ''' <summary>
    ''' Escape here closes the form directly, without going through BeendenToolStripMenuItem_Click
    ''' as the button handlers do.
    ''' </summary>
    Private Sub Dev_choice_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Dev_Choice.KeyDown

        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any change of the selected location rebuilds the state panel, and passes True to
    ''' Init_Statepanel.
    ''' </summary>
    Private Sub CB_Dev_Ort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Dev_Ort.SelectedIndexChanged
        Init_Statepanel(True)
    End Sub
    Private Sub CB_Dev_Ort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB_Dev_Ort.TextChanged
        ' ortevent gates the refresh, so code can set the combo box text while the flag is False
        ' without starting a full refresh on every keystroke.
        If ortevent = True Then
            AktualisierenToolStripMenuItem_Click(sender, e)
        End If
    End Sub
    Private Sub CB_Dev_Ort_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CB_Dev_Ort.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.Close()
            End If
        End If
    End Sub
    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If messagelock > 0 Then
            Exit Sub
        End If
        Me.Close()
    End Sub
    Private Sub Button_new_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_new.Click
        AktualisierenToolStripMenuItem_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Unlike the combo boxes, the buttons close through BeendenToolStripMenuItem_Click and pass
    ''' Nothing for sender and e, so that handler must not rely on either argument.
    ''' </summary>
    Private Sub Button_new_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_new.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub Button_Identify_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Identify.Click
        IdentifizierenToolStripMenuItem_Click(sender, e)
    End Sub
    Private Sub Button_Identify_MouseDown_1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Identify.MouseDown
        ' Only a right click mutes the device. A left click reaches Button_Identify_Click_1
        ' through the Click event.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' While messagelock is positive the gesture is ignored.
            If messagelock > 0 Then
                Exit Sub
            End If

            Dim ipcf As Boolean = False
            Dim ipaddr As IPAddress
            Dim i As Short

            ' ipcf stays False when the tree has no root nodes, because the loop body never runs.
            ' With no selected node, the NullReferenceException catch also leaves ipcf False.
            For i = 0 To TreeView1.Nodes.Count - 1

                Try
                    ' Index is the position among siblings, so a child node is accepted through
                    ' its parent instead.
                    If TreeView1.SelectedNode.Parent IsNot Nothing OrElse TreeView1.SelectedNode.Index = i Then
                        ipcf = True
                        Exit For
                    End If
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x101CB: " & ex.ToString)
                    ipcf = False
                    Exit For
                Catch ae As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101CC: " & ae.ToString)
                    ipcf = False
                    Exit For
                End Try

            Next i

            ' On failure the form is briefly made TopMost so it comes in front of the info popup's
            ' owner window again, then returns to normal z-order.
            If Not ipcf Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt & "!", 1000, Color.LightPink)
                TopMost = True
                Me.UpdateZOrder()
                TopMost = False
                ipcf = False
                Exit Sub
            End If

            ' The device reply is always read from the root node's Tag, so a child node resolves
            ' to its parent. That Tag must hold a Protocol.ArtReply, otherwise CType throws
            ' InvalidCastException, which nothing here catches.
            If TreeView1.SelectedNode.Parent IsNot Nothing Then
                ipaddr = CType(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).LocalIP
            Else
                ipaddr = CType(TreeView1.SelectedNode.Tag, Protocol.ArtReply).LocalIP
            End If

            Run_Mute(StrNode_IP, ipaddr)

            ipcf = False
        End If
    End Sub
    Private Sub Button_Identify_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_Identify.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub Button_Reset_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Reset.Click
        ResetToolStripMenuItem_Click(sender, e)
    End Sub
    Private Sub Button_Reset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_Reset.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub Button_Default_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Default.Click
        WerkseinstellungenToolStripMenuItem_Click(sender, e)
    End Sub
    Private Sub Button_Default_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_Default.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub Button_Polloff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Polloff.Click

        PollingAusToolStripMenuItem_Click(sender, e)

    End Sub
    Private Sub Button_Polloff_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_Polloff.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub BtnIPSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIPSort.Click
        ' The button caption doubles as the sort state. "down" switches to "up" and sorts with
        ' False, any other caption switches to "down" and sorts with True. The first argument is 0
        ' from the IP button and 1 from the name button.
        If Me.BtnIPSort.Text = "down" Then
            Me.BtnIPSort.Text = "up"
            Helper.CCoreHelper.Sortiere(0, False)
        Else
            Me.BtnIPSort.Text = "down"
            Helper.CCoreHelper.Sortiere(0, True)
        End If
    End Sub
    Private Sub BtnNameSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNameSort.Click
        If Me.BtnNameSort.Text = "down" Then
            Me.BtnNameSort.Text = "up"
            Helper.CCoreHelper.Sortiere(1, False)
        Else
            Me.BtnNameSort.Text = "down"
            Helper.CCoreHelper.Sortiere(1, True)
        End If
    End Sub
    Private Sub Button_set_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_set.Click
        ' The default visual style is restored both before and after the work, so the highlight
        ' the button may carry from a pending edit is cleared even if a branch exits early.
        Button_set.UseVisualStyleBackColor = True

        Dim ipcf As Boolean = True

        ' With no selection nothing is written back. For a PropertyManager the wrapped object is
        ' read late-bound through _Obj, so the node keeps the real reply rather than the grid
        ' wrapper.
        If TreeView1.SelectedNode Is Nothing Then
        ElseIf TypeOf (PropertyGrid1.SelectedObject) Is Protocol.PropertyManager Then
            TreeView1.SelectedNode.Tag = PropertyGrid1.SelectedObject._Obj
        Else
            TreeView1.SelectedNode.Tag = PropertyGrid1.SelectedObject
        End If

        ipcf = False

        ' ipcf is reused here to mean the entry was loaded from XML, which is recognized when the
        ' root node's text starts with "XML".
        If TreeView1.SelectedNode Is Nothing Then
        ElseIf TreeView1.SelectedNode.Parent IsNot Nothing Then
            If TreeView1.SelectedNode.Parent.Text.StartsWith("XML") Then
                ipcf = True
            End If
        Else
            If TreeView1.SelectedNode.Text.StartsWith("XML") Then
                ipcf = True
            End If
        End If

        If ipcf Then
            ipcf = False
            ' XML entries are saved from their root node. XMLSave_2 handles roots with more than
            ' one child, and XMLSave_1 handles roots with zero or one child.
            If TreeView1.SelectedNode.Parent IsNot Nothing Then
                If TreeView1.SelectedNode.Parent.Nodes.Count > 1 Then
                    XMLSave_2(TreeView1.SelectedNode.Parent, Nothing)
                Else
                    XMLSave_1(TreeView1.SelectedNode.Parent, Nothing)
                End If
            Else
                If TreeView1.SelectedNode.Nodes.Count > 1 Then
                    XMLSave_2(TreeView1.SelectedNode, Nothing)
                Else
                    XMLSave_1(TreeView1.SelectedNode, Nothing)
                End If
            End If
        Else

            If TreeView1.SelectedNode IsNot Nothing Then
                Dim mypointBC As Net.IPEndPoint

                ' Each known reply type sends its own settings for the selected node. A Tag of any
                ' other type sends nothing, but the tooltip and the poll below still follow.
                If TypeOf TreeView1.SelectedNode.Tag Is Protocol.DALDARELReply Then
                    CType(TreeView1.SelectedNode.Tag, Protocol.DALDARELReply).Send(TreeView1.SelectedNode, Nothing, True, 1)
                ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.ArtReply Then
                    CType(TreeView1.SelectedNode.Tag, Protocol.ArtReply).Send(TreeView1.SelectedNode, Nothing, True, 1)
                ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.LSSRCReply Then
                    CType(TreeView1.SelectedNode.Tag, Protocol.LSSRCReply).Send(TreeView1.SelectedNode, Nothing, True, 1)
                ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.DALDARELDimReply Then
                    CType(TreeView1.SelectedNode.Tag, Protocol.DALDARELDimReply).Send(TreeView1.SelectedNode, Nothing, True, 1)
                ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.LSSMPRMReply Then
                    CType(TreeView1.SelectedNode.Tag, Protocol.LSSMPRMReply).Send(TreeView1.SelectedNode, Nothing, True, 1)
                Else
                End If
                TreeView1.SelectedNode.ToolTipText = "data requested"

                ' A new broadcast-enabled socket is made for each click. ReuseAddress lets it bind
                ' the same local address and port 6454 that a listening socket may already hold.
                SendSocket = New UdpClient() With {.EnableBroadcast = True}
                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                ' The local endpoint is always the first entry of alleaddr. Its text goes through
                ' prepare_to_parse before IPAddress.Parse, which throws outside the Try if the
                ' result is not a valid address.
                mypointBC = New Net.IPEndPoint(System.Net.IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(alleaddr(0).ipaddr)), 6454)
                Try
                    SendSocket.Client.Bind(mypointBC)
                    ' Only the first 14 bytes returned by Pollbytes are sent. This count must
                    ' follow any change in that array's length.
                    ' Outside Windows the poll goes to the adapter's own broadcast address.
                    SendSocket.Send(Pollbytes(False, IPAddress.None), 14, New Net.IPEndPoint(If(Environment.OSVersion.ToString.StartsWith("Microsoft"), IPAddress.Broadcast, IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(alleaddr(0).bcastaddr))), 6454))
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x101BB: " & ex.ToString)
                Catch exs As Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x101BC: " & exs.ToString)
                Catch ae As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101BD: " & ae.ToString)
                End Try
                ' The socket is closed whether or not the bind or send failed, because failures
                ' are only logged.
                SendSocket.Close()
                ' These three flags are set only after a device send, not after an XML save.
                clickevent = True
                btn_save_clickevent = True
                btn_restore_clickevent = True

            Else
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt, 1500, Color.Pink)
            End If

        End If

        Button_set.UseVisualStyleBackColor = True
    End Sub
    Private Sub Button_set_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button_set.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyCode = Keys.None Then
            Helper.CCoreHelper.DebugPrint("Test Alt-U")
        End If
        ' Every key press on the button also resets its style, the same as at the start and end of
        ' a click.
        Button_set.UseVisualStyleBackColor = True
    End Sub

    Private Sub btn_hide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.protdebugform.Visible = False
    End Sub
    Private Sub map_btn_hide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.mapform.Visible = False
    End Sub
    ''' <summary>
    ''' btn_stop and debug_btn_stop flip the same protdebugflag, but each updates only its own
    ''' caption, so a caption reflects only the clicks on its own button.
    ''' </summary>
    Private Sub btn_stop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If Me.protdebugflag = True Then
            Me.protdebugflag = False
        Else
            Me.protdebugflag = True
        End If

        If btn_stop.Text.Equals("Start") Then
            btn_stop.Text = "Stop"
        Else
            btn_stop.Text = "Start"
        End If

    End Sub
    Private Sub map_btn_save_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub debug_btn_hide_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.debugform.Visible = False
    End Sub
    Private Sub debug_btn_stop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Me.protdebugflag = True Then
            Me.protdebugflag = False
        Else
            Me.protdebugflag = True
        End If

        If debug_btn_stop.Text.Equals("Start") Then
            debug_btn_stop.Text = "Stop"
        Else
            debug_btn_stop.Text = "Start"
        End If
    End Sub
    Private Sub Chk_t2me_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.Close()
            End If
        End If
    End Sub
    Private Sub ProgressBar1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ProgressBar1.MouseDown
        ' ModifierKeys is compared for equality, so only Shift alone or Control alone matches.
        ' Shift with Control toggles neither window.
        If e.Button = System.Windows.Forms.MouseButtons.Right And Control.ModifierKeys = Keys.Shift Then
            Try
                debugform.Visible = Not debugform.Visible
            Catch nre As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x10144: " & nre.ToString)
            Catch ae As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x10145: " & ae.ToString)
            End Try
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right And Control.ModifierKeys = Keys.Control Then
            ' The map window can only be toggled when HKEY_CURRENT_USER\SOFTWARE\DALDAREL has a Map
            ' value that converts to True. This conversion is outside the Try, so text that CBool
            ' cannot read throws.
            Dim MapEnable As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Map", Nothing))
            If MapEnable IsNot Nothing AndAlso CBool(MapEnable).Equals(True) Then
                Try
                    mapform.Visible = Not mapform.Visible
                Catch nre As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x1651664785: " & nre.ToString)
                Catch ae As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x1651664803: " & ae.ToString)
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' A fresh listener replaces ListenSocket(0) and is bound to the first local address on port
    ''' 6454. Its receive callback is ProcessPacket0, and its UdpState carries the endpoint and the
    ''' client.
    ''' </summary>
    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mypoint As System.Net.IPEndPoint

        Try

            ListenSocket(0) = New UdpClient()
            ListenSocket(0).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            mypoint = New Net.IPEndPoint(System.Net.IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(alleaddr(0).ipaddr)), 6454)

            Helper.CCoreHelper.DebugPrint("Now binding local IP " & alleaddr(0).ipaddr)

            ListenSocket(0).Client.Bind(mypoint)
            ' BeginReceive starts a single asynchronous receive. Any further receives have to be
            ' started from the callback.
            ListenSocket(0).BeginReceive(New System.AsyncCallback(AddressOf ProcessPacket0), New UdpState(mypoint, ListenSocket(0)))

        Catch nre As NullReferenceException
            PaintInRed(alleaddr(0).ipaddr)
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x101E8: " & nre.ToString)
        Catch exs As Net.Sockets.SocketException
            PaintInRed(alleaddr(0).ipaddr)
            Helper.CCoreHelper.DebugPrint("SocketException 0x101E9: " & exs.ToString)
        Catch ae As Exception
            PaintInRed(alleaddr(0).ipaddr)
            Helper.CCoreHelper.DebugPrint("Exception 0x101EA: " & ae.ToString)
        End Try

    End Sub
    Public Sub XMLSave(ByVal daten As Object, Optional ByVal dateiname As String = Nothing)

        Dim akt_ofd_datei As String = Nothing

        ' With no file name, a save dialog picks the target. With a name, the name is placed in a
        ' folder that is asked for only once and then reused while akt_snap_path stays set.
        If dateiname Is Nothing Then

            Using ofd_spd As New SaveFileDialog()

                ofd_spd.InitialDirectory = akt_ofd_pfad
                ofd_spd.Title = My.Resources.Strings.Name_OpenFileDialog
                ofd_spd.Filter = "XML Files (*.xml)|*.xml"
                ofd_spd.FilterIndex = 2
                ofd_spd.RestoreDirectory = True

                ' The centering timer is started just before the modal dialog opens, so its 100 ms
                ' ticks fire while the dialog is showing.
                ofd_centering.Interval = 100
                ofd_centering.Enabled = True

                If ofd_spd.ShowDialog() = DialogResult.OK Then

                    akt_ofd_pfad = ofd_spd.FileName

                    ' Characters are stripped from the end up to the last separator, so the folder
                    ' is remembered for the next dialog. For example "C:\data\dev.xml" becomes
                    ' "C:\data\".
                    Do
                        akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)

                        If akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) Then
                            Exit Do
                        End If
                    Loop

                    ' SaveFileDialog.OpenFile creates or truncates the chosen file. The stream is
                    ' closed at once so MakeXML can open the same path for writing.
                    Using dll_stream As Stream = ofd_spd.OpenFile()
                        akt_ofd_datei = ofd_spd.FileName
                        dll_stream.Close()
                    End Using
                Else
                    akt_ofd_datei = Nothing
                    Exit Sub
                End If

            End Using

        Else

            ' The first named save asks for a folder and caches it. Cancelling sets
            ' akt_snap_cancel so the caller can stop a batch, and nothing is written for this
            ' call.
            If akt_snap_path Is Nothing Then

                Using fbd_ss As New FolderBrowserDialog()

                    fbd_ss.RootFolder = Environment.SpecialFolder.MyComputer
                    fbd_ss.Description = My.Resources.Strings.Str_Waehle_den_Speicherort_aus
                    fbd_ss.SelectedPath = Application.StartupPath

                    If fbd_ss.ShowDialog() = DialogResult.OK Then
                        akt_ofd_datei = fbd_ss.SelectedPath & "\" & dateiname
                        akt_snap_path = fbd_ss.SelectedPath
                    Else
                        akt_ofd_datei = Nothing
                        akt_snap_cancel = True
                        Exit Sub
                    End If

                End Using

            Else
                akt_ofd_datei = Me.akt_snap_path & "\" & dateiname
            End If

        End If

        ' The reply written is daten (the snapshot passes each device's reply, not the selected one).
        If TypeOf (daten) Is Protocol.ArtReply Then
            Dim product As Protocol.ArtReply = CType(daten, Protocol.ArtReply)
            product.MakeXML(akt_ofd_datei, False)
        ElseIf TypeOf (daten) Is Protocol.DALDARELReply Then
            Dim product As Protocol.DALDARELReply = CType(daten, Protocol.DALDARELReply)
            product.MakeXML(akt_ofd_datei, False, Nothing)
        ElseIf TypeOf (daten) Is Protocol.LSSRCReply Then
            Dim product As Protocol.LSSRCReply = CType(daten, Protocol.LSSRCReply)
            product.MakeXML(akt_ofd_datei, False)
        ElseIf TypeOf (daten) Is Protocol.DALDARELDimReply Then
            Dim product As Protocol.DALDARELDimReply = CType(daten, Protocol.DALDARELDimReply)
            product.MakeXML(akt_ofd_datei, False, product.Revision)
        ElseIf TypeOf (daten) Is Protocol.LSSMPRMReply Then
            Dim product As Protocol.LSSMPRMReply = CType(daten, Protocol.LSSMPRMReply)
            product.MakeXML(akt_ofd_datei, False)
        Else
        End If

        ' Only the local path is cleared here. akt_ofd_pfad and akt_snap_path keep their values
        ' for the next save.
        akt_ofd_datei = Nothing

    End Sub
    ''' <summary>
    ''' Chooses the path the same way as XMLSave, including the remembered folder and the snapshot
    ''' cancel flag, but writes CSV instead.
    ''' </summary>
    Public Sub CSVSave(ByVal daten As Object, Optional ByVal dateiname As String = Nothing)

        Dim akt_ofd_datei As String = Nothing

        If dateiname Is Nothing Then

            Using ofd_spd As New SaveFileDialog()

                ofd_spd.InitialDirectory = akt_ofd_pfad
                ofd_spd.Title = My.Resources.Strings.Name_OpenFileDialog
                ofd_spd.Filter = "CSV Files (*.csv)|*.csv"
                ofd_spd.FilterIndex = 2
                ofd_spd.RestoreDirectory = True

                ofd_centering.Interval = 100
                ofd_centering.Enabled = True

                If ofd_spd.ShowDialog() = DialogResult.OK Then
                    akt_ofd_pfad = ofd_spd.FileName

                    Do
                        akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)

                        If akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) Then
                            Exit Do
                        End If
                    Loop

                    Using dll_stream As Stream = ofd_spd.OpenFile()
                        akt_ofd_datei = ofd_spd.FileName
                        dll_stream.Close()
                    End Using
                Else
                    akt_ofd_datei = Nothing
                    Exit Sub
                End If

            End Using

        Else

            If akt_snap_path Is Nothing Then

                Using fbd_ss As New FolderBrowserDialog()

                    fbd_ss.RootFolder = Environment.SpecialFolder.MyComputer
                    fbd_ss.Description = My.Resources.Strings.Str_Waehle_den_Speicherort_aus
                    fbd_ss.SelectedPath = Application.StartupPath

                    If fbd_ss.ShowDialog() = DialogResult.OK Then
                        akt_ofd_datei = fbd_ss.SelectedPath & "\" & dateiname
                        akt_snap_path = fbd_ss.SelectedPath
                    Else
                        akt_ofd_datei = Nothing
                        akt_snap_cancel = True
                        Exit Sub
                    End If

                End Using
            Else
                akt_ofd_datei = Me.akt_snap_path & "\" & dateiname
            End If

        End If

        ' Unlike XMLSave there is no type check, so daten must be a Protocol.ArtReply, otherwise
        ' CType throws InvalidCastException. In dialog mode the file has already been created by
        ' OpenFile when that happens.
        CType(daten, Protocol.ArtReply).MakeCSV(akt_ofd_datei)

    End Sub

End Class
