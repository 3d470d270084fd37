' Menu handlers of the main form that act on the device tree, where root nodes carry an ArtReply
' in Tag and child nodes carry a DALDARELReply. Most handlers start from TreeView1.SelectedNode
' and take the device either from the node itself or from its parent. Network, routing and
' diagnostic info each open a new window held in a shared field (NWInfo, RInfo, DiagInfo).
' Diagnostics then stays in a DoEvents loop that sets DoDiag and drains DiagFIFO until its window
' closes. Refresh clears the tree and broadcasts a poll on every interface in alleaddr before
' Timer5 is started; several handlers do nothing while messagelock is above zero.
Imports GaltaLio.Helper
Imports Microsoft.Win32

Imports System.ComponentModel

Partial Public Class Mainform
    Inherits Form

#Region "Hilfsmenü"


    ''' <summary>
    ''' Resets the selected device to factory settings after the user confirms. The root node is the
    ''' device, so a child selection is taken back to its parent both for the LocalIP and for the
    ''' colour mark.
    ''' </summary>
    Private Sub WerkseinstellungenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WerkseinstellungenToolStripMenuItem.Click
        ' While messagelock is above zero the menu item has no effect, and neither the selection
        ' nor the grid is changed.
        If messagelock > 0 Then Exit Sub

        Dim n1 As Boolean = False
        ' Any selected node, root or child, passes this test. With no selection, or an empty tree,
        ' n1 stays False.
        For n As Int16 = 0 To TreeView1.Nodes.Count - 1
            Try
                If TreeView1.SelectedNode IsNot Nothing Then
                    n1 = True
                    Exit For
                End If
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x1011D: " & ne.ToString)
                n1 = False
                Exit For
            Catch ex As Exception
                DebugPrint("Exception 0x1011E: " & ex.ToString)
                n1 = False
                Exit For
            End Try
        Next

        If n1 = False Then
            ' Setting TopMost to True and straight back to False brings the main window to the
            ' front without keeping it above other windows.
            Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt & "!!", 1000, Color.LightPink)
            Me.TopMost = True
            Me.TopMost = False
            n1 = False
        Else

            Dim LocalIP As System.Net.IPAddress

            ' Only root nodes hold an ArtReply, so for a child the local interface address is read
            ' from the parent's Tag.
            If TreeView1.SelectedNode.Parent IsNot Nothing Then ' = Child angeclickt
                LocalIP = DirectCast(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).LocalIP
            Else
                LocalIP = DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).LocalIP
            End If


            ' StrNode_IP is used as it stands at click time, both for the prompt and as the target
            ' of Run_FactDefs; only OK sends the reset.
            If Ackn(My.Resources.Strings.Str_Soll_das_ausgewaehlte_Geraet_jetzt_auf_Werkseinstellungen_gesetzt_werden, StrNode_IP, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Run_FactDefs(StrNode_IP, LocalIP)
                TreeView1.Enabled = False
                ' The device's root node is coloured dark red to mark it as reset; the tree is
                ' disabled while the colour changes.
                If TreeView1.SelectedNode.Parent IsNot Nothing Then 'für Childs
                    TreeView1.SelectedNode.Parent.ForeColor = Color.DarkRed
                Else
                    TreeView1.SelectedNode.ForeColor = Color.DarkRed
                End If
                TreeView1.Enabled = True
            End If
            ' Selection, picture and main grid are cleared on OK and on Cancel alike, so the user
            ' has to select the device again.
            TreeView1.SelectedNode = Nothing
            Picture1.Visible = False
            PropertyGrid1.SelectedObject = Nothing
            n1 = False
        End If

    End Sub

    Private Sub UpdateToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateToolStripMenuItem.Click
        ' Delegates to the Set button's handler with Nothing for sender and e, so that handler has
        ' to work without them.
        Button_set_Click(Nothing, Nothing)
    End Sub

    Private Sub NetzwerkinformationenToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetzwerkinformationenToolStripMenuItem.Click
        ' Each click creates a new window and overwrites the NWInfo field; a window opened earlier
        ' stays open but is no longer referenced there.
        NWInfo = New Form
        NWInfo.Height = 632
        NWInfo.Width = 350
        NWInfo.ShowInTaskbar = True

        NWInfoGrid = New PropertyGrid
        NWInfoGrid.Width = 350
        NWInfoGrid.Height = 600
        NWInfo.Controls.Add(NWInfoGrid)
        ' The window is shown before it is filled. With no node selected the
        ' NullReferenceException below is only logged and the grid stays empty.
        NWInfo.Visible = True

        Try
            ' A node with children takes its counters from its first child. A childless node must
            ' hold the DALDARELReply itself and takes its title from the parent.
            If TreeView1.SelectedNode.Nodes.Count > 0 Then
                If TypeOf (TreeView1.SelectedNode.Nodes(0).Tag) Is Protocol.DALDARELReply Then ' = nur bei  geräten mit >= 4 Universen
                    If NWInfo IsNot Nothing Then
                        NWInfo.Text = TreeView1.SelectedNode.Text
                        ' A device node shows the AllCounters object of its first child's
                        ' DALDARELReply; a root node with children that are not DALDARELReply
                        ' leaves the grid empty.
                        NWInfoGrid.SelectedObject = DirectCast(TreeView1.SelectedNode.Nodes(0).Tag, Protocol.DALDARELReply).AllCounters
                    End If
                End If
            Else
                If TypeOf (TreeView1.SelectedNode.Tag) Is Protocol.DALDARELReply Then ' = nur bei geräten mit <4 Universen
                    If NWInfo IsNot Nothing Then
                        NWInfo.Text = TreeView1.SelectedNode.Parent.Text
                        NWInfoGrid.SelectedObject = DirectCast(TreeView1.SelectedNode.Tag, Protocol.DALDARELReply).AllCounters
                    End If
                End If
            End If
        Catch ne As NullReferenceException
            DebugPrint("NullReferenceException 0x10128: " & ne.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10129: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Places the routing window over the main property grid and gives it the same size. X is the
    ''' form's X plus the left panel width plus 12. Y adds the non-client height (Height minus
    ''' ClientSize.Height) and the height of tlp's first row: form at Y 50, Height 700,
    ''' ClientSize.Height 661 and row height 30 give 50 + 39 + 30 = 119.
    ''' </summary>
    Public Sub RInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FormRect As RectangleF = Me.Bounds
        RInfo.Location = New Point(FormRect.X + tlp_Mainleft.Width + 12, FormRect.Y + Me.Height - ClientSize.Height + tlp.RowStyles.Item(0).Height)
        RInfo.Size = PropertyGrid1.Size
        RInfo.TopMost = True
    End Sub


    ''' <summary>
    ''' Opens a routing window with an Update button in the top 10 % and a grid below, filled with
    ''' the selected device's properties whose category contains "Routing".
    ''' </summary>
    Private Sub RoutinginformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoutinginformationToolStripMenuItem.Click
        RInfo = New Form
        ' The Load handler is attached before Visible is set to True, because showing the form
        ' raises Load and RInfo_Load must position it then.
        AddHandler RInfo.Load, AddressOf RInfo_Load
        RInfo.ShowInTaskbar = True

        RInfoGrid = New PropertyGrid
        RInfoGrid.Dock = DockStyle.Fill
        RInfoGrid.Margin = New Padding(0)     ' einstellen des Randes in der Zelle
        RInfo.Visible = True

        Dim RInfo_Button As New Button
        AddHandler RInfo_Button.Resize, AddressOf bt_resize
        AddHandler RInfo_Button.Click, AddressOf bt_click
        RInfo_Button.Dock = DockStyle.Fill   'fullsize
        RInfo_Button.Margin = New Padding(5)
        RInfo_Button.Text = "Update"

        ' The first font size is taken from the button's default size before docking, as the
        ' smaller of width/3 and height/2: 75 x 23 gives 25 and 11.5, so 11.5 pt. Once docked,
        ' bt_resize uses width/6 and height/3 instead.
        Dim fw, fh As Single
        fw = RInfo_Button.Width / 3
        fh = RInfo_Button.Height / 2
        If fw < fh Then
            RInfo_Button.Font = New Font(RInfo_Button.Font.Name, fw, RInfo_Button.Font.Style)
        Else
            RInfo_Button.Font = New Font(RInfo_Button.Font.Name, fh, RInfo_Button.Font.Style)
        End If


        Dim layoutPanel As New TableLayoutPanel
        ' Laid out once it fills the window: at its default 100 px height the button's 10 % row
        ' minus its margins would be 0 px high, and bt_resize cannot make a 0 pt font.
        layoutPanel.SuspendLayout()
        layoutPanel.ColumnCount = 1   'anzahl spalten
        layoutPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        layoutPanel.RowCount = 2      'anzahl reihen
        layoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 10)) 'je 10% des panelbereiches
        layoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 90))

        layoutPanel.Controls.Add(RInfo_Button, 0, 0)
        layoutPanel.Controls.Add(RInfoGrid, 0, 1)

        layoutPanel.Dock = DockStyle.Fill         'fullsize
        layoutPanel.Location = New Point(0, 0)
        layoutPanel.Margin = New Padding(0)      ' einstellen des Randes in der Zelle
        RInfo.Controls.Add(layoutPanel)
        layoutPanel.ResumeLayout()

        Try
            If TreeView1.SelectedNode.Nodes.Count > 0 Then
                If TypeOf (TreeView1.SelectedNode.Nodes(0).Tag) Is Protocol.DALDARELReply Then ' = nur bei  geräten mit >= 4 Universen
                    If RInfo IsNot Nothing Then
                        RInfo.Text = TreeView1.SelectedNode.Text
                        ' FilteredProps is passed the node whose Tag is the DALDARELReply, the
                        ' first child for a device node and the node itself for a child.
                        FilteredProps(TreeView1.SelectedNode.Nodes(0), New String() {"Routing"}, RInfoGrid)
                    End If
                End If
            Else
                If TypeOf (TreeView1.SelectedNode.Tag) Is Protocol.DALDARELReply Then ' = nur bei geräten mit <4 Universen
                    If RInfo IsNot Nothing Then
                        RInfo.Text = TreeView1.SelectedNode.Parent.Text
                        FilteredProps(TreeView1.SelectedNode, New String() {"Routing"}, RInfoGrid)
                    End If
                End If
            End If
        Catch ne As NullReferenceException
            DebugPrint("NullReferenceException 0x10307: " & ne.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10308: " & ex.ToString)
        End Try

    End Sub

    ' wenn die <category> des Nodes dem Pattern entspricht, wird die property <category> in die Gridview übertragen
    ' sonst wird der vorherige inhalt der gridview nicht geändert
    Private Sub FilteredProps(ByVal Node As System.Windows.Forms.TreeNode, ByVal pattern() As String, ByVal grid As Windows.Forms.PropertyGrid)
        ' Builds a table with one row per property name to show, wraps Node.Tag in a
        ' PropertyManager with that table as PropertyList, and puts the result into the given
        ' grid. All properties of Node.Tag are read through TypeDescriptor, so any Tag type works;
        ' a Tag of Nothing fails there and is not caught here.
        Using tb_model As New DataTable("MyProperties")

            tb_model.Columns.Add("PropertyName", GetType(String))
            tb_model.Columns.Add("show", GetType(Boolean))
            Dim sh As PropertyDescriptor

            For Each sh In TypeDescriptor.GetProperties(Node.Tag) 'Node.Tag ist eigentlich Protocol.DALDARELReply

                ' Only browsable properties are considered. Each pattern the category matches adds
                ' a row, so a property that matches two patterns is listed twice.
                If sh.IsBrowsable Then
                    For n1 As Int16 = 0 To pattern.Length - 1
                        ' Contains is a case-sensitive substring test: the category "Routing Info"
                        ' matches "Routing", while "routing" does not.
                        If sh.Category.Contains(pattern(n1)) Then
                            Dim objZeile As DataRow
                            objZeile = tb_model.NewRow()
                            objZeile("PropertyName") = sh.Name
                            objZeile("show") = True
                            tb_model.Rows.Add(objZeile)
                            objZeile = Nothing
                        End If
                    Next
                End If
            Next

            Dim myProperties As New Protocol.PropertyManager(Node.Tag)

            myProperties.PropertyList = tb_model
            ' A failure while the grid takes the object is only logged; the grid then keeps
            ' whatever it showed before.
            Try
                grid.SelectedObject = myProperties
                grid.ExpandAllGridItems()
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x1030B: " & ne.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x1030C: " & ex.ToString)
            End Try

            myProperties = Nothing
            sh = Nothing

        End Using
    End Sub

    Private Sub bt_resize(ByVal sender As Object, ByVal e As EventArgs)
        ' The handler is only attached to the routing window's Update button, so sender is
        ' converted to a Button here.
        Dim btn As Button = sender
        Dim fw, fh As Single
        ' Font size is the smaller of width/6 and height/3. For a 300 x 40 button this gives 50
        ' and 13.3, so 13.3 pt. A zero width or height (window minimized or shrunk) would give size
        ' 0, which the Font constructor rejects: the font then stays until the button has a size.
        fw = btn.Width / 6
        fh = btn.Height / 3
        If fw <= 0 Or fh <= 0 Then Exit Sub
        If fw < fh Then
            sender.Font = New Font(btn.Font.Name, fw, btn.Font.Style)

        Else
            sender.Font = New Font(btn.Font.Name, fh, btn.Font.Style)
        End If

    End Sub

    ''' <summary>
    ''' Update button of the routing window. RInfo and RInfoGrid are the fields of the most recently
    ''' opened routing window, so with several routing windows open every button refreshes that
    ''' newest one.
    ''' </summary>
    Private Sub bt_click(ByVal sender As Object, ByVal e As EventArgs)

        ' This fills RInfoGrid again, as opening the window does, and leaves the main grid as it
        ' is. It uses the node selected now, which may differ from the one the window was opened
        ' for, or be none.
        If TreeView1.SelectedNode Is Nothing Then
        ElseIf TreeView1.SelectedNode.Nodes.Count > 0 Then
            If TypeOf (TreeView1.SelectedNode.Nodes(0).Tag) Is Protocol.DALDARELReply Then ' = nur bei  geräten mit >= 4 Universen
                RInfo.Text = TreeView1.SelectedNode.Text
                FilteredProps(TreeView1.SelectedNode.Nodes(0), New String() {"Routing"}, RInfoGrid)
            End If
        Else
            If TypeOf (TreeView1.SelectedNode.Tag) Is Protocol.DALDARELReply Then ' = nur bei geräten mit <4 Universen
                RInfo.Text = TreeView1.SelectedNode.Parent.Text
                FilteredProps(TreeView1.SelectedNode, New String() {"Routing"}, RInfoGrid)
            End If
        End If

        ' Refresh redraws the grid even when nothing new was assigned, so values changed in the
        ' current object are shown.
        RInfoGrid.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the diagnostics window for the selected device and keeps running inside this handler
    ''' until that window is closed. It switches DoDiag to whichever device is selected and appends
    ''' text read from DiagFIFO.
    ''' </summary>
    Private Sub DiagnoseToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiagnoseToolStripMenuItem.Click

        ' A diagnostics window already open is found by its Tag and disposed, so only one exists.
        ' Exit For is needed because disposing the form removes it from OpenForms while it is
        ' being enumerated.
        For Each FormElem As Form In My.Application.OpenForms
            Try
                If FormElem.Tag IsNot Nothing Then
                    If FormElem.Tag.Equals("diag_active") Then
                        FormElem.Dispose()
                        Exit For
                    End If
                End If
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x1012A: " & ne.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x1012B: " & ex.ToString)
            End Try
        Next

        DiagInfo = New Form
        ' The tag is how both this loop and the loops below recognise the window; it must be the
        ' same string in all places.
        DiagInfo.Tag = "diag_active"
        DiagInfo.Height = 632
        DiagInfo.Width = 466
        DiagInfo.ShowInTaskbar = True

        DiagTextBox = New TextBox
        DiagTextBox.Width = 450
        DiagTextBox.Height = 600
        DiagTextBox.Multiline = True
        DiagTextBox.ScrollBars = ScrollBars.Vertical
        DiagInfo.Controls.Add(DiagTextBox)
        DiagInfo.Visible = True

        Try
            ' The title is always the device name from the root node. "wait..." stays until the
            ' first diagnostic text arrives; with no selection the window tells the user to close
            ' it.
            If TreeView1.SelectedNode.Parent Is Nothing Then
                DiagInfo.Text = TreeView1.SelectedNode.Text
            Else
                DiagInfo.Text = TreeView1.SelectedNode.Parent.Text
            End If
            DiagTextBox.AppendText("wait...") 'warten bis zum nächsten Event-Loop
        Catch ne As NullReferenceException
            DiagInfo.Text = "nothing selected"
            DiagTextBox.AppendText("nothing selected,")
            DiagTextBox.AppendText("close this")
        Catch ex As Exception
            DiagTextBox.AppendText(ex.ToString)
            DiagTextBox.AppendText("close this")
        End Try

        Try
            ' Application.DoEvents keeps the interface responsive while the click handler never
            ' returns. Clicking Diagnose again runs this handler nested inside DoEvents and
            ' disposes the current window; the earlier loop only continues once the nested call
            ' returns.
            If TreeView1.SelectedNode.Nodes.Count > 0 Then
                If TypeOf (TreeView1.SelectedNode.Nodes(0).Tag) Is Protocol.DALDARELReply Then ' = nur bei  geräten mit >= 4 Universen
                    If DiagInfo IsNot Nothing Then
                        Dim diagOpen As Boolean

                        While (True)
                            Application.DoEvents()
                            diagOpen = True
                            diagOpen = False
                            For Each FormElem As Form In My.Application.OpenForms
                                If FormElem.Tag IsNot Nothing Then
                                    If FormElem.Tag.Equals("diag_active") Then
                                        diagOpen = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Closing the window removes it from OpenForms. DoDiag is then set to
                            ' IPAddress.None and the loop and handler end.
                            If diagOpen = False Then
                                'toggle off
                                DoDiag = Net.IPAddress.None 'ausschalten
                                Exit While
                            End If
                            ' Each pass waits 100 ms through Waittime, so DoDiag and the text are
                            ' updated about ten times per second.
                            Waittime(100)
                            ' DoDiag is set again on every pass, so diagnostics follow the current
                            ' tree selection. Changing to another device clears the text back to
                            ' "wait...". With no node selected (a refresh empties the tree) DoDiag
                            ' stays on the last device.
                            If TreeView1.SelectedNode Is Nothing Then
                            ElseIf TreeView1.SelectedNode.Parent Is Nothing Then  'umschalten zwischen nodes
                                ' The root node's ArtReply IP string goes through prepare_to_parse
                                ' before IPAddress.Parse; a string Parse rejects throws here and
                                ' ends the loop in the outer catch, with DoDiag left as it was.
                                DoDiag = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).IP))
                                If TreeView1.SelectedNode.Text.Equals(DiagInfo.Text) = False Then
                                    DiagInfo.Text = TreeView1.SelectedNode.Text
                                    DiagTextBox.Text = "wait..."
                                End If
                            Else
                                DoDiag = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(DirectCast(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).IP))
                                If TreeView1.SelectedNode.Parent.Text.Equals(DiagInfo.Text) = False Then
                                    DiagInfo.Text = TreeView1.SelectedNode.Parent.Text
                                    DiagTextBox.Text = "wait..."
                                End If
                            End If
                            Try
                                ' Text is appended only when DiagFIFO.Read2 returns a non-empty
                                ' string and the window still exists, each batch on a new line.
                                Dim diagText As String = DiagFIFO.Read2() 'alle einträge zusammen lesen
                                If diagText IsNot Nothing AndAlso diagText IsNot String.Empty Then
                                    If DiagInfo.IsDisposed = False Then
                                        DiagTextBox.AppendText(vbNewLine & diagText)
                                    End If
                                End If

                            Catch eb As ObjectDisposedException
                                ' The window can be disposed during DoEvents between the check
                                ' above and AppendText; that case is only logged and the next pass
                                ' ends the loop.
                                DebugPrint("ObjectDisposedException 0x1012C: DiagInfo-Form verworfen" & eb.ToString)
                            Catch ne As NullReferenceException
                                DebugPrint("NullReferenceException 0x1012D: DiagBuffer is empty" & ne.ToString)
                            Catch ex As Exception
                                DebugPrint("Exception 0x1012E: " & ex.ToString)
                            End Try
                        End While
                    End If
                End If
            Else
                ' The loop only starts when an DALDARELReply is found. A root node without children,
                ' whose Tag is only an ArtReply, leaves the window at "wait...".
                If TypeOf (TreeView1.SelectedNode.Tag) Is Protocol.DALDARELReply Then ' = nur bei geräten mit <4 Universen
                    If DiagInfo IsNot Nothing Then
                        Dim diagOpen As Boolean

                        ' Same loop as above, entered when a child node that holds the
                        ' DALDARELReply itself is selected.
                        While (True)
                            Application.DoEvents()
                            diagOpen = True
                            diagOpen = False
                            For Each FormElem As Form In My.Application.OpenForms
                                If FormElem.Tag IsNot Nothing Then
                                    If FormElem.Tag.Equals("diag_active") Then
                                        diagOpen = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If diagOpen = False Then
                                'toggle off
                                DoDiag = Net.IPAddress.None 'ausschalten
                                Exit While
                            End If
                            ' Same 100 ms pause and device switching as in the first loop.
                            Waittime(100)
                            If TreeView1.SelectedNode Is Nothing Then
                            ElseIf TreeView1.SelectedNode.Parent Is Nothing Then  'umschalten zwischen nodes
                                DoDiag = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).IP))
                                If TreeView1.SelectedNode.Text.Equals(DiagInfo.Text) = False Then
                                    DiagInfo.Text = TreeView1.SelectedNode.Text
                                    DiagTextBox.Text = "wait..."
                                End If
                            Else
                                DoDiag = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(DirectCast(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).IP))
                                If TreeView1.SelectedNode.Parent.Text.Equals(DiagInfo.Text) = False Then
                                    DiagInfo.Text = TreeView1.SelectedNode.Parent.Text
                                    DiagTextBox.Text = "wait..."
                                End If
                            End If
                            Try
                                ' Each batch read from DiagFIFO is appended as in the first loop.
                                Dim diagText As String = DiagFIFO.Read2()
                                If diagText IsNot Nothing AndAlso diagText IsNot String.Empty Then
                                    If DiagInfo.IsDisposed = False Then
                                        DiagTextBox.AppendText(vbNewLine & diagText)
                                    End If
                                End If

                            Catch eb As ObjectDisposedException
                                DebugPrint("ObjectDisposedException 0x1012F: DiagInfo-Form verworfen" & eb.ToString)
                            Catch ne As NullReferenceException
                                DebugPrint("NullReferenceException 0x10130: DiagBuffer is empty" & ne.ToString)
                            Catch ex As Exception
                                DebugPrint("Exception 0x10131: " & ex.ToString)
                            End Try
                        End While
                    End If
                End If
            End If
        Catch ne As NullReferenceException
            ' With no node selected, reading SelectedNode.Nodes throws here, so no loop runs,
            ' DoDiag is not changed and the window keeps its "nothing selected" text.
            DebugPrint("NullReferenceException 0x10132: DiagBuffer is empty" & ne.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0x10133: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the device list: clears the tree and the detail views, sends a poll on each local
    ''' interface in alleaddr and pumps messages for 1.5 s after each, then starts Timer5.
    ''' </summary>
    Private Sub AktualisierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AktualisierenToolStripMenuItem.Click
        If messagelock > 0 Then Exit Sub
        TreeView1.Nodes.Clear()
        Button_set.UseVisualStyleBackColor = True
        Picture1.Visible = False
        PropertyGrid1.SelectedObject = Nothing

        StatePanel(Nothing, Nothing, Nothing)


        ' With no interface list the tree stays empty and Timer5 is not started.
        If alleaddr Is Nothing Then Exit Sub

        For n As Int16 = 0 To alleaddr.Length - 1
            ' A new socket is made for each interface. ReuseAddress is set before Bind so port
            ' 6454, the Art-Net UDP port, can be bound on the interface address even when other
            ' sockets already use it.
            SendSocket = New Net.Sockets.UdpClient With {.EnableBroadcast = True}
            SendSocket.Client.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, True)
            Dim SourceEndPoint As New Net.IPEndPoint(Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(n).ipaddr)), 6454)
            Try
                ' Failures from here on open the messages view through
                ' MessagesToolStripMenuItem.PerformClick.
                SendSocket.Client.Bind(SourceEndPoint)
            Catch ex As Exception
                ' Any bind, send or close failure opens the messages view. A failed bind skips
                ' only this interface; a send or close failure ends the whole refresh, the
                ' remaining interfaces are skipped and Timer5 stays off.
                DebugPrint("Exception 0x101FB: " & ex.ToString)
                MessagesToolStripMenuItem.PerformClick()
                SendSocket.Close()
                Continue For
            End Try

            Try
                If wine = True Then
                    ' Only the first 12 + 2 = 14 bytes of the buffer returned by Pollbytes are
                    ' sent.
                    SendSocket.Send(Pollbytes(False, Net.IPAddress.None), 12 + 2, New Net.IPEndPoint(Net.IPAddress.Broadcast, 6454))
                Else
                    SendSocket.Send(Pollbytes(False, Net.IPAddress.None), 12 + 2, New Net.IPEndPoint(Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(n).bcastaddr)), 6454))

                End If

            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x10123: " & ne.ToString)
                MessagesToolStripMenuItem.PerformClick()
                SendSocket.Close()
                Exit Sub
            Catch se As Net.Sockets.SocketException
                DebugPrint("SocketException 0x10124: " & se.ToString)
                MessagesToolStripMenuItem.PerformClick()
                SendSocket.Close()
                Exit Sub
            Catch ex As Exception
                DebugPrint("Exception 0x10125: " & ex.ToString)
                MessagesToolStripMenuItem.PerformClick()
                SendSocket.Close()
                Exit Sub
            End Try

            Try
                SendSocket.Close()

            Catch ex As Exception
                DebugPrint("Exception 0x101FC: " & ex.ToString)
                MessagesToolStripMenuItem.PerformClick()
                Exit Sub
            End Try

            ' The thread pumps messages for 1500 ms after each interface, so with three interfaces
            ' the refresh blocks for about 4.5 s.
            Dim wicker As Long = MyMilliSecTimer()
            Do 'antworten sammeln
                Application.DoEvents()
            Loop Until MyMilliSecTimer() > (wicker + 1500)


        Next
        ' Timer5 is started only after every interface has been handled.
        Timer5.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the firmware update tool for the current tree. TopMost is switched on and off again
    ''' afterwards so the main window comes forward once without staying on top.
    ''' </summary>
    Private Sub FirmwareUpdateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareUpdateToolStripMenuItem.Click
        If messagelock > 0 Then Exit Sub
        If messagelock > 0 Then Exit Sub
        Me.TopMost = False
        FWProcessor = New FirmwareGUI(TreeView1)
        Me.TopMost = True
        Me.UpdateZOrder()
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Without Autopoll, each click sends one single poll for every entry index from 0 to
    ''' IPList.Depth - 1. With Autopoll, the click toggles periodic polling.
    ''' </summary>
    Private Sub PollingAusToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollingAusToolStripMenuItem.Click
        If messagelock > 0 Then Exit Sub

        If Programmeinstellungen.Autopoll = False Then

            For n As Int32 = 0 To IPList.Depth - 1
                SendPoll_Single(n)
            Next
        Else

            ' The menu text is the only record of the state: while it reads Str_Polling_aus
            ' polling is running and this click stops it, so the menu text and the button labels
            ' must stay in step.
            If PollingAusToolStripMenuItem.Text = My.Resources.Strings.Str_Polling_aus Then

                Timer7.Stop()
                StandardPollTimer.Stop()

                PollingAusToolStripMenuItem.Text = My.Resources.Strings.Str_Polling_an
                Button_Polloff.Text = "Poll on"
                Button_Polloff.BackColor = Color.Pink

            Else

                ' Before the timers start, one broadcast poll is sent on all interfaces so devices
                ' answer at once instead of after the first timer interval.
                SendPoll_Broadcast(alleaddr)
                StandardPollTimer.Start()
                Timer7.Start()

                PollingAusToolStripMenuItem.Text = My.Resources.Strings.Str_Polling_aus
                Button_Polloff.Text = "Poll off"
                Button_Polloff.BackColor = Color.FromArgb(224, 223, 227)
                Button_Polloff.UseVisualStyleBackColor = True

            End If

        End If
    End Sub

    ''' <summary>
    ''' Saves an XML snapshot of every device in the tree, one file per root node, named after the
    ''' node text.
    ''' </summary>
    Private Sub SnapshotToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SnapshotToolStripMenuItem.Click
        Dim ART As Protocol.ArtReply = Nothing
        Dim DALDAREL As Protocol.DALDARELReply

        For Each nod As System.Windows.Forms.TreeNode In TreeView1.Nodes


            Dim filename As String = System.Text.RegularExpressions.Regex.Replace(nod.Text.Substring(19) & " (" & nod.Text.Substring(0, 15) & ")", "[\\/:?*^""<>|]", "_")

            Try
                ART = DirectCast(nod.Tag, Protocol.ArtReply)
            Catch ex As NullReferenceException
                If ART Is Nothing Then Continue For
            End Try

            ' The number of children chooses the writer: XMLSave_2 for more than one, XMLSave_1
            ' for exactly one, and XMLSave with only the ArtReply for none. The first child's Tag
            ' must be a DALDARELReply, or the DirectCast throws.
            If nod.Nodes.Count > 0 Then
                DALDAREL = DirectCast(nod.Nodes(0).Tag, Protocol.DALDARELReply)

                If nod.Nodes.Count > 1 Then
                    XMLSave_2(nod, filename & ".xml")
                Else
                    XMLSave_1(nod, filename & ".xml")
                End If
            Else
                XMLSave(ART, filename & ".xml")
            End If

            ' The flag is checked after each device. When it is set, it is reset and akt_snap_path
            ' cleared, and the remaining devices are not saved.
            If akt_snap_cancel Then
                akt_snap_cancel = False
                akt_snap_path = Nothing
                Exit Sub
            End If

        Next nod

        ' akt_snap_path is also cleared after a full run, so each snapshot starts without a stored
        ' path.
        akt_snap_path = Nothing

    End Sub


#End Region
End Class
