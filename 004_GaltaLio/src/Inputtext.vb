''' <summary>
''' Shows a text-entry panel on top of Mainform, with a text box, a 0 to 100 speed slider, a main
''' button and an X button in a hand-painted header, and reports the user's choice through
''' Mainform.longmessageresult and the Button_* flags. The constructor loads the saved text and
''' speed from two values under HKEY_CURRENT_USER into Mainform.messagetext and Mainform.speed,
''' builds the controls, and picks the main button's caption from the low four bits of the buttons
''' argument. It then starts a 100 ms timer and takes a count on Mainform.messagelock. A click goes
''' to taste_Click, which maps the button and mode to a result, saves text and speed in mode 1,
''' gives the count back and disposes. A timer tick closes the panel instead when the OK or Cancel
''' flag is set from outside, and dispose detaches the handlers, frees the controls and clears
''' Mainform.exist_inputtext_window.
''' </summary>
Friend Class Inputtext
    Implements IDisposable
    ''' <summary>
    ''' Receives the result of each click in taste_Click, alongside Mainform.longmessageresult.
    ''' </summary>
    Dim retval As Short
    ''' <summary>
    ''' Low four bits of the buttons argument. They choose the main button's caption in the
    ''' constructor and how taste_Click reads a click, e.g. 17 And 15 gives 1, the text-entry mode.
    ''' </summary>
    Dim butval As Short
    ''' <summary>
    ''' Scratch holder for the two registry reads in the constructor; Nothing means the value was
    ''' absent.
    ''' </summary>
    Dim regval As String
    ''' <summary>
    ''' Polls every 100 ms for an OK or Cancel flag; it is set to Nothing once released, so later
    ''' code checks it before use.
    ''' </summary>
    Private WithEvents jetzt As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    ''' <summary>
    ''' Outer panel named "Inputtext"; dispose finds it and its siblings on Mainform by that name.
    ''' </summary>
    Private pn As New Panel
    ''' <summary>
    ''' 24-pixel header strip at the top of pn that holds the X button and is drawn by
    ''' pn_knopf_Paint.
    ''' </summary>
    Private WithEvents pn_kopf As New Panel
    Private _clickedOK As Boolean
    Private _clickedYes As Boolean
    Private _clickedNo As Boolean
    Private _clickedCancel As Boolean
    Private _clickedAbort As Boolean
    Private _clickedRetry As Boolean
    Private _clickedIgnore As Boolean
    Private _clickedDel As Boolean
    ''' <summary>
    ''' True from construction until the messagelock count is given back; dispose checks it so the
    ''' count is released only once.
    ''' </summary>
    Private _running As Boolean
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Tbox As System.Windows.Forms.TextBox
    Public WithEvents HScroll As System.Windows.Forms.HScrollBar
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _taste_2 As System.Windows.Forms.Button
    Public WithEvents _taste_0 As System.Windows.Forms.Button
    Public WithEvents Lb1 As System.Windows.Forms.Label
    Public WithEvents Lb2 As System.Windows.Forms.Label

    Public Sub New(ByVal inputstr As String, Optional ByRef buttons As Object = Nothing)
        MyBase.New()
        Mainform.exist_inputtext_window = True
        ' A missing speed value is created as "0" and Mainform.speed keeps whatever it held.
        ' Values above 100 are clamped: "100" is written back and speed becomes 1, the same as
        ' 5001 minus 50 times 100.
        regval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewTextSpeed", Nothing)
        If regval Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewTextSpeed", "0")
        Else
            If Val(regval) > 100 Then
                Mainform.speed = "1"
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewTextSpeed", "100")
            Else
                ' Load maps position to speed as 5001 minus 50 per step, e.g. stored "40" gives 3001.
                Mainform.speed = 5001 - 50 * Val(regval)
            End If
        End If
        ' A missing text value is seeded with the localized prompt, but Mainform.messagetext is
        ' not set from it on this call.
        regval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewText", Nothing)
        If regval Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewText", My.Resources.Strings.Str_Bitte_eingeben)
        Else
            Mainform.messagetext = regval
        End If
        pn = New Panel
        pn_kopf = New Panel
        pn.Name = "Inputtext"
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Tbox = New System.Windows.Forms.TextBox()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me._taste_2 = New System.Windows.Forms.Button()
        Me._taste_0 = New System.Windows.Forms.Button()
        Me.Lb1 = New System.Windows.Forms.Label()
        Me.Lb2 = New System.Windows.Forms.Label()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        pn.Name = "Inputtext"
        pn.Height = 194
        pn.Width = 534
        ' Centres the panel on Mainform, raised by 24 pixels; e.g. a form 1024 wide gives Left =
        ' 512 - 267 = 245.
        pn.Left = Mainform.Width / 2 - pn.Width / 2
        pn.Top = Mainform.Height / 2 - pn.Height / 2 - 24
        pn.BorderStyle = BorderStyle.Fixed3D
        AddHandler pn_kopf.Paint, AddressOf pn_knopf_Paint
        pn_kopf.Name = "Inputtext_Kopf"
        pn_kopf.Height = 24
        pn_kopf.Width = 535
        pn_kopf.Left = 0
        pn_kopf.Top = 0
        ' The panel sits directly in Mainform.Controls rather than in a window of its own, and
        ' BringToFront keeps it above the form's other controls.
        Mainform.Controls.Add(pn)
        pn.BackColor = Color.LightGray
        pn.Visible = True
        pn.BringToFront()

        HScroll = New HScrollBar
        HScroll.Location = New Point(61, 96)
        HScroll.Name = "HScroll"
        HScroll.Size = New Size(460, 25)
        HScroll.TabIndex = 16
        HScroll.Visible = True
        HScroll.Minimum = 0
        ' A scroll bar's highest value a user can reach is Maximum - LargeChange + 1, so adding
        ' LargeChange - 1 lets the thumb reach exactly 100; with the default LargeChange of 10,
        ' Maximum becomes 109.
        HScroll.Maximum = 100 + HScroll.LargeChange - 1
        ' HScroll.Value must stay within 0..100 or the assignment throws, so Mainform.speed must
        ' be between 1 and 5001 here. For example, 2501 gives position 50. A speed never loaded
        ' (0) leaves the slider at 0, the position stored as the default.
        If Val(Mainform.speed) <> 0 Then HScroll.Value = CInt((5001 - Mainform.speed) / 50)
        HScroll.SmallChange = 1

        pn.Controls.Add(Tbox)
        pn.Controls.Add(Lb1)
        pn.Controls.Add(Lb2)
        pn_kopf.Controls.Add(_taste_2)
        pn.Controls.Add(_taste_0)
        pn.Controls.Add(pn_kopf)
        pn.Controls.Add(HScroll)

        'Tbox
        Me.Tbox.AcceptsReturn = True
        Me.Tbox.BackColor = System.Drawing.SystemColors.Window
        Me.Tbox.Font = MyFont("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Tbox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tbox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tbox.Location = New System.Drawing.Point(61, 52)
        ' A MaxLength of 0 lifts the text box's character limit.
        Me.Tbox.MaxLength = 0
        Me.Tbox.Name = "Text1"
        Me.Tbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tbox.Size = New System.Drawing.Size(460, 25)
        Me.Tbox.TabIndex = 5
        ' Starts with the text loaded from the registry; only in mode 1 is it replaced below by
        ' inputstr.
        Me.Tbox.Text = Mainform.messagetext
        'Picture1
        Me.Picture1.BackColor = System.Drawing.Color.Gray
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Location = New System.Drawing.Point(8, 16)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(65, 57)
        Me.Picture1.TabIndex = 4
        '_taste_2
        Me._taste_2.Location = New System.Drawing.Point(510, 0)
        Me._taste_2.Name = "_taste_2"
        Me._taste_2.Font = MyFont("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me._taste_2.Size = New System.Drawing.Size(23, 23)
        Me._taste_2.TabIndex = 1
        Me._taste_2.Text = "X"
        Me._taste_2.UseVisualStyleBackColor = False
        '_taste_0
        Me._taste_0.BackColor = System.Drawing.SystemColors.Control
        Me._taste_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._taste_0.Font = MyFont("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me._taste_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._taste_0.Location = New System.Drawing.Point(214, 132)
        Me._taste_0.Name = "_taste_0"
        Me._taste_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._taste_0.Size = New System.Drawing.Size(119, 43)
        Me._taste_0.TabIndex = 0
        Me._taste_0.UseVisualStyleBackColor = False
        'Lb1
        Me.Lb1.BackColor = System.Drawing.Color.Transparent
        Me.Lb1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lb1.Font = MyFont("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Lb1.ForeColor = System.Drawing.Color.Black
        Me.Lb1.Location = New System.Drawing.Point(5, 52)
        Me.Lb1.Name = "Lb1"
        Me.Lb1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lb1.Size = New System.Drawing.Size(90, 25)
        Me.Lb1.Text = "Text"
        Me.Lb1.TabIndex = 116
        'Lb2
        Me.Lb2.BackColor = System.Drawing.Color.Transparent
        Me.Lb2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lb2.Font = MyFont("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.Lb2.ForeColor = System.Drawing.Color.Black
        Me.Lb2.Location = New System.Drawing.Point(5, 102)
        Me.Lb2.Name = "Lb2"
        Me.Lb2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lb2.Size = New System.Drawing.Size(55, 25)
        Me.Lb2.Text = "Speed"
        Me.Lb2.TabIndex = 117
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()

        ' An omitted argument gives Nothing And -16 Or OkOnly = 0 Or 0 = 0, so the main button is
        ' hidden and only the X remains. Because the parameter is ByRef, a caller's variable
        ' holding Nothing is set to 0 as well.
        If IsNothing(buttons) Then buttons = buttons And CShort(-16) Or MsgBoxStyle.OkOnly
        ' Only the low four bits count, so 17 and 1 both give mode 1. Values with no Case below
        ' leave the main button's caption unset, and taste_Click then records no result.
        butval = buttons And CShort(15)
        Select Case butval
            Case 0
                _taste_0.Visible = False
            Case 1
                _taste_0.Visible = True
                _taste_0.Text = "OK"
            Case 4
                _taste_0.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
            Case 5
                _taste_0.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Wiederholen
            Case 2
                _taste_0.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Abbruch
                _taste_0.Focus()
            Case 3
                _taste_0.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
                _taste_2.Focus()
            Case 14
                _taste_0.Visible = True
                _taste_0.Text = "OK"
                _taste_0.Focus()
            Case 15
                _taste_0.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
        End Select
        ' The passed string replaces the stored text only in mode 1, the one mode whose OK saves
        ' the text back; other modes ignore inputstr.
        If inputstr <> "" And butval = 1 Then
            Tbox.Text = inputstr
            Tbox.Visible = True
        End If

        ' Handlers are attached with AddHandler, and dispose detaches them through the same method
        ' references.
        AddHandler jetzt.Tick, AddressOf OnTimedEvent
        AddHandler _taste_0.Click, AddressOf taste_Click
        AddHandler _taste_2.Click, AddressOf taste_Click
        jetzt.Interval = 100
        jetzt.Enabled = True
        _running = True
        ' Each instance holds one count on messagelock. It is given back once, by taste_Click,
        ' by the timer tick or by dispose.
        Mainform.messagelock += 1
    End Sub
    ''' <summary>
    ''' Runs the worker with True so the managed cleanup takes place.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' All work happens only when disposing is True; with False nothing is released.
    ''' </summary>
    Protected Overridable Overloads Sub dispose(ByVal disposing As Boolean)
        If disposing Then
            If jetzt IsNot Nothing Then RemoveHandler jetzt.Tick, AddressOf OnTimedEvent
            RemoveHandler _taste_0.Click, AddressOf taste_Click
            RemoveHandler _taste_2.Click, AddressOf taste_Click
            Dim i As Integer = 1
            Dim a As Control
            ' Ten passes sweep every control on Mainform named "Inputtext" and dispose its
            ' children. Every instance gives its panel that name, so this also empties the panels
            ' of any other Inputtext still on the form.
            Do While i <= 10
                For Each a In Mainform.Controls
                    If a.Name.Equals("Inputtext") Then
                        For Each b As Control In a.Controls
                            b.Dispose()
                            b = Nothing
                        Next
                    End If
                Next
                i = i + 1
            Loop
            ' jetzt may already be Nothing if the timer tick closed the dialog first, which is why
            ' both objects are checked before disposal.
            If pn IsNot Nothing Then pn.Dispose()
            pn = Nothing
            If jetzt IsNot Nothing Then jetzt.Dispose()
            jetzt = Nothing
            Mainform.exist_inputtext_window = False
            ' Skipped when taste_Click or the tick has already given the count back, so
            ' messagelock drops by exactly one per instance.
            If _running Then Mainform.messagelock -= 1
            _running = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the header with a horizontal gradient and writes the localized title at (18, 3).
    ''' pn_kopf.Bounds is in pn's coordinates but serves as the drawing rectangle; it matches the
    ''' header's own surface only while Left and Top stay 0.
    ''' </summary>
    Public Sub pn_knopf_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim b As Brush = New Drawing2D.LinearGradientBrush(pn_kopf.Bounds,
                                              SystemColors.Control,
                                              SystemColors.ControlDarkDark,
                                              Drawing2D.LinearGradientMode.Horizontal)
        g.FillRectangle(b, pn_kopf.Bounds)
        b.Dispose()
        Using f As Font = MyFont("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            g.DrawString(My.Resources.Strings.Str_Texteingabe, f, Brushes.Black, 18, 3)
        End Using
    End Sub
    ''' <summary>
    ''' Only the OK and Cancel flags close the panel here; Yes, No, Retry and the other flags are
    ''' never polled. A click already disposes the panel and detaches this handler, so this path
    ''' acts when Button_OK or Button_Cancel is set to True from outside. Disposing the timer stops
    ''' further ticks.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As System.EventArgs)
        If _clickedOK Or _clickedCancel Then
            pn.Visible = False
            jetzt.Dispose()
            jetzt = Nothing
            Mainform.exist_inputtext_window = False
            Mainform.messagelock -= 1
            _running = False
        End If
    End Sub
    Private Sub HScroll_Scroll(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' The sender's Name gives Index 0 for the main button and 2 for the X, and butval decides what
    ''' that means. Each branch sets retval, Mainform.longmessageresult and one flag. Afterwards the
    ''' count is released and the panel is disposed, so each dialog takes a single click.
    ''' </summary>
    Private Sub taste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim Index As Short = 0
        Dim text As Object
        ' Late-bound read of the sender's Name, since both buttons share this handler.
        text = eventSender.name
        If text = "_taste_0" Then
            Index = 0
        ElseIf text = "_taste_2" Then
            Index = 2
        End If
        Select Case butval
            ' Modes 0 and 14 report OK whichever button is pressed, so in these modes the X does
            ' not cancel.
            Case 0, 14
                'OK
                retval = Enumerated.DialogResult.OK
                Mainform.longmessageresult = Enumerated.DialogResult.OK
                _clickedOK = True
            Case 1

                If Index = 0 Then
                    'OK
                    retval = Enumerated.DialogResult.OK
                    Mainform.longmessageresult = Enumerated.DialogResult.OK
                    Mainform.messagetext = Tbox.Text
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewText", Mainform.messagetext)
                    ' Only mode 1 saves its input. For example, a slider at 60 gives speed 5001 -
                    ' 3000 = 2001 and stores "60", which the constructor turns back into 2001 on
                    ' the next open.
                    Mainform.speed = 5001 - 50 * HScroll.Value
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "DMXViewTextSpeed", CStr(HScroll.Value))
                    _clickedOK = True
                Else
                    retval = Enumerated.DialogResult.Cancel
                    Mainform.longmessageresult = Enumerated.DialogResult.Cancel
                    ' The X in mode 1 clears messagetext without touching the registry, so the
                    ' next instance still shows the saved text.
                    Mainform.messagetext = ""
                    _clickedCancel = True
                End If
            Case 4

                If Index = 0 Then
                    'JA
                    retval = Enumerated.DialogResult.Yes
                    Mainform.longmessageresult = Enumerated.DialogResult.Yes
                    _clickedYes = True
                Else
                    'NEIN
                    retval = Enumerated.DialogResult.No
                    Mainform.longmessageresult = Enumerated.DialogResult.No
                    _clickedNo = True
                End If
            Case 5

                If Index = 0 Then
                    'RETRY
                    retval = Enumerated.DialogResult.Retry
                    Mainform.longmessageresult = Enumerated.DialogResult.Retry
                    _clickedRetry = True
                Else
                    'CANCEL
                    retval = Enumerated.DialogResult.Cancel
                    Mainform.longmessageresult = Enumerated.DialogResult.Cancel
                    _clickedCancel = True
                End If
            Case 2

                If Index = 0 Then
                    'ABBRUCH
                    retval = Enumerated.DialogResult.Abort
                    Mainform.longmessageresult = Enumerated.DialogResult.Abort
                    _clickedAbort = True
                ElseIf Index = 1 Then
                    'wiederholen
                    retval = Enumerated.DialogResult.Retry
                    Mainform.longmessageresult = Enumerated.DialogResult.Retry
                    _clickedRetry = True
                Else
                    'ignorieren
                    retval = Enumerated.DialogResult.Ignore
                    Mainform.longmessageresult = Enumerated.DialogResult.Ignore
                    _clickedIgnore = True
                End If
            Case 3

                If Index = 0 Then
                    'JA
                    retval = Enumerated.DialogResult.Yes
                    Mainform.longmessageresult = Enumerated.DialogResult.Yes
                    _clickedYes = True
                Else
                    'ABBRUCH
                    retval = Enumerated.DialogResult.Cancel
                    Mainform.longmessageresult = Enumerated.DialogResult.Cancel
                    _clickedCancel = True
                End If
            Case 15

                If Index = 0 Then
                    'JA
                    retval = Enumerated.DialogResult.Yes
                    Mainform.longmessageresult = Enumerated.DialogResult.Yes
                    _clickedYes = True
                Else
                    ' In mode 15 the X button reports Del.
                    retval = Enumerated.DialogResult.Del
                    Mainform.longmessageresult = Enumerated.DialogResult.Del
                    _clickedDel = True
                End If
        End Select
        Index = 0
        ' The count is released and _running cleared before dispose, so dispose does not release
        ' it a second time.
        Mainform.messagelock -= 1
        _running = False
        dispose(True)
    End Sub
    ''' <summary>
    ''' The caller reads the Button_* flags after a click. Setting Button_OK or Button_Cancel to
    ''' True from outside while the timer runs makes the next tick hide the panel and give back the
    ''' lock.
    ''' </summary>
    Property Button_OK() As Boolean
        Get
            Return _clickedOK
        End Get
        Set(Value As Boolean)
            _clickedOK = Value
        End Set
    End Property
    Property Button_No() As Boolean
        Get
            Return _clickedNo
        End Get
        Set(Value As Boolean)
            _clickedNo = Value
        End Set
    End Property
    Property Button_Cancel() As Boolean
        Get
            Return _clickedCancel
        End Get
        Set(Value As Boolean)
            _clickedCancel = Value
        End Set
    End Property
    ''' <summary>
    ''' True until a click, the closing tick or dispose gives back the messagelock count, so a
    ''' caller can poll it to learn whether this instance still holds its count.
    ''' </summary>
    ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property
    Property Button_Yes() As Boolean
        Get
            Return _clickedYes
        End Get
        Set(Value As Boolean)
            _clickedYes = Value
        End Set
    End Property
    Property Button_Del() As Boolean
        Get
            Return _clickedDel
        End Get
        Set(Value As Boolean)
            _clickedDel = Value
        End Set
    End Property
    Property Button_Retry() As Boolean
        Get
            Return _clickedRetry
        End Get
        Set(Value As Boolean)
            _clickedRetry = Value
        End Set
    End Property
    Property Button_Abort() As Boolean
        Get
            Return _clickedAbort
        End Get
        Set(Value As Boolean)
            _clickedAbort = Value
        End Set
    End Property
    Property Button_Ignore() As Boolean
        Get
            Return _clickedIgnore
        End Get
        Set(Value As Boolean)
            _clickedIgnore = Value
        End Set
    End Property
End Class
