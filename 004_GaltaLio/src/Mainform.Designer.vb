Partial Class Mainform
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Mainform))
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.Dev_Choice = New System.Windows.Forms.ComboBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.lb_counter = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Timer6 = New System.Windows.Forms.Timer(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button_Default = New System.Windows.Forms.Button()
        Me.Button_Reset = New System.Windows.Forms.Button()
        Me.Button_Identify = New System.Windows.Forms.Button()
        Me.Button_new = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Timer5 = New System.Windows.Forms.Timer(Me.components)
        Me.BtnIPSort = New System.Windows.Forms.Button()
        Me.BtnNameSort = New System.Windows.Forms.Button()
        Me.Timer7 = New System.Windows.Forms.Timer(Me.components)
        Me.StandardPollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CB_Dev_Ort = New System.Windows.Forms.ComboBox()
        Me.Blinktimer = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GerätelisteEinlesenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GerätelisteSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgrammeinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpracheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeraetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IdentifizierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WerkseinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NetzwerkinformationenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoutinginformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagnoseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnsichtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PollingAusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SnapshotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareDebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugtxtÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MessagesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProtokolleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Licht2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmpfangenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LastErrorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlp_overall = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Status = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_IP1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_IP2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_IP3 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_IP4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.tlp_Progressbar = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.tlp_Main = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Mainleft = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Choices = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Treeview_Buttons = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Treeview_State = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Up_Down = New System.Windows.Forms.TableLayoutPanel()
        Me.tlp_Buttons = New System.Windows.Forms.TableLayoutPanel()
        Me.Button_set = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.tlp_aktiv = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.tlp_inaktiv = New System.Windows.Forms.TableLayoutPanel()
        Me.Button_Polloff = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.tlp_overall.SuspendLayout()
        Me.tlp_Status.SuspendLayout()
        Me.tlp_IP1.SuspendLayout()
        Me.tlp_IP2.SuspendLayout()
        Me.tlp_IP3.SuspendLayout()
        Me.tlp_IP4.SuspendLayout()
        Me.tlp_Progressbar.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlp_Main.SuspendLayout()
        Me.tlp_Mainleft.SuspendLayout()
        Me.tlp_Choices.SuspendLayout()
        Me.tlp_Treeview_Buttons.SuspendLayout()
        Me.tlp_Treeview_State.SuspendLayout()
        Me.tlp_Up_Down.SuspendLayout()
        Me.tlp_Buttons.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tlp_aktiv.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.tlp_inaktiv.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        'Picture1
        Me.Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.ForeColor = System.Drawing.Color.White
        Me.Picture1.Name = "Picture1"
        Me.Picture1.TabStop = False
        'Timer2
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 200
        'PropertyGrid1
        Me.PropertyGrid1.CommandsDisabledLinkColor = System.Drawing.SystemColors.ControlDark
        resources.ApplyResources(Me.PropertyGrid1, "PropertyGrid1")
        Me.PropertyGrid1.HelpBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.PropertyGrid1.LineColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PropertyGrid1.ViewForeColor = System.Drawing.Color.Black
        'Dev_Choice
        resources.ApplyResources(Me.Dev_Choice, "Dev_Choice")
        Me.Dev_Choice.FormattingEnabled = True
        Me.Dev_Choice.Name = "Dev_Choice"
        Me.Dev_Choice.TabStop = False
        'OpenFileDialog1
        Me.OpenFileDialog1.SupportMultiDottedExtensions = True
        'Timer3
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 6000
        'lb_counter
        resources.ApplyResources(Me.lb_counter, "lb_counter")
        Me.lb_counter.Name = "lb_counter"
        'Label15
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        'Label14
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        'Label3
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        'Label2
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        'Label1
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        'ProgressBar1
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        'Label13
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        'Timer6
        Me.Timer6.Enabled = True
        Me.Timer6.Interval = 5000
        'Label9
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.Color.Maroon
        Me.Label9.Name = "Label9"
        'Label8
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.Color.Maroon
        Me.Label8.Name = "Label8"
        'Label7
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        'Label6
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        'Button_Default
        resources.ApplyResources(Me.Button_Default, "Button_Default")
        Me.Button_Default.Name = "Button_Default"
        Me.Button_Default.TabStop = False
        Me.Button_Default.UseVisualStyleBackColor = True
        'Button_Reset
        resources.ApplyResources(Me.Button_Reset, "Button_Reset")
        Me.Button_Reset.Name = "Button_Reset"
        Me.Button_Reset.TabStop = False
        Me.Button_Reset.UseVisualStyleBackColor = True
        'Button_Identify
        resources.ApplyResources(Me.Button_Identify, "Button_Identify")
        Me.Button_Identify.Name = "Button_Identify"
        Me.Button_Identify.TabStop = False
        Me.Button_Identify.UseVisualStyleBackColor = True
        'Button_new
        resources.ApplyResources(Me.Button_new, "Button_new")
        Me.Button_new.Name = "Button_new"
        Me.Button_new.TabStop = False
        Me.Button_new.UseVisualStyleBackColor = True
        'Label4
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        'TreeView1
        resources.ApplyResources(Me.TreeView1, "TreeView1")
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Name = "TreeView1"
        'Timer5
        Me.Timer5.Interval = 1000
        'BtnIPSort
        resources.ApplyResources(Me.BtnIPSort, "BtnIPSort")
        Me.BtnIPSort.Name = "BtnIPSort"
        Me.BtnIPSort.UseVisualStyleBackColor = True
        'BtnNameSort
        resources.ApplyResources(Me.BtnNameSort, "BtnNameSort")
        Me.BtnNameSort.Name = "BtnNameSort"
        Me.BtnNameSort.UseVisualStyleBackColor = True
        'Timer7
        Me.Timer7.Enabled = True
        Me.Timer7.Interval = 30000
        'StandardPollTimer
        Me.StandardPollTimer.Interval = 3000
        'CB_Dev_Ort
        resources.ApplyResources(Me.CB_Dev_Ort, "CB_Dev_Ort")
        Me.CB_Dev_Ort.FormattingEnabled = True
        Me.CB_Dev_Ort.Name = "CB_Dev_Ort"
        Me.CB_Dev_Ort.TabStop = False
        'Blinktimer
        Me.Blinktimer.Enabled = True
        Me.Blinktimer.Interval = 250
        'Timer1
        Me.Timer1.Enabled = True
        'MenuStrip1
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.GeraetToolStripMenuItem, Me.AnsichtToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.HilfeToolStripMenuItem, Me.Licht2ToolStripMenuItem, Me.LastErrorsToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        'DateiToolStripMenuItem
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GerätelisteEinlesenToolStripMenuItem, Me.GerätelisteSpeichernToolStripMenuItem, Me.ProgrammeinstellungenToolStripMenuItem, Me.BeendenToolStripMenuItem, Me.SpracheToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        resources.ApplyResources(Me.DateiToolStripMenuItem, "DateiToolStripMenuItem")
        'GerätelisteEinlesenToolStripMenuItem
        Me.GerätelisteEinlesenToolStripMenuItem.Name = "GerätelisteEinlesenToolStripMenuItem"
        resources.ApplyResources(Me.GerätelisteEinlesenToolStripMenuItem, "GerätelisteEinlesenToolStripMenuItem")
        'GerätelisteSpeichernToolStripMenuItem
        Me.GerätelisteSpeichernToolStripMenuItem.Name = "GerätelisteSpeichernToolStripMenuItem"
        resources.ApplyResources(Me.GerätelisteSpeichernToolStripMenuItem, "GerätelisteSpeichernToolStripMenuItem")
        'ProgrammeinstellungenToolStripMenuItem
        Me.ProgrammeinstellungenToolStripMenuItem.Name = "ProgrammeinstellungenToolStripMenuItem"
        resources.ApplyResources(Me.ProgrammeinstellungenToolStripMenuItem, "ProgrammeinstellungenToolStripMenuItem")
        'BeendenToolStripMenuItem
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        resources.ApplyResources(Me.BeendenToolStripMenuItem, "BeendenToolStripMenuItem")
        'SpracheToolStripMenuItem
        Me.SpracheToolStripMenuItem.Name = "SpracheToolStripMenuItem"
        resources.ApplyResources(Me.SpracheToolStripMenuItem, "SpracheToolStripMenuItem")
        'GeraetToolStripMenuItem
        Me.GeraetToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IdentifizierenToolStripMenuItem, Me.ResetToolStripMenuItem, Me.WerkseinstellungenToolStripMenuItem, Me.UpdateToolStripMenuItem, Me.NetzwerkinformationenToolStripMenuItem, Me.RoutinginformationToolStripMenuItem, Me.DiagnoseToolStripMenuItem})
        Me.GeraetToolStripMenuItem.Name = "GeraetToolStripMenuItem"
        resources.ApplyResources(Me.GeraetToolStripMenuItem, "GeraetToolStripMenuItem")
        'IdentifizierenToolStripMenuItem
        Me.IdentifizierenToolStripMenuItem.Name = "IdentifizierenToolStripMenuItem"
        resources.ApplyResources(Me.IdentifizierenToolStripMenuItem, "IdentifizierenToolStripMenuItem")
        'ResetToolStripMenuItem
        Me.ResetToolStripMenuItem.Name = "ResetToolStripMenuItem"
        resources.ApplyResources(Me.ResetToolStripMenuItem, "ResetToolStripMenuItem")
        'WerkseinstellungenToolStripMenuItem
        Me.WerkseinstellungenToolStripMenuItem.Name = "WerkseinstellungenToolStripMenuItem"
        resources.ApplyResources(Me.WerkseinstellungenToolStripMenuItem, "WerkseinstellungenToolStripMenuItem")
        'UpdateToolStripMenuItem
        Me.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem"
        resources.ApplyResources(Me.UpdateToolStripMenuItem, "UpdateToolStripMenuItem")
        'NetzwerkinformationenToolStripMenuItem
        Me.NetzwerkinformationenToolStripMenuItem.Name = "NetzwerkinformationenToolStripMenuItem"
        resources.ApplyResources(Me.NetzwerkinformationenToolStripMenuItem, "NetzwerkinformationenToolStripMenuItem")
        'RoutinginformationToolStripMenuItem
        Me.RoutinginformationToolStripMenuItem.Name = "RoutinginformationToolStripMenuItem"
        resources.ApplyResources(Me.RoutinginformationToolStripMenuItem, "RoutinginformationToolStripMenuItem")
        'DiagnoseToolStripMenuItem
        Me.DiagnoseToolStripMenuItem.Name = "DiagnoseToolStripMenuItem"
        resources.ApplyResources(Me.DiagnoseToolStripMenuItem, "DiagnoseToolStripMenuItem")
        'AnsichtToolStripMenuItem
        Me.AnsichtToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktualisierenToolStripMenuItem})
        Me.AnsichtToolStripMenuItem.Name = "AnsichtToolStripMenuItem"
        resources.ApplyResources(Me.AnsichtToolStripMenuItem, "AnsichtToolStripMenuItem")
        'AktualisierenToolStripMenuItem
        Me.AktualisierenToolStripMenuItem.Name = "AktualisierenToolStripMenuItem"
        resources.ApplyResources(Me.AktualisierenToolStripMenuItem, "AktualisierenToolStripMenuItem")
        'ExtrasToolStripMenuItem
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FirmwareUpdateToolStripMenuItem, Me.PollingAusToolStripMenuItem, Me.SnapshotToolStripMenuItem, Me.AutoCSVToolStripMenuItem, Me.FirmwareDebugToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        resources.ApplyResources(Me.ExtrasToolStripMenuItem, "ExtrasToolStripMenuItem")
        'FirmwareUpdateToolStripMenuItem
        Me.FirmwareUpdateToolStripMenuItem.Name = "FirmwareUpdateToolStripMenuItem"
        resources.ApplyResources(Me.FirmwareUpdateToolStripMenuItem, "FirmwareUpdateToolStripMenuItem")
        'PollingAusToolStripMenuItem
        Me.PollingAusToolStripMenuItem.Name = "PollingAusToolStripMenuItem"
        resources.ApplyResources(Me.PollingAusToolStripMenuItem, "PollingAusToolStripMenuItem")
        'SnapshotToolStripMenuItem
        Me.SnapshotToolStripMenuItem.Name = "SnapshotToolStripMenuItem"
        resources.ApplyResources(Me.SnapshotToolStripMenuItem, "SnapshotToolStripMenuItem")
        'AutoCSVToolStripMenuItem
        Me.AutoCSVToolStripMenuItem.Name = "AutoCSVToolStripMenuItem"
        resources.ApplyResources(Me.AutoCSVToolStripMenuItem, "AutoCSVToolStripMenuItem")
        'FirmwareDebugToolStripMenuItem
        Me.FirmwareDebugToolStripMenuItem.Name = "FirmwareDebugToolStripMenuItem"
        resources.ApplyResources(Me.FirmwareDebugToolStripMenuItem, "FirmwareDebugToolStripMenuItem")
        'HilfeToolStripMenuItem
        Me.HilfeToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.DebugtxtÖffnenToolStripMenuItem, Me.MessagesToolStripMenuItem, Me.ProtokolleToolStripMenuItem, Me.HilfeToolStripMenuItem1})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        resources.ApplyResources(Me.HilfeToolStripMenuItem, "HilfeToolStripMenuItem")
        'AboutToolStripMenuItem
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        'DebugtxtÖffnenToolStripMenuItem
        Me.DebugtxtÖffnenToolStripMenuItem.Name = "DebugtxtÖffnenToolStripMenuItem"
        resources.ApplyResources(Me.DebugtxtÖffnenToolStripMenuItem, "DebugtxtÖffnenToolStripMenuItem")
        'MessagesToolStripMenuItem
        Me.MessagesToolStripMenuItem.Name = "MessagesToolStripMenuItem"
        resources.ApplyResources(Me.MessagesToolStripMenuItem, "MessagesToolStripMenuItem")
        'ProtokolleToolStripMenuItem
        Me.ProtokolleToolStripMenuItem.Name = "ProtokolleToolStripMenuItem"
        resources.ApplyResources(Me.ProtokolleToolStripMenuItem, "ProtokolleToolStripMenuItem")
        'HilfeToolStripMenuItem1
        Me.HilfeToolStripMenuItem1.Name = "HilfeToolStripMenuItem1"
        resources.ApplyResources(Me.HilfeToolStripMenuItem1, "HilfeToolStripMenuItem1")
        'Licht2ToolStripMenuItem
        Me.Licht2ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SendenToolStripMenuItem1, Me.EmpfangenToolStripMenuItem1})
        Me.Licht2ToolStripMenuItem.Name = "Licht2ToolStripMenuItem"
        resources.ApplyResources(Me.Licht2ToolStripMenuItem, "Licht2ToolStripMenuItem")
        'SendenToolStripMenuItem1
        Me.SendenToolStripMenuItem1.Name = "SendenToolStripMenuItem1"
        resources.ApplyResources(Me.SendenToolStripMenuItem1, "SendenToolStripMenuItem1")
        'EmpfangenToolStripMenuItem1
        Me.EmpfangenToolStripMenuItem1.Name = "EmpfangenToolStripMenuItem1"
        resources.ApplyResources(Me.EmpfangenToolStripMenuItem1, "EmpfangenToolStripMenuItem1")
        'LastErrorsToolStripMenuItem
        resources.ApplyResources(Me.LastErrorsToolStripMenuItem, "LastErrorsToolStripMenuItem")
        Me.LastErrorsToolStripMenuItem.ForeColor = System.Drawing.Color.Maroon
        Me.LastErrorsToolStripMenuItem.Name = "LastErrorsToolStripMenuItem"
        'tlp_overall
        resources.ApplyResources(Me.tlp_overall, "tlp_overall")
        Me.tlp_overall.Controls.Add(Me.tlp_Status, 0, 2)
        Me.tlp_overall.Controls.Add(Me.tlp_Main, 0, 1)
        Me.tlp_overall.Controls.Add(Me.Panel1, 0, 0)
        Me.tlp_overall.Name = "tlp_overall"
        'tlp_Status
        resources.ApplyResources(Me.tlp_Status, "tlp_Status")
        Me.tlp_Status.Controls.Add(Me.tlp_IP1, 3, 0)
        Me.tlp_Status.Controls.Add(Me.tlp_IP2, 4, 0)
        Me.tlp_Status.Controls.Add(Me.tlp_IP3, 5, 0)
        Me.tlp_Status.Controls.Add(Me.tlp_IP4, 6, 0)
        Me.tlp_Status.Controls.Add(Me.tlp_Progressbar, 2, 0)
        Me.tlp_Status.Controls.Add(Me.PictureBox1, 0, 0)
        Me.tlp_Status.Name = "tlp_Status"
        'tlp_IP1
        resources.ApplyResources(Me.tlp_IP1, "tlp_IP1")
        Me.tlp_IP1.Controls.Add(Me.Label1, 0, 0)
        Me.tlp_IP1.Controls.Add(Me.Label13, 0, 1)
        Me.tlp_IP1.Name = "tlp_IP1"
        'tlp_IP2
        resources.ApplyResources(Me.tlp_IP2, "tlp_IP2")
        Me.tlp_IP2.Controls.Add(Me.Label2, 0, 0)
        Me.tlp_IP2.Controls.Add(Me.Label14, 0, 1)
        Me.tlp_IP2.Name = "tlp_IP2"
        'tlp_IP3
        resources.ApplyResources(Me.tlp_IP3, "tlp_IP3")
        Me.tlp_IP3.Controls.Add(Me.Label3, 0, 0)
        Me.tlp_IP3.Controls.Add(Me.Label15, 0, 1)
        Me.tlp_IP3.Name = "tlp_IP3"
        'tlp_IP4
        resources.ApplyResources(Me.tlp_IP4, "tlp_IP4")
        Me.tlp_IP4.Controls.Add(Me.Label5, 0, 0)
        Me.tlp_IP4.Controls.Add(Me.Label16, 0, 1)
        Me.tlp_IP4.Name = "tlp_IP4"
        'Label5
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        'Label16
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        'tlp_Progressbar
        resources.ApplyResources(Me.tlp_Progressbar, "tlp_Progressbar")
        Me.tlp_Progressbar.Controls.Add(Me.lb_counter, 0, 1)
        Me.tlp_Progressbar.Controls.Add(Me.ProgressBar1, 0, 0)
        Me.tlp_Progressbar.Name = "tlp_Progressbar"
        'PictureBox1
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        'tlp_Main
        resources.ApplyResources(Me.tlp_Main, "tlp_Main")
        Me.tlp_Main.Controls.Add(Me.PropertyGrid1, 1, 0)
        Me.tlp_Main.Controls.Add(Me.tlp_Mainleft, 0, 0)
        Me.tlp_Main.Name = "tlp_Main"
        'tlp_Mainleft
        resources.ApplyResources(Me.tlp_Mainleft, "tlp_Mainleft")
        Me.tlp_Mainleft.Controls.Add(Me.tlp_Choices, 0, 0)
        Me.tlp_Mainleft.Controls.Add(Me.Picture1, 0, 2)
        Me.tlp_Mainleft.Controls.Add(Me.tlp_Treeview_Buttons, 0, 1)
        Me.tlp_Mainleft.Name = "tlp_Mainleft"
        'tlp_Choices
        resources.ApplyResources(Me.tlp_Choices, "tlp_Choices")
        Me.tlp_Choices.Controls.Add(Me.Dev_Choice, 0, 0)
        Me.tlp_Choices.Controls.Add(Me.CB_Dev_Ort, 1, 0)
        Me.tlp_Choices.Name = "tlp_Choices"
        'tlp_Treeview_Buttons
        resources.ApplyResources(Me.tlp_Treeview_Buttons, "tlp_Treeview_Buttons")
        Me.tlp_Treeview_Buttons.Controls.Add(Me.tlp_Treeview_State, 0, 0)
        Me.tlp_Treeview_Buttons.Controls.Add(Me.tlp_Buttons, 1, 0)
        Me.tlp_Treeview_Buttons.Name = "tlp_Treeview_Buttons"
        'tlp_Treeview_State
        resources.ApplyResources(Me.tlp_Treeview_State, "tlp_Treeview_State")
        Me.tlp_Treeview_State.Controls.Add(Me.tlp_Up_Down, 0, 0)
        Me.tlp_Treeview_State.Controls.Add(Me.TreeView1, 0, 1)
        Me.tlp_Treeview_State.Name = "tlp_Treeview_State"
        'tlp_Up_Down
        resources.ApplyResources(Me.tlp_Up_Down, "tlp_Up_Down")
        Me.tlp_Up_Down.Controls.Add(Me.BtnIPSort, 0, 0)
        Me.tlp_Up_Down.Controls.Add(Me.BtnNameSort, 1, 0)
        Me.tlp_Up_Down.Name = "tlp_Up_Down"
        'tlp_Buttons
        resources.ApplyResources(Me.tlp_Buttons, "tlp_Buttons")
        Me.tlp_Buttons.Controls.Add(Me.Button_set, 0, 0)
        Me.tlp_Buttons.Controls.Add(Me.Panel2, 0, 1)
        Me.tlp_Buttons.Controls.Add(Me.Panel3, 0, 2)
        Me.tlp_Buttons.Controls.Add(Me.Panel4, 0, 3)
        Me.tlp_Buttons.Controls.Add(Me.Button_new, 0, 4)
        Me.tlp_Buttons.Controls.Add(Me.Button_Identify, 0, 5)
        Me.tlp_Buttons.Controls.Add(Me.Button_Reset, 0, 6)
        Me.tlp_Buttons.Controls.Add(Me.Button_Default, 0, 7)
        Me.tlp_Buttons.Controls.Add(Me.Button_Polloff, 0, 9)
        Me.tlp_Buttons.Controls.Add(Me.Panel5, 0, 8)
        Me.tlp_Buttons.Name = "tlp_Buttons"
        'Button_set
        resources.ApplyResources(Me.Button_set, "Button_set")
        Me.Button_set.Name = "Button_set"
        Me.Button_set.UseVisualStyleBackColor = True
        'Panel2
        Me.Panel2.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        'Panel3
        Me.Panel3.Controls.Add(Me.tlp_aktiv)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        'tlp_aktiv
        resources.ApplyResources(Me.tlp_aktiv, "tlp_aktiv")
        Me.tlp_aktiv.Controls.Add(Me.Label7, 0, 1)
        Me.tlp_aktiv.Controls.Add(Me.Label6, 0, 0)
        Me.tlp_aktiv.Name = "tlp_aktiv"
        'Panel4
        Me.Panel4.Controls.Add(Me.tlp_inaktiv)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        'tlp_inaktiv
        resources.ApplyResources(Me.tlp_inaktiv, "tlp_inaktiv")
        Me.tlp_inaktiv.Controls.Add(Me.Label9, 0, 1)
        Me.tlp_inaktiv.Controls.Add(Me.Label8, 0, 0)
        Me.tlp_inaktiv.Name = "tlp_inaktiv"
        'Button_Polloff
        resources.ApplyResources(Me.Button_Polloff, "Button_Polloff")
        Me.Button_Polloff.Name = "Button_Polloff"
        Me.Button_Polloff.UseVisualStyleBackColor = True
        'Panel5
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        'Panel1
        Me.Panel1.Controls.Add(Me.MenuStrip1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        'Mainform
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.Controls.Add(Me.tlp_overall)
        Me.ForeColor = System.Drawing.Color.Black
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Name = "Mainform"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tlp_overall.ResumeLayout(False)
        Me.tlp_Status.ResumeLayout(False)
        Me.tlp_IP1.ResumeLayout(False)
        Me.tlp_IP1.PerformLayout()
        Me.tlp_IP2.ResumeLayout(False)
        Me.tlp_IP2.PerformLayout()
        Me.tlp_IP3.ResumeLayout(False)
        Me.tlp_IP3.PerformLayout()
        Me.tlp_IP4.ResumeLayout(False)
        Me.tlp_IP4.PerformLayout()
        Me.tlp_Progressbar.ResumeLayout(False)
        Me.tlp_Progressbar.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlp_Main.ResumeLayout(False)
        Me.tlp_Mainleft.ResumeLayout(False)
        Me.tlp_Choices.ResumeLayout(False)
        Me.tlp_Treeview_Buttons.ResumeLayout(False)
        Me.tlp_Treeview_State.ResumeLayout(False)
        Me.tlp_Up_Down.ResumeLayout(False)
        Me.tlp_Buttons.ResumeLayout(False)
        Me.tlp_Buttons.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.tlp_aktiv.ResumeLayout(False)
        Me.tlp_aktiv.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.tlp_inaktiv.ResumeLayout(False)
        Me.tlp_inaktiv.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
