' Handles the main window's menu commands and tree selections. It works on a device tree whose
' nodes carry protocol replies in their Tag. Top-level tags are read as ArtReply, and child tags
' as DaldarelReply, LSSRCReply, DALDARELDimReply or LSSMPRMReply. The CSV export and the firmware
' dump walk the top-level nodes. AfterSelect branches on the selected tag's type, then on its OEM
' and revision, to fill the property grid and picture and set StrNode_IP and StrOem. A positive
' messagelock makes several handlers return at once, and most caught failures are written with
' CCoreHelper.DebugPrint rather than shown to the user.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports GaltaLio.Helper
Imports GaltaLio.Protocol


Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

#Region "debug"

    ' für Programmeinstellungen.xml

#End Region
#Region "Menuitems"
    ''' <summary>
    ''' Writes one CSV per top-level node, named after the node's text. A node with children goes to
    ''' CSVSave_1 with the whole node. A childless node goes to CSVSave with only its ArtReply.
    ''' </summary>
    Private Sub AutoCSVToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCSVToolStripMenuItem.Click

        Dim lssres As DaldarelReply
        Dim err As ArtReply
        Dim Str As String


        For Each child As TreeNode In TreeView1.Nodes

            ' The node text must have at least 19 characters, or Substring throws. For
            ' "ABCDEFGHIJKLMNO1234Name" the name becomes "Name (ABCDEFGHIJKLMNO)", and characters
            ' 15 to 18 are dropped. Regex then turns each of \ / : ? * ^ " < > | into an
            ' underscore so the text can be used as a file name.
            Str = Regex.Replace(child.Text.Substring(19) + " " + "(" + child.Text.Substring(0, 15) + ")", "[\\/:?*^""<>|]", "_")

            Try
                ' DirectCast of a Nothing tag yields Nothing instead of throwing, so the check
                ' after the Try is what skips untagged nodes.
                err = DirectCast(child.Tag, ArtReply)
            Catch ex As NullReferenceException
                If (err Is Nothing) Then
                    Continue For
                End If
            End Try
            If (err Is Nothing) Then Continue For


            ' Both CSVSave_1 calls are the same, so any node with at least one child is exported
            ' through the node-based overload.
            If (child.Nodes.Count > 0) Then
                lssres = TryCast(child.Nodes(0).Tag, DaldarelReply)
                If (child.Nodes.Count > 1) Then
                    CSVSave_1(child, Str + ".csv")
                Else
                    CSVSave_1(child, Str + ".csv")
                End If
            Else
                CSVSave(err, Str + ".csv")
            End If

            ' akt_snap_cancel is checked after each save. When it is set, the flag is reset and
            ' the path cleared before the loop stops, so the next export starts clean.
            If (akt_snap_cancel = True) Then
                akt_snap_cancel = False
                akt_snap_path = Nothing
                Return
            End If
        Next

        ' The path is also cleared after a full run, so nothing carries over to the next export.
        akt_snap_path = Nothing

    End Sub

    ''' <summary>
    ''' Writes one block per device to the debug output. It joins the ArtReply firmware and revision
    ''' with the hardware sizes and counters from the first child's DaldarelReply.
    ''' </summary>
    Private Sub FirmwareDebugToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareDebugToolStripMenuItem.Click

        Dim ar As ArtReply
        Dim lssr As DaldarelReply
        CCoreHelper.DebugPrint("--- Firmware Debug Information ---")

        For Each child As TreeNode In Me.TreeView1.Nodes
            ' A node is skipped if its tag is not an ArtReply, or if it has no first child holding
            ' an DaldarelReply. A childless node throws at Nodes.Item(0), and the general Catch takes
            ' that.
            Try
                ar = DirectCast(child.Tag, ArtReply)
                lssr = DirectCast(child.Nodes.Item(0).Tag, DaldarelReply)
            Catch ex As Exception
                'Errorhandle
                Continue For
            End Try
            ' Each value is padded to a fixed width so the blocks line up in the text output.
            CCoreHelper.DebugPrint(child.Text.PadRight(38) + vbCrLf + _
                 "    Dev=" + ar.OEM.ToString().PadRight(20) + vbCrLf + _
                 "    FW=" + ar.FirmwareVersion.PadLeft(5) + vbCrLf + _
                 "    Rev=" + ar.Revision.PadLeft(4) + vbCrLf + _
                 "    Flash=" + lssr.Hardware.Flash_Size.ToString.PadLeft(8) + _
                 ", RAM=" + lssr.Hardware.RAM_Size.ToString.PadLeft(6) + _
                 ", PwrOn=" + CStr(lssr.Counters.PowerON_Starts.ToString.PadLeft(8)) + _
                 ", Failed=" + lssr.Counters.Failed_Starts.ToString.PadLeft(6) + vbCrLf + _
                 "    Running=" + lssr.Counters.Running_Time.ToString.PadLeft(16))
        Next

        CCoreHelper.DebugPrint("---------------- END ----------------")
        ' Writing with DebugPrint gives no visible feedback, so this short green notice tells the
        ' user to look in debug.txt.
        CCoreHelper.Info("New Information in debug.txt", 1500, Color.LightGreen)
    End Sub

    Private Sub SendenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendenToolStripMenuItem1.Click
        ' While messagelock is positive the window is not opened.
        If (Me.messagelock > 0) Then Return
        ' TopMost is switched off while the window is created, then on and off again. This raises
        ' the main form once without keeping it pinned above other windows.
        Me.TopMost = False
        lichtsender = New Lichtsenden(Programmeinstellungen.s16bitStepsize)
        Me.TopMost = True
        Me.UpdateZOrder()
        Me.TopMost = False
    End Sub

    ''' <summary>
    ''' Opens the receive window with DMXSender, guarded and raised the same way as the send window.
    ''' </summary>
    Private Sub EmpfangenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmpfangenToolStripMenuItem1.Click

        If (Me.messagelock > 0) Then Return
        Me.TopMost = False
        Lichtempfaenger = New Lichtempfangen(DMXSender)
        Me.TopMost = True
        Me.UpdateZOrder()
        Me.TopMost = False

    End Sub

    Private Sub LastErrorsToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastErrorsToolStripMenuItem.Click
        ' The collected error text is cleared after it is shown, so the next view lists only
        ' errors gathered since.
        MsgBox(errStr, MsgBoxStyle.OkOnly, "Last Errors")
        errStr = String.Empty
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        If (Me.messagelock > 0) Then Return
        CCoreHelper.Aboutbox(True)
    End Sub

    ''' <summary>
    ''' Path.GetTempPath ends with a separator, so appending "debug.txt" gives a valid file path.
    ''' </summary>
    Private Sub DebugtxtÖffnenToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugtxtÖffnenToolStripMenuItem.Click

        ' Outside Windows there is no notepad.exe: xdg-open shows it in the desktop's text viewer.
        Process.Start(If(Environment.OSVersion.ToString.StartsWith("Microsoft"), "notepad.exe", "xdg-open"), Path.GetTempPath() + "debug.txt")

    End Sub

    Private Sub MessagesToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessagesToolStripMenuItem.Click

        Try
            ' Each click flips visibility. If debugform is Nothing, the NullReferenceException is
            ' logged rather than shown.
            debugform.Visible = Not debugform.Visible
        Catch ex As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x1649942477: " + ex.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x1649942478: " + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Sets protdebugflag and labels btn_stop "Stop", then appends a marker to protdebug.txt before
    ''' toggling the protocol window.
    ''' </summary>
    Private Sub ProtokolleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProtokolleToolStripMenuItem.Click

        protdebugflag = True
        btn_stop.Text = "Stop"

        ' FileMode.Append creates the file if it is missing and writes at its end. The CR LF pair
        ' starts the ASCII marker "Protokolle" on a new line.
        Using MyStream As System.IO.FileStream = File.Open(Path.GetTempPath() + "protdebug.txt", FileMode.Append)
            Dim Info As Byte() = {13, 10}
            MyStream.Write(Info, 0, Info.Length)
            Dim i As ASCIIEncoding = New ASCIIEncoding
            Dim ByteArry As Byte() = i.GetBytes("Protokolle")
            MyStream.Write(ByteArry, 0, ByteArry.Length)
            MyStream.Close()
            ByteArry = Nothing : i = Nothing : Info = Nothing
        End Using

        Try
            ' As with the messages window, each click toggles visibility, and a missing form only
            ' leads to a log entry.
            protdebugform.Visible = Not protdebugform.Visible
        Catch ex As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x10144: " + ex.ToString)
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10145: " + ex.ToString)
        End Try

    End Sub

    Private Sub HilfeToolStripMenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HilfeToolStripMenuItem1.Click
        If (Me.messagelock > 0) Then Return

        Try
            ' The ofd_centering timer is started with interval 100 just before the help file is
            ' opened.
            ofd_centering.Interval = 100
            ofd_centering.Enabled = True
            ' StartupPath has no trailing separator, so the resource string must begin with one
            ' for the path to resolve.
            Help.ShowHelp(Me, Application.StartupPath + My.Resources.Strings.Str_DALDARELTool_chm)
        Catch ex As NullReferenceException
            CCoreHelper.Info(My.Resources.Strings.Str_Hilfedatei_nicht_verfuegbar_Siehe_Debugtxt, 1000, Color.LightPink)
            CCoreHelper.DebugPrint("NullReferenceException 0x10126: " + ex.ToString)
            ' Setting TopMost on and then off brings the form back to the front after the failure
            ' notice.
            Me.TopMost = True : Me.TopMost = False
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x10127: " + ex.ToString)
            Me.TopMost = True : Me.TopMost = False
        End Try

    End Sub
