Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class LightTests

    Private Const Key As String = "HKEY_CURRENT_USER\SOFTWARE\DALDAREL"

    Private Shared Function MainWindow() As GaltaLio.Mainform
        Registry.SetValue(Key, "StrIP", "127.0.0.1")
        Registry.SetValue(Key, "StrSubn", "255.0.0.0")
        Dim form As GaltaLio.Mainform = GaltaLio.My.MyProject.Forms.Mainform
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Keeps the window's timers running until done() holds (at most 20 s).</summary>
    Private Shared Sub Pump(done As Func(Of Boolean))
        Dim till As DateTime = DateTime.Now.AddSeconds(20)
        While Not done() AndAlso DateTime.Now < till
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>The next datagram on u of at least len bytes with mark at offset at.</summary>
    Private Shared Function Frame(u As UdpClient, len As Integer, at As Integer, mark As String) As Byte()
        Dim got As Byte() = Nothing
        Pump(Function()
                 While u.Available > 0
                     Dim d As Byte() = u.Receive(New IPEndPoint(IPAddress.Any, 0))
                     If d.Length >= len AndAlso Encoding.ASCII.GetString(d, at, mark.Length) = mark Then got = d
                 End While
                 Return got IsNot Nothing
             End Function)
        Assert.NotNull(got)
        Return got
    End Function

    ''' <summary>Closes the receive window with its close button, then keeps the window's messages going
    ''' until its receive thread has ended: the closed socket ends it, and its last log line goes through
    ''' the main window, which the test's thread owns.</summary>
    Private Shared Sub CloseReceiving(form As GaltaLio.Mainform, pn As Control)
        Dim receiver As GaltaLio.Lichtempfangen = CType(GetType(GaltaLio.Mainform).GetField("Lichtempfaenger", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), GaltaLio.Lichtempfangen)
        pn.Controls(0).Controls.OfType(Of Button)().Single().PerformClick()
        Pump(Function() Not receiver.thd_sACN.IsAlive)
    End Sub

    Private Shared Function Shared127(port As Integer) As UdpClient
        Dim u As New UdpClient()
        u.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        u.Client.Bind(New IPEndPoint(IPAddress.Parse("127.0.0.20"), port))
        Return u
    End Function

    <Fact>
    Public Sub FaderLevelGoesOutInArtDmxAndSacnFrames()
        Dim form As GaltaLio.Mainform = MainWindow()
        Registry.SetValue(Key, "LightIP", "127.0.0.20")
        Using art As UdpClient = Shared127(6454), acn As UdpClient = Shared127(5568)
            form.SendenToolStripMenuItem1.PerformClick()
            Dim pn As Control = form.Controls("Lichtsenden")
            Dim start As Button = pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "Start")
            Try
                pn.Controls.OfType(Of GaltaLio.MyScroll2)().ElementAt(2).Value = 200
                pn.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = "Art-Net (2.x)").Checked = True
                start.PerformClick()
                Dim dmx As Byte() = Frame(art, 530, 0, "Art-Net")
                Assert.Equal(New Byte() {0, &H50}, dmx.Skip(8).Take(2).ToArray())
                Assert.Equal(200, dmx(18 + 2))
                pn.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = "sACN").Checked = True
                Assert.Equal(200, Frame(acn, 638, 4, "ASC-E1.17")(126 + 2))
            Finally
                start.PerformClick()
                pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                Registry.CurrentUser.OpenSubKey("SOFTWARE\DALDAREL", True).DeleteValue("LightIP", False)
            End Try
        End Using
        Assert.Null(form.Controls("Lichtsenden"))
    End Sub

    <Theory>
    <InlineData("heartbeat", "Heartbeat")>
    <InlineData("laola", "Laola")>
    Public Sub ClosingTheWindowEndsARunningPattern(flag As String, button As String)
        Dim form As GaltaLio.Mainform = MainWindow()
        form.SendenToolStripMenuItem1.PerformClick()
        Dim pn As Control = form.Controls("Lichtsenden")
        Dim sender As Object = GetType(GaltaLio.Mainform).GetField("lichtsender", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
        ' The pattern runs inside its click; the close button is clicked while it runs.
        Dim running As IAsyncResult = form.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()))
        form.BeginInvoke(New Action(Sub() pn.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()))
        ' Should the pattern still run after 10 s, it is stopped here, so that the test ends.
        Dim stuck As Boolean = False
        Using t As New Timer With {.Interval = 10000}
            AddHandler t.Tick, Sub()
                                   stuck = True
                                   GetType(GaltaLio.Lichtsenden).GetField(flag, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(sender, False)
                               End Sub
            t.Start()
            Pump(Function() running.IsCompleted)
        End Using
        Assert.False(stuck)
        Assert.Null(form.Controls("Lichtsenden"))
    End Sub

    <Fact>
    Public Sub ReceivedArtDmxAndSacnShowTheirLevels()
        Dim form As GaltaLio.Mainform = MainWindow()
        form.EmpfangenToolStripMenuItem1.PerformClick()
        Dim pn As Control = form.Controls("Lichtempfangen")
        Dim tbox As TreeView = CType(pn.Controls("tbox"), TreeView)
        Try
            Dim art(529) As Byte, acn(637) As Byte
            Encoding.ASCII.GetBytes("Art-Net").CopyTo(art, 0)
            art(9) = &H50 : art(11) = 14 : art(14) = &H15 : art(16) = 2 : art(20) = 200
            Encoding.ASCII.GetBytes("ASC-E1.17").CopyTo(acn, 4)
            acn(21) = 4 : acn(114) = 7 : acn(128) = 100
            Using gw As New UdpClient(New IPEndPoint(IPAddress.Parse("127.0.0.21"), 0))
                Pump(Function()
                         gw.Send(art, art.Length, New IPEndPoint(IPAddress.Loopback, 6454))
                         gw.Send(acn, acn.Length, New IPEndPoint(IPAddress.Loopback, 5568))
                         Threading.Thread.Sleep(100)
                         Return tbox.Nodes.Count >= 2
                     End Function)
            End Using
            Dim nodes As List(Of TreeNode) = tbox.Nodes.Cast(Of TreeNode)().ToList()
            Dim artNode As TreeNode = nodes.Single(Function(n) n.Text.Contains("Subn:1  Univ:5    (Art-Net)"))
            Assert.StartsWith("127.000.000.021", artNode.Text)
            Assert.Equal(200, New GaltaLio.Protocol.ArtDMX(artNode.Tag.art).DMX(2))
            Dim acnNode As TreeNode = nodes.Single(Function(n) n.Text.Contains("Univ:7"))
            Assert.Equal(100, New GaltaLio.Protocol.sACN_DMX(acnNode.Tag.sACN).DMX(2))
        Finally
            CloseReceiving(form, pn)
        End Try
        Assert.Null(form.Controls("Lichtempfangen"))
    End Sub

    <Fact>
    Public Sub ReceivedLevelsAreShownAgainAfterTheWholePanelIsRepainted()
        Dim form As GaltaLio.Mainform = MainWindow()
        form.EmpfangenToolStripMenuItem1.PerformClick()
        Dim pn As Control = form.Controls("Lichtempfangen")
        Dim tbox As TreeView = CType(pn.Controls("tbox"), TreeView)
        ' Channel 3 is the third cell of the grid's first block; a cell is filled with the gray of its level,
        ' read at its top right, clear of its number and of its level's text, whatever their font.
        Dim cell As Func(Of Integer) = Function()
                                           Using bmp As New Drawing.Bitmap(1, 1), g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                                               g.CopyFromScreen(pn.PointToScreen(New Drawing.Point(80, 151)), Drawing.Point.Empty, New Drawing.Size(1, 1))
                                               Return bmp.GetPixel(0, 0).R
                                           End Using
                                       End Function
        Try
            Dim art(529) As Byte
            Encoding.ASCII.GetBytes("Art-Net").CopyTo(art, 0)
            art(9) = &H50 : art(11) = 14 : art(14) = &H15 : art(16) = 2 : art(20) = 200
            Using gw As New UdpClient(New IPEndPoint(IPAddress.Parse("127.0.0.21"), 0))
                Pump(Function()
                         gw.Send(art, art.Length, New IPEndPoint(IPAddress.Loopback, 6454))
                         Threading.Thread.Sleep(100)
                         Return tbox.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Text.Contains("Subn:1  Univ:5 "))
                     End Function)
            End Using
            ' Chosen with the mouse, the node's levels are drawn.
            tbox.SelectedNode = tbox.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.Contains("Subn:1  Univ:5 "))
            Dim r As Drawing.Rectangle = tbox.SelectedNode.Bounds
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tbox, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)})
            Pump(Function() cell() = 200)
            Assert.Equal(200, cell())
            ' As when another window has covered it.
            pn.Refresh()
            Pump(Function() cell() = 200)
            Assert.Equal(200, cell())
        Finally
            CloseReceiving(form, pn)
        End Try
    End Sub

End Class
