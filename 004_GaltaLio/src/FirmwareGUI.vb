Imports System.ComponentModel
Imports GaltaLio.MS_CODE
Imports GaltaLio.Helper.CCoreHelper
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary


Public Class FirmwareGUI

    Implements IDisposable


    ''' <summary>
    ''' The five action buttons share one size and the same row at Y 525 inside pn, and every Click
    ''' handler is attached with AddHandler in the constructor.
    ''' </summary>
    Friend WithEvents Btn_NewScan As New Button
    Friend WithEvents Btn_ClearHistory As New Button
    Friend WithEvents Btn_Add As New Button
    Friend WithEvents Btn_Del As New Button
    Friend WithEvents Btn_Clear As New Button
    ''' <summary>
    ''' Host panel placed on Mainform. FWPanel rows, the buttons, the tree and the checkbox all live
    ''' in its Controls, and Btn_Del_Click and Btn_Clear_Click find the file rows there by the Name
    ''' prefix "FWPanel".
    ''' </summary>
    Private WithEvents pn As New Panel
    Private WithEvents pn_kopf As New Panel
    Private button_1 As Button
    Friend WithEvents FWTreeView As TreeView
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Set to True by the constructor and back to False only when the window is closed with the X
    ''' button or Escape; the Running property reports it.
    ''' </summary>
    Private _running As Boolean = False
    Private _clickedOK As Boolean = False
    Private shownode As TreeNode
    Private Geräteliste As TreeView
    Private sACNSender As ListView
    Friend WithEvents CB_DontAsk As CheckBox
    Friend WithEvents Lb_DontAsk As Label
    ''' <summary>
    ''' Mirrors CB_DontAsk and is set only in CB_DontAsk_Click. It is handed to UpdateFirmware as
    ''' _dontask, but the confirmation prompt there reads CB_DontAsk.Checked directly.
    ''' </summary>
    Private dontask As Boolean = False
    ''' <summary>
    ''' Next free file slot, 0 to 26. It names both the FWPanel row and the registry value
    ''' FWFile_&lt;n&gt;. Btn_Add_Click refuses to add once it passes 26, and Btn_Clear_Click resets
    ''' it to 0.
    ''' </summary>
    Private fwNummer As Int16 = 0
    ''' <summary>
    ''' Upper bound 26 gives 27 entries, indexes 0 to 26, one per registry value FWFile_0 to
    ''' FWFile_26.
    ''' </summary>
    Private FWFiles(26) As String
    ''' <summary>
    ''' Set by UpdateFirmware to the folder of the dropped file, keeping its trailing separator.
    ''' Btn_Add_Click uses Mainform.akt_ofd_pfad instead.
    ''' </summary>
    Private akt_ofd_pfad As String = "c:\"
    ''' <summary>
    ''' Update history. Each record is "device text prefix#entry text". It is loaded from
    ''' history.bin in FirmwareGUI_Load, written back in dispose, and replaced by an empty instance
    ''' in Btn_ClearHistory_Click.
    ''' </summary>
    Private his As New FW_History

    ''' <summary>
    ''' Konstruktor der Klasse
    ''' </summary>
    ''' <param name="devliste">TreeView, der die gescannten Geräte enthält</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal devliste As TreeView)

        _running = True

        Geräteliste = devliste

        'Panel erzeugen und positionieren:

        pn = New Panel
        pn_kopf = New Panel
        ' The header strip paints itself in pn_paint_kopf with a gradient and the title, so it has
        ' no label control of its own.
        AddHandler pn_kopf.Paint, AddressOf pn_paint_kopf

        components = New ComponentModel.Container
        Btn_NewScan.Size = New System.Drawing.Size(88, 40)
        Btn_ClearHistory.Size = New System.Drawing.Size(88, 40)
        Btn_Add.Size = New System.Drawing.Size(88, 40)
        Btn_Del.Size = New System.Drawing.Size(88, 40)
        Btn_Clear.Size = New System.Drawing.Size(88, 40)
        button_1 = New Button
        FWTreeView = New TreeView
        CB_DontAsk = New CheckBox
        Lb_DontAsk = New Label

        '>>>Panel>-----
        pn.Name = "FirmwareGUI"
        pn.BorderStyle = BorderStyle.Fixed3D
        pn.Height = 575
        pn.Width = 850
        ' Centers the panel on Mainform, with Top raised a further 24 pixels. "/" gives a Double
        ' that is rounded when stored in the Integer property. For example, a Mainform width of
        ' 1000 gives 500 - 425 = 75.
        pn.Left = Mainform.Width / 2 - pn.Width / 2
        pn.Top = Mainform.Height / 2 - pn.Height / 2 - 24
        pn_kopf.Height = 24
        pn_kopf.Width = 850
        pn_kopf.Left = 0
        pn_kopf.Top = 0
        pn.Controls.Add(pn_kopf)
        ' The panel goes onto Mainform before its child controls are added, so the later
        ' pn.Controls.Add calls place them inside an already visible panel.
        Mainform.Controls.Add(pn)
        pn.BackColor = SystemColors.ControlDark
        pn.Visible = True
        pn.BringToFront()
        '<<<Panel<-----

        '>>>Button_NewScan>-----

        Btn_NewScan.Location = New Point(30, 525)
        Btn_NewScan.Name = "Btn_Add"
        Btn_NewScan.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_NewScan.TabIndex = 104
        Btn_NewScan.Text = "Scan Devs"
        Btn_NewScan.UseVisualStyleBackColor = True

        '>>>Button_ClearHistory>-----

        Btn_ClearHistory.Location = New Point(120, 525)
        Btn_ClearHistory.Name = "Btn_ClearHistory"
        Btn_ClearHistory.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_ClearHistory.TabIndex = 104
        Btn_ClearHistory.Text = "Clear History"
        Btn_ClearHistory.UseVisualStyleBackColor = True

        '>>>Button_Add>-----

        Btn_Add.Location = New Point(390, 525)
        Btn_Add.Name = "Btn_Add"
        Btn_Add.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_Add.TabIndex = 104
        Btn_Add.Text = "Add"
        Btn_Add.UseVisualStyleBackColor = True

        '>>>Button_Del>-----

        Btn_Del.Location = New Point(480, 525)
        Btn_Del.Name = "Btn_Del"
        Btn_Del.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_Del.TabIndex = 104
        Btn_Del.Text = "Delete"
        Btn_Del.UseVisualStyleBackColor = True

        '>>>Button_Clear>-----

        Btn_Clear.Location = New Point(570, 525)
        Btn_Clear.Name = "Btn_Clear"
        Btn_Clear.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_Clear.TabIndex = 104
        Btn_Clear.Text = "Clear all"
        Btn_Clear.UseVisualStyleBackColor = True

        '>>>Button_EXIT>-----

        button_1.Location = New Point(820, 1)
        button_1.Name = "Button_1"
        button_1.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Bold)
        button_1.TabIndex = 106
        button_1.Text = "X"
        button_1.Size = New System.Drawing.Size(23, 23)
        button_1.UseVisualStyleBackColor = True

        '>>>TreeView>-----

        FWTreeView.HideSelection = False
        FWTreeView.BackColor = SystemColors.ControlDark
        FWTreeView.Name = "TreeView1"
        FWTreeView.Font = MyFont("Microsoft Sans Serif", 8.25, FontStyle.Bold)
        FWTreeView.ImeMode = ImeMode.[On]
        FWTreeView.AllowDrop = True
        FWTreeView.ShowLines = False
        FWTreeView.Location = New Point(2, 25)
        FWTreeView.Size = New System.Drawing.Size(385, 492)
        FWTreeView.Scrollable = True
        FWTreeView.TabIndex = 1


        '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

        Geräteliste = Mainform.TreeView1
        ' Copying the nodes into an array lets the loop clone them without walking the live
        ' collection. An empty main tree gives Count - 1 = -1, which is a zero-length array, so
        ' the loop simply does not run.
        Dim kopie_geräteliste(Geräteliste.Nodes.Count - 1) As TreeNode
        Geräteliste.Nodes.CopyTo(kopie_geräteliste, 0)

        ' Builds one entry per device node. The clone's first child carries the DALDARELReply in
        ' its Tag; its data is folded into the ArtReply and the children are then dropped. The
        ' same block is repeated in Btn_NewScan_Click and Btn_ClearHistory_Click, and all three
        ' must stay in step.
        For Each node As TreeNode In kopie_geräteliste
            Dim neuer_eintrag As TreeNode
            ' TreeNode.Clone copies the child nodes too, so clearing the clone's children leaves
            ' the main tree intact. The Tag object itself is shared between the two trees.
            neuer_eintrag = node.Clone
            Dim daldarel As Protocol.DALDARELReply = Nothing
            If neuer_eintrag.Nodes.Count > 0 Then
                daldarel = neuer_eintrag.Nodes(0).Tag
                neuer_eintrag.Nodes.Clear()
            End If
            ' Nodes whose text is not black lose their children here and are left out of
            ' FWTreeView by the test at 185.
            If neuer_eintrag.ForeColor <> Color.Black Then
                neuer_eintrag.Nodes.Clear()
            End If
            ' Any exception in this block sends the entry to the Catch, which relabels it "not
            ' updateable". This covers a Tag that is not an ArtReply, a node without a child
            ' (daldarel stays Nothing), and text shorter than 19 characters.
            Try
                Dim artrep As Protocol.ArtReply = CType(neuer_eintrag.Tag, Protocol.ArtReply)
                ' Stores "CMOS:Board_Revision" in NodeReport. UpdateFirmware splits it at ":" into
                ' cmos and firmwarevers, so the order of these two parts matters.
                artrep.NodeReport = daldarel.CMOS_RAM.ToString & ":" & daldarel.Board_Revision
                neuer_eintrag.Tag = artrep
                ' Keeps characters 0 to 15 and everything from 19 on, dropping 16 to 18. A
                ' 30-character text with version "1.05" becomes its first 16 characters, then "
                ' (1.05)   ", then its last 11 characters.
                Dim teil1 As String = neuer_eintrag.Text.Substring(0, 16)
                Dim teil2 As String = neuer_eintrag.Text.Substring(19)

                neuer_eintrag.Text = teil1 & " (" & artrep.FirmwareVersion & ")   " & teil2
                neuer_eintrag.BackColor = SystemColors.ControlDark
            Catch
                neuer_eintrag.Text = "not updateable"
            End Try

            ' Only black entries appear in the update tree, and that includes ones relabelled "not
            ' updateable".
            If neuer_eintrag.ForeColor = Color.Black Then
                FWTreeView.Nodes.Add(neuer_eintrag)
            End If
        Next

        '>>>CheckBox_CB_DontAsk>-----

        CB_DontAsk.Name = "CB_DontAsk"
        CB_DontAsk.TabStop = False
        CB_DontAsk.UseVisualStyleBackColor = True
        CB_DontAsk.AutoSize = True
        CB_DontAsk.Font = MyFont("Tahoma", 8, FontStyle.Regular)
        CB_DontAsk.Location = New System.Drawing.Point(763, 533)
        CB_DontAsk.Size = New System.Drawing.Size(17, 17)
        CB_DontAsk.TabIndex = 121
        CB_DontAsk.Text = String.Empty
        CB_DontAsk.Visible = True

        '<<<CheckBox_CB_DontAsk<<<-----

        '>>>label_Lb_DontAsk>-----

        Lb_DontAsk.Name = "Lb_DontAsk"
        Lb_DontAsk.AutoSize = True
        Lb_DontAsk.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
        Lb_DontAsk.Location = New System.Drawing.Point(760, 547)
        Lb_DontAsk.Size = New System.Drawing.Size(38, 13)
        Lb_DontAsk.TabIndex = 111
        Lb_DontAsk.Text = "Don't ask"

        '<<<label_Lb_DontAsk<<<-----

        '<<<soll im Panel erscheinen<<<-----
        pn_kopf.Controls.Add(button_1)
        pn.Controls.Add(Btn_NewScan)
        pn.Controls.Add(Btn_ClearHistory)
        pn.Controls.Add(Btn_Add)
        pn.Controls.Add(Btn_Del)
        pn.Controls.Add(Btn_Clear)
        pn.Controls.Add(FWTreeView)
        pn.Controls.Add(CB_DontAsk)
        pn.Controls.Add(Lb_DontAsk)

        '<<<Buttons<<<-----

        AddHandler button_1.Click, AddressOf Button_1_Click

        AddHandler Btn_NewScan.Click, AddressOf Btn_NewScan_Click
        AddHandler Btn_ClearHistory.Click, AddressOf Btn_ClearHistory_Click
        AddHandler Btn_Add.Click, AddressOf Btn_Add_Click
        AddHandler Btn_Del.Click, AddressOf Btn_Del_Click
        AddHandler Btn_Clear.Click, AddressOf Btn_Clear_Click


        '<<<Checkboxes<<<-----

        AddHandler CB_DontAsk.Click, AddressOf CB_DontAsk_Click

        '<<<Keys<<<-----

        AddHandler pn.KeyDown, AddressOf pn_keydown
        AddHandler Btn_Add.KeyDown, AddressOf pn_keydown
        AddHandler Btn_Del.KeyDown, AddressOf pn_keydown
        AddHandler Btn_Clear.KeyDown, AddressOf pn_keydown
        AddHandler button_1.KeyDown, AddressOf pn_keydown

        '<<<DragnDrop<<<-----

        AddHandler FWTreeView.DragEnter, AddressOf FWTreeview_Dragenter
        AddHandler FWTreeView.DragDrop, AddressOf FWTreeview_Dragdrop
        AddHandler FWTreeView.DragOver, AddressOf FWTreeView_DragOver
        '<<<DragnDrop<<<-----

        _running = True

        ' Raises the shared lock count. Button_1_Click and pn_keydown close the window only while
        ' it is exactly 1. SendArtFWMaster raises it again during a transfer, so the window cannot
        ' be closed while a flash is running.
        Mainform.messagelock += 1
        '<<<Maininit<<<-----
        FirmwareGUI_Load()


    End Sub


    ''' <summary>
    ''' Escape closes the window under the same guards as the X button. It is wired to pn, Btn_Add,
    ''' Btn_Del, Btn_Clear and button_1 only, so focus on other controls does not react to it.
    ''' </summary>
    Sub pn_keydown(sender As Object, e As KeyEventArgs)

        If e.KeyCode = Keys.Escape Then
            ' While another input window is open, or while the lock count shows a transfer or
            ' another dialog (any value but 1), Escape is ignored.
            If Mainform.exist_inputtext_window Then Exit Sub
            If Mainform.messagelock <> 1 Then Exit Sub

            Mainform.messagelock -= 1
            Helper.CCoreHelper.DebugPrint("Mainform.messagelock34=" & Mainform.messagelock.ToString)
            ' Clears the main tree selection and hides Picture1 on Mainform before tearing this
            ' window down.
            Mainform.TreeView1.SelectedNode = Nothing
            Mainform.Picture1.Visible = False


            _running = False
            pn.Visible = False
            ' dispose(True) also saves the history to history.bin, so closing the window is what
            ' persists the update records.
            dispose(True)
        End If

    End Sub


    ''' <summary>
    ''' The gradient brush is created for each paint and spans only the area being repainted. The
    ''' title font comes from MyFont and is released by Using.
    ''' </summary>
    Private Sub pn_paint_kopf(sender As Object, e As PaintEventArgs)
        Dim brush As Brush = New Drawing2D.LinearGradientBrush(e.ClipRectangle, SystemColors.Control, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
        e.Graphics.FillRectangle(brush, e.ClipRectangle)
        brush.Dispose()
        Using f As Font = MyFont("Microsoft Sans Serif", 10, FontStyle.Bold)
            e.Graphics.DrawString("Firmware Update GUI", f, Brushes.Black, 18.0F, 3.0F)
        End Using
    End Sub

    ''' <summary>
    ''' Public disposal routes through dispose(True) and tells the garbage collector no finalizer
    ''' run is needed.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' dispose(True) serializes his, removes the X button handler, disposes the children of any
    ''' Mainform control named "Firmware Update GUI", and finally disposes pn, which also disposes
    ''' every control it holds.
    ''' </summary>
    Protected Overridable Sub dispose(ByVal disposing As Boolean)
        If disposing Then

            ' "history.bin" is a relative path, so it resolves against the process's current
            ' directory. It is the same file FirmwareGUI_Load reads and Btn_ClearHistory_Click
            ' deletes.
            Dim formatter As New BinaryFormatter()
            Dim fs As New FileStream("history.bin", FileMode.OpenOrCreate)
            formatter.Serialize(fs, his)
            fs.Close()

            RemoveHandler button_1.Click, AddressOf Button_1_Click

            ' Ten passes over Mainform's controls. Only a control whose Name is exactly "Firmware
            ' Update GUI" has its children disposed here; pn, named "FirmwareGUI", is handled by
            ' pn.Dispose below.
            For j As Int16 = 1 To 10
                For Each control As Control In Mainform.Controls
                    If control.Name.Equals("Firmware Update GUI") Then
                        For Each contr1 As Control In control.Controls
                            contr1.Dispose()
                            contr1 = Nothing
                        Next
                    End If
                Next
            Next
            ' Disposing pn removes it from Mainform and disposes the FWPanel rows, buttons and
            ' tree with it. pn is then set to Nothing.
            pn.Dispose()
            pn = Nothing

        End If

    End Sub

    '>>SUB-Routines>-----

    Private Sub FirmwareGUI_Load()
        Dim i As Int16
        Dim tmp As String
        'Laden der zuletzt in die Liste eingetragenen FW-Dateien:
        For i = 0 To 26
            tmp = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & i.ToString, Nothing)
            If tmp Is Nothing Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & i.ToString, String.Empty)
            Else
                FWFiles(i) = tmp
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & i.ToString, String.Empty)
            End If
        Next
        ' Rewrites the surviving paths from slot 0 upward using fwNummer, which closes gaps. Files
        ' stored in slots 0, 3 and 5 come back as FWFile_0, FWFile_1 and FWFile_2, leaving
        ' fwNummer at 3. A row whose Add returns False gets no registry entry and does not advance
        ' fwNummer.
        For k As Int16 = 0 To 26
            If FWFiles(k) <> String.Empty Then
                Dim neuesFWPanel As FWPanel = New FWPanel(pn, fwNummer)
                'Wenn Datei gefunden wurde, Dateiname anzeigen:
                If neuesFWPanel.Add(FWFiles(k), True) Then
                    'In Registry eintragen
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & fwNummer.ToString, FWFiles(k))
                    fwNummer += 1
                End If
            End If
        Next

        ' A missing, unreadable or incompatible history.bin is silently skipped, and his keeps the
        ' empty FW_History it was created with.
        Dim formatter As New BinaryFormatter()
        Try
            Using fs As New FileStream("history.bin", FileMode.Open)
                Dim sr As StreamReader = New StreamReader(fs)
                fs.Position = 0
                his = CType(formatter.Deserialize(fs), FW_History)
            End Using

        Catch ex As System.IO.FileNotFoundException
        Catch ex As Exception
        End Try

        '' History einbauen..

        For Each FWNode As TreeNode In FWTreeView.Nodes
            For hisIndex As Int32 = 0 To his.MaxPos - 1
                Dim source As String = his.Read(hisIndex).Split("#")(0)
                Dim target As String = his.Read(hisIndex).Split("#")(1)
                If FWNode.Text.StartsWith(source) Then
                    Dim newnode As New TreeNode
                    newnode.ForeColor = Color.Maroon
                    newnode.Text = target
                    FWNode.Nodes.Add(newnode)
                End If
            Next
        Next


    End Sub

    '<<<SUB-Routines<<<-----

    '---Buttondeklaration-----

    '>>>Button_1>-----

    'Verlässt Fenster, wenn X geklickt wurde:


    Private Sub Button_1_Click(sender As Object, e As EventArgs)

        If Mainform.exist_inputtext_window Then Exit Sub
        If Mainform.messagelock <> 1 Then Exit Sub

        ' Undoes the constructor's increment before disposing, keeping Mainform's lock count
        ' balanced.
        Mainform.messagelock -= 1
        Helper.CCoreHelper.DebugPrint("Mainform.messagelock37=" & Mainform.messagelock.ToString)
        Mainform.TreeView1.SelectedNode = Nothing
        Mainform.Picture1.Visible = False

        _running = False
        dispose(True)
    End Sub

    ''' <summary>
    ''' Opens the file dialog and stores the chosen path in the current slot. Once all 27 slots (0
    ''' to 26) are used, the click does nothing.
    ''' </summary>
    Private Sub Btn_Add_Click(sender As Object, e As EventArgs)
        If fwNummer > 26 Then Exit Sub
        'OFD öffnen; Dateiname ermitteln; In Registry eintragen
        Dim FWDatei As String
        ' The row is created before the dialog opens, with the current slot number, so it exists
        ' even when the dialog is cancelled.
        Dim neuesFWPanel As FWPanel = New FWPanel(pn, fwNummer)
        ' Starts a Mainform timer at 100 ms just before ShowDialog. ShowDialog blocks this method
        ' until the dialog closes, so the timer's ticks happen while the dialog is open.
        Mainform.ofd_centering.Interval = 100
        Mainform.ofd_centering.Enabled = True
        Mainform.OpenFileDialog1.Reset()
        Mainform.OpenFileDialog1.InitialDirectory = Mainform.akt_ofd_pfad
        Mainform.OpenFileDialog1.RestoreDirectory = True
        ' Saves Mainform's last folder under AktOFDPath. This is Mainform.akt_ofd_pfad, not the
        ' field of this class that UpdateFirmware sets.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)
        If Mainform.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FWDatei = Mainform.OpenFileDialog1.FileName

            'Wenn Datei gefunden wurde, Dateiname anzeigen:
            If neuesFWPanel.Add(FWDatei, False) Then
                'In Registry eintragen
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & fwNummer.ToString, FWDatei)
                fwNummer += 1
            End If
        Else
            FWDatei = Nothing
            pn.Refresh()
            Exit Sub
        End If
        pn.Refresh()
    End Sub

    ''' <summary>
    ''' Rebuilds the device entries from the current contents of Mainform.TreeView1, then
    ''' re-attaches history from the in-memory his without rereading history.bin.
    ''' </summary>
    Private Sub Btn_NewScan_Click(sender As Object, e As EventArgs)

        FWTreeView.Nodes.Clear()

        Geräteliste = Mainform.TreeView1
        Dim kopie_geräteliste(Geräteliste.Nodes.Count - 1) As TreeNode
        Geräteliste.Nodes.CopyTo(kopie_geräteliste, 0)

        For Each node As TreeNode In kopie_geräteliste
            Dim neuer_eintrag As TreeNode
            neuer_eintrag = node.Clone
            Dim daldarel As Protocol.DALDARELReply = Nothing
            If neuer_eintrag.Nodes.Count > 0 Then
                daldarel = neuer_eintrag.Nodes(0).Tag
                neuer_eintrag.Nodes.Clear()
            End If
            If neuer_eintrag.ForeColor <> Color.Black Then 'Damit werden nu die nicht selektierten Items aus der Liste gefischt
                neuer_eintrag.Nodes.Clear()
            End If
            Try
                Dim artrep As Protocol.ArtReply = CType(neuer_eintrag.Tag, Protocol.ArtReply)
                artrep.NodeReport = daldarel.CMOS_RAM.ToString & ":" & daldarel.Board_Revision
                neuer_eintrag.Tag = artrep
                Dim teil1 As String = neuer_eintrag.Text.Substring(0, 16)
                Dim teil2 As String = neuer_eintrag.Text.Substring(19)

                neuer_eintrag.Text = teil1 & " (" & artrep.FirmwareVersion & ")   " & teil2
                neuer_eintrag.BackColor = SystemColors.ControlDark
            Catch
                neuer_eintrag.Text = "not updateable"
            End Try

            If neuer_eintrag.ForeColor = Color.Black Then
                FWTreeView.Nodes.Add(neuer_eintrag)
            End If
        Next

        '' History einbauen..

        For Each FWNode As TreeNode In FWTreeView.Nodes
            ' Same matching as in FirmwareGUI_Load: a record whose prefix starts the entry text
            ' becomes a maroon child holding the record's text part.
            For i As Int32 = 0 To his.MaxPos - 1
                Dim source As String = his.Read(i).Split("#")(0)
                Dim target As String = his.Read(i).Split("#")(1)
                If FWNode.Text.StartsWith(source) Then
                    Dim newnode As New TreeNode
                    newnode.ForeColor = Color.Maroon
                    newnode.Text = target
                    FWNode.Nodes.Add(newnode)
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Deletes history.bin and replaces his with an empty instance, then rebuilds the entries
    ''' without history children. Closing the window afterwards writes the empty history back out.
    ''' </summary>
    Private Sub Btn_ClearHistory_Click(sender As Object, e As EventArgs)

        FWTreeView.Nodes.Clear()

        Geräteliste = Mainform.TreeView1
        Dim kopie_geräteliste(Geräteliste.Nodes.Count - 1) As TreeNode
        Geräteliste.Nodes.CopyTo(kopie_geräteliste, 0)

        Try
            ' Any exception other than FileNotFoundException is swallowed, so the rebuild below
            ' runs even if the file could not be removed.
            File.Delete("history.bin")
        Catch ex As System.IO.FileNotFoundException
            Info("No History found", 1000, Color.Pink)
        Catch ex As Exception
        End Try

        his = New FW_History()

        For Each node As TreeNode In kopie_geräteliste
            Dim neuer_eintrag As TreeNode
            neuer_eintrag = node.Clone
            Dim daldarel As Protocol.DALDARELReply = Nothing
            If neuer_eintrag.Nodes.Count > 0 Then
                daldarel = neuer_eintrag.Nodes(0).Tag
                neuer_eintrag.Nodes.Clear()
            End If
            If neuer_eintrag.ForeColor <> Color.Black Then 'Damit werden nu die nicht selektierten Items aus der Liste gefischt
                neuer_eintrag.Nodes.Clear()
            End If
            Try
                Dim artrep As Protocol.ArtReply = CType(neuer_eintrag.Tag, Protocol.ArtReply)
                artrep.NodeReport = daldarel.CMOS_RAM.ToString & ":" & daldarel.Board_Revision
                neuer_eintrag.Tag = artrep
                Dim teil1 As String = neuer_eintrag.Text.Substring(0, 16)
                Dim teil2 As String = neuer_eintrag.Text.Substring(19)

                neuer_eintrag.Text = teil1 & " (" & artrep.FirmwareVersion & ")   " & teil2
                neuer_eintrag.BackColor = SystemColors.ControlDark
            Catch
                neuer_eintrag.Text = "not updateable"
            End Try

            If neuer_eintrag.ForeColor = Color.Black Then
                FWTreeView.Nodes.Add(neuer_eintrag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides every FWPanel row whose Tag equals True and blanks its slot in FWFiles and in the
    ''' registry. fwNummer is not lowered, so the freed number is reused only after FirmwareGUI_Load
    ''' compacts the slots on the next opening.
    ''' </summary>
    Private Sub Btn_Del_Click(sender As Object, e As EventArgs)
        Dim linenr As String
        For Each control As Control In pn.Controls
            If control.Name.StartsWith("FWPanel") Then
                If control.Tag = True Then
                    control.Visible = False
                    ' The slot number is the text after the seven-character prefix "FWPanel".
                    ' "FWPanel12" yields "12", which clears FWFiles(12) and FWFile_12.
                    linenr = control.Name.Substring(7)
                    FWFiles(CShort(Val(control.Name.Substring(7)))) = String.Empty
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & control.Name.Substring(7).ToString, String.Empty)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides every file row and blanks each row's slot, then restarts numbering at 0 so the next
    ''' Add writes FWFile_0 again. The hidden rows stay in pn.Controls.
    ''' </summary>
    Private Sub Btn_Clear_Click(sender As Object, e As EventArgs)

        For Each control As Control In pn.Controls
            If control.Name.StartsWith("FWPanel") Then
                control.Visible = False
                FWFiles(CShort(Val(control.Name.Substring(7)))) = String.Empty
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "FWFile_" & control.Name.Substring(7).ToString, String.Empty)

            End If
        Next
        fwNummer = 0
    End Sub
    ' ========================================================================

    ' SUB-ROUTINES =========================================================

    Private Sub FWTreeview_Dragenter(sender As Object, e As DragEventArgs)
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
            Helper.CCoreHelper.DebugPrint("DragDropEffects.None")
        End If
    End Sub

    ''' <summary>
    ''' Selecting the node under the cursor while dragging shows which device will receive the file.
    ''' HideSelection is False, so the highlight stays visible.
    ''' </summary>
    Private Sub FWTreeView_DragOver(sender As Object, e As DragEventArgs)


        ' Get the target drop node and select it
        Dim targetPoint As Point = FWTreeView.PointToClient(New Point(e.X, e.Y))
        FWTreeView.SelectedNode = Me.FWTreeView.GetNodeAt(targetPoint)

    End Sub



    ''' <summary>
    ''' Resolves the node under the drop point, flashes that device with the dropped file, and on
    ''' success records a history entry and rewrites the version shown in the node's text.
    ''' </summary>
    Private Sub FWTreeview_Dragdrop(sender As Object, e As DragEventArgs)
        Dim X As Integer = (Mainform.Width - pn.Width) / 2
        Dim Y As Integer = (Mainform.Height - pn.Height) / 2
        ' The drop point in the tree's own coordinates, as FWTreeView_DragOver takes it: window
        ' frames differ between systems (none under a bare X server).
        Dim dragX As Integer = FWTreeView.PointToClient(New Point(e.X, e.Y)).X
        Dim dragY As Integer = FWTreeView.PointToClient(New Point(e.X, e.Y)).Y

        Helper.CCoreHelper.DebugPrint(dragX.ToString & "," & dragY.ToString)

        Try

            ' Over empty space GetNodeAt returns Nothing. The access to node.Parent then throws,
            ' and the Catch below shows the exception message.
            Dim node As TreeNode = FWTreeView.GetNodeAt(New Point(dragX, dragY))

            ' Child nodes are history entries, not devices, so a drop on them is refused.
            If node.Parent IsNot Nothing Then
                Info("Kein Gerät", 1500, Color.LightPink)
                Exit Sub
            End If

            Dim _file As String = e.Data.GetData(DataFormats.Text).ToString

            Dim _Displaytext As String = _file
            ' Paths longer than 31 characters are shown as ".." followed by the last 29
            ' characters, giving exactly 31. A 50-character path shows ".." followed by its
            ' characters from index 21 onward.
            If Len(_file) > 31 Then _Displaytext = ".." & Right(_file, 29)
            'File-Path verkürzt anzeigen,
            Dim version As String = UpdateFirmware(node, e.Data.GetData(DataFormats.Text).ToString, dontask)

            ' UpdateFirmware returns Nothing on cancel, refusal or any failed transfer, so history
            ' and text change only after a successful update.
            If version IsNot Nothing Then
                Dim new_history As New TreeNode
                new_history.ForeColor = Color.Maroon
                new_history.Text = Date.Now.ToString & "  " & _Displaytext
                ' The record pairs the device text's first 15 characters with the shown entry.
                ' FirmwareGUI_Load and Btn_NewScan_Click use that prefix to put the entry back
                ' under this device.
                his.Write(node.Text.Substring(0, 15) & "#" & new_history.Text)
                node.Nodes.Add(new_history)
                node.Expand()

                ' Keeps characters 0 to 15 and everything from 26 on, dropping the ten characters
                ' 16 to 25. Those are exactly " (" + a four-character version + ")   " as inserted
                ' when the entry was built, so a four-character old version is replaced cleanly.
                Dim teil1 As String = node.Text.Substring(0, 16)
                Dim teil2 As String = node.Text.Substring(26)

                node.Text = teil1 & " (" & version & ")   " & teil2

            End If

        Catch ex As Exception
            DebugPrint("Exception FWTreeview_Dragdrop: " & ex.ToString)
            Info(ex.Message, 2000, Color.LightPink)
        End Try

    End Sub

    ' >>>Eigentlicher Flashprozess>-----

    Private Sub CB_DontAsk_Click(sender As Object, e As EventArgs)
        ' Only this handler sets dontask; it simply follows the checkbox state after each click.
        If CB_DontAsk.Checked Then dontask = True Else dontask = False

    End Sub


    ''' <summary>
    ''' Reads the dropped file, takes the device's CMOS value and revision from the ArtReply, and
    ''' decides whether and in which mode to send. It returns the version to display on success and
    ''' Nothing otherwise.
    ''' </summary>
    Private Function UpdateFirmware(_node As TreeNode, _file As String, _dontask As Boolean) As String


        ' The node Tag is the ArtReply whose NodeReport was set to "CMOS:Board_Revision" when the
        ' tree was built, and whose LocalIP selects the network interface used below.
        Dim ArtRep As Protocol.ArtReply = CType(_node.Tag, GaltaLio.Protocol.ArtReply)
        Dim lokaleIP As System.Net.IPAddress = ArtRep.LocalIP
        Dim ipoffirmwaredevice As String = ArtRep.IP
        ' The zero-filled buffer has 1,524,289 entries (index 0 to 1524288). It is enlarged below
        ' when the file plus 2048 bytes would not fit.
        Dim FWDatatest(1524288) As Byte
        Dim FWLengthtest As Integer
        Dim Contenttype As Int16 = 0
        Dim b As Int32 = 0

        Dim firmwarevers As String
        Dim macofdevice As String = Nothing
        Dim editionversionsstring As String = Nothing
        Dim cmos As Integer
        Dim re As String = ""
        ' Stays 238 when no interface matches or nothing is sent, which makes the result check
        ' below fall to its final Else and show the message that the update could not be checked.
        Dim num_of_sockets As Int16 = 238
        Dim blockversion As String = Nothing
        Dim board As String = Nothing
        Dim version_of_fw As String

        ' Opened before the Try, so an unreadable or missing file throws straight to
        ' FWTreeview_Dragdrop's Catch, with nothing left open.
        Dim stream As Stream = File.Open(_file, FileMode.Open, FileAccess.Read)

        Try
            akt_ofd_pfad = _file
            ' Removes characters from the end until the path ends with a directory separator,
            ' leaving the folder. "C:\fw\dev.alf" becomes "C:\fw\".
            Do
                akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                If akt_ofd_pfad.EndsWith(Path.DirectorySeparatorChar) Then
                    Exit Do
                End If
            Loop
            If stream IsNot Nothing Then
                ' The blocks sent read up to 2 KB past the file's end.
                If stream.Length + 2048 > FWDatatest.Length Then ReDim FWDatatest(CInt(stream.Length) + 2048)
                ' Only ".xml" and ".XML" match this branch, which reads nothing. The buffer stays
                ' zero and Contenttype stays 0. Any extension other than the three handled here
                ' also leaves the buffer zero.
                If (_file.EndsWith(".xml") Or _file.EndsWith(".XML")) Then
                    stream.Close()
                ElseIf (_file.EndsWith(".alf", StringComparison.OrdinalIgnoreCase)) Then
                    Contenttype = 0
                    For c As Long = 0 To stream.Length - 1 'Dateiänge=stream.Length
                        FWDatatest(c) = stream.ReadByte
                    Next
                    stream.Close()

                ElseIf (_file.EndsWith(".alu", StringComparison.OrdinalIgnoreCase)) Then
                    Contenttype = 1
                    For d As Long = 0 To stream.Length - 1 'Dateiänge=stream.Length
                        FWDatatest(d) = stream.ReadByte
                    Next
                    stream.Close()

                End If
            End If
        Finally
            If stream IsNot Nothing Then
                CType(stream, IDisposable).Dispose()
            End If
        End Try



        'Firmware
        b = FWDatatest(1020)
        b = b * 16777216
        FWLengthtest = b

        b = FWDatatest(1021)
        b = b * 65536
        FWLengthtest = FWLengthtest + b

        b = FWDatatest(1022)
        b = b * 256
        FWLengthtest = FWLengthtest + b

        b = FWDatatest(1023)
        FWLengthtest = FWLengthtest + b
        'Gerät nur zur Orientierung
        board = ArtRep.BoxAddr.ToString
        'MAC aus node herausholen
        macofdevice = ArtRep.MAC

        editionversionsstring = ArtRep.FirmwareVersion
        ' NodeReport "128:4" gives cmos 128 and firmwarevers "4". firmwarevers therefore holds the
        ' board revision part, the text after the colon. Val turns a non-numeric CMOS part into 0.
        cmos = Val(ArtRep.NodeReport.Split(":")(0))
        firmwarevers = ArtRep.NodeReport.Split(":")(1)


        'Use only the firmware version
        re = firmwarevers

        'Version of FW-Data from file: read around the "#" marker
        version_of_fw = String.Empty
        ' Looks for "#" in bytes 4 to 33. For a "#" at index 10, blockversion is bytes 11 to 13
        ' and version_of_fw is bytes 5 to 8, with byte 9 skipped. A later "#" overwrites an
        ' earlier match. A "#" at index 4 would need byte -1, so it fails inside the Try and only
        ' shows the message. With no "#", blockversion stays Nothing and version_of_fw stays
        ' empty.
        For begin As Short = 4 To 33

            If Chr(CInt(FWDatatest(begin))) = "#" Then
                Try
                    blockversion = "" & Chr(CInt(FWDatatest(begin + 1))) & Chr(CInt(FWDatatest(begin + 2))) & Chr(CInt(FWDatatest(begin + 3)))
                    version_of_fw = Chr(CInt(FWDatatest(begin - 5))) & Chr(CInt(FWDatatest(begin - 4))) & Chr(CInt(FWDatatest(begin - 3))) & Chr(CInt(FWDatatest(begin - 2)))
                Catch ex1 As Exception
                    Info(My.Resources.Strings.Str_Revisionsfehler_fuer.Split(" ")(0), 2000, Color.LightPink)
                End Try
            End If

        Next

        Dim Msg As String
        ' Unless the checkbox is ticked, the user must confirm with OK. Any other answer
        ' re-enables the tree and returns Nothing without sending.
        If Not CB_DontAsk.Checked Then
            Msg = Nothing
            If Contenttype = 0 Then
                Msg = "Firmware für das ausgewählte Gerät ändern"
            Else
                Msg = "UBEA für das ausgewählte Gerät ändern"
            End If


            If Ackn(Msg, _node.Text.ToString, False, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
                FWTreeView.Enabled = True
                Return Nothing
            End If
        End If

        ' Looks for the local interface that owns the device. An entry matches when the device IP
        ' is in that entry's subnet and its address equals the ArtReply's LocalIP. The entry's
        ' index is used as the socket index for all packets.
        For i As Int16 = 0 To Mainform.alleaddr.Length - 1
            Dim devaddr As System.Net.IPAddress = System.Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i).ipaddr))

            Dim netmaske As System.Net.IPAddress = System.Net.IPAddress.Parse(GaltaLio.Helper.CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).subnetaddr))
            Dim deviceip As System.Net.IPAddress = System.Net.IPAddress.Parse(GaltaLio.Helper.CCoreHelper.prepare_to_parse(ipoffirmwaredevice))
            Dim lokal As System.Net.IPAddress = lokaleIP
            If Mainform.SameSubnet(devaddr, netmaske, deviceip) And lokal.Equals(devaddr) Then
                Dim sock As Short = i

                ' In Visual Basic a String compared with Nothing treats Nothing as "", so this
                ' test also skips an empty device address.
                If ipoffirmwaredevice <> Nothing Then
                    'FW Updaten:

                    If Val(firmwarevers.Trim(ChrW(0))) >= 90 Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    End If
                    ' Trimming ChrW(0) removes zero padding, so a three-byte block field such as
                    ' "02" followed by a zero byte compares as "02". A matching revision sends in
                    ' the file's own mode. The pairs below (revision "3" with "01", "3"/"02" with
                    ' CMOS 0 and edition "1.05", "4"/"02" with CMOS 128, "4"/"03" with CMOS 512,
                    ' and a non-integer revision with "B2" or "C0") always send as firmware.
                    If firmwarevers.Trim(ChrW(0)).Equals(blockversion.Trim(ChrW(0))) Then
                        num_of_sockets = SendArtFWMaster(Contenttype, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf firmwarevers.Trim(ChrW(0)).Equals("3") And blockversion.Trim(ChrW(0)).Equals("01") Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf firmwarevers.Trim(ChrW(0)).Equals("3") And blockversion.Trim(ChrW(0)).Equals("02") And cmos = 0 And editionversionsstring.Equals("1.05") Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf firmwarevers.Trim(ChrW(0)).Equals("4") And blockversion.Trim(ChrW(0)).Equals("02") And cmos = 128 Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf firmwarevers.Trim(ChrW(0)).Equals("4") And blockversion.Trim(ChrW(0)).Equals("03") And cmos = 512 Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf Integer.TryParse(firmwarevers, Nothing) = False And blockversion.Trim(ChrW(0)).Equals("B2") Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    ElseIf Integer.TryParse(firmwarevers, Nothing) = False And blockversion.Trim(ChrW(0)).Equals("C0") Then
                        num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                        Exit For
                    Else
                        If Mainform.Programmeinstellungen.RevCheck And Contenttype = 0 Then
                            Info(My.Resources.Strings.Str_Revisionsfehler_fuer & ipoffirmwaredevice.ToString, 2000, Color.LightPink)

                            _node.LastNode.ForeColor = Color.DarkRed
                            FWTreeView.Enabled = True
                            Return Nothing
                        Else
                            If Contenttype = 0 Then
                                num_of_sockets = SendArtFWMaster(0, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                                Exit For
                            Else
                                num_of_sockets = SendArtFWMaster(1, ipoffirmwaredevice, FWDatatest, FWLengthtest, sock)
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Codes from SendArtFWMaster: 1 success, 255 upload error or exception, 17 error of the
        ' other content type, 99 timeout, 0 unexpected reply. 238 means nothing was sent or the
        ' final reply was unexpected. Only 1 returns a version. 255 and 17 show fwresult; 99, 0
        ' and 238 show the network-load message instead.
        If num_of_sockets = 1 Then


            If Contenttype = 0 Then

                Info(My.Resources.Strings.Str_Firmware_Updates_fertig, 2000, Color.LightGreen)

            Else

                Info(My.Resources.Strings.Str_UBEA_Updates_fertig, 2000, Color.LightGreen)

            End If

            ' For .alu files the returned text is the edition version the device reported before
            ' the transfer; for other files it is the four characters read before the "#" in the
            ' file.
            If (_file.EndsWith(".alu", StringComparison.OrdinalIgnoreCase)) Then
                Return editionversionsstring
            Else
                Return version_of_fw
            End If


        ElseIf num_of_sockets = 255 Then
            If Mainform.fwresult IsNot Nothing Then
                If Mainform.fwresult.Length > 0 Then
                    Ackn(Mainform.fwresult, "", False, MsgBoxStyle.OkOnly)
                End If
            End If
        ElseIf num_of_sockets = 17 Then
            If Mainform.fwresult IsNot Nothing Then
                If Mainform.fwresult.Length > 0 Then
                    Ackn(Mainform.fwresult, "", False, MsgBoxStyle.OkOnly)
                End If
            End If
            Return Nothing
        Else

            Ackn(My.Resources.Strings.Str_Update_Erfolg_konnte_nicht_geprueft_werden_Bitte_reduzieren_Sie_die_Netzwerklast, "", False, MsgBoxStyle.OkOnly)
            Return Nothing

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Sends the image as a run of acknowledged UDP packets: one first packet, FWBlock - 1 middle
    ''' packets and one last packet. It waits on the shared Mainform.firm_ack after each one,
    ''' resends on timeout, and returns the result codes that UpdateFirmware interprets.
    ''' </summary>
    Private Function SendArtFWMaster(ByVal content As Int16, ByVal address As Object, ByVal FWDatatest() As Byte, ByVal FWlengthtest As Integer, sock As Int16) As Int16

        ' Function to update Firmware

        Dim FWBlock As Double 'Total number of blocks to be transmitted

        Dim j As Int16

        Dim num_of_sockets As Int16 = 238
        Dim ipofdevice As String = prepare_to_parse(address)
        Dim packet1 As Boolean = False
        Dim packet2 As Boolean = False
        Dim packet3 As Boolean = False
        Dim packet4 As Boolean = False
        Dim tim As Long

        ' Blocks = whole part of length / 512, plus one. A length of 66048 gives 129 + 1 = 130, so
        ' 131 packets go out in all. Each packet carries 1024 bytes of the buffer.
        FWBlock = FWlengthtest

        'Number of Packets to be sent:
        FWBlock = FWBlock / (512)
        FWBlock = CShort(Fix(FWBlock))
        FWBlock = FWBlock + 1

        Dim BlockID As Int32 = 0
        ' Shared with SendFWPacket, which copies the 1024 bytes starting at this offset. It moves
        ' by 1024 only after a packet is acknowledged, so resends repeat the same slice.
        Mainform.fwoffset = 0


        ' With 130 blocks the bar's Maximum is 129. After each acknowledged middle packet, Value
        ' is set to j (1 to 129).
        Using Balken As ProgressBar = New ProgressBar
            Balken.Height = 20
            Balken.Width = 500
            Balken.Location = New Point(Mainform.Width / 2 - 250, Mainform.Height / 2 - 10)
            Balken.Maximum = FWBlock - 1
            Balken.Value = 1
            Balken.Visible = True
            Mainform.Controls.Add(Balken)
            Balken.Show()
            Balken.BringToFront()
            Balken.Refresh()

            ' While the count is above 1, the window's X button and Escape do nothing, so the
            ' panel cannot be disposed in the middle of a transfer. It is lowered once at ENDE on
            ' every path.
            Mainform.messagelock += 1

            Try
                ' 170 marks "no reply yet". Application.DoEvents in the waits lets pending
                ' messages run, so the value can change. A wait ends on 0 (accepted), 255 or 17
                ' (errors), or on 1 for the last packet.
                Mainform.firm_ack = 170

                ' Packet types: 0, 1 and 2 are the first, middle and last packets for firmware; 3,
                ' 4 and 5 are the same three for the other content.
                If content = 0 Then
                    SendFWPacket(ipofdevice, CShort(0), BlockID, FWlengthtest, FWDatatest, sock) 'Packet Typ 0x00 first packet
                Else
                    SendFWPacket(ipofdevice, CShort(3), BlockID, FWlengthtest, FWDatatest, sock)
                End If

                tim = MyTimer()

                Dim AnswerTimeOut As Int32 = 0

                Do

                    Application.DoEvents()
                    Waittime(7)              '=52ms 
                    If Mainform.firm_ack = 0 Then Exit Do
                    If Mainform.firm_ack = 255 Then Exit Do
                    If Mainform.firm_ack = 17 Then Exit Do

                    ' After more than one MyTimer unit without a reply the first packet is resent
                    ' once; a second timeout sets 99 and leaves the wait.
                    If MyTimer() > tim + 1 Then
                        If packet1 = False Then
                            packet1 = True
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            If content = 0 Then
                                SendFWPacket(ipofdevice, CShort(0), BlockID, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ipofdevice, CShort(3), BlockID, FWlengthtest, FWDatatest, sock)
                            End If
                            tim = MyTimer()
                        Else
                            Mainform.firm_ack = 99
                            Exit Do
                        End If
                    End If

                Loop

                ' Every outcome but 0 records a message in Mainform.fwresult and jumps to ENDE.
                ' Any other non-zero code returns 0.
                If Mainform.firm_ack = 99 Then

                    Mainform.fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ipofdevice

                    num_of_sockets = 99
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE

                ElseIf Mainform.firm_ack = 255 Then
                    Mainform.fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ipofdevice

                    num_of_sockets = 255
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                    '--------------------------------------

                ElseIf Mainform.firm_ack = 17 Then
                    Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice

                    num_of_sockets = 17
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                ElseIf Not Mainform.firm_ack = 0 Then
                    Mainform.fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ipofdevice
                    num_of_sockets = 0
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                End If



                ' BlockID wraps from 255 to 0 so it always fits the single byte SendFWPacket
                ' writes. The packet after block 255 carries 0.
                BlockID = BlockID + 1
                If BlockID > 255 Then BlockID = 0

                'Var jumps to receive next Data Packet
                Mainform.fwoffset = Mainform.fwoffset + 1024
                Dim sch As Boolean = False
                ' Each middle packet is sent, then resent up to four times; each resend follows a
                ' wait of more than one MyTimer unit. The nested levels log "*" to "****". A fifth
                ' timeout sets firm_ack to 99 and sch to True, and each level then breaks out in
                ' turn.
                For j = 1 To CShort(FWBlock - 1)
                    Mainform.firm_ack = 170
                    If content = 0 Then
                        SendFWPacket(ipofdevice, CShort(1), BlockID, FWlengthtest, FWDatatest, sock)
                    Else
                        SendFWPacket(ipofdevice, CShort(4), BlockID, FWlengthtest, FWDatatest, sock)
                    End If

                    AnswerTimeOut = MyTimer()
                    Do

                        Application.DoEvents()
                        If Mainform.firm_ack = 0 Then Exit Do
                        If Mainform.firm_ack = 255 Then Exit Do
                        If Mainform.firm_ack = 17 Then Exit Do

                        If MyTimer() > AnswerTimeOut + 1 Then

                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            DebugPrint("*")
                            If content = 0 Then
                                SendFWPacket(ipofdevice, CShort(1), BlockID, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ipofdevice, CShort(4), BlockID, FWlengthtest, FWDatatest, sock)
                            End If
                            AnswerTimeOut = MyTimer()


                            Do

                                Application.DoEvents()
                                If Mainform.firm_ack = 0 Then Exit Do
                                If Mainform.firm_ack = 255 Then Exit Do
                                If Mainform.firm_ack = 17 Then Exit Do

                                If MyTimer() > AnswerTimeOut + 1 Then

                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                    DebugPrint("**")
                                    If content = 0 Then
                                        SendFWPacket(ipofdevice, CShort(1), BlockID, FWlengthtest, FWDatatest, sock)
                                    Else
                                        SendFWPacket(ipofdevice, CShort(4), BlockID, FWlengthtest, FWDatatest, sock)
                                    End If
                                    AnswerTimeOut = MyTimer()


                                    Do

                                        Application.DoEvents()
                                        If Mainform.firm_ack = 0 Then Exit Do
                                        If Mainform.firm_ack = 255 Then Exit Do
                                        If Mainform.firm_ack = 17 Then Exit Do

                                        If MyTimer() > AnswerTimeOut + 1 Then
                                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                            DebugPrint("***")
                                            If content = 0 Then
                                                SendFWPacket(ipofdevice, CShort(1), BlockID, FWlengthtest, FWDatatest, sock)
                                            Else
                                                SendFWPacket(ipofdevice, CShort(4), BlockID, FWlengthtest, FWDatatest, sock)
                                            End If
                                            AnswerTimeOut = MyTimer()


                                            Do

                                                Application.DoEvents()
                                                If Mainform.firm_ack = 0 Then Exit Do
                                                If Mainform.firm_ack = 255 Then Exit Do
                                                If Mainform.firm_ack = 17 Then Exit Do

                                                If MyTimer() > AnswerTimeOut + 1 Then
                                                    My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                                                    DebugPrint("****")
                                                    If content = 0 Then
                                                        SendFWPacket(ipofdevice, CShort(1), BlockID, FWlengthtest, FWDatatest, sock)
                                                    Else
                                                        SendFWPacket(ipofdevice, CShort(4), BlockID, FWlengthtest, FWDatatest, sock)
                                                    End If
                                                    AnswerTimeOut = MyTimer()


                                                    Do

                                                        Application.DoEvents()
                                                        If Mainform.firm_ack = 0 Then Exit Do
                                                        If Mainform.firm_ack = 255 Then Exit Do
                                                        If Mainform.firm_ack = 17 Then Exit Do

                                                        If MyTimer() > AnswerTimeOut + 1 Then
                                                            Mainform.firm_ack = 99
                                                            sch = True
                                                            Exit Do
                                                        End If
                                                    Loop
                                                    If sch Then Exit Do

                                                End If
                                            Loop
                                            If sch Then Exit Do

                                        End If
                                    Loop
                                    If sch Then Exit Do

                                End If

                            Loop
                            If sch Then Exit Do
                        End If
                    Loop

                    ' The same mapping as after the first packet, except that an unexpected code
                    ' records the message of the other content type.
                    If Mainform.firm_ack = 99 Then

                        Mainform.fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ipofdevice
                        num_of_sockets = 99
                        AnswerTimeOut = 0
                        tim = 0
                        GoTo ENDE
                    ElseIf Mainform.firm_ack = 255 Then
                        Mainform.fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ipofdevice

                        num_of_sockets = 255
                        AnswerTimeOut = 0
                        tim = 0
                        GoTo ENDE
                        '--------------------------------------

                    ElseIf Mainform.firm_ack = 17 Then
                        Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice
                        num_of_sockets = 17
                        AnswerTimeOut = 0
                        tim = 0
                        GoTo ENDE
                    ElseIf Not Mainform.firm_ack = 0 Then
                        Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice
                        num_of_sockets = 0
                        AnswerTimeOut = 0
                        tim = 0
                        GoTo ENDE
                    End If
                    ' Progress, block number and data offset advance only after the device
                    ' accepted this packet.
                    Balken.Value = j
                    BlockID = BlockID + 1
                    If BlockID > 255 Then BlockID = 0
                    Mainform.fwoffset = Mainform.fwoffset + 1024
                Next
                ' Clears the retry flags so the last packet gets its own single resend.
                sch = False
                packet1 = False

                Mainform.firm_ack = 170

                If content = 0 Then
                    SendFWPacket(ipofdevice, CShort(2), BlockID, FWlengthtest, FWDatatest, sock)
                Else
                    SendFWPacket(ipofdevice, CShort(5), BlockID, FWlengthtest, FWDatatest, sock)
                End If


                ' The last packet waits for 1 instead of 0 and allows more than six MyTimer units
                ' before its one resend.
                tim = MyTimer()
                Do
                    Application.DoEvents()
                    Waittime(7)              '=52ms
                    If Mainform.firm_ack = 1 Then Exit Do
                    If Mainform.firm_ack = 255 Then Exit Do
                    If Mainform.firm_ack = 17 Then Exit Do

                    If MyTimer() > tim + 6 Then
                        If packet1 = False Then
                            packet1 = True
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            If content = 0 Then

                                SendFWPacket(ipofdevice, CShort(2), BlockID, FWlengthtest, FWDatatest, sock)
                            Else
                                SendFWPacket(ipofdevice, CShort(5), BlockID, FWlengthtest, FWDatatest, sock)
                            End If
                            tim = MyTimer()
                        Else
                            Mainform.firm_ack = 99
                            Exit Do
                        End If
                    End If
                Loop
                If Mainform.firm_ack = 99 Then

                    Mainform.fwresult = My.Resources.Strings.Str_Kommunikations_Timeout_fuer & ipofdevice

                    num_of_sockets = 99
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                ElseIf Mainform.firm_ack = 255 Then
                    Mainform.fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ipofdevice

                    num_of_sockets = 255
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                    '--------------------------------------

                ElseIf Mainform.firm_ack = 17 Then
                    Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice

                    num_of_sockets = 17
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                ElseIf Not Mainform.firm_ack = 1 Then
                    Mainform.fwresult = My.Resources.Strings.Str_Upload_Fehler_fuer & ipofdevice
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                Else
                    ' The only path that returns 1.
                    num_of_sockets = 1 'fwerfolgreich
                    AnswerTimeOut = 0
                    tim = 0
                    GoTo ENDE
                End If
            Catch ex3 As NullReferenceException
                DebugPrint("NullReferenceException 0xA0182: " & ex3.ToString)
                Balken.Dispose()
                If content = 0 Then
                    DebugPrint(My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ipofdevice & ex3.ToString) 'Show Error in Logfile
                    Mainform.fwresult = My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ipofdevice & My.Resources.Strings.Str_Siehe_Debug_txt
                Else
                    Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice & My.Resources.Strings.Str_Siehe_Debug_txt
                End If
                num_of_sockets = 255
            Catch ex4 As Exception
                DebugPrint("Exception 0xA0183: " & ex4.ToString)
                Balken.Dispose()
                If content = 0 Then
                    DebugPrint(My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ipofdevice & ex4.ToString) 'Show Error in Logfile
                    Mainform.fwresult = My.Resources.Strings.Str_FW_Upload_Fehler_fuer & ipofdevice & My.Resources.Strings.Str_Siehe_Debug_txt
                Else
                    Mainform.fwresult = My.Resources.Strings.Str_UBEA_Upload_Fehler_fuer & ipofdevice & My.Resources.Strings.Str_Siehe_Debug_txt
                End If
                num_of_sockets = 255
            End Try

