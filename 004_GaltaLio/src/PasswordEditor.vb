Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports GaltaLio.MS_CODE
Imports GaltaLio.Protocol
Imports GaltaLio.Helper
''' <summary>
''' Shows a password-change popup on Mainform and reports the outcome through Mainform.Passwort.
''' paint builds a dark-gray frame (pn0) around a white panel (pn) with three masked boxes: current
''' password, new password and its repeat, labelled from the caller's strings. It also adds an X
''' (cancel) button and an OK button. The constructor raises Mainform.messagelock, and the handler
''' that closes the popup lowers it again, disposes both panels and sets the flag that ready()
''' returns. Call paint once after construction.
''' </summary>
<Editor(GetType(PasswordUIEditor), GetType(UITypeEditor))> Public Class PasswordEditor
    Protected mode As PasswordConfig
    Private WithEvents btn_abbruch As New Button
    Private WithEvents btn_exit As New Button
    Private tb1 As New TextBox
    Private tb2 As New TextBox
    Private tb3 As New TextBox
    Private lb1 As New Label
    Private lb2 As New Label
    Private lb3 As New Label
    Private pn As New Panel
    Private pn0 As New Panel
    Private _ready As Boolean
    Private _entries As Short = 3
    Private _firstrun As Boolean = False
    ''' <summary>
    ''' Compared with the trimmed new entry; when both new entries equal it, it becomes the stored
    ''' password and the current-password check is skipped.
    ''' </summary>
    Private SERVICE_PW As String = "<SERVICE_PASSWORD>"
    Public Sub New(ByVal getmode As PasswordConfig)
        '## Basis-Startwert
        _ready = False
        ' The button handler that closes the popup lowers this count, so an editor that is never
        ' closed leaves it raised.
        Mainform.messagelock += 1
        mode = getmode
    End Sub

    ''' <summary>
    ''' Heights grow by 32 per string, so three strings give pn0 120 and pn 116 pixels, but the rows
    ''' stay fixed at three. str_array(0) to (2) are read, so a shorter array throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Sub paint(ByVal str_array() As String)

        pn0.BackColor = Color.DarkGray
        pn0.Height = str_array.Length * 32 + 24
        pn0.Width = 276
        pn0.Location = Control.MousePosition
        ' Top is the cursor's screen Y made relative to Mainform.Top and lifted by the height less
        ' 31. Left ignores the cursor: a width of 276 and a 17-pixel vbar give 912-276-17-6 = 613.
        pn0.Top = pn0.Top - Mainform.Top - pn0.Height + 31
        pn0.Left = 912 - pn0.Width - Mainform.vbar.Width - 6

        pn.BackColor = Color.White
        pn.Height = str_array.Length * 32 + 20
        pn.Width = 272
        pn.Location = Control.MousePosition
        pn.Top = 2
        pn.Left = 2

        Dim i As Integer
        ' pn.Top is 2, so i is -26; pn moves to 705 minus its height only when that height exceeds
        ' 703, which takes 22 strings or more.
        i = pn.Top - 28
        If i > 677 - pn.Height Then pn.Top = 705 - pn.Height

        '## Hintergrundpanel für das Hauptpanel
        Mainform.Controls.Add(pn0)
        pn0.Visible = True
        pn0.BringToFront()


        pn0.Controls.Add(pn)
        pn.Visible = True
        pn.BringToFront()


        '## Button Abbruch erstellen
        btn_abbruch.Width = 22
        btn_abbruch.Height = 22
        btn_abbruch.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Bold)
        btn_abbruch.Text = "X"
        btn_abbruch.Top = 1
        btn_abbruch.Left = 248
        '## Button Abbruch einfügen
        pn.Controls.Add(btn_abbruch)
        btn_abbruch.Visible = True
        btn_abbruch.BringToFront()
        ' The handlers have no Handles clause, so this is their only wiring; each further paint
        ' call adds another.
        AddHandler btn_abbruch.Click, AddressOf btn_abbruch_Click

        btn_exit.Width = 44
        btn_exit.Height = 22
        btn_exit.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Bold)
        btn_exit.Text = "OK"
        btn_exit.Top = 90
        btn_exit.Left = 223
        '## Button OK einfügen
        pn.Controls.Add(btn_exit)
        btn_exit.Visible = True
        btn_exit.BringToFront()
        AddHandler btn_exit.Click, AddressOf btn_exit_Click

        lb1.Width = 170
        lb1.Height = 17
        lb1.Top = 3
        lb1.Left = 4
        lb1.Text = str_array(0)
        pn.Controls.Add(lb1)
        lb1.BringToFront()

        tb1.Width = 170
        tb1.Height = 17
        tb1.Top = 19
        tb1.Left = 4
        tb1.Text = ""
        tb1.UseSystemPasswordChar = True
        pn.Controls.Add(tb1)
        tb1.BringToFront()

        lb2.Width = 170
        lb2.Height = 17
        lb2.Top = 35
        lb2.Left = 4
        lb2.Text = str_array(1)
        pn.Controls.Add(lb2)
        lb2.BringToFront()

        tb2.Width = 170
        tb2.Height = 17
        tb2.Top = 51
        tb2.Left = 4
        tb2.Text = ""
        tb2.UseSystemPasswordChar = True
        pn.Controls.Add(tb2)
        tb2.BringToFront()

        lb3.Width = 170
        lb3.Height = 17
        lb3.Top = 67
        lb3.Left = 4
        lb3.Text = str_array(2)
        pn.Controls.Add(lb3)
        lb3.BringToFront()

        tb3.Width = 170
        tb3.Height = 17
        tb3.Top = 83
        tb3.Left = 4
        tb3.Text = ""
        tb3.UseSystemPasswordChar = True
        pn.Controls.Add(tb3)
        tb3.BringToFront()

        btn_exit.Focus()
    End Sub

    Public Function ready() As Boolean
        Return _ready
    End Function

    ''' <summary>
    ''' Any new-password character that is not a lowercase letter or whitespace (e.g. the '1' in
    ''' "ab1") clears all three boxes and keeps the popup open. Otherwise exactly one branch below
    ''' runs and the popup closes.
    ''' </summary>
    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ar1, ar2 As Char()
        Dim j As Short
        ar1 = tb2.Text.ToCharArray
        ar2 = tb3.Text.ToCharArray

        For j = 0 To ar1.Length - 1
            If Char.IsLower(ar1(j)) = True Or Char.IsWhiteSpace(ar1(j)) = True Then

            Else
                CCoreHelper.Info(My.Resources.Strings.Str_Es_sind_nur_kleine_Zeichen_und_Leerzeichen_erlaubt, 2000, Color.LightPink)
                tb1.Text = ""
                tb2.Text = ""
                tb3.Text = ""
                Exit Sub
            End If
        Next

        ' Order decides the result: three empty boxes change nothing, and the service password is
        ' checked before the current one. Then come the length limit and the repeat check, so
        ' stored "abc" with entries "abc", "xyz", "xyz" ends in the Else with Passwort "xyz".
        If tb1.Text.Equals("") And tb2.Text.Equals("") And tb3.Text.Equals("") Then

        ElseIf tb2.Text.Trim.Equals(tb3.Text.Trim) And tb2.Text.Trim.Equals(SERVICE_PW) Then
            CCoreHelper.Info(My.Resources.Strings.Str_Servicepasswort_ok, 1500, Color.LightGreen)
            mode.Password = tb2.Text.ToString
            Mainform.Passwort = mode.Password
        ElseIf tb1.Text.Trim.Equals(mode.Password.Trim) = False Then
            CCoreHelper.Info(My.Resources.Strings.Str_Passwort_falsch, 1500, Color.Pink)
        ElseIf tb1.Text.Length > 6 Or tb2.Text.Length > 6 Then
            CCoreHelper.Info(My.Resources.Strings.Str_Passwort_zu_lang, 1500, Color.Pink)
        ElseIf tb2.Text.Equals(tb3.Text) = False Then
            CCoreHelper.Info(My.Resources.Strings.Str_Tippfehler, 1500, Color.Pink)
        ElseIf tb2.Text.Equals("") And tb3.Text.Equals("") Then
            ' A correct current password with both new boxes empty stores "#", unlike the empty
            ' string that cancel writes.
            Mainform.Passwort = "#"
        Else
            Mainform.Passwort = tb2.Text.ToString
            Mainform.Button_set.BackColor = Color.LightPink
        End If

        ' Reached after every branch, so a wrong-password or typo message also closes the popup.
        Mainform.messagelock -= 1
        pn.Dispose()
        pn0.Dispose()
        _ready = True
    End Sub

    Private Sub btn_abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cancel leaves mode untouched and closes the popup the same way OK does.
        Mainform.Passwort = String.Empty
        Mainform.messagelock -= 1
        pn.Dispose()
        pn0.Dispose()
        _ready = True
    End Sub

End Class
