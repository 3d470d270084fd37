' Builds the tree view's right-click menu from scratch each time it opens, and handles the entries
' it offers. cms_Opening fills the menu for a selected device node with device actions and a
' settings submenu. cms_Opening2 fills it with scan, device-list and new-parameter-file entries,
' and cms_ItemClicked2 acts on the clicked index. The submenu buttons are form-level items reused
' across openings, so each opening detaches them, attaches them again and rewires their handlers.
' The opening handlers set the flags sendnachricht, clicked and clicked2, and the click handlers
' clear them, so each action runs at most once per opening.
Imports System.IO
Imports System.Net

Imports GaltaLio.Helper
Imports GaltaLio.Protocol
Imports GaltaLio.Protokollerweiterungen
Imports System.ComponentModel

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the action by the clicked item's position in CMenu, so it depends on the order in
    ''' which the opening handler added the items. In the layout built by cms_Opening2, index 3 is
    ''' the Scan entry: the header and the two "-" entries take indices 0 to 2.
    ''' </summary>
    Private Sub cms_ItemClicked2(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' Any positive messagelock blocks the click, and the menu is then left as it is rather
        ' than hidden.
        If messagelock > 0 Then
            Exit Sub
        End If

        Dim index As Integer
        Try
            ' IndexOf gives -1 for an item not in CMenu's top level, and that falls into Case
            ' Else. A click inside a submenu does not reach this handler through CMenu's top-level
            ' collection.
            index = CMenu.Items.IndexOf(e.ClickedItem)
        Catch ex As Exception
            Exit Sub
        End Try
        Select Case index
            Case 0
            Case 1
            Case 2
            Case 3
                ' The menu is hidden before the refresh handler runs. The shared sender and event
                ' arguments are passed on unchanged.
                CMenu.Visible = False
                AktualisierenToolStripMenuItem_Click(sender, e)
                Exit Sub
            Case Else

        End Select
        ' Every index other than 3 only closes the menu here.
        CMenu.Visible = False
    End Sub
    ''' <summary>
    ''' Builds the device menu for the selected tree node. It needs a selected node: reading
    ''' SelectedNode.Tag throws when nothing is selected. ObjKlasse is typed Object, so .oem is
    ''' resolved by late binding at run time, and a Tag type without that member throws there.
    ''' </summary>
    Private Sub cms_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' While messagelock is positive the handler leaves the previous menu contents untouched.
        If messagelock > 0 Then
            Exit Sub
        End If
        Dim ObjKlasse As Object
        ObjKlasse = TreeView1.SelectedNode.Tag
        CMenu.ShowItemToolTips = False

        ' The menu is emptied first, so items from the previous opening, including the reused
        ' buttons' former places, do not pile up.
        CMenu.Items.Clear()
        ' Resetting sendnachricht here lets Btn_langname_Click or Btn_news_Click send exactly once
        ' during this opening.
        sendnachricht = True
        Passwort = String.Empty

        ' Only a node whose Tag is an ArtReply gets the device header and the identify, reset,
        ' factory-settings and firmware entries.
        If TypeOf (TreeView1.SelectedNode.Tag) Is ArtReply Then
            CMenu.Items.Add(TreeView1.SelectedNode.Tag.Longname) 'Kopfzeile GerätInfo
            CMenu.Items.Add("-")
            CMenu.Items.Add("-")
            CMenu.Items.Add(My.Resources.Strings.Str_Identifizieren)
            CMenu.Items.Add(My.Resources.Strings.Str_Reset)
            CMenu.Items.Add(My.Resources.Strings.Str_Werkseinstellungen)
            CMenu.Items.Add("-")
            CMenu.Items.Add(My.Resources.Strings.Str_Firmware_Update)

            ' The message submenu with its text box and OK button is added only for the
            ' OemDaldarelTool OEM.
            If ObjKlasse.oem = OEM.OemDaldarelTool Then
                Dim tsmi_master_news As New ToolStripMenuItem("Nachricht senden") 'Nachricht senden
                CMenu.Items.Add(tsmi_master_news)

                tbnews.Text = My.Resources.Strings.Str_Bitte_GaltaLio_ausschalten_Danke
                tbnews.BackColor = Color.LightYellow

                ' The text box follows the form size. For example, a form 950 high and 1200 wide
                ' fails the first test (950 is not above 1000) and passes the second, so it gets
                ' 9.75 pt Tahoma at width 129. Both dimensions must exceed their limits, because
                ' And checks both.
                If Me.Height > 1000 And Me.Width > 1250 Then
                    tbnews.Font = MyFont("Tahoma", 12, FontStyle.Regular)
                    tbnews.Size = New Size(156, 20)
                ElseIf Me.Height > 900 And Me.Width > 1100 Then
                    tbnews.Font = MyFont("Tahoma", 9.75, FontStyle.Regular)
                    tbnews.Size = New Size(129, 20)
                Else
                    tbnews.Font = MyFont("Tahoma", 8.25, FontStyle.Regular)
                    tbnews.Size = New Size(99, 20)
                End If

                ' The spaces around "Ok" widen the button inside the drop-down.
                btn_news.Text = "            Ok             "
                tsmi_master_news.DropDownItems.Add(tbnews)
                tsmi_master_news.DropDownItems.Add(btn_news)
            End If
        Else
            ' A non-ArtReply node of an unregistered OEM leaves the menu empty, since the items
            ' were already cleared above.
            If ObjKlasse.oem = OEM.OemUnknownOrNotRegistred Then
                Exit Sub
            End If
        End If


        ' The settings submenu appears for every registered OEM, whether the node holds an
        ' ArtReply or another tagged object.
        If Not (ObjKlasse.oem = OEM.OemUnknownOrNotRegistred) Then 'ohne undconf oem
            Dim tsmi_property As New ToolStripMenuItem(My.Resources.Strings.Str_Einstellungen)
            CMenu.Items.Add(tsmi_property) 'Kopfzeile Einstellungen
            ' Time synchronisation and patching entries are offered only on a device root
            ' (ArtReply) of the three listed OEMs. Or is evaluated in full, so every comparison
            ' runs.
            If (ObjKlasse.oem = OEM.OemDaldarelMasterGate Or ObjKlasse.oem = OEM.OemDaldarelRailController Or ObjKlasse.oem = OEM.OemMasterPortRM) And (TypeOf (TreeView1.SelectedNode.Tag) Is ArtReply) Then
                CMenu.Items.Add(My.Resources.Strings.Str_Zeitsynchronisation)
                Dim tssm_Rangierung As New ToolStripMenuItem
                tssm_Rangierung.Text = My.Resources.Strings.Str_Rangierung2
                Try
                    ' When IsPatchingEnabled returns True the entry stays enabled with its plain
                    ' text. When it returns False or throws, the entry is disabled and the
                    ' Str_off1 text is appended in brackets.
                    If CCoreHelper.IsPatchingEnabled(TreeView1.SelectedNode) Then
                    Else
                        tssm_Rangierung.Enabled = False
                        tssm_Rangierung.Text = tssm_Rangierung.Text & " ( " & My.Resources.Strings.Str_off1 & " )"
                    End If
                Catch ex As Exception
                    tssm_Rangierung.Enabled = False
                    tssm_Rangierung.Text = tssm_Rangierung.Text & " ( " & My.Resources.Strings.Str_off1 & " )"
                End Try
                CMenu.Items.Add(tssm_Rangierung) 'Rangierung
            End If

            ' With AutoToolTip off, the buttons show no tooltip drawn from their own text.
            btn_save.AutoToolTip = False
            btn_restore.AutoToolTip = False
            btn_langname.AutoToolTip = False

            btn_save.Text = My.Resources.Strings.Str_in_Datei_schreiben
            btn_restore.Text = My.Resources.Strings.Str_aus_Datei_lesen_und_Update
            btn_langname.Text = My.Resources.Strings.Str_Langname_aktualisieren

            ' The back colour is reset to the system control colour on each opening, so any colour
            ' set elsewhere does not carry over into the menu.
            btn_save.BackColor = SystemColors.Control
            btn_restore.BackColor = SystemColors.Control
            btn_langname.BackColor = SystemColors.Control
            ' Mono shows an item moved to a new submenu only in its old one: each leaves the old one first.
            For Each item As ToolStripItem In {btn_save, btn_restore, btn_langname}
                item.Owner?.Items.Remove(item)
            Next
            ' Save and restore go into the settings submenu here. The long-name button is added
            ' after the handler wiring, so it ends up as the third entry.
            tsmi_property.DropDownItems.Add(btn_save)
            tsmi_property.DropDownItems.Add(btn_restore)
            ' Each handler is removed before it is added, so a button holds one copy of it however
            ' often the menu opens. The news and long-name handlers send once per opening
            ' (sendnachricht).
            RemoveHandler btn_save.Click, AddressOf Btn_save_Click
            RemoveHandler btn_restore.Click, AddressOf Btn_Restore_Click
            RemoveHandler btn_langname.Click, AddressOf Btn_langname_Click
            ' tbset's KeyDown is rewired here even though tbset is not placed in this menu.
            RemoveHandler tbset.KeyDown, AddressOf tbset_keydown
            RemoveHandler tbnews.KeyDown, AddressOf tbnews_keydown
            RemoveHandler btn_news.Click, AddressOf Btn_news_Click
            AddHandler btn_save.Click, AddressOf Btn_save_Click
            AddHandler btn_restore.Click, AddressOf Btn_Restore_Click

            AddHandler btn_langname.Click, AddressOf Btn_langname_Click
            AddHandler tbset.KeyDown, AddressOf tbset_keydown
            AddHandler tbnews.KeyDown, AddressOf tbnews_keydown
            AddHandler btn_news.Click, AddressOf Btn_news_Click

            ' Adding btn_langname last makes it the third item of the settings submenu.
            tsmi_property.DropDownItems.Add(btn_langname)
        End If

        ' Leaving Cancel False lets the menu open with whatever was built, including an empty
        ' menu.
        e.Cancel = False
        ObjKlasse = Nothing
    End Sub

    ''' <summary>
    ''' Builds the general menu. Its top level holds a header, two "-" entries, Scan, the
    ''' device-list submenu and the parameter-file submenu, and that order fixes the indices that
    ''' cms_ItemClicked2 relies on.
    ''' </summary>
    Private Sub cms_Opening2(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If messagelock > 0 Then
            Exit Sub
        End If
        Passwort = String.Empty
        ' Clearing first keeps earlier device items out of this layout.
        CMenu.Items.Clear()
        CMenu.ShowItemToolTips = False

        CMenu.Items.Add(My.Resources.Strings.Str_Menu) 'Kopfzeile Menu
        CMenu.Items.Add("-")
        CMenu.Items.Add("-")
        CMenu.Items.Add(My.Resources.Strings.Str_Scan) 'Scan
        ' The intermediate submenu items are created anew on each opening, while the buttons
        ' placed in them are the form's reused fields.
        Dim tsmi_clist As New ToolStripMenuItem(My.Resources.Strings.Str_Geraeteliste) 'Geräteliste
        CMenu.Items.Add(tsmi_clist)
        CMenu.ShowItemToolTips = False

        btn_Geraeteliste_einlesen.Text = My.Resources.Strings.Str_einlesen
        btn_Geraeteliste_speichern.Text = My.Resources.Strings.Str_Speichern1

        btn_Geraeteliste_einlesen.BackColor = SystemColors.Control
        btn_Geraeteliste_speichern.BackColor = SystemColors.Control
        ' The two list buttons are detached from their former owner for the same reason as the
        ' settings buttons in cms_Opening.
        For Each item As ToolStripItem In {btn_Geraeteliste_einlesen, btn_Geraeteliste_speichern}
            item.Owner?.Items.Remove(item)
        Next

        tsmi_clist.DropDownItems.Add(btn_Geraeteliste_einlesen)
        tsmi_clist.DropDownItems.Add(btn_Geraeteliste_speichern)
        ' Resetting clicked lets one of the two list buttons act once during this opening; both
        ' share the flag.
        clicked = False
        btn_Geraeteliste_einlesen.AutoToolTip = False
        btn_Geraeteliste_speichern.AutoToolTip = False

        ' Removing before adding keeps one handler per button across repeated openings.
        RemoveHandler btn_Geraeteliste_einlesen.Click, AddressOf btn_Geraeteliste_einlesen_Click
        RemoveHandler btn_Geraeteliste_speichern.Click, AddressOf btn_Geraeteliste_speichern_Click
        AddHandler btn_Geraeteliste_einlesen.Click, AddressOf btn_Geraeteliste_einlesen_Click
        AddHandler btn_Geraeteliste_speichern.Click, AddressOf btn_Geraeteliste_speichern_Click

        'new parameterfile
        Dim tsmi_new_parameterfile As New ToolStripMenuItem(My.Resources.Strings.Str_Parameterdatei_erstellen)
        tsmi_new_parameterfile.AutoToolTip = False
        CMenu.Items.Add(tsmi_new_parameterfile)

        ' The parameter-file tree has these branches: MasterPort with MP1 to MP3, each holding
        ' 4in, 4out and 2in/2out. MasterPort PSU holds three types. MasterGate holds "MasterGate
        ' 1" (MasterGate, MasterGate +4) and MasterGate 2 directly. PowerDim holds three variants.
        ' MasterPortRM and RailController sit directly under the top entry.
        Dim tsmi_new_parameterfile_mp As New ToolStripMenuItem("MasterPort")
        tsmi_new_parameterfile_mp.AutoToolTip = False

        Dim tsmi_new_parameterfile_psu As New ToolStripMenuItem("MasterPort PSU")
        tsmi_new_parameterfile_psu.AutoToolTip = False

        Dim tsmi_new_parameterfile_mg As New ToolStripMenuItem("MasterGate")
        tsmi_new_parameterfile_mg.AutoToolTip = False

        tsmi_new_parameterfile.DropDownItems.Add(tsmi_new_parameterfile_mp)
        tsmi_new_parameterfile.DropDownItems.Add(tsmi_new_parameterfile_psu)
        tsmi_new_parameterfile.DropDownItems.Add(tsmi_new_parameterfile_mg)

        Dim tsmi_new_parameterfile_mp1 As New ToolStripMenuItem("MP1")
        tsmi_new_parameterfile_mp1.AutoToolTip = False

        Dim tsmi_new_parameterfile_mp2 As New ToolStripMenuItem("MP2")
        tsmi_new_parameterfile_mp2.AutoToolTip = False

        Dim tsmi_new_parameterfile_mp3 As New ToolStripMenuItem("MP3")
        tsmi_new_parameterfile_mp3.AutoToolTip = False

        tsmi_new_parameterfile_mp.DropDownItems.Add(tsmi_new_parameterfile_mp1)
        tsmi_new_parameterfile_mp.DropDownItems.Add(tsmi_new_parameterfile_mp2)
        tsmi_new_parameterfile_mp.DropDownItems.Add(tsmi_new_parameterfile_mp3)

        Dim tsmi_new_parameterfile_mg1 As New ToolStripMenuItem("MasterGate 1")

        tsmi_new_parameterfile_mg.DropDownItems.Add(tsmi_new_parameterfile_mg1)

        Dim tsmi_new_parameterfile_pd As New ToolStripMenuItem("PowerDim")
        tsmi_new_parameterfile_pd.AutoToolTip = False
        tsmi_new_parameterfile.DropDownItems.Add(tsmi_new_parameterfile_pd)

        ' MP1, MP2 and MP3 reuse the same three captions, so only the parent submenu tells the
        ' buttons apart on screen.
        btn_neue_Parameterdatei_Masterport1_4in.Text = "4in"
        btn_neue_Parameterdatei_Masterport1_4in.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport1_4out.Text = "4out"
        btn_neue_Parameterdatei_Masterport1_4out.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport1_2in2out.Text = "2in/2out"
        btn_neue_Parameterdatei_Masterport1_2in2out.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport2_4in.Text = "4in"
        btn_neue_Parameterdatei_Masterport2_4in.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport2_4out.Text = "4out"
        btn_neue_Parameterdatei_Masterport2_4out.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport2_2in2out.Text = "2in/2out"
        btn_neue_Parameterdatei_Masterport2_2in2out.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport3_4in.Text = "4in"
        btn_neue_Parameterdatei_Masterport3_4in.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport3_4out.Text = "4out"
        btn_neue_Parameterdatei_Masterport3_4out.AutoToolTip = False
        btn_neue_Parameterdatei_Masterport3_2in2out.Text = "2in/2out"
        btn_neue_Parameterdatei_Masterport3_2in2out.AutoToolTip = False

        btn_neue_Parameterdatei_Mastergate.Text = "MasterGate"
        btn_neue_Parameterdatei_Mastergate.AutoToolTip = False
        btn_neue_Parameterdatei_MastergateP4.Text = "MasterGate +4"
        btn_neue_Parameterdatei_MastergateP4.AutoToolTip = False
        btn_neue_Parameterdatei_Mastergate2.Text = "MasterGate 2"
        btn_neue_Parameterdatei_Mastergate2.AutoToolTip = False
        btn_neue_Parameterdatei_MasterportPSU_Typ1.Text = "MP1 PSU"
        btn_neue_Parameterdatei_MasterportPSU_Typ1.AutoToolTip = False
        btn_neue_Parameterdatei_MasterportPSU_Typ2.Text = "MP2 PSU"
        btn_neue_Parameterdatei_MasterportPSU_Typ2.AutoToolTip = False
        btn_neue_Parameterdatei_MasterportPSU_Typ3.Text = "MP3 PSU"
        btn_neue_Parameterdatei_MasterportPSU_Typ3.AutoToolTip = False

        btn_neue_Parameterdatei_MasterPortRM.Text = "MasterPortRM"
        btn_neue_Parameterdatei_MasterPortRM.AutoToolTip = False
        btn_neue_Parameterdatei_Railcontroller.Text = "RailController"
        btn_neue_Parameterdatei_Railcontroller.AutoToolTip = False

        btn_neue_Parameterdatei_Powerdim2.Text = "PowerDim 2"
        btn_neue_Parameterdatei_Powerdim2.AutoToolTip = False
        btn_neue_Parameterdatei_Powerdim3.Text = "PowerDim 3"
        btn_neue_Parameterdatei_Powerdim3.AutoToolTip = False
        btn_neue_Parameterdatei_PowerdimWM.Text = "PowerDim WM"
        btn_neue_Parameterdatei_PowerdimWM.AutoToolTip = False


        ' Back colours are reset on every opening, as for the other reused buttons.
        btn_neue_Parameterdatei_Masterport1_4in.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport1_4out.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport1_2in2out.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport2_4in.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport2_4out.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport2_2in2out.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport3_4in.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport3_4out.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Masterport3_2in2out.BackColor = SystemColors.Control

        btn_neue_Parameterdatei_Mastergate.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_MastergateP4.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Mastergate2.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_MasterportPSU_Typ1.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_MasterportPSU_Typ2.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_MasterportPSU_Typ3.BackColor = SystemColors.Control


        btn_neue_Parameterdatei_MasterPortRM.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Railcontroller.BackColor = SystemColors.Control

        btn_neue_Parameterdatei_Powerdim2.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_Powerdim3.BackColor = SystemColors.Control
        btn_neue_Parameterdatei_PowerdimWM.BackColor = SystemColors.Control

        ' Each variant button is placed under its intermediate submenu. The intermediate items are
        ' new at every opening, so each button gets a fresh parent each time.
        tsmi_new_parameterfile_mp1.DropDownItems.Add(btn_neue_Parameterdatei_Masterport1_4in)
        tsmi_new_parameterfile_mp1.DropDownItems.Add(btn_neue_Parameterdatei_Masterport1_4out)
        tsmi_new_parameterfile_mp1.DropDownItems.Add(btn_neue_Parameterdatei_Masterport1_2in2out)
        tsmi_new_parameterfile_mp2.DropDownItems.Add(btn_neue_Parameterdatei_Masterport2_4in)
        tsmi_new_parameterfile_mp2.DropDownItems.Add(btn_neue_Parameterdatei_Masterport2_4out)
        tsmi_new_parameterfile_mp2.DropDownItems.Add(btn_neue_Parameterdatei_Masterport2_2in2out)
        tsmi_new_parameterfile_mp3.DropDownItems.Add(btn_neue_Parameterdatei_Masterport3_4in)
        tsmi_new_parameterfile_mp3.DropDownItems.Add(btn_neue_Parameterdatei_Masterport3_4out)
        tsmi_new_parameterfile_mp3.DropDownItems.Add(btn_neue_Parameterdatei_Masterport3_2in2out)
        tsmi_new_parameterfile_psu.DropDownItems.Add(btn_neue_Parameterdatei_MasterportPSU_Typ1)
        tsmi_new_parameterfile_psu.DropDownItems.Add(btn_neue_Parameterdatei_MasterportPSU_Typ2)
        tsmi_new_parameterfile_psu.DropDownItems.Add(btn_neue_Parameterdatei_MasterportPSU_Typ3)

        tsmi_new_parameterfile_mg1.DropDownItems.Add(btn_neue_Parameterdatei_Mastergate)
        tsmi_new_parameterfile_mg1.DropDownItems.Add(btn_neue_Parameterdatei_MastergateP4)
        ' MasterGate 2 sits directly in the MasterGate submenu, next to the "MasterGate 1" submenu
        ' rather than inside it.
        tsmi_new_parameterfile_mg.DropDownItems.Add(btn_neue_Parameterdatei_Mastergate2)

        ' These two buttons are direct children of the top parameter-file entry and follow its
        ' MasterPort, PSU, MasterGate and PowerDim submenus.
        tsmi_new_parameterfile.DropDownItems.Add(btn_neue_Parameterdatei_MasterPortRM)
        tsmi_new_parameterfile.DropDownItems.Add(btn_neue_Parameterdatei_Railcontroller)

        tsmi_new_parameterfile_pd.DropDownItems.Add(btn_neue_Parameterdatei_Powerdim2)
        tsmi_new_parameterfile_pd.DropDownItems.Add(btn_neue_Parameterdatei_Powerdim3)
        tsmi_new_parameterfile_pd.DropDownItems.Add(btn_neue_Parameterdatei_PowerdimWM)


        ' clicked2 allows one parameter template per menu opening.
        clicked2 = False

        ' Each template handler is first removed, then added, so one click runs it only once no
        ' matter how often the menu has opened.
        RemoveHandler btn_neue_Parameterdatei_Masterport1_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport1_4in_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport1_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport1_4out_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport1_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport1_2in2out_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport2_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport2_4in_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport2_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport2_4out_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport2_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport2_2in2out_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport3_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport3_4in_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport3_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport3_4out_Click
        RemoveHandler btn_neue_Parameterdatei_Masterport3_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport3_2in2out_Click
        RemoveHandler btn_neue_Parameterdatei_Mastergate.Click, AddressOf btn_neue_Parameterdatei_Mastergate_Click
        RemoveHandler btn_neue_Parameterdatei_MastergateP4.Click, AddressOf btn_neue_Parameterdatei_MastergateP4_Click
        RemoveHandler btn_neue_Parameterdatei_Mastergate2.Click, AddressOf btn_neue_Parameterdatei_Mastergate2_Click
        RemoveHandler btn_neue_Parameterdatei_MasterportPSU_Typ1.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ1_Click
        RemoveHandler btn_neue_Parameterdatei_MasterportPSU_Typ2.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ2_Click
        RemoveHandler btn_neue_Parameterdatei_MasterportPSU_Typ3.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ3_Click
        RemoveHandler btn_neue_Parameterdatei_MasterPortRM.Click, AddressOf btn_neue_Parameterdatei_MasterPortRM_Click
        RemoveHandler btn_neue_Parameterdatei_Railcontroller.Click, AddressOf btn_neue_Parameterdatei_Railcontroller_Click
        RemoveHandler btn_neue_Parameterdatei_Powerdim2.Click, AddressOf btn_neue_Parameterdatei_Powerdim2_Click
        RemoveHandler btn_neue_Parameterdatei_Powerdim3.Click, AddressOf btn_neue_Parameterdatei_Powerdim3_Click
        RemoveHandler btn_neue_Parameterdatei_PowerdimWM.Click, AddressOf btn_neue_Parameterdatei_PowerdimWM_Click

        AddHandler btn_neue_Parameterdatei_Masterport1_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport1_4in_Click
        AddHandler btn_neue_Parameterdatei_Masterport1_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport1_4out_Click
        AddHandler btn_neue_Parameterdatei_Masterport1_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport1_2in2out_Click
        AddHandler btn_neue_Parameterdatei_Masterport2_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport2_4in_Click
        AddHandler btn_neue_Parameterdatei_Masterport2_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport2_4out_Click
        AddHandler btn_neue_Parameterdatei_Masterport2_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport2_2in2out_Click
        AddHandler btn_neue_Parameterdatei_Masterport3_4in.Click, AddressOf btn_neue_Parameterdatei_Masterport3_4in_Click
        AddHandler btn_neue_Parameterdatei_Masterport3_4out.Click, AddressOf btn_neue_Parameterdatei_Masterport3_4out_Click
        AddHandler btn_neue_Parameterdatei_Masterport3_2in2out.Click, AddressOf btn_neue_Parameterdatei_Masterport3_2in2out_Click

        AddHandler btn_neue_Parameterdatei_Mastergate.Click, AddressOf btn_neue_Parameterdatei_Mastergate_Click
        AddHandler btn_neue_Parameterdatei_MastergateP4.Click, AddressOf btn_neue_Parameterdatei_MastergateP4_Click
        AddHandler btn_neue_Parameterdatei_Mastergate2.Click, AddressOf btn_neue_Parameterdatei_Mastergate2_Click
        AddHandler btn_neue_Parameterdatei_MasterportPSU_Typ1.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ1_Click
        AddHandler btn_neue_Parameterdatei_MasterportPSU_Typ2.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ2_Click
        AddHandler btn_neue_Parameterdatei_MasterportPSU_Typ3.Click, AddressOf btn_neue_Parameterdatei_MasterportPSU_Typ3_Click

        AddHandler btn_neue_Parameterdatei_MasterPortRM.Click, AddressOf btn_neue_Parameterdatei_MasterPortRM_Click
        AddHandler btn_neue_Parameterdatei_Railcontroller.Click, AddressOf btn_neue_Parameterdatei_Railcontroller_Click

        AddHandler btn_neue_Parameterdatei_Powerdim2.Click, AddressOf btn_neue_Parameterdatei_Powerdim2_Click
        AddHandler btn_neue_Parameterdatei_Powerdim3.Click, AddressOf btn_neue_Parameterdatei_Powerdim3_Click
        AddHandler btn_neue_Parameterdatei_PowerdimWM.Click, AddressOf btn_neue_Parameterdatei_PowerdimWM_Click

        ' Setting the locals to Nothing only drops the references; the menu still holds the items
        ' it was given.
        e.Cancel = False
        tsmi_clist = Nothing
        tsmi_new_parameterfile = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the device long name from its type, firmware, revision and software date, then
    ''' sends it. It runs once per menu opening (sendnachricht) and only while messagelock is zero.
    ''' </summary>
    Private Sub Btn_langname_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If messagelock > 0 Then
            Exit Sub
        End If
        If sendnachricht Then
        Else
            Exit Sub
        End If

        Dim tx As String

        ' Remove(15) keeps the first 15 characters of the node text, and node text of 15
        ' characters or fewer throws.
        tx = TreeView1.SelectedNode.Text.Remove(15)

        Dim myArt As ArtReply
        Dim myDaldarel As DALDARELReply

        ' A device root node carries the ArtReply in Tag and the DALDARELReply in its first child.
        ' From a child node the same pair is read via Parent, so Nodes(0) must exist.
        If TreeView1.SelectedNode.Parent Is Nothing Then
            myArt = TreeView1.SelectedNode.Tag
            myDaldarel = TreeView1.SelectedNode.Nodes(0).Tag
        Else
            myArt = TreeView1.SelectedNode.Parent.Tag
            myDaldarel = TreeView1.SelectedNode.Parent.Nodes(0).Tag
        End If

        If myArt.OEM = OEM.OemMasterSwitch Or _
            myArt.OEM = OEM.OemDaldarelTool Or _
            myArt.OEM = OEM.OemUnknownOrNotRegistred Or _
            myArt.OEM = OEM.OemGlobal Or _
            myArt.OEM = OEM.OemMasterDmxV Then

            ' The firmware text is cut at the first "(", so "2.05 (Build 7)" gives "2.05"; without a "("
            ' the whole text stays. These OEMs get no " Rev." part.
            myArt.Longname = CCoreHelper.TypString(myArt.OEM) & " v" & myArt.FirmwareVersion.ToString.Split("("c)(0).TrimEnd & _
                             " " & myDaldarel.Software.SW_Date_Time
        Else
            ' Example: with firmware "2.05 (Build 7)" and revision 3, the result is the TypString
            ' text, then " v2.05 Rev.3 ", then SW_Date_Time. TrimEnd drops the space left before
            ' the "(".
            myArt.Longname = CCoreHelper.TypString(myArt.OEM) & _
                             " v" & myArt.FirmwareVersion.ToString.Split("("c)(0).TrimEnd & " Rev." & myArt.Revision.ToString & " " & myDaldarel.Software.SW_Date_Time

        End If

        ' The ArtReply sends itself with the device root node, whichever of the root or its child
        ' was selected.
        If TreeView1.SelectedNode.Parent Is Nothing Then
            myArt.Send(TreeView1.SelectedNode, Nothing, True, 1)
        Else
            myArt.Send(TreeView1.SelectedNode.Parent, Nothing, True, 1)
        End If

        ' Clearing the flag blocks a second send until cms_Opening sets it again.
        sendnachricht = False
    End Sub

    ''' <summary>
    ''' Sends the text from tbnews to the selected device. It uses the first 15 characters of the
    ''' node text and the LocalIP of the root ArtReply, and it runs once per opening under the same
    ''' guards as the long-name button.
    ''' </summary>
    Private Sub Btn_news_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If messagelock > 0 Then
            Exit Sub
        End If
        If sendnachricht Then
        Else
            Exit Sub
        End If

        Dim news As String
        Dim mab As String

        news = tbnews.Text
        mab = TreeView1.SelectedNode.Text.Remove(15)


        Dim myIP As IPAddress

        ' A child node takes the ArtReply from its parent, so only roots and their direct children
        ' resolve correctly. CType throws if that Tag is not an ArtReply.
        If Not TreeView1.SelectedNode.Parent Is Nothing Then
            myIP = CType(TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
        Else
            myIP = CType(TreeView1.SelectedNode.Tag, ArtReply).LocalIP
        End If


        SendeNachricht(mab, news, myIP)


        sendnachricht = False
    End Sub

    ''' <summary>
    ''' Loads a saved device list into the tree. The clicked flag is set before the dialog opens, so
    ''' a cancelled dialog still uses up the single action allowed for this menu opening.
    ''' </summary>
    Private Sub btn_Geraeteliste_einlesen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If clicked Then
            Exit Sub
        Else
            clicked = True
        End If

        Dim file As String = Nothing
        With OpenFileDialog1
            ' Reset clears the dialog's settings from any earlier use before the start folder and
            ' filter are applied.
            .Reset()
            .InitialDirectory = akt_ofd_pfad
            .Filter = "Binärfiles (*.bin)|*.bin|All Files (*.*)|*.*"
            If .ShowDialog() = DialogResult.OK Then
                file = .FileName
            End If
        End With

        ' On cancel, file stays Nothing and the tree is left unchanged. Otherwise every existing
        ' node is removed, and the file's contents then replace them.
        If file Is Nothing Then
        Else
            TreeView1.Nodes.Clear()
            TreeViewDataAccess.LoadTreeViewData(TreeView1, file)
        End If
    End Sub

    ''' <summary>
    ''' Saves the tree to a chosen .bin file and remembers the chosen folder in akt_ofd_pfad for
    ''' later dialogs. It shares the clicked flag with the load button.
    ''' </summary>
    Private Sub btn_Geraeteliste_speichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If clicked Then
            Exit Sub
        Else
            clicked = True
        End If

        Dim file As String = Nothing
        Using Sdia As New SaveFileDialog()
            Sdia.InitialDirectory = akt_ofd_pfad
            Sdia.Title = My.Resources.Strings.Name_OpenFileDialog
            Sdia.Filter = "Bin Files (*.bin)|*.bin"
            Sdia.FilterIndex = 2
            Sdia.RestoreDirectory = True
            ' The timer is started before the modal dialog, so its ticks, every 100 ms, keep
            ' running while the dialog is open.
            ofd_centering.Interval = 100 'plaziert die übergebene MessageBox
            ofd_centering.Enabled = True 'zeigt diese an...

            If Sdia.ShowDialog() = DialogResult.OK Then 'shows the save file dialog
                akt_ofd_pfad = Sdia.FileName
                ' The loop removes characters from the end until the path ends with a separator.
                ' For example, "C:\data\list.bin" becomes "C:\data\". At least one character is
                ' always removed.
                Do
                    akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                Loop While akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) = False
                ' The stream is opened only to take the file name and is closed at once; the tree
                ' data are written afterwards by SaveTreeViewData.
                Using s As Stream = Sdia.OpenFile
                    file = Sdia.FileName
                    s.Close()
                End Using
            Else
                file = Nothing
                ' On cancel the method returns before the save, so no file is written.
                Exit Sub
            End If
        End Using

        TreeViewDataAccess.SaveTreeViewData(TreeView1, file)
    End Sub

    ''' <summary>
    ''' Appends a new MasterPort template in the 4-in layout to the tree, next to any existing
    ''' nodes. Only one template can be added per menu opening, through clicked2.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport1_4in_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If clicked2 Then
            Exit Sub
        Else
            clicked2 = True
        End If

        ' The template root has the same shape as a scanned device: ArtReply on the root with the
        ' DALDARELReply as its first child, which is what Btn_langname_Click and Btn_news_Click
        ' read.
        Dim struc6 As New TreeNode
        struc6.Text = "XML-Datei          DALDAREL Masterport"
        struc6.ForeColor = Color.DarkGreen
        ' The two constructor arguments match those given to the DALDARELReply below, so both
        ' objects of the template are created with the same values.
        struc6.Tag = New ArtReply(2129, "6")
        CType(struc6.Tag, ArtReply).Shortname = "DALDAREL Masterport"


        Dim struc7 As New TreeNode
        struc7.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        struc7.ForeColor = Color.Maroon
        struc7.Tag = New DALDARELReply(2129, "6")
        ' All four DMX inputs get the InputMerkMidi5Din configuration and all four outputs are
        ' disabled, which is the "4in" arrangement.
        CType(struc7.Tag, DALDARELReply).DMX_Input_1.valDMXInProp.Config = DMXConfig.InputMerkMidi5Din
        CType(struc7.Tag, DALDARELReply).DMX_Input_2.valDMXInProp.Config = DMXConfig.InputMerkMidi5Din
        CType(struc7.Tag, DALDARELReply).DMX_Input_3.valDMXInProp.Config = DMXConfig.InputMerkMidi5Din
        CType(struc7.Tag, DALDARELReply).DMX_Input_4.valDMXInProp.Config = DMXConfig.InputMerkMidi5Din

        CType(struc7.Tag, DALDARELReply).DMX_Output_1.valDMX_Outputs.Config = DMXConfig.Disabled
        CType(struc7.Tag, DALDARELReply).DMX_Output_2.valDMX_Outputs.Config = DMXConfig.Disabled
        CType(struc7.Tag, DALDARELReply).DMX_Output_3.valDMX_Outputs.Config = DMXConfig.Disabled
        CType(struc7.Tag, DALDARELReply).DMX_Output_4.valDMX_Outputs.Config = DMXConfig.Disabled

        ' The extended-features node must be the root's first child, because the long-name code
        ' reads the DALDARELReply from Nodes(0).
        struc6.Nodes.Add(struc7)
        TreeView1.Nodes.Add(struc6)
    End Sub

End Class
