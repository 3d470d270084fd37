' Shows a rounded pink prompt panel on top of Mainform that stands in for a message box, with one
' to three buttons chosen from the low four bits of a MsgBoxStyle-like value. The constructor
' builds and lays out the panel, wires the click, key, checkbox and timer handlers, and adds one
' to Mainform.messagelock. A button click stores the choice in a per-choice flag and in
' Mainform.longmessageresult, then takes the panel and timer down. Escape closes the panel without
' recording a choice. The 100 ms timer closes it when Button_OK or Button_Cancel is set from
' outside. Mainform.messagelock, Mainform.longmessageresult and Mainform.dont_ask are shared with
' the rest of the program.
#Region "Imports"

Imports System.ComponentModel
#End Region

Friend Class Ackn_class
#Region "Windows form designer"
	''' <summary>
	''' A Windows Forms timer, so OnTimedEvent runs on the UI thread alongside the click and key
	''' handlers and needs no locking. It is set to Nothing once the panel closes.
	''' </summary>
	Private WithEvents jetzt As New System.Windows.Forms.Timer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Private components As System.ComponentModel.IContainer
    Public WithEvents _taste_1 As System.Windows.Forms.Button
    Public WithEvents _taste_2 As System.Windows.Forms.Button
    Public WithEvents _taste_0 As System.Windows.Forms.Button

    Public WithEvents text_Renamed As System.Windows.Forms.Label
    Public WithEvents text_title As System.Windows.Forms.Label
	Public WithEvents dontask As System.Windows.Forms.CheckBox
	Private lb_dontask As System.Windows.Forms.Label
	Dim pn As New System.Windows.Forms.Panel
