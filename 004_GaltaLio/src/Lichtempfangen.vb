' Shows live DMX levels received over sACN, plus Art-Net entries the caller supplies, in a panel
' laid over Mainform. A background thread blocks on the multicast UDP socket. It keeps packets
' whose identifier matches, appends the sender's IPv4 address and writes each one into a 2000-slot
' ring. A 500 ms timer drains the ring into a hidden list of active sources, and a 100 ms timer
' merges that list and the Art-Net list into the tree. A 5 ms timer compares the selected source's
' 512 channels four at a time with the last drawn values and invalidates only changed cells, which
' pn_paint draws from shared fields. Closing requires Mainform.messagelock to be exactly 1, drops
' the ten multicast groups, closes the socket and disposes the panel.
Imports System.Text
Imports System.Net.Sockets
Imports System.IO
Public Class Lichtempfangen
    Implements IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Holder for one received packet; the receiver thread stores a 1501-byte copy here, with the
    ''' sender's IPv4 address in bytes 1491 to 1494.
    ''' </summary>
    Public Structure sACNstruct
        Dim sACNprot() As Byte
    End Structure
    ''' <summary>
    ''' Tag of each entry in the source list: the latest packet from that source and the MyTimer
    ''' reading when it arrived, which decides when the source expires after 8 units.
    ''' </summary>
    Public Structure taggerstruct
        Dim sACN() As Byte
        Dim time As Double
    End Structure
    Friend WithEvents Btn_OK As New Button
    Private WithEvents pn As New Panel
    Private WithEvents pn_kopf As New Panel
    Friend WithEvents TB_sAcn As New TextBox
    ''' <summary>
    ''' Node set by a click or Enter on the tree; the grid timer only runs while it and the tree
    ''' selection are both set, and then reloads it from the selection.
    ''' </summary>
    Private shownode As TreeNode
    ''' <summary>
    ''' Lists Art-Net and sACN sources by their text; a node's Tag holds the packet the grid
    ''' decodes.
    ''' </summary>
    Friend WithEvents tbox As TreeView
    Private button_1 As Button
    ''' <summary>
    ''' ltimer (100 ms) keeps the tree in step with both source lists; dyntimer (5 ms) refreshes the
    ''' channel grid.
    ''' </summary>
    Friend WithEvents ltimer As Timer
    Friend WithEvents dyntimer As Timer
    ''' <summary>
    ''' Every 100 ms enables or disables the panel while Mainform has an input text window open.
    ''' </summary>
    Private WithEvents jetzt As New Timer
    ''' <summary>
    ''' Started by sACN_Listen(True); every 500 ms moves newly received packets from the ring into
    ''' sACNSender.
    ''' </summary>
    Friend WithEvents Operate_sACN_Timer As Timer
    ''' <summary>
    ''' Every 100 ms turns the count of wheel events into the step size for the universe box.
    ''' </summary>
    Friend WithEvents Wheeltimer As New Timer
    Private Lb_Artnet As New Label, Lb_sACN As New Label, Lb_sACN2 As New Label
    ''' <summary>
    ''' Each of the 128 entries packs four channel values big-endian into one Long, so one
    ''' comparison tells whether any channel of a 4-channel cell changed; cleared on a full repaint
    ''' so every cell counts as changed again.
    ''' </summary>
    Private _DMX(127) As Long ' It is required one array to compare the actual DMX values with the new one.
    Private showprot As Protocol.ArtDMX
    Private showprot_sACN As Protocol.sACN_DMX
    ''' <summary>
    ''' Ten multicast addresses currently joined, one per universe from the range start; the same
    ''' strings are used to drop the groups again.
    ''' </summary>
    Private joinfield(9) As String
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Loop condition of the receiver thread and value of Running; cleared on every close path.
    ''' </summary>
    Private _running As Boolean = False
    Private _clickedOK As Boolean = False
    Private _ArtDMX_liste As ListView
    Public WithEvents sACNsocket As UdpClient
    Public thd_sACN As System.Threading.Thread
    ''' <summary>
    ''' Next ring slot the receiver thread writes, wrapping from 1999 to 0; tempindex is the next
    ''' slot the 500 ms timer reads.
    ''' </summary>
    Private index As Long = 0
    Private tempindex As Integer = 0
    ''' <summary>
    ''' wheelcounter counts wheel events in the current 100 ms window starting from 1; wheelmax
    ''' holds the last window's count and sets the step.
    ''' </summary>
    Private wheelcounter As Integer = 1
    Private wheelmax As Integer = 1
    Private packetcounter As Long = 0
    ''' <summary>
    ''' Ring of received packets written by the receiver thread; slots 0 to 1999 are used.
    ''' </summary>
    Private tagging(2000) As sACNstruct
    ''' <summary>
    ''' Created in Lichtempfangen_Load and never placed on the panel; serves as the list of sACN
    ''' sources seen in the last 8 MyTimer units, keyed by its summary text.
    ''' </summary>
    Private sACNSender As ListView
    ''' <summary>
    ''' First of the ten shown universes; starts from the program settings and changes only through
    ''' Btn_OK.
    ''' </summary>
    Private sAcnUniv As Integer = Mainform.Programmeinstellungen.sACNRange_Start
    ''' <summary>
    ''' Set by the grid timer before it invalidates one cell, read and cleared by pn_paint; False
    ''' makes the next paint redraw the whole empty grid.
    ''' </summary>
    Private channelpaint As Boolean = False
    Private oldlogstr As String = String.Empty
    Private cnt As Integer = 0
#End Region

#Region "events"
    ''' <summary>
    ''' Raised only when starting the receiver thread fails; carries a message with the exception
    ''' text.
    ''' </summary>
    Public Event Sock_Error(ByVal str As String)
#End Region

#Region "constructor"
    ''' <summary>
    ''' Builds the panel and its controls on Mainform, starts the timers, takes one messagelock
    ''' count and then opens the socket in Lichtempfangen_Load. The Art-Net list is kept by
    ''' reference and re-read every 100 ms, so later changes by the caller show up in the tree.
    ''' </summary>
    Public Sub New(ByVal artliste As ListView)
        _running = True
        _ArtDMX_liste = artliste
        ' Replaces the panels created by the field initialisers; handlers are attached only to
        ' these new instances.
        pn = New Panel
        pn_kopf = New Panel
        AddHandler pn_kopf.Paint, AddressOf pn_paint_kopf
        components = New System.ComponentModel.Container()
        button_1 = New Button
        ' Left disabled here; only sACN_Listen enables it once the receiver thread has started.
        Operate_sACN_Timer = New Timer
        Operate_sACN_Timer.Interval = 500
        AddHandler Operate_sACN_Timer.Tick, AddressOf Operate_sACN_Timer_Tick

        pn.Name = "Lichtempfangen"
        pn.BorderStyle = BorderStyle.Fixed3D
        pn.Height = 575
        pn.Width = 850
        ' Centres the panel on Mainform, lifted by 24 pixels, the height of the header strip.
        pn.Left = Mainform.Width / 2 - pn.Width / 2
        pn.Top = Mainform.Height / 2 - pn.Height / 2 - 24
        pn_kopf.Height = 24
        pn_kopf.Width = 850
        pn_kopf.Left = 0
        pn_kopf.Top = 0
        pn.Controls.Add(pn_kopf)
        Mainform.Controls.Add(pn)
        pn.BackColor = SystemColors.ControlDark
        pn.Visible = True
        pn.BringToFront()

        ltimer = New Timer
        ltimer.Interval = 100
        AddHandler ltimer.Tick, AddressOf ltimer_tick
        ltimer.Start()

        ' 5 ms interval, but the tick disables the timer for its own run, so ticks do not overlap
        ' even though Application.DoEvents runs inside it.
        dyntimer = New Timer
        dyntimer.Interval = 5
        AddHandler dyntimer.Tick, AddressOf dyntimer_tick
        dyntimer.Start()
        dyntimer.Enabled = True


        Wheeltimer = New Timer
        Wheeltimer.Interval = 100
        AddHandler Wheeltimer.Tick, AddressOf wheeltimer_lo_tick
        Wheeltimer.Start()

        Lb_Artnet.AutoSize = True
        Lb_Artnet.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
        Lb_Artnet.Location = New Point(18, 42)
        Lb_Artnet.Name = "Lb_Artnet"
        Lb_Artnet.Size = New System.Drawing.Size(112, 20)
        Lb_Artnet.Text = My.Resources.Strings.Str_Art_Net_alle_Universes
        Lb_sACN.AutoSize = True
        Lb_sACN.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
        Lb_sACN.Location = New Point(18, 63)
        Lb_sACN.Name = "Lb_sACN"
        Lb_sACN.Size = New System.Drawing.Size(112, 20)
        Lb_sACN.Text = My.Resources.Strings.Str_sACN_Universe

        Lb_sACN2.AutoSize = True
        Lb_sACN2.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
        Lb_sACN2.Location = New Point(178, 63)
        Lb_sACN2.Name = "Lb_sACN2"
        Lb_sACN2.Size = New System.Drawing.Size(112, 20)
        ' Shows the end of the ten-universe range: with a start of 1 it reads the Str_bis text
        ' followed by 10.
        Lb_sACN2.Text = My.Resources.Strings.Str_bis + (sAcnUniv + 9).ToString

        TB_sAcn.Name = "TB_sAcn"
        TB_sAcn.Location = New Point(128, 62)
        TB_sAcn.Width = 50

        Btn_OK.TabIndex = 103

        TB_sAcn.BackColor = SystemColors.ControlDarkDark
        TB_sAcn.ForeColor = Color.White
        TB_sAcn.TextAlign = HorizontalAlignment.Right
        TB_sAcn.BorderStyle = BorderStyle.None
        TB_sAcn.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Regular)
        TB_sAcn.Text = sAcnUniv.ToString

        Btn_OK.Location = New Point(247, 61)
        Btn_OK.Name = "Btn_OK"
        Btn_OK.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular)
        Btn_OK.Size = New System.Drawing.Size(30, 20)
        Btn_OK.TabIndex = 104
        Btn_OK.Text = "OK"
        Btn_OK.UseVisualStyleBackColor = True

        ' The tree starts with one node per Art-Net entry, text and Tag copied; ltimer_tick later
        ' adds sACN sources and removes vanished ones.
        tbox = New TreeView
        Dim tbox_entry As TreeNode
        For Each olditem As ListViewItem In _ArtDMX_liste.Items
            tbox_entry = New TreeNode
            tbox_entry.Tag = olditem.Tag
            tbox_entry.Text = olditem.Text
            tbox.Nodes.Add(tbox_entry)
            tbox_entry = Nothing
        Next
        tbox.Name = "tbox"
        tbox.Height = 106
        tbox.Width = 542
        tbox.TabIndex = 105
        tbox.Location = New Point(298, 34)
        tbox.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Bold)
        tbox.ShowLines = False
        tbox.BackColor = SystemColors.ControlDarkDark
        tbox.ForeColor = Color.White
        tbox.BringToFront()
        pn.Controls.Add(tbox)
        AddHandler tbox.MouseDown, AddressOf tbox_MouseDown
        AddHandler tbox.KeyDown, AddressOf tbox_KeyDown

        button_1.Location = New Point(820, 1)
        button_1.Name = "Button_1"
        button_1.Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Bold)
        button_1.Size = New System.Drawing.Size(23, 23)
        button_1.TabIndex = 106
        button_1.Text = "X"
        button_1.UseVisualStyleBackColor = True
        pn_kopf.Controls.Add(button_1)

        pn.Controls.Add(Lb_Artnet)
        pn.Controls.Add(Lb_sACN)
        pn.Controls.Add(Lb_sACN2)
        pn.Controls.Add(Btn_OK)

        pn.Controls.Add(TB_sAcn)

        ' Handlers are attached after all controls exist; Escape on the panel and on both buttons
        ' goes to pn_keydown.
        AddHandler jetzt.Tick, AddressOf OnTimedEvent
        AddHandler button_1.Click, AddressOf Button_1_Click
        AddHandler Btn_OK.Click, AddressOf Btn_OK_Click
        AddHandler TB_sAcn.KeyDown, AddressOf TB_sAcn_Keydown
        AddHandler TB_sAcn.Leave, AddressOf TB_sAcn_Leave

        AddHandler TB_sAcn.MouseWheel, AddressOf TB_sAcn_MouseWheel
        AddHandler pn.KeyDown, AddressOf pn_keydown
        AddHandler pn.Paint, AddressOf pn_paint
        AddHandler Btn_OK.KeyDown, AddressOf pn_keydown
        AddHandler button_1.KeyDown, AddressOf pn_keydown


        ' jetzt polls the input-window state every 100 ms.
        jetzt.Interval = 100
        jetzt.Enabled = True
        _running = True
        ' Counts this window as one open modal view; every close path requires the value to be
        ' exactly 1 and decrements it.
        Mainform.messagelock += 1
        ' Must stay last: it may dispose everything when the socket cannot be opened, and it
        ' focuses tbox and simulates a click on it.
        Lichtempfangen_Load()
    End Sub
