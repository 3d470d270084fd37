Imports System.Windows.Forms

Public Class CommandTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
    End Sub

    <Fact>
    Public Sub IdentifyLightsTheDeviceUntilTheMessageIsConfirmed()
        fx.Choose(GatewayFixture.Key(3))
        Dim done As IAsyncResult = fx.Press(fx.Form.Button_Identify)
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(3), "status") = "0x60"))
        fx.Answer("OK")
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(3), "status") = "0xE0"))
    End Sub

    <Fact>
    Public Sub IdentifyOfTheSecondChildOfTheOnlyDeviceLightsIt()
        fx.Choose(GatewayFixture.Key(6))
        Assert.True(fx.WaitFor(Function() fx.Node(GatewayFixture.Key(6)).Nodes.Count > 1))
        ' A network with this one device: its second child's index is not below the number of devices.
        Dim done As IAsyncResult = fx.Post(Sub()
                                               Dim device As TreeNode = fx.Node(GatewayFixture.Key(6))
                                               For Each other As TreeNode In fx.Form.TreeView1.Nodes.Cast(Of TreeNode)().Where(Function(n) n IsNot device).ToList()
                                                   other.Remove()
                                               Next
                                               fx.Form.TreeView1.SelectedNode = device.Nodes(1)
                                               fx.Form.Button_Identify.PerformClick()
                                           End Sub)
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(6), "status") = "0x60"))
        fx.Answer("OK")
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        fx.Ui(Sub() fx.Form.Button_new.PerformClick())
    End Sub

    <Fact>
    Public Sub RightClickOnIdentifyMutesTheDevice()
        fx.Choose(GatewayFixture.Key(4))
        fx.Handler("Button_Identify_MouseDown_1", fx.Form.Button_Identify, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(4), "status") = "0xA0"))
    End Sub

    <Fact>
    Public Sub ResetRestartsTheDeviceWhichTheNextPollFindsAgain()
        fx.Choose(GatewayFixture.Key(5))
        Assert.True(fx.WaitFor(Function() fx.Node(GatewayFixture.Key(5)).Nodes.Count > 0))
        Dim before As Long = Starts()
        Dim done As IAsyncResult = fx.Press(fx.Form.Button_Reset)
        fx.Answer("OK")
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        ' Back after its restart, the device counts one more start in its next reply.
        ' (The background poll asks for that reply only after its first four rounds of 3 s.)
        Assert.True(fx.WaitFor(Function() Starts() = before + 1, 30))
    End Sub

    Private Function Starts() As Long
        Return fx.Ui(Function() CType(fx.Node(GatewayFixture.Key(5)).Nodes(0).Tag, GaltaLio.Protocol.DALDARELReply).valcountersinfo.PowerON_Starts)
    End Function

    <Fact>
    Public Sub FactoryDefaultsRestoreTheDevicesSettings()
        fx.Choose(GatewayFixture.Key(6))
        fx.Handler("Button_Identify_MouseDown_1", fx.Form.Button_Identify, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(6), "status") = "0xA0"))
        Dim done As IAsyncResult = fx.Press(fx.Form.Button_Default)
        fx.Answer("OK")
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(6), "status") = "0xE0"))
    End Sub

    <Fact>
    Public Sub TimeSyncFromTheContextMenuSetsTheDevicesClock()
        fx.Choose(GatewayFixture.Key(3))
        Assert.StartsWith("2000-01-01", fx.Field(GatewayFixture.Ip(3), "clock"))
        Dim menu As ContextMenuStrip = fx.ContextMenu(GatewayFixture.Key(3))
        Dim done As IAsyncResult = fx.ClickItem(fx.Ui(Function() menu.Items(9)))
        fx.Answer("OK")
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(3), "clock").StartsWith(DateTime.Now.ToString("yyyy-MM-dd"))))
    End Sub

    <Fact>
    Public Sub NewLongNameFromTheContextMenuReachesTheDeviceAndTheNextPoll()
        fx.Choose(GatewayFixture.Key(3))
        Assert.True(fx.WaitFor(Function() fx.Node(GatewayFixture.Key(3)).Nodes.Count > 0))
        fx.ContextMenu(GatewayFixture.Key(3))
        fx.Ui(Sub() fx.Member(Of ToolStripButton)("btn_langname").PerformClick())
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(3), "long").StartsWith("MasterGate v1.11 Rev.1 ")))
        ' A selected device's node takes a poll's reply once a click on it has asked for its data; that reply can
        ' be one from before the rename, so the node is clicked again until it shows the name.
        Assert.True(fx.WaitAsking(Function() fx.Node(GatewayFixture.Key(3)), Function() CType(fx.Node(GatewayFixture.Key(3)).Tag, GaltaLio.Protocol.ArtReply).Longname.StartsWith("MasterGate v1.11")))
    End Sub

    <Fact>
    Public Sub LongNameOverTheFieldIsCutAndReachesTheDevice()
        fx.Choose(GatewayFixture.Key(2))
        Dim name As New String("N"c, 70)
        fx.Ui(Sub()
                  CType(fx.Node(GatewayFixture.Key(2)).Tag, GaltaLio.Protocol.ArtReply).Longname = name
                  fx.Form.UpdateToolStripMenuItem.PerformClick()
              End Sub)
        ' Name and location share the 61 characters before "#$".
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(2), "long") = name.Remove(61) & "#$"))
    End Sub

    <Fact>
    Public Sub SubmenusShowTheirButtonsAtEveryOpening()
        fx.Choose(GatewayFixture.Key(3))
        For opening As Integer = 1 To 2
            ' The device's settings (save, restore, long name), then the general menu's device list (read, save).
            Dim menu As ContextMenuStrip = fx.ContextMenu(GatewayFixture.Key(3))
            Assert.Equal({"btn_save", "btn_restore", "btn_langname"}.Select(Function(n) fx.Member(Of ToolStripItem)(n)), Shown(menu, "Einstellungen"))
            fx.Ui(Sub() menu.Close())
            menu = fx.Ui(Function()
                             fx.Handler("TreeView1_MouseDown", fx.Form.TreeView1, New MouseEventArgs(MouseButtons.Right, 1, 2, fx.Form.TreeView1.Height - 3, 0))
                             Dim general As ContextMenuStrip = fx.Member(Of ContextMenuStrip)("CMenu")
                             general.Show(fx.Form.TreeView1, New Drawing.Point(2, fx.Form.TreeView1.Height - 3))
                             Return general
                         End Function)
            Assert.Equal({"btn_Geraeteliste_einlesen", "btn_Geraeteliste_speichern"}.Select(Function(n) fx.Member(Of ToolStripItem)(n)), Shown(menu, "Geraeteliste"))
            fx.Ui(Sub() menu.Close())
        Next
    End Sub

    ''' <summary>Opens the menu's submenu of this text as the mouse does; the items it shows.</summary>
    Private Function Shown(menu As ContextMenuStrip, text As String) As ToolStripItem()
        Return fx.Ui(Function()
                         Dim submenu As ToolStripMenuItem = menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(m) m.Text = text)
                         submenu.ShowDropDown()
                         Return submenu.DropDownItems.Cast(Of ToolStripItem)().Where(Function(i) i.Visible).ToArray()
                     End Function)
    End Function

    <Fact>
    Public Sub MessageFromTheContextMenuReachesTheDevice()
        fx.Choose(GatewayFixture.Key(2))
        fx.ContextMenu(GatewayFixture.Key(2))
        fx.Ui(Sub() fx.Member(Of ToolStripTextBox)("tbnews").Text = "lights out at ten")
        fx.Ui(Sub() fx.Member(Of ToolStripButton)("btn_news").PerformClick())
        Assert.True(fx.WaitFor(Function() fx.Field(GatewayFixture.Ip(2), "message") = "lights out at ten"))
    End Sub

    <Fact>
    Public Sub IdentifyWithNoDeviceSelectedIsRefused()
        ' In one go, so that no timer selects a device in between.
        Assert.True(fx.WaitFor(Function() fx.Form.Button_Identify.Enabled))
        Dim done As IAsyncResult = fx.Post(Sub()
                                               fx.Form.TreeView1.SelectedNode = Nothing
                                               fx.Form.Button_Identify.PerformClick()
                                           End Sub)
        Assert.True(fx.WaitFor(Function() fx.Form.Controls.OfType(Of Panel)().Any(Function(p) p.Visible AndAlso p.Controls.OfType(Of Label)().Any(Function(l) l.Text.EndsWith("!")))))
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
        Assert.Equal("0xE0", fx.Field(GatewayFixture.Ip(2), "status"))
    End Sub

End Class
