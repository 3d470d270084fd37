' Handles keyboard and mouse input on the device tree, builds the right-click and Shift+F10
' context menus, paints the tree nodes, loads objects into the property grid, and lays out the
' six-label status panel. Both input handlers do nothing while messagelock is above zero, and
' DrawNode greys the whole tree in that state. Each new context menu goes into the shared CMenu
' field and is attached either to a node or to the tree itself, and the menu it replaces then goes
' through DisposeMenu. CustomPropertyGrid and RetryCustomPropertyGrid share the customGridRetrying
' flag, which limits a failed grid load to one retry. Start_Statepanel builds the status panel
' layout, and Init_Statepanel resets its visibility and clears the label texts.
Imports System.Net
Imports GaltaLio.Helper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete removes the selected node, Return expands or collapses it, Shift+F10 builds the same
    ''' menus a right-click does, and Escape asks before quitting. Nothing happens when no node is
    ''' selected or messagelock is above zero, and Passwort is cleared for any key that gets past
    ''' these two checks.
    ''' </summary>
    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        Button_set.UseVisualStyleBackColor = True
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If messagelock > 0 Then Exit Sub

        Passwort = String.Empty

        If e.KeyCode = Keys.Delete Then
            Try
                ' The tree stays disabled while a node is deleted, and the bare Catch at the end
                ' enables it again, so a failed delete does not leave it disabled.
                TreeView1.Enabled = False
                ' For a child node, the device data is read from the parent's Tag. If that Tag is
                ' not an ArtReply, the general Catch logs the error and the node is removed
                ' anyway. Poll_Send runs only when the parent is drawn in black.
                If Not TreeView1.SelectedNode.Parent Is Nothing Then
                    Try
                        Dim node_host As String = CCoreHelper.prepare_to_parse(CType(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).IP.ToString)
                        Dim node_local As IPAddress = CType(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).LocalIP
                        If TreeView1.SelectedNode.Parent.ForeColor = System.Drawing.Color.Black Then Poll_Send(node_host, node_local)
                    Catch ex As Sockets.SocketException
                        CCoreHelper.DebugPrint("SocketException 0x1014B: " & ex.ToString)
                    Catch ex As NullReferenceException
                        CCoreHelper.DebugPrint("NullReferenceException 0x10137: " & ex.ToString)
                    Catch ex As Exception
                        CCoreHelper.DebugPrint("Exception 0x10138: " & ex.ToString)
                    End Try
                    ' With exactly two children, both are removed and the parent stays. Index 1
                    ' goes first so that index 0 is still valid for the second call. With any
                    ' other count, only the selected node is removed.
                    If TreeView1.SelectedNode.Parent.Nodes.Count = 2 Then
                        With TreeView1.SelectedNode.Parent
                            .Nodes.RemoveAt(1)
                            .Nodes.RemoveAt(0)
                        End With
                    Else
                        TreeView1.SelectedNode.Remove()
                    End If
                Else
                    ' A top-level node carries its own ArtReply in Tag, and the node itself is
                    ' removed after the poll attempt.
                    Try
                        Dim node_host As String = CCoreHelper.prepare_to_parse(CType(TreeView1.SelectedNode.Tag, Protocol.ArtReply).IP.ToString)
                        Dim node_local As IPAddress = CType(TreeView1.SelectedNode.Tag, Protocol.ArtReply).LocalIP
                        If TreeView1.SelectedNode.ForeColor = System.Drawing.Color.Black Then Poll_Send(node_host, node_local)
                    Catch ex As Sockets.SocketException
                        CCoreHelper.DebugPrint("SocketException 0x10139: " & ex.ToString)
                    Catch ex As NullReferenceException
                        CCoreHelper.DebugPrint("NullReferenceException 0x1013A: " & ex.ToString)
                    Catch ex As Exception
                        CCoreHelper.DebugPrint("Exception 0x1013B: " & ex.ToString)
                    End Try
                    TreeView1.SelectedNode.Remove()
                End If
                TreeView1.Enabled = True
                TreeView1.Focus()
            Catch
                TreeView1.Enabled = True
                TreeView1.Focus()
            End Try
        ElseIf e.KeyCode = Keys.Return Then
            ' Pressing Return on an expanded node collapses it, and pressing it on a collapsed
            ' node expands it.
            If Not TreeView1.SelectedNode.IsExpanded Then TreeView1.SelectedNode.Expand() Else TreeView1.SelectedNode.Collapse()
        ElseIf e.KeyCode = Keys.F10 And e.Shift Then
            Dim mynode As System.Windows.Forms.TreeNode = TreeView1.SelectedNode
            If Not mynode Is Nothing Then
                TreeView1.SelectedNode = mynode
                CMenu = New ContextMenuStrip
                CMenu.ShowItemToolTips = False
                ' The menu font follows the form size, and both the height and the width must
                ' exceed the limit. For example, 1100 by 1300 gives 12 pt, 1100 by 1200 fails the
                ' first width test and gives 9.75 pt, and 800 by 1000 gives 8.25 pt.
                If Me.Height > 1000 And Me.Width > 1250 = True Then
                    CMenu.Font = MyFont("Tahoma", 12, FontStyle.Regular)
                ElseIf Me.Height > 900 And Me.Width > 1100 = True Then
                    CMenu.Font = MyFont("Tahoma", 9.75, FontStyle.Regular)
                Else
                    CMenu.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
                End If

                ' A node menu uses cms_Opening and cms_ItemClicked, while the tree-level menu
                ' further down uses the variants ending in 2, so the handlers can tell node
                ' actions from actions on the whole tree.
                AddHandler CMenu.Opening, AddressOf cms_Opening
                AddHandler CMenu.Closed, AddressOf cms_Closed
                AddHandler CMenu.ItemClicked, AddressOf cms_ItemClicked
                ' The old menu is captured before the swap and disposed only afterwards, so the
                ' node never points to a disposed menu.
                Dim oldMenu As ContextMenuStrip = TreeView1.SelectedNode.ContextMenuStrip
                TreeView1.SelectedNode.ContextMenuStrip = CMenu
                DisposeMenu(oldMenu)
            Else
                ' This menu is attached to the tree itself rather than to a node.
                CMenu = New ContextMenuStrip
                CMenu.ShowItemToolTips = False

                If Me.Height > 1000 And Me.Width > 1250 = True Then
                    CMenu.Font = MyFont("Tahoma", 12, FontStyle.Regular)
                ElseIf Me.Height > 900 And Me.Width > 1100 = True Then
                    CMenu.Font = MyFont("Tahoma", 9.75, FontStyle.Regular)
                Else
                    CMenu.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
                End If

                AddHandler CMenu.Opening, AddressOf cms_Opening2
                AddHandler CMenu.Closed, AddressOf cms_Closed
                AddHandler CMenu.ItemClicked, AddressOf cms_ItemClicked2
                Dim oldMenu As ContextMenuStrip = TreeView1.ContextMenuStrip
                TreeView1.ContextMenuStrip = CMenu
                DisposeMenu(oldMenu)
            End If
            mynode = Nothing
        ElseIf e.KeyCode = Keys.Escape Then
            ' Only OK starts the exit. The exit handler is called with Nothing for both the sender
            ' and the event arguments.
            If CCoreHelper.Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                BeendenToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A right-click selects the node under the cursor and attaches a node menu to it, or attaches
    ''' a tree-level menu when the click hits empty space. A left-click selects the node under the
    ''' cursor and may show DALDAREL counters in NWInfo.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        Button_set.UseVisualStyleBackColor = True
        If messagelock > 0 Then Exit Sub
        Passwort = String.Empty
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim mynode As System.Windows.Forms.TreeNode
            mynode = TreeView1.GetNodeAt(e.X, e.Y)
            If Not mynode Is Nothing Then
                ' The node is selected before its menu is built, so the menu handlers find it as
                ' TreeView1.SelectedNode.
                TreeView1.SelectedNode = mynode
                CMenu = New ContextMenuStrip
                CMenu.ShowItemToolTips = False
                If Me.Height > 1000 And Me.Width > 1250 = True Then
                    CMenu.Font = MyFont("Tahoma", 12, FontStyle.Regular)
                ElseIf Me.Height > 900 And Me.Width > 1100 = True Then
                    CMenu.Font = MyFont("Tahoma", 9.75, FontStyle.Regular)
                Else
                    CMenu.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
                End If

                AddHandler CMenu.Opening, AddressOf cms_Opening
                AddHandler CMenu.Closed, AddressOf cms_Closed
                AddHandler CMenu.ItemClicked, AddressOf cms_ItemClicked
                Dim oldMenu As ContextMenuStrip = TreeView1.SelectedNode.ContextMenuStrip
                TreeView1.SelectedNode.ContextMenuStrip = CMenu
                DisposeMenu(oldMenu)
            Else
                CMenu = New ContextMenuStrip
                CMenu.ShowItemToolTips = False
                If Me.Height > 1000 And Me.Width > 1250 = True Then
                    CMenu.Font = MyFont("Tahoma", 12, FontStyle.Regular)
                ElseIf Me.Height > 900 And Me.Width > 1100 = True Then
                    CMenu.Font = MyFont("Tahoma", 9.75, FontStyle.Regular)
                Else
                    CMenu.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
                End If

                AddHandler CMenu.Opening, AddressOf cms_Opening2
                AddHandler CMenu.Closed, AddressOf cms_Closed
                AddHandler CMenu.ItemClicked, AddressOf cms_ItemClicked2
                Dim oldMenu As ContextMenuStrip = TreeView1.ContextMenuStrip
                TreeView1.ContextMenuStrip = CMenu
                DisposeMenu(oldMenu)
            End If
            mynode = Nothing

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            Try
                ' GetNodeAt returns Nothing on empty space, so a left-click there clears the
                ' selection.
                TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
            Catch ex As Exception
                Exit Sub
            End Try
            Dim mynode As System.Windows.Forms.TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
            Try
                mynode = TreeView1.GetNodeAt(e.X, e.Y)
            Catch ex As Exception
                Exit Sub
            End Try
            If Not mynode Is Nothing Then
                mynode.ToolTipText = "data requested"
                Try
                    ' OEM is read late-bound from the Tag. A Tag without that member, or a node
                    ' without a Tag, ends the handler here, before the click flags at the end are
                    ' set.
                    oldoem = mynode.Tag.OEM
                Catch ex As Exception
                    Exit Sub
                End Try

                Try
                    ' Select Case True runs the first case whose expression is True. The And in
                    ' each case does not short-circuit, so the TypeOf test runs even when the text
                    ' does not match. Only the features case and the fallback case write to
                    ' NWInfo. The rebuild and reuse branches contain no code.
                    Select Case True
                        ' The features node shows the counters from its own Tag and takes the
                        ' NWInfo title from its parent's text, but only while the grid holds a
                        ' PropertyManager. Otherwise the timestamps are compared late-bound, and
                        ' an empty grid raises the NullReferenceException that is logged further
                        ' down.
                        Case mynode.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features And TypeOf mynode.Tag Is Protocol.DALDARELReply
                            If TypeOf PropertyGrid1.SelectedObject Is Protocol.PropertyManager Then
                                Try
                                    If Not NWInfo Is Nothing Then
                                        NWInfo.Text = TreeView1.SelectedNode.Parent.Text
                                        NWInfoGrid.SelectedObject = CType(mynode.Tag, Protocol.DALDARELReply).AllCounters
                                    End If
                                Catch ex As Exception
                                    CCoreHelper.DebugPrint("Error 1 in Mousedown: " & ex.ToString)
                                End Try
                            Else
                                If PropertyGrid1.SelectedObject.timestamp < mynode.Tag.timestamp Then
                                    ' we have to rebuild this section
                                Else
                                    ' we can reuse this propertygrid page - simply ref it on selectionchanged to this node...
                                End If
                            End If
                        Case mynode.Text = My.Resources.Strings.Str_Rangierung_props And TypeOf mynode.Tag Is Protocol.LSSRCReply
                            If TypeOf PropertyGrid1.SelectedObject Is Protocol.PropertyManager Then
                            Else
                                If PropertyGrid1.SelectedObject.timestamp < mynode.Tag.timestamp Then
                                    ' we have to rebuild this section
                                Else
                                    ' we can reuse this propertygrid page - simply ref it on selectionchanged to this node...
                                End If
                            End If
                        ' A node with a features or Rangierung text whose Tag has a different type
                        ' fails its own case and is also excluded by the fallback, so it ends in
                        ' Case Else.
                        Case mynode.Text = My.Resources.Strings.Str_Dimmerparameter_props And TypeOf mynode.Tag Is Protocol.DALDARELDimReply
                            If TypeOf PropertyGrid1.SelectedObject Is Protocol.PropertyManager Then
                            Else
                                If PropertyGrid1.SelectedObject.timestamp < mynode.Tag.timestamp Then
                                    ' we have to rebuild this section
                                Else
                                    ' we can reuse this propertygrid page - simply ref it on selectionchanged to this node...
                                End If
                            End If
                        ' A node with the MPRM text but a Tag other than LSSMPRMReply is not
                        ' excluded by the fallback below, so it is handled there.
                        Case mynode.Text = My.Resources.Strings.Str_MPRMparameter_props And TypeOf mynode.Tag Is Protocol.LSSMPRMReply
                            If TypeOf PropertyGrid1.SelectedObject Is Protocol.PropertyManager Then
                            Else
                                If PropertyGrid1.SelectedObject.timestamp < mynode.Tag.timestamp Then
                                    ' we have to rebuild this section
                                Else
                                    ' we can reuse this propertygrid page - simply ref it on selectionchanged to this node...
                                End If
                            End If
                        ' Any node whose text is none of the three listed lands here. Its counters
                        ' are shown from its first child, when that child's Tag is an DALDARELReply.
                        Case Not mynode.Text.Equals(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features) _
                             And Not mynode.Text.Equals(My.Resources.Strings.Str_Rangierung_props) _
                             And Not mynode.Text.Equals(My.Resources.Strings.Str_Dimmerparameter_props)
                            If TypeOf PropertyGrid1.SelectedObject Is Protocol.PropertyManager Then
                            Else
                                If PropertyGrid1.SelectedObject.timestamp < mynode.Tag.timestamp Then
                                    ' we have to rebuild this section
                                Else
                                    ' we can reuse this propertygrid page - simply ref it on selectionchanged to this node...
                                End If
                            End If
                            Try
                                ' In this case the counters come from the first child, and the
                                ' NWInfo title is the selected node's own text rather than its
                                ' parent's.
                                If mynode.Nodes.Count > 0 Then
                                    If TypeOf mynode.Nodes(0).Tag Is Protocol.DALDARELReply Then
                                        If Not NWInfo Is Nothing Then
                                            NWInfo.Text = TreeView1.SelectedNode.Text
                                            NWInfoGrid.SelectedObject = CType(mynode.Nodes(0).Tag, Protocol.DALDARELReply).AllCounters
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                CCoreHelper.DebugPrint("Error 2 in Mousedown: " & ex.ToString)
                            End Try
                        Case Else
                            ' irgend etwas ist kaputt ...
                    End Select
                    ' The grid is refreshed after every case, Case Else included.
                    PropertyGrid1.Refresh()
                    Dim nowje As Boolean = True
                Catch ex As NullReferenceException
                    CCoreHelper.DebugPrint("NullReferenceException 0x1013C: " & ex.ToString)
                Catch ex As Exception
                    CCoreHelper.DebugPrint("Exception 0x1013D: " & ex.ToString)
                End Try
            Else
                Dim nix = True
            End If
            mynode = Nothing
        End If

        ' These three flags are set on every mouse click that passes the messagelock check and
        ' none of the early exits above.
        clickevent = True                 'release control for btn_save_click
        btn_save_clickevent = True        'release control for btn_save_click
        btn_restore_clickevent = True     'release control for btn_restore_click
    End Sub

    ''' <summary>
    ''' A selected node is filled blue with white text, or filled grey with black text while
    ''' messagelock is set. An unselected node is drawn by the control unless messagelock is set, in
    ''' which case it is greyed as well, so the whole tree looks disabled. The fill rectangle comes
    ''' from NodeBounds and is widened by a further 200 pixels.
    ''' </summary>
    Private Sub TreeView1_DrawNode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs)
        Dim rect As Rectangle = NodeBounds(e.Node)
        rect.Width += 200

        ' The bitwise And gives a nonzero value only when the Selected bit is set, and VB treats
        ' that value as True.
        If e.State And TreeNodeStates.Selected Then
            If messagelock = 0 Then
                e.Graphics.FillRectangle(Brushes.DodgerBlue, rect)
                Dim font As Font = e.Node.NodeFont
                If font Is Nothing Then
                    font = CType(sender, TreeView).Font
                End If
                ' The 1.06 horizontal scale also moves the text: Left+1 = 101 is drawn at about
                ' 107. The transform stays on e.Graphics for the focus rectangle drawn later in
                ' this call.
                e.Graphics.ScaleTransform(1.06, 1)
                e.Graphics.DrawString(e.Node.Text, font, Brushes.White, e.Bounds.Left + 1, e.Bounds.Top + 1)
            Else
                e.Graphics.FillRectangle(Brushes.LightGray, rect)
                Dim font As Font = e.Node.NodeFont
                If font Is Nothing Then
                    font = CType(sender, TreeView).Font
                End If
                e.Graphics.ScaleTransform(1.06, 1)
                e.Graphics.DrawString(e.Node.Text, font, Brushes.Black, e.Bounds.Left + 1, e.Bounds.Top + 1)
            End If

        Else
            If messagelock = 0 Then
                e.DrawDefault = True
            Else
                e.Graphics.FillRectangle(Brushes.LightGray, rect)
                Dim font As Font = e.Node.NodeFont
                If font Is Nothing Then
                    font = CType(sender, TreeView).Font
                End If
                e.Graphics.ScaleTransform(1.06, 1)
                e.Graphics.DrawString(e.Node.Text, font, Brushes.Black, e.Bounds.Left + 1, e.Bounds.Top + 1)
            End If
        End If

        If Not e.Node.Tag Is Nothing Then
        End If

        ' The dotted frame is one pixel smaller in both directions, so its right and bottom edges
        ' fall inside the node's bounds. The pen is disposed in Finally even if drawing throws.
        If e.State And TreeNodeStates.Focused Then
            Dim pen As Pen = New Pen(Color.Black)
            Try
                pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                Dim node_rect As Rectangle = NodeBounds(e.Node)
                node_rect.Size = New Size(node_rect.Width - 1, node_rect.Height - 1)
                e.Graphics.DrawRectangle(pen, node_rect)
            Finally
                pen.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' When the node has a Tag, its bounds grow to the right by the width of the Tag's text in
    ''' tagFont plus 6. Shifting by half the width and then inflating by half on each side keeps the
    ''' left edge where it was. For example, X=10, W=50 and a width of 20 give an offset to X=20,
    ''' then X=10, W=70. An odd width such as 21 loses one pixel to integer division.
    ''' </summary>
    Private Function NodeBounds(ByVal node As TreeNode) As Rectangle
        Dim bounds As Rectangle = node.Bounds
        If Not node.Tag Is Nothing Then
            Dim gr As Graphics = TreeView1.CreateGraphics
            Dim textWidth As Integer = CInt(gr.MeasureString(node.Tag.ToString, tagFont).Width) + 6 ' needed for cool effect only. May disturb future purpose?!
            bounds.Offset(textWidth \ 2, 0)
            bounds = Rectangle.Inflate(bounds, textWidth \ 2, 0)
            gr.Dispose()
        End If
        Return bounds
    End Function

    ''' <summary>
    ''' Every browsable property of the object is listed with show set to True, the object is
    ''' wrapped in a PropertyManager with that list, and the result is shown in the grid.
    ''' Manage_Tabs runs before the properties are read. If the grid assignment fails, the
    ''' document-scope tabs are cleared and the load is retried once.
    ''' </summary>
    Private Sub CustomPropertyGrid(ByVal _Outprot As Object)
        Using MyProperties As DataTable = New DataTable("MyProperties")

            MyProperties.Columns.Add("PropertyName", GetType(String))
            MyProperties.Columns.Add("show", GetType(Boolean))
            Manage_Tabs(_Outprot) ' adding tabs if they are specified 
            Dim myPropertydescriptor As System.ComponentModel.PropertyDescriptor
            For Each myPropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(_Outprot)
                ' Properties marked as not browsable are left out of the list.
                If myPropertyDescriptor.IsBrowsable Then
                    Dim controlRow As DataRow = MyProperties.NewRow
                    controlRow("PropertyName") = myPropertyDescriptor.Name
                    controlRow("show") = True
                    MyProperties.Rows.Add(controlRow)
                    controlRow = Nothing
                End If
            Next

            Dim outprot As Protocol.PropertyManager = New Protocol.PropertyManager(_Outprot)
            outprot.PropertyList = MyProperties

            Try
                PropertyGrid1.SelectedObject = outprot
                Dim x As Boolean = True
            Catch ex As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x1013E: " & ex.ToString)
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
                RetryCustomPropertyGrid(_Outprot)
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x1013F: " & ex.ToString)
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
                RetryCustomPropertyGrid(_Outprot)
            End Try
            outprot = Nothing
            myPropertydescriptor = Nothing
        End Using
    End Sub

    ''' <summary>
    ''' Disposes a context menu that a new one replaces. The buttons and text boxes in its submenus
    ''' are the form's own fields, which the next opening adds again, so they leave it first and
    ''' are not disposed with it.
    ''' </summary>
    Private Sub DisposeMenu(ByVal menu As ToolStrip, Optional ByVal submenu As Boolean = False)
        If menu Is Nothing Then Exit Sub
        ' The loop walks a copy of the items, because removing items from the live collection
        ' during For Each would break the enumeration.
        For Each item As ToolStripItem In menu.Items.Cast(Of ToolStripItem)().ToArray()
            If TypeOf item Is ToolStripButton OrElse TypeOf item Is ToolStripControlHost Then
                menu.Items.Remove(item)
            ElseIf TypeOf item Is ToolStripMenuItem AndAlso CType(item, ToolStripMenuItem).HasDropDownItems Then
                ' Drop-downs are handled recursively with submenu set to True, so their hosted
                ' controls are detached but the drop-down itself is not disposed here.
                DisposeMenu(CType(item, ToolStripMenuItem).DropDown, True)
            End If
        Next
        ' A submenu is disposed with the menu that holds it.
        If Not submenu Then menu.Dispose()
    End Sub

    ''' <summary>
    ''' This flag is True only during a retry, which keeps a failing CustomPropertyGrid from
    ''' retrying again inside its own retry.
    ''' </summary>
    Private customGridRetrying As Boolean

    ''' <summary>
    ''' If the first load fails, the flag is set and the load runs a second time. If that also
    ''' fails, its Catch finds the flag set and returns. The Finally block clears the flag, so a
    ''' later failure can retry once again.
    ''' </summary>
    Private Sub RetryCustomPropertyGrid(ByVal _Outprot As Object)
        If customGridRetrying Then Exit Sub
        customGridRetrying = True
        Try
            CustomPropertyGrid(_Outprot)
        Finally
            customGridRetrying = False
        End Try
    End Sub


    ''' <summary>
    ''' The panel's visibility follows the argument, but every label is always made visible, emptied
    ''' and brought to the front. SendToBack puts the panel behind its sibling controls.
    ''' </summary>
    Private Sub Init_Statepanel(ByVal visible As Boolean)

        statepn.SendToBack()
        statepn.Visible = visible

        statelb1.Visible = True
        statelb1.Text = ""
        statelb1.BringToFront()

        statelb2.Visible = True
        statelb2.Text = ""
        statelb2.BringToFront()

        statelb3.Visible = True
        statelb3.Text = ""
        statelb3.BringToFront()

        statelb4.Visible = True
        statelb4.Text = ""
        statelb4.BringToFront()

        statelb5.Visible = True
        statelb5.Text = ""
        statelb5.BringToFront()

        statelb6.Visible = True
        statelb6.Text = ""
        statelb6.BringToFront()

    End Sub

    ''' <summary>
    ''' The inner table sits inside statepn, and statepn sits in column 0, row 2 of
    ''' tlp_Treeview_State. Each call adds six more row styles and one more column style to tlp.
    ''' </summary>
    Private Sub Start_Statepanel()
        statepn.Controls.Add(tlp)
        Me.tlp_Treeview_State.Controls.Add(statepn, 0, 2)
        tlp.ColumnCount = 1
        tlp.RowCount = 6
        tlp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        ' Six rows of 16.67 percent each add up to about 100, so the labels share the height
        ' evenly.
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))
        tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.67!))

        statelb1.Dock = DockStyle.Fill
        statelb2.Dock = DockStyle.Fill
        statelb3.Dock = DockStyle.Fill
        statelb4.Dock = DockStyle.Fill
        statelb5.Dock = DockStyle.Fill
        statelb6.Dock = DockStyle.Fill

        statelb1.Name = "sLabel1"
        statelb2.Name = "sLabel2"
        statelb3.Name = "sLabel3"
        statelb4.Name = "sLabel4"
        statelb5.Name = "sLabel5"
        statelb6.Name = "sLabel6"

        statelb1.Font = New Font("Arial", 9.75, FontStyle.Bold)
        statelb2.Font = New Font("Arial", 9.75, FontStyle.Bold)
        statelb3.Font = New Font("Arial", 9.75, FontStyle.Bold)
        statelb4.Font = New Font("Arial", 9.75, FontStyle.Bold)
        statelb5.Font = New Font("Arial", 9.75, FontStyle.Bold)
        statelb6.Font = New Font("Arial", 9.75, FontStyle.Bold)

        statelb1.ForeColor = Color.Black
        ' The second and fifth labels are dark red, and the rest are black.
        statelb2.ForeColor = Color.DarkRed
        statelb3.ForeColor = Color.Black
        statelb4.ForeColor = Color.Black
        statelb5.ForeColor = Color.DarkRed
        statelb6.ForeColor = Color.Black
        ' GaltaLioState_str
        ' TimeState_str
        ' SerialState_str
        ' ProgramState_str
        ' Co2State_str
        statelb1.TextAlign = ContentAlignment.MiddleLeft
        statelb2.TextAlign = ContentAlignment.MiddleLeft
        statelb3.TextAlign = ContentAlignment.MiddleLeft
        statelb4.TextAlign = ContentAlignment.MiddleLeft
        statelb5.TextAlign = ContentAlignment.MiddleLeft
        statelb6.TextAlign = ContentAlignment.MiddleLeft

        statelb1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        statelb2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        statelb3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        statelb4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        statelb5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        statelb6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)

        ' Label n goes into row n-1, so the top-to-bottom order follows the label numbers.
        tlp.Controls.Add(statelb1, 0, 0)
        tlp.Controls.Add(statelb2, 0, 1)
        tlp.Controls.Add(statelb3, 0, 2)
        tlp.Controls.Add(statelb4, 0, 3)
        tlp.Controls.Add(statelb5, 0, 4)
        tlp.Controls.Add(statelb6, 0, 5)
        statepn.Dock = DockStyle.Fill
        tlp.Dock = DockStyle.Fill
    End Sub

End Class
