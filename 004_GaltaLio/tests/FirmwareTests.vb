Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

''' <summary>Firmware update from Extras > Firmware update against the stand-in's MasterGate
''' (board revision 1).</summary>
Public Class FirmwareTests
    Implements IClassFixture(Of GatewayFixture)

    Private Shared ReadOnly Device As String = GatewayFixture.Key(3)
    Private ReadOnly fx As GatewayFixture

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
        ' The firmware window takes a device once its 0x4C52 reply hangs below it; selecting asks for it.
        Assert.True(fx.WaitFor(Function() fx.Node(Device) IsNot Nothing))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = fx.Node(Device))
        Assert.True(fx.WaitFor(Function() fx.Node(Device).Nodes.Count > 0))
    End Sub

    ''' <summary>A firmware file as the program reads it: revision text in bytes 4..33 (version,
    ''' "#", board revision), the length in 16-bit words, big-endian, in bytes 1020..1023.</summary>
    Private Shared Function FirmwareFile(version As String, size As Integer) As String
        Dim img(size - 1) As Byte
        Encoding.ASCII.GetBytes("GW " & version & " #1").CopyTo(img, 4)
        Dim words As Integer = size \ 2
        img(1021) = CByte(words >> 16) : img(1022) = CByte((words >> 8) And 255) : img(1023) = CByte(words And 255)
        For i As Integer = 1024 To size - 1
            img(i) = CByte(i Mod 251)
        Next
        Dim file As String = Path.Combine(Path.GetTempPath(), "fw" & Guid.NewGuid().ToString("N"), "gateway.alf")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllBytes(file, img)
        Return file
    End Function

    ''' <summary>On the window's thread: drops the file on the device in the firmware window, as a
    ''' drag from its file tile does, without the question; closes the window and gives the
    ''' device's line as it was then.</summary>
    Private Function DropOnDevice(file As String) As String
        Dim form As GaltaLio.Mainform = fx.Form
        form.FirmwareUpdateToolStripMenuItem.PerformClick()
        Dim pn As Control = form.Controls("FirmwareGUI")
        Dim tree As TreeView = CType(pn.Controls("TreeView1"), TreeView)
        Dim target As TreeNode = tree.Nodes.Find(Device, False).Single()
        pn.Controls.OfType(Of CheckBox)().Single().Checked = True
        Dim at As Drawing.Point = tree.PointToScreen(target.Bounds.Location + New Drawing.Size(5, 3))
        Dim drop As New DragEventArgs(New DataObject(DataFormats.Text, file), 0, at.X, at.Y, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {drop})
        Dim line As String = target.Text
        pn.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
        Return line
    End Function

    ''' <summary>The device's poll reply after a refresh, refreshed again until it holds (a reply from
    ''' before can come first); the last reply seen if it never does.</summary>
    Private Function Refreshed(holds As Func(Of GaltaLio.Protocol.ArtReply, Boolean)) As GaltaLio.Protocol.ArtReply
        Dim reply As GaltaLio.Protocol.ArtReply = Nothing
        fx.WaitFor(Function()
                       fx.Form.AktualisierenToolStripMenuItem.PerformClick()
                       reply = CType(fx.Node(Device)?.Tag, GaltaLio.Protocol.ArtReply)
                       Return reply IsNot Nothing AndAlso holds(reply)
                   End Function, 30)
        Return reply
    End Function

    ''' <summary>The firmware version in the device's poll reply, refreshed until it starts with the
    ''' expected text.</summary>
    Private Function Reported(Optional expected As String = "") As String
        Return Refreshed(Function(r) r.FirmwareVersion IsNot Nothing AndAlso r.FirmwareVersion.StartsWith(expected))?.FirmwareVersion
    End Function

    <Fact>
    Public Sub UpdateSendsTheFileAndTheDeviceThenReportsItsVersion()
        Dim file As String = FirmwareFile("1.20", 5000)
        Assert.Contains("(1.20)", fx.Ui(Function() DropOnDevice(file)))
        Assert.StartsWith("1.20", Reported("1.20"))
    End Sub

    <Fact>
    Public Sub UpdateFromTheWindowReadsAFileWhoseExtensionIsInMixedCase()
        Dim file As String = Path.ChangeExtension(FirmwareFile("1.22", 5000), ".Alf")
        IO.File.Move(Path.ChangeExtension(file, ".alf"), file)
        Assert.Contains("(1.22)", fx.Ui(Function() DropOnDevice(file)))
        Assert.StartsWith("1.22", Reported("1.22"))
    End Sub

    <Fact>
    Public Sub TheUpdateHistoryTakesMoreThan501Entries()
        Dim his As New GaltaLio.FW_History()
        For i As Integer = 0 To 501
            his.Write(Device & "#" & i)
        Next
        Assert.Equal(502, his.MaxPos)
        Assert.Equal(Device & "#501", his.Read(501))
    End Sub

    ''' <summary>The update from the device's context menu: the file in Mono's file dialog, then OK
    ''' and Yes to the two questions; returns once the update has ended.</summary>
    Private Sub UpdateFromTheContextMenu(file As String)
        fx.Choose(Device)
        Dim menu As ContextMenuStrip = fx.ContextMenu(Device)
        Dim done As IAsyncResult = fx.ClickItem(fx.Ui(Function() menu.Items(7)))
        ' Mono's file dialog: the name box, then its Open button.
        Assert.True(fx.WaitFor(Function()
                                   Dim d As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                                   If d Is Nothing Then Return False
                                   d.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = file
                                   d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                   Return True
                               End Function))
        fx.Answer("OK")
        ' The parameters to check, answered with Yes.
        Assert.True(fx.WaitFor(Function()
                                   Dim box As Control = fx.Form.Controls("Longmessage")
                                   If box Is Nothing OrElse Not box.Visible Then Return False
                                   CType(box.Controls("_taste_0"), Button).PerformClick()
                                   Return True
                               End Function))
        Assert.True(done.AsyncWaitHandle.WaitOne(30000))
    End Sub

    <Fact>
    Public Sub UpdateFromTheContextMenuReadsAFileWhoseExtensionIsInMixedCase()
        Dim file As String = Path.ChangeExtension(FirmwareFile("1.25", 5000), ".Alf")
        IO.File.Move(Path.ChangeExtension(file, ".alf"), file)
        UpdateFromTheContextMenu(file)
        Assert.StartsWith("1.25", Reported("1.25"))
    End Sub

    ''' <summary>A .alu file of the device's own board revision, from the window and from the context
    ''' menu, is installed as the UBEA (its version's minor number), not as the firmware.</summary>
    <Fact>
    Public Sub AUbeaFileOfTheDevicesRevisionIsSentAsTheUbea()
        Dim ubea As FieldInfo = GetType(GaltaLio.Protocol.ArtReply).GetField("valUbeaVersion", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim senders As New Dictionary(Of Integer, Action(Of String)) From {
            {41, Sub(f) fx.Ui(Function() DropOnDevice(f))},
            {42, AddressOf UpdateFromTheContextMenu}}
        For Each minor As Integer In senders.Keys
            Dim file As String = Path.ChangeExtension(FirmwareFile("1." & minor, 5000), ".alu")
            IO.File.Move(Path.ChangeExtension(file, ".alf"), file)
            senders(minor)(file)
            Dim reply As GaltaLio.Protocol.ArtReply = Refreshed(Function(r) CByte(ubea.GetValue(r)) = minor)
            Assert.Equal(CByte(minor), ubea.GetValue(reply))
            Assert.False(reply.FirmwareVersion.StartsWith("1." & minor))
        Next
    End Sub

    <Fact>
    Public Sub ABlockTheDeviceRefusesEndsTheUpdateWithTheUploadError()
        Dim before As String = Reported()
        Dim file As String = FirmwareFile("1.30", 400000)
        ' A second sender's block out of order, once the program is past its first blocks, makes
        ' the device drop the transfer, so it refuses the program's next block.
        Dim other(1063) As Byte, sent As Boolean = False, shown As String = Nothing
        Encoding.ASCII.GetBytes("Art-Net").CopyTo(other, 0)
        other(9) = &HF2 : other(14) = 1 : other(15) = 200
        Dim line As String = fx.Ui(
            Function()
                Using t As New Timer With {.Interval = 1}, u As New UdpClient(New IPEndPoint(IPAddress.Parse(GatewayFixture.Ip(31)), 0))
                    AddHandler t.Tick, Sub()
                                           If Not sent AndAlso fx.Form.fwoffset >= 2048 Then
                                               u.Send(other, other.Length, New IPEndPoint(IPAddress.Parse(GatewayFixture.Ip(3)), 6454))
                                               sent = True
                                           End If
                                           Dim box As Control = fx.Form.Controls("Ackn_class")
                                           If box Is Nothing Then Return
                                           shown = box.Controls("lb").Text
                                           box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                       End Sub
                    fx.Form.fwoffset = 0
                    t.Start()
                    Return DropOnDevice(file)
                End Using
            End Function)
        Assert.DoesNotContain("(1.30)", line)
        Assert.Equal(GaltaLio.My.Resources.Strings.Str_Upload_Fehler_fuer & GatewayFixture.Ip(3), shown)
        Assert.Equal(before, Reported())
    End Sub

    <Fact>
    Public Sub AnUpdateThatFailsOnTheProgramsSideLeavesTheWindowClosable()
        ' A file cut short: its length field announces 1.6 MB, past the program's 1.5 MB buffer.
        Dim file As String = FirmwareFile("1.40", 5000)
        Dim img As Byte() = IO.File.ReadAllBytes(file)
        img(1021) = &HC : img(1022) = &H35 : img(1023) = 0
        IO.File.WriteAllBytes(file, img)
        Dim shown As String = Nothing
        Dim closed As Boolean = fx.Ui(
            Function()
                Using t As New Timer With {.Interval = 1}
                    AddHandler t.Tick, Sub()
                                           Dim box As Control = fx.Form.Controls("Ackn_class")
                                           If box Is Nothing Then Return
                                           shown = box.Controls("lb").Text
                                           box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                       End Sub
                    t.Start()
                    DropOnDevice(file)
                End Using
                Return fx.Form.Controls("FirmwareGUI") Is Nothing
            End Function)
        Assert.StartsWith(GaltaLio.My.Resources.Strings.Str_FW_Upload_Fehler_fuer, shown)
        Assert.True(closed)
    End Sub

    <Fact>
    Public Sub AnImageShorterThanItsBlocksEndsTheUpdateAndLeavesTheWindowUnlocked()
        Dim before As Short = fx.Ui(Function() fx.Form.messagelock)
        ' 512 bytes announced and held, but each block reads 1024.
        Assert.Equal(255S, fx.Ui(Function() fx.Form.SendArtFWMaster(0, GatewayFixture.Ip(3), New Byte(511) {}, 512, 0)))
        Assert.Equal(before, fx.Ui(Function() fx.Form.messagelock))
    End Sub

End Class