#End Region

    ''' <summary>
    ''' Only taste_Click and the Button_* property setters set these flags. They are never cleared
    ''' inside the class, so after a choice they keep reporting it.
    ''' </summary>
    Dim _clickedOK As Boolean
    Dim _clickedYes As Boolean
    Dim _clickedNo As Boolean
    Dim _clickedCancel As Boolean
    Dim _clickedAbort As Boolean
    Dim _clickedRetry As Boolean
    Dim _clickedIgnore As Boolean
    Dim _clickedDel As Boolean
    ''' <summary>
    ''' True from the end of the constructor until a click, Escape or the timer path closes the
    ''' panel. Dispose leaves it unchanged.
    ''' </summary>
    Dim _running As Boolean
    ''' <summary>
    ''' Holds the chosen MsgBoxResult as a number, or 8 for the delete choice of layout 15.
    ''' </summary>
    Dim retval As Short
    ''' <summary>
    ''' Low nibble of the buttons argument: 0 to 5 match the MsgBoxStyle button groups, and 14 and
    ''' 15 are layouts of this class. Values 6 to 13 hit no Case, so _taste_1 stays hidden and the
    ''' other two buttons show with empty text.
    ''' </summary>
    Dim butval As Short

    Public Sub New(ByVal prompt As String, ByVal prompt_title As String, ByVal dontaskflag As Boolean, Optional ByRef buttons As Object = Nothing)
        Dim p1 As String = prompt
        Dim p2 As String = prompt_title
        ' The panel width grows with the prompt length, so the 80- and 40-character caps bound the
        ' panel at 60 + 80*8 = 700 pixels.
        If p1.Length > 80 Then
            p1 = p1.Substring(0, 80)
        End If
        If p2.Length > 40 Then
            p2 = p2.Substring(0, 40)
        End If
        ' Only a "*" within the first 80 characters counts, because truncation runs first. The
        ' replacement text then drives the width calculation below.
        If p1.Contains("*") Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
            p1 = "Ein anderes GaltaLio hat Sie angepingt"
            p2 = "Achtung!"
        End If

        pn = New System.Windows.Forms.Panel
        pn.Name = "Ackn_class"

        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me._taste_1 = New System.Windows.Forms.Button()
        Me._taste_2 = New System.Windows.Forms.Button()
        Me._taste_0 = New System.Windows.Forms.Button()
        Me.text_Renamed = New System.Windows.Forms.Label()
        Me.text_title = New System.Windows.Forms.Label

        pn.Height = 96
        ' About 8 pixels per character plus margin. A 60-character prompt gives 60 + 480 = 540; a
        ' 30-character prompt gives 300, which is raised to the 400 minimum.
        pn.Width = 60 + p1.Length * 8
        If pn.Width < 400 Then
            pn.Width = 400
        End If

        ' Centers the panel on Mainform and lifts it 24 pixels. For a 1000x700 Mainform and a
        ' 400x96 panel this gives Left 300 and Top 350 - 48 - 24 = 278.
        pn.Left = Mainform.Width / 2 - pn.Width / 2
        pn.Top = Mainform.Height / 2 - pn.Height / 2 - 24
        ' The corner clipping uses the final width, so it must come after the minimum-width check.
        abrunden(pn, 0, 0, pn.Width, pn.Height, 20)

        Me.dontask = New CheckBox
        ' Checked is loaded before dontask_checkedchanged is attached further down, so this
        ' initial assignment does not write back to Mainform.dont_ask.
        Me.dontask.Checked = Mainform.dont_ask
        Me.dontask.Size = New System.Drawing.Size(16, 16)
        ' The checkbox and its label sit at fixed x positions that fit the 400-pixel minimum
        ' width. They do not move on wider panels.
        Me.dontask.Location = New System.Drawing.Point(385, 3)
        Me.pn.Controls.Add(dontask)
        Me.lb_dontask = New System.Windows.Forms.Label
        Me.lb_dontask.Text = "Don't ask"
        Me.lb_dontask.Location = New System.Drawing.Point(330, 3)
        Me.pn.Controls.Add(lb_dontask)
        Me.dontask.Visible = dontaskflag
        Me.lb_dontask.Visible = dontaskflag

        ' The panel is a child of Mainform rather than a separate window. BringToFront puts it
        ' above Mainform's existing controls.
        Mainform.Controls.Add(pn)
        pn.BackColor = System.Drawing.Color.Pink
        pn.Visible = True
        pn.BringToFront()

        pn.Controls.Add(Me._taste_1)
        pn.Controls.Add(Me._taste_2)
        pn.Controls.Add(Me._taste_0)

        _taste_1.Height = 30
        _taste_1.Width = (pn.Width / 5)
        _taste_1.Top = 30
        _taste_1.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(223, Byte), CType(227, Byte))
        _taste_1.Cursor = System.Windows.Forms.Cursors.Default
        _taste_1.Font = MyFont("Microsoft Sans Serif", 9.75!, CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle))
        _taste_1.ForeColor = System.Drawing.SystemColors.ControlText
        ' All three buttons are pn.Width / 5 wide and 5 pixels apart. For a 400-wide panel each is
        ' 80 wide, giving lefts of 75 (_taste_0), 160 (_taste_1) and 245 (_taste_2). This one is
        ' centered.
        _taste_1.Location = New System.Drawing.Point(pn.Width / 2 - _taste_1.Width / 2, 60)
        _taste_1.Name = "_taste_1"
        _taste_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_1.TabIndex = 3
        _taste_1.UseVisualStyleBackColor = False
        ' Hidden by default; only layouts 0, 2, 3 and 15 show the middle button.
        _taste_1.Visible = False

        _taste_2.Height = 30
        _taste_2.Width = (pn.Width / 5)
        _taste_2.Top = 30
        _taste_2.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(223, Byte), CType(227, Byte))
        _taste_2.Cursor = System.Windows.Forms.Cursors.Default
        _taste_2.Font = MyFont("Microsoft Sans Serif", 9.75!, CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle))
        _taste_2.ForeColor = System.Drawing.SystemColors.ControlText
        ' Starts 5 pixels to the right of the centered middle button's right edge.
        _taste_2.Location = New System.Drawing.Point(pn.Width / 2 + _taste_2.Width / 2 + 5, 60)
        _taste_2.Name = "_taste_2"
        _taste_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_2.TabIndex = 1
        _taste_2.UseVisualStyleBackColor = False

        _taste_0.Height = 30
        _taste_0.Width = (pn.Width / 5)
        _taste_0.Top = 30
        _taste_0.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(223, Byte), CType(227, Byte))
        _taste_0.Cursor = System.Windows.Forms.Cursors.Default
        _taste_0.Font = MyFont("Microsoft Sans Serif", 9.75!, CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle))
        _taste_0.ForeColor = System.Drawing.SystemColors.ControlText
        ' Ends 5 pixels left of the middle button's left edge, so the left and right buttons keep
        ' their places whether or not the middle one is shown.
        _taste_0.Location = New System.Drawing.Point(pn.Width / 2 - _taste_0.Width - _taste_0.Width / 2 - 5, 60)
        _taste_0.Name = "_taste_0"
        _taste_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_0.TabIndex = 0
        _taste_0.UseVisualStyleBackColor = False

        text_Renamed.BackColor = System.Drawing.Color.Transparent
        text_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        text_Renamed.Font = MyFont("Microsoft Sans Serif", 9.75!, CType(System.Drawing.FontStyle.Bold, System.Drawing.FontStyle))
        text_Renamed.ForeColor = System.Drawing.Color.Black
        text_Renamed.Name = "lb"
        text_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        text_Renamed.Size = New System.Drawing.Size(151, 17)
        text_Renamed.TabIndex = 9
        text_Renamed.Text = p1
        text_Renamed.Visible = True
        pn.Controls.Add(Me.text_Renamed)

        text_Renamed.Top = 33
        text_Renamed.Width = 671
        ' Centers the measured prompt text in the panel, not the 671-pixel label box. A
        ' 200-pixel-wide text in a 400-pixel panel gets Left 100.
        text_Renamed.Left = (pn.Width - System.Windows.Forms.TextRenderer.MeasureText(p1, text_Renamed.Font).Width) / 2
        text_Renamed.BringToFront()

        text_title.BackColor = System.Drawing.Color.Transparent
        text_title.Cursor = System.Windows.Forms.Cursors.Default
        text_title.Font = MyFont("Microsoft Sans Serif", 12!, CType(System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle))
        text_title.ForeColor = System.Drawing.Color.Black
        text_title.Name = "lbt"
        text_title.RightToLeft = System.Windows.Forms.RightToLeft.No
        text_title.Size = New System.Drawing.Size(151, 27)
        text_title.TabIndex = 999
        text_title.Text = p2
        text_title.Visible = True
        pn.Controls.Add(Me.text_title)

        text_title.Top = 3
        text_title.Width = 171
        ' Same centering as the prompt, measured with the larger underlined title font.
        text_title.Left = (pn.Width - System.Windows.Forms.TextRenderer.MeasureText(p2, text_title.Font).Width) / 2
        text_title.BringToFront()

        ' With no argument, Nothing And &HFFF0 is 0, so the value becomes MsgBoxStyle.OkOnly (0)
        ' and a single OK button is shown.
        If IsNothing(buttons) Then
            buttons = (buttons And &HFFF0S) Or MsgBoxStyle.OkOnly
        End If
        ' Only the low four bits pick the button layout; any higher MsgBoxStyle bits in the
        ' argument are ignored here.
        butval = buttons And &HFS

        ' Each case sets the visible buttons, their captions and which one gets focus. taste_Click
        ' must map the same case and button index to the matching result.
        Select Case butval
            Case 0
                _taste_0.Visible = False
                _taste_1.Visible = True
                _taste_2.Visible = False
                _taste_1.Text = "OK"
                _taste_1.Focus()
            Case 1
                _taste_0.Visible = True
                _taste_1.Visible = False
                _taste_2.Visible = True
                _taste_0.Text = "OK"
                _taste_2.Text = My.Resources.Strings.Str_Abbruch
                _taste_2.Focus()
            Case 4
                _taste_0.Visible = True
                _taste_1.Visible = False
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
                _taste_2.Text = My.Resources.Strings.Str_Nein
                _taste_2.Focus()
            Case 5
                _taste_0.Visible = True
                _taste_1.Visible = False
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Wiederholen
                _taste_2.Text = My.Resources.Strings.Str_Abbruch
                _taste_2.Focus()

            Case 2
                _taste_0.Visible = True
                _taste_1.Visible = True
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Abbruch
                _taste_1.Text = My.Resources.Strings.Str_Wiederholen
                _taste_2.Text = My.Resources.Strings.Str_Ignorieren
                _taste_0.Focus()
            Case 3
                _taste_0.Visible = True
                _taste_1.Visible = True
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
                _taste_1.Text = My.Resources.Strings.Str_Nein
                _taste_2.Text = My.Resources.Strings.Str_Abbruch
                _taste_2.Focus()
            ' Single OK shown on the left button instead of the centered one used by layout 0.
            Case 14
                _taste_0.Visible = True
                _taste_1.Visible = False
                _taste_2.Visible = False
                _taste_0.Text = "OK"
                _taste_0.Focus()
            ' Yes / No / delete layout; the third button's result is handled as value 8 in
            ' taste_Click.
            Case 15
                _taste_0.Visible = True
                _taste_1.Visible = True
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
                _taste_1.Text = My.Resources.Strings.Str_Nein
                _taste_2.Text = My.Resources.Strings.Str_loeschen1
                _taste_1.Focus()


        End Select
        text_Renamed.Text = p1
        ' Handlers are attached only after the layout is complete, so no click, key or tick can
        ' reach a half-built panel.
        AddHandler jetzt.Tick, AddressOf Me.OnTimedEvent
        AddHandler _taste_0.Click, AddressOf Me.taste_Click
        AddHandler _taste_1.Click, AddressOf Me.taste_Click
        AddHandler _taste_2.Click, AddressOf Me.taste_Click

        AddHandler _taste_0.KeyDown, AddressOf Me.taste_keydown
        AddHandler _taste_1.KeyDown, AddressOf Me.taste_keydown
        AddHandler _taste_2.KeyDown, AddressOf Me.taste_keydown

        AddHandler dontask.CheckedChanged, AddressOf Me.dontask_checkedchanged
        ' Timer ticks every 0.1 s.
        jetzt.Interval = 100 '0.1s
        jetzt.Enabled = True
        _running = True
        ' Every constructed panel adds one to messagelock. A button click, Escape or the timer
        ' closing the panel takes it back off; Dispose does not.
        Mainform.messagelock += 1
        Helper.CCoreHelper.DebugPrint("Mainform.messagelock25=" & Mainform.messagelock.ToString)
    End Sub

    ''' <summary>
    ''' Returns the pixel width of s drawn in fn, the same TextRenderer measurement used inline for
    ''' centering the prompt and title.
    ''' </summary>
    Private Function MeasureText(ByVal s As String, ByVal fn As System.Drawing.Font) As Integer
        Dim tx As Integer
        tx = System.Windows.Forms.TextRenderer.MeasureText(s, fn).Width
        Return tx
    End Function

    ''' <summary>
    ''' taste_Click already clears _running and disposes the timer itself, so this branch acts only
    ''' when Button_OK or Button_Cancel is set through the properties while the panel is running. It
    ''' hides the panel but does not dispose it.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        If _running Then
            If (_clickedOK Or _clickedCancel) Then
                pn.Visible = False
                jetzt.Dispose()
                jetzt = Nothing
                Mainform.messagelock -= 1
                _running = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape on any of the three buttons closes the panel without setting a result flag or
    ''' Mainform.longmessageresult, so callers see no choice made. It still takes back the
    ''' messagelock count.
    ''' </summary>
    Private Sub taste_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _running = False
            pn.Visible = False
            pn.Dispose()
            pn = Nothing
            jetzt.Dispose()
            jetzt = Nothing
            Mainform.messagelock -= 1
            Helper.CCoreHelper.DebugPrint("Mainform.messagelock26=" & Mainform.messagelock.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Turns the sender's name into a button index (0 left, 1 middle, 2 right). An unmatched name
    ''' leaves the index at 0. The index is then combined with butval to pick the result.
    ''' </summary>
    Private Sub taste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim taste As Short
        Select Case eventSender.name
            Case "_taste_0"
                taste = 0
            Case "_taste_1"
                taste = 1
            Case "_taste_2"
                taste = 2
        End Select


        ' Butval 14 shows a single OK button, so it shares the OK branch of butval 0.
        Select Case butval
            Case 0, 14
                retval = MsgBoxResult.Ok
                Mainform.longmessageresult = MsgBoxResult.Ok
                _clickedOK = True
            ' In two-button layouts a non-zero index always means the right button, since the
            ' middle one is hidden.
            Case 1
                If taste = 0 Then
                    retval = MsgBoxResult.Ok
                    Mainform.longmessageresult = MsgBoxResult.Ok
                    _clickedOK = True
                Else
                    retval = MsgBoxResult.Cancel
                    Mainform.longmessageresult = MsgBoxResult.Cancel
                    _clickedCancel = True
                End If
            Case 4
                If taste = 0 Then
                    retval = MsgBoxResult.Yes
                    Mainform.longmessageresult = MsgBoxResult.Yes
                    _clickedYes = True
                Else
                    retval = MsgBoxResult.No
                    Mainform.longmessageresult = MsgBoxResult.No
                    _clickedNo = True
                End If
            Case 5
                If taste = 0 Then
                    retval = MsgBoxResult.Retry
                    Mainform.longmessageresult = MsgBoxResult.Retry
                    _clickedRetry = True
                Else
                    retval = MsgBoxResult.Cancel
                    Mainform.longmessageresult = MsgBoxResult.Cancel
                    _clickedCancel = True
                End If
            Case 2
                If taste = 0 Then
                    retval = MsgBoxResult.Abort
                    Mainform.longmessageresult = MsgBoxResult.Abort
                    _clickedAbort = True
                ElseIf taste = 1 Then
                    retval = MsgBoxResult.Retry
                    Mainform.longmessageresult = MsgBoxResult.Retry
                    _clickedRetry = True
                Else
                    retval = MsgBoxResult.Ignore
                    Mainform.longmessageresult = MsgBoxResult.Ignore
                    _clickedIgnore = True
                End If
            Case 3
                If taste = 0 Then
                    retval = MsgBoxResult.Yes
                    Mainform.longmessageresult = MsgBoxResult.Yes
                    _clickedYes = True
                ElseIf taste = 1 Then
                    retval = MsgBoxResult.No
                    Mainform.longmessageresult = MsgBoxResult.No
                    _clickedNo = True
                Else
                    retval = MsgBoxResult.Cancel
                    Mainform.longmessageresult = MsgBoxResult.Cancel
                    _clickedCancel = True
                End If
            Case 15
                If taste = 0 Then
                    retval = MsgBoxResult.Yes
                    Mainform.longmessageresult = MsgBoxResult.Yes
                    _clickedYes = True
                ElseIf taste = 1 Then
                    retval = MsgBoxResult.No
                    Mainform.longmessageresult = MsgBoxResult.No
                    _clickedNo = True
                Else
                    ' 8 lies one past MsgBoxResult.No (7), so it cannot be confused with any
                    ' standard result. It marks the delete button.
                    retval = 8
                    Mainform.longmessageresult = 8
                    _clickedDel = True
                End If

        End Select
        taste = 0
        ' Every path through the Select reaches this decrement, so exactly one click is counted
        ' against the increment in the constructor. A click after the panel is gone cannot happen,
        ' because the panel and its buttons are disposed right below.
        Mainform.messagelock -= 1
        Helper.CCoreHelper.DebugPrint("Mainform.messagelock27=" & Mainform.messagelock.ToString)
        pn.Dispose()
        pn = Nothing
        jetzt.Dispose()
        jetzt = Nothing
        _running = False
    End Sub
    ''' <summary>
    ''' Clips was to a rounded rectangle. Each arc is drawn in a radius-by-radius square, so the
    ''' visible corner has diameter radius (20 gives a 10-pixel corner). GraphicsPath joins each
    ''' line end to the next arc start with a straight segment. was is late-bound, so it must expose
    ''' a Region property.
    ''' </summary>
    Private Sub abrunden(ByVal was As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        gp.AddLine(x + radius, y, x + width - radius, y)
        gp.AddArc(x + width - radius, y, radius, radius, 270, 90)
        gp.AddLine(x + width, y + radius, x + width, y + height - radius)
        gp.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90)
        gp.AddLine(x + width - radius, y + height, x + radius, y + height)
        gp.AddArc(x, y + height - radius, radius, radius, 90, 90)
        gp.AddLine(x, y + height - radius, x, y + radius)
        gp.AddArc(x, y, radius, radius, 180, 90)
        gp.CloseFigure()

        ' The path is disposed only after the Region has been built from it.
        was.region = New Region(gp)
        gp.Dispose()
    End Sub

    ''' <summary>
    ''' Hides the panel and stops the timer but leaves the panel in Mainform's controls, leaves
    ''' _running unchanged and does not touch messagelock. Any path may have already set pn or jetzt
    ''' to Nothing, hence the checks.
    ''' </summary>
    Public Sub Dispose()
        If pn IsNot Nothing Then
            pn.Visible = False
        End If
        If jetzt IsNot Nothing Then
            jetzt.Dispose()
            jetzt = Nothing
        End If
    End Sub

    Public Property Button_OK() As Boolean

        Get
            Button_OK = _clickedOK
        End Get

        Set(ByVal Value As Boolean)
            _clickedOK = Value
        End Set

    End Property

    Public Property Button_No() As Boolean

        Get
            Button_No = _clickedNo
        End Get

        Set(ByVal Value As Boolean)
            _clickedNo = Value
        End Set

    End Property

    Public Property Button_Cancel() As Boolean

        Get
            Button_Cancel = _clickedCancel
        End Get

        Set(ByVal Value As Boolean)
            _clickedCancel = Value
        End Set

    End Property
    ''' <summary>
    ''' Becomes False once a click, Escape or the timer path has closed the panel.
    ''' </summary>
    ReadOnly Property Running() As Boolean

        Get
            Running = _running
        End Get

    End Property

    Public Property Button_Yes() As Boolean

        Get
            Button_Yes = _clickedYes
        End Get

        Set(ByVal Value As Boolean)
            _clickedYes = Value
        End Set

    End Property
    Public Property Button_Del() As Boolean

        Get
            Button_Del = _clickedDel
        End Get

        Set(ByVal Value As Boolean)
            _clickedDel = Value
        End Set

    End Property
    Public Property Button_Retry() As Boolean

        Get
            Button_Retry = _clickedRetry
        End Get

        Set(ByVal Value As Boolean)
            _clickedRetry = Value
        End Set

    End Property
    Public Property Button_Abort() As Boolean

        Get
            Button_Abort = _clickedAbort
        End Get

        Set(ByVal Value As Boolean)
            _clickedAbort = Value
        End Set

    End Property
    Public Property Button_Ignore() As Boolean

        Get
            Button_Ignore = _clickedIgnore
        End Get

        Set(ByVal Value As Boolean)
            _clickedIgnore = Value
        End Set

    End Property

    ''' <summary>
    ''' Writes the checkbox state straight into the shared Mainform.dont_ask. The setting therefore
    ''' carries over to every later panel, whose checkbox is initialised from it.
    ''' </summary>
    Private Sub dontask_checkedchanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        If dontask.Checked Then
            Mainform.dont_ask = True
        Else
            Mainform.dont_ask = False
        End If

    End Sub

End Class