#End Region

#Region "constructor_defaults"
    'Kein Tastendruck Reaktion
    Public Sub pn_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Escape closes the view unless an input text window is open or another view also holds
        ' messagelock. Drops and socket close are wrapped so a failure is only logged and the
        ' close goes on; closing the socket also makes the blocking Receive in the receiver thread
        ' throw, which ends that thread.
        If e.KeyCode = Keys.Escape Then
            If Mainform.exist_inputtext_window = True Then
                Exit Sub
            End If
            If Mainform.messagelock <> 1 Then
                Exit Sub
            Else
                Mainform.messagelock -= 1
            End If
            Helper.CCoreHelper.DebugPrint("Mainform.messagelock34=" + Mainform.messagelock.ToString)
            ' All ten groups are dropped inside one Try, so the first failing drop skips the rest;
            ' the Finally still stops the drain timer and closes the socket.
            Try
                For i As Short = 0 To 9
                    sACNsocket.DropMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
                Next
            Catch ex As System.Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x90095: " + ex.ToString)
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x90096: " + ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x90097: " + ex.ToString)
            Finally
                Try
                    Operate_sACN_Timer.Enabled = False
                    _running = False
                    Try
                        sACNsocket.Close()
                    Catch ex As System.Net.Sockets.SocketException
                        Helper.CCoreHelper.DebugPrint("SocketException 0x90098: " + ex.ToString)
                    End Try

                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x90099: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x9009A: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x9009B: " + ex.ToString)
                End Try
            End Try
            ' Clears the selection and hides Picture1 on Mainform before the panel goes away.
            Mainform.TreeView1.SelectedNode = Nothing
            Mainform.Picture1.Visible = False
            _running = False
            pn.Visible = False
            ' jetzt is disposed and set to Nothing here, which is why dispose checks it for
            ' Nothing.
            jetzt.Dispose()
            jetzt = Nothing
            Me.dispose(True)
        End If
    End Sub
#End Region

