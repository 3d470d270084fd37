Imports System.Net
Imports System.Windows.Forms

Public Class StartTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithMenusAndListensOnTheConfiguredAddress()
        Dim form As GaltaLio.Mainform = fx.Form
        Assert.True(fx.Ui(Function() form.Visible))
        Assert.Equal(New IPEndPoint(IPAddress.Parse(GatewayFixture.ProgramIp), 6454), form.ListenSocket(0).Client.LocalEndPoint)
        Assert.True(fx.Ui(Function() form.MenuStrip1.Visible))
        Assert.Equal(7, fx.Ui(Function() form.MenuStrip1.Items.Count))
        Assert.True(fx.Ui(Function() form.TreeView1.Visible))
    End Sub

End Class