#End Region

#Region "Treeview"
    ''' <summary>
    ''' Runs on each selection. It polls the device behind the node, then fills the property grid,
    ''' picture and status from the tag's type. The previous picture is disposed at the end only if
    ''' it was replaced.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim oemStr As [String]
        Dim rev As [String]
        Dim RM As Boolean
        ' The current image is kept so it can be disposed once a new one has been loaded.
        Dim oldImage As System.Drawing.Image = Picture1.Image

        Button_set.UseVisualStyleBackColor = True

        If (Me.messagelock > 0) Then Return
        ' Nodes without a tag are ignored, so every branch below can rely on a non-Nothing Tag.
        If (TreeView1.SelectedNode.Tag Is Nothing) Then Return

        Try
            actualnode = TreeView1.SelectedNode
        Catch
            Return
        End Try
        ' RM is the result of Checkbit on Err_Mask with 4 * 4 = 16, read from the DALDARELDimReply
        ' on the second child. For a child node the parent's second child is used, and for a
        ' top-level node its own. Fewer than two children or another tag type leaves RM False.
        RM = False
        If (actualnode.Parent IsNot Nothing) Then
            Try
                RM = Helper.CCoreHelper.Checkbit((DirectCast(actualnode.Parent.Nodes(1).Tag, DALDARELDimReply)).Err_Mask, 4 * 4)
            Catch
            End Try
        Else
            Try
                RM = Helper.CCoreHelper.Checkbit((DirectCast(actualnode.Nodes(1).Tag, DALDARELDimReply)).Err_Mask, 4 * 4)
            Catch
            End Try
        End If

        If (TreeView1.Nodes.Count > 0) Then
            If (TreeView1.SelectedNode IsNot Nothing) Then

                ' A top-level node is polled at its own ArtReply IP and LocalIP. A child node is
                ' polled at its parent's, so every selection polls the top-level device.
                If (TreeView1.SelectedNode.Parent Is Nothing) Then
                    Poll_Send(DirectCast(TreeView1.SelectedNode.Tag, ArtReply).IP, (DirectCast(TreeView1.SelectedNode.Tag, ArtReply).LocalIP))
                Else
                    Poll_Send(DirectCast(TreeView1.SelectedNode.Parent.Tag, ArtReply).IP, (DirectCast(TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP))
                End If

            End If

        End If


        If (TypeOf TreeView1.SelectedNode.Tag Is ArtReply) Then
            Dim ar As ArtReply = TryCast(TreeView1.SelectedNode.Tag, ArtReply)


            Dim BoxAddr As Byte()

            If (Programmeinstellungen.Generate_XML = True) Then
                BoxAddr = ar.BoxAddr.GetAddressBytes
                Call ar.MakeXML("Art_" + BoxAddr(0).ToString + "_" + BoxAddr(1).ToString + "_" + BoxAddr(2).ToString + "_" + BoxAddr(3).ToString + ".xml", False)
                BoxAddr = Nothing
            End If

            CustomPropertyGrid(ar)

            ' The network and routing windows are filled only when the first child holds a
            ' DaldarelReply.
            If (TreeView1.SelectedNode.Nodes.Count > 0) AndAlso (TypeOf TreeView1.SelectedNode.Nodes.Item(0).Tag Is DaldarelReply) Then
                Try
                    ' The info windows are updated only when they are open, and they use the first
                    ' child's DaldarelReply.
                    If (Not NWInfo Is Nothing) Then
                        NWInfo.Text = TreeView1.SelectedNode.Text
                        NWInfoGrid.SelectedObject = DirectCast(TreeView1.SelectedNode.Nodes.Item(0).Tag, DaldarelReply).AllCounters
                    End If
                    If (Not RInfo Is Nothing) Then
                        RInfo.Text = TreeView1.SelectedNode.Text
                        FilteredProps(TreeView1.SelectedNode.Nodes.Item(0), {"Routing"}, RInfoGrid)
                    End If
                Catch ex As NullReferenceException
                    CCoreHelper.DebugPrint("NullReferenceException 0x10134: " + ex.ToString)
                Catch ex As Exception
                    CCoreHelper.DebugPrint("Exception 0x10135: " + ex.ToString)
                End Try
            End If

            ' The picture is chosen from the OEM, and for some OEMs also from the revision text or
            ' RM. Any OEM not listed falls to Unknown.bmp.
            Select Case ar.OEM
                Case OEM.OemDaldarelTool
                    ' The short name is compared exactly, trailing spaces included, so any other
                    ' padding shows Unknown.bmp.
                    If (ar.Shortname = "DALDAREL GaltaLio    ") Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Toolneu.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Unknown.bmp"))
                    End If

                Case OEM.OemDaldarelMasterGate
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MG.bmp"))

                Case OEM.OemDaldarelRailController
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("RC.bmp"))

                Case OEM.OemMasterPortRM
                    If (ar.Revision.EndsWith("T")) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM_T.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM.bmp"))
                    End If

                Case OEM.OemMasterSwitch
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MS.bmp"))

                Case OEM.OemMasterPort
                    ' Val reads the leading number of the revision. "11.2" gives 11.2 and shows
                    ' MP2.bmp, "10.9" shows MP.bmp, and text without a leading number gives 0.
                    If (Val(ar.Revision) >= 11.0) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP2.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP.bmp"))
                    End If

                Case OEM.OemMasterPortPs
                    If (Val(ar.Revision) >= 11.0) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP2PSU.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPPSU.bmp"))
                    End If

                Case OEM.OemMasterDmxV
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MDMX.bmp"))

                Case OEM.OemDALDARELPowerDim
                    ' RM takes priority over the revision. Without it, revision 23 or above shows
                    ' DimWM.bmp and anything lower shows Dim.bmp.
                    If (RM = True) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimRM.bmp"))
                    Else
                        If (Val(ar.Revision) >= 23) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimWM.bmp"))
                        ElseIf (Val(ar.Revision) >= 21) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Dim.bmp"))
                        Else
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Dim.bmp"))
                        End If
                    End If

                Case OEM.OemUnknownOrNotRegistred

                    ' An unregistered OEM with revision 90 or above is shown as the bootloader
                    ' picture.
                    If (Val(ar.Revision) >= 90) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Bootloader.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Unknown.bmp"))
                    End If

                Case Else
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Unknown.bmp"))
            End Select

            Init_Statepanel(True)

            Picture1.Show() : Picture1.BringToFront()

            ' StrOem is "0x" followed by the Hexx text of the high OEM part, then the low part.
            StrNode_IP = ar.BoxAddr.ToString
            StrOem = "0x" + Hexx(ar.valOemH).ToString() + Hexx(ar.valOem).ToString()


            oemStr = "(none)"

        ElseIf (TypeOf TreeView1.SelectedNode.Tag Is DaldarelReply) Then
            Dim daldarel As DaldarelReply = TryCast(TreeView1.SelectedNode.Tag, DaldarelReply)

            If (Programmeinstellungen.Generate_XML = True) Then
                ' prepare_to_parse prepares the reply's IP text for IPAddress.Parse. The four
                ' bytes then form a name such as "DALDAREL_10_0_0_5.xml".
                Dim Addr As Byte() = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(daldarel.IP)).GetAddressBytes
                Call daldarel.MakeXML("DALDAREL_" + Addr(0).ToString + "_" + Addr(1).ToString + "_" + Addr(2).ToString + "_" + Addr(3).ToString + ".xml", False, Nothing)
                Addr = Nothing
            End If

            oemStr = CStr(daldarel.OEM)
            ' Parent.Tag is Object, so Revision is resolved at runtime by late binding. An
            ' DaldarelReply node must therefore sit under a parent whose tag has a Revision member.
            rev = CStr(TreeView1.SelectedNode.Parent.Tag.Revision)

            If (oemStr <> "(none)") Then

                CustomPropertyGrid(daldarel)
                Try
                    If (TypeOf TreeView1.SelectedNode.Tag Is DALDARELReply) Then
                        If (Not NWInfo Is Nothing) Then
                            ' The window title uses the parent's text, because a DaldarelReply
                            ' node sits under its device's top-level node.
                            NWInfo.Text = TreeView1.SelectedNode.Parent.Text
                            NWInfoGrid.SelectedObject = DirectCast(TreeView1.SelectedNode.Tag, DaldarelReply).AllCounters
                        End If
                    End If
                Catch ex As NullReferenceException
                    CCoreHelper.DebugPrint("NullReferenceException 0x10136: " + ex.ToString)
                Catch ex As Exception
                    CCoreHelper.DebugPrint("Exception 0x1014A: " + ex.ToString)
                End Try

                ' The cases are the decimal text of hex literals; for example CStr(&H472) is
                ' "1138". A match therefore needs daldarel.OEM to convert to that same decimal
                ' text.
                Select Case oemStr
                    Case CStr(&H472)
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MG.bmp"))
                        Init_Statepanel(True)
                    Case CStr(&H473)
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("RC.bmp"))
                        Init_Statepanel(True)
                    Case CStr(&H850)
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MS.bmp"))
                        Init_Statepanel(True)
                    Case CStr(&H851)
                        ' rev comes from the parent's tag, so MP2.bmp or MP.bmp is chosen by the
                        ' parent's revision, with the same Val rule as above.
                        If (Val(rev) >= 11.0) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP2.bmp"))
                        Else
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP.bmp"))
                        End If
                        Init_Statepanel(True)

                    Case CStr(&H852)
                        If (Val(rev) >= 11.0) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MP2PSU.bmp"))
                        Else
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPPSU.bmp"))
                        End If
                        Init_Statepanel(True)

                    Case CStr(&HF40)
                        If (rev.EndsWith("T")) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM_T.bmp"))
                        Else
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM.bmp"))
                        End If
                        Init_Statepanel(True)

                    Case CStr(&H853)
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MDMX.bmp"))
                        Init_Statepanel(True)

                    Case CStr(&H475)
                        If (RM = True) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimRM.bmp"))
                        Else
                            If (Val(rev) >= 23) Then
                                Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimWM.bmp"))
                            Else
                                Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Dim.bmp"))
                            End If
                        End If
                        Init_Statepanel(True)

                    ' Unlike the other cases, this one does not call Init_Statepanel.
                    Case CStr(&HFF)
                        If (Val(rev) >= 90) Then
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Bootloader.bmp"))
                        Else
                            Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Unknown.bmp"))
                        End If

                    ' An OEM outside the list removes the node from the tree and returns.
                    ' Picture1, StrNode_IP and StrOem keep their previous values.
                    Case Else
                        TreeView1.SelectedNode.Remove()
                        daldarel = Nothing
                        Return

                End Select

                Picture1.Show() : Picture1.BringToFront()

                ' Parsing and printing again gives the address in the normal IPAddress text form
                ' rather than the raw reply text.
                StrNode_IP = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(daldarel.IP)).ToString
                StrOem = "0x" + Hexx(daldarel.valOemHi).ToString() + Hexx(daldarel.valoem).ToString()
            End If

        ElseIf (TypeOf TreeView1.SelectedNode.Tag Is LSSRCReply) Then
            Dim rc As LSSRCReply = TryCast(TreeView1.SelectedNode.Tag, LSSRCReply)

            If (Programmeinstellungen.Generate_XML = True) Then
                Dim Addr As Byte() = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rc.IP)).GetAddressBytes
                Call rc.MakeXML("DALDAREL_RC_" + Addr(0).ToString + "_" + Addr(1).ToString + "_" + Addr(2).ToString + "_" + Addr(3).ToString + ".xml", False)
                Addr = Nothing
            End If

            ' The address and OEM are stored as the reply gives them, without the "0x" formatting
            ' used for top-level nodes.
            oemStr = CStr(rc.OEM)
            If (oemStr <> "(none)") Then
                CustomPropertyGrid(rc)
                Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("RC.bmp"))
                Init_Statepanel(True)

                Picture1.Show() : Picture1.BringToFront()

                StrNode_IP = rc.IP
                StrOem = CStr(rc.OEM)
            End If

        ElseIf (TypeOf TreeView1.SelectedNode.Tag Is DALDARELDimReply) Then
            ' A dimmer node takes its revision and OEM from the parent's tag by late binding. The
            ' picture follows the same RM and revision-23 rule as the dimmer cases above.
            Dim dim_ As DALDARELDimReply = TryCast(TreeView1.SelectedNode.Tag, DALDARELDimReply)

            If (Programmeinstellungen.Generate_XML = True) Then
                Dim Addr As Byte() = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(dim_.IP)).GetAddressBytes
                Addr = Nothing
            End If

            rev = CStr(TreeView1.SelectedNode.Parent.Tag.Revision)
            oemStr = CStr(TreeView1.SelectedNode.Parent.Tag.OEM)
            If (oemStr <> "(none)") Then
                CustomPropertyGrid(dim_)

                If (RM) Then
                    Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimRM.bmp"))
                Else
                    If (Val(rev) >= 23) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("DimWM.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("Dim.bmp"))
                    End If
                End If

                Init_Statepanel(True)

                Picture1.Show() : Picture1.BringToFront()

                StrNode_IP = dim_.IP
                StrOem = CStr(TreeView1.SelectedNode.Parent.Tag.OEM)
            End If

        ElseIf (TypeOf TreeView1.SelectedNode.Tag Is LSSMPRMReply) Then
            ' For this reply type only parent OEM &H472 and &HF40 update the display. Any other
            ' value leaves the grid, picture and status as they were.
            Dim prm As LSSMPRMReply = TryCast(TreeView1.SelectedNode.Tag, LSSMPRMReply)

            If (Programmeinstellungen.Generate_XML = True) Then
                Dim Addr As Byte() = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(prm.IP)).GetAddressBytes
                Addr = Nothing
            End If

            rev = CStr(TreeView1.SelectedNode.Parent.Tag.Revision)
            oemStr = CStr(TreeView1.SelectedNode.Parent.Tag.OEM)

            Select Case oemStr
                Case CStr(&H472)
                    CustomPropertyGrid(prm)
                    ' With OEM &H472 both branches load MG.bmp, so the revision suffix does not
                    ' change the picture here.
                    If (rev.EndsWith("T")) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MG.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MG.bmp"))
                    End If
                    Init_Statepanel(True)

                    Picture1.Show() : Picture1.BringToFront()

                    StrNode_IP = prm.IP
                    StrOem = CStr(TreeView1.SelectedNode.Parent.Tag.OEM)

                Case CStr(&HF40)
                    CustomPropertyGrid(prm)
                    If (rev.EndsWith("T")) Then
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM_T.bmp"))
                    Else
                        Picture1.Image = System.Drawing.Image.FromStream(GetPictureFromRessource("MPRM.bmp"))
                    End If
                    Init_Statepanel(True)

                    Picture1.Show() : Picture1.BringToFront()

                    StrNode_IP = prm.IP
                    StrOem = CStr(TreeView1.SelectedNode.Parent.Tag.OEM)

                Case CStr("(none)")


                Case Else

            End Select

            If (oemStr <> "(none)") Then

            End If

        Else


        End If


        ' Each successful FromStream creates a new Image, so a new picture always frees the one it
        ' replaced. If the picture was not changed, the old image is kept.
        If (oldImage IsNot Nothing AndAlso Picture1.Image IsNot oldImage) Then oldImage.Dispose()

    End Sub

#End Region

End Class
