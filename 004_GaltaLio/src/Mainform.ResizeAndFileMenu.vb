' Handles the main window's shutdown, font scaling on resize, and the File and device menu
' commands. Shutdown happens in two stages: FormClosing raises going_down, then FormClosed
' disposes child controls in repeated passes, closes one listen socket per entry of alleaddr, and
' disposes a form tagged "diag_active". Resize derives each font size from current control
' dimensions, taking the smaller of a height-based and a width-based candidate so text fits both
' ways, then repaints a 16-by-8 grid of cells on the "Rangierung" panel one cell at a time. Menu
' handlers load or save the device tree through TreeViewDataAccess, toggle the UI culture between
' de-DE and en-US, and send identify or reset commands to the selected device; several of them do
' nothing while messagelock is positive.
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports System.Drawing.Color
Imports System.Runtime.InteropServices

Imports GaltaLio.Protocol
Imports GaltaLio.Helper.CCoreHelper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Mainform 
    '''   Close
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Mainform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Raised before FormClosed begins disposing controls and sockets, so the flag is already
        ' True for the whole teardown.
        going_down = True
    End Sub

    ''' <summary>
    ''' GALTALIO is about to close
    ''' DISPOSE resources
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub MainForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Teardown can take a while, since every disposed control is followed by a 100 ms sleep.
        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        Dim close_me As Boolean = True
        Try
            ' Counter bounds the outer loop. It is decremented before the test, so at most 49
            ' disposal passes run (the 50th check sees 0 and exits) even if controls keep
            ' remaining in Me.Controls.
            Dim Counter As Int32 = 50

            ' A single For Each pass may not leave the collection empty, so passes repeat until no
            ' controls remain or the counter runs out.
            While (Me.Controls.Count <> 0)
                Counter -= 1
                If (Counter <= 0) Then

                    Exit While
                End If

                For Each z As Control In Me.Controls
                    ' The control with this name is disposed through the Lichtempfaenger field
                    ' rather than through the loop variable.
                    If (z.Name.Equals("Lichtempfangen")) Then
                        Lichtempfaenger.Dispose()
                        Thread.Sleep(100)
                    Else
                        z.Dispose()
                        Thread.Sleep(100)
                        z = Nothing
                    End If
                Next
            End While

        Catch se As SocketException
            ' Any exception ends the remaining disposal passes and is only logged; the Finally
            ' block below still closes the sockets.
            DebugPrint("SocketException. Controls open?" & se.ToString)
        Catch ne As NullReferenceException
            DebugPrint("NullReferenceException. Controls open?" & ne.ToString)
        Catch ex As Exception
            DebugPrint("Exception. Controls open?" & ex.ToString)
        Finally
            ' i is declared outside the inner Try so the catch messages can report which socket
            ' index failed. The loop sits inside that Try, so one failing Close skips every later
            ' socket.
            Dim i As Int16 = 0
            Try
                ' ListenSocket is indexed by the same positions as alleaddr, one socket per
                ' address.
                For i = 0 To alleaddr.Length - 1
                    ListenSocket(i).Close()
                Next

            Catch se As SocketException
                DebugPrint("SocketException in ListenSocket(" & i.ToString & ").Close()" & se.ToString)
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException in ListenSocket(" & i.ToString & ").Close()" & ne.ToString)
            Catch ex As Exception
                DebugPrint("Exception in ListenSocket(" & i.ToString & ").Close()" & ex.ToString)
            End Try

        End Try

        ' At most one form is disposed here: Exit For ends the scan right after the first form
        ' whose Tag equals "diag_active".
        For Each fr As Form In My.Application.OpenForms
            Try
                ' Forms without a Tag are skipped, because calling Equals on a Nothing Tag would
                ' throw.
                If Not (fr.Tag Is Nothing) Then
                    If (fr.Tag.Equals("diag_active")) Then
                        fr.Dispose()
                        Exit For
                    End If
                End If
            Catch ne As NullReferenceException
                DebugPrint(fr.ToString & " not closed (NullReferenceException)!")
            Catch ex As Exception
                DebugPrint(fr.ToString & " not closed (Exception)!")
            End Try
        Next fr

        ' Final log lines: the closed message, a blank separator, then the stop message followed
        ' by the current time.
        DebugPrint(My.Resources.Strings.Str_Mainform_geschlossen)
        DebugPrint("")
        DebugPrint(My.Resources.Strings.Str_Programmstop_am & Now.ToString)
    End Sub

