Imports System.Windows.Forms

Public Class DiscoveryTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
    End Sub

    <Fact>
    Public Sub RefreshListsTheStandInsDevicesWithAddressAndName()
        fx.Ui(Sub() fx.Form.Button_new.PerformClick())
        Assert.True(fx.WaitFor(Function() fx.Listed().Length = 9))
        Assert.Equal(GatewayFixture.Key(3) & "    MasterGate", fx.Node(GatewayFixture.Key(3)).Text)
        Assert.Equal(GatewayFixture.Key(4) & "    PowerDim", fx.Node(GatewayFixture.Key(4)).Text)
    End Sub

    <Fact>
    Public Sub SelectingADeviceShowsItsPictureAndTheSettingsItReplied()
        Assert.True(fx.WaitFor(Function() fx.Form.TreeView1.Nodes.Find(GatewayFixture.Key(3), False).Length = 1))
        Dim root As TreeNode = fx.Node(GatewayFixture.Key(3))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root)
        Assert.Same(root.Tag, fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject))
        Assert.NotNull(fx.Ui(Function() fx.Form.Picture1.Image))
        ' The unicast poll asks for the extended reply (0x4C52), which comes in as a child node.
        Assert.True(fx.WaitFor(Function() root.Nodes.Count > 0 AndAlso TypeOf root.Nodes(0).Tag Is GaltaLio.Protocol.DALDARELReply))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root.Nodes(0))
        Dim reply As GaltaLio.Protocol.DALDARELReply = fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject)
        Assert.Equal(GatewayFixture.Key(3), reply.IP)
        ' The grid's subnet row shows the stand-in's subnet from the reply.
        Assert.Equal("255.0.0.0", fx.GridValue("Descriptor_Subn"))
    End Sub

    <Fact>
    Public Sub DeviceTypeAndLocationFiltersListOnlyMatchingDevices()
        Dim f As GaltaLio.Mainform = fx.Form
        fx.Ui(Sub() f.Dev_Choice.SelectedItem = " RailController")
        Assert.True(fx.WaitFor(Function() fx.Listed() = "6"))
        fx.Ui(Sub() f.Dev_Choice.SelectedIndex = 0)
        fx.Ui(Sub() f.CB_Dev_Ort.SelectedItem = "Hall B")
        ' Listed in the order their replies came.
        Assert.True(fx.WaitFor(Function() fx.Listed() = "5 6" OrElse fx.Listed() = "6 5"))
        fx.Ui(Sub() f.CB_Dev_Ort.SelectedIndex = 0)
        Assert.True(fx.WaitFor(Function() fx.Listed().Length = 9))
    End Sub

    <Fact>
    Public Sub SortsOrderTheTreeByNameAndByAddress()
        Dim f As GaltaLio.Mainform = fx.Form
        Assert.True(fx.WaitFor(Function() fx.Listed().Length = 9))
        fx.Ui(Sub() f.BtnNameSort.PerformClick())
        Assert.Equal("2 3 5 4 6", fx.Listed())
        fx.Ui(Sub() f.BtnIPSort.PerformClick())
        Assert.Equal("2 3 4 5 6", fx.Listed())
        fx.Ui(Sub() f.BtnIPSort.PerformClick())
        Assert.Equal("6 5 4 3 2", fx.Listed())
    End Sub

    <Fact>
    Public Sub PollingOffStopsTheBackgroundPollAndOnStartsItAgain()
        Dim f As GaltaLio.Mainform = fx.Form
        ' Selecting polls that device; the background poll reaches every device.
        Assert.True(fx.WaitFor(Function() fx.Node(GatewayFixture.Key(3)) IsNot Nothing))
        fx.Ui(Sub() f.TreeView1.SelectedNode = fx.Node(GatewayFixture.Key(3)))
        fx.Ui(Sub() f.Button_Polloff.PerformClick())
        Assert.Equal("Poll on", fx.Ui(Function() f.Button_Polloff.Text))
        Threading.Thread.Sleep(500)
        Dim before As String = LastPoll()
        Threading.Thread.Sleep(4000)
        Assert.Equal(before, LastPoll())
        fx.Ui(Sub() f.Button_Polloff.PerformClick())
        Assert.Equal("Poll off", fx.Ui(Function() f.Button_Polloff.Text))
        Assert.True(fx.WaitFor(Function() LastPoll() <> before))
    End Sub

    <Fact>
    Public Sub BroadcastPollGoesOutAfterAnAdapterWhoseAddressIsGone()
        Dim f As GaltaLio.Mainform = fx.Form
        fx.Ui(Sub() f.Button_Polloff.PerformClick())
        Try
            Threading.Thread.Sleep(500)
            Dim before As String = LastPoll()
            ' An adapter address this machine no longer has comes before the program's own.
            Dim gone As New GaltaLio.Mainform.Addr With {.ipaddr = "192.0.2.1", .subnetaddr = "255.255.255.0", .bcastaddr = "192.0.2.255"}
            fx.Ui(Sub() f.SendPoll_Broadcast({gone, f.alleaddr(0)}))
            Assert.True(fx.WaitFor(Function() LastPoll() <> before))
        Finally
            fx.Ui(Sub() f.Button_Polloff.PerformClick())
        End Try
    End Sub

    ''' <summary>When this program last polled device 2, as the stand-in tells.</summary>
    Private Function LastPoll() As String
        Return fx.Device(GatewayFixture.Ip(2)).Split(" "c).Last().Split(","c).FirstOrDefault(Function(p) p.StartsWith(GatewayFixture.ProgramIp & "@"))
    End Function

End Class
