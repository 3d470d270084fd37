Imports System.Windows.Forms

Public Class InfoTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
    End Sub

    ''' <summary>Selects the MasterGate (127.0.0.3) and waits for its 0x4C52 reply node.</summary>
    Private Function MasterGate() As TreeNode
        Assert.True(fx.WaitFor(Function() fx.Node("127.000.000.003") IsNot Nothing))
        Dim root As TreeNode = fx.Node("127.000.000.003")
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
        Assert.Equal("127.000.000.003    MasterGate", fx.Ui(Function() f.NWInfo.Text))
        Assert.Equal(1L, info.Counters.PowerON_Starts)
        fx.Ui(Sub() f.NWInfo.Close())
    End Sub

    <Fact>
    Public Sub RoutingInformationShowsTheRoutingProperties()
        Dim f As GaltaLio.Mainform = fx.Form
        Dim root As TreeNode = MasterGate()
        fx.Ui(Sub() f.RoutinginformationToolStripMenuItem.PerformClick())
        Dim rows As String() = fx.Ui(Function() f.RInfoGrid.SelectedGridItem.Parent.GridItems.Cast(Of GridItem)().Select(Function(g) g.Label).ToArray())
        Assert.Equal("127.000.000.003    MasterGate", fx.Ui(Function() f.RInfo.Text))
        Assert.Equal(8, rows.Length)
        Assert.StartsWith("Buffer", rows(0))
        ' Its Update button hands the reply to the main grid, from where Update sends it.
        Assert.Same(root.Nodes(0).Tag, fx.Ui(Function()
                                                  f.RInfo.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
                                                  Return f.PropertyGrid1.SelectedObject
                                              End Function))
        fx.Ui(Sub() f.RInfo.Close())
    End Sub

    <Fact>
    Public Sub DiagnoseShowsTheDiagnosticDataTheDeviceSends()
        Dim f As GaltaLio.Mainform = fx.Form
        MasterGate()
        ' The menu handler runs until the window is closed; the test looks in from outside.
        f.BeginInvoke(New Action(Sub() f.DiagnoseToolStripMenuItem.PerformClick()))
        Assert.True(fx.WaitFor(Function() f.DiagTextBox IsNot Nothing AndAlso f.DiagTextBox.Text.Contains("MasterGate: up"), 15))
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
        Using gw As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.12"), 0))
            Dim sendDmx As Func(Of Boolean) = Function() gw.Send(dmx, dmx.Length, New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.3"), 6454)) > 0
            Assert.True(fx.WaitFor(Function() sendDmx() AndAlso f.AktStateProt IsNot Nothing AndAlso f.AktStateProt.DMX_State(0).Eth_Protlen(0) = 512))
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
            Dim click As Action(Of String) = Sub(text) f.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()))
            Dim label13 As Func(Of String) = Function() pn.Controls.OfType(Of Label)().Select(Function(l) l.Text).FirstOrDefault(Function(t) t.StartsWith("Read from"))
            Dim project As TextBox = fx.Ui(Function() pn.Controls("TextBox3_Project"))
            click("1")
            click("Read")
            Answer("Yes")
            Assert.True(fx.WaitFor(Function() label13() IsNot Nothing))
            Assert.Equal("Read from 127.0.0.3  MasterGate", fx.Ui(label13))
            ' A new project name goes to the device with the port's patch and comes back on reading.
            Dim name As String = "Stage " & DateTime.Now.Ticks Mod 1000
            fx.Ui(Sub() project.Text = name)
            click("Send")
            Answer("Yes")
            fx.Ui(Sub() project.Text = "")
            ' Sending leaves no port chosen: port 1 is chosen again to read it.
            click("1")
            click("Read")
            Answer("Yes")
            Assert.True(fx.WaitFor(Function() project.Text = name))
        Finally
            fx.Ui(Sub() pn.Dispose())
        End Try
    End Sub

    ''' <summary>Answers the message box the program shows with the button of this text.</summary>
    Private Sub Answer(button As String)
        Assert.True(fx.WaitFor(Function()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "MessageBoxForm")
                                   If box Is Nothing Then Return False
                                   box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                                   Return True
                               End Function))
    End Sub

End Class
