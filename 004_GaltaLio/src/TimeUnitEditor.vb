Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports GaltaLio.MS_CODE
Imports GaltaLio.Protocol
''' <summary>
''' Shows a one-row popup on Mainform for editing a TimeUnitConfig: a text box holds its Value and a
''' combo box picks µs, ms or s by index from its Multiplier. The constructor copies both values and
''' raises Mainform.messagelock, and paint builds the panels and controls from those copies. OK
''' writes the edited number and unit index back into the same config object, lowers messagelock,
''' disposes the panels and sets the flag that ready() returns. paint must run before OK can be
''' clicked.
''' </summary>
<Editor(GetType(TimeUnitUIEditor), GetType(UITypeEditor))> Public Class TimeUnitEditor
    Protected mode As TimeUnitConfig
    Private WithEvents btn_exit As New Button
    Private tb1 As New TextBox
    Private cb1 As New ComboBox
    ''' <summary>
    ''' Copied once in the constructor, so paint shows the values the config held when the editor
    ''' was created.
    ''' </summary>
    Private _val As Integer
    Private unit As Byte
    Private pn As New Panel
    Private pn0 As New Panel
    Private _ready As Boolean
    Private _entries As Short = 3
    Private _firstrun As Boolean = False
    Public Sub New(ByVal getmode As TimeUnitConfig)
        '## Basis-Startwert
        _ready = False
        Mainform.messagelock += 1
        mode = getmode
        _val = getmode.Value
        unit = getmode.Multiplier
    End Sub

    ''' <summary>
    ''' str_array is not read here. The frame is 24 pixels high and sits 40 pixels above the cursor;
    ''' with a 17-pixel vbar, Left is 912-246-17+6 = 655.
    ''' </summary>
    Public Sub paint(ByVal str_array() As String)

        pn0.BackColor = Color.DarkGray
        pn0.Height = 24
        pn0.Width = 246
        pn0.Location = Control.MousePosition
        pn0.Top = pn0.Top - Mainform.Top - pn0.Height - 16
        pn0.Left = 912 - pn0.Width - Mainform.vbar.Width + 6

        pn.BackColor = Color.White
        pn.Height = 22
        pn.Width = 242
        pn.Location = Control.MousePosition
        pn.Top = 2
        pn.Left = 2

        Dim i As Integer
        i = pn.Top - 28
        If i > 677 - pn.Height Then pn.Top = 705 - pn.Height

        '## Hintergrundpanel für das Hauptpanel
        Mainform.Controls.Add(pn0)
        pn0.Visible = True
        pn0.BringToFront()


        pn0.Controls.Add(pn)
        pn.Visible = True
        pn.BringToFront()


        '## Button erstellen
        btn_exit.Width = 44
        btn_exit.Height = 22
        btn_exit.Font = MyFont("Microsoft Sans Serif", 9.25, FontStyle.Bold)
        btn_exit.Text = "OK"
        btn_exit.Top = 1
        btn_exit.Left = pn.Width - 45
        '## Button OK einfügen
        pn.Controls.Add(btn_exit)
        btn_exit.Visible = True
        btn_exit.BringToFront()
        AddHandler btn_exit.Click, AddressOf btn_exit_Click

        tb1.Width = 70
        tb1.Height = 17
        tb1.Top = 1
        tb1.Left = 1
        tb1.Text = ""
        pn.Controls.Add(tb1)
        tb1.Text = _val.ToString
        tb1.BringToFront()

        cb1.Top = 1
        cb1.Left = 71
        cb1.Width = 50
        cb1.Items.Add("µs")
        cb1.Items.Add("ms")
        cb1.Items.Add("s")
        pn.Controls.Add(cb1)
        cb1.Visible = True
        ' unit is used directly as the index, so a stored Multiplier above 2 throws
        ' ArgumentOutOfRangeException.
        cb1.SelectedIndex = unit
        cb1.BringToFront()

        btn_exit.Focus()
    End Sub

    Public Function ready() As Boolean
        Return _ready
    End Function

    ''' <summary>
    ''' Val takes the leading number, so "12ms" gives 12 and "abc" gives 0, and CInt rounds half to
    ''' even. An empty box keeps the old Value, and a missing unit selection becomes µs (index 0).
    ''' </summary>
    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If tb1.Text.Length > 0 Then
            mode.Value = CInt(Val(tb1.Text))

        Else

        End If
        If cb1.SelectedIndex < 0 Then
            cb1.SelectedIndex = 0
        End If
        mode.Multiplier = CByte(cb1.SelectedIndex)

        Mainform.messagelock -= 1
        pn.Dispose()
        pn0.Dispose()
        _ready = True
    End Sub

End Class