#Region "pn_paint"
    ''' <summary>
    ''' Graphics of the current paint event, valid only inside pn_paint.
    ''' </summary>
    Private gr As System.Drawing.Graphics

    ''' <summary>
    ''' Values and zero-based channel numbers of the single 4-channel cell to draw next, written by
    ''' dyntimer_tick just before it invalidates that cell.
    ''' </summary>
    Dim aktvalue1 As Integer = 0
    Dim aktvalue2 As Integer = 0
    Dim aktvalue3 As Integer = 0
    Dim aktvalue4 As Integer = 0

    Dim aktchannel1 As Integer = 0
    Dim aktchannel2 As Integer = 0
    Dim aktchannel3 As Integer = 0
    Dim aktchannel4 As Integer = 0

    ''' <summary>
    ''' Brushes reused for every cell; only their colour is changed per paint.
    ''' </summary>
    Dim Farbe1 As New SolidBrush(System.Drawing.Color.FromArgb(0, 0, 0))
    Dim Farbe2 As New SolidBrush(System.Drawing.Color.FromArgb(0, 0, 0))
    Dim Farbe3 As New SolidBrush(System.Drawing.Color.FromArgb(0, 0, 0))
    Dim Farbe4 As New SolidBrush(System.Drawing.Color.FromArgb(0, 0, 0))

    ''' <summary>
    ''' A cell is four 24-pixel squares 26 pixels apart; Rechteck is the 104 by 26 area invalidated
    ''' for one cell.
    ''' </summary>
    Dim RechteckF1 As New RectangleF(9, 149, 24, 24)
    Dim RechteckF2 As New RectangleF(35, 149, 24, 24)
    Dim RechteckF3 As New RectangleF(61, 149, 24, 24)
    Dim RechteckF4 As New RectangleF(87, 149, 24, 24)
    Dim Rechteck As New Rectangle(9, 149, 104, 26)

    ''' <summary>
    ''' Small orange marks drawn at the bottom of any square whose value is not zero.
    ''' </summary>
    Dim RechteckA1 As New RectangleF(9, 149, 6, 4)
    Dim RechteckA2 As New RectangleF(35, 149, 6, 4)
    Dim RechteckA3 As New RectangleF(61, 149, 6, 4)
    Dim RechteckA4 As New RectangleF(87, 149, 6, 4)
    Dim FarbeOrange As New SolidBrush(System.Drawing.Color.FromArgb(255, 127, 0))
    Dim font_bold_small As New Font("Arial", 8, FontStyle.Bold)
    Dim font_regular_small As New Font("Arial", 7, FontStyle.Regular)

    ''' <summary>
    ''' Two modes. When dyntimer_tick invalidated one cell (channelpaint True), only that cell is
    ''' drawn at the clip origin. Otherwise, for example on first show or when uncovered, the whole
    ''' grid is drawn empty and _DMX is cleared so the next grid ticks redraw every cell with live
    ''' values.
    ''' </summary>
    Public Sub pn_paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        gr = e.Graphics

        gr.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        gr.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
        gr.CompositingQuality = Drawing2D.CompositingQuality.HighSpeed
        gr.InterpolationMode = Drawing2D.InterpolationMode.Low

        ' Clearing the flag first means any paint request not started by the grid timer falls into
        ' the full-grid branch.
        If channelpaint = True Then
            channelpaint = False
            ' Each square is grey with brightness equal to the channel value, 0 black up to 255
            ' white.
            Farbe1.Color = System.Drawing.Color.FromArgb(aktvalue1, aktvalue1, aktvalue1)
            Farbe2.Color = System.Drawing.Color.FromArgb(aktvalue2, aktvalue2, aktvalue2)
            Farbe3.Color = System.Drawing.Color.FromArgb(aktvalue3, aktvalue3, aktvalue3)
            Farbe4.Color = System.Drawing.Color.FromArgb(aktvalue4, aktvalue4, aktvalue4)

            ' Position comes from the clip rectangle, which is the invalidated 104 by 26 area; the
            ' Application.DoEvents after each Invalidate lets each cell be painted on its own.
            RechteckF1.X = e.ClipRectangle.X
            RechteckF2.X = e.ClipRectangle.X + 26
            RechteckF3.X = e.ClipRectangle.X + 52
            RechteckF4.X = e.ClipRectangle.X + 78

            RechteckF1.Y = e.ClipRectangle.Y
            RechteckF2.Y = e.ClipRectangle.Y
            RechteckF3.Y = e.ClipRectangle.Y
            RechteckF4.Y = e.ClipRectangle.Y

            RechteckA1.X = e.ClipRectangle.X
            RechteckA2.X = e.ClipRectangle.X + 26
            RechteckA3.X = e.ClipRectangle.X + 52
            RechteckA4.X = e.ClipRectangle.X + 78

            ' The orange marks sit 20 pixels down, along the bottom edge of each 24-pixel square.
            RechteckA1.Y = e.ClipRectangle.Y + 20
            RechteckA2.Y = e.ClipRectangle.Y + 20
            RechteckA3.Y = e.ClipRectangle.Y + 20
            RechteckA4.Y = e.ClipRectangle.Y + 20

            gr.FillRectangle(Farbe1, RechteckF1)
            gr.FillRectangle(Farbe2, RechteckF2)
            gr.FillRectangle(Farbe3, RechteckF3)
            gr.FillRectangle(Farbe4, RechteckF4)

            ' Three text styles by value: 1 to 127 pink hex with a marker, 0 light blue without a
            ' marker, 128 to 255 dark red hex with a black channel number and a marker, so text
            ' stays readable on lighter squares. Channel numbers are shown one-based.
            If aktvalue1 < 128 And aktvalue1 <> 0 Then
                gr.DrawString(Hexx(aktvalue1), font_bold_small, Brushes.Pink, CSng(e.ClipRectangle.X + 8), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel1 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 1), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA1)
            ElseIf aktvalue1 = 0 Then
                gr.DrawString(Hexx(aktvalue1), font_bold_small, Brushes.LightBlue, CSng(e.ClipRectangle.X + 8), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel1 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 1), CSng(e.ClipRectangle.Y + 2))
            Else
                gr.DrawString(Hexx(aktvalue1), font_bold_small, Brushes.DarkRed, CSng(e.ClipRectangle.X + 8), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel1 + 1).ToString, font_regular_small, Brushes.Black, CSng(e.ClipRectangle.X + 1), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA1)
            End If

            ' Same rules for the second square, 26 pixels to the right; the third and fourth
            ' follow at 52 and 78.
            If aktvalue2 < 128 And aktvalue2 <> 0 Then
                gr.DrawString(Hexx(aktvalue2), font_bold_small, Brushes.Pink, CSng(e.ClipRectangle.X + 34), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel2 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 27), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA2)
            ElseIf aktvalue2 = 0 Then
                gr.DrawString(Hexx(aktvalue2), font_bold_small, Brushes.LightBlue, CSng(e.ClipRectangle.X + 34), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel2 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 27), CSng(e.ClipRectangle.Y + 2))
            Else
                gr.DrawString(Hexx(aktvalue2), font_bold_small, Brushes.DarkRed, CSng(e.ClipRectangle.X + 34), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel2 + 1).ToString, font_regular_small, Brushes.Black, CSng(e.ClipRectangle.X + 27), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA2)
            End If

            If aktvalue3 < 128 And aktvalue3 <> 0 Then
                gr.DrawString(Hexx(aktvalue3), font_bold_small, Brushes.Pink, CSng(e.ClipRectangle.X + 60), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel3 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 53), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA3)
            ElseIf aktvalue3 = 0 Then
                gr.DrawString(Hexx(aktvalue3), font_bold_small, Brushes.LightBlue, CSng(e.ClipRectangle.X + 60), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel3 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 53), CSng(e.ClipRectangle.Y + 2))
            Else
                gr.DrawString(Hexx(aktvalue3), font_bold_small, Brushes.DarkRed, CSng(e.ClipRectangle.X + 60), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel3 + 1).ToString, font_regular_small, Brushes.Black, CSng(e.ClipRectangle.X + 53), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA3)
            End If

            If aktvalue4 < 128 And aktvalue4 <> 0 Then
                gr.DrawString(Hexx(aktvalue4), font_bold_small, Brushes.Pink, CSng(e.ClipRectangle.X + 86), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel4 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 79), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA4)
            ElseIf aktvalue4 = 0 Then
                gr.DrawString(Hexx(aktvalue4), font_bold_small, Brushes.LightBlue, CSng(e.ClipRectangle.X + 86), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel4 + 1).ToString, font_regular_small, Brushes.White, CSng(e.ClipRectangle.X + 79), CSng(e.ClipRectangle.Y + 2))
            Else
                gr.DrawString(Hexx(aktvalue4), font_bold_small, Brushes.DarkRed, CSng(e.ClipRectangle.X + 86), CSng(e.ClipRectangle.Y + 12))
                gr.DrawString((aktchannel4 + 1).ToString, font_regular_small, Brushes.Black, CSng(e.ClipRectangle.X + 79), CSng(e.ClipRectangle.Y + 2))
                gr.FillRectangle(FarbeOrange, RechteckA4)
            End If
        Else
            ' The grid timer is held off while the grid is redrawn, so it cannot start a cell
            ' paint in the middle.
            dyntimer.Enabled = False
            ' Clearing the stored values makes every cell with any non-zero channel differ on the
            ' next tick, so the live values are drawn over this empty grid.
            Array.Clear(_DMX, 0, _DMX.Length)
            Farbe1.Color = System.Drawing.Color.Black
            Farbe2.Color = System.Drawing.Color.Black
            Farbe3.Color = System.Drawing.Color.Black
            Farbe4.Color = System.Drawing.Color.Black

            ' r is the column (0 to 7) and c the row (0 to 15) of 4-channel cells: 8 times 16
            ' times 4 gives 512 channels.
            For r As Short = 0 To 7
                For c As Short = 0 To 15

                    RechteckF1.X = 10 + 104 * r
                    RechteckF2.X = 36 + 104 * r
                    RechteckF3.X = 62 + 104 * r
                    RechteckF4.X = 88 + 104 * r

                    RechteckF1.Y = 150 + 26 * c
                    RechteckF2.Y = 150 + 26 * c
                    RechteckF3.Y = 150 + 26 * c
                    RechteckF4.Y = 150 + 26 * c

                    gr.FillRectangle(Farbe1, RechteckF1)
                    gr.FillRectangle(Farbe2, RechteckF2)
                    gr.FillRectangle(Farbe3, RechteckF3)
                    gr.FillRectangle(Farbe4, RechteckF4)
                    gr.DrawString("00", font_bold_small, Brushes.LightBlue, 17 + 104 * r, 161 + 26 * c)
                    gr.DrawString("00", font_bold_small, Brushes.LightBlue, 43 + 104 * r, 161 + 26 * c)
                    gr.DrawString("00", font_bold_small, Brushes.LightBlue, 69 + 104 * r, 161 + 26 * c)
                    gr.DrawString("00", font_bold_small, Brushes.LightBlue, 95 + 104 * r, 161 + 26 * c)
                    ' One-based channel number: the cell at column r, row c starts at c*32 + r*4 +
                    ' 1; r = 1, c = 2 gives channels 69 to 72, which matches cell i = 8*c + r in
                    ' dyntimer_tick.
                    gr.DrawString(CStr(c * 32 + r * 4 + 1), font_regular_small, Brushes.White, 10 + 104 * r, 151 + 26 * c)
                    gr.DrawString(CStr(c * 32 + r * 4 + 2), font_regular_small, Brushes.White, 36 + 104 * r, 151 + 26 * c)
                    gr.DrawString(CStr(c * 32 + r * 4 + 3), font_regular_small, Brushes.White, 62 + 104 * r, 151 + 26 * c)
                    gr.DrawString(CStr(c * 32 + r * 4 + 4), font_regular_small, Brushes.White, 88 + 104 * r, 151 + 26 * c)
                Next
            Next
            dyntimer.Enabled = True
        End If
    End Sub

#End Region

#Region "constructor-defaults"
    ''' <summary>
    ''' Header strip: a diagonal gradient across the clip area with the title text on top.
    ''' </summary>
    Private Sub pn_paint_kopf(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Using g As Brush = New Drawing2D.LinearGradientBrush(e.ClipRectangle, SystemColors.Control, SystemColors.ControlDarkDark, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(g, e.ClipRectangle)
        End Using

        Using kopffont As Font = MyFont("Microsoft Sans Serif", 10, FontStyle.Bold)
            e.Graphics.DrawString(My.Resources.Strings.Str_Licht_empfangen, kopffont, Brushes.Black, 18, 3)
        End Using
    End Sub

    'ADD-2005011336
    Private Function GetX(ByVal value As Integer) As Short
        ' Returns value mod 8 for non-negative input by subtracting 8 until the result is
        ' negative, then adding 8 back: for 11, 3 then -5, plus 8 gives 3. Used as the grid column
        ' of cell i.
        Dim ret As Short = 0
        Dim tmp As Integer = value
        Do
            tmp = tmp - 8
            If tmp < 0 Then
                ret = CShort(tmp)
                Exit Do
            End If
        Loop
        ret += 8
        GetX = ret
    End Function

    ''' <summary>
    ''' Returns value \ 8 for non-negative input by counting how often 8 can be subtracted: for 11,
    ''' once (leaving 3), so 1. Used as the grid row of cell i.
    ''' </summary>
    Private Function GetY(ByVal value As Integer) As Short
        Dim ret As Short = 0
        Dim tmp As Integer = value
        Do
            tmp = tmp - 8
            If tmp < 0 Then
                Exit Do
            End If
            ret += 1
        Loop
        GetY = ret
    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' The real work is in dispose(True); finalization is suppressed after it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Schreiben Sie Bereinigungscode in Dispose(Boolean disposing).
        dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' Closing the socket first ends the receiver thread through a failed Receive;
    ''' sACN_Listen(False) then stops the drain timer. If the socket was never opened, the
    ''' NullReferenceException is logged and sACN_Listen is skipped. The managed part unhooks the
    ''' timer handlers and disposes the controls.
    ''' </summary>
    Protected Overridable Sub dispose(ByVal disposing As Boolean)
        Try
            sACNsocket.Close()
            sACN_Listen(False)
        Catch ex As System.Net.Sockets.SocketException
            Helper.CCoreHelper.DebugPrint("SocketException 0x9009C: " + ex.ToString)
        Catch ex As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x9009D: " + ex.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x9009E: " + ex.ToString)
        End Try
        If disposing Then
            If jetzt IsNot Nothing Then
                jetzt.Enabled = False
                RemoveHandler jetzt.Tick, AddressOf OnTimedEvent
            End If
            RemoveHandler Operate_sACN_Timer.Tick, AddressOf Operate_sACN_Timer_Tick
            RemoveHandler button_1.Click, AddressOf Button_1_Click
            RemoveHandler tbox.MouseDown, AddressOf tbox_MouseDown
            RemoveHandler dyntimer.Tick, AddressOf dyntimer_tick
            RemoveHandler ltimer.Tick, AddressOf ltimer_tick
            RemoveHandler Wheeltimer.Tick, AddressOf wheeltimer_lo_tick
            Wheeltimer.Dispose()
            ' Finds the panel among Mainform's controls by the name set in the constructor and
            ' disposes each child, repeating the sweep ten times; renaming the panel would stop it
            ' from being found here.
            For i As Short = 1 To 10
                For Each ctrl As Control In Mainform.Controls
                    If ctrl.Name.Equals("Lichtempfangen") Then
                        For Each ctrl2 As Control In ctrl.Controls
                            ctrl2.Dispose()
                        Next
                    End If
                Next
            Next
            ' sACNSender is created in Lichtempfangen_Load, so dispose must not run before that
            ' point.
            sACNSender.Dispose()
            sACNSender = Nothing
            dyntimer.Dispose()
            dyntimer = Nothing
            ltimer.Dispose()
            ltimer = Nothing
            pn.Dispose()
            pn = Nothing
            If jetzt IsNot Nothing Then
                jetzt.Dispose()
                jetzt = Nothing
            End If
        End If
    End Sub
#End Region

#Region "constructor-defaults"
    ''' <summary>
    ''' Opens the sACN socket through Lichtsenden.Open_sACN, joins ten multicast groups and starts
    ''' the receiver. If opening fails, it reports a network error, disposes the view and gives back
    ''' the messagelock count taken in the constructor, then returns before anything else runs.
    ''' </summary>
    Private Sub Lichtempfangen_Load()
        ' Created before the socket so dispose can release it on the failure path.
        sACNSender = New ListView
        Try
            sACNsocket = Lichtsenden.Open_sACN()
        Catch ex As System.Net.Sockets.SocketException
            MsgBox(ex.Message.ToString + vbNewLine + My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            Helper.CCoreHelper.DebugPrint("SocketException 0x9009F: " + ex.ToString)
            Return
        Catch ex As NullReferenceException
            MsgBox(ex.Message.ToString + vbNewLine + My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900A0: " + ex.ToString)
            Return
        Catch ex As Exception
            MsgBox(ex.Message.ToString + vbNewLine + My.Resources.Strings.Str_Moeglicherweise_ist_ein, MsgBoxStyle.Critical, My.Resources.Strings.Str_Netzwerkfehler)
            Dispose()
            Mainform.messagelock -= 1
            Helper.CCoreHelper.DebugPrint("Exception 0x900A1: " + ex.ToString)
            Return
        End Try

        For i As Short = 0 To 9
            Dim uni As Long = i + Mainform.Programmeinstellungen.sACNRange_Start
            Dim u1 As Byte = CByte(((uni) And 65280) / 256) 'Hi
            Dim u2 As Byte = (uni) And 255 'Lo
            joinfield(i) = ("239.255." + u1.ToString + "." + u2.ToString)
            u2 = 0
            u1 = 0
            uni = 0
            Try
                sACNsocket.JoinMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
            Catch ex As System.Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x900A2: " + ex.ToString)
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900A3: " + ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x900A4: " + ex.ToString)
            End Try
        Next
        ' Starts the receiver only after the groups are joined.
        sACN_Listen(True)

        ' Focus on the tree lets Enter and Escape reach tbox_KeyDown right away.
        tbox.Focus()

        ' A synthetic left click at (1,1) takes the node at the top of the tree as shownode, if
        ' there is one, so the grid can start without a user click.
        tbox_MouseDown(tbox, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 1))
    End Sub

    ''' <summary>
    ''' A left click sets shownode to the node under the pointer, or Nothing on empty space; the
    ''' call is late bound on sender.
    ''' </summary>
    Private Sub tbox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If sender IsNot Nothing Then
                Try
                    shownode = sender.GetNodeAt(e.X, e.Y)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900A5: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900A6: " + ex.ToString)
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Enter takes the selected node as shownode. Escape closes the view by the same steps and
    ''' messagelock rule as pn_keydown, but the panel is not hidden first and jetzt is left for
    ''' dispose to stop.
    ''' </summary>
    Private Sub tbox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then

            If sender IsNot Nothing Then
                Try
                    shownode = sender.selectednode
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900A7: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900A8: " + ex.ToString)
                End Try

            End If
        ElseIf e.KeyCode = Keys.Escape Then
            If Mainform.exist_inputtext_window = True Then
                Exit Sub
            End If
            If Mainform.messagelock <> 1 Then
                Exit Sub
            Else
                Mainform.messagelock -= 1
            End If
            Try
                For i As Short = 0 To 9
                    sACNsocket.DropMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
                Next
            Catch ex As System.Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x900A9: " + ex.ToString)
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900AA: " + ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x900AB: " + ex.ToString)
            Finally
                Try
                    Operate_sACN_Timer.Enabled = False
                    _running = False
                    Try
                        sACNsocket.Close()
                    Catch ex As System.Net.Sockets.SocketException
                        Helper.CCoreHelper.DebugPrint("SocketException 0x900AC: " + ex.ToString)
                    Catch ex As NullReferenceException
                        Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900AD: " + ex.ToString)
                    Catch ex As Exception
                        Helper.CCoreHelper.DebugPrint("Exception 0x900AE: " + ex.ToString)
                    End Try

                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x900AF: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900B0: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900B1: " + ex.ToString)
                End Try
            End Try
            Mainform.TreeView1.SelectedNode = Nothing
            Mainform.Picture1.Visible = False
            _running = False
            dispose(True)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus to OK, which fires TB_sAcn_Leave and so validates the text; Escape closes
    ''' the view as in tbox_KeyDown.
    ''' </summary>
    Private Sub TB_sAcn_Keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Btn_OK.Focus()
        ElseIf e.KeyCode = Keys.Escape Then
            If Mainform.exist_inputtext_window = True Then
                Exit Sub
            End If
            If Mainform.messagelock <> 1 Then
                Exit Sub
            Else
                Mainform.messagelock -= 1
            End If
            Try
                For i As Short = 0 To 9
                    sACNsocket.DropMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
                Next
            Catch ex As System.Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x900B2: " + ex.ToString)
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900B3: " + ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x900B4: " + ex.ToString)
            Finally
                Try
                    Operate_sACN_Timer.Enabled = False
                    _running = False
                    Try
                        sACNsocket.Close()
                    Catch ex As System.Net.Sockets.SocketException
                        Helper.CCoreHelper.DebugPrint("SocketException 0x900B5: " + ex.ToString)
                    Catch ex As NullReferenceException
                        Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900B6: " + ex.ToString)
                    Catch ex As Exception
                        Helper.CCoreHelper.DebugPrint("Exception 0x900B7: " + ex.ToString)
                    End Try

                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x900B8: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900B9: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900BA: " + ex.ToString)
                End Try
            End Try
            Mainform.TreeView1.SelectedNode = Nothing
            Mainform.Picture1.Visible = False
            _running = False
            dispose(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs only while this view holds the single messagelock count. Invalid text is reset to 1,
    ''' also written to Mainform.senden_univ_acn. No groups are rejoined here; only Btn_OK does
    ''' that.
    ''' </summary>
    Private Sub TB_sAcn_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Mainform.messagelock > 1 Then Exit Sub
        ' And binds before Or, so the test is (Val gives 0 and the text is not literally 0) Or
        ' (above 65279) Or (below 1); the literal 0 still fails the last test.
        If Val(TB_sAcn.Text) = 0 And Not TB_sAcn.Text.Equals("0") Or Val(TB_sAcn.Text) > 65279 Or Val(TB_sAcn.Text) < 1 Then
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Wert_ausserhalb_des_Definitionsbereiches, 1500, Color.LightPink)
            TB_sAcn.Text = "1"
            Mainform.senden_univ_acn = "1"
        End If
        ' The label shows start + 9: a start of 100 gives 109.
        Lb_sACN2.Text = (My.Resources.Strings.Str_bis + (Val(TB_sAcn.Text) + 9).ToString)
    End Sub

    ''' <summary>
    ''' Each notch moves the start by wheelmax cubed: slow turning leaves wheelmax at 1 (step 1),
    ''' while three notches in one 100 ms window raise wheelcounter to 4, so steps in the next
    ''' window are 64. Clamped to 1..65279; only the text changes until OK is pressed.
    ''' </summary>
    Private Sub TB_sAcn_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Delta < 0 Then
            TB_sAcn.Text = (Val(TB_sAcn.Text) - (wheelmax * wheelmax * wheelmax)).ToString
            If (Val(TB_sAcn.Text)) <= 0 Then TB_sAcn.Text = "1"
        ElseIf e.Delta > 0 Then
            TB_sAcn.Text = (Val(TB_sAcn.Text) + (wheelmax * wheelmax * wheelmax)).ToString
            If (Val(TB_sAcn.Text)) > 65279 Then TB_sAcn.Text = "65279"
        End If
        Lb_sACN2.Text = (My.Resources.Strings.Str_bis + (Val(TB_sAcn.Text) + 9).ToString)
        wheelcounter += 1
    End Sub

#End Region

#Region "sACN"
    ''' <summary>
    ''' False stops the drain timer and clears _running, so the receiver loop ends after its current
    ''' Receive. True starts a new receiver thread and the 500 ms drain timer, and raises Sock_Error
    ''' if starting fails.
    ''' </summary>
    Public Function sACN_Listen(ByVal start As Boolean) As Boolean
        Select Case start
            Case False
                Operate_sACN_Timer.Enabled = False
                Helper.CCoreHelper.DebugPrint("thd_sACN is " + thd_sACN.ThreadState.ToString)
                _running = False
                Return False
            Case True
                Try
                    thd_sACN = New System.Threading.Thread(AddressOf Get_sACNData)
                    thd_sACN.Start()
                    Helper.CCoreHelper.DebugPrint("thd_sACN is " + thd_sACN.ThreadState.ToString)
                    Operate_sACN_Timer.Enabled = True 'enable
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900BB: " + ex.ToString)
                    RaiseEvent Sock_Error("LISTEN ERROR" + vbNewLine + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900BC: " + ex.ToString)
                    RaiseEvent Sock_Error("LISTEN ERROR" + vbNewLine + ex.ToString)
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Receiver thread body: blocks on Receive and keeps packets of at least 13 bytes whose bytes 4
    ''' to 12 spell ASC-E1.17, storing each in the next ring slot. Any receive exception, including
    ''' the one from closing the socket, ends the thread.
    ''' </summary>
    Private Sub Get_sACNData()
        Try
            Do
                ' Receive overwrites this endpoint with the sender's address and port; its
                ' starting value does not filter packets.
                Dim epoint As New System.Net.IPEndPoint(System.Net.IPAddress.Parse("239.255.0.3"), 5568)
                packetcounter += 1

                Dim sdata() As Byte
                Dim sdata_temp(1500) As Byte
                Dim temp As String
                Dim receivedata As String
                Try
                    ' Blocks until a datagram arrives; closing the socket is what breaks the
                    ' thread out of this wait.
                    sdata = sACNsocket.Receive(epoint)
                    temp = epoint.Address.ToString
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900BD: " + ex.ToString)
                    sdata = Nothing
                    sdata_temp = Nothing
                    temp = Nothing
                    epoint = Nothing
                    Exit Do
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900BE: " + ex.ToString)
                    sdata = Nothing
                    sdata_temp = Nothing
                    temp = Nothing
                    epoint = Nothing
                    Exit Do
                End Try

                ' Short packets are skipped before bytes 4 to 12 are read.
                If sdata Is Nothing OrElse sdata.Length < 13 Then
                    sdata = Nothing
                    sdata_temp = Nothing
                    temp = Nothing
                    epoint = Nothing
                    Continue Do
                End If

                receivedata = ""
                For i As Short = 4 To 12
                    receivedata += Chr(sdata(i))
                Next
                If Not receivedata = "ASC-E1.17" Then
                    receivedata = Nothing
                    sdata = Nothing
                    sdata_temp = Nothing
                    temp = Nothing
                    epoint = Nothing
                    Continue Do

                End If
                Dim ipadr As Net.IPAddress = Net.IPAddress.Parse(temp)

                ' Copies into a fresh 1501-byte buffer, so longer packets are cut at 1501 bytes;
                ' the sender's four address bytes then overwrite 1491 to 1494, where the drain
                ' timer reads them back.
                Array.Copy(sdata, 0, sdata_temp, 0, Math.Min(sdata.Length, sdata_temp.Length))
                Dim bipd() As Byte = ipadr.GetAddressBytes
                Array.Copy(bipd, 0, sdata_temp, 1491, 4)


                ' A new buffer per packet means the drain timer never sees a buffer being filled;
                ' only the slot reference is swapped under the lock.
                SyncLock Me
                    tagging(index).sACNprot = sdata_temp
                End SyncLock

                ' Ring of 2000 slots: after 1999 comes 0, and a slot not yet drained is
                ' overwritten if more than 2000 packets arrive between drain ticks.
                index += 1
                If index = 2000 Then
                    index = 0
                End If

                ' Yields the rest of the time slice to other threads.
                Threading.Thread.Sleep(0)

                bipd = Nothing
                ipadr = Nothing
                receivedata = Nothing
                sdata = Nothing
                sdata_temp = Nothing
                temp = Nothing
                epoint = Nothing
            Loop While _running = True

        Catch ex As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900BF: " + ex.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x900C0: " + ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Drains ring slots from tempindex up to a snapshot of index into sACNSender. If the writer
    ''' has wrapped, only slots up to 1999 are drained now and tempindex restarts at 0: tempindex
    ''' 1995 with index 3 drains 1995 to 1999 on this tick and 0 to 2 on the next. When index is
    ''' exactly 0 the tick does nothing.
    ''' </summary>
    Private Sub Operate_sACN_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ind As Integer = index

        If ind <> 0 Then
            Dim iparr(3) As Byte
            If ind < tempindex Then ind = 2000
            Dim tmpstr As String
            If ind > tempindex Then

                For i As Integer = tempindex To ind - 1
                    ' Mainform's progress value steps once per packet and wraps from 99 to 0.
                    Mainform.progressbar1_value += 1
                    If Mainform.progressbar1_value = 100 Then Mainform.progressbar1_value = 0
                    Dim copied As Byte() = New Byte(1500) {}
                    Array.Copy(tagging(i).sACNprot, copied, tagging(i).sACNprot.Length)
                    Dim ident As Byte() = New Byte(1) {}
                    Dim opcode As Byte() = New Byte(1) {}
                    ' Sender address placed at 1491 to 1494 by the receiver thread.
                    Array.Copy(tagging(i).sACNprot, 1491, iparr, 0, 4)
                    Dim test As New Net.IPAddress(iparr)
                    tmpstr = test.ToString
                    ' Protocol debug log line with the current seconds and the sender address.
                    Helper.CCoreHelper.ProtDebugPrint("sACN            " + Helper.CCoreHelper.GetSec(), Net.IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(tmpstr)).ToString)

                    Dim lines As New ListViewItem
                    Dim lines2 As New taggerstruct
                    ' The value at offset 18 selects the layout: 3 means Draft, with priority at
                    ' byte 76 and start code at 85; anything else is read as Release, with
                    ' priority at 108 and start code at 125.
                    Dim mbt As Long = Mainform.MakeInt32(tagging(i).sACNprot, 18)
                    Dim sACN As New Protocol.sACN_DMX(tagging(i).sACNprot)
                    If mbt = 3 Then
                        lines.Text = Helper.CCoreHelper.NormIP(tmpstr) + "  Univ:" + sACN.Universe.ToString + "  Pri:" + tagging(i).sACNprot(76).ToString + "  Start:0x" + Hexx(tagging(i).sACNprot(84 + 1)) + " (  sACN Draft )"
                    Else
                        lines.Text = Helper.CCoreHelper.NormIP(tmpstr) + "  Univ:" + sACN.Universe.ToString + "  Pri:" + tagging(i).sACNprot(108).ToString + "  Start:0x" + Hexx(tagging(i).sACNprot(124 + 1)) + " (  sACN Release )"
                    End If

                    ' Receive time in MyTimer units; the 8-unit expiry compares against this.
                    lines2.time = Helper.CCoreHelper.MyTimer

                    lines2.sACN = tagging(i).sACNprot
                    lines.Tag = lines2
                    ' Sources are keyed by the whole summary line, so a change of priority or
                    ' start code from the same sender and universe makes a new entry while the old
                    ' one ages out. A match refreshes that entry's packet and time; each
                    ' non-matching entry older than 8 MyTimer units is removed along the way.
                    Dim gleich As Boolean = False
                    For Each item As ListViewItem In sACNSender.Items
                        Dim comp As String = lines.Text
                        If item.Text = comp Then
                            gleich = True
                            Dim dmx_out As New taggerstruct
                            dmx_out = item.Tag
                            dmx_out.time = Helper.CCoreHelper.MyTimer
                            dmx_out.sACN = tagging(i).sACNprot
                            item.Tag = dmx_out
                            dmx_out = Nothing
                        Else
                            Dim liste_out As New taggerstruct
                            liste_out = item.Tag
                            If liste_out.time < Helper.CCoreHelper.MyTimer - 8 Then item.Remove()
                            liste_out = Nothing
                        End If

                    Next
                    If Not gleich Then sACNSender.Items.Add(lines)
                    gleich = False

                    sACN = Nothing
                    lines2 = Nothing
                    lines = Nothing
                    test = Nothing
                    ident = Nothing
                    opcode = Nothing
                    copied = Nothing

                Next
            End If
            ' A final sweep removes each source not refreshed in the last 8 units, also when no
            ' new packets arrived in this range.
            For Each item As ListViewItem In sACNSender.Items
                If item.Tag.time + 8 < Helper.CCoreHelper.MyTimer Then
                    item.Remove()
                End If
            Next

            ' The next tick starts where this one stopped; 2000 becomes 0 to match the writer's
            ' wrap.
            tempindex = ind
            If tempindex = 2000 Then
                tempindex = 0
            End If

            tmpstr = Nothing
            iparr = Nothing
        End If

        ind = Nothing
    End Sub


