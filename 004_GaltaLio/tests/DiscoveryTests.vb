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
        Assert.True(fx.WaitFor(Function() fx.Form.TreeView1.Nodes.Count >= 5))
        Assert.Equal("127.000.000.003    MasterGate", fx.Node("127.000.000.003").Text)
        Assert.Equal("127.000.000.004    PowerDim", fx.Node("127.000.000.004").Text)
    End Sub

    <Fact>
    Public Sub SelectingADeviceShowsItsPictureAndTheSettingsItReplied()
        Assert.True(fx.WaitFor(Function() fx.Form.TreeView1.Nodes.Find("127.000.000.003", False).Length = 1))
        Dim root As TreeNode = fx.Node("127.000.000.003")
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root)
        Assert.Same(root.Tag, fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject))
        Assert.NotNull(fx.Ui(Function() fx.Form.Picture1.Image))
        ' The unicast poll asks for the extended reply (0x4C52), which comes in as a child node.
        Assert.True(fx.WaitFor(Function() root.Nodes.Count > 0 AndAlso TypeOf root.Nodes(0).Tag Is GaltaLio.Protocol.DALDARELReply))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root.Nodes(0))
        Dim reply As GaltaLio.Protocol.DALDARELReply = fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject)
        Assert.Equal("127.000.000.003", reply.IP)
        ' The grid's subnet row shows the stand-in's subnet from the reply.
        Assert.Equal("255.0.0.0", fx.GridValue("Descriptor_Subn"))
    End Sub

End Class
