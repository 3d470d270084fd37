Imports System.IO
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Threading
Imports System.Management
Imports GaltaLio.Helper.CCoreHelper
Imports GaltaLio.Types

Friend Class Settingsbox
  Implements IDisposable

	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Private settingsgrid As System.Windows.Forms.PropertyGrid
	Public WithEvents text_Renamed As System.Windows.Forms.Label
	Private WithEvents button_1 As System.Windows.Forms.Button
	Private WithEvents btn_default As System.Windows.Forms.Button
	Private WithEvents btn_save As System.Windows.Forms.Button
	Private WithEvents btn_delete As System.Windows.Forms.Button
	Private WithEvents btn_apply As System.Windows.Forms.Button
	Private WithEvents jetzt As Windows.Forms.Timer = New Windows.Forms.Timer
  Private pn As Panel = New Panel
  Private WithEvents pn_kopf As Panel = New Panel
  Private _running As Boolean = False
  Private _clickedOK As Boolean
  Private _clickedCancel As Boolean
  Public MS_SANS_SERIF As String

  Public Sub New(ByRef _bld As String)
    MyBase.New()
    MS_SANS_SERIF = "Microsoft Sans Serif"
    pn = New Panel
    pn_kopf = New Panel
    components = New System.ComponentModel.Container
    Me.ToolTip1 = New ToolTip(components)
    Me.settingsgrid = New PropertyGrid
    text_Renamed = New Label
    button_1 = New Button
    btn_default = New Button
    btn_save = New Button
    btn_delete = New Button
    btn_apply = New Button
  
    AddHandler pn_kopf.Paint, AddressOf Me.pn_knopf_Paint
    pn.Name = "Settingsbox"
    pn.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
    pn.Height = 250
    pn.Width = 424
    pn.Left = Mainform.Width / 2 - pn.Width / 2
    pn.Top = Mainform.Height / 2 - pn.Height / 2 - 24

    pn_kopf.Name = "Settingsbox_Kopf"
    pn_kopf.Height = 24
    pn_kopf.Width = 425
    pn_kopf.Left = 0
    pn_kopf.Top = 0
    Mainform.Controls.Add(pn)
    pn.BackColor = System.Drawing.SystemColors.ControlDark
    pn.Visible = True
    pn_kopf.BackColor = System.Drawing.SystemColors.ControlDarkDark
    pn_kopf.Visible = True
    pn.BringToFront()

  
    pn.Controls.Add(settingsgrid)
    pn_kopf.Controls.Add(button_1)
    pn.Controls.Add(btn_default)
    pn.Controls.Add(btn_save)
    pn.Controls.Add(btn_apply)
    pn.Controls.Add(pn_kopf)

    '
    'settingsgrid
    '
    Me.settingsgrid.Cursor = System.Windows.Forms.Cursors.Default
    Me.settingsgrid.ForeColor = System.Drawing.Color.Black
    Me.settingsgrid.Location = New System.Drawing.Point(5, 29)
    Me.settingsgrid.Name = "settingsgrid"
    Me.settingsgrid.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.settingsgrid.Size = New System.Drawing.Size(320, 212)
    Me.settingsgrid.TabIndex = 10
    Me.settingsgrid.ToolbarVisible = False
    Me.settingsgrid.HelpVisible = False
    Me.settingsgrid.BackColor = System.Drawing.SystemColors.ControlDark
    Me.settingsgrid.CategoryForeColor = System.Drawing.Color.Black
    Me.settingsgrid.CommandsBackColor = System.Drawing.SystemColors.ControlDark
    Me.settingsgrid.LineColor = System.Drawing.SystemColors.ControlDark
    Me.settingsgrid.ViewForeColor = System.Drawing.Color.Black
    Me.settingsgrid.ViewBackColor = System.Drawing.SystemColors.ControlDark
    Me.settingsgrid.BringToFront()

    'settingstext
    '

    text_Renamed.Cursor = System.Windows.Forms.Cursors.Default
    text_Renamed.Font = MyFont(MS_SANS_SERIF, 9.75!, FontStyle.Bold)
    text_Renamed.ForeColor = System.Drawing.Color.Black
    text_Renamed.Location = New System.Drawing.Point(18, 3)
    text_Renamed.Name = "text_Renamed"
    text_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
    text_Renamed.Size = New System.Drawing.Size(180, 30)
    text_Renamed.TabIndex = 2
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      text_Renamed.Text = My.Resources.Strings.Str_DALDARELTool_Programmeinstellungen
    Else
      text_Renamed.Text = "Program settings"
    End If
    'Button1
    '
    button_1.Location = New System.Drawing.Point(397, 0)
    button_1.Name = "Button_1"
    button_1.Font = MyFont(MS_SANS_SERIF, 8.0!, FontStyle.Bold)
    button_1.Size = New System.Drawing.Size(23, 23)
    button_1.TabIndex = 105
    button_1.Text = "X"
    button_1.UseVisualStyleBackColor = True
    '
    'defaultwerte
    '
    btn_default.Location = New System.Drawing.Point(328, 29)
    btn_default.Name = "btn_default"
    btn_default.Font = MyFont(MS_SANS_SERIF, 8.0!, FontStyle.Regular)
    btn_default.Size = New System.Drawing.Size(90, 40)
    btn_default.TabIndex = 106
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      btn_default.Text = My.Resources.Strings.Str_Defaultwerte_laden
    Else
      btn_default.Text = "Load defaults"
    End If
    btn_default.UseVisualStyleBackColor = True
    '
    'einstellungen_speichern
    '
    btn_save.Location = New System.Drawing.Point(328, 69)
    btn_save.Name = "btn_save"
    btn_save.Font = MyFont(MS_SANS_SERIF, 8.0!, FontStyle.Regular)
    btn_save.Size = New System.Drawing.Size(90, 40)
    btn_save.TabIndex = 107
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      btn_save.Text = My.Resources.Strings.Str_Einstellungen_speichern
    Else
      btn_save.Text = "Save settings"
    End If
    btn_save.UseVisualStyleBackColor = True
    '
    'xml_loeschen
    '
    btn_delete.Location = New System.Drawing.Point(328, 109)
    btn_delete.Name = "btn_delete"
    btn_delete.Font = MyFont(MS_SANS_SERIF, 8.0!, FontStyle.Regular)
    btn_delete.Size = New System.Drawing.Size(90, 40)
    btn_delete.TabIndex = 108
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      btn_delete.Text = My.Resources.Strings.Str_XML_Dateien_loeschen
    Else
      btn_delete.Text = "delete XML Files"
    End If
    btn_delete.UseVisualStyleBackColor = True
    '
    'anwenden
    '
    btn_apply.Location = New System.Drawing.Point(328, 202)
    btn_apply.Name = "btn_apply"
    btn_apply.Font = MyFont(MS_SANS_SERIF, 8.0!, FontStyle.Regular)
    btn_apply.Size = New System.Drawing.Size(90, 40)
    btn_apply.TabIndex = 109
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      btn_apply.Text = My.Resources.Strings.Str_Anwenden
    Else
      btn_apply.Text = "Apply"
    End If

    btn_apply.UseVisualStyleBackColor = True
    '
    'KeyEvent
    '

    AddHandler pn.KeyDown, AddressOf Me.pn_keydown
    AddHandler button_1.KeyDown, AddressOf Me.pn_keydown
    AddHandler btn_default.KeyDown, AddressOf Me.pn_keydown
    AddHandler btn_save.KeyDown, AddressOf Me.pn_keydown
    AddHandler btn_delete.KeyDown, AddressOf Me.pn_keydown
    AddHandler btn_apply.KeyDown, AddressOf Me.pn_keydown
    '
    'EventTimer
    '
    AddHandler jetzt.Tick, AddressOf Me.OnTimedEvent
    AddHandler button_1.Click, AddressOf Me.Button_1_Click
    AddHandler btn_default.Click, AddressOf Me.btn_default_Click
    AddHandler btn_save.Click, AddressOf Me.btn_save_Click
    AddHandler btn_delete.Click, AddressOf Me.btn_delete_Click
    AddHandler btn_apply.Click, AddressOf Me.btn_apply_Click

    jetzt.Interval = 100
    jetzt.Enabled = True
    _running = True

    Mainform.messagelock += 1
    DebugPrint("Mainform.messagelock9=" & Mainform.messagelock.ToString)
    pn.Focus()

    If Mainform.Programmeinstellungen.Updatemodus = True Then
      Mainform.Button_set.Visible = True
      Mainform.Label4.Visible = True
      btn_apply.Visible = True
      btn_default.Visible = True
      btn_delete.Visible = False
      btn_save.Visible = True
    Else
      Mainform.Button_set.Visible = False
      Mainform.Label4.Visible = False
      btn_apply.Visible = False
      btn_default.Visible = False
      btn_delete.Visible = False
      btn_save.Visible = False
    End If
    '
    settingsgrid.SelectedObject = Mainform.Programmeinstellungen
  End Sub
  Public Sub pn_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    If e.KeyCode = Keys.Escape Then
      _running = False
      pn.Visible = False
      Mainform.messagelock -= 1
      DebugPrint("Mainform.messagelock10=" & Mainform.messagelock.ToString)
      Me.Dispose()
    End If
  End Sub
  Overloads Sub Dispose() Implements IDisposable.Dispose
    dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
  Protected Overridable Overloads Sub dispose(ByVal disposing As Boolean)
    If disposing Then
      If jetzt IsNot Nothing Then RemoveHandler jetzt.Tick, AddressOf Me.OnTimedEvent
      RemoveHandler button_1.Click, AddressOf Me.Button_1_Click
      RemoveHandler btn_default.Click, AddressOf Me.btn_default_Click
      RemoveHandler btn_save.Click, AddressOf Me.btn_save_Click
      RemoveHandler btn_delete.Click, AddressOf Me.btn_delete_Click
      RemoveHandler btn_apply.Click, AddressOf Me.btn_apply_Click

      For i As Short = 1 To 10
        For Each ctl As Control In Mainform.Controls
          If ctl.Name.Equals("Settingsbox") Then
            For Each ctl2 As Control In ctl.Controls
              ctl2.Dispose()
              ctl2 = Nothing
            Next
          End If
        Next
      Next

      pn.Dispose()
      pn = Nothing
      If jetzt IsNot Nothing Then jetzt.Dispose()
      jetzt = Nothing
      If _running Then Mainform.messagelock -= 1
      _running = False
    End If
  End Sub
  Sub OnTimedEvent(ByVal source As Object, _
 ByVal e As EventArgs)
    If _clickedOK = True Or _clickedCancel = True Then
      pn.Visible = False
      jetzt.Dispose()
      jetzt = Nothing
      Mainform.messagelock -= 1
      _running = False
    End If
  End Sub
  Sub pn_knopf_Paint(ByVal sender As Object, _
   ByVal e As System.Windows.Forms.PaintEventArgs)

    Using g As Graphics = pn_kopf.CreateGraphics()
      Using br As Brush = New Drawing2D.LinearGradientBrush(pn_kopf.Bounds, SystemColors.Control, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.Horizontal)

        g.FillRectangle(br, pn_kopf.Bounds)

        Using f As Font = MyFont(MS_SANS_SERIF, 10.0!, FontStyle.Bold)
          g.DrawString(My.Resources.Strings.Str_DALDARELTool_Programmeinstellungen, f, System.Drawing.Brushes.Black, 18, 3)
        End Using
      End Using
    End Using
  End Sub
  Private Sub Button_1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    If Mainform.messagelock = 1 Then
      Mainform.messagelock -= 1
      DebugPrint("Mainform.messagelock11=" & Mainform.messagelock.ToString)
      Mainform.TreeView1.SelectedNode = Nothing
      Mainform.Picture1.Visible = False
      _running = False
      dispose(True)
    End If
  End Sub
  Private Sub btn_default_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Select Case Ackn(My.Resources.Strings.Str_Alle_Programmeinstellungen_werden_zurueckgesetzt_Sicher, My.Resources.Strings.Str_Achtung, False, vbOKCancel)
      Case 1
        Mainform.Programmeinstellungen.GetDefaults()
        settingsgrid.Refresh()
        Info(My.Resources.Strings.Str_Werkseinstellungen_geladen, 1000, Color.LightGreen)
      Case Else
        Info(My.Resources.Strings.Str_Abbruch1, 1000, Color.LightPink)
    End Select
  End Sub
  Private Sub btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Mainform.Programmeinstellungen.SetRegEntries()
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      Info("Einstellungen gespeichert", 1000, Color.LightGreen)
    Else
      Info("Settings saved", 1000, Color.LightGreen)
    End If
  End Sub
  Private Sub btn_delete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
      Select Case Ackn("Alle gespeicherten Geraete-und Programmdaten werden geloescht. Sicher?", My.Resources.Strings.Str_Achtung, False, vbOKCancel)
        Case 1
          Info("loesche", 1000, Color.LightGreen)
          Do
            Dim cnt = 0
            Dim directoryInfo As IO.DirectoryInfo = New IO.DirectoryInfo(Application.StartupPath)
            Dim modulefiles As IO.FileInfo() = directoryInfo.GetFiles("DALDAREL_*")
            Try
              If IO.File.Exists(modulefiles(0).FullName) Then
                IO.File.Delete(modulefiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            Dim subsysfiles As IO.FileInfo() = directoryInfo.GetFiles("Art_*")
            Try
              If IO.File.Exists(subsysfiles(0).FullName) Then
                IO.File.Delete(subsysfiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            Dim snapshotfiles As IO.FileInfo() = directoryInfo.GetFiles("DALDARELSnap_*")
            Try
              If IO.File.Exists(snapshotfiles(0).FullName) Then
                IO.File.Delete(snapshotfiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            If cnt = 0 Then
              modulefiles = Nothing
              subsysfiles = Nothing
              snapshotfiles = Nothing
              directoryInfo = Nothing
              cnt = 0
              Exit Do
            Else
              modulefiles = Nothing
              subsysfiles = Nothing
              snapshotfiles = Nothing
              directoryInfo = Nothing
              cnt = 0
            End If
          Loop
        Case Else
          Info("Abbruch", 1000, Color.LightPink)
      End Select
    Else
      Select Case Ackn("All the stored device and program data will be deleted. Sure?", My.Resources.Strings.Str_Achtung, False, vbOKCancel)
        Case 1
          Info("delete", 1000, Color.LightGreen)
          Do
            Dim cnt = 0
            Dim directoryInfo As IO.DirectoryInfo = New IO.DirectoryInfo(Application.StartupPath)
            Dim modulefiles As IO.FileInfo() = directoryInfo.GetFiles("DALDAREL_*")
            Try
              If IO.File.Exists(modulefiles(0).FullName) Then
                IO.File.Delete(modulefiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            Dim subsysfiles As IO.FileInfo() = directoryInfo.GetFiles("Art_*")
            Try
              If IO.File.Exists(subsysfiles(0).FullName) Then
                IO.File.Delete(subsysfiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            Dim snapshotfiles As IO.FileInfo() = directoryInfo.GetFiles("DALDARELSnap_*")
            Try
              If IO.File.Exists(snapshotfiles(0).FullName) Then
                IO.File.Delete(snapshotfiles(0).FullName)
                cnt += 1
              End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
              Info(ex.Message, 1000, Color.LightPink)
            Catch
            End Try
            If cnt = 0 Then
              modulefiles = Nothing
              subsysfiles = Nothing
              snapshotfiles = Nothing
              directoryInfo = Nothing
              cnt = 0
              Exit Do
            Else
              modulefiles = Nothing
              subsysfiles = Nothing
              snapshotfiles = Nothing
              directoryInfo = Nothing
              cnt = 0
            End If
          Loop
        Case Else
          Info("Abort", 1000, Color.LightPink)
      End Select
    End If
  End Sub
  Private Sub btn_apply_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    If Mainform.Programmeinstellungen.Updatemodus = True Then
      Mainform.Button_set.Visible = True
      btn_apply.Visible = True
    Else
      Mainform.Button_set.Visible = False
      btn_apply.Visible = False
    End If
    Mainform.PropertyGrid1.Height = 641
    If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch And CultureInfo.CurrentUICulture.Name <> "de-DE" Then
      Switch_to("de-DE")
      Mainform.SpracheToolStripMenuItem.Text = "English"
      tci(Mainform.Controls)
      Refresh_Strings()
      btn_default.Text = "Defaultwerte laden"
      btn_save.Text = "Einstellungen speichern"
      btn_delete.Text = "XML Dateien loeschen"
      text_Renamed.Text = "Programmeinstellungen"
      btn_apply.Text = "Anwenden"

      Mainform.Refresh()

    ElseIf Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.english And CultureInfo.CurrentUICulture.Name <> "en-US" Then
      Switch_to("en-US")
      Mainform.SpracheToolStripMenuItem.Text = "Deutsch"
      tci(Mainform.Controls)
      Refresh_Strings()
      btn_default.Text = "Load defaults"
      btn_save.Text = "Save settings"
      btn_delete.Text = "delete XML Files"
      text_Renamed.Text = "Program settings"
      btn_apply.Text = "Apply"
      Mainform.Refresh()
    End If
  End Sub
  Public Property Button_OK() As Boolean
    Get
      Return _clickedOK
    End Get
    Set(ByVal value As Boolean)
      _clickedOK = value
    End Set
  End Property
  Public Property Button_Cancel() As Boolean
    Get
      Return _clickedCancel
    End Get
    Set(ByVal value As Boolean)
      _clickedCancel = value
    End Set
  End Property
  Public ReadOnly Property Running() As Boolean
    Get
      Return _running
    End Get
  End Property
End Class
