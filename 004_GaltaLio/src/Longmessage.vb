''' <summary>
''' Shows a message box drawn as a rounded panel on top of Mainform instead of a separate window. It
''' has up to three buttons laid out from the low four bits of a MsgBox-style code, plus an optional
''' text input and a "Don't ask" checkbox. The constructor builds and shows the panel, wires the
''' handlers, starts a 100 ms timer and increments Mainform.messagelock, then returns at once, so
''' the caller reads the outcome from Running, the Button_ flags and the shared fields
''' Mainform.longmessageresult and Mainform.messagetext. A button click records the result, releases
''' the lock and calls dispose(True), while Escape closes without recording anything. The timer
''' closes the box when Button_OK or Button_Cancel is set from outside, and Mainform.dont_ask is
''' read at construction and written on each checkbox change.
''' </summary>
Friend Class Longmessage
    Implements System.IDisposable
    ''' <summary>
    ''' Polls every 100 ms for the OK or Cancel flag set through the properties. Each close path
    ''' sets it to Nothing, which is why the teardown code checks it before use.
    ''' </summary>
    Dim WithEvents jetzt As New System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _taste_1 As System.Windows.Forms.Button
    Public WithEvents _taste_2 As System.Windows.Forms.Button
    Public WithEvents _taste_0 As System.Windows.Forms.Button
    Public WithEvents text_Renamed As System.Windows.Forms.Label
    Public WithEvents dontask As System.Windows.Forms.CheckBox
    Dim Lb_dontask As System.Windows.Forms.Label
    ''' <summary>
    ''' The class itself is not a control. This panel is the visible box and the parent of every
    ''' other control here, and it is added to Mainform.Controls, so each open box has its own
    ''' panel.
    ''' </summary>
    Dim pn As New System.Windows.Forms.Panel
    ''' <summary>
    ''' Result flags. Only taste_Click and the property setters write them, and nothing in the class
    ''' resets them.
    ''' </summary>
    Dim _clickedOK, _clickedYes, _clickedNo, _clickedCancel, _clickedAbort, _clickedRetry _
    , _clickedIgnore, _clickedDel As Boolean
    ''' <summary>
    ''' True from the end of the constructor until a click, Escape or the timer closes the box.
    ''' </summary>
    Private _running As Boolean
    Dim retval As Short
    ''' <summary>
    ''' Layout code: the caller's buttons value reduced to its low four bits. taste_Click uses the
    ''' same value to turn the clicked slot into a result code.
    ''' </summary>
    Dim butval As Short
    '------------------------------ New------------------------
    Public Sub New(ByVal [prompt] As String, ByVal [inputstr] As String, ByVal [pict] As String, ByVal dontaskflag As Boolean, Optional ByRef [buttons] As Object = Nothing)
        MyBase.New() 'uns dabbei weider unsere codereingabe betreuen	
        pn = New System.Windows.Forms.Panel
        components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me._taste_1 = New System.Windows.Forms.Button
        Me._taste_2 = New System.Windows.Forms.Button
        Me._taste_0 = New System.Windows.Forms.Button
        Me.text_Renamed = New System.Windows.Forms.Label
        Me.dontask = New System.Windows.Forms.CheckBox
        ' Set before dontask_checkedchanged is attached further down, so this initial value does
        ' not write back to Mainform.dont_ask.
        dontask.Checked = Mainform.dont_ask
        Lb_dontask = New System.Windows.Forms.Label
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        With pn
            .[Name] = "Longmessage"
            .Height = 294
            .Width = 634
            ' The division yields a Double that is rounded on assignment. With a Mainform 1000
            ' wide, Left = 500 - 317 = 183.
            .Left = Mainform.Width / 2 - .Width / 2

            ' Centred vertically, then raised by 24. With a Mainform 700 high, Top = 350 - 147 -
            ' 24 = 179.
            .Top = Mainform.Height / 2 - .Height / 2 - 24

            ' The region is in the panel's own coordinates, so it starts at 0,0 rather than at
            ' Left and Top.
            abrunden(pn, 0, 0, (.Width), (.Height), 20)
        End With
        With dontask
            .Height = 16
            .Width = 16
            .Location = New System.Drawing.Point(605, 3)
            pn.Controls.Add(dontask)
        End With
        With Lb_dontask
            .Text = "Don't ask"
            .Location = New System.Drawing.Point(550, 3)
            pn.Controls.Add(Lb_dontask)
        End With
        ' Label and checkbox are shown or hidden together. When hidden, the checkbox still holds
        ' Mainform.dont_ask but cannot be changed by the user.
        dontask.Visible = dontaskflag
        Lb_dontask.Visible = dontaskflag

        ' Adding the panel to Mainform and calling BringToFront puts it above the form's existing
        ' controls. The children added below appear inside it.
        Mainform.Controls.Add(pn)

        pn.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(192, Byte))
        pn.Visible = True
        pn.BringToFront()

        pn.Controls.Add(Text1)
        pn.Controls.Add(Picture1)
        pn.Controls.Add(_taste_1)
        pn.Controls.Add(_taste_2)
        pn.Controls.Add(_taste_0)
        pn.Controls.Add(text_Renamed)
        '
        'Text1
        '
        Text1.AcceptsReturn = True
        Text1.BackColor = System.Drawing.SystemColors.Window
        Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Text1.Location = New System.Drawing.Point(96, 192)
        Text1.MaxLength = 0
        Text1.Name = "Text1"
        Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Text1.Size = New System.Drawing.Size(449, 25)
        Text1.TabIndex = 5
        '
        'Picture1
        '
        Picture1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(192, Byte))
        Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Picture1.Location = New System.Drawing.Point(8, 16)
        Picture1.Name = "Picture1"
        Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Picture1.Size = New System.Drawing.Size(65, 57)
        Picture1.TabIndex = 4
        '
        '_taste_1
        '
        _taste_1.BackColor = System.Drawing.SystemColors.Control
        _taste_1.Cursor = System.Windows.Forms.Cursors.Default
        _taste_1.Font = ms_CODE.myfont("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
        _taste_1.ForeColor = System.Drawing.SystemColors.ControlText
        _taste_1.Location = New System.Drawing.Point(264, 232)
        _taste_1.Name = "_taste_1"
        _taste_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_1.Size = New System.Drawing.Size(119, 43)
        _taste_1.TabIndex = 3
        _taste_1.UseVisualStyleBackColor = False
        ' Starts hidden. _taste_0 and _taste_2 keep the default Visible = True until the layout
        ' switch below decides.
        _taste_1.Visible = False
        '
        '_taste_2
        '
        _taste_2.BackColor = System.Drawing.SystemColors.Control
        _taste_2.Cursor = System.Windows.Forms.Cursors.Default
        _taste_2.Font = ms_CODE.myfont("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
        _taste_2.ForeColor = System.Drawing.SystemColors.ControlText
        _taste_2.Location = New System.Drawing.Point(392, 232)
        _taste_2.Name = "_taste_2"
        _taste_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_2.Size = New System.Drawing.Size(119, 43)
        _taste_2.TabIndex = 1
        _taste_2.UseVisualStyleBackColor = False
        '
        '_taste_0
        '
        _taste_0.BackColor = System.Drawing.SystemColors.Control
        _taste_0.Cursor = System.Windows.Forms.Cursors.Default
        _taste_0.Font = ms_CODE.myfont("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
        _taste_0.ForeColor = System.Drawing.SystemColors.ControlText
        _taste_0.Location = New System.Drawing.Point(136, 232)
        _taste_0.Name = "_taste_0"
        _taste_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        _taste_0.Size = New System.Drawing.Size(119, 43)
        _taste_0.TabIndex = 0
        _taste_0.UseVisualStyleBackColor = False
        '
        'text_Renamed
        '
        text_Renamed.BackColor = System.Drawing.Color.Transparent
        text_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        text_Renamed.Font = ms_CODE.myfont("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        text_Renamed.ForeColor = System.Drawing.Color.Black
        text_Renamed.Location = New System.Drawing.Point(86, 20)
        text_Renamed.Name = "text_Renamed"
        text_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        text_Renamed.Size = New System.Drawing.Size(535, 157)
        text_Renamed.TabIndex = 2
        '
        'Longmessage
        '
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        ' A missing value becomes 0, the OK-only code, because late-bound And treats Nothing as
        ' zero. The parameter is ByRef, so the value is written back to a passed variable.
        If IsNothing(buttons) Then buttons = buttons And &HFFF0s Or MsgBoxStyle.OkOnly
        ' Keeps only the button-layout bits and drops icon and default-button bits. For example,
        ' YesNo with Question is 4 + 32 = 36, and 36 And 15 = 4.
        butval = buttons And 15s
        ' Codes 0 to 5 follow MsgBoxStyle, while 14 and 15 exist only here. Each branch sets
        ' captions and focuses the default button. A code from 6 to 13 matches no branch and
        ' leaves _taste_0 and _taste_2 visible with no caption.
        Select Case butval
            Case 0 'OK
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
            ' A single OK placed in the left slot instead of the centre one.
            Case 14
                _taste_0.Visible = True
                _taste_1.Visible = False
                _taste_2.Visible = False
                _taste_0.Text = "OK"
                _taste_0.Focus()

            ' Yes, No and Delete, with focus on No.
            Case 15
                _taste_0.Visible = True
                _taste_1.Visible = True
                _taste_2.Visible = True
                _taste_0.Text = My.Resources.Strings.Str_Ja
                _taste_1.Text = My.Resources.Strings.Str_Nein
                _taste_2.Text = My.Resources.Strings.Str_loeschen1
                _taste_1.Focus()
        End Select


        If pict <> "" Then
            ' The picture is read from the program's resources only when a picture name is given.
            Me.Picture1.Image = Mainform.GetBitmapFromRessource(pict)
        End If
        text_Renamed.Text = [prompt]
        Text1.Visible = False
        ' The input box appears only for layout 1 (OK/Cancel) with a non-empty inputstr. For
        ' example, "abc" with buttons 1 shows a box holding "abc", while the same text with
        ' buttons 0 is ignored.
        If inputstr <> "" And butval = 1 Then Text1.Text = [inputstr] : Text1.Visible = True
        AddHandler jetzt.Tick, AddressOf Me.OnTimedEvent     ' after creations
        AddHandler _taste_0.Click, AddressOf Me.taste_Click     ' after creations
        AddHandler _taste_1.Click, AddressOf Me.taste_Click     ' after creations
        AddHandler _taste_2.Click, AddressOf Me.taste_Click     ' after creations
        AddHandler _taste_0.KeyDown, AddressOf Me.taste_keydown     ' after creations
        AddHandler _taste_1.KeyDown, AddressOf Me.taste_keydown     ' after creations
        AddHandler _taste_2.KeyDown, AddressOf Me.taste_keydown     ' after creations
        ' Attached after Checked was set above, so the initial assignment does not trigger it.
        AddHandler dontask.CheckedChanged, AddressOf Me.dontask_checkedchanged     ' after creations
        jetzt.Interval = 100
        jetzt.Enabled = True
        _running = True
        ' One increment per open box. It is released by a button click, by Escape or by the timer
        ' hiding the box, and each path decrements exactly once.
        Mainform.messagelock += 1s


    End Sub
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Tears down the panel, its children, the picture and the timer. A second call finds pn and
    ''' jetzt already Nothing and the image cleared, so those steps are skipped.
    ''' </summary>
    Protected Overridable Overloads Sub dispose(ByVal disposing As Boolean)

        If disposing Then
            ' dispose managed resources
            If jetzt IsNot Nothing Then RemoveHandler jetzt.Tick, AddressOf Me.OnTimedEvent     ' after creations
            RemoveHandler _taste_0.Click, AddressOf Me.taste_Click     ' after creations
            RemoveHandler _taste_1.Click, AddressOf Me.taste_Click     ' after creations
            RemoveHandler _taste_2.Click, AddressOf Me.taste_Click     ' after creations
            ' The bitmap is disposed before its PictureBox, and the reference is cleared so a
            ' repeated call does not touch it again.
            If Picture1.Image IsNot Nothing Then Picture1.Image.Dispose() : Picture1.Image = Nothing
            ' Disposing a child removes it from the collection being walked, so one pass can leave
            ' some behind. The pass is repeated ten times. It matches only this box's own panel,
            ' so other open message boxes are left alone.
            For i As Short = 1 To 10
                For Each ctrl As Control In Mainform.Controls

                    If ctrl Is pn Then

                        For Each ctr As Control In ctrl.Controls
                            ctr.Dispose()
                            ctr = Nothing
                        Next
                    End If
                Next

            Next i
            ' Disposing the panel also removes it from Mainform.Controls, taking the box off the
            ' form.
            If pn IsNot Nothing Then pn.Dispose()
            pn = Nothing

            If jetzt IsNot Nothing Then jetzt.Dispose()
            jetzt = Nothing

        End If
    End Sub
    ''' <summary>
    ''' A click disposes the timer inside the same handler that sets the flag, so this branch runs
    ''' only when Button_OK or Button_Cancel was set from outside while the box is open. It hides
    ''' the panel but does not dispose it.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        If _clickedOK Or _clickedCancel Then
            pn.Visible = False
            jetzt.Dispose()
            jetzt = Nothing
            Mainform.messagelock -= 1s
            _running = False
        End If
    End Sub
    ''' <summary>
    ''' Attached to the three buttons only, so Escape works while one of them has focus. The text
    ''' box and the checkbox do not respond to it.
    ''' </summary>
    Private Sub taste_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            _running = False
            pn.Visible = False
            jetzt.Dispose()
            jetzt = Nothing
            Mainform.messagelock -= 1s
            ' No result flag is set and Mainform.longmessageresult and messagetext keep whatever
            ' value they held before.
            dispose(True)

        End If
    End Sub
    ''' <summary>
    ''' Turns the clicked slot and the current layout into a result code. It writes that code to
    ''' Mainform.longmessageresult, sets the matching flag and closes the box.
    ''' </summary>
    Private Sub taste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim index As Short = 0
        ' Late-bound lookup of the sender's Name. An unknown sender keeps index 0, the left slot.
        Select Case eventSender.Name
            Case "_taste_0"
                index = 0
            Case "_taste_1"
                index = 1
            Case "_taste_2"
                index = 2
        End Select
        ' Result codes 1 to 7 follow MsgBoxResult (OK, Cancel, Abort, Retry, Ignore, Yes, No). 8
        ' means Delete and exists only here. Layout 14 shows a single OK and shares the OK branch.
        Select Case butval
            Case 0, 14 'ok
                retval = 1
                Mainform.longmessageresult = 1
                _clickedOK = True
            Case 1
                If index = 0 Then
                    retval = 1
                    Mainform.longmessageresult = 1
                    ' Only OK in layout 1 returns the typed text. Cancel clears it, and other
                    ' layouts leave messagetext untouched.
                    Mainform.messagetext = Text1.Text   ' return the input value
                    _clickedOK = True
                Else
                    retval = 2
                    Mainform.longmessageresult = 2
                    Mainform.messagetext = ""
                    _clickedCancel = True
                End If
            Case 4 'Yes No
                If index = 0 Then
                    retval = 6
                    Mainform.longmessageresult = 6
                    _clickedYes = True
                Else
                    retval = 7
                    Mainform.longmessageresult = 7
                    _clickedNo = True
                End If
            Case 5
                If index = 0 Then
                    retval = 4
                    Mainform.longmessageresult = 4
                    _clickedRetry = True
                Else
                    retval = 2
                    Mainform.longmessageresult = 2
                    _clickedCancel = True
                End If
            Case 2
                If index = 0 Then
                    retval = 3
                    Mainform.longmessageresult = 3
                    _clickedAbort = True
                ElseIf index = 1 Then
                    retval = 4
                    Mainform.longmessageresult = 4
                    _clickedRetry = True
                Else
                    retval = 5
                    Mainform.longmessageresult = 5
                    _clickedIgnore = True
                End If
            Case 3
                If index = 0 Then
                    retval = 6
                    Mainform.longmessageresult = 6
                    _clickedYes = True
                ElseIf index = 1 Then
                    retval = 7
                    Mainform.longmessageresult = 7
                    _clickedNo = True
                Else
                    retval = 2
                    Mainform.longmessageresult = 2
                    _clickedCancel = True
                End If
            Case 15
                If index = 0 Then
                    retval = 6
                    Mainform.longmessageresult = 6
                    _clickedYes = True
                ElseIf index = 1 Then
                    retval = 7
                    Mainform.longmessageresult = 7
                    _clickedNo = True
                Else
                    ' For example, in layout 15 a click on the right slot reports 8.
                    retval = 8
                    Mainform.longmessageresult = 8
                    _clickedDel = True
                End If
        End Select
        index = 0
        ' Releases the lock taken in the constructor and marks the box closed before the teardown.
        ' Anyone watching Running then sees False once the result fields are already set.
        Mainform.messagelock -= 1s
        _running = False
        dispose(True)

    End Sub
    ''' <summary>
    ''' Mirrors the checkbox straight into the shared Mainform.dont_ask on every change, not just
    ''' when the box closes.
    ''' </summary>
    Private Sub dontask_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If dontask.Checked Then Mainform.dont_ask = True Else Mainform.dont_ask = False
    End Sub
    ''' <summary>
    ''' Clips a control to a rectangle with rounded corners by building a clockwise path and
    ''' assigning it as the control's region through late binding.
    ''' </summary>
    Private Sub abrunden(ByVal was As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)		'objekt, x, y, width, height, radius
        Dim grPath As New System.Drawing.Drawing2D.GraphicsPath
        grPath.AddLine(x + radius, y, x + width - radius, y)
        ' The radius argument is the size of the arc's bounding square. With 20, each corner arc
        ' sits in a 20 by 20 square. Start angles 270, 0, 90 and 180 give the top-right,
        ' bottom-right, bottom-left and top-left corners in turn.
        grPath.AddArc(x + width - radius, y, radius, radius, 270, 90)
        grPath.AddLine(x + width, y + radius, x + width, y + height - radius)
        grPath.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90)
        grPath.AddLine(x + width - radius, y + height, x + radius, y + height)
        grPath.AddArc(x, y + height - radius, radius, radius, 90, 90)
        grPath.AddLine(x, y + height - radius, x, y + radius)
        grPath.AddArc(x, y, radius, radius, 180, 90)
        grPath.CloseFigure()
        ' Everything outside the path is cut away, so the panel's background and children are not
        ' drawn in the corners.
        was.region = New System.Drawing.Region(grPath)
        grPath.Dispose()

    End Sub
    ''' <summary>
    ''' Setting this to True while the box is open makes the next timer tick hide it and release the
    ''' lock.
    ''' </summary>
    Public Property Button_OK() As Boolean
        Get
            Return _clickedOK
        End Get
        Set(ByVal Value As Boolean)
            _clickedOK = Value
        End Set
    End Property
    Public Property Button_No() As Boolean
        Get
            Return _clickedNo
        End Get
        Set(ByVal Value As Boolean)
            _clickedNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Like Button_OK, setting this to True while the box is open lets the timer close it.
    ''' </summary>
    Public Property Button_Cancel() As Boolean
        Get
            Return _clickedCancel
        End Get
        Set(ByVal Value As Boolean)
            _clickedCancel = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns False on whichever path closes the box, so a caller can wait on it and then read the
    ''' result.
    ''' </summary>
    Public ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property
    ''' <summary>
    ''' Yes, Del, Retry, Abort, Ignore and No are only recorded. Setting them from outside does not
    ''' close the box.
    ''' </summary>
    Public Property Button_Yes() As Boolean
        Get
            Return _clickedYes
        End Get
        Set(ByVal Value As Boolean)
            _clickedYes = Value
        End Set
    End Property
    Public Property Button_Del() As Boolean
        Get
            Return _clickedDel
        End Get
        Set(ByVal Value As Boolean)
            _clickedDel = Value
        End Set
    End Property
    Public Property Button_Retry() As Boolean
        Get
            Return _clickedRetry
        End Get
        Set(ByVal Value As Boolean)
            _clickedRetry = Value
        End Set
    End Property
    Public Property Button_Abort() As Boolean
        Get
            Return _clickedAbort
        End Get
        Set(ByVal Value As Boolean)
            _clickedAbort = Value
        End Set
    End Property
    Public Property Button_Ignore() As Boolean
        Get
            Return _clickedIgnore
        End Get
        Set(ByVal Value As Boolean)
            _clickedIgnore = Value
        End Set
    End Property
End Class