' Every path arrives here exactly once, so the lock raised at 905 is always given back before the
' Using block disposes the bar.
ENDE:

            Try
                Mainform.messagelock -= 1
                Balken.Dispose()
            Catch ex3 As NullReferenceException
                DebugPrint("NullReferenceException 0xA0184: " & ex3.ToString)

            Catch ex4 As Exception
                DebugPrint("Exception 0xA0185: " & ex4.ToString)

            End Try
        End Using

        'Die Firmware-Variable löschen
        BlockID = 0
        FWBlock = 0
        j = 0
        ipofdevice = Nothing
        Return num_of_sockets

    End Function

    ' <<<Eigentlicher Flashprozess<<<-----

    Public Sub SendFWPacket(ByVal ip As Object, ByVal Typ As Object, ByVal BlockID As Object, ByVal FWLength As Int32, ByVal Data As Object, _sock As Int16)
        Const packet_length As Int16 = 1064
        ' The array has indexes 0 to 1064, but only the first 1064 bytes are sent: a 20-byte
        ' header, 20 zero bytes and 1024 data bytes.
        Dim packet(0 To packet_length) As Byte
        Dim data_len As Int16
        Dim L1 As Int64
        Dim L2 As Int64
        Dim L3 As Int64
        Dim L4 As Int64
        Dim Server As IPEndPoint = Nothing

        'Zieladresse

        Try
            ' Port 6454. If the address cannot be parsed, Server stays Nothing, and the Send below
            ' fails into its Catch.
            Server = New IPEndPoint(IPAddress.Parse(prepare_to_parse(ip)), 6454) 'see prepare_to_parse
        Catch ex3 As NullReferenceException
            DebugPrint("NullReferenceException 0xA0186: " & ex3.ToString)

        Catch ex4 As Exception
            DebugPrint("Exception 0xA0187: " & ex4.ToString)

        End Try


        ' Splits the length into four bytes, most significant first. 66048 (0x00010200) gives L1
        ' 0, L2 1, L3 2, L4 0.
        L1 = (FWLength And &HFF000000) / 16777216 ' devide by 2*24
        L2 = (FWLength And &HFF0000) / 2 ^ 16 'devide by 2*16
        L3 = (FWLength And &HFF00L) / 2 ^ 8   'devide by 2*8
        L4 = FWLength And &HFFL

        packet(0) = &H41  ' A
        packet(1) = &H72  ' r
        packet(2) = &H74  ' t
        packet(3) = &H2D  ' -
        packet(4) = &H4E  ' N
        packet(5) = &H65  ' e
        packet(6) = &H74  ' t
        packet(7) = 0  '
        packet(8) = 0  '
        packet(9) = &HF2  '  op_code specifier, 0xf2
        packet(10) = 0
        packet(11) = &HE '  osp_address = 0x000e      Address is 14 idependent on IP
        packet(12) = 0
        packet(13) = 0
        ' CByte throws for values outside 0 to 255, and that exception reaches SendArtFWMaster's
        ' Catch. BlockID stays inside the range because the caller wraps it.
        packet(14) = CByte(Typ)
        packet(15) = CByte(BlockID)
        packet(16) = CByte(L1)
        packet(17) = CByte(L2)
        packet(18) = CByte(L3)
        packet(19) = CByte(L4)

        ' Fills bytes 20 to 39 with zero, the gap between the header and the data.
        For i As Int16 = 1 To 20
            packet(i + 19) = 0
        Next

        ' '================================================================================

        For c As Int16 = 0 To 1023 Step 2
            packet(c + 40) = Data(Mainform.fwoffset + c)
            packet(c + 41) = Data(Mainform.fwoffset + c + 1)
        Next

        data_len = 1064

        Try

            ' Uses the socket whose index matched the device's interface in UpdateFirmware.
            Mainform.ListenSocket(_sock).Send(packet, data_len, Server) 'Sending the APDU
        Catch ex As SocketException
            DebugPrint("SocketException 0xA0188: " & ex.ToString)
            Mainform.fwresult = My.Resources.Strings.Str_Fehler_beim_Senden_Siehe_Debugdatei
        Catch ex3 As NullReferenceException
            DebugPrint("NullReferenceException 0xA0189: " & ex3.ToString)
            Mainform.fwresult = My.Resources.Strings.Str_Fehler_beim_Senden_Siehe_Debugdatei
        Catch ex4 As Exception
            DebugPrint("Exception 0xA018A: " & ex4.ToString)
            Mainform.fwresult = My.Resources.Strings.Str_Fehler_beim_Senden_Siehe_Debugdatei

        End Try
        ''================================================================================================================================================================================================================================
        'Die Firmware-Variable löschen
        packet = Nothing
        data_len = Nothing
        L1 = Nothing
        L2 = Nothing
        L3 = Nothing
        L4 = Nothing

    End Sub

    ''' <summary>
    ''' True from construction until the window is closed with the X button or Escape.
    ''' </summary>
    Public ReadOnly Property Running As Boolean

        Get
            Return _running
        End Get
    End Property

    ''' <summary>
    ''' Busy loop with no timer and no message processing. It runs (time + 1) × (time + 1)
    ''' additions, so Waittime(7) does 64, and how long that takes depends on the machine.
    ''' </summary>
    Public Sub Waittime(ByVal time As Int32)
        'Einfache Warteschleife

        Dim i As Int16 = CShort(time) 'Hier nicht CInt, weil man auf keine Grösseren Zahlen kommen wird
        Dim k As Int16

        For n As Int16 = 0 To i
            For k = 0 To CShort(time)
                Dim dummy As Int32 = n + k
            Next
        Next
    End Sub
End Class
