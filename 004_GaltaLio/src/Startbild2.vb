''' <summary>
''' Shows a start window for choosing a network adapter, hosting a PrepareNetwork control above a
''' status area, two buttons and a progress bar. Without the IP hint, the constructor shows a splash
''' picture and starts a one-shot timer that picks the adapter whose number is stored in the
''' registry and clicks Start on its own; otherwise the user picks a row. A second timer watches for
''' the adapter control disabling itself and turns its last key into Start or Cancel. Start either
''' just advances the progress bar, or checks the IP, optionally applies new IP settings and stores
''' the chosen adapter number. Cancel and early closing end the process.
''' </summary>
Public Class Startbild2
    Inherits Form
    Const BUTTONWIDTH As Integer = 150
    Const BUTTONHEIGHT As Integer = 50
    Private WithEvents buttonAbbruch As New Button()
    Private valAdapterstate As PrepareNetwork.Adapterstate
    Private valOldAdapterstate As PrepareNetwork.Adapterstate
    Private WithEvents buttonStart As New Button
    Private Label1 As New Label
    Private Label2 As New Label
    Private Label3 As New Label
    Private prepnw As PrepareNetwork
    Private pbar As New ProgressBar
    Private WithEvents About As New PictureBox
    Private WithEvents ti As New Timer
    Private WithEvents GridKeyCode_Timer As New Timer
    ''' <summary>
    ''' Set only by the automatic timer path so that the next Start click skips validation and IP
    ''' changes; that click clears it again.
    ''' </summary>
    Private dasonstniemandklickt As Boolean = False
    ''' <summary>
    ''' Becomes True on the first Start click; until then, closing the form ends the process.
    ''' </summary>
    Private running As Boolean = False
    Private wine As Boolean = False
    Public Sub New(ByVal ipHinweis As Boolean, ByVal _wine As Boolean)
        wine = _wine
        Height = 320
        Width = 624
        BackColor = SystemColors.Control
        FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        ShowInTaskbar = True
        Icon = My.Resources.NETHOOD
        AddHandler ti.Tick, AddressOf ti_tick
        AddHandler GridKeyCode_Timer.Tick, AddressOf GridKeyCode_Timer_Tick
        Text = "Netzwerkadapter wählen"

        pbar.BackColor = Color.LightBlue
        pbar.Height = 20
        pbar.Width = Width - 17
        pbar.Dock = DockStyle.Bottom
        Controls.Add(pbar)
        pbar.BringToFront()
        ' Progress starts at 0 of 5; each Start path then adds 4 to Maximum and 3 to Value, e.g. 3
        ' of 5 on the automatic path ends at 6 of 9.
        pbar.Value = 0 : pbar.Maximum = 5

        buttonAbbruch.Name = "Abbruch"
        buttonAbbruch.Size = New Size(BUTTONWIDTH, BUTTONHEIGHT)
        buttonAbbruch.TabIndex = 4
        buttonAbbruch.Text = "Abbruch"
        buttonAbbruch.UseVisualStyleBackColor = True
        buttonAbbruch.DialogResult = Windows.Forms.DialogResult.Cancel
        AddHandler buttonAbbruch.Click, AddressOf buttonAbbruch_Click
        AddHandler buttonAbbruch.KeyDown, AddressOf Key_Down

        buttonStart.Name = "Start"
        buttonStart.Size = New Size(BUTTONWIDTH, BUTTONHEIGHT)
        buttonStart.TabIndex = 6
        buttonStart.Text = "Start"
        buttonStart.UseVisualStyleBackColor = True
        buttonStart.DialogResult = Windows.Forms.DialogResult.OK
        AddHandler buttonStart.Click, AddressOf buttonStart_Click
        AddHandler buttonStart.KeyDown, AddressOf Key_Down
        ' Buttons sit bottom-right above the progress bar, with Start rightmost and a 3-pixel gap;
        ' SizeChanged repeats this arithmetic.
        buttonStart.Location = New Point(ClientSize.Width - BUTTONWIDTH - 3, ClientSize.Height - BUTTONHEIGHT - pbar.Height - 3)
        buttonAbbruch.Location = New Point(ClientSize.Width - BUTTONWIDTH - BUTTONWIDTH - 6, ClientSize.Height - BUTTONHEIGHT - pbar.Height - 3)
        Controls.Add(buttonAbbruch)
        Controls.Add(buttonStart)

        Label1.AutoSize = True
        ' The three status labels stack 13 pixels apart at the left of the button row.
        Label1.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height)
        Label1.Name = "Label1"
        Label1.Size = New Size(39, 13)
        Label1.TabIndex = 1
        Label1.Text = ""
        Controls.Add(Label1)

        Label2.AutoSize = True
        Label2.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height + 13)
        Label2.Name = "Label2"
        Label2.Size = New Size(39, 13)
        Label2.TabIndex = 2
        Label2.Text = ""
        Controls.Add(Label2)

        Label3.AutoSize = True
        Label3.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height + 26)
        Label3.Name = "Label3"
        Label3.Size = New Size(39, 13)
        Label3.TabIndex = 3
        Label3.Text = ""
        Controls.Add(Label3)

        ' Both timers tick every 100 ms; only the key watcher starts here, and the adapter timer
        ' starts only without the IP hint.
        ti.Interval = 100 : GridKeyCode_Timer.Interval = 100
        GridKeyCode_Timer.Start()
        BringToFront() : Refresh()
        About.Name = "about"
        About.Size = New Size(ClientSize.Width, ClientSize.Height - pbar.Height)
        About.SizeMode = PictureBoxSizeMode.StretchImage
        About.Location = New Point(0, 0)
        About.Image = Image.FromStream(Mainform.GetPictureFromRessource("RMMobile.bmp"))
        Location = New Point(Screen.PrimaryScreen.Bounds.Width / 2 - Width / 2, _
  Screen.PrimaryScreen.Bounds.Height / 2 - Height / 2)

        Cursor = Cursors.WaitCursor
        ' The adapter control fills the client area above the buttons, leaving room for the bar,
        ' the buttons and a 6-pixel margin.
        prepnw = New PrepareNetwork(Me, New Point(0, 0), New Size(ClientSize.Width, ClientSize.Height - pbar.Height - BUTTONHEIGHT - 6), wine)
        prepnw.AddLoopback()
        If ipHinweis = False Then
            Text = "Starting..." + prepnw.AdapterName
            Controls.Add(About)
            About.Show() : About.BringToFront()
            pbar.Value = 3
            ti.Start()
        End If
        prepnw.SelectMe()
        Cursor = Cursors.Default

    End Sub
    ReadOnly Property Adapterstate As PrepareNetwork.Adapterstate
        Get
            Return valAdapterstate
        End Get
    End Property
    Private Sub ti_tick()
        ' Disabling first makes this run once. The stored adapter number finds its grid row, whose
        ' Tag becomes the result, and Start is clicked with the automatic flag set; the same
        ' number is then written back.
        ti.Enabled = False
        Dim adapternummer As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AdapterNrUsed", Nothing)
        valAdapterstate = DirectCast(prepnw.FindRowByGUID(adapternummer).Tag, PrepareNetwork.Adapterstate)
        dasonstniemandklickt = True
        buttonStart.PerformClick()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AdapterNrUsed", adapternummer)

    End Sub
    Private Sub GridKeyCode_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles GridKeyCode_Timer.Tick
        ' The adapter control disabling itself counts as the user having finished in the grid; the
        ' watcher stops, and Escape maps to Cancel while any other key maps to Start.
        If prepnw.Enabled = False Then
            GridKeyCode_Timer.Enabled = False
            If prepnw.GridKeyDown = Keys.Escape Then
                buttonAbbruch.PerformClick()
            Else
                buttonStart.PerformClick()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Attached to both buttons: Enter acts as Start and Escape as Cancel.
    ''' </summary>
    Sub Key_Down(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            buttonStart.PerformClick()
        ElseIf e.KeyCode = Keys.Escape Then
            buttonAbbruch.PerformClick()
        End If
    End Sub
    Public Sub buttonStart_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Marks the form running and disables both buttons before any work, so a later close does
        ' not end the process.
        running = True
        buttonStart.Enabled = False : buttonAbbruch.Enabled = False
        If prepnw Is Nothing Then Exit Sub
        If dasonstniemandklickt = True Then
            dasonstniemandklickt = False
            ' Three one-second pauses on the UI thread, each raising Maximum and Value, so the bar
            ' visibly moves before the click finishes.
            pbar.Maximum += 2 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
            pbar.Maximum += 1 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
            pbar.Maximum += 1 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
        Else

            valAdapterstate = DirectCast(prepnw.AktRow.Tag, PrepareNetwork.Adapterstate)
            ' An empty IP ends the whole process after the message; End follows the re-enabling of
            ' the buttons.
            If valAdapterstate.str_ip.Equals(String.Empty) = True Then
                MsgBox("IP-Feld darf nicht leer sein, Abbruch")
                buttonStart.Enabled = True : buttonAbbruch.Enabled = True
                End
            Else
                buttonStart.DialogResult = Windows.Forms.DialogResult.OK
            End If
            prepnw.Enabled = False
            If prepnw.Changed = True Then
                ' A changed Loopback row returns here, skipping the prompt, the progress steps and
                ' the registry write, with both buttons still disabled.
                If prepnw.AktRow.Cells(1).Value.Equals("Loopback") = True Then Exit Sub
                Dim antwort As MsgBoxResult = MsgBox("Vorher IP-Einstellungen ändern?", MsgBoxStyle.YesNo, "Achtung")
                If antwort = MsgBoxResult.Yes Then
                    Dim rog As String = String.Empty
                    Label1.Text = "wait..." : Label2.Text = String.Empty : Label3.Text = String.Empty
                    ' SetIP's returned text goes to the third label, and the row is then refreshed
                    ' with False; declining instead refreshes it with True and takes its Tag as
                    ' the result.
                    Label3.Text = prepnw.SetIP(valAdapterstate)
                    Label1.Text = prepnw.AdapterName
                    Label2.Text = prepnw.Info1 + " " + prepnw.Info2


                    prepnw.UpdateRow2(prepnw.AktRow, False)
                Else
                    prepnw.UpdateRow2(prepnw.AktRow, True)
                    valAdapterstate = prepnw.AktRow.Tag
                End If

            End If

            pbar.Maximum += 2 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
            pbar.Maximum += 1 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
            pbar.Maximum += 1 : pbar.Value += 1
            Threading.Thread.Sleep(1000) : pbar.Refresh()
            ' Column 0 of the chosen row holds the number that ti_tick later looks up by GUID on
            ' the automatic path.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AdapterNrUsed", prepnw.AktRow.Cells(0).Value.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Cancel ends the whole process rather than only closing the form.
    ''' </summary>
    Public Sub buttonAbbruch_Click(ByVal sender As Object, ByVal e As EventArgs)
        End
    End Sub

    Private Sub Startbild2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If running = False Then
            End
        End If
    End Sub


    Private Sub Startbild2_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' Centres the form on the primary screen each time its visibility changes.
        Location = New Point(Screen.PrimaryScreen.Bounds.Width / 2 - Width / 2, _
  Screen.PrimaryScreen.Bounds.Height / 2 - Height / 2)
    End Sub

    Private Sub Startbild2_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        ' Enforces the initial 624 x 320 as a minimum after each user resize.
        If Height < 320 Then Height = 320
        If Width < 624 Then Width = 624
    End Sub

    Private Sub Startbild2_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ' SizeChanged already fires when the constructor sets Height and Width, before prepnw
        ' exists; the caught NullReferenceException skips that early layout.
        Try
            buttonStart.Location = New Point(ClientSize.Width - BUTTONWIDTH - 3, ClientSize.Height - BUTTONHEIGHT - pbar.Height - 3)
            buttonAbbruch.Location = New Point(ClientSize.Width - BUTTONWIDTH - BUTTONWIDTH - 6, ClientSize.Height - BUTTONHEIGHT - pbar.Height - 3)
            prepnw.Size = New Size(ClientSize.Width, ClientSize.Height - pbar.Height - BUTTONHEIGHT - 6)
            Label1.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height)
            Label2.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height + 13)
            Label3.Location = New Point(12, ClientSize.Height - BUTTONHEIGHT - pbar.Height + 26)
        Catch ex As NullReferenceException

        End Try

    End Sub


End Class
