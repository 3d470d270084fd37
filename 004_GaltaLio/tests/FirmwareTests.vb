Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>Firmware update from Extras > Firmware update against the gateway stand-in (its
''' MasterGate, board revision 1, firmware 1.11), started for each test on 127.0.41.2-6.</summary>
Public Class FirmwareTests
    Implements IDisposable

    Private Const Device As String = "127.000.041.003"
    Private ReadOnly standIn As Process
    Private ReadOnly form As GaltaLio.Mainform

    Public Sub New()
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", "127.0.0.1")
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", "255.0.0.0")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GatewayStandIn.exe")
        standIn = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --base 127.0.41.2") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        standIn.StandardOutput.ReadLine()   ' once its sockets are bound
        form = GaltaLio.My.MyProject.Forms.Mainform
        form.Show()
        ' The firmware window takes a device once its 0x4C52 reply hangs below it.
        Dim till As DateTime = DateTime.Now.AddSeconds(10)
        Do
            form.AktualisierenToolStripMenuItem.PerformClick()
        Loop Until form.TreeView1.Nodes.Find(Device, False).Any(Function(n) n.Nodes.Count > 0) OrElse DateTime.Now > till
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        standIn.Kill()
        standIn.Dispose()
        form.Hide()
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

    ''' <summary>Drops the file on the device in the firmware window, as a drag from its file tile
    ''' does, without the question; closes the window and gives the device's line as it was then.</summary>
    Private Function DropOnDevice(file As String) As String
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

    ''' <summary>The firmware version in the device's next poll reply.</summary>
    Private Function Reported() As String
        form.AktualisierenToolStripMenuItem.PerformClick()
        Return CType(form.TreeView1.Nodes.Find(Device, False).Single().Tag, GaltaLio.Protocol.ArtReply).FirmwareVersion
    End Function

    <Fact>
    Public Sub UpdateSendsTheFileAndTheDeviceThenReportsItsVersion()
        Assert.Contains("(1.20)", DropOnDevice(FirmwareFile("1.20", 5000)))
        Assert.StartsWith("1.20", Reported())
    End Sub

    <Fact>
    Public Sub ABlockTheDeviceRefusesEndsTheUpdateWithTheUploadError()
        Dim file As String = FirmwareFile("1.20", 400000)
        ' A second sender's block out of order, once the program is past its first blocks, makes
        ' the device drop the transfer, so it refuses the program's next block.
        Dim other(1063) As Byte, sent As Boolean = False, shown As String = Nothing
        Encoding.ASCII.GetBytes("Art-Net").CopyTo(other, 0)
        other(9) = &HF2 : other(14) = 1 : other(15) = 200
        form.fwoffset = 0
        Using t As New Timer With {.Interval = 1}, u As New UdpClient(New IPEndPoint(IPAddress.Parse("127.0.0.31"), 0))
            AddHandler t.Tick, Sub()
                                   If Not sent AndAlso form.fwoffset >= 2048 Then
                                       u.Send(other, other.Length, New IPEndPoint(IPAddress.Parse("127.0.41.3"), 6454))
                                       sent = True
                                   End If
                                   Dim box As Control = form.Controls("Ackn_class")
                                   If box Is Nothing Then Return
                                   shown = box.Controls("lb").Text
                                   box.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                               End Sub
            t.Start()
            Assert.DoesNotContain("(1.20)", DropOnDevice(file))
        End Using
        Assert.Equal(GaltaLio.My.Resources.Strings.Str_Upload_Fehler_fuer & "127.0.41.3", shown)
        Assert.StartsWith("1.11", Reported())
    End Sub

End Class
