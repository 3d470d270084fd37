Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports GaltaLio.Protocol

Public Class SettingsTests
    Implements IClassFixture(Of GatewayFixture)

    Private ReadOnly fx As GatewayFixture
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))

    Public Sub New(fx As GatewayFixture)
        Me.fx = fx
        Directory.CreateDirectory(dir)
    End Sub

    ''' <summary>Selects the device's node (child n, or the device itself for -1) once its reply is in.</summary>
    Private Function Open(ip As String, n As Integer) As TreeNode
        Dim polls As Integer = 0
        Assert.True(fx.WaitFor(Function()
                                If fx.Form.TreeView1.Nodes.Find(ip, False).Length = 1 Then Return True
                                If polls Mod 50 = 0 Then
                                    ' All types and locations (a changed location can leave a filter set).
                                    If fx.Form.Dev_Choice.Items.Count > 0 Then fx.Form.Dev_Choice.SelectedIndex = 0
                                    If fx.Form.CB_Dev_Ort.Items.Count > 0 Then fx.Form.CB_Dev_Ort.SelectedIndex = 0
                                    fx.Form.Button_new.PerformClick()
                                End If
                                polls += 1
                                Return False
                            End Function, 30))
        Dim root As TreeNode = fx.Ui(Function() fx.Form.TreeView1.Nodes.Find(ip, False)(0))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root)
        If n < 0 Then Return root
        ' The family reply makes its node once the extended one has; selecting again polls again.
        Dim tries As Integer = 0
        Assert.True(fx.WaitFor(Function()
                                If root.Nodes.Count > n AndAlso root.Nodes(n).Tag IsNot Nothing Then Return True
                                tries += 1
                                If tries Mod 10 = 0 Then fx.Form.TreeView1.SelectedNode = Nothing : fx.Form.TreeView1.SelectedNode = root
                                Return False
                            End Function, 20))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = root.Nodes(n))
        Return root.Nodes(n)
    End Function

    ''' <summary>A grid row of obj: by property name, or by descriptor class name.</summary>
    Private Function Row(obj As Object, name As String) As PropertyDescriptor
        Return fx.Ui(Function() TypeDescriptor.GetProperties(obj).Cast(Of PropertyDescriptor)().First(Function(p) p.Name = name OrElse p.GetType().Name = name))
    End Function

    Private Function Value(name As String) As Object
        Dim obj As Object = fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject)
        Return fx.Ui(Function() Row(obj, name).GetValue(obj))
    End Function

    ''' <summary>Sets a grid row (of the selected object, or of its row owner), sends it (Update),
    ''' waits until a reply of the device has replaced the node's one and shows the value, and reads the row again.</summary>
    Private Function SendAndRefresh(node As TreeNode, name As String, v As Object, Optional owner As String = Nothing) As Object
        Dim old As Object = node.Tag
        fx.Ui(Sub()
                  Dim obj As Object = fx.Form.PropertyGrid1.SelectedObject
                  If owner IsNot Nothing Then obj = Row(obj, owner).GetValue(obj)
                  Row(obj, name).SetValue(obj, v)
                  fx.Form.UpdateToolStripMenuItem.PerformClick()
              End Sub)
        Dim shown As Func(Of Object) = Function()
                                           If owner Is Nothing Then Return Value(name)
                                           Dim o As Object = Value(owner)
                                           Return Row(o, name).GetValue(o)
                                       End Function
        ' The first new reply can be one the device built before the update: until a reply shows the
        ' value, the node is clicked again, which asks the device again.
        Assert.True(fx.WaitAsking(Function() node, Function()
                                                     fx.Form.TreeView1.SelectedNode = Nothing : fx.Form.TreeView1.SelectedNode = node
                                                     Return node.Tag IsNot old AndAlso shown() = v
                                                 End Function))
        Return fx.Ui(shown)
    End Function

    ''' <summary>Answers the next file dialog with this file (Mono's dialog: name box, then its OK button).</summary>
    Private Sub Answer(file As String)
        Dim t As New Thread(Sub()
                                fx.WaitFor(Function()
                                               Dim d As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                                               If d Is Nothing Then Return False
                                               d.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = file
                                               d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                                               Return True
                                           End Function)
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Runs a handler of the window from its message loop (a dialog it shows has its own loop) and waits for it.</summary>
    Private Sub Handler(name As String, Optional node As TreeNode = Nothing)
        Dim r As IAsyncResult = fx.Form.BeginInvoke(New Action(Sub()
                                                                  If node IsNot Nothing Then fx.Form.TreeView1.SelectedNode = node
                                                                  GetType(GaltaLio.Mainform).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fx.Form, {Nothing, EventArgs.Empty})
                                                              End Sub))
        Assert.True(r.AsyncWaitHandle.WaitOne(20000))
        fx.Form.EndInvoke(r)
    End Sub

    <Fact>
    Public Sub ChangedSettingOfEachFamilyReachesTheDeviceAndComesBack()
        Dim art As TreeNode = Open(GatewayFixture.Key(2), -1)
        Assert.Equal("Stage", SendAndRefresh(art, "Standort", "Stage"))
        Dim dal As TreeNode = Open(GatewayFixture.Key(3), 0)
        Assert.Equal(7, SendAndRefresh(dal, "Descriptor_Net_Timeout_MGRC", 7))
        Dim dimmer As TreeNode = Open(GatewayFixture.Key(4), 1)
        Assert.Equal(70, SendAndRefresh(dimmer, "SyncTime", 70))
        ' The setter refuses what the device cannot take; the value stays.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() fx.Ui(Sub() Row(dimmer.Tag, "SyncTime").SetValue(dimmer.Tag, 200)))
        Assert.IsType(Of ArgumentOutOfRangeException)(If(ex.InnerException, ex))
        Assert.Equal(70, Value("SyncTime"))
        Dim mprm As TreeNode = Open(GatewayFixture.Key(5), 1)
        Assert.Equal(onoff._on, SendAndRefresh(mprm, "RDM Enable", onoff._on, "Descriptor_RMPort"))
        Dim rc As TreeNode = Open(GatewayFixture.Key(6), 1)
        Assert.Equal(CByte(5), SendAndRefresh(rc, "Master_Address", CByte(5)))
    End Sub

    <Fact>
    Public Sub MdnsSwitchedOnLeavesTheRdmModeAsItWas()
        Dim dal As TreeNode = Open(GatewayFixture.Key(3), 0)
        Dim rdm As RDMoverEth = fx.Ui(Function() CType(dal.Tag, DALDARELReply).RDM_over_Eth)
        Assert.Equal(onoff._on, SendAndRefresh(dal, "Descriptor_mDNS_on", onoff._on))
        Assert.Equal(rdm, fx.Ui(Function() CType(dal.Tag, DALDARELReply).RDM_over_Eth))
    End Sub

    <Fact>
    Public Sub FanModePickedInTheEnglishListReachesTheDeviceAsThatMode()
        ' The rack model's English row, as the grid shows it in English: slow is the device's slow.
        Dim dal As TreeNode = Open(GatewayFixture.Key(5), 0)
        Dim old As Object = dal.Tag
        fx.Ui(Sub()
                  Call New DALDARELReply.Descriptor_FanControl_RM_en("").SetValue(dal.Tag, FanControl_RM_en.Slow)
                  fx.Form.UpdateToolStripMenuItem.PerformClick()
              End Sub)
        Assert.True(fx.WaitAsking(Function() dal, Function() dal.Tag IsNot old AndAlso CType(dal.Tag, DALDARELReply).FanControl_RM = FanControl_RM.Slow))
    End Sub

    <Fact>
    Public Sub LightConfigTakesAnEmptyParameterSet()
        ' Set 0 has 5 channels, set 1 none; 5 dimmer channels (1052); the first light config has 3 extra channels (1067).
        Dim rc As New LSSRCReply(Packet(&H4C55, 1501, 79, 5, 1052, 5, 1067, 3))
        Dim light As Lichtrangierung = rc.LCon(0)
        fx.Ui(Sub() Row(light, "Descriptor_LCon_Param_set").SetValue(light, "1"))
        Assert.Equal(CByte(1), light.Param_set)
        Assert.Equal(CByte(0), light.DMX2_Len)
    End Sub

    <Fact>
    Public Sub UpdateWithNoDeviceSelectedIsRefused()
        ' In one go, so that no timer selects a device in between.
        Dim done As IAsyncResult = fx.Post(Sub()
                                               fx.Form.TreeView1.SelectedNode = Nothing
                                               fx.Form.UpdateToolStripMenuItem.PerformClick()
                                           End Sub)
        Assert.True(fx.WaitFor(Function() fx.Form.Controls.OfType(Of Panel)().Any(Function(p) p.Visible AndAlso p.Controls.OfType(Of Label)().Any(Function(l) l.Text = GaltaLio.My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt))))
        Assert.True(done.AsyncWaitHandle.WaitOne(20000))
    End Sub

    <Fact>
    Public Sub SavedFileRestoresTheDevicesSettings()
        Dim file As String = Path.Combine(dir, "gate.xml")
        Dim dal As TreeNode = Open(GatewayFixture.Key(3), 0)
        Dim timeout As Integer = Value("Descriptor_Net_Timeout_MGRC")
        Dim root As TreeNode = Open(GatewayFixture.Key(3), -1)
        Dim place As String = Value("Standort")
        Answer(file)
        Handler("Btn_save_Click", root)
        Assert.Contains("<DALDARELReply", IO.File.ReadAllText(file))
        Assert.Equal("Elsewhere", SendAndRefresh(root, "Standort", "Elsewhere"))
        Open(GatewayFixture.Key(3), 0)
        Assert.Equal(timeout + 2, SendAndRefresh(dal, "Descriptor_Net_Timeout_MGRC", timeout + 2))
        root = Open(GatewayFixture.Key(3), -1)
        Answer(file)
        Handler("Btn_Restore_Click", root)
        ' The restore takes the device off the tree with the reply it took meanwhile (which can be one from before);
        ' the next poll lists it again, and it is clicked, which asks for its data, until it shows the file's settings.
        Dim ok As Boolean = fx.WaitAsking(Function() fx.Node(GatewayFixture.Key(3)), Function()
                                                                                         root = If(fx.Node(GatewayFixture.Key(3)), root)
                                                                                         Return root.TreeView IsNot Nothing AndAlso root.Nodes.Count > 0 AndAlso root.Tag.Standort = place AndAlso root.Nodes(0).Tag.Net_Timeout_MGRC = timeout
                                                                                     End Function)
        Assert.True(ok, fx.Ui(Function() root.Tag.Standort & "/" & place & " " & root.Nodes(0).Tag.Net_Timeout_MGRC & "/" & timeout & " " & (root.TreeView IsNot Nothing)))
    End Sub

    <Fact>
    Public Sub SnapshotAndAutoCsvWriteAFilePerDevice()
        Open(GatewayFixture.Key(4), 1)
        fx.Ui(Sub() fx.Form.akt_snap_path = dir)
        fx.Ui(Sub() fx.Form.SnapshotToolStripMenuItem.PerformClick())
        Dim xml As String = IO.File.ReadAllText(Path.Combine(dir, "PowerDim (" & GatewayFixture.Key(4) & ").xml"))
        Assert.Contains("<DimReply_" & GatewayFixture.Ip(4).Replace(".", "_"), xml)
        Assert.Null(fx.Form.akt_snap_path)
        fx.Ui(Sub() fx.Form.akt_snap_path = dir)
        fx.Ui(Sub() fx.Form.AutoCSVToolStripMenuItem.PerformClick())
        Assert.Contains(GatewayFixture.Ip(4), IO.File.ReadAllText(Path.Combine(dir, "PowerDim (" & GatewayFixture.Key(4) & ").csv")))
    End Sub

    <Fact>
    Public Sub OfflineParameterFileIsEditedAndSavedWithoutADevice()
        Handler("btn_neue_Parameterdatei_Railcontroller_Click")
        Dim root As TreeNode = fx.Ui(Function() fx.Form.TreeView1.Nodes.Cast(Of TreeNode)().Last(Function(n) n.Text.StartsWith("XML-Datei")))
        Assert.IsType(Of LSSRCReply)(root.Nodes(1).Tag)
        fx.Ui(Sub() Row(root.Nodes(1).Tag, "Master_Address").SetValue(root.Nodes(1).Tag, CByte(9)))
        Dim file As String = Path.Combine(dir, "rail.xml")
        Answer(file)
        Handler("Button_set_Click", root.Nodes(1))
        ' The rail controller's settings are its packet body from byte 16 (master address at 20).
        Dim x As New Xml.XmlDocument()
        x.Load(file)
        Assert.Equal(9, Convert.FromBase64String(x.SelectSingleNode("//Data/@Value").Value)(20 - 16))
    End Sub

    <Fact>
    Public Sub DeviceListSavedAndLoadedAgain()
        Open(GatewayFixture.Key(3), 0)
        Dim mine As Func(Of String) = Function() String.Join("|", fx.Form.TreeView1.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Text.StartsWith(GatewayFixture.Key(0).Remove(12))).Select(Function(n) n.Text))
        Dim before As String = fx.Ui(mine)
        Dim place As String = fx.Ui(Function() fx.Form.TreeView1.Nodes.Find(GatewayFixture.Key(3), False).Single().Tag.Standort)
        Dim file As String = Path.Combine(dir, "devices.bin")
        Answer(file)
        fx.Ui(Sub() fx.Form.GerätelisteSpeichernToolStripMenuItem.PerformClick())
        Assert.True(IO.File.Exists(file))
        fx.Ui(Sub() fx.Form.TreeView1.Nodes.Clear())
        Answer(file)
        fx.Ui(Sub() fx.Form.GerätelisteEinlesenToolStripMenuItem.PerformClick())
        Assert.Equal(before, fx.Ui(mine))
        Dim gate As TreeNode = fx.Ui(Function() fx.Form.TreeView1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith(GatewayFixture.Key(3))))
        Assert.Equal(place, CType(gate.Tag, ArtReply).Standort)
        Assert.IsType(Of DALDARELReply)(gate.Nodes(0).Tag)
    End Sub

    <Fact>
    Public Sub DeviceListHoldingATypeTheProgramDoesNotWriteIsRefused()
        Dim file As String = Path.Combine(dir, "other.bin")
        fx.Ui(Sub()
                  Dim tree As New TreeView()
                  tree.Nodes.Add(New TreeNode("other") With {.Tag = New Version(1, 0)})
                  GaltaLio.TreeViewDataAccess.SaveTreeViewData(tree, file)
                  tree.Nodes.Clear()
                  GaltaLio.TreeViewDataAccess.LoadTreeViewData(tree, file)
                  Assert.Equal(0, tree.Nodes.Count)
              End Sub)
    End Sub

    ''' <summary>A reply packet as a device sends it, with these bytes set.</summary>
    Private Shared Function Packet(op As Integer, len As Integer, ParamArray at As Integer()) As Byte()
        Dim p(len - 1) As Byte
        Text.Encoding.ASCII.GetBytes("Art-Net").CopyTo(p, 0)
        p(8) = CByte(op And &HFF) : p(9) = CByte(op >> 8)
        For i As Integer = 0 To at.Length - 1 Step 2
            p(at(i)) = CByte(at(i + 1))
        Next
        Return p
    End Function

    <Fact>
    Public Sub EachFamilyReadsItsSettingsWhereItsSendWritesThem()
        fx.Ui(Sub()
                  ' ArtPollReply long name 44..107: name, spaces, "#$" and the location ending at 106 (ArtReply.Send 32..95).
                  Dim art As Byte() = Packet(&H2100, 239)
                  Text.Encoding.ASCII.GetBytes("Gate".PadRight(55) & "#$Stage").CopyTo(art, 44)
                  Dim a As New ArtReply(art)
                  Assert.Equal("Gate", a.Longname)
                  Assert.Equal("Stage", a.Standort)
                  ' Net timeout, 16 bits high byte first at 32 (DALDARELReply.Send 32..33).
                  Assert.Equal(300, New DALDARELReply(Packet(&H4C52, 1406, 32, 1, 33, 44)).Net_Timeout_MGRC)
                  ' Sync time 875 - 5 * t at 46 (DALDARELDimReply.Send the same): 525 is 70.
                  Assert.Equal(70, New DALDARELDimReply(Packet(&H4C57, 1136, 46, 2, 47, 13)).SyncTime)
                  ' Protocol 1, port 1's RDM switch is bit 7 of byte 18.
                  Assert.Equal(onoff._on, New LSSMPRMReply(Packet(&H4C59, 498, 17, 1, 18, &H81)).RMPort(0).RDM_Enable)
                  ' Profibus master address at 20, TSL 16 bits at 22 (LSSRCReply.Send the same).
                  Dim rc As New LSSRCReply(Packet(&H4C55, 1501, 20, 5, 22, 1, 23, 44))
                  Assert.Equal(CByte(5), rc.Master_Address)
                  Assert.Equal(300, rc.TSL)
              End Sub)
    End Sub

    <Fact>
    Public Sub DimmerChannelsReadTheTemperatureUnderADotCulture()
        fx.Ui(Sub()
                  Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                  Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                  Try
                      ' Channel 1: whole degrees at 130, 1/256 steps at 131.
                      Dim d As New DALDARELDimReply(Packet(&H4C57, 1136, 130, 25, 131, 128))
                      Assert.Equal(25.5, d.DimmerReply(0).Cube_Temp)
                      Assert.Equal(25.5, d.DimmerReplyWM(0).Cube_Temp)
                  Finally
                      Thread.CurrentThread.CurrentCulture = culture
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub MergeConfigEditedOnAProtocol17PortIsKept()
        ' The merge tab's row of port 1 takes what its editor returns.
        fx.Ui(Sub()
                  Dim rm As New LSSMPRMReply(Packet(&H4C59, 1501, 17, &H11))
                  Dim row As New LSSMPRMReply.Descriptor_RMMerge2_Prot17("Port 1", 0)
                  Dim edited As RMMergeConfig = rm.RMPort_Prot17(1).DMXOutMerge
                  row.SetValue(rm, edited)
                  Assert.Same(edited, row.GetValue(rm))
              End Sub)
    End Sub

    <Fact>
    Public Sub RemoveListEditedOnASecondPortLeavesTheFirstPortsList()
        fx.Ui(Sub()
                  Dim rm As New LSSMPRMReply(Packet(&H4C59, 1501, 17, &H11))
                  ' A device node without a reply of its own (its selection polls nothing), its reply second.
                  Dim device As New TreeNode("remove list")
                  device.Nodes.Add(New TreeNode())
                  device.Nodes.Add(New TreeNode() With {.Tag = rm})
                  fx.Form.TreeView1.Nodes.Add(device)
                  fx.Form.TreeView1.SelectedNode = device
                  Try
                      Dim editor As New RemoveTypeEditor()
                      Dim first As RemoveConfig = rm.RMPort_Prot17(0).RemoveConfig
                      editor.EditValue(Nothing, New ClosedDropDown(), first)
                      Dim kept As Integer() = first.Univ_List
                      editor.EditValue(Nothing, New ClosedDropDown(), rm.RMPort_Prot17(1).RemoveConfig)
                      Assert.Same(kept, first.Univ_List)
                  Finally
                      fx.Form.TreeView1.Nodes.Remove(device)
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub PerformanceGroupWhoseNameStartsWithADigitIsStored()
        Dim here As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(dir)
        Try
            Dim groups As New PerfGroupEntry()
            groups.Add("1st floor", "02:4C:53:3F:01:03", "127.0.0.3")
            Assert.Equal("1st floor", groups.Getgroup("02:4C:53:3F:01:03", "127.0.0.3"))
        Finally
            Directory.SetCurrentDirectory(here)
        End Try
    End Sub

    ''' <summary>The grid's editor service, with a drop-down that the user closes at once.</summary>
    Private Class ClosedDropDown
        Implements IServiceProvider, Design.IWindowsFormsEditorService

        Public Function GetService(t As Type) As Object Implements IServiceProvider.GetService
            Return Me
        End Function

        Public Sub CloseDropDown() Implements Design.IWindowsFormsEditorService.CloseDropDown
        End Sub

        Public Sub DropDownControl(c As Control) Implements Design.IWindowsFormsEditorService.DropDownControl
        End Sub

        Public Function ShowDialog(d As Form) As DialogResult Implements Design.IWindowsFormsEditorService.ShowDialog
            Return DialogResult.None
        End Function
    End Class

End Class
