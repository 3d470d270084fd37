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

End Class
