' Shows, for the device selected in the main form's tree, a routing table of 512 output channels
' per port, where each channel gets a source port and a source channel. It lets the user edit that
' table, read it back from the device, send it, save it to a .bin file and load it from one. The
' constructor builds a panel on Mainform holding port buttons, copy checkboxes, entry boxes and
' action buttons, and it fills data with an identity routing. Mouse handlers mark channels in data
' as selected, and Set writes the entered source into them and can copy the whole port to the
' checked ports. A 5 ms timer packs each block of four channels, compares it with a cache and
' invalidates only the blocks that changed; pn_paint then draws each block from akt* fields that
' the timer fills just before. A port button with red text has changes that were not sent or
' saved, and the exit button checks for this before it lowers the Mainform.messagelock that the
' constructor raised.
Imports GaltaLio.Protocol
Imports GaltaLio.Helper

''' <summary>
''' Implements IDisposable so the owner can stop the timers and release the panel. Both Dispose and
''' taste_Click end in dispose(True).
''' </summary>
Friend Class RangierungView
  Implements IDisposable
  ''' <summary>
  ''' Holds either a pixel offset from the grid origin (PosA, PosB) or a grid cell as column and row
  ''' (A, B). Cells are 26 px apart, and the grid has 32 columns and 16 rows.
  ''' </summary>
  Public Structure posstruct
    Dim X As Integer
    Dim Y As Integer
  End Structure
  ''' <summary>
  ''' Routing of one output channel. SPort is the 0-based source port and SChannel the 1-based
  ''' source channel; pn_paint draws channel 0 as "---". Sel marks the channel for Set. Patched is
  ''' True when the source differs from the channel's own port and number, and pn_paint then fills
  ''' the cell gray.
  ''' </summary>
  Public Structure Protocol
    Dim SPort As Short     ' 0 .. 11
    Dim SChannel As Integer   ' 0 .. 512
    Dim Sel As Boolean     ' ausgewählter Kanal
    Dim Patched As Boolean   ' geänderte (gepatchte) Channels
  End Structure
  ''' <summary>
  ''' Its field names match the items read through Entry(...) of the patch reply objects: Src_Buffer
  ''' is stored in SPort and Src_Position in SChannel.
  ''' </summary>
  Public Structure PatchEntry
    Public Src_Buffer As Byte
    Public Src_Position As Int32
  End Structure
  Private components As System.ComponentModel.IContainer
  Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents taste_exit As System.Windows.Forms.Button
  Friend WithEvents pn As New System.Windows.Forms.Panel
  Private WithEvents jetzt As New System.Windows.Forms.Timer
  Friend WithEvents dyntimer As System.Windows.Forms.Timer
  Friend WithEvents MouseMoveTimer As System.Windows.Forms.Timer
  ''' <summary>
  ''' Set to True at the end of the constructor. It goes back to False on exit or on a cancel that
  ''' OnTimedEvent acts on, and it is read through Running.
  ''' </summary>
  Private _running As Boolean = False
  ''' <summary>
  ''' Set from outside through Button_Cancel. OnTimedEvent hides the panel when it finds this flag
  ''' set while Mainform still holds a patch reply.
  ''' </summary>
  Private _clickedCancel As Boolean
  Private WithEvents l As System.Windows.Forms.Panel
  Private WithEvents src_port As System.Windows.Forms.Label
  Private WithEvents src_chn As System.Windows.Forms.Label
  ''' <summary>
  ''' Number of ports on the device, 8 by default. The constructor sets 8 or 12 from the device OEM,
  ''' or 0 when the node has neither a parent nor a child. Port buttons and checkboxes above this
  ''' number are never added to the panel, and the same number bounds the Slot entry and the Load
  ''' check.
  ''' </summary>
  Private MAXPORT As Short = 8
  ''' <summary>
  ''' Mouse position minus the grid origin (9, 30). PosA is taken at button down; PosB is taken at
  ''' the latest move or release.
  ''' </summary>
  Private PosA As posstruct
  Private PosB As posstruct
  ''' <summary>
  ''' Grid cells of the drag start (A) and of the current or final drag end (B). Both come from
  ''' CInt((pos - 13) / 26), which rounds to the cell that contains the point.
  ''' </summary>
  Private A As posstruct
  Private B As posstruct
  ''' <summary>
  ''' 0-based port whose table is shown and edited. It is the first index into data, project and
  ''' kopfzeile.
  ''' </summary>
  Private aktport As Short = 0
  ''' <summary>
  ''' Source port from the Slot box, stored 0-based. -1 means nothing was entered, so Set uses
  ''' aktport as the source port of each channel.
  ''' </summary>
  Private slotport As Short = -1
  ''' <summary>
  ''' Source channel from the Channel box, minus one. -2 means nothing was entered, so Set keeps
  ''' each channel's own number. -1 comes from an entry of 0, and Set then writes source channel 0
  ''' (off).
  ''' </summary>
  Private slotchannel As Short = -2
  ''' <summary>
  ''' Routing per port and output channel. ReDim gives 13 by 513 entries; ports 0..11 and channels
  ''' 0..511 are used. The channel index is row * 32 + column.
  ''' </summary>
  Private data(,) As Protocol '0...11, 0..511
  ''' <summary>
  ''' Project name per port. It goes into the sent packet and into saved files.
  ''' </summary>
  Private project(12) As String
  ''' <summary>
  ''' Header text per port, "Read from ..." or "Load from ...". Label13 shows it when that port is
  ''' selected.
  ''' </summary>
  Private kopfzeile(12) As String
  Private selcnt As Integer = 0
  ''' <summary>
  ''' Folder of the last saved file, used as the start folder of the next Save dialog. Load keeps
  ''' its folder in Mainform instead.
  ''' </summary>
  Private akt_ofd_pfad As String = ""
  ''' <summary>
  ''' Message bar drawn at (150, 310), 500 by 30 px. While cannotinfo is True, pn_paint draws
  ''' cannotstring on cannotFarbe. The next dyntimer_tick clears the flag and invalidates the blocks
  ''' under the bar.
  ''' </summary>
  Private cannotstring As String = ""
  Private cannotinfo As Boolean = False
  Private cannotFarbe As New SolidBrush(Color.FromArgb(0, 0, 0))
  ''' <summary>
  ''' Set by pn_paint when a paint touches the panel's left or top edge. The next dyntimer_tick then
  ''' repaints all 128 blocks without checking the cache.
  ''' </summary>
  Private leave_monitor As Boolean = False
  ''' <summary>
  ''' Set by Init linear. The next Set clears it and empties the project name of the shown port.
  ''' </summary>
  Private initlinear As Boolean = False
  ''' <summary>
  ''' Latest patch reply seen by OnTimedEvent. It starts with the reply Mainform holds when the view
  ''' is built.
  ''' </summary>
  Dim lsspatchprot As DALDARELPatchReply = Mainform.AktPatchProt
  Dim duennstift_weiss As New Pen(Color.White, 1)
  Dim font_cannotinfo As New System.Drawing.Font("Arial", 10, FontStyle.Bold) ' Font
  Dim font_bold_small As New System.Drawing.Font("Arial", 8, FontStyle.Bold) ' Font
  Dim font_regular_small As New System.Drawing.Font("Arial", 7, FontStyle.Regular) ' Font
  ''' <summary>
  ''' Handshake between the two methods: dyntimer_tick sets it after filling the akt* fields of one
  ''' block, and pn_paint draws that block and clears it.
  ''' </summary>
  Dim channelpaint As Boolean = False
  ''' <summary>
  ''' When True, the next pn_paint that reaches its frame branch draws one yellow rectangle from
  ''' PosA to PosB and clears the flag.
  ''' </summary>
  Dim showrahmen As Boolean = False
  ''' <summary>
  ''' Last drawn state of each of the 128 blocks of four channels, as one packed Long per attribute.
  ''' dyntimer_tick repaints a block only when a freshly packed value differs from its cached one.
  ''' </summary>
  Dim VierKanalPuffer(127) As Long
  Dim VierPortPuffer(127) As Long
  Dim VierSelPuffer(127) As Long
  Dim VierPatchedPuffer(127) As Long
  ''' <summary>
  ''' Values of the four channels of the block being painted. dyntimer_tick writes them (or pn_paint
  ''' from Mainform.channelpos) right before pn_paint draws them.
  ''' </summary>
  Dim aktport1 As Short = 0 : Dim aktport2 As Short = 0 : Dim aktport3 As Short = 0 : Dim aktport4 As Short = 0
  Dim aktchannel1 As Integer = 0 : Dim aktchannel2 As Integer = 0 : Dim aktchannel3 As Integer = 0 : Dim aktchannel4 As Integer = 0
  Dim aktsel1 As Boolean = False : Dim aktsel2 As Boolean = False : Dim aktsel3 As Boolean = False : Dim aktsel4 As Boolean = False
  Dim aktpatched1 As Boolean = False : Dim aktpatched2 As Boolean = False : Dim aktpatched3 As Boolean = False : Dim aktpatched4 As Boolean = False
  ''' <summary>
  ''' Cell fill per channel of a block: dark red when selected, otherwise gray when patched and
  ''' black when not.
  ''' </summary>
  Dim Farbe1 As New SolidBrush(Color.FromArgb(0, 0, 0))
  Dim Farbe2 As New SolidBrush(Color.FromArgb(0, 0, 0))
  Dim Farbe3 As New SolidBrush(Color.FromArgb(0, 0, 0))
  Dim Farbe4 As New SolidBrush(Color.FromArgb(0, 0, 0))
  ''' <summary>
  ''' Squares of 24 px for the four cells of a block, 26 px apart. pn_paint moves them to the clip
  ''' rectangle of each block paint.
  ''' </summary>
  Dim RechteckF1 As New RectangleF(9, 29, 24, 24)
  Dim RechteckF2 As New RectangleF(35, 29, 24, 24)
  Dim RechteckF3 As New RectangleF(61, 29, 24, 24)
  Dim RechteckF4 As New RectangleF(87, 29, 24, 24)
  ''' <summary>
  ''' Invalidation area of one block of four cells, 104 by 26 px. X is 9 + 104 * column and Y is 29
  ''' + 26 * row.
  ''' </summary>
  Dim Rechteck As New Rectangle(9, 29, 104, 26)
  Dim gr As Graphics
  ''' <summary>
  ''' Gray fill for channels whose source is not their own port and number.
  ''' </summary>
  Dim FarbePatched As Color = Color.FromArgb(96, 96, 96) ' gepatchte Channels ab V3.08
  ''' <summary>
  ''' One-shot timer started before the Save dialog opens. Its tick finds dialog windows by title
  ''' and moves them over the panel.
  ''' </summary>
  Public WithEvents ofd_centering As New System.Windows.Forms.Timer
  ''' <summary>
  ''' Port buttons. Tag is the 0-based port and Text the 1-based number. A pink back color marks the
  ''' shown port, and red text marks unsent changes, which the exit button checks.
  ''' </summary>
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents Button2 As System.Windows.Forms.Button
  Friend WithEvents Button3 As System.Windows.Forms.Button
  Friend WithEvents Button4 As System.Windows.Forms.Button
  Friend WithEvents Button5 As System.Windows.Forms.Button
  Friend WithEvents Button6 As System.Windows.Forms.Button
  Friend WithEvents Button7 As System.Windows.Forms.Button
  Friend WithEvents Button8 As System.Windows.Forms.Button
  Friend WithEvents Button9 As System.Windows.Forms.Button
  Friend WithEvents Button10 As System.Windows.Forms.Button
  Friend WithEvents Button11 As System.Windows.Forms.Button
  Friend WithEvents Button12 As System.Windows.Forms.Button
  ''' <summary>
  ''' Copy targets. Tag is the 0-based port; on Set, the shown port's table is copied into every
  ''' checked port.
  ''' </summary>
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
  Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
  ''' <summary>
  ''' Slot and Channel hold the source that Set writes. Project holds the name that Send and Save
  ''' store for the shown port.
  ''' </summary>
  Friend WithEvents TextBox1_Slot As System.Windows.Forms.TextBox
  Friend WithEvents TextBox2_Channel As System.Windows.Forms.TextBox
  Friend WithEvents TextBox3_Project As System.Windows.Forms.TextBox
  Friend WithEvents Button13_Set As System.Windows.Forms.Button
  Friend WithEvents Button14_Send As System.Windows.Forms.Button
  Friend WithEvents Button15_Save As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents Label11 As System.Windows.Forms.Label
  Friend WithEvents Button16_Load As System.Windows.Forms.Button
  Friend WithEvents Label12 As System.Windows.Forms.Label
  Friend WithEvents Label13 As System.Windows.Forms.Label
  Friend WithEvents Label14 As System.Windows.Forms.Label
  ''' <summary>
  ''' Shows the 1-based number of the channel under the mouse, or nothing outside the grid.
  ''' </summary>
  Friend WithEvents Lb_Kreisnummer As System.Windows.Forms.Label
  Friend WithEvents Button17_InitLinear As System.Windows.Forms.Button
  Friend WithEvents Button18_Read As System.Windows.Forms.Button
  '****************************************************************************************
  Public Property Button_Cancel() As Boolean
    Get
      Return _clickedCancel
    End Get
    Set(value As Boolean)
      _clickedCancel = value
    End Set
  End Property

  ''' <summary>
  ''' True while the view is open: from the end of the constructor until exit, or until a cancel is
  ''' carried out.
  ''' </summary>
  Public ReadOnly Property Running() As Boolean
    Get
      Return _running
    End Get
  End Property
  '****************************************************************************************
  Sub New(button As Boolean)
    ' Builds the panel and every control, reads the device OEM from the tree to choose MAXPORT,
    ' wires the handlers, sets an identity routing for every port and shows port 1. The button
    ' argument decides whether the X exit button is visible. Mainform.messagelock is raised by one
    ' here and lowered only in taste_Click.
    pn = New Panel
    components = New System.ComponentModel.Container
    ToolTip1 = New ToolTip(components)
    taste_exit = New Button
    Button1 = New Button
    Button2 = New Button
    Button3 = New Button
    Button4 = New Button
    Button5 = New Button
    Button6 = New Button
    Button7 = New Button
    Button8 = New Button
    Button9 = New Button
    Button10 = New Button
    Button11 = New Button
    Button12 = New Button
    Button13_Set = New Button
    Button14_Send = New Button
    Button15_Save = New Button
    Button16_Load = New Button
    Button17_InitLinear = New Button
    Button18_Read = New Button
    CheckBox1 = New CheckBox
    CheckBox2 = New CheckBox
    CheckBox3 = New CheckBox
    CheckBox4 = New CheckBox
    CheckBox5 = New CheckBox
    CheckBox6 = New CheckBox
    CheckBox7 = New CheckBox
    CheckBox8 = New CheckBox
    CheckBox9 = New CheckBox
    CheckBox10 = New CheckBox
    CheckBox11 = New CheckBox
    CheckBox12 = New CheckBox
    TextBox1_Slot = New TextBox
    TextBox2_Channel = New TextBox
    TextBox3_Project = New TextBox
    Label1 = New Label
    Label2 = New Label
    Label3 = New Label
    Label4 = New Label
    Label5 = New Label
    Label7 = New Label
    Label8 = New Label
    Label9 = New Label
    Label10 = New Label
    Label11 = New Label
    Label12 = New Label
    Label13 = New Label
    Label14 = New Label
    Lb_Kreisnummer = New Label
    Tip = New ToolTip
    ti = New Timer
    ' ti flips tiset every 150 ms and keeps the buttons of changed ports orange (see ti_tick).
    ti.Interval = 150

    '******************************************************************************************
    ti.Enabled = True
    pn.Name = "Rangierung"
    pn.BorderStyle = BorderStyle.Fixed3D
    pn.Height = 646 : pn.Width = 858
    ' Centers the 858 by 646 panel on Mainform, 10 px higher than exact. For a form 1200 px wide,
    ' Left = 600 - 429 = 171.
    pn.Left = CInt(Mainform.Width / 2 - pn.Width / 2)
    pn.Top = CInt(Mainform.Height / 2 - pn.Height / 2 - 10)
    Mainform.Controls.Add(pn)

    ' Ports 0..11 start with empty strings, so the Trim and concatenation calls below never meet
    ' Nothing for them. Element 12 is never filled.
    For extra As Short = 0 To 11
      kopfzeile(extra) = String.Empty
      project(extra) = String.Empty
    Next
    '******************************************************************************************
    pn.BackColor = Color.FromArgb(224, 223, 227)
    pn.Visible = True
    pn.BringToFront()

    ' Refresh timer at 5 ms. Its handler turns it off while running and back on at the end, so
    ' ticks do not overlap during the DoEvents calls inside it.
    dyntimer = New Timer
    dyntimer.Interval = 5
    AddHandler dyntimer.Tick, AddressOf dyntimer_tick
    dyntimer.Start()
    dyntimer.Enabled = True

    dyntimer.Enabled = True
    Try
      ' MAXPORT comes from the OEM in the tag of the first child of the device node: the parent
      ' when a child is selected, otherwise the selected node itself. The two OEM constants
      ' checked give 8 or 12 ports. Any other OEM value keeps the default 8, and a node without
      ' parent or child gives 0. Any exception, such as no selected node, is only logged and
      ' leaves MAXPORT at its value so far.
      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
        Dim oemParent As Object = Mainform.TreeView1.SelectedNode.Parent.Nodes.Item(0).Tag.OEM
        If oemParent = OEM.OemDaldarelMasterGate Then
          ' AMU V2.09
          MAXPORT = 8
        ElseIf oemParent = OEM.OemMasterPortRM Then
          ' AMU V2.09
          MAXPORT = 12
        End If
      ElseIf Mainform.TreeView1.SelectedNode.FirstNode IsNot Nothing Then
        Dim oemNode As Object = Mainform.TreeView1.SelectedNode.Nodes.Item(0).Tag.OEM
        If oemNode = OEM.OemDaldarelMasterGate Then
          MAXPORT = 8
        ElseIf oemNode = OEM.OemMasterPortRM Then
          MAXPORT = 12
        End If
      Else
        MAXPORT = 0
      End If
    Catch nrex As NullReferenceException
      CCoreHelper.DebugPrint("NullReferenceException 0xA0178: " + nrex.ToString)
    Catch ex As Exception
      CCoreHelper.DebugPrint("Exception 0xA0179: " + ex.ToString)
    End Try
    '******************************************************************************************
    pn.Controls.Add(Lb_Kreisnummer)
    pn.Controls.Add(Label14)
    pn.Controls.Add(Label13)
    pn.Controls.Add(Label12)
    pn.Controls.Add(Label11)
    pn.Controls.Add(Label10)
    pn.Controls.Add(Label9)
    pn.Controls.Add(Label8)
    pn.Controls.Add(Label7)
    pn.Controls.Add(Label5)
    pn.Controls.Add(Label4)
    pn.Controls.Add(Label3)
    pn.Controls.Add(Label2)
    pn.Controls.Add(Label1)

    pn.Controls.Add(TextBox3_Project)
    pn.Controls.Add(TextBox2_Channel)
    pn.Controls.Add(TextBox1_Slot)
    ' Checkboxes and port buttons above MAXPORT are created and set up below but never added.
    ' Loops over pn.Controls (CopyPort, ColorPort, Read, the exit check) therefore never see them.
    If MAXPORT > 11 Then pn.Controls.Add(CheckBox12)
    If MAXPORT > 10 Then pn.Controls.Add(CheckBox11)
    If MAXPORT > 9 Then pn.Controls.Add(CheckBox10)
    If MAXPORT > 8 Then pn.Controls.Add(CheckBox9)
    If MAXPORT > 7 Then pn.Controls.Add(CheckBox8)
    If MAXPORT > 6 Then pn.Controls.Add(CheckBox7)
    If MAXPORT > 5 Then pn.Controls.Add(CheckBox6)
    If MAXPORT > 4 Then pn.Controls.Add(CheckBox5)
    If MAXPORT > 3 Then pn.Controls.Add(CheckBox4)
    If MAXPORT > 2 Then pn.Controls.Add(CheckBox3)
    If MAXPORT > 1 Then pn.Controls.Add(CheckBox2)
    If MAXPORT > 0 Then pn.Controls.Add(CheckBox1)

    pn.Controls.Add(Button18_Read)
    pn.Controls.Add(Button17_InitLinear)
    pn.Controls.Add(Button16_Load)
    pn.Controls.Add(Button15_Save)
    pn.Controls.Add(Button14_Send)
    pn.Controls.Add(Button13_Set)

    '*****************************************************************************************************************************
    If MAXPORT > 11 Then pn.Controls.Add(Button12)
    If MAXPORT > 10 Then pn.Controls.Add(Button11)
    If MAXPORT > 9 Then pn.Controls.Add(Button10)
    If MAXPORT > 8 Then pn.Controls.Add(Button9)
    If MAXPORT > 7 Then pn.Controls.Add(Button8)
    If MAXPORT > 6 Then pn.Controls.Add(Button7)
    If MAXPORT > 5 Then pn.Controls.Add(Button6)
    If MAXPORT > 4 Then pn.Controls.Add(Button5)
    If MAXPORT > 3 Then pn.Controls.Add(Button4)
    If MAXPORT > 2 Then pn.Controls.Add(Button3)
    If MAXPORT > 1 Then pn.Controls.Add(Button2)
    If MAXPORT > 0 Then pn.Controls.Add(Button1)
    pn.Controls.Add(taste_exit)

    ' Panel events are wired by hand because pn is created in this constructor. The Handles
    ' clauses further down cover the other controls' events.
    AddHandler jetzt.Tick, AddressOf OnTimedEvent
    AddHandler pn.Paint, AddressOf pn_paint
    AddHandler pn.MouseDown, AddressOf pn_MouseDown
    AddHandler pn.MouseUp, AddressOf pn_MouseUp
    AddHandler pn.MouseMove, AddressOf pn_MouseMove
    AddHandler ti.Tick, AddressOf ti_tick

    '-----------------------------------------------------------------------
    Button1.Location = New System.Drawing.Point(219, 460)
    Button1.Name = "Button1"
    Button1.Size = New System.Drawing.Size(46, 25)
    Button1.TabIndex = 0
    Button1.Text = "1"
    Button1.UseVisualStyleBackColor = True
    Button1.Tag = 0
    '-----------------------------------------------------------------------
    Button2.Location = New System.Drawing.Point(271, 460)
    Button2.Name = "Button2"
    Button2.Size = New System.Drawing.Size(46, 25)
    Button2.TabIndex = 1
    Button2.Text = "2"
    Button2.UseVisualStyleBackColor = True
    Button2.Tag = 1
    '-----------------------------------------------------------------------
    Button3.Location = New System.Drawing.Point(323, 460)
    Button3.Name = "Button3"
    Button3.Size = New System.Drawing.Size(46, 25)
    Button3.TabIndex = 2
    Button3.Text = "3"
    Button3.UseVisualStyleBackColor = True
    Button3.Tag = 2
    '-----------------------------------------------------------------------
    Button4.Location = New System.Drawing.Point(375, 460)
    Button4.Name = "Button4"
    Button4.Size = New System.Drawing.Size(46, 25)
    Button4.TabIndex = 3
    Button4.Text = "4"
    Button4.UseVisualStyleBackColor = True
    Button4.Tag = 3
    '-----------------------------------------------------------------------
    Button5.Location = New System.Drawing.Point(427, 460)
    Button5.Name = "Button5"
    Button5.Size = New System.Drawing.Size(46, 25)
    Button5.TabIndex = 4
    Button5.Text = "5"
    Button5.UseVisualStyleBackColor = True
    Button5.Tag = 4
    '-----------------------------------------------------------------------
    Button6.Location = New System.Drawing.Point(479, 460)
    Button6.Name = "Button6"
    Button6.Size = New System.Drawing.Size(46, 25)
    Button6.TabIndex = 5
    Button6.Text = "6"
    Button6.UseVisualStyleBackColor = True
    Button6.Tag = 5
    '-----------------------------------------------------------------------
    Button7.Location = New System.Drawing.Point(531, 460)
    Button7.Name = "Button7"
    Button7.Size = New System.Drawing.Size(46, 25)
    Button7.TabIndex = 6
    Button7.Text = "7"
    Button7.UseVisualStyleBackColor = True
    Button7.Tag = 6
    '-----------------------------------------------------------------------
    Button8.Location = New System.Drawing.Point(583, 460)
    Button8.Name = "Button8"
    Button8.Size = New System.Drawing.Size(46, 25)
    Button8.TabIndex = 7
    Button8.Text = "8"
    Button8.UseVisualStyleBackColor = True
    Button8.Tag = 7
    '-----------------------------------------------------------------------
    Button9.Location = New System.Drawing.Point(635, 460)
    Button9.Name = "Button9"
    Button9.Size = New System.Drawing.Size(46, 25)
    Button9.TabIndex = 8
    Button9.Text = "9"
    Button9.UseVisualStyleBackColor = True
    Button9.Tag = 8
    '-----------------------------------------------------------------------
    Button10.Location = New System.Drawing.Point(687, 460)
    Button10.Name = "Button10"
    Button10.Size = New System.Drawing.Size(46, 25)
    Button10.TabIndex = 9
    Button10.Text = "10"
    Button10.UseVisualStyleBackColor = True
    Button10.Tag = 9
    '-----------------------------------------------------------------------
    Button11.Location = New System.Drawing.Point(739, 460)
    Button11.Name = "Button11"
    Button11.Size = New System.Drawing.Size(46, 25)
    Button11.TabIndex = 10
    Button11.Text = "11"
    Button11.UseVisualStyleBackColor = True
    Button11.Tag = 10
    '-----------------------------------------------------------------------
    Button12.Location = New System.Drawing.Point(791, 460)
    Button12.Name = "Button12"
    Button12.Size = New System.Drawing.Size(46, 25)
    Button12.TabIndex = 11
    Button12.Text = "12"
    Button12.UseVisualStyleBackColor = True
    Button12.Tag = 11
    '-----------------------------------------------------------------------
    CheckBox1.AutoSize = True
    CheckBox1.Location = New System.Drawing.Point(234, 500)
    CheckBox1.Name = "CheckBox1"
    CheckBox1.Size = New System.Drawing.Size(15, 14)
    CheckBox1.TabIndex = 12
    CheckBox1.UseVisualStyleBackColor = True
    CheckBox1.Tag = 0
    '-----------------------------------------------------------------------
    CheckBox2.AutoSize = True
    CheckBox2.Location = New System.Drawing.Point(283, 500)
    CheckBox2.Name = "CheckBox2"
    CheckBox2.Size = New System.Drawing.Size(15, 14)
    CheckBox2.TabIndex = 13
    CheckBox2.UseVisualStyleBackColor = True
    CheckBox2.Tag = 1
    '-----------------------------------------------------------------------
    CheckBox3.AutoSize = True
    CheckBox3.Location = New System.Drawing.Point(336, 500)
    CheckBox3.Name = "CheckBox3"
    CheckBox3.Size = New System.Drawing.Size(15, 14)
    CheckBox3.TabIndex = 14
    CheckBox3.UseVisualStyleBackColor = True
    CheckBox3.Tag = 2
    '-----------------------------------------------------------------------
    CheckBox4.AutoSize = True
    CheckBox4.Location = New System.Drawing.Point(389, 500)
    CheckBox4.Name = "CheckBox4"
    CheckBox4.Size = New System.Drawing.Size(15, 14)
    CheckBox4.TabIndex = 15
    CheckBox4.UseVisualStyleBackColor = True
    CheckBox4.Tag = 3
    '-----------------------------------------------------------------------
    CheckBox5.AutoSize = True
    CheckBox5.Location = New System.Drawing.Point(441, 500)
    CheckBox5.Name = "CheckBox5"
    CheckBox5.Size = New System.Drawing.Size(15, 14)
    CheckBox5.TabIndex = 16
    CheckBox5.UseVisualStyleBackColor = True
    CheckBox5.Tag = 4
    '-----------------------------------------------------------------------
    CheckBox6.AutoSize = True
    CheckBox6.Location = New System.Drawing.Point(491, 500)
    CheckBox6.Name = "CheckBox6"
    CheckBox6.Size = New System.Drawing.Size(15, 14)
    CheckBox6.TabIndex = 17
    CheckBox6.UseVisualStyleBackColor = True
    CheckBox6.Tag = 5
    '-----------------------------------------------------------------------
    CheckBox7.AutoSize = True
    CheckBox7.Location = New System.Drawing.Point(544, 500)
    CheckBox7.Name = "CheckBox7"
    CheckBox7.Size = New System.Drawing.Size(15, 14)
    CheckBox7.TabIndex = 18
    CheckBox7.UseVisualStyleBackColor = True
    CheckBox7.Tag = 6
    '-----------------------------------------------------------------------
    CheckBox8.AutoSize = True
    CheckBox8.Location = New System.Drawing.Point(597, 500)
    CheckBox8.Name = "CheckBox8"
    CheckBox8.Size = New System.Drawing.Size(15, 14)
    CheckBox8.TabIndex = 19
    CheckBox8.UseVisualStyleBackColor = True
    CheckBox8.Tag = 7
    '-----------------------------------------------------------------------
    CheckBox9.AutoSize = True
    CheckBox9.Location = New System.Drawing.Point(648, 500)
    CheckBox9.Name = "CheckBox9"
    CheckBox9.Size = New System.Drawing.Size(15, 14)
    CheckBox9.TabIndex = 20
    CheckBox9.UseVisualStyleBackColor = True
    CheckBox9.Tag = 8
    '-----------------------------------------------------------------------
    CheckBox10.AutoSize = True
    CheckBox10.Location = New System.Drawing.Point(702, 500)
    CheckBox10.Name = "CheckBox10"
    CheckBox10.Size = New System.Drawing.Size(15, 14)
    CheckBox10.TabIndex = 21
    CheckBox10.UseVisualStyleBackColor = True
    CheckBox10.Tag = 9
    '-----------------------------------------------------------------------
    CheckBox11.AutoSize = True
    CheckBox11.Location = New System.Drawing.Point(752, 500)
    CheckBox11.Name = "CheckBox11"
    CheckBox11.Size = New System.Drawing.Size(15, 14)
    CheckBox11.TabIndex = 22
    CheckBox11.UseVisualStyleBackColor = True
    CheckBox11.Tag = 10
    '-----------------------------------------------------------------------
    CheckBox12.AutoSize = True
    CheckBox12.Location = New System.Drawing.Point(804, 500)
    CheckBox12.Name = "CheckBox12"
    CheckBox12.Size = New System.Drawing.Size(15, 14)
    CheckBox12.TabIndex = 23
    CheckBox12.UseVisualStyleBackColor = True
    CheckBox12.Tag = 11
    '-----------------------------------------------------------------------
    TextBox1_Slot.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    TextBox1_Slot.Location = New System.Drawing.Point(253, 532)
    TextBox1_Slot.Name = "TextBox1_Slot"
    TextBox1_Slot.Size = New System.Drawing.Size(47, 32)
    TextBox1_Slot.TabIndex = 24
    '-----------------------------------------------------------------------
    TextBox2_Channel.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    TextBox2_Channel.Location = New System.Drawing.Point(375, 532)
    TextBox2_Channel.Name = "TextBox2_Channel"
    TextBox2_Channel.Size = New System.Drawing.Size(69, 32)
    TextBox2_Channel.TabIndex = 25

    '-----------------------------------------------------------------------
    TextBox3_Project.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    TextBox3_Project.Location = New System.Drawing.Point(219, 575)
    TextBox3_Project.Name = "TextBox3_Project"
    TextBox3_Project.Size = New System.Drawing.Size(312, 24)
    ' MaxLength 32 matches the 32-byte name field that senden_PatchProg builds.
    TextBox3_Project.MaxLength = 32
    TextBox3_Project.TabIndex = 26
    '-----------------------------------------------------------------------
    Button13_Set.Location = New System.Drawing.Point(156, 607)
    Button13_Set.Name = "Button13_Set"
    Button13_Set.Size = New System.Drawing.Size(60, 30)
    Button13_Set.TabIndex = 27
    '-----------------------------------------------------------------------
    Button13_Set.Tag = 13
    Button13_Set.Text = "Set"
    Button13_Set.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    Button14_Send.Location = New System.Drawing.Point(282, 607)
    Button14_Send.Name = "Button14_Send"
    Button14_Send.Size = New System.Drawing.Size(60, 30)
    Button14_Send.TabIndex = 29
    '-----------------------------------------------------------------------
    Button14_Send.Tag = 14
    Button14_Send.Text = "Send"
    Button14_Send.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    Button15_Save.Location = New System.Drawing.Point(345, 607)
    Button15_Save.Name = "Button15_Save"
    Button15_Save.Size = New System.Drawing.Size(60, 30)
    Button15_Save.TabIndex = 30
    '-----------------------------------------------------------------------
    Button15_Save.Tag = 15
    Button15_Save.Text = "Save"
    Button15_Save.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    Label1.AutoSize = True
    Label1.Location = New System.Drawing.Point(222, 544)
    Label1.Name = "Label1"
    Label1.Size = New System.Drawing.Size(25, 13)
    Label1.Text = "Slot"
    '-----------------------------------------------------------------------
    Label2.AutoSize = True
    Label2.Location = New System.Drawing.Point(323, 544)
    Label2.Name = "Label2"
    Label2.Size = New System.Drawing.Size(46, 13)
    Label2.Text = "Channel"
    '-----------------------------------------------------------------------
    Label3.AutoSize = True
    Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label3.Location = New System.Drawing.Point(75, 464)
    Label3.Name = "Label3"
    Label3.Size = New System.Drawing.Size(126, 17)
    Label3.Text = My.Resources.Strings.Str_Select_Port_View
    '-----------------------------------------------------------------------
    Label4.AutoSize = True
    Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label4.Location = New System.Drawing.Point(32, 500)
    Label4.Name = "Label4"
    Label4.Size = New System.Drawing.Size(169, 17)
    Label4.Text = My.Resources.Strings.Str_Copy_selected_Port_to
    '-----------------------------------------------------------------------
    Label5.AutoSize = True
    Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label5.Location = New System.Drawing.Point(117, 540)
    Label5.Name = "Label5"
    Label5.Size = New System.Drawing.Size(84, 17)
    Label5.Text = My.Resources.Strings.Str_New_Value
    '-----------------------------------------------------------------------
    Label7.AutoSize = True
    Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label7.Location = New System.Drawing.Point(546, 527)
    Label7.Name = "Label7"
    Label7.Size = New System.Drawing.Size(104, 13)
    Label7.Text = My.Resources.Strings.Str_1_Select_a_port_view
    '-----------------------------------------------------------------------
    Label8.AutoSize = True
    Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label8.Location = New System.Drawing.Point(546, 545)
    Label8.Name = "Label8"
    Label8.Size = New System.Drawing.Size(264, 13)
    Label8.Text = My.Resources.Strings.Str_2_select_channels_ranges_by
    '-----------------------------------------------------------------------
    Label9.AutoSize = True
    Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label9.Location = New System.Drawing.Point(546, 580)
    Label9.Name = "Label9"
    Label9.Size = New System.Drawing.Size(238, 13)
    Label9.Text = My.Resources.Strings.Str_3_deselect_channels_ranges_by
    '-----------------------------------------------------------------------
    Label10.AutoSize = True
    Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label10.Location = New System.Drawing.Point(546, 598)
    Label10.Name = "Label10"
    Label10.Size = New System.Drawing.Size(141, 13)
    Label10.Text = My.Resources.Strings.Str_4_set_the_selected_Channels
    '-----------------------------------------------------------------------
    Label11.AutoSize = True
    Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label11.Location = New System.Drawing.Point(546, 615)
    Label11.Name = "Label11"
    Label11.Size = New System.Drawing.Size(107, 13)
    Label11.Text = My.Resources.Strings.Str_5_send_the_patches
    '-----------------------------------------------------------------------
    Tip.AutoPopDelay = 200
    Tip.AutomaticDelay = 100
    Tip.ShowAlways = True
    '-----------------------------------------------------------------------
    Button16_Load.Location = New System.Drawing.Point(408, 607)
    Button16_Load.Name = "Button16"
    Button16_Load.Size = New System.Drawing.Size(60, 30)
    Button16_Load.TabIndex = 31
    Button16_Load.Tag = 16
    Button16_Load.Text = "Load"
    Button16_Load.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    Label12.AutoSize = True
    Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label12.Location = New System.Drawing.Point(546, 563)
    Label12.Name = "Label12"
    Label12.Size = New System.Drawing.Size(86, 13)
    Label12.Text = My.Resources.Strings.Str_mouse_button
    '-----------------------------------------------------------------------
    Label13.AutoSize = True
    Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label13.Location = New System.Drawing.Point(16, 10)
    Label13.Name = "Label13"
    Label13.Size = New System.Drawing.Size(765, 17)
    Label13.Text = String.Empty
    '-----------------------------------------------------------------------
    Label14.AutoSize = True
    Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label14.Location = New System.Drawing.Point(147, 580)
    Label14.Name = "Label14"
    Label14.Size = New System.Drawing.Size(84, 17)
    Label14.Text = My.Resources.Strings.Str_Project
    '-----------------------------------------------------------------------
    Lb_Kreisnummer.AutoSize = True
    Lb_Kreisnummer.Font = New System.Drawing.Font("Microsoft Sans Serif", 32.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Lb_Kreisnummer.Location = New System.Drawing.Point(10, 560)
    Lb_Kreisnummer.Name = "Lb_Kreisnummer"
    Lb_Kreisnummer.Size = New System.Drawing.Size(107, 13)
    Lb_Kreisnummer.Text = ""
    Lb_Kreisnummer.TabStop = False

    Lb_Kreisnummer.TabIndex = 100
    '-----------------------------------------------------------------------
    Button17_InitLinear.Location = New System.Drawing.Point(471, 607)
    Button17_InitLinear.Name = "Button17"
    Button17_InitLinear.Size = New System.Drawing.Size(60, 30)
    Button17_InitLinear.TabIndex = 32
    '-----------------------------------------------------------------------
    Button17_InitLinear.Tag = 17
    Button17_InitLinear.Text = "Init linear"
    Button17_InitLinear.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    Button18_Read.Location = New System.Drawing.Point(219, 607)
    Button18_Read.Name = "Button18"
    Button18_Read.Size = New System.Drawing.Size(60, 30)
    Button18_Read.TabIndex = 28
    '-----------------------------------------------------------------------
    Button18_Read.Tag = 18
    Button18_Read.Text = "Read"
    Button18_Read.UseVisualStyleBackColor = True
    '-----------------------------------------------------------------------
    taste_exit.BackColor = SystemColors.Control
    taste_exit.Cursor = Cursors.Default
    taste_exit.ForeColor = SystemColors.ControlText
    taste_exit.Location = New System.Drawing.Point(820, 1)
    taste_exit.Name = "taste_Exit"
    taste_exit.Font = MS_CODE.MyFont("Microsoft Sans Serif", 8, FontStyle.Bold)
    taste_exit.Text = "X"
    taste_exit.Tag = 99
    taste_exit.RightToLeft = System.Windows.Forms.RightToLeft.No
    taste_exit.Size = New System.Drawing.Size(23, 23)
    taste_exit.TabIndex = 33
    taste_exit.UseVisualStyleBackColor = False
    '-----------------------------------------------------------------------
    If button = True Then
      taste_exit.Visible = True
      taste_exit.BringToFront()
    Else
      taste_exit.Visible = False
    End If
    '-----------------------------------------------------------------------
    ReDim data(12, 512)
    For l As Short = 0 To 11
      For k As Integer = 0 To 511
        data(l, k).SPort = l
        data(l, k).SChannel = k + 1
        data(l, k).Sel = False
        If data(l, k).SPort = l And data(l, k).SChannel = k + 1 Then
          data(l, k).Patched = False
        Else
          data(l, k).Patched = True
        End If
      Next
    Next

    ' Polls every 100 ms for a cancel request; see OnTimedEvent.
    jetzt.Interval = 100
    jetzt.Enabled = True
    _running = True
    ' Raised once per open view. taste_Click lowers it by one on either exit path.
    Mainform.messagelock += 1
    CCoreHelper.DebugPrint("Mainform.messagelockDi29=" + Mainform.messagelock.ToString)
    Menu_Load()
  End Sub
  ''' <summary>
  ''' Cuts the string at its first NUL character, so "Show" followed by NULs becomes "Show". An
  ''' empty string is returned as it is because the loop does not run.
  ''' </summary>
  Private Function RemoveZeros(st As String) As String
    Dim erg As String = st
    For z As Short = 1 To Len(st)
      If Asc(Mid$(erg, z, 1)) = 0 Then
        erg = Left(erg, z - 1)
        Exit For
      End If
    Next
    Return erg
  End Function
  ''' <summary>
  ''' Adds the given number of seconds to the origin built on the next line. 0 returns the origin
  ''' directly, 86400 gives one day later, and negative counts give earlier times.
  ''' </summary>
  Public Shared Function GetDateFromTimestamp(unixTimestamp As Int32) As DateTime
    Dim origin = New DateTime(1970, 1, 1, 0, 0, 0, 0)
    If unixTimestamp = 0 Then Return origin
    Dim timespan As TimeSpan = New TimeSpan(0, 0, unixTimestamp)
    Return origin.Add(timespan)
  End Function

  ''' <summary>
  ''' Shows port 1 when the view opens: aktport becomes 0 and Button1 is marked pink.
  ''' </summary>
  Private Sub Menu_Load()
    Button1.Focus()
    pn.Cursor = Cursors.WaitCursor
    aktport = 0
    Unselect_Panels(Button1)
    pn.Cursor = Cursors.Default
  End Sub
  ''' <summary>
  ''' Stores the drag start cell in A. Only the upper bounds are clamped here; negative values are
  ''' clamped on the next mouse move. Example: a click at (100, 60) gives PosA (91, 30) and A =
  ''' (CInt(78/26), CInt(17/26)) = (3, 1), channel index 35, shown as 36.
  ''' </summary>
  Public Sub pn_MouseDown(sender As Object, e As MouseEventArgs)
    down = True

    Dim xp As Integer = e.X
    Dim yp As Integer = e.Y

    PosA.X = xp - 9
    PosA.Y = yp - 30

    A.X = CInt((PosA.X - 13) / 26d)
    A.Y = CInt((PosA.Y - 13) / 26d)

    If A.X > 31 Then A.X = 31
    If A.Y > 15 Then A.Y = 15
    CCoreHelper.DebugPrint("Select start " + A.X.ToString + "/" + A.Y.ToString)

    CCoreHelper.DebugPrint("From: " & e.X.ToString & " / " & e.Y.ToString & " (" & e.Button.ToString & ")")
  End Sub

  ''' <summary>
  ''' Applies the rectangle between A and the release cell B to the shown port: the left button
  ''' selects and the right button clears. A release beyond column 31 or row 15 leaves the selection
  ''' as the moves left it.
  ''' </summary>
  Public Sub pn_MouseUp(sender As Object, e As MouseEventArgs)
    down = False
    Dim xp As Integer = e.X
    Dim yp As Integer = e.Y
    PosB.X = xp - 9
    PosB.Y = yp - 30
    B.X = CInt((PosB.X - 13) / 26d)
    B.Y = CInt((PosB.Y - 13) / 26d)

    CCoreHelper.DebugPrint("Select stop " + B.X.ToString + "/" + B.Y.ToString)
    CCoreHelper.DebugPrint("  To: " & e.X.ToString & " / " & e.Y.ToString & " (" & e.Button.ToString & ")")
    If B.X > 31 Then Exit Sub
    If B.Y > 15 Then Exit Sub
    For y As Short = 0 To 15
      For x As Short = 0 To 31
        ' The four terms accept any x and y lying between A and B in either order, so dragging up
        ' or left works the same as dragging down and right.
        If (A.X <= x And x <= B.X And A.Y <= y And y <= B.Y) Or
        (B.X <= x And x <= A.X And A.Y <= y And y <= B.Y) Or
        (A.X <= x And x <= B.X And B.Y <= y And y <= A.Y) Or
        (B.X <= x And x <= A.X And B.Y <= y And y <= A.Y) Then
          If e.Button = MouseButtons.Left Then
            data(aktport, y * 32 + x).Sel = True
          ElseIf e.Button = MouseButtons.Right Then
            data(aktport, y * 32 + x).Sel = False
          End If
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' Flips tiset, which gates the hover label. It also gives port buttons with red text an orange
  ''' back color unless they are pink (the shown port). Exceptions are swallowed.
  ''' </summary>
  Public Sub ti_tick(sender As Object, e As EventArgs)
    tiset = Not tiset
    Try
      For Each ctrl As Control In pn.Controls
        If TypeOf (ctrl) Is Button Then
          If Not (ctrl.BackColor.Equals(Color.Pink)) Then
            If ctrl.ForeColor.Equals(Color.Red) Then
              ctrl.BackColor = Color.Orange
            End If
          End If
        End If
      Next
    Catch ex As Exception

    End Try
  End Sub
  Private down As Boolean = False
  Friend WithEvents Tip As ToolTip
  Private tip_ena As Boolean = False
  ''' <summary>
  ''' Last mouse position. MouseMove returns early when the position is unchanged, so repeated
  ''' events do not rerun the selection loops.
  ''' </summary>
  Private lastx As Integer
  Private lasty As Integer
  Private tiset As Boolean = False
  Friend WithEvents ti As Timer
  ''' <summary>
  ''' While a button is held, selects (left) or clears (right) every cell between A and the current
  ''' cell B, after clamping both into 0..31 and 0..15. With no button held the loops run but change
  ''' nothing. It then updates the hovered channel number.
  ''' </summary>
  Public Sub pn_MouseMove(sender As Object, e As MouseEventArgs)
    If e.X = lastx And e.Y = lasty Then Exit Sub
    lastx = e.X
    lasty = e.Y
    Dim xp As Integer = e.X
    Dim yp As Integer = e.Y
    PosB.X = xp - 9
    PosB.Y = yp - 30
    B.X = CInt((PosB.X - 13) / 26d)
    B.Y = CInt((PosB.Y - 13) / 26d)
    If A.X < 0 Then A.X = 0
    If B.X < 0 Then B.X = 0

    If A.Y < 0 Then A.Y = 0
    If B.Y < 0 Then B.Y = 0

    If A.X > 31 Then A.X = 31
    If B.X > 31 Then B.X = 31

    If A.Y > 15 Then A.Y = 15
    If B.Y > 15 Then B.Y = 15

    ' Each branch orders the bounds so both For loops run from the smaller to the larger
    ' coordinate. When coordinates are equal, the first branch that fits is taken.
    If A.Y <= B.Y And A.X <= B.X Then
      For y As Short = CShort(A.Y) To CShort(B.Y)
        For x As Short = CShort(A.X) To CShort(B.X)
          If e.Button = MouseButtons.Left Then
            data(aktport, y * 32 + x).Sel = True
          ElseIf e.Button = MouseButtons.Right Then
            data(aktport, y * 32 + x).Sel = False
          End If
        Next
      Next
    ElseIf A.Y <= B.Y And A.X >= B.X Then
      For y As Short = CShort(A.Y) To CShort(B.Y)
        For x As Short = CShort(B.X) To CShort(A.X)
          If e.Button = MouseButtons.Left Then
            data(aktport, y * 32 + x).Sel = True
          ElseIf e.Button = MouseButtons.Right Then
            data(aktport, y * 32 + x).Sel = False
          End If
        Next
      Next
    ElseIf A.Y >= B.Y And A.X <= B.X Then
      For y As Short = CShort(B.Y) To CShort(A.Y)
        For x As Short = CShort(A.X) To CShort(B.X)
          If e.Button = MouseButtons.Left Then
            data(aktport, y * 32 + x).Sel = True
          ElseIf e.Button = MouseButtons.Right Then
            data(aktport, y * 32 + x).Sel = False
          End If
        Next
      Next
    ElseIf A.Y >= B.Y And A.X >= B.X Then
      For y As Short = CShort(B.Y) To CShort(A.Y)
        For x As Short = CShort(B.X) To CShort(A.X)
          If e.Button = MouseButtons.Left Then
            data(aktport, y * 32 + x).Sel = True
          ElseIf e.Button = MouseButtons.Right Then
            data(aktport, y * 32 + x).Sel = False
          End If
        Next
      Next
    End If
    ' Hovered cell for the number label. Example: the mouse at (100, 60) gives erg 3, erg2 1 and
    ' the label 1 * 32 + 3 + 1 = 36. The label changes only while ti_tick has set tiset to True.
    Dim erg As Integer = CInt(Val((PosB.X - 13) / 26d))
    Dim erg2 As Integer = CInt(Val((PosB.Y - 13) / 26d))

    Select Case True
      Case erg < 0
        Lb_Kreisnummer.Text = String.Empty
      Case erg2 < 0
        Lb_Kreisnummer.Text = String.Empty
      Case erg > 31
        Lb_Kreisnummer.Text = String.Empty
      Case erg2 > 15
        Lb_Kreisnummer.Text = String.Empty
      Case Else
        If tiset = True Then Lb_Kreisnummer.Text = (erg2 * 32 + erg + 1).ToString
    End Select
  End Sub
  ''' <summary>
  ''' Incremental repaint of the grid. For each of the 128 blocks it packs the source channel, port,
  ''' selection and patch flag of the four channels into Longs with weights 16777216, 65536, 256 and
  ''' 1, and compares them with the cache. When any value differs, it updates the cache, copies the
  ''' four channels into the akt* fields, sets channelpaint and invalidates that block. Two further
  ''' passes run on request: one after a message bar and one after a paint at the panel edge.
  ''' </summary>
  Private Sub dyntimer_tick(sender As Object, e As EventArgs)
    ' Turned off while running because DoEvents below can dispatch more timer ticks. It is turned
    ' back on at the end only if dispose has not set dyntimer to Nothing.
    dyntimer.Enabled = False
    Try
      Dim cnt As Short = 0
      Dim buffkan(127) As Long '128 x 4 = 512 
      Dim buffport(127) As Long
      Dim buffsel(127) As Long
      Dim buffpatched(127) As Long
      For i As Short = 0 To 127
        ' cnt walks through channels four at a time. Example: block i = 9 packs channel indexes
        ' 36..39, and its rectangle lies at X = 9 + 104 * 1 = 113, Y = 29 + 26 * 1 = 55.
        buffkan(i) = CLng(data(aktport, cnt).SChannel) * 16777216
        buffport(i) = CLng(data(aktport, cnt).SPort) * 16777216
        buffsel(i) = CLng(data(aktport, cnt).Sel) * 16777216
        buffpatched(i) = CLng(data(aktport, cnt).Patched) * 16777216
        cnt += 1
        buffkan(i) += CLng(data(aktport, cnt).SChannel) * 65536
        buffport(i) += CLng(data(aktport, cnt).SPort) * 65536
        buffsel(i) += CLng(data(aktport, cnt).Sel) * 65536
        buffpatched(i) += CLng(data(aktport, cnt).Patched) * 65536
        cnt += 1
        buffkan(i) += CLng(data(aktport, cnt).SChannel) * 256
        buffport(i) += CLng(data(aktport, cnt).SPort) * 256
        buffsel(i) += CLng(data(aktport, cnt).Sel) * 256
        buffpatched(i) += CLng(data(aktport, cnt).Patched) * 256
        cnt += 1
        buffkan(i) += CLng(data(aktport, cnt).SChannel)
        buffport(i) += CLng(data(aktport, cnt).SPort)
        buffsel(i) += CLng(data(aktport, cnt).Sel)
        buffpatched(i) += CLng(data(aktport, cnt).Patched)
        cnt += 1
        ' Any difference from the cache marks the block as changed; blocks that did not change
        ' cost no paint.
        If VierKanalPuffer(i) <> buffkan(i) Or VierPortPuffer(i) <> buffport(i) Or VierSelPuffer(i) <> buffsel(i) Or VierPatchedPuffer(i) <> buffpatched(i) Then
          VierKanalPuffer(i) = buffkan(i)
          VierPortPuffer(i) = buffport(i)
          VierSelPuffer(i) = buffsel(i)
          VierPatchedPuffer(i) = buffpatched(i)
          aktport1 = data(aktport, cnt - 4).SPort : aktport2 = data(aktport, cnt - 3).SPort
          aktport3 = data(aktport, cnt - 2).SPort : aktport4 = data(aktport, cnt - 1).SPort
          aktchannel1 = data(aktport, cnt - 4).SChannel : aktchannel2 = data(aktport, cnt - 3).SChannel
          aktchannel3 = data(aktport, cnt - 2).SChannel : aktchannel4 = data(aktport, cnt - 1).SChannel
          aktsel1 = data(aktport, cnt - 4).Sel : aktsel2 = data(aktport, cnt - 3).Sel
          aktsel3 = data(aktport, cnt - 2).Sel : aktsel4 = data(aktport, cnt - 1).Sel
          aktpatched1 = data(aktport, cnt - 4).Patched : aktpatched2 = data(aktport, cnt - 3).Patched
          aktpatched3 = data(aktport, cnt - 2).Patched : aktpatched4 = data(aktport, cnt - 1).Patched
          channelpaint = True
          Rechteck.X = 9 + 104 * GetX(i)
          Rechteck.Y = 29 + 26 * GetY(i)
          ' DoEvents right after Invalidate lets pn_paint draw this block while the akt* fields
          ' still hold its channels. The next block overwrites those fields, and a paint covering
          ' two merged blocks would place cells only at the top-left of its clip.
          pn.Invalidate(Rechteck)
          Application.DoEvents()
        End If
      Next

      ' Blocks 81..86 and 89..94 are columns 1..6 of rows 10 and 11, the blocks under the message
      ' bar at (150, 310, 500, 30). Each one whose packed value differs from the cache is
      ' invalidated the same way as above, which paints over the bar.
      If cannotinfo = True Then ' Nachrichtenfeld löschen
        cannotinfo = False
        cnt = 0
        For i As Short = 81 To 86
          buffkan(i) = CLng(data(aktport, cnt).SChannel) * 16777216
          buffport(i) = CLng(data(aktport, cnt).SPort) * 16777216
          buffsel(i) = CLng(data(aktport, cnt).Sel) * 16777216
          buffpatched(i) = CLng(data(aktport, cnt).Patched) * 16777216
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel) * 65536
          buffport(i) += CLng(data(aktport, cnt).SPort) * 65536
          buffsel(i) += CLng(data(aktport, cnt).Sel) * 65536
          buffpatched(i) += CLng(data(aktport, cnt).Patched) * 65536
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel) * 256
          buffport(i) += CLng(data(aktport, cnt).SPort) * 256
          buffsel(i) += CLng(data(aktport, cnt).Sel) * 256
          buffpatched(i) += CLng(data(aktport, cnt).Patched) * 256
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel)
          buffport(i) += CLng(data(aktport, cnt).SPort)
          buffsel(i) += CLng(data(aktport, cnt).Sel)
          buffpatched(i) += CLng(data(aktport, cnt).Patched)
          cnt += 1
          If VierKanalPuffer(i) <> buffkan(i) Or VierPortPuffer(i) <> buffport(i) Or VierSelPuffer(i) <> buffsel(i) Or VierPatchedPuffer(i) <> buffpatched(i) Then
            VierKanalPuffer(i) = buffkan(i)
            VierPortPuffer(i) = buffport(i)
            VierSelPuffer(i) = buffsel(i)
            VierPatchedPuffer(i) = buffpatched(i)
            aktport1 = data(aktport, cnt - 4).SPort : aktport2 = data(aktport, cnt - 3).SPort
            aktport3 = data(aktport, cnt - 2).SPort : aktport4 = data(aktport, cnt - 1).SPort
            aktchannel1 = data(aktport, cnt - 4).SChannel : aktchannel2 = data(aktport, cnt - 3).SChannel
            aktchannel3 = data(aktport, cnt - 2).SChannel : aktchannel4 = data(aktport, cnt - 1).SChannel
            aktsel1 = data(aktport, cnt - 4).Sel : aktsel2 = data(aktport, cnt - 3).Sel
            aktsel3 = data(aktport, cnt - 2).Sel : aktsel4 = data(aktport, cnt - 1).Sel
            aktpatched1 = data(aktport, cnt - 4).Patched : aktpatched2 = data(aktport, cnt - 3).Patched
            aktpatched3 = data(aktport, cnt - 2).Patched : aktpatched4 = data(aktport, cnt - 1).Patched
            channelpaint = True
            Rechteck.X = 9 + 104 * GetX(i)
            Rechteck.Y = 29 + 26 * GetY(i)
            pn.Invalidate(Rechteck)
            Application.DoEvents()
          End If
        Next

        For i As Short = 89 To 94
          buffkan(i) = CLng(data(aktport, cnt).SChannel) * 16777216
          buffport(i) = CLng(data(aktport, cnt).SPort) * 16777216
          buffsel(i) = CLng(data(aktport, cnt).Sel) * 16777216
          buffpatched(i) = CLng(data(aktport, cnt).Patched) * 16777216
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel) * 65536
          buffport(i) += CLng(data(aktport, cnt).SPort) * 65536
          buffsel(i) += CLng(data(aktport, cnt).Sel) * 65536
          buffpatched(i) += CLng(data(aktport, cnt).Patched) * 65536
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel) * 256
          buffport(i) += CLng(data(aktport, cnt).SPort) * 256
          buffsel(i) += CLng(data(aktport, cnt).Sel) * 256
          buffpatched(i) += CLng(data(aktport, cnt).Patched) * 256
          cnt += 1
          buffkan(i) += CLng(data(aktport, cnt).SChannel)
          buffport(i) += CLng(data(aktport, cnt).SPort)
          buffsel(i) += CLng(data(aktport, cnt).Sel)
          buffpatched(i) += CLng(data(aktport, cnt).Patched)
          cnt += 1
          If VierKanalPuffer(i) <> buffkan(i) Or VierPortPuffer(i) <> buffport(i) Or VierSelPuffer(i) <> buffsel(i) Or VierPatchedPuffer(i) <> buffpatched(i) Then
            VierKanalPuffer(i) = buffkan(i)
            VierPortPuffer(i) = buffport(i)
            VierSelPuffer(i) = buffsel(i)
            VierPatchedPuffer(i) = buffpatched(i)
            aktport1 = data(aktport, cnt - 4).SPort : aktport2 = data(aktport, cnt - 3).SPort
            aktport3 = data(aktport, cnt - 2).SPort : aktport4 = data(aktport, cnt - 1).SPort
            aktchannel1 = data(aktport, cnt - 4).SChannel : aktchannel2 = data(aktport, cnt - 3).SChannel
            aktchannel3 = data(aktport, cnt - 2).SChannel : aktchannel4 = data(aktport, cnt - 1).SChannel
            aktsel1 = data(aktport, cnt - 4).Sel : aktsel2 = data(aktport, cnt - 3).Sel
            aktsel3 = data(aktport, cnt - 2).Sel : aktsel4 = data(aktport, cnt - 1).Sel
            aktpatched1 = data(aktport, cnt - 4).Patched : aktpatched2 = data(aktport, cnt - 3).Patched
            aktpatched3 = data(aktport, cnt - 2).Patched : aktpatched4 = data(aktport, cnt - 1).Patched
            channelpaint = True
            Rechteck.X = 9 + 104 * GetX(i)
            Rechteck.Y = 29 + 26 * GetY(i)
            pn.Invalidate(Rechteck)
            Application.DoEvents()
          End If
        Next
      End If

      ' Full redraw after pn_paint saw a paint at the panel edge. Every block is invalidated
      ' without comparing with the cache, and the cache is left as it was.
      If leave_monitor Then
        leave_monitor = False
        '###############################################################################################
        cnt = 0
        For i As Short = 0 To 127
          cnt += 4
          aktport1 = data(aktport, cnt - 4).SPort : aktport2 = data(aktport, cnt - 3).SPort
          aktport3 = data(aktport, cnt - 2).SPort : aktport4 = data(aktport, cnt - 1).SPort
          aktchannel1 = data(aktport, cnt - 4).SChannel : aktchannel2 = data(aktport, cnt - 3).SChannel
          aktchannel3 = data(aktport, cnt - 2).SChannel : aktchannel4 = data(aktport, cnt - 1).SChannel
          aktsel1 = data(aktport, cnt - 4).Sel : aktsel2 = data(aktport, cnt - 3).Sel
          aktsel3 = data(aktport, cnt - 2).Sel : aktsel4 = data(aktport, cnt - 1).Sel
          aktpatched1 = data(aktport, cnt - 4).Patched : aktpatched2 = data(aktport, cnt - 3).Patched
          aktpatched3 = data(aktport, cnt - 2).Patched : aktpatched4 = data(aktport, cnt - 1).Patched
          channelpaint = True
          Rechteck.X = 9 + 104 * GetX(i)
          Rechteck.Y = 29 + 26 * GetY(i)
          pn.Invalidate(Rechteck)
          Application.DoEvents()
        Next
        '###############################################################################################
      End If
    Catch nrex As NullReferenceException
      CCoreHelper.DebugPrint("NullReferenceException 0xA017A: " + nrex.ToString)
    Catch ex As Exception
      CCoreHelper.DebugPrint("Exception 0xA017B: " + ex.ToString)
    End Try
    If dyntimer IsNot Nothing Then dyntimer.Enabled = True
  End Sub

  ''' <summary>
  ''' Block column, equal to value mod 8 for value ≥ 0. It subtracts 8 until the result is negative,
  ''' then adds 8 back: 10 gives 2, then -6, then 2.
  ''' </summary>
  Private Function GetX(value As Integer) As Short
    Dim ret As Short = 0
    Dim myval As Integer = value
    Do
      myval = myval - 8
      If myval < 0 Then
        ret = CShort(myval)
        Exit Do
      End If
    Loop
    ret += 8
    Return ret
  End Function
  ''' <summary>
  ''' Block row, equal to how many times 8 can be taken from value (value \ 8 for value ≥ 0). 10
  ''' gives 1 and 7 gives 0.
  ''' </summary>
  Private Function GetY(value As Integer) As Short
    Dim ret As Short = 0
    Dim myval As Integer = value - 8
    Do While (myval >= 0)
      myval = myval - 8
      ret += 1
    Loop
    Return ret
  End Function

  '****************************************************************************************
  Public Sub pn_paint(sender As Object, e As PaintEventArgs)
    ' Paint events whose clip starts at X = 0 or Y = 0, such as full-panel repaints, draw nothing
    ' here; they set leave_monitor so dyntimer_tick redraws all blocks. The grid is painted only
    ' through block invalidations, whose rectangles start at X ≥ 9 and Y ≥ 29.
    If e.ClipRectangle.X = 0 Then leave_monitor = True : Exit Sub
    If e.ClipRectangle.Y = 0 Then leave_monitor = True : Exit Sub
    ' The block branches place cells and texts relative to the clip rectangle's top-left. They
    ' therefore depend on the clip being exactly one invalidated block.
    gr = e.Graphics
    gr.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed
    gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
    gr.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighSpeed
    gr.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
    gr.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low

    ' Block paint requested by dyntimer_tick through channelpaint.
    If channelpaint = True Then ' Ca= 1-2 ms
      channelpaint = False
      ' Selected channels are dark red. In the lines below, Else binds to the inner single-line
      ' If, so a selected channel keeps its dark red, and an unselected one becomes gray when
      ' patched and black when not.
      If aktsel1 = True Then Farbe1.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel2 = True Then Farbe2.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel3 = True Then Farbe3.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel4 = True Then Farbe4.Color = Color.DarkRed ' ausgewählte Kanäle 

      If aktsel1 = False Then If aktpatched1 = True Then Farbe1.Color = FarbePatched Else Farbe1.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel2 = False Then If aktpatched2 = True Then Farbe2.Color = FarbePatched Else Farbe2.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel3 = False Then If aktpatched3 = True Then Farbe3.Color = FarbePatched Else Farbe3.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel4 = False Then If aktpatched4 = True Then Farbe4.Color = FarbePatched Else Farbe4.Color = Color.Black ' gepatchte Kanäle  96,96,96

      ' The four cells are placed at the clip's top-left plus 0, 26, 52 and 78 px.
      RechteckF1.X = e.ClipRectangle.X
      RechteckF2.X = e.ClipRectangle.X + 26
      RechteckF3.X = e.ClipRectangle.X + 52
      RechteckF4.X = e.ClipRectangle.X + 78
      RechteckF1.Y = e.ClipRectangle.Y
      RechteckF2.Y = e.ClipRectangle.Y
      RechteckF3.Y = e.ClipRectangle.Y
      RechteckF4.Y = e.ClipRectangle.Y
      gr.FillRectangle(Farbe1, RechteckF1)
      gr.FillRectangle(Farbe2, RechteckF2)
      gr.FillRectangle(Farbe3, RechteckF3)
      gr.FillRectangle(Farbe4, RechteckF4)

      ' Each cell shows its source port 1-based in pink at offset (8, 12), and its source channel
      ' in white at (1, 2), or "---" for channel 0.
      gr.DrawString((aktport1 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 8, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport2 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 34, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport3 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 60, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport4 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 86, e.ClipRectangle.Y + 12)
      If aktchannel1 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 1, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel1).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 1, e.ClipRectangle.Y + 2)
      End If
      If aktchannel2 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 27, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel2).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 27, e.ClipRectangle.Y + 2)
      End If
      If aktchannel3 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 53, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel3).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 53, e.ClipRectangle.Y + 2)
      End If
      If aktchannel4 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 79, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel4).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 79, e.ClipRectangle.Y + 2)
      End If

    ElseIf Mainform.channelpaint = True Then
      Mainform.channelpaint = False
      Dim kn As Integer = Mainform.channelpos.y * 32 + Mainform.channelpos.x * 4
      aktchannel1 = data(aktport, kn).SChannel : aktchannel2 = data(aktport, kn + 1).SChannel
      aktchannel3 = data(aktport, kn + 2).SChannel : aktchannel4 = data(aktport, kn + 3).SChannel

      aktport1 = data(aktport, kn).SPort : aktport2 = data(aktport, kn + 1).SPort
      aktport3 = data(aktport, kn + 2).SPort : aktport4 = data(aktport, kn + 3).SPort

      aktsel1 = data(aktport, kn).Sel : aktsel2 = data(aktport, kn + 1).Sel
      aktsel3 = data(aktport, kn + 2).Sel : aktsel4 = data(aktport, kn + 3).Sel

      aktpatched1 = data(aktport, kn).Patched : aktpatched2 = data(aktport, kn + 1).Patched
      aktpatched3 = data(aktport, kn + 2).Patched : aktpatched4 = data(aktport, kn + 3).Patched

      If aktsel1 = True Then Farbe1.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel2 = True Then Farbe2.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel3 = True Then Farbe3.Color = Color.DarkRed ' ausgewählte Kanäle 
      If aktsel4 = True Then Farbe4.Color = Color.DarkRed ' ausgewählte Kanäle 

      If aktsel1 = False Then If aktpatched1 = True Then Farbe1.Color = FarbePatched Else Farbe1.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel2 = False Then If aktpatched2 = True Then Farbe2.Color = FarbePatched Else Farbe2.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel3 = False Then If aktpatched3 = True Then Farbe3.Color = FarbePatched Else Farbe3.Color = Color.Black ' gepatchte Kanäle  96,96,96
      If aktsel4 = False Then If aktpatched4 = True Then Farbe4.Color = FarbePatched Else Farbe4.Color = Color.Black ' gepatchte Kanäle  96,96,96

      RechteckF1.X = e.ClipRectangle.X
      RechteckF2.X = e.ClipRectangle.X + 26
      RechteckF3.X = e.ClipRectangle.X + 52
      RechteckF4.X = e.ClipRectangle.X + 78
      RechteckF1.Y = e.ClipRectangle.Y
      RechteckF2.Y = e.ClipRectangle.Y
      RechteckF3.Y = e.ClipRectangle.Y
      RechteckF4.Y = e.ClipRectangle.Y
      gr.FillRectangle(Farbe1, RechteckF1)
      gr.FillRectangle(Farbe2, RechteckF2)
      gr.FillRectangle(Farbe3, RechteckF3)
      gr.FillRectangle(Farbe4, RechteckF4)

      gr.DrawString((aktport1 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 8, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport2 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 34, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport3 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 60, e.ClipRectangle.Y + 12)
      gr.DrawString((aktport4 + 1).ToString, font_bold_small, Brushes.Pink, e.ClipRectangle.X + 86, e.ClipRectangle.Y + 12)
      If aktchannel1 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 1, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel1).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 1, e.ClipRectangle.Y + 2)
      End If
      If aktchannel2 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 27, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel2).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 27, e.ClipRectangle.Y + 2)
      End If
      If aktchannel3 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 53, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel3).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 53, e.ClipRectangle.Y + 2)
      End If
      If aktchannel4 = 0 Then
        gr.DrawString("---", font_regular_small, Brushes.White, e.ClipRectangle.X + 79, e.ClipRectangle.Y + 2)
      Else
        gr.DrawString((aktchannel4).ToString, font_regular_small, Brushes.White, e.ClipRectangle.X + 79, e.ClipRectangle.Y + 2)
      End If
    Else
      ' Message bar: fills 500 by 30 px at the clip origin with cannotFarbe and draws
      ' cannotstring, then waits two seconds on the UI thread before returning. dyntimer_tick
      ' repaints the blocks under the bar afterwards.
      If cannotinfo = True Then
        gr.FillRectangle(cannotFarbe, New RectangleF(e.ClipRectangle.X, e.ClipRectangle.Y, 500, 30))
        gr.DrawString(cannotstring, font_cannotinfo, Brushes.Black, e.ClipRectangle.X + 68, e.ClipRectangle.Y + 8)
        Threading.Thread.Sleep(2000)
      Else
        ' One-shot yellow frame around the drag area, from PosA to PosB in panel coordinates.
        If showrahmen = True Then
          showrahmen = False
          gr.DrawRectangle(Pens.Yellow, New Rectangle(PosA.X + 9, PosA.Y + 30, PosB.X - PosA.X, PosB.Y - PosA.Y))
        Else

          If e.ClipRectangle.X = 0 And e.ClipRectangle.Y = 0 Then
            tip_ena = True
            Exit Sub
          ElseIf e.ClipRectangle.X <> 0 And e.ClipRectangle.Y <> 0 Then
            tip_ena = True
            Exit Sub
          Else
            leave_monitor = True
          End If
        End If
      End If
    End If
    tip_ena = True
  End Sub
  '****************************************************************************************
  Public Sub Dispose() Implements System.IDisposable.Dispose

    ' Public IDisposable entry. The call goes to the Boolean overload below, because VB names
    ' ignore case.
    dispose(True)
    GC.SuppressFinalize(Me)

  End Sub
  '****************************************************************************************
  Protected Overridable Sub dispose(ByVal disposing As Boolean)
    ' Stops and unhooks the timers and disposes ti. It then disposes the children of any Mainform
    ' control named About, in ten passes over Mainform.Controls. Data is dropped only after the
    ' timers are unhooked, since their handlers index it. dyntimer becomes Nothing here, which is
    ' why dyntimer_tick checks it before turning itself back on.
    If disposing Then
      If jetzt IsNot Nothing Then
        jetzt.Enabled = False
        RemoveHandler jetzt.Tick, AddressOf OnTimedEvent
      End If
      RemoveHandler dyntimer.Tick, AddressOf dyntimer_tick
      ti.Enabled = False
      RemoveHandler ti.Tick, AddressOf ti_tick
      ti.Dispose()
      For i As Short = 1 To 10
        For Each ctrl As Control In Mainform.Controls
          If ctrl.Name.Equals("About") Then
            For Each ctr1 As Control In ctrl.Controls
              ctr1.Dispose()
            Next
          End If
        Next
      Next
      data = Nothing
      aktport = 0
      dyntimer.Dispose() : dyntimer = Nothing
      pn.Dispose() : pn = Nothing
      If jetzt IsNot Nothing Then
        jetzt.Dispose()
        jetzt = Nothing
      End If
    End If
  End Sub
  '****************************************************************************************
  Private Sub taste_Click(eventSender As Object, eventArgs As EventArgs) Handles taste_exit.Click

    ' Closes the view. A port button with red text means that port has unsent or unsaved changes,
    ' and closing then needs confirmation. Both paths lower Mainform.messagelock, hide the panel,
    ' clear Running and dispose.
    Dim OK As Boolean = True
    For Each ctrl As Control In pn.Controls
      If TypeOf (ctrl) Is Button Then
        If ctrl.ForeColor.Equals(Color.Red) Then
          OK = False
          Exit For
        End If
      End If
    Next
    If OK = False Then
      ' Only an explicit Yes closes the view. Any other answer leaves it open with messagelock
      ' unchanged.
      If MsgBox(My.Resources.Strings.Str_Daten_nicht_gesichert_Beenden_Fragezeichen, MsgBoxStyle.Critical + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
        Exit Sub
      Else
        Mainform.messagelock -= 1
        CCoreHelper.DebugPrint("Mainform.messagelockDi217a=" + Mainform.messagelock.ToString)
        pn.Visible = False
        _running = False
        dispose(True)
      End If
    Else
      Mainform.messagelock -= 1
      CCoreHelper.DebugPrint("Mainform.messagelockDi217a0=" + Mainform.messagelock.ToString)
      pn.Visible = False
      _running = False
      dispose(True)
    End If

  End Sub
  '****************************************************************************************
  Private Function GetPatchReply(slot As Short) As String
    ' Einlesen des Gerätes
    Dim ret As String
    ' Reads the patch table of port slot from the device and loads it into data(slot, ...). The
    ' device address comes from the first child node's reply; the name and the local address come
    ' from the device node. It polls with DoEvents until Mainform.AktPatchProt is filled or
    ' CCoreHelper.MyTimer passes start + 1, with one retry. On failure it shows the message bar
    ' and returns Nothing; on success it returns the address and the name.
    Dim ret_ip As String
    Dim my_ip As Net.IPAddress
    If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
      ret_ip = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes.Item(0).Tag, DALDARELReply).IP.ToString
      ret = CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Shortname.ToString
      my_ip = CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
    Else
      ret_ip = CType(Mainform.TreeView1.SelectedNode.Nodes.Item(0).Tag, DALDARELReply).IP.ToString
      ret = CType(Mainform.TreeView1.SelectedNode.Tag, ArtReply).Shortname.ToString
      my_ip = CType(Mainform.TreeView1.SelectedNode.Tag, ArtReply).LocalIP
    End If

    ' Cleared first so that the wait loops below accept only a reply to this request.
    Mainform.AktPatchProt = Nothing
    ' ----------------------------------------------------------------------------------------------------------
    ' first try to read back the patch information to make sure that the patch has been set correctly
    Mainform.Run_PatchRead(ret_ip, slot, my_ip)
    Dim ProtTimeout As Long = CCoreHelper.MyTimer

    Do
      Application.DoEvents()
      If Mainform.AktPatchProt IsNot Nothing Then Exit Do
      If CCoreHelper.MyTimer > ProtTimeout + 1 Then Exit Do
    Loop
    ' Second and last attempt, with a fresh timeout.
    If Mainform.AktPatchProt Is Nothing Then
      Mainform.Run_PatchRead(ret_ip, slot, my_ip)
      ProtTimeout = CCoreHelper.MyTimer
      Do
        Application.DoEvents()
        If Mainform.AktPatchProt IsNot Nothing Then Exit Do
        If CCoreHelper.MyTimer > ProtTimeout + 1 Then Exit Do
      Loop
    End If
    If Mainform.AktPatchProt Is Nothing Then
      ' error reading patch information back, maybe not correctly programmed
      cannotinfo = True
      cannotstring = "Cannot read patch informations from the selected device"
      cannotFarbe.Color = Color.Pink
      pn.Invalidate(New Rectangle(150, 310, 500, 30))
      Return Nothing
    End If
    ' The project name loses everything from its first NUL character on, and is trimmed.
    project(slot) = RemoveZeros(Mainform.AktPatchProt.ProjectName).Trim
    TextBox3_Project.Text = project(slot)
    For t1 As Integer = 0 To 511
      data(slot, t1).SChannel = Mainform.AktPatchProt.Entry(t1).Src_Position
      data(slot, t1).SPort = Mainform.AktPatchProt.Entry(t1).Src_Buffer
      data(slot, t1).Sel = False
      Dim ch As Short = data(slot, t1).SPort
      Dim pt As Integer = data(slot, t1).SChannel
      ' A channel is patched when its source is not its own port and number. Example: in slot 3,
      ' index 9 with source port 3 and channel 10 is not patched, but source channel 11 would be.
      If data(slot, t1).SPort = slot And data(slot, t1).SChannel = t1 + 1 Then
        data(slot, t1).Patched = False
      Else
        data(slot, t1).Patched = True
      End If
    Next

    Return CCoreHelper.prepare_to_parse(ret_ip) + "  " + ret
  End Function
  '****************************************************************************************
  Public Sub OnTimedEvent(source As Object, e As EventArgs)
    ' Runs every 100 ms. Once Mainform holds no patch reply, the timer stops itself. While a reply
    ' is held, a cancel request hides the panel, disposes this timer and clears Running, so a
    ' cancel is acted on only in that state.
    lsspatchprot = Mainform.AktPatchProt
    If lsspatchprot Is Nothing Then
      jetzt.Enabled = False
    Else
      If _clickedCancel Then
        pn.Visible = False
        jetzt.Dispose()
        jetzt = Nothing
        _running = False
      End If
    End If
  End Sub
  '****************************************************************************************
  Private Sub ofd_centering_Tick(sender As Object, e As EventArgs) Handles ofd_centering.Tick
    ' https://support.microsoft.com/en-us/kb/307681
    Dim CallBack As WIN32AP2.EnumWindowsProc = New WIN32AP2.EnumWindowsProc(AddressOf EnumTitleDescription)
    ' Runs once: after enumerating the top-level windows it disposes its own timer.
    WIN32AP2.EnumWindows(CallBack, IntPtr.Zero)
    ofd_centering.Dispose()
    CallBack = Nothing
  End Sub
  '****************************************************************************************
  ' https://support.microsoft.com/en-us/kb/307681
  Private Function EnumTitleDescription(hWnd As IntPtr, lParam As IntPtr) As Integer
    ' EnumWindows callback. A visible window titled "Open File" or "Error" is moved over the panel
    ' at 500 by 400 px; the two help dialog titles get 750 by 400 px. Returning 1 keeps the
    ' enumeration going through all windows.
    If WIN32AP2.IsWindowVisible(hWnd) Then
      Dim titleLength As Integer = WIN32AP2.GetWindowTextLength(hWnd)
      Dim title As New System.Text.StringBuilder(titleLength + 1)
      Dim titleResult As Integer = WIN32AP2.GetWindowText(hWnd, title, title.Capacity)

      If titleResult > 0 Then
        If (title.ToString = "Open File") Or (title.ToString = "Error") Then
          ' Example with the 858 by 646 panel: the offsets are (858 - 566) / 2 = 146 and CInt(225
          ' / 2) = 112, since CInt rounds 112.5 to the even 112.
          Dim lngLeft As Integer = pn.Left + CInt((pn.Width - 566) / 2d)
          Dim lngTop As Integer = pn.Top + CInt((pn.Height - 421) / 2d)
          Call WIN32AP2.SetWindowPos(hWnd,
                                     0,
                                     lngLeft, lngTop, 500, 400, 4)
        End If
        If (title.ToString = "Help Dialog") Or (title.ToString = "Help Dialog default") Then
          ' Example with the 858 by 646 panel: the offsets are (858 - 750) / 2 = 54 and (646 -
          ' 400) / 2 = 123.
          Dim lngLeft As Integer = pn.Left + CInt((pn.Width - 750) / 2d)
          Dim lngTop As Integer = pn.Top + CInt((pn.Height - 400) / 2d)

          Call WIN32AP2.SetWindowPos(hWnd,
                                     0,
                                     lngLeft, lngTop, 750, 400, 4)
        End If
      End If

      titleResult = 0
      title = Nothing
      titleLength = 0
    End If
    Return 1
  End Function

  '****************************************************************************************
  Private Sub Unselect_Panels(bt As Button)
    ' Resets the entry boxes and the copy checkboxes. Given a button, it turns every port button
    ' gray and that one pink (the shown port), and keeps each port's selection. Given Nothing, it
    ' clears the selection of the shown port instead. Clearing Slot and Channel raises their
    ' handlers with empty text, which leaves slotport and slotchannel unchanged.
    selcnt = 0
    TextBox1_Slot.Text = String.Empty
    TextBox2_Channel.Text = String.Empty
    TextBox3_Project.Text = String.Empty

    If bt IsNot Nothing Then
      Button1.BackColor = Color.Gray : Button1.UseVisualStyleBackColor = True
      Button2.BackColor = Color.Gray : Button2.UseVisualStyleBackColor = True
      Button3.BackColor = Color.Gray : Button3.UseVisualStyleBackColor = True
      Button4.BackColor = Color.Gray : Button4.UseVisualStyleBackColor = True
      Button5.BackColor = Color.Gray : Button5.UseVisualStyleBackColor = True
      Button6.BackColor = Color.Gray : Button6.UseVisualStyleBackColor = True
      Button7.BackColor = Color.Gray : Button7.UseVisualStyleBackColor = True
      Button8.BackColor = Color.Gray : Button8.UseVisualStyleBackColor = True
      Button9.BackColor = Color.Gray : Button9.UseVisualStyleBackColor = True
      Button10.BackColor = Color.Gray : Button10.UseVisualStyleBackColor = True
      Button11.BackColor = Color.Gray : Button11.UseVisualStyleBackColor = True
      Button12.BackColor = Color.Gray : Button12.UseVisualStyleBackColor = True
      bt.BackColor = Color.Pink
    Else
      For i As Integer = 0 To 511
        data(aktport, i).Sel = False
      Next
    End If
    CheckBox1.Checked = False
    CheckBox2.Checked = False
    CheckBox3.Checked = False
    CheckBox4.Checked = False
    CheckBox5.Checked = False
    CheckBox6.Checked = False
    CheckBox7.Checked = False
    CheckBox8.Checked = False
    CheckBox9.Checked = False
    CheckBox10.Checked = False
    CheckBox11.Checked = False
    CheckBox12.Checked = False
  End Sub

  ''' <summary>
  ''' Shows port 1; the twelve port click handlers differ only in index and button. Setting the
  ''' project box raises TextBox3_Project_TextChanged, which marks the port as changed when the name
  ''' is not empty.
  ''' </summary>
  Private Sub Button1_Click(sender As Object, eventArgs As EventArgs) Handles Button1.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 0
    Unselect_Panels(Button1)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button2_Click(sender As Object, eventArgs As EventArgs) Handles Button2.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 1
    Unselect_Panels(Button2)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button3_Click(sender As Object, eventArgs As EventArgs) Handles Button3.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 2
    Unselect_Panels(Button3)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button4_Click(sender As Object, eventArgs As EventArgs) Handles Button4.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 3
    Unselect_Panels(Button4)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button5_Click(sender As Object, eventArgs As EventArgs) Handles Button5.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 4
    Unselect_Panels(Button5)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button6_Click(sender As Object, eventArgs As EventArgs) Handles Button6.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 5
    Unselect_Panels(Button6)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button7_Click(sender As Object, eventArgs As EventArgs) Handles Button7.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 6
    Unselect_Panels(Button7)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button8_Click(sender As Object, eventArgs As EventArgs) Handles Button8.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 7
    Unselect_Panels(Button8)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button9_Click(sender As Object, eventArgs As EventArgs) Handles Button9.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 8
    Unselect_Panels(Button9)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button10_Click(sender As Object, eventArgs As EventArgs) Handles Button10.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 9
    Unselect_Panels(Button10)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button11_Click(sender As Object, eventArgs As EventArgs) Handles Button11.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 10
    Unselect_Panels(Button11)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub
  Private Sub Button12_Click(sender As Object, eventArgs As EventArgs) Handles Button12.Click
    pn.Cursor = Cursors.WaitCursor
    aktport = 11
    Unselect_Panels(Button12)
    Label13.Text = kopfzeile(aktport)
    TextBox3_Project.Text = project(aktport).Trim
    pn.Cursor = Cursors.Default
  End Sub


  ''' <summary>
  ''' Ports are entered 1-based and stored 0-based in slotport. Out-of-range input is replaced by
  ''' the nearest limit (1 or MAXPORT), which raises this handler again. Clearing the box does
  ''' not reset slotport, because empty text is ignored.
  ''' </summary>
  Private Sub TextBox1_Slot_TextChanged(sender As Object, eventArgs As EventArgs) Handles TextBox1_Slot.TextChanged
    ' Example with MAXPORT 12: typing "13" shows the message and sets the text to "12". The nested
    ' handler call stores 11, and this call then stores 11 again.
    If TextBox1_Slot.Text.Length > 0 Then
      If Val(TextBox1_Slot.Text) < 1 Then
        MsgBox("Port Value out of range!  " + vbCrLf + "Must be between 1 .. " + MAXPORT.ToString, MsgBoxStyle.Critical, "Error")
        TextBox1_Slot.Text = "1"
      ElseIf Val(TextBox1_Slot.Text) > MAXPORT Then
        MsgBox("Port Value out of range!  " + vbCrLf + "Must be between 1 .. " + MAXPORT.ToString, MsgBoxStyle.Critical, "Error")
        TextBox1_Slot.Text = MAXPORT.ToString
      End If
      If TextBox1_Slot.Text.Length > 0 Then
        slotport = CShort(Val(TextBox1_Slot.Text) - 1)
      Else
        slotport = -1
      End If
    End If
  End Sub

  ''' <summary>
  ''' Accepts 0 (off) to 512 and stores the entry minus one. "0" gives -1, which Set writes as
  ''' source channel 0, and "5" gives 4, which Set writes as 5. Negative entries become "1" and
  ''' entries above 512 become "512", each raising this handler again. Non-numeric text counts as 0
  ''' through Val, and empty text leaves slotchannel unchanged.
  ''' </summary>
  Private Sub TextBox2_Channel_TextChanged(sender As Object, eventArgs As EventArgs) Handles TextBox2_Channel.TextChanged
    If TextBox2_Channel.Text.Length > 0 Then
      If Val(TextBox2_Channel.Text) < 0 Then
        MsgBox("Channel Value out of range! " + vbCrLf + "Must be 0 (off) or between 1 .. 512", MsgBoxStyle.Critical, "Error")
        TextBox2_Channel.Text = "1"
      ElseIf Val(TextBox2_Channel.Text) > 512 Then
        MsgBox("Channel Value out of range! " + vbCrLf + "Must be 0 (off) or between 1 .. 512", MsgBoxStyle.Critical, "Error")
        TextBox2_Channel.Text = "512"
      End If
      If TextBox2_Channel.Text.Length > 0 Then
        slotchannel = CShort(Val(TextBox2_Channel.Text) - 1)
      Else
        slotchannel = -1
      End If
    End If
  End Sub

  ''' <summary>
  ''' Marks every port button whose Tag equals that of a checked checkbox as changed: orange unless
  ''' pink, with red bold text. It returns True when at least one such pair exists. Exceptions are
  ''' swallowed, and whatever was found up to that point is returned.
  ''' </summary>
  Public Function CopyPort() As Boolean
    Dim ac As Boolean = False
    Try
      For Each ctrl As Control In pn.Controls
        If TypeOf (ctrl) Is CheckBox Then
          If CType(ctrl, CheckBox).Checked = True Then
            For Each ctr2 As Control In pn.Controls
              If TypeOf (ctr2) Is Button Then
                If (Val(ctr2.Tag) = Val(ctrl.Tag)) Then
                  If Not (ctr2.BackColor = Color.Pink) Then ctr2.BackColor = Color.Orange
                  ctr2.ForeColor = Color.Red
                  ctr2.Font = New Font(ctr2.Font.Name, ctr2.Font.Size, FontStyle.Bold)
                  ac = True
                End If
              End If
            Next
          End If
        End If
      Next
    Catch ex As Exception

    End Try
    Return ac
  End Function
  ''' <summary>
  ''' Marks the button of port akt_port as changed: red bold text, and an orange back color unless
  ''' it is the pink shown port. Red text is what the exit check and ti_tick look for.
  ''' </summary>
  Private Sub ColorPort(akt_port As Short)
    For Each lb As Control In pn.Controls
      If TypeOf (lb) Is Button Then
        If (CShort(lb.Tag) = akt_port) Then
          lb.ForeColor = Color.Red
          If Not (lb.BackColor = Color.Pink) Then lb.BackColor = Color.Orange
          lb.Font = New Font(lb.Font.Name, lb.Font.Size, FontStyle.Bold)
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Writes the entered source into every selected channel of the shown port. It then copies the
  ''' whole port, selection flags included, plus its project and header, to every checked port.
  ''' Without checked ports only the shown port is marked; with them, the targets are marked before
  ''' the overwrite question. At the end the entries go back to "none" (-1, -2) and the shown port's
  ''' selection is cleared, while copied flags stay in the targets.
  ''' </summary>
  Private Sub Button13_Set_Click(sender As Object, eventArgs As EventArgs) Handles Button13_Set.Click
    ' in local databuffer kopieren
    If CopyPort() = False Then
      ColorPort(aktport)
    Else
      If MsgBox(My.Resources.Strings.Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
    End If
    '###################################################################################################
    For t As Integer = 0 To 511
      If data(aktport, t).Sel = True Then
        ' Example: aktport 2, index 9, Slot empty, Channel "5" gives SPort 2, SChannel 5 and
        ' Patched True, since 5 ≠ 10. CInt turns the Boolean Or into -1 or 0, which assigns back
        ' as True or False.
        data(aktport, t).SPort = If(slotport > -1, slotport, aktport)
        data(aktport, t).SChannel = If(slotchannel > -2, slotchannel + 1, t + 1)
        data(aktport, t).Patched = CInt((data(aktport, t).SPort <> aktport) Or (data(aktport, t).SChannel <> t + 1))
      End If
    Next
    ' After Init linear, the first Set empties the project name of the shown port, and the copy
    ' below passes that empty name on.
    If initlinear = True Then
      initlinear = False
      project(aktport) = String.Empty
    End If
    For Each rfc As Control In pn.Controls
      If TypeOf (rfc) Is CheckBox Then
        If (CType(rfc, CheckBox).Checked = True) Then
          For kan As Integer = 0 To 511
            ' The checkbox Tag is the target port index, so the shown port's 512 entries overwrite
            ' that port in full.
            data(CInt(Val(CType(rfc, CheckBox).Tag)), kan) = data(aktport, kan)
          Next
          project(CInt(Val(CType(rfc, CheckBox).Tag))) = project(aktport)
          kopfzeile(CInt(Val(CType(rfc, CheckBox).Tag))) = kopfzeile(aktport)
          Label13.Text = kopfzeile(CInt(Val(CType(rfc, CheckBox).Tag)))
        End If
      End If
    Next
    slotport = -1
    slotchannel = -2
    Unselect_Panels(Nothing)
  End Sub

  ''' <summary>
  ''' Sends the shown port's table to the device. The address and OEM come from the first child
  ''' node's reply, and the local address from the device node. The project box is stored first so
  ''' the packet carries the current name. After confirmation the port button is shown as unchanged
  ''' before sending; a failed send marks it again through ShowSendFailed.
  ''' </summary>
  Private Sub Button14_Send_Click(sender As Object, eventArgs As EventArgs) Handles Button14_Send.Click
    Dim OEM As OEM
    Dim ip As String = String.Empty
    Dim my_ip As Net.IPAddress

    If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
      OEM = CType(Mainform.TreeView1.SelectedNode.Parent.FirstNode.Tag, DALDARELReply).OEM
      ip = CType(Mainform.TreeView1.SelectedNode.Parent.FirstNode.Tag, DALDARELReply).IP
      my_ip = CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
    Else
      OEM = CType(Mainform.TreeView1.SelectedNode.FirstNode.Tag, DALDARELReply).OEM
      ip = CType(Mainform.TreeView1.SelectedNode.FirstNode.Tag, DALDARELReply).IP
      my_ip = CType(Mainform.TreeView1.SelectedNode.Tag, ArtReply).LocalIP
    End If

    project(aktport) = TextBox3_Project.Text.Trim
    ' senden der neuen patch information an die gewünschte Hardware
    If MsgBox(My.Resources.Strings.Str_Rangierung_Port + (aktport + 1).ToString + My.Resources.Strings.Str_des_Geraetes_ueberschreiben_Fragezeichen, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
      For Each lb As Control In pn.Controls
        If TypeOf (lb) Is Button Then
          If lb.Text.Equals((aktport + 1).ToString) Then
            lb.BackColor = SystemColors.ControlLight
            lb.ForeColor = Color.Black
            lb.Font = New Font(lb.Font.Name, lb.Font.Size, FontStyle.Regular)
          End If
        End If
      Next
      senden_PatchProg(OEM, CCoreHelper.prepare_to_parse(ip), my_ip, project(aktport))
    End If
  End Sub

  ''' <summary>
  ''' Writes the shown port's table, together with the OEM, project and port number, to a .bin file
  ''' the user picks, through the patch reply object's MakeBin. Afterwards the port button is shown
  ''' as unchanged.
  ''' </summary>
  Private Sub Button15_Save_Click(sender As Object, eventArgs As EventArgs) Handles Button15_Save.Click
    '####################################################
    ' speichern in File
    Dim fn As String = Nothing
    Dim OEM As OEM
    Dim ip As String = ""
    If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
      OEM = CType(Mainform.TreeView1.SelectedNode.Parent.FirstNode.Tag, DALDARELReply).OEM
      ip = CType(Mainform.TreeView1.SelectedNode.Parent.FirstNode.Tag, DALDARELReply).IP
    Else
      OEM = CType(Mainform.TreeView1.SelectedNode.FirstNode.Tag, DALDARELReply).OEM
      ip = CType(Mainform.TreeView1.SelectedNode.FirstNode.Tag, DALDARELReply).IP
    End If
    ' Both arrays have 513 elements; only 0..511 are filled and the last stays 0.
    Dim Dest_Buffer(512) As Byte
    Dim Dest_Chn(512) As Integer
    Dim t1 As Integer
    For t1 = 0 To 512 - 1
      Dest_Buffer(t1) = CByte(data(aktport, t1).SPort)
      Dest_Chn(t1) = data(aktport, t1).SChannel
    Next
    project(aktport) = TextBox3_Project.Text.Trim
    Dim lsspatch As DALDARELPatchReply = New DALDARELPatchReply(OEM, project(aktport), aktport, Dest_Buffer, Dest_Chn)
    Using sfd As New SaveFileDialog
      sfd.InitialDirectory = akt_ofd_pfad
      sfd.Title = My.Resources.Strings.Name_OpenFileDialog
      sfd.Filter = "Bin Files (*.bin)|*.bin"
      sfd.FilterIndex = 2
      sfd.RestoreDirectory = True
      ' The one-shot timer is started before ShowDialog, so its tick can reposition the dialog
      ' while it is open.
      ofd_centering.Interval = 100
      ofd_centering.Enabled = True

      If sfd.ShowDialog() = DialogResult.OK Then
        ' Keeps only the folder by removing characters from the end until the path ends with a
        ' backslash; "dir\a.bin" becomes "dir\".
        akt_ofd_pfad = sfd.FileName
        Do
          akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
        Loop Until akt_ofd_pfad.EndsWith("\") = True
        ' Opening the stream creates or truncates the chosen file. It is closed at once, and
        ' MakeBin writes to the file name afterwards.
        Using myStream As IO.Stream = sfd.OpenFile()
          fn = sfd.FileName
          myStream.Close()
        End Using
      Else
        fn = Nothing
        lsspatch = Nothing
        Exit Sub
      End If
    End Using
    lsspatch.MakeBin(fn)

    fn = Nothing
    lsspatch = Nothing
    For Each lb As Control In pn.Controls
      If TypeOf (lb) Is Button Then
        If lb.Text.Equals((aktport + 1).ToString) Then
          lb.BackColor = SystemColors.ControlLight
          lb.ForeColor = Color.Black
          lb.Font = New Font(lb.Font.Name, lb.Font.Size, FontStyle.Regular)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Loads a .bin table into the shown port after the user confirms. The file's target device type
  ''' must equal the device OEM and the port must exist on the device; otherwise the message bar
  ''' reports that the hardware does not match and data stays as it was. On success the port is
  ''' marked changed, its channels and Patched flags are rebuilt, the entries are reset and the
  ''' header names the file.
  ''' </summary>
  Private Sub Button16_Load_Click(sender As Object, eventArgs As EventArgs) Handles Button16_Load.Click
    ' This local hides the field aktport2 that painting uses. Here it holds the port to restore
    ' after a mismatch.
    Dim aktport2 As Short = aktport
    Dim fn As String = Nothing
    Dim OEM As OEM
    Dim ip As String = String.Empty
    If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
      OEM = CType(Mainform.TreeView1.SelectedNode.Parent.FirstNode.Tag, DALDARELReply).OEM
    Else
      OEM = CType(Mainform.TreeView1.SelectedNode.FirstNode.Tag, DALDARELReply).OEM
    End If
    Dim lsspatchreply As DALDARELPatchReply
    lsspatchreply = New DALDARELPatchReply
    Using ofd As New OpenFileDialog
      ofd.InitialDirectory = Mainform.akt_ofd_pfad
      ' The last folder is kept in the current user's registry, written before the dialog and
      ' again after a file is chosen.
      My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)
      ofd.Title = My.Resources.Strings.Name_OpenFileDialog
      ofd.Filter = "Bin Files (*.bin)|*.bin"
      ofd.FilterIndex = 2
      ofd.RestoreDirectory = True
      Mainform.ofd_centering.Interval = 100
      Mainform.ofd_centering.Enabled = True
      If ofd.ShowDialog() = DialogResult.OK Then
        Mainform.akt_ofd_pfad = ofd.FileName
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)
        Do
          Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove(Mainform.akt_ofd_pfad.Length - 1, 1)
        Loop Until Mainform.akt_ofd_pfad.EndsWith("\") = True
        Using myStream As IO.FileStream = CType(ofd.OpenFile(), IO.FileStream)
          fn = myStream.Name.ToString
          myStream.Close()
        End Using
      Else
        fn = Nothing
        lsspatchreply = Nothing
        Exit Sub
      End If
    End Using
    If MsgBox(My.Resources.Strings.Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
    lsspatchreply.LoadBin(fn)

    ' aktport > MAXPORT - 1 is the port-count check; with MAXPORT 8, ports 8..11 fail.
    If (aktport > (MAXPORT - 1)) Or (OEM <> lsspatchreply.TargetDeviceType) Then
      cannotinfo = True
      cannotstring = My.Resources.Strings.Str_Hardware_not_compatible
      cannotFarbe.Color = Color.Pink
      pn.Invalidate(New Rectangle(150, 310, 500, 30))
      aktport = aktport2
    Else
      project(aktport) = lsspatchreply.ProjectName

      ColorPort(aktport)
      For t1 As Short = 0 To 512 - 1
        data(aktport, t1).SPort = lsspatchreply.Entry(t1).Src_Buffer
        data(aktport, t1).SChannel = lsspatchreply.Entry(t1).Src_Position
        data(aktport, t1).Sel = False
        ' Same patched rule as for a read: a channel is patched unless its source is its own port
        ' and number.
        If ((t1 + 1 = data(aktport, t1).SChannel) And (aktport = data(aktport, t1).SPort)) Then
          data(aktport, t1).Patched = False
        Else
          data(aktport, t1).Patched = True
        End If
      Next
      ' Marks the loaded port's button pink again and resets the entries and checkboxes. Sel was
      ' already cleared in the loop above.
      Select Case aktport
        Case 0
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button1)
          pn.Cursor = Cursors.Default
        Case 1
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button2)
          pn.Cursor = Cursors.Default
        Case 2
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button3)
          pn.Cursor = Cursors.Default
        Case 3
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button4)
          pn.Cursor = Cursors.Default
        Case 4
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button5)
          pn.Cursor = Cursors.Default
        Case 5
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button6)
          pn.Cursor = Cursors.Default
        Case 6
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button7)
          pn.Cursor = Cursors.Default
        Case 7
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button8)
          pn.Cursor = Cursors.Default
        Case 8
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button9)
          pn.Cursor = Cursors.Default
        Case 9
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button10)
          pn.Cursor = Cursors.Default
        Case 10
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button11)
          pn.Cursor = Cursors.Default
        Case 11
          pn.Cursor = Cursors.WaitCursor
          Unselect_Panels(Button12)
          pn.Cursor = Cursors.Default
      End Select
      ' The header uses the text after the last backslash; "dir\a.bin" gives "a.bin".
      Dim sarr() As String = fn.Split("\"c)
      Dim sarrCnt As Integer = sarr.Length
      Dim fname As String = sarr(sarrCnt - 1)
      kopfzeile(aktport) = "Load from " + fname
      Label13.Text = kopfzeile(aktport)

      TextBox3_Project.Text = project(aktport).Trim
    End If

    fn = Nothing
    lsspatchreply = Nothing
  End Sub

  ''' <summary>
  ''' After confirmation, resets the shown port to the identity routing (own port, channel = index +
  ''' 1), clears its project and header, and shows its button as unchanged. initlinear makes the
  ''' next Set empty the project name again.
  ''' </summary>
  Private Sub Button17_InitLinear_Click(sender As Object, eventArgs As EventArgs) Handles Button17_InitLinear.Click
    If MsgBox(My.Resources.Strings.Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
    selcnt = 0
    initlinear = True
    TextBox1_Slot.Text = String.Empty
    TextBox2_Channel.Text = String.Empty
    TextBox3_Project.Text = String.Empty
    project(aktport) = String.Empty
    kopfzeile(aktport) = String.Empty
    Label13.Text = kopfzeile(aktport)
    For t1 As Integer = 0 To 511
      data(aktport, t1).SPort = aktport
      data(aktport, t1).SChannel = t1 + 1
      data(aktport, t1).Sel = False
      data(aktport, t1).Patched = False
    Next
    For Each lb As Control In pn.Controls
      If TypeOf (lb) Is Button Then
        If lb.Text.Equals((aktport + 1).ToString) Then
          lb.BackColor = SystemColors.ControlLight
          lb.ForeColor = Color.Black
          lb.Font = New Font(lb.Font.Name, lb.Font.Size, FontStyle.Regular)
        End If
      End If
    Next


  End Sub

  ''' <summary>
  ''' Reads the shown port's table back from the device. The shown port is taken from the pink
  ''' button: its number text minus one becomes aktport. If the read fails, GetPatchReply returns
  ''' Nothing and the header is cleared. If no button is pink, the name stays empty and the header
  ''' becomes "Read from " alone.
  ''' </summary>
  Private Sub Button18_Read_Click(sender As Object, eventArgs As EventArgs) Handles Button18_Read.Click
    If MsgBox(My.Resources.Strings.Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen, MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
    Dim Lssreplydevicename As String = String.Empty
    pn.Cursor = Cursors.WaitCursor

    Label13.Text = String.Empty

    For Each lb As Control In pn.Controls
      If TypeOf (lb) Is Button Then
        If lb.BackColor = Color.Pink Then
          aktport = CShort(Val(lb.Text) - 1)
          Unselect_Panels(CType(lb, Button))
          Lssreplydevicename = GetPatchReply(aktport)
          Exit For
        End If
      End If
    Next
    kopfzeile(aktport) = If(Lssreplydevicename IsNot Nothing, "Read from " + Lssreplydevicename, String.Empty)
    Label13.Text = kopfzeile(aktport)
    pn.Cursor = Cursors.Default

  End Sub

  ''' <summary>
  ''' Builds a 1088-byte patch packet for the current port and sends it over UDP to port 6454 of
  ''' rip. Every error is logged; a failed send is also shown on the panel and the port stays marked
  ''' as changed. The caller gets no result.
  ''' </summary>
  Public Sub senden_PatchProg(OEM As OEM, rip As String, LocalIP As Net.IPAddress, projekt As String)
    ' buf has 1089 elements, of which bytes 0..1087 are sent.
    Dim buf(1088) As Byte
    Dim buflen As Short
    Dim BCV As Net.IPEndPoint = Nothing
    Try
      ' If rip cannot be parsed, the error is only logged and BCV stays Nothing. The send loop
      ' fails too once it reaches its own parse of rip, and reports through ShowSendFailed.
      BCV = New Net.IPEndPoint(Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rip)), 6454)
    Catch nrex As NullReferenceException
      CCoreHelper.DebugPrint("NullReferenceException 0xA017C: " + nrex.ToString)
    Catch ex As Exception
      CCoreHelper.DebugPrint("Exception 0xA017D: " + ex.ToString)
    End Try
    Try
      buf(0) = &H41 'A
      buf(1) = &H72 'r
      buf(2) = &H74 't
      buf(3) = &H2D
      buf(4) = &H4E 'N
      buf(5) = &H65 'e
      buf(6) = &H74 't
      buf(7) = &H0
      buf(8) = &H5C 'Opcode-Hi-Byte: Opcode-Lo-Byte OpChipAvReadRequest \
      buf(9) = &H4C 'Opcode-Hi-Byte: Opcode-Lo-Byte OpChipAvReadRequest L
      buf(10) = 0 'ProtVerH
      buf(11) = 14 'ProtVerL ; 14 Lenght
      buf(12) = 0 'filler1
      buf(13) = 0 'filler2
      ' Bytes 14..15 and 18..19 both hold the OEM value, high byte first, through VBHLP32. Byte 16
      ' is 1 and byte 17 is 0.
      buf(14) = CByte(VBHLP32.vbHiByte((OEM)))           '  EsVerH 0x0000,
      buf(15) = CByte(VBHLP32.vbLoByte((OEM)))           '  EsVerL 0x0000,
      buf(16) = 1
      buf(17) = 0
      buf(18) = CByte(VBHLP32.vbHiByte((OEM)))
      buf(19) = CByte(VBHLP32.vbLoByte((OEM)))

      ' Seconds from the DateTime built from that tick count to the local time now. They go into
      ' bytes 20..23, from byte_3 down to byte_0.
      Dim unix_time As Long = CLng(DateDiff(DateInterval.Second, New DateTime(621355968000000000L), Now))
      buf(20) = CByte(VBHLP32.byte_3(unix_time))
      buf(21) = CByte(VBHLP32.byte_2(unix_time))
      buf(22) = CByte(VBHLP32.byte_1(unix_time))
      buf(23) = CByte(VBHLP32.byte_0(unix_time))
      Dim name As String = projekt
      ' Bytes 24..55 hold the project name, one byte per character, padded with spaces to 32. Mid$
      ' past the end returns "", so "AB" gives 65, 66 and thirty 32s. Characters after the 32nd
      ' are dropped.
      For j As Short = 0 To 31
        Dim nalen As Integer = name.Length
        If Mid$(name, j + 1, 1) <> "" Then
          buf(24 + j) = CByte(Asc(Mid$(name, j + 1, 1)))
        Else
          buf(24 + j) = CByte(Asc(" "))    '32
        End If
        nalen = 0
      Next

      ' Byte 56 is the field aktport, not one of the parameters, so the packet always describes
      ' the shown port. Bytes 57..63 are zero.
      buf(56) = CByte(aktport) 'slot
      For i As Short = 0 To 6
        buf(57 + i) = 0
      Next

      ' Two bytes per channel, starting at byte 64. The high byte is SPort << 4 plus bits 8..9 of
      ' SChannel, and the low byte is SChannel's lower 8 bits. Example: port 2, channel 300
      ' (0x12C) gives 0x21, 0x2C. Channel 511 ends at byte 1087, matching buflen 1088.
      For daf As Integer = 0 To 511
        buf((daf * 2) + 64) = CByte(((data(aktport, daf).SPort << 4) + ((data(aktport, daf).SChannel And &H300) >> 8)))
        buf((daf * 2) + 65) = CByte((data(aktport, daf).SChannel And &HFF))
      Next
      buflen = 1088

      Try
        ' Sends from each local interface in Mainform.alleaddr that lies in the target's subnet.
        ' When Mainform.wine is False the interface must also equal LocalIP. When it is True every
        ' matching interface sends, so the packet can go out more than once.
        For i As Short = 0 To (Mainform.alleaddr.Length - 1)
          Dim ipad As Net.IPAddress = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).ipaddr))
          Dim snad As Net.IPAddress = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).subnetaddr))
          Dim zieladr As Net.IPAddress = Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(rip))
          Dim localAdr As Net.IPAddress = LocalIP

          If Mainform.wine = True Then
            If Mainform.SameSubnet(ipad, snad, zieladr) Then
              ' A fresh socket bound to the interface address at port 6454, with ReuseAddress set
              ' so the bind can succeed while that port is already in use. Finally closes it even
              ' when Send throws.
              Mainform.SendSocket = New System.Net.Sockets.UdpClient
              Try
                Mainform.SendSocket.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                Dim endPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).ipaddr)), 6454)
                Mainform.SendSocket.Client.Bind(endPoint)
                Mainform.SendSocket.Send(buf, buflen, BCV)
              Finally
                Mainform.SendSocket.Close()
              End Try
            End If
          Else
            If Mainform.SameSubnet(ipad, snad, zieladr) And (localAdr.Equals(ipad)) Then
              Mainform.SendSocket = New System.Net.Sockets.UdpClient
              Try
                Mainform.SendSocket.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                Dim endPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).ipaddr)), 6454)
                Mainform.SendSocket.Client.Bind(endPoint)
                Mainform.SendSocket.Send(buf, buflen, BCV)
              Finally
                Mainform.SendSocket.Close()
              End Try
            End If
          End If
        Next i
      Catch nrex As NullReferenceException
        ' Errors while sending mark the port changed again and show the message bar. Errors while
        ' building the packet, caught by the outer Catch, are only logged.
        CCoreHelper.DebugPrint("NullReferenceException 0xA017E: " + nrex.ToString)
        ShowSendFailed()
      Catch ex As Exception
        CCoreHelper.DebugPrint("Exception 0xA017F: " + ex.ToString)
        ShowSendFailed()
      End Try
      buf = Nothing : buflen = Nothing
      name = Nothing
    Catch nrex As NullReferenceException
      CCoreHelper.DebugPrint("NullReferenceException 0xA0180: " + nrex.ToString)
    Catch ex As Exception
      CCoreHelper.DebugPrint("Exception 0xA0181: " + ex.ToString)
    End Try
    buf = Nothing : buflen = Nothing
  End Sub
  ''' <summary>
  ''' Marks the shown port as changed and puts the send error in the message bar. Only the bar area
  ''' is invalidated, so pn_paint can draw it there.
  ''' </summary>
  Private Sub ShowSendFailed()
    ColorPort(aktport)
    cannotinfo = True
    cannotstring = "Cannot send patch informations to the selected device"
    cannotFarbe.Color = Color.Pink
    pn.Invalidate(New Rectangle(150, 310, 500, 30))
  End Sub
  ''' <summary>
  ''' Any non-empty project text marks the shown port as changed, including text set in code when a
  ''' port is shown, loaded or read; clearing the box does not. ColorPort runs once for each button
  ''' whose Tag equals aktport.
  ''' </summary>
  Private Sub TextBox3_Project_TextChanged(sender As Object, eventArgs As EventArgs) Handles TextBox3_Project.TextChanged
    If TextBox3_Project.Text = String.Empty Then Exit Sub
    For Each lb As Control In pn.Controls
      If TypeOf (lb) Is Button Then
        If Val(lb.Tag) = aktport Then
          ColorPort(CShort(aktport))
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Any key previewed on a port button shows the next port, so key presses step through ports 1 to
  ''' 12. On button 12 focus simply stays.
  ''' </summary>
  Private Sub Button1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button1.PreviewKeyDown
    Button2.PerformClick()
  End Sub
  Private Sub Button2_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button2.PreviewKeyDown
    Button3.PerformClick()
  End Sub
  Private Sub Button3_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button3.PreviewKeyDown
    Button4.PerformClick()
  End Sub
  Private Sub Button4_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button4.PreviewKeyDown
    Button5.PerformClick()
  End Sub
  Private Sub Button5_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button5.PreviewKeyDown
    Button6.PerformClick()
  End Sub
  Private Sub Button6_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button6.PreviewKeyDown
    Button7.PerformClick()
  End Sub
  Private Sub Button7_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button7.PreviewKeyDown
    Button8.PerformClick()
  End Sub
  Private Sub Button8_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button8.PreviewKeyDown
    Button9.PerformClick()
  End Sub
  Private Sub Button9_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button9.PreviewKeyDown
    Button10.PerformClick()
  End Sub
  Private Sub Button10_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button10.PreviewKeyDown
    Button11.PerformClick()
  End Sub
  Private Sub Button11_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button11.PreviewKeyDown
    Button12.PerformClick()
  End Sub
  Private Sub Button12_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Button12.PreviewKeyDown
    Button12.Focus()
  End Sub

  ''' <summary>
  ''' Enter in the Channel box runs Set with the values entered so far.
  ''' </summary>
  Private Sub TextBox2_Channel_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox2_Channel.KeyDown
    If e.KeyCode.Equals(Keys.Enter) Then Button13_Set.PerformClick()
  End Sub
End Class
