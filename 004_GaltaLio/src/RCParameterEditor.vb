''' <summary>
''' Shows a pop-up panel on Mainform where the user edits the shared Mainform.RCParameter object
''' through three check boxes and a property grid. On OK, its settings are copied into the device
''' entries of the reply stored on the selected tree node. The constructor increments
''' Mainform.messagelock, and each button handler decrements it once, disposes both panels and sets
''' the flag that ready reports. Callers therefore create the editor, call paint, then poll ready.
''' Two small serializable classes at the end wrap a file name string for editing in a property
''' grid.
''' </summary>
<System.ComponentModel.Editor(GetType(RCParameterUIEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class RCParameterEditor

    Protected mode As GaltaLio.Protocol.RCParameterConfig
    Private WithEvents btn_ok As New Button
    Private WithEvents btn_abbruch As New Button
    Private RCParametergrid As New System.Windows.Forms.PropertyGrid
    Private Descr As New Label
    Private lb_schreibe As New Label
    Private WithEvents fixbox As New CheckBox
    Private WithEvents zusatzbox As New CheckBox
    Private WithEvents OnlyDataExchangeBox As New CheckBox
    Private pn As New Panel
    Private pn0 As New Panel
    ''' <summary>
    ''' Set to True by either button handler after the panels are disposed, and read through ready.
    ''' </summary>
    Private _ready As Boolean = False

    ''' <summary>
    ''' Only stores the config and does not build any controls; paint does that. The increment here
    ''' is matched by exactly one decrement in whichever button closes the editor.
    ''' </summary>
    Public Sub New(ByVal getmode As GaltaLio.Protocol.RCParameterConfig)
        Mainform.messagelock += 1S
        mode = getmode
    End Sub

    Public Sub paint(ByVal _descr As String)
        pn0.BackColor = Color.DarkGray
        pn0.Height = 374
        pn0.Width = 292
        pn0.Location = Control.MousePosition
        Dim h As Integer = Mainform.Top
        Dim kk As Integer = pn0.Height
        Dim kp As Integer = pn0.Top
        ' Turns the mouse's screen Y into Mainform coordinates by subtracting the form's top and
        ' 41 more pixels. The horizontal position ignores the mouse and places the panel left of
        ' Mainform.vbar: 912 - 292 - 6 = 614, minus the bar width.
        pn0.Top = pn0.Top - Mainform.Top - 41
        pn0.Left = 912 - pn0.Width - Mainform.vbar.Width - 6
        pn.BackColor = Color.LightGoldenrodYellow
        pn.Height = 370
        pn.Width = 300
        pn.Location = Control.MousePosition
        ' Places the inner panel 2 pixels from pn0's top left corner, so the dark gray outer panel
        ' shows as a frame on those sides.
        pn.Top = 2
        pn.Left = 2
        Dim kl As Integer = pn.Top - 28
        If kl > 677 - pn.Height Then pn.Top = 705 - pn.Height
        ' Both panels live in Mainform's control collection until a button handler disposes them.
        Mainform.Controls.Add(pn0)
        pn0.Visible = True
        pn0.BringToFront()
        pn0.Controls.Add(pn)
        pn.Visible = True
        pn.BringToFront()
        Descr.Width = 170
        Descr.Height = 50
        Descr.Font = MS_CODE.MyFont("Microsoft Sans Serif", 9.75F, FontStyle.Bold)
        Descr.Top = 3
        Descr.Left = 4
        Descr.Text = _descr
        pn.Controls.Add(Descr)
        Descr.BringToFront()

        lb_schreibe.Width = 170
        lb_schreibe.Height = 20
        lb_schreibe.Font = MS_CODE.MyFont("Microsoft Sans Serif", 8.0F, FontStyle.Bold)
        lb_schreibe.Top = 60
        lb_schreibe.Left = 4
        lb_schreibe.Text = My.Resources.Strings.Str_schreibe_Startaddressen
        pn.Controls.Add(lb_schreibe)
        lb_schreibe.BringToFront()

        fixbox.Width = 170
        fixbox.Height = 20
        fixbox.Font = MS_CODE.MyFont("Microsoft Sans Serif", 8.0F, FontStyle.Bold)
        fixbox.Top = 58
        fixbox.Left = 145
        fixbox.Text = "Fixture"
        pn.Controls.Add(fixbox)
        fixbox.BringToFront()
        ' The three check boxes start from the flags currently held by Mainform.RCParameter, so
        ' earlier choices carry over between openings.
        If Mainform.RCParameter.FixRW Then
            fixbox.Checked = True
        Else
            fixbox.Checked = False
        End If
        ' The click handlers have no Handles clause, so these AddHandler calls are what connect
        ' them. If paint ran twice on one instance, every click would run its handler twice.
        AddHandler fixbox.Click, AddressOf fixbox_Click

        zusatzbox.Width = 170
        zusatzbox.Height = 20
        zusatzbox.Font = MS_CODE.MyFont("Microsoft Sans Serif", 8.0F, FontStyle.Bold)
        zusatzbox.Top = 58
        zusatzbox.Left = 215
        zusatzbox.Text = My.Resources.Strings.Str_Zusatz2
        pn.Controls.Add(zusatzbox)
        zusatzbox.BringToFront()
        If Mainform.RCParameter.ZusatzRW Then
            zusatzbox.Checked = True
        Else
            zusatzbox.Checked = False
        End If
        AddHandler zusatzbox.Click, AddressOf zusatzbox_Click

        OnlyDataExchangeBox.Width = 225
        OnlyDataExchangeBox.Height = 20
        OnlyDataExchangeBox.Font = MS_CODE.MyFont("Microsoft Sans Serif", 8.0F, FontStyle.Bold)
        OnlyDataExchangeBox.Top = 38
        OnlyDataExchangeBox.Left = 4
        OnlyDataExchangeBox.CheckAlign = ContentAlignment.MiddleRight
        OnlyDataExchangeBox.Text = My.Resources.Strings.Str_only_for_devices_in_data_exchange
        pn.Controls.Add(OnlyDataExchangeBox)
        OnlyDataExchangeBox.BringToFront()
        If Mainform.RCParameter.OnlyDataExchange Then
            OnlyDataExchangeBox.Checked = True
        Else
            OnlyDataExchangeBox.Checked = False
        End If
        AddHandler OnlyDataExchangeBox.Click, AddressOf OnlyDataExchangeBox_Click

        btn_ok.Width = 78
        btn_ok.Height = 22
        btn_ok.Font = MS_CODE.MyFont("Microsoft Sans Serif", 9.75F, FontStyle.Bold)
        btn_ok.Text = "OK"
        btn_ok.Top = 3
        btn_ok.Left = 133
        pn.Controls.Add(btn_ok)
        btn_ok.Visible = True
        btn_ok.BringToFront()
        AddHandler btn_ok.Click, AddressOf btn_ok_Click

        btn_abbruch.Width = 78
        btn_abbruch.Height = 22
        btn_abbruch.Font = MS_CODE.MyFont("Microsoft Sans Serif", 9.75F, FontStyle.Bold)
        btn_abbruch.Text = My.Resources.Strings.Str_Abbruch
        btn_abbruch.Top = 3
        btn_abbruch.Left = 210
        pn.Controls.Add(btn_abbruch)
        btn_abbruch.Visible = True
        btn_abbruch.BringToFront()
        AddHandler btn_abbruch.Click, AddressOf btn_abbruch_Click

        RCParametergrid.Cursor = System.Windows.Forms.Cursors.Default
        RCParametergrid.ForeColor = System.Drawing.Color.Black
        RCParametergrid.Location = New System.Drawing.Point(4, 83)
        RCParametergrid.Name = "RCParametergrid"
        RCParametergrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        RCParametergrid.Size = New System.Drawing.Size(285, 283)
        RCParametergrid.TabIndex = 10
        RCParametergrid.PropertySort = System.Windows.Forms.PropertySort.Categorized
        ' The grid edits Mainform.RCParameter itself, so property changes take effect before OK or
        ' Cancel is pressed.
        RCParametergrid.SelectedObject = Mainform.RCParameter
        pn.Controls.Add(RCParametergrid)
        RCParametergrid.BringToFront()
        AddHandler RCParametergrid.PropertyValueChanged, AddressOf RCParametergrid_PropertyValueChanged
        btn_ok.Focus()
    End Sub

    Public Function ready() As Boolean
        ready = _ready
    End Function

    Private Sub btn_ok_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim reply As Protocol.LSSRCReply
        ' Requires a selected tree node whose Tag holds an LSSRCReply. The device entries in its
        ' LCon array are changed in place.
        reply = Mainform.TreeView1.SelectedNode.Tag
        Dim fix_verschieb As Short = 0S
        Dim zus_verschieb As Short = 0S
        ' Walks the first Slave_Count entries of LCon. fix_verschieb and zus_verschieb count how
        ' many devices have received an address so far, independently for the two DMX blocks.
        For i As Short = 0S To reply.Slave_Count - 1S
            ' With OnlyDataExchange set, only devices whose Telescope_Diag is dataexchange are
            ' written. The others reach Continue For without advancing either counter, so the
            ' address sequence stays gapless across the included devices.
            If Mainform.RCParameter.OnlyDataExchange And reply.LCon(i).Telescope_Diag = Protocol.telediag.dataexchange Then
                If Mainform.RCParameter.FixRW Then
                    ' The block of DMX1_Abstand channels starting at this device's address must
                    ' end at or below 512. If it would not, the sequence starts again at
                    ' DMX1_Start. For example, with start 1 and spacing 100, devices get 1, 101,
                    ' 201, 301 and 401. For the sixth device, 1 + 500 + 100 - 1 = 600 exceeds 512, so
                    ' it gets 1 again.
                    If Mainform.RCParameter.DMX1_Start + fix_verschieb * Mainform.RCParameter.DMX1_Abstand + Mainform.RCParameter.DMX1_Abstand - 1 > 512 Then fix_verschieb = 0S
                    reply.LCon(i).DMX1_Start = Mainform.RCParameter.DMX1_Start + fix_verschieb * Mainform.RCParameter.DMX1_Abstand
                    fix_verschieb += 1S
                End If
                If Mainform.RCParameter.ZusatzRW Then
                    ' Applies the same wrap to 512 as the block above, using DMX2_Start,
                    ' DMX2_Abstand and its own counter. The two sequences can therefore wrap at
                    ' different devices.
                    If Mainform.RCParameter.DMX2_Start + zus_verschieb * Mainform.RCParameter.DMX2_Abstand + Mainform.RCParameter.DMX2_Abstand - 1 > 512 Then zus_verschieb = 0S
                    reply.LCon(i).DMX2_Start = Mainform.RCParameter.DMX2_Start + zus_verschieb * Mainform.RCParameter.DMX2_Abstand
                    zus_verschieb += 1S
                End If
                ' These four values are copied to every included device whether or not FixRW or
                ' ZusatzRW is set. Only the start addresses depend on those flags.
                reply.LCon(i).Param_set = Mainform.RCParameter.Paramset_Nr
                reply.LCon(i).DMX1_Out = Mainform.RCParameter.DMX1_Out
                reply.LCon(i).DMX2_Out = Mainform.RCParameter.DMX2_Out
                reply.LCon(i).DMX2_Len = Mainform.RCParameter.DMX2_Len
            ElseIf Not Mainform.RCParameter.OnlyDataExchange Then
                If Mainform.RCParameter.FixRW Then
                    If Mainform.RCParameter.DMX1_Start + fix_verschieb * Mainform.RCParameter.DMX1_Abstand + Mainform.RCParameter.DMX1_Abstand - 1 > 512 Then fix_verschieb = 0
                    reply.LCon(i).DMX1_Start = Mainform.RCParameter.DMX1_Start + fix_verschieb * Mainform.RCParameter.DMX1_Abstand
                    fix_verschieb += 1S
                End If
                If Mainform.RCParameter.ZusatzRW Then
                    If Mainform.RCParameter.DMX2_Start + zus_verschieb * Mainform.RCParameter.DMX2_Abstand + Mainform.RCParameter.DMX2_Abstand - 1 > 512 Then zus_verschieb = 0
                    reply.LCon(i).DMX2_Start = Mainform.RCParameter.DMX2_Start + zus_verschieb * Mainform.RCParameter.DMX2_Abstand
                    zus_verschieb += 1S
                End If
                reply.LCon(i).Param_set = Mainform.RCParameter.Paramset_Nr
                reply.LCon(i).DMX1_Out = Mainform.RCParameter.DMX1_Out
                reply.LCon(i).DMX2_Out = Mainform.RCParameter.DMX2_Out
                reply.LCon(i).DMX2_Len = Mainform.RCParameter.DMX2_Len
            Else
                Continue For
            End If
        Next i
        ' Reassigning and refreshing the main grid makes it show the values just written into the
        ' reply.
        Mainform.PropertyGrid1.SelectedObject = reply
        Mainform.PropertyGrid1.Refresh()
        ' Undoes the constructor's increment. Disposing the panels removes them and their child
        ' controls from Mainform.
        Mainform.messagelock -= 1S
        pn.Dispose()
        pn0.Dispose()
        _ready = True
    End Sub

    ''' <summary>
    ''' Cancel only skips writing to the devices. Changes already made through the grid and the
    ''' check boxes remain on Mainform.RCParameter.
    ''' </summary>
    Private Sub btn_abbruch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Mainform.messagelock -= 1S
        pn.Dispose()
        pn0.Dispose()
        _ready = True
    End Sub

    ''' <summary>
    ''' Reselecting the same object and refreshing redraws the grid after an edit.
    ''' </summary>
    Private Sub RCParametergrid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)
        Mainform.RCParameter = RCParametergrid.SelectedObject
        RCParametergrid.SelectedObject = Mainform.RCParameter
        RCParametergrid.Refresh()
    End Sub

    ''' <summary>
    ''' Each of the three check box handlers copies all three check states, not just its own. Any
    ''' click therefore leaves all flags matching the boxes.
    ''' </summary>
    Private Sub fixbox_Click(ByVal sender As Object, ByVal e As EventArgs)
        If fixbox.Checked Then Mainform.RCParameter.FixRW = True Else Mainform.RCParameter.FixRW = False
        If zusatzbox.Checked Then Mainform.RCParameter.ZusatzRW = True Else Mainform.RCParameter.ZusatzRW = False
        If OnlyDataExchangeBox.Checked Then Mainform.RCParameter.OnlyDataExchange = True Else Mainform.RCParameter.OnlyDataExchange = False
        RCParametergrid.SelectedObject = Mainform.RCParameter
        RCParametergrid.Refresh()
    End Sub

    Private Sub zusatzbox_Click(ByVal sender As Object, ByVal e As EventArgs)
        If fixbox.Checked Then Mainform.RCParameter.FixRW = True Else Mainform.RCParameter.FixRW = False
        If zusatzbox.Checked Then Mainform.RCParameter.ZusatzRW = True Else Mainform.RCParameter.ZusatzRW = False
        If OnlyDataExchangeBox.Checked Then Mainform.RCParameter.OnlyDataExchange = True Else Mainform.RCParameter.OnlyDataExchange = False
        RCParametergrid.SelectedObject = Mainform.RCParameter
        RCParametergrid.Refresh()
    End Sub

    Private Sub OnlyDataExchangeBox_Click(ByVal sender As Object, ByVal e As EventArgs)
        If fixbox.Checked Then Mainform.RCParameter.FixRW = True Else Mainform.RCParameter.FixRW = False
        If zusatzbox.Checked Then Mainform.RCParameter.ZusatzRW = True Else Mainform.RCParameter.ZusatzRW = False
        If OnlyDataExchangeBox.Checked Then Mainform.RCParameter.OnlyDataExchange = True Else Mainform.RCParameter.OnlyDataExchange = False
        RCParametergrid.SelectedObject = Mainform.RCParameter
        RCParametergrid.Refresh()
    End Sub


End Class

<System.Serializable(), System.ComponentModel.Editor(GetType(FilteredFileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class Fileinput
    ''' <summary>
    ''' Default file name shown until another value is assigned.
    ''' </summary>
    Public valfile As String = "DALDAREL_MSGroup.xml"

    Public Overrides Function ToString() As String
        Return valfile
    End Function
    Public Property File() As String
        Get
            ' The getter strips null characters from both ends, but ToString returns valfile
            ' unchanged, so the two can differ.
            Return valfile.Trim(ChrW(0))
        End Get
        Set(ByVal value As String)
            valfile = value
        End Set
    End Property
End Class

<System.Serializable(), System.ComponentModel.Editor(GetType(FilteredFileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class Fileinput2
    ''' <summary>
    ''' Starts empty, unlike Fileinput; otherwise it behaves the same way.
    ''' </summary>
    Public valfile As String = ""

    Public Overrides Function ToString() As String
        Return valfile
    End Function
    Public Property File() As String
        Get
            Return valfile.Trim(ChrW(0))
        End Get
        Set(ByVal value As String)
            valfile = value
        End Set
    End Property
End Class