#End Region

#Region "timers"

    ''' <summary>
    ''' X button: the same close steps as Escape, under the same messagelock rule.
    ''' </summary>
    Private Sub Button_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Mainform.exist_inputtext_window = True Then
            Exit Sub
        End If
        If Mainform.messagelock <> 1 Then
            Exit Sub
        Else
            Mainform.messagelock -= 1
        End If
        Helper.CCoreHelper.DebugPrint("Mainform.messagelock37=" + Mainform.messagelock.ToString)
        Try
            For i As Short = 0 To 9
                sACNsocket.DropMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
            Next
        Catch ex As System.Net.Sockets.SocketException
            Helper.CCoreHelper.DebugPrint("SocketException 0x900C1: " + ex.ToString)
        Catch ex As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900C2: " + ex.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x900C3: " + ex.ToString)
        Finally
            Try
                Operate_sACN_Timer.Enabled = False
                _running = False
                Try
                    sACNsocket.Close()
                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x900C4: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900C5: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900C6: " + ex.ToString)
                End Try

            Catch ex As System.Net.Sockets.SocketException
                Helper.CCoreHelper.DebugPrint("SocketException 0x900C7: " + ex.ToString)
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900C8: " + ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x900C9: " + ex.ToString)
            End Try
        End Try
        Mainform.TreeView1.SelectedNode = Nothing
        Mainform.Picture1.Visible = False
        _running = False
        dispose(True)
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Val(TB_sAcn.Text) < 1 Or Val(TB_sAcn.Text) > 65270 Then
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Erlaubte_Werte + "1..65270", 1500, Color.Pink)
            TB_sAcn.Text = sAcnUniv.ToString
            Exit Sub
        Else
            sAcnUniv = Val(TB_sAcn.Text)
            For i As Short = 0 To 9
                Try
                    sACNsocket.DropMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x900CA: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900CB: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900CC: " + ex.ToString)
                End Try
            Next

            ' Rebuilds the addresses from the new start, as in Lichtempfangen_Load.
            For i As Short = 0 To 9
                Dim uni As Long = i + sAcnUniv
                Dim u1 As Byte = CByte(((uni) And 65280) / 256) 'Hi
                Dim u2 As Byte = (uni) And 255 'Lo
                joinfield(i) = ("239.255." + u1.ToString + "." + u2.ToString)
                u2 = 0
                u1 = 0
                uni = 0

                Try
                    sACNsocket.JoinMulticastGroup(System.Net.IPAddress.Parse(joinfield(i)))
                Catch ex As System.Net.Sockets.SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x900CD: " + ex.ToString)
                Catch ex As NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900CE: " + ex.ToString)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x900CF: " + ex.ToString)
                End Try
            Next
        End If


    End Sub

    '---
    Private Sub ltimer_tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Every 100 ms merges both source lists into the tree by text: existing nodes take the
        ' latest Tag, missing texts become new nodes, and nodes found in neither list are removed,
        ' moving the selection to the first node or to Nothing. Exceptions are logged and the next
        ' tick tries again.
        Try
            For Each olditem As ListViewItem In _ArtDMX_liste.Items
                Dim bolNoItem As Boolean = False
                For Each newitem As TreeNode In tbox.Nodes
                    If newitem.Text = olditem.Text Then
                        newitem.Tag = olditem.Tag
                        bolNoItem = True
                        Exit For
                    End If
                Next
                If bolNoItem = False Then
                    Dim tbox_entry As New TreeNode(olditem.Text)
                    tbox_entry.Tag = olditem.Tag
                    tbox.Nodes.Add(tbox_entry)
                    tbox_entry = Nothing
                End If
                bolNoItem = False
            Next
            ' sACN entries are merged the same way; in addition, the selected one may be logged.
            For Each olditem As ListViewItem In sACNSender.Items
                Dim bolNoItem As Boolean = False
                For Each newitem As TreeNode In tbox.Nodes
                    If newitem.Text = olditem.Text Then
                        newitem.Tag = olditem.Tag
                        ' When the selected node is an sACN source and Debuglevel is above 0, one
                        ' line per tick is appended to dmx.log in the working directory.
                        If newitem.IsSelected And Mainform.Programmeinstellungen.Debuglevel > 0 Then
                            Dim puff_zu_puffer2 As String = olditem.Text.Split("(")(0) + "( " + System.DateTime.Now.TimeOfDay.ToString + " )___"
                            ' Reads the byte Debuglevel places after the Release-layout start code
                            ' at 125, so Debuglevel 1 picks the first slot after the start code.
                            Dim wert As Byte = CType(olditem.Tag, taggerstruct).sACN(125 + Mainform.Programmeinstellungen.Debuglevel)
                            ' Draws a bar in steps of 5: one asterisk for each step from 0 to the
                            ' value, then spaces up to 255, with a bar character wherever the
                            ' counter hits 126 to 130, the middle of the range; a value of 20
                            ' gives five asterisks before the spaces.
                            For i As Integer = 0 To wert Step 5
                                If i = 126 Or i = 127 Or i = 128 Or i = 129 Or i = 130 Then
                                    puff_zu_puffer2 += "|"
                                Else
                                    puff_zu_puffer2 += "*"
                                End If
                            Next
                            For i As Integer = wert + 1 To 255 Step 5
                                If i = 126 Or i = 127 Or i = 128 Or i = 129 Or i = 130 Then
                                    puff_zu_puffer2 += "|"
                                Else
                                    puff_zu_puffer2 += " "
                                End If
                            Next

                            puff_zu_puffer2 += "  |"

                            oldlogstr = puff_zu_puffer2
                            Using stream1 As FileStream = File.Open("dmx.log", FileMode.Append)
                                ' Each entry starts with CR LF and is written as ASCII.
                                Dim info As Byte() = New Byte() {13, 10}
                                stream1.Write(info, 0, info.Length)
                                Dim myencoding As New System.Text.ASCIIEncoding
                                Dim info2 As Byte() = myencoding.GetBytes(puff_zu_puffer2)
                                stream1.Write(info2, 0, info2.Length)
                                ' Above 1 MiB the log is copied to dmx<cnt>.log and deleted, so
                                ' the next write starts a new dmx.log. cnt starts at 0 for each
                                ' instance and skips names already taken. Paths are relative to
                                ' the current directory.
                                If stream1.Length > 1024 * 1024 Then
                                    stream1.Close()
                                    Do While File.Exists("dmx" + cnt.ToString + ".log")
                                        cnt += 1
                                    Loop
                                    File.Copy("dmx.log", "dmx" + cnt.ToString + ".log")
                                    cnt += 1
                                    File.Delete("dmx.log")
                                Else
                                    stream1.Close()
                                End If
                            End Using
                        End If
                        bolNoItem = True
                        Exit For
                    End If
                Next
                If bolNoItem = False Then
                    Dim tbox_entry As New TreeNode(olditem.Text)
                    tbox_entry.Tag = olditem.Tag
                    tbox.Nodes.Add(tbox_entry)
                    tbox_entry = Nothing
                End If
                bolNoItem = False
            Next
            For Each item As TreeNode In tbox.Nodes
                Dim gefunden As Boolean = False
                For Each item_loop_art As ListViewItem In _ArtDMX_liste.Items
                    If item.Text = item_loop_art.Text Then
                        gefunden = True
                    End If
                Next
                For Each item_loop_acn As ListViewItem In sACNSender.Items
                    If item.Text = item_loop_acn.Text Then
                        gefunden = True
                    End If
                Next

                If Not gefunden Then
                    item.Remove()
                    If tbox.Nodes.Count > 0 Then
                        tbox.SelectedNode = tbox.Nodes(0)
                        shownode = tbox.SelectedNode
                    Else
                        tbox.SelectedNode = Nothing
                        shownode = Nothing
                    End If
                End If
                gefunden = False
            Next
        Catch ex As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900D0: " + ex.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x900D1: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Needs both shownode and a tree selection, and the selection decides what is shown, so
    ''' arrow-key moves also change the source. The timer is off while the tick runs because
    ''' Application.DoEvents inside could otherwise re-enter it.
    ''' </summary>
    Private Sub dyntimer_tick(ByVal sender As Object, ByVal e As EventArgs)
        If shownode Is Nothing Then Exit Sub
        If tbox.SelectedNode Is Nothing Then Exit Sub

        dyntimer.Enabled = False
        Try
            shownode = tbox.SelectedNode

            ' The Tag's type name picks the decoder: Mainform's datenstruct is decoded as Art-Net
            ' from its art field, anything else as sACN from the sACN field of taggerstruct; both
            ' members are late bound.
            If shownode.Tag.ToString = "GaltaLio.Mainform+datenstruct" Then
                showprot = New Protocol.ArtDMX(shownode.Tag.art)
                Dim p As Short = 0
                Dim dmx_long(127) As Long
                For i As Short = 0 To 127
                    ' Packs channels 4i to 4i+3 big-endian: values 1, 2, 3, 4 give &H01020304 =
                    ' 16909060. Any change in the four repaints the whole cell.
                    dmx_long(i) = CLng(showprot.DMX(p)) * &H1000000
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot.DMX(p)) * &H10000)
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot.DMX(p)) * &H100)
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot.DMX(p)))
                    p += 1

                    If _DMX(i) <> dmx_long(i) Then
                        ' store or update values.
                        _DMX(i) = dmx_long(i)
                        ' After the four reads p is 4i+4, so p-4 to p-1 are the cell's zero-based
                        ' channels.
                        aktvalue1 = showprot.DMX(p - 4)
                        aktvalue2 = showprot.DMX(p - 3)
                        aktvalue3 = showprot.DMX(p - 2)
                        aktvalue4 = showprot.DMX(p - 1)
                        aktchannel1 = (p - 4)
                        aktchannel2 = (p - 3)
                        aktchannel3 = (p - 2)
                        aktchannel4 = (p - 1)
                        channelpaint = True
                        ' Cell i sits at column i mod 8 and row i \ 8, the same layout pn_paint
                        ' uses for its full grid.
                        Rechteck.X = 9 + 104 * GetX(i)
                        Rechteck.Y = 149 + 26 * GetY(i)

                        pn.Invalidate(Rechteck) ' update only the triggered window area

                        ' Lets the paint for this cell run now, before the next changed cell
                        ' overwrites the shared akt fields and channelpaint.
                        Application.DoEvents()

                    End If
                Next
            Else
                ' sACN branch: the same packing and cell repaint, using the stored packet of the
                ' selected source.
                showprot_sACN = New Protocol.sACN_DMX(shownode.Tag.sACN)
                Dim p As Short = 0
                Dim dmx_long(127) As Long
                For i As Short = 0 To 127
                    dmx_long(i) = CLng(showprot_sACN.DMX(p)) * &H1000000
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot_sACN.DMX(p)) * &H10000)
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot_sACN.DMX(p)) * &H100)
                    p += 1

                    dmx_long(i) = dmx_long(i) + (CLng(showprot_sACN.DMX(p)))
                    p += 1

                    If _DMX(i) <> dmx_long(i) Then
                        ' store or update values.
                        _DMX(i) = dmx_long(i)
                        aktvalue1 = showprot_sACN.DMX(p - 4)
                        aktvalue2 = showprot_sACN.DMX(p - 3)
                        aktvalue3 = showprot_sACN.DMX(p - 2)
                        aktvalue4 = showprot_sACN.DMX(p - 1)
                        aktchannel1 = (p - 4)
                        aktchannel2 = (p - 3)
                        aktchannel3 = (p - 2)
                        aktchannel4 = (p - 1)
                        channelpaint = True
                        Rechteck.X = 9 + 104 * GetX(i)
                        Rechteck.Y = 149 + 26 * GetY(i)

                        pn.Invalidate(Rechteck) ' update only the triggered window area

                        Application.DoEvents()

                    End If
                Next
            End If
        Catch ex As NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x900D2: " + ex.ToString)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x900D3: " + ex.ToString)
        End Try
        ' dispose may run during Application.DoEvents and set dyntimer to Nothing, hence the
        ' check.
        If dyntimer IsNot Nothing Then dyntimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Every 100 ms disables the panel while Mainform reports an open input text window and enables
    ''' it again afterwards.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)

        If _clickedOK = True Then
            pn.Visible = False
            jetzt.Dispose()
            _running = False
        Else
            If Mainform.exist_inputtext_window = True Then
                pn.Enabled = False
            Else
                If Mainform.exist_inputtext_window = False Then
                    pn.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every 100 ms the count of wheel events becomes the next step factor, and the count restarts
    ''' at 1.
    ''' </summary>
    Private Sub wheeltimer_lo_tick(ByVal sender As Object, ByVal e As System.EventArgs)
        wheelmax = wheelcounter
        wheelcounter = 1
    End Sub


    ''' <summary>
    ''' True from construction until a close path or sACN_Listen(False) clears it.
    ''' </summary>
    Public ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property

    'Screenmanagement for fake
    Public Sub Waittime(ByVal time As Integer)
        ' Busy loop of (time + 1) squared iterations with no effect but elapsed time; the loop
        ' counters are Short, so time must stay within Short range.
        For i As Short = 0 To time
            For ii As Short = 0 To time
                Dim summe As Integer = i + ii
            Next
        Next
    End Sub

#End Region

End Class
