Imports System.Windows.Forms

Public Class InfoTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
    End Sub

    ''' <summary>The stand-in's device n on the program's network (the MasterGate is 3), and its tree key.</summary>
    Private Shared Function Address(n As Integer) As String
        Return GatewayFixture.ProgramIp.Substring(0, GatewayFixture.ProgramIp.LastIndexOf("."c) + 1) & n
    End Function

    Private Shared Function Key(n As Integer) As String
        Return String.Join(".", Address(n).Split("."c).Select(Function(b) CInt(b).ToString("000")))
    End Function

    ''' <summary>Selects the MasterGate (device 3) and waits for its 0x4C52 reply node.</summary>
    Private Function MasterGate() As TreeNode
        ' The language switch empties the tree; Refresh finds the devices again.
        If fx.Node(Key(3)) Is Nothing Then fx.Ui(Sub() fx.Form.Button_new.PerformClick())
        Assert.True(fx.WaitFor(Function() fx.Node(Key(3)) IsNot Nothing))
        Dim root As TreeNode = fx.Node(Key(3))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root)
        Assert.True(fx.WaitFor(Function() root.Nodes.Count > 0 AndAlso TypeOf root.Nodes(0).Tag Is GaltaLio.Protocol.DALDARELReply))
        Return root
    End Function

    <Fact>
    Public Sub NetworkInformationShowsTheCountersTheDeviceReplied()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        fx.Ui(Sub() f.NetzwerkinformationenToolStripMenuItem.PerformClick())
        Dim info As GaltaLio.Protocol.AllCountersInfo = fx.Ui(Function() f.NWInfoGrid.SelectedObject)
        Assert.Equal(Key(3) & "    MasterGate", fx.Ui(Function() f.NWInfo.Text))
        Assert.Equal(1L, info.Counters.PowerON_Starts)
        fx.Ui(Sub() f.NWInfo.Close())
    End Sub

    <Fact>
    Public Sub RoutingInformationShowsTheRoutingProperties()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        fx.Ui(Sub() f.RoutinginformationToolStripMenuItem.PerformClick())
        Dim rows As String() = fx.Ui(Function() f.RInfoGrid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem)().Select(Function(g) g.Label).ToArray())
        Assert.Equal(Key(3) & "    MasterGate", fx.Ui(Function() f.RInfo.Text))
        Assert.Equal(8, rows.Length)
        Assert.StartsWith("Buffer", rows(0))
        ' Its Update button shows the routing again and leaves the main grid on the device.
        Dim grids As Object() = fx.Ui(Function()
                                          Dim main As Object = f.PropertyGrid1.SelectedObject
                                          f.RInfoGrid.SelectedObject = Nothing
                                          f.RInfo.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
                                          Return {main, f.PropertyGrid1.SelectedObject, f.RInfoGrid.SelectedObject}
                                      End Function)
        Assert.Same(grids(0), grids(1))
        Assert.NotNull(grids(2))
        fx.Ui(Sub() f.RInfo.Close())
    End Sub

    <Fact>
    Public Sub RoutingUpdateWithNoNodeSelectedLeavesTheMainGridAsItIs()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        fx.Ui(Sub() f.RoutinginformationToolStripMenuItem.PerformClick())
        Dim shown As Object = fx.Ui(Function()
                                        f.TreeView1.SelectedNode = Nothing
                                        Dim before As Object = f.PropertyGrid1.SelectedObject
                                        f.RInfo.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
                                        f.RInfo.Close()
                                        Return before
                                    End Function)
        Assert.Same(shown, fx.Ui(Function() f.PropertyGrid1.SelectedObject))
    End Sub

    <Fact>
    Public Sub DiagnoseShowsTheDiagnosticDataTheDeviceSends()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        ' The menu handler runs until the window is closed; the test looks in from outside.
        f.BeginInvoke(New Action(Sub() f.DiagnoseToolStripMenuItem.PerformClick()))
        Assert.True(fx.WaitFor(Function() f.DiagTextBox IsNot Nothing AndAlso f.DiagTextBox.Text.Contains("MasterGate: up"), 30))
        fx.Ui(Sub() f.DiagInfo.Close())
        Assert.True(fx.WaitFor(Function() f.DoDiag.Equals(Net.IPAddress.None)))
    End Sub

    <Fact>
    Public Sub DiagnoseGoesOnWithNoNodeSelectedAndEndsWhenItsWindowCloses()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        f.BeginInvoke(New Action(Sub() f.DiagnoseToolStripMenuItem.PerformClick()))
        Assert.True(fx.WaitFor(Function() f.DiagTextBox IsNot Nothing AndAlso f.DiagTextBox.Text.Contains("MasterGate: up"), 30))
        Dim seen As Integer = fx.Ui(Function()
                                        f.TreeView1.SelectedNode = Nothing
                                        Return f.DiagTextBox.Lines.Length
                                    End Function)
        Assert.True(fx.WaitFor(Function() f.DiagTextBox.Lines.Length > seen, 30))
        fx.Ui(Sub() f.DiagInfo.Close())
        Assert.True(fx.WaitFor(Function() f.DoDiag.Equals(Net.IPAddress.None)))
    End Sub

    ''' <summary>Opens the selected node's context menu (Shift+F10) and clicks its entry at index.</summary>
    Private Sub ContextMenuClick(index As Integer)
        fx.Ui(Sub()
                  Dim tv As TreeView = fx.Form.TreeView1
                  Protect(tv, "OnKeyDown", New KeyEventArgs(Keys.F10 Or Keys.Shift))
                  Dim menu As ContextMenuStrip = tv.SelectedNode.ContextMenuStrip
                  menu.Show(tv, Drawing.Point.Empty)
                  ' What a mouse click on the entry raises (Mono's PerformClick raises Click only).
                  Protect(menu, "OnItemClicked", New ToolStripItemClickedEventArgs(menu.Items(index)))
              End Sub)
    End Sub

    ''' <summary>Raises a control's event through its protected On... method, as input would.</summary>
    Private Shared Sub Protect(c As Object, method As String, e As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub StatusViewShowsTheDeviceState()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        ' Levels sent to the gateway's first output universe: its state (0x4C54) reports their
        ' channel count.
        Dim dmx(529) As Byte
        Text.Encoding.ASCII.GetBytes("Art-Net").CopyTo(dmx, 0)
        dmx(9) = &H50 : dmx(11) = 14 : dmx(16) = 2
        Using gw As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Parse(Address(12)), 0))
            Dim sendDmx As Func(Of Boolean) = Function() gw.Send(dmx, dmx.Length, New Net.IPEndPoint(Net.IPAddress.Parse(Address(3)), 6454)) > 0
            Assert.True(fx.WaitFor(Function() sendDmx() AndAlso f.AktStateProt IsNot Nothing AndAlso f.AktStateProt.DMX_State(0).Eth_Protlen(0) = 512, 30))
            ContextMenuClick(0)
            Dim view As Form = fx.Ui(Function() Application.OpenForms.OfType(Of GaltaLio.Statusview2)().Single())
            Try
                Assert.StartsWith("Statusansicht    MasterGate", fx.Ui(Function() view.Text))
                Assert.True(fx.WaitFor(Function() Shown(view, "Channels") = "512"))
            Finally
                fx.Ui(Sub() view.Close())
            End Try
        End Using
    End Sub

    ''' <summary>The value of the first status row with this caption.</summary>
    Private Shared Function Shown(c As Control, caption As String) As String
        If c.Name = "pn" AndAlso c.Controls.Count = 3 AndAlso c.Controls(0).Text = caption Then Return c.Controls(2).Text
        Return c.Controls.Cast(Of Control)().Select(Function(x) Shown(x, caption)).FirstOrDefault(Function(v) v IsNot Nothing)
    End Function

    <Fact>
    Public Sub StatusViewOpensForADeviceThatListsNoPort()
        Dim f As GaltaLio.Mainform = fx.Form
        fx.Choose(Key(6))
        Dim root As TreeNode = fx.Node(Key(6))
        Assert.True(fx.WaitFor(Function() root.Nodes.Count > 0 AndAlso TypeOf root.Nodes(0).Tag Is GaltaLio.Protocol.DALDARELReply))
        ' Under Mono an exception in Load ends the program: the handler keeps the test run going.
        Dim failed As Threading.ThreadExceptionEventHandler = Sub(s, e) Console.WriteLine(e.Exception)
        fx.Ui(Sub() AddHandler Application.ThreadException, failed)
        ' The RailController as it replies with all eight buffers switched off.
        fx.Post(Sub()
                    Dim reply As GaltaLio.Protocol.DALDARELReply = root.Nodes(0).Tag
                    For Each b As GaltaLio.Protocol.BufferProperty In {reply.Buffer_1, reply.Buffer_2, reply.Buffer_3, reply.Buffer_4, reply.Buffer_5, reply.Buffer_6, reply.Buffer_7, reply.Buffer_8}
                        b.valBuffers.Config = 0
                    Next
                    ContextMenuClick(0)
                End Sub)
        Try
            ' Loaded, it holds the lock as for any device, with an empty port list.
            Assert.True(fx.WaitFor(Function() f.messagelock = 1 AndAlso Application.OpenForms.OfType(Of GaltaLio.Statusview2)().Any()))
            Assert.Equal(0, fx.Ui(Function() CType(Application.OpenForms.OfType(Of GaltaLio.Statusview2)().Single().Controls.Find("portbox", True)(0), ComboBox).Items.Count))
        Finally
            fx.Ui(Sub()
                      RemoveHandler Application.ThreadException, failed
                      Application.OpenForms.OfType(Of GaltaLio.Statusview2)().SingleOrDefault()?.Close()
                  End Sub)
        End Try
        Assert.True(fx.WaitFor(Function() f.messagelock = 0))
    End Sub

    <Fact>
    Public Sub PatchingEditorReadsThePatchAndWritesAChangedOneBack()
        Dim f As GaltaLio.Mainform = fx.Form
        Dim root As TreeNode = MasterGate()
        ' Patching is switched on in the device's settings and sent with Update.
        Dim reply As GaltaLio.Protocol.DALDARELReply = root.Nodes(0).Tag
        If reply.Patching <> GaltaLio.Protocol.anaus._on Then
            fx.Ui(Sub()
                      f.TreeView1.SelectedNode = root.Nodes(0)
                      reply.Patching = GaltaLio.Protocol.anaus._on
                      f.UpdateToolStripMenuItem.PerformClick()
                      f.TreeView1.SelectedNode = root
                  End Sub)
            Assert.True(fx.WaitFor(Function() CType(root.Nodes(0).Tag, GaltaLio.Protocol.DALDARELReply).Patching = GaltaLio.Protocol.anaus._on))
        End If
        ContextMenuClick(10)
        Dim pn As Control = fx.Ui(Function() f.Controls("Rangierung"))
        Assert.NotNull(pn)
        Try
            Dim click As Func(Of String, IAsyncResult) = Function(text) f.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()))
            Dim label13 As Func(Of String) = Function() pn.Controls.OfType(Of Label)().Select(Function(l) l.Text).FirstOrDefault(Function(t) t.StartsWith("Read from"))
            Dim project As TextBox = fx.Ui(Function() pn.Controls("TextBox3_Project"))
            click("1")
            click("Read")
            Answer("Yes")
            Assert.True(fx.WaitFor(Function() label13() IsNot Nothing))
            Assert.Equal("Read from " & Address(3) & "  MasterGate", fx.Ui(label13))
            ' A new project name goes to the device with the port's patch and comes back on reading.
            Dim name As String = "Stage " & DateTime.Now.Ticks Mod 1000
            fx.Ui(Sub() project.Text = name)
            Dim sent As IAsyncResult = click("Send")
            Answer("Yes")
            ' The send goes on once its question closes: the name is cleared after it is done.
            Assert.True(fx.WaitFor(Function() sent.IsCompleted))
            fx.Ui(Sub() project.Text = "")
            ' Sending leaves no port chosen: port 1 is chosen again to read it.
            click("1")
            click("Read")
            Answer("Yes")
            Assert.True(fx.WaitFor(Function() project.Text = name))
        Finally
            ClosePatchingEditor(pn)
        End Try
    End Sub

    ''' <summary>Opens the MasterGate's patching editor (8 ports), runs the steps on its panel and closes it, confirming the close.</summary>
    Private Sub InPatchingEditor(steps As Action(Of Control))
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        ContextMenuClick(10)
        Dim pn As Control = fx.Ui(Function() f.Controls("Rangierung"))
        Try
            steps(pn)
        Finally
            ClosePatchingEditor(pn)
        End Try
    End Sub

    ''' <summary>Closes the patching editor with its X, confirming the close where a port shows unsent changes.</summary>
    Private Sub ClosePatchingEditor(pn As Control)
        Dim f As GaltaLio.Mainform = fx.Form
        f.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "X").PerformClick()))
        Assert.True(fx.WaitFor(Function()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                   If box IsNot Nothing Then box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                   Return f.Controls("Rangierung") Is Nothing AndAlso f.messagelock = 0
                               End Function))
    End Sub

    <Fact>
    Public Sub PatchingEditorDrawsItsGridAgainAfterAWholeRepaint()
        InPatchingEditor(Sub(pn)
                             ' Channel 201's cell (block 50: x 9 + 2 * 104, y 29 + 6 * 26), its lower right corner clear of its numbers.
                             Dim corner As Drawing.Point = fx.Ui(Function() pn.PointToScreen(New Drawing.Point(217 + 22, 185 + 22)))
                             Dim black As Func(Of Boolean) = Function()
                                                                 Using b As New Drawing.Bitmap(1, 1)
                                                                     Using g As Drawing.Graphics = Drawing.Graphics.FromImage(b)
                                                                         g.CopyFromScreen(corner, Drawing.Point.Empty, New Drawing.Size(1, 1))
                                                                     End Using
                                                                     Return b.GetPixel(0, 0).ToArgb() = Drawing.Color.Black.ToArgb()
                                                                 End Using
                                                             End Function
                             Assert.True(fx.WaitFor(black), "drawn at the start")
                             ' What a window uncovering the whole panel causes: the panel is erased and painted.
                             fx.Ui(Sub() pn.Refresh())
                             Assert.True(fx.WaitFor(black), "drawn again")
                         End Sub)
    End Sub

    <Fact>
    Public Sub PatchingEditorKeepsAPortUnsentWhenItsSendIsDeclined()
        InPatchingEditor(Sub(pn)
                             Dim port1 As Button = fx.Ui(Function() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "1"))
                             fx.Ui(Sub()
                                       port1.PerformClick()
                                       pn.Controls("TextBox3_Project").Text = "Unsent"
                                   End Sub)
                             Dim send As IAsyncResult = fx.Form.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "Send").PerformClick()))
                             Answer("No")
                             Assert.True(fx.WaitFor(Function() send.IsCompleted))
                             ' Red marks a port with changes not yet sent or saved.
                             Assert.Equal(Drawing.Color.Red, fx.Ui(Function() port1.ForeColor))
                         End Sub)
    End Sub

    <Fact>
    Public Sub PatchingEditorRefusesASourcePortTheDeviceLacks()
        InPatchingEditor(Sub(pn)
                             Dim slot As Control = fx.Ui(Function() pn.Controls("TextBox1_Slot"))
                             Dim typed As IAsyncResult = fx.Form.BeginInvoke(New Action(Sub() slot.Text = "9"))
                             Answer("OK")
                             Assert.True(fx.WaitFor(Function() typed.IsCompleted))
                             Assert.Equal("8", fx.Ui(Function() slot.Text))
                         End Sub)
    End Sub

    <Fact>
    Public Sub ProgramSettingsAreSavedToTheRegistryAndReadAtTheNextStart()
        Dim f As GaltaLio.Mainform = fx.Form
        Dim before As Short = fx.Ui(Function() f.Programmeinstellungen.PollInterval)
        Dim wanted As Short = If(before = 2500S, 2600S, 2500S)
        ' The settings box runs its own wait loop until it is closed.
        f.BeginInvoke(New Action(Sub() f.ProgrammeinstellungenToolStripMenuItem.PerformClick()))
        Assert.True(fx.WaitFor(Function() f.Controls("Settingsbox") IsNot Nothing))
        Dim box As Control = fx.Ui(Function() f.Controls("Settingsbox"))
        Try
            Dim grid As PropertyGrid = fx.Ui(Function() box.Controls("settingsgrid"))
            Assert.Same(f.Programmeinstellungen, fx.Ui(Function() grid.SelectedObject))
            fx.Ui(Sub() f.Programmeinstellungen.PollInterval = wanted)   ' as the grid sets it
            fx.Ui(Sub() box.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save settings" OrElse b.Text = "Einstellungen speichern").PerformClick())
            Assert.Equal(CStr(wanted), CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "Polling", Nothing)))
            ' What the next start reads.
            Assert.Equal(wanted, New GaltaLio.Protocol.Settings(f.BUILD).PollInterval)
        Finally
            fx.Ui(Sub()
                      f.Programmeinstellungen.PollInterval = before
                      f.Programmeinstellungen.SetRegEntries()
                      box.Controls("Settingsbox_Kopf").Controls.OfType(Of Button)().Single().PerformClick()
                  End Sub)
        End Try
        Assert.True(fx.WaitFor(Function() f.Controls("Settingsbox") Is Nothing AndAlso f.messagelock = 0))
    End Sub

    <Fact>
    Public Sub LanguageSwitchShowsTheMenusInTheOtherLanguage()
        Dim f As GaltaLio.Mainform = fx.Form
        Dim shown As New List(Of String)
        For i As Integer = 1 To 2
            UserClick(f.SpracheToolStripMenuItem)
            shown.Add(fx.Ui(Function() f.DateiToolStripMenuItem.Text & "|" & f.PollingAusToolStripMenuItem.Text & "|" & f.SpracheToolStripMenuItem.Text))
        Next
        Assert.Contains("File|Polling off|Deutsch", shown)
        Assert.Contains("Datei|Polling aus|English", shown)
    End Sub

    ''' <summary>Clicks from the window's message loop, as a user does: code run through Invoke
    ''' runs in the calling thread's culture.</summary>
    Private Sub UserClick(item As ToolStripItem, Optional wait As Boolean = True)
        Dim done As Boolean
        fx.Ui(Sub()
                  Dim t As New Timer With {.Interval = 1}
                  AddHandler t.Tick, Sub()
                                         t.Dispose()
                                         item.PerformClick()
                                         done = True
                                     End Sub
                  t.Start()
              End Sub)
        If wait Then Assert.True(fx.WaitFor(Function() done))
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramVersion()
        Dim f As GaltaLio.Mainform = fx.Form
        f.BeginInvoke(New Action(Sub() f.AboutToolStripMenuItem.PerformClick()))
        Assert.True(fx.WaitFor(Function() f.Controls("About") IsNot Nothing))
        Dim about As Control = fx.Ui(Function() f.Controls("About"))
        Dim text As String = fx.Ui(Function() about.Controls.OfType(Of Label)().Single().Text)
        Assert.StartsWith("GaltaLio" & vbNewLine & "Build " & f.BUILD, text)
        fx.Ui(Sub() about.Controls.OfType(Of Button)().Single().PerformClick())
        Assert.True(fx.WaitFor(Function() f.Controls("About") Is Nothing AndAlso f.messagelock = 0))
    End Sub

    <Fact>
    Public Sub LogWindowsShowWhatTheProgramLogged()
        Dim f As GaltaLio.Mainform = fx.Form
        ' A setting from a file that does not convert is logged and kept for Last Errors.
        Dim source As String = "InfoTests " & DateTime.Now.Ticks
        fx.Ui(Sub()
                  Dim param As Object = 0S
                  f.errStr = GaltaLio.Helper.CCoreHelper.paramAssign(f.errStr, source, param, "x")
              End Sub)
        Dim line As String = source & " not assigned. Reason: InvalidCastException"
        Assert.Contains(line, IO.File.ReadAllText(IO.Path.GetTempPath() & "debug.txt"))
        fx.Ui(Sub() f.MessagesToolStripMenuItem.PerformClick())
        Assert.True(fx.Ui(Function() f.debugform.Visible AndAlso f.Diagprintbox.Text.Contains(line)))
        fx.Ui(Sub() f.MessagesToolStripMenuItem.PerformClick())
        f.BeginInvoke(New Action(Sub() f.LastErrorsToolStripMenuItem.PerformClick()))
        Assert.Equal("Last Errors", Answer("OK"))
        Assert.True(fx.WaitFor(Function() f.errStr = String.Empty))
        ' The protocol log lists the packets received from now on.
        fx.Ui(Sub() f.ProtokolleToolStripMenuItem.PerformClick())
        Assert.True(fx.WaitFor(Function() f.protdebugform.Visible AndAlso f.ProtDiagprintbox.Text.Contains("OpPollReply")))
        fx.Ui(Sub()
                  f.btn_stop.PerformClick()
                  f.btn_hide.PerformClick()
              End Sub)
        Assert.False(fx.Ui(Function() f.protdebugflag OrElse f.protdebugform.Visible))
    End Sub

    <Fact>
    Public Sub HelpLooksForItsChmFileAndDebugTxtOpensInTheTextViewer()
        Dim f As GaltaLio.Mainform = fx.Form
        ' The start looked for the help file beside the program; there is none.
        Assert.Contains("=== GaltaLio_xxx.chm not in the start directory of application ===", fx.Ui(Function() f.Diagprintbox.Text))
        ' Opening it, the help viewer reports that it cannot show the missing file.
        UserClick(f.HilfeToolStripMenuItem1, False)
        Answer("OK")
        ' Debug.txt goes to the desktop's opener, here a script that notes what it was given.
        Dim bin As String = IO.Path.Combine(IO.Path.GetTempPath(), "infotests-" & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(bin)
        Dim opened As String = IO.Path.Combine(bin, "opened")
        IO.File.WriteAllText(IO.Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & path)
        Try
            UserClick(f.DebugtxtÖffnenToolStripMenuItem)
            Assert.True(fx.WaitFor(Function() IO.File.Exists(opened)))
            Assert.Equal(IO.Path.GetTempPath() & "debug.txt", IO.File.ReadAllText(opened).Trim())
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
            IO.Directory.Delete(bin, True)
        End Try
    End Sub

    ''' <summary>Answers the message box the program shows with the button of this text; gives its title.</summary>
    Private Function Answer(button As String) As String
        Dim title As String = Nothing
        Assert.True(fx.WaitFor(Function()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                   If box Is Nothing Then Return False
                                   title = box.Text
                                   box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                                   Return True
                               End Function))
        Return title
    End Function

    <Fact>
    Public Sub RoutingWindowShrunkUntilItsButtonHasNoHeightKeepsItsButtonFont()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        fx.Ui(Sub() f.RoutinginformationToolStripMenuItem.PerformClick())
        Dim button As Button = fx.Ui(Function() f.RInfo.Controls(0).Controls.OfType(Of Button)().Single())
        Dim font As Drawing.Font = fx.Ui(Function() button.Font)
        ' Under Mono an exception in a window's handler ends the program: this one notes it.
        Dim failed As Exception = Nothing
        Dim note As Threading.ThreadExceptionEventHandler = Sub(s, e) failed = e.Exception
        fx.Ui(Sub() AddHandler Application.ThreadException, note)
        Try
            ' The button's 10 % row of a 40 px window is less than its margins.
            fx.Ui(Sub() f.RInfo.ClientSize = New Drawing.Size(f.RInfo.ClientSize.Width, 40))
            Assert.Equal(0, fx.Ui(Function() button.Height))
            Assert.Null(failed)
            Assert.Same(font, fx.Ui(Function() button.Font))
        Finally
            fx.Ui(Sub()
                      RemoveHandler Application.ThreadException, note
                      f.RInfo.Close()
                  End Sub)
        End Try
    End Sub

End Class