#Region "On Resize Scaling of Fonts"
    ''' <summary>
    ''' Resize Main Window, Scale Fonts
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Mainform_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Resize_Controls runs on every resize, including minimize. The font scaling below runs
        ' only while the window is not minimized.
        Resize_Controls()
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub

        For Each ctrl As Control In tlp_Buttons.Controls
            If TypeOf ctrl Is Button Then
                ' Button font is min(width/8, height/4). Example: a 120 x 40 button gives 15
                ' against 10, so 10 pt is used.
                If CSng(ctrl.Width / 8) < CSng(ctrl.Height / 4) Then
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Width / 8), ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Height / 4), ctrl.Font.Style)
                End If
            ElseIf TypeOf ctrl Is Panel Then
                ' Labels in a TableLayoutPanel inside a panel take their size from tlp_Buttons'
                ' height, not their own size. They also reuse the panel's font name and style.
                For Each abc As Control In ctrl.Controls
                    If TypeOf abc Is TableLayoutPanel Then
                        For Each m As Control In abc.Controls
                            If TypeOf m Is Label Then
                                ' Label4, Label7 and Label9 use height/55, the others height/30.
                                ' Example: with tlp_Buttons 550 high that is 10 pt and about 18.3
                                ' pt. When wine is True each becomes 80 percent of that: 8 pt and
                                ' about 14.7 pt.
                                Select Case m.Name
                                    Case "Label4", "Label7", "Label9"
                                        m.Font = New Font(ctrl.Font.Name, CSng(tlp_Buttons.Height / 55), ctrl.Font.Style)
                                        If wine Then m.Font = New Font(ctrl.Font.Name, CSng(CSng(tlp_Buttons.Height / 55) * 0.8), ctrl.Font.Style)
                                        ' Each of these labels is also stretched to the full width
                                        ' of tlp_Buttons.
                                        m.Width = tlp_Buttons.Width
                                    Case Else
                                        m.Font = New Font(ctrl.Font.Name, CSng(tlp_Buttons.Height / 30), ctrl.Font.Style)
                                        If wine Then m.Font = New Font(ctrl.Font.Name, CSng(CSng(tlp_Buttons.Height / 30) * 0.8), ctrl.Font.Style)
                                        m.Width = tlp_Buttons.Width
                                End Select
                            End If
                        Next m
                    ElseIf TypeOf abc Is Label AndAlso abc.Name.Equals("Label4") Then
                        abc.Font = New Font(ctrl.Font.Name, CSng(tlp_Buttons.Height / 55), ctrl.Font.Style)
                        If wine Then abc.Font = New Font(ctrl.Font.Name, CSng(CSng(tlp_Buttons.Height / 55) * 0.8), ctrl.Font.Style)
                    End If
                Next abc
            End If
        Next ctrl
        For Each ctrl As Control In tlp_Up_Down.Controls
            If TypeOf ctrl Is Button Then
                ' Up/down buttons are sized from the tlp_Up_Down container, not from the button:
                ' min(height/2.75, width/7). Example: 55 x 140 gives 20 and 20; a tie takes the
                ' Else branch, giving width/7 = 20 pt.
                If CSng(tlp_Up_Down.Height / 2.75) < CSng(tlp_Up_Down.Width / 7) Then
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(tlp_Up_Down.Height / 2.75), ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(tlp_Up_Down.Width / 7), ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_Choices.Controls
            If TypeOf ctrl Is ComboBox Then
                ' Combo boxes borrow TreeView1's dimensions with the same ratios the tree view
                ' uses for itself below: min(height/33, width/35). Example: 330 x 350 gives 10 pt.
                If CSng(TreeView1.Height / 33) < CSng(TreeView1.Width / 35) Then
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(TreeView1.Height / 33), ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(TreeView1.Width / 35), ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_Treeview_State.Controls
            If TypeOf ctrl Is TreeView Then
                If CSng(ctrl.Height / 33) < CSng(ctrl.Width / 35) Then
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Height / 33), ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Width / 35), ctrl.Font.Style)
                End If
            End If
        Next ctrl
        ' PropertyGrid font is min(height/66, width/50). Example: 660 x 400 gives 10 against 8, so
        ' 8 pt.
        For Each ctrl As Control In tlp_Main.Controls
            If TypeOf ctrl Is PropertyGrid Then
                If CSng(ctrl.Height / 66) < CSng(ctrl.Width / 50) Then
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Height / 66), ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, CSng(ctrl.Width / 50), ctrl.Font.Style)
                End If
            End If
            ' This inner loop runs for every child of tlp_Main, not only the PropertyGrid. Labels
            ' inside any child are sized by that child's height/66 and width/50.
            For Each ctrl1 As Control In ctrl.Controls
                If TypeOf ctrl1 Is Label Then
                    If CSng(ctrl.Height / 66) < CSng(ctrl.Width / 50) Then
                        ctrl1.Font = New Font(ctrl1.Font.Name, CSng(ctrl.Height / 66), ctrl1.Font.Style)
                    Else
                        ctrl1.Font = New Font(ctrl1.Font.Name, CSng(ctrl.Width / 50), ctrl1.Font.Style)
                    End If
                End If
            Next ctrl1
        Next ctrl

        Dim OldSize, NewSize As Single

        ' OldSize and NewSize are just the height-based and width-based candidates taken from
        ' statelb1. Example: 32 x 400 gives 20 against 16, so every label in tlp gets 16 pt.
        OldSize = statelb1.Height / 1.6F
        NewSize = CSng(statelb1.Width / 25)
        For Each ctrl As Control In tlp.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl
        ' Menu strips inside panels of tlp_overall follow TreeView1's size, the same rule as the
        ' combo boxes.
        For Each ctrl As Control In tlp_overall.Controls
            If TypeOf ctrl Is Panel Then
                For Each ctrl1 As Control In ctrl.Controls
                    If TypeOf ctrl1 Is MenuStrip Then
                        If CSng(TreeView1.Height / 33) < CSng(TreeView1.Width / 35) Then
                            ctrl1.Font = New Font(ctrl1.Font.Name, CSng(TreeView1.Height / 33), ctrl1.Font.Style)
                        Else
                            ctrl1.Font = New Font(ctrl1.Font.Name, CSng(TreeView1.Width / 35), ctrl1.Font.Style)
                        End If
                    End If
                Next ctrl1
            End If
        Next ctrl

        ' Both candidates are recomputed from tlp_Status and shared by the five label groups
        ' below: the progress bar table and the four IP tables. Example: 57 x 1100 gives 10
        ' against 20, so 10 pt.
        OldSize = tlp_Status.Height / 5.7F
        NewSize = CSng(tlp_Status.Width / 55)
        For Each ctrl As Control In tlp_Progressbar.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_IP1.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_IP2.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_IP3.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl
        For Each ctrl As Control In tlp_IP4.Controls
            If TypeOf ctrl Is Label Then
                If OldSize < NewSize Then
                    ctrl.Font = New Font(ctrl.Font.Name, OldSize, ctrl.Font.Style)
                Else
                    ctrl.Font = New Font(ctrl.Font.Name, NewSize, ctrl.Font.Style)
                End If
            End If
        Next ctrl

        ' The "Rangierung" panel is repainted cell by cell: 16 rows by 8 columns, each cell 104 x
        ' 26 starting at (9, 29). Example: j = 2 and i = 3 give the rectangle at (217, 107).
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is Panel Then
                If ctrl.Name.Equals("Rangierung") Then
                    For i As Int16 = 0 To 15
                        For j As Int16 = 0 To 7
                            ' channelpaint and channelpos are set to the cell about to be
                            ' invalidated. DoEvents then lets pending messages, including that
                            ' paint, be processed before the next cell overwrites channelpos, and
                            ' this repeats for all 128 cells.
                            channelpaint = True
                            channelpos.x = j
                            channelpos.y = i
                            Dim m As Rectangle = New Rectangle(9, 29, 104, 26)
                            m.X = 9 + (104 * j)
                            m.Y = 29 + (26 * i)
                            ctrl.Invalidate(m)
                            System.Windows.Forms.Application.DoEvents()
                        Next
                    Next
                End If
            End If
        Next
    End Sub

    Private Sub Mainform_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        ' Marks the start of a user drag-resize so the next SizeChanged can tell it apart.
        resizeflag = True
    End Sub

    Private Sub Mainform_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim is_not_longer_resize As Boolean = False
    End Sub

    Private Sub Mainform_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Only the first SizeChanged after ResizeBegin leaves the settings alone, because the flag
        ' is cleared at the end either way. Later size changes in the same drag, and any change
        ' without ResizeBegin, rebuild Programmeinstellungen from BUILD.
        If resizeflag Then
        Else
            resizeflag = True
            Programmeinstellungen = New Settings(BUILD)
        End If
        resizeflag = False

    End Sub

#End Region

    ''' <summary>
    ''' User presses ESC Key and the Galtalio will terminate (only if we are at closing treeview-state)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuStrip1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MenuStrip1.KeyDown
        ' Escape on the menu strip asks for confirmation; only an Ok answer closes the form, which
        ' then runs the FormClosing and FormClosed teardown above.
        If e.KeyCode() = Keys.Escape Then
            If Ackn(My.Resources.Strings.Str_Beenden_Frage, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Me.Close()
            End If
        End If
    End Sub

#Region "Mainform called by MenuStrip1"

    ''' <summary>
    ''' User takes option to LOAD TreeviewData (select FILE)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GerätelisteEinlesenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GerätelisteEinlesenToolStripMenuItem.Click
        ' ActualFile stays Nothing when the dialog is cancelled, so the tree is neither cleared
        ' nor reloaded.
        Dim ActualFile As String = Nothing

        ' Reset drops settings left over from an earlier use of the shared dialog before the start
        ' folder and filter are applied.
        OpenFileDialog1.Reset()
        OpenFileDialog1.InitialDirectory = akt_ofd_pfad
        OpenFileDialog1.Filter = "Binärfiles (*.bin)|*.bin|All Files (*.*)|*.*"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ActualFile = (OpenFileDialog1.FileName)
        End If

        If (Not ActualFile Is Nothing) Then
            TreeView1.Nodes.Clear()

            TreeViewDataAccess.LoadTreeViewData(TreeView1, ActualFile)
        End If

        ' This loop runs whether or not a file was loaded, over whatever roots the tree now holds.
        ' Each root's Tag must be an ArtReply; its IP text is passed through prepare_to_parse and
        ' parsed, then added to IPList with the root's LocalIP.
        For Each root_Node As TreeNode In TreeView1.Nodes
            If root_Node.Parent Is Nothing Then
                IPList.Add(IPAddress.Parse(prepare_to_parse(CType(root_Node.Tag, ArtReply).IP)), CType(root_Node.Tag, ArtReply).LocalIP)
            End If
        Next
    End Sub

    ''' <summary>
    ''' User takes option to SAVE TreeviewData (select FILE)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GerätelisteSpeichernToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GerätelisteSpeichernToolStripMenuItem.Click
        Dim SaveFilteName As String = Nothing

        ' Using disposes the dialog once the file name has been taken, before the tree is written.
        Using sfd = New System.Windows.Forms.SaveFileDialog()

            sfd.InitialDirectory = akt_ofd_pfad

            sfd.Title = My.Resources.Strings.Name_OpenFileDialog
            sfd.Filter = "Bin Files (*.bin)|*.bin"
            sfd.FilterIndex = 2
            sfd.RestoreDirectory = True

            ' The ofd_centering timer is started at 100 ms just before the modal dialog opens, so
            ' its ticks run while the dialog is shown.
            ofd_centering.Interval = 100
            ofd_centering.Enabled = True

            If sfd.ShowDialog() = DialogResult.OK Then
                ' Characters are cut from the end until the path ends in a directory separator,
                ' leaving the folder for the next dialog. Example: C:\data\list.bin becomes
                ' C:\data\.
                akt_ofd_pfad = sfd.FileName
                Do
                    akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                    If akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) = True Then
                        Exit Do
                    End If
                Loop

                ' OpenFile creates or truncates the chosen file, which is closed again at once;
                ' the actual content is written by SaveTreeViewData after the dialog is disposed.
                Using myStream As System.IO.Stream = sfd.OpenFile()
                    SaveFilteName = sfd.FileName
                    myStream.Close()
                End Using
            Else
                ' On cancel nothing is saved and akt_ofd_pfad keeps its previous value.
                SaveFilteName = Nothing
                Exit Sub
            End If
        End Using

        TreeViewDataAccess.SaveTreeViewData(TreeView1, SaveFilteName)
    End Sub

    ''' <summary>
    ''' User takes option to call Settingsbox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ProgrammeinstellungenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgrammeinstellungenToolStripMenuItem.Click
        ' While messagelock is positive the menu item does nothing.
        If messagelock > 0 Then
            Exit Sub
        End If
        Helper.CCoreHelper.Settingsbox()
    End Sub

    ''' <summary>
    ''' User takes option to quit GALTALIO
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        If messagelock > 0 Then
            Exit Sub
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' User takes option to change language
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SpracheToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpracheToolStripMenuItem.Click
        ' Only de-DE and en-US are toggled; any other current UI culture is left as it is. The
        ' menu text always names the language the next click switches to.
        If System.Globalization.CultureInfo.CurrentUICulture.ToString = "de-DE" Then
            Switch_to("en-US")
            SpracheToolStripMenuItem.Text = "Deutsch"
            Programmeinstellungen.Language = Lang_enum.english
            Refresh_Strings()
            Me.Refresh()
        ElseIf System.Globalization.CultureInfo.CurrentUICulture.ToString = "en-US" Then
            Switch_to("de-DE")
            SpracheToolStripMenuItem.Text = "English"
            Programmeinstellungen.Language = Lang_enum.deutsch
            Refresh_Strings()
            Me.Refresh()
        End If
        ' Called directly to reach the settings rebuild in SizeChanged: with resizeflag clear,
        ' this recreates Programmeinstellungen from BUILD after Language has been set above.
        Mainform_SizeChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' User takes option to SET-IDENTIFY selected node
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IdentifizierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdentifizierenToolStripMenuItem.Click
        If messagelock > 0 Then
            Exit Sub
        End If
        Dim something_selected As Boolean = False

        Dim real_source_addr As IPAddress
        ' A SelectedNode of Nothing means nothing is selected. An empty
        ' tree skips the loop and also counts as nothing selected.
        For i As Int16 = 0 To CType(TreeView1.Nodes.Count - 1, Int16)
            Try
                If (TreeView1.SelectedNode IsNot Nothing) Then
                    something_selected = True
                    Exit For
                End If
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x1011B: " & ne.ToString())
                something_selected = False
                Exit For
            Catch ex As Exception
                DebugPrint("Exception 0x1011C: " & ex.ToString())
                something_selected = False
                Exit For
            End Try
        Next

        If (something_selected = False) Then
            ' After the warning, TopMost is switched on and off to bring the main window to the
            ' front.
            Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt & "!", 1000, LightPink)
            Me.TopMost = True
            Me.UpdateZOrder()
            Me.TopMost = False
            something_selected = False

            Exit Sub
        End If

        ' A child node takes the local address from its parent's ArtReply, a root node from its
        ' own. Only one level is climbed, so every Tag read here must be an ArtReply.
        If (TreeView1.SelectedNode.Parent IsNot Nothing) Then
            real_source_addr = CType(TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
        Else
            real_source_addr = CType(TreeView1.SelectedNode.Tag, ArtReply).LocalIP
        End If

        ' Identify is switched on, the modal Ackn blocks until the user acknowledges, and then it
        ' is switched off. The device stays in identify mode exactly as long as that dialog is
        ' open.
        Run_Identify(StrNode_IP, True, real_source_addr)

        Ackn(My.Resources.Strings.Str_Stop_Identifizieren, StrNode_IP, False, MsgBoxStyle.OkOnly)

        Run_Identify(StrNode_IP, False, real_source_addr)

        ' The selection, picture and property grid are cleared so no stale device remains shown.
        TreeView1.SelectedNode = Nothing
        Picture1.Visible = False
        PropertyGrid1.SelectedObject = Nothing

        something_selected = False
    End Sub

    ''' <summary>
    ''' User takes option to RESET-COMMAND selected node
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ResetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetToolStripMenuItem.Click
        If messagelock > 0 Then
            Exit Sub
        End If
        Dim something_selected As Boolean = False

        Dim real_source_addr As IPAddress
        For i As Int16 = 0 To CType(TreeView1.Nodes.Count - 1, Int16)
            Try
                If (TreeView1.SelectedNode IsNot Nothing) Then
                    something_selected = True
                    Exit For
                End If
            Catch ne As NullReferenceException
                DebugPrint("NullReferenceException 0x1011F: " & ne.ToString())
                something_selected = False
                Exit For
            Catch ex As Exception
                DebugPrint("Exception 0x10120: " & ex.ToString())
                something_selected = False
                Exit For
            End Try
        Next

        If (something_selected = False) Then
            Info(My.Resources.Strings.Str_Fehler_kein_Geraet_ausgewaehlt, 1000, LightPink)
            Me.TopMost = True
            Me.TopMost = False
            something_selected = False

            Exit Sub
        End If

        If (TreeView1.SelectedNode.Parent IsNot Nothing) Then
            real_source_addr = CType(TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
        Else
            real_source_addr = CType(TreeView1.SelectedNode.Tag, ArtReply).LocalIP
        End If

        ' The reset is sent only on Ok. A cancelled prompt skips straight to clearing the
        ' selection below.
        If (Ackn(My.Resources.Strings.Str_Soll_das_ausgewaehlte_Geraet_jetzt_zurueckgesetzt_werden, StrNode_IP, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok) = True Then
            Run_Reset(StrNode_IP, real_source_addr)

            ' The root node (the parent for a child selection) is coloured dark red after the
            ' reset, and the tree is disabled while its colour changes.
            TreeView1.Enabled = False
            If (TreeView1.SelectedNode.Parent IsNot Nothing) Then
                TreeView1.SelectedNode.Parent.ForeColor = Color.DarkRed
            Else
                TreeView1.SelectedNode.ForeColor = Color.DarkRed
            End If
            TreeView1.Enabled = True
        End If
        ' The selection, picture and property grid are cleared whether or not the reset was
        ' confirmed.
        TreeView1.SelectedNode = Nothing
        Picture1.Visible = False
        PropertyGrid1.SelectedObject = Nothing

        something_selected = False
    End Sub
#End Region

End Class
