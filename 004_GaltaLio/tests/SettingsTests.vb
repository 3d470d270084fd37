Imports System.Diagnostics
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports GaltaLio.Protocol

''' <summary>
''' The stand-in (stubs/GatewayStandIn) and the main window on its own thread with a message loop,
''' as the other tests against the stand-in use them (until their shared fixture is in); on
''' 127.0.7.x, apart from other runs of the program on this machine.
''' </summary>
Public Class SettingsWindow
    Implements IDisposable

    Private Shared uiThread As Thread
    Private Shared mainWindow As GaltaLio.Mainform
    Private ReadOnly standIn As Process

    Public Sub New()
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", "127.0.7.1")
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", "255.0.0.0")
        standIn = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GatewayStandIn.exe") & """ --log --base 127.0.7.2") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        standIn.StandardOutput.ReadLine()
        Dim t As New Thread(Sub()
                                Dim l As String = standIn.StandardOutput.ReadLine()
                                Do While l IsNot Nothing
                                    Console.WriteLine("SI " & l)
                                    l = standIn.StandardOutput.ReadLine()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
        If uiThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            uiThread = New Thread(Sub()
                                      mainWindow = GaltaLio.My.MyProject.Forms.Mainform
                                      mainWindow.Show()
                                      ready.Set()
                                      Application.Run()
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
            ready.WaitOne()
        Else
            Ui(Sub() mainWindow.Show())
        End If
    End Sub

    Public ReadOnly Property Form As GaltaLio.Mainform
        Get
            Return mainWindow
        End Get
    End Property

    Public Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(mainWindow.Invoke(f), T)
    End Function

    Public Sub Ui(a As Action)
        mainWindow.Invoke(a)
    End Sub

    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            If Ui(condition) Then Return True
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return False
    End Function

    ''' <summary>Selects the device's node (child n, or the device itself for -1) once its reply is in.</summary>
    Public Function Open(ip As String, n As Integer) As TreeNode
        If Ui(Function() Form.TreeView1.Nodes.Find(ip, False).Length) = 0 Then Ui(Sub() Form.Button_new.PerformClick())
        Assert.True(WaitFor(Function() Form.TreeView1.Nodes.Find(ip, False).Length = 1))
        Dim root As TreeNode = Ui(Function() Form.TreeView1.Nodes.Find(ip, False)(0))
        Ui(Sub() Form.TreeView1.SelectedNode = root)
        If n < 0 Then Return root
        ' The family reply makes its node once the extended one has; selecting again polls again.
        Dim tries As Integer = 0
        Assert.True(WaitFor(Function()
                                If root.Nodes.Count > n AndAlso root.Nodes(n).Tag IsNot Nothing Then Return True
                                tries += 1
                                If tries Mod 10 = 0 Then Form.TreeView1.SelectedNode = Nothing : Form.TreeView1.SelectedNode = root
                                Return False
                            End Function))
        Ui(Sub() Form.TreeView1.SelectedNode = root.Nodes(n))
        Return root.Nodes(n)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub() mainWindow.Hide())
        standIn.StandardInput.Close()
        standIn.WaitForExit(5000)
    End Sub
End Class

Public Class SettingsTests
    Implements IClassFixture(Of SettingsWindow)

    Private ReadOnly fx As SettingsWindow
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))

    Public Sub New(fx As SettingsWindow)
        Me.fx = fx
        Directory.CreateDirectory(dir)
    End Sub

    ''' <summary>A grid row of obj: by property name, or by descriptor class name.</summary>
    Private Function Row(obj As Object, name As String) As PropertyDescriptor
        Return fx.Ui(Function() TypeDescriptor.GetProperties(obj).Cast(Of PropertyDescriptor)().First(Function(p) p.Name = name OrElse p.GetType().Name = name))
    End Function

    Private Function Value(name As String) As Object
        Dim obj As Object = fx.Ui(Function() fx.Form.PropertyGrid1.SelectedObject)
        Return fx.Ui(Function() Row(obj, name).GetValue(obj))
    End Function

    ''' <summary>Sets a grid row (of the selected object, or of its row owner), sends it (Update),
    ''' waits for the device's answer to replace the node's reply and reads the row again.</summary>
    Private Function SendAndRefresh(node As TreeNode, name As String, v As Object, Optional owner As String = Nothing) As Object
        Dim old As Object = node.Tag
        fx.Ui(Sub()
                  Dim obj As Object = fx.Form.PropertyGrid1.SelectedObject
                  If owner IsNot Nothing Then obj = Row(obj, owner).GetValue(obj)
                  Row(obj, name).SetValue(obj, v)
                  fx.Form.UpdateToolStripMenuItem.PerformClick()
              End Sub)
        Assert.True(fx.WaitFor(Function() node.Tag IsNot old))
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = Nothing)
        fx.Ui(Sub() fx.Form.TreeView1.SelectedNode = node)
        If owner Is Nothing Then Return Value(name)
        Dim o As Object = Value(owner)
        Return fx.Ui(Function() Row(o, name).GetValue(o))
    End Function

    ''' <summary>Answers the next file dialog with this file (Mono's dialog: name box, then its OK button).</summary>
    Private Sub Answer(file As String)
        Dim t As New Thread(Sub()
                                fx.WaitFor(Function()
                                               Dim d As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                                               If d Is Nothing Then Return False
                                               d.Controls.OfType(Of ComboBox)().First().Text = file
                                               d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                                               Return True
                                           End Function)
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Handler(name As String)
        fx.Ui(Sub() GetType(GaltaLio.Mainform).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fx.Form, {Nothing, EventArgs.Empty}))
    End Sub

    <Fact>
    Public Sub ChangedSettingOfEachFamilyReachesTheDeviceAndComesBack()
        Dim art As TreeNode = fx.Open("127.000.007.002", -1)
        Assert.Equal("Stage", SendAndRefresh(art, "Standort", "Stage"))
        Dim dal As TreeNode = fx.Open("127.000.007.003", 0)
        Assert.Equal(7, SendAndRefresh(dal, "Descriptor_Net_Timeout_MGRC", 7))
        Dim dimmer As TreeNode = fx.Open("127.000.007.004", 1)
        Assert.Equal(70, SendAndRefresh(dimmer, "SyncTime", 70))
        ' The setter refuses what the device cannot take; the value stays.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() fx.Ui(Sub() Row(dimmer.Tag, "SyncTime").SetValue(dimmer.Tag, 200)))
        Assert.IsType(Of ArgumentOutOfRangeException)(If(ex.InnerException, ex))
        Assert.Equal(70, Value("SyncTime"))
        Dim mprm As TreeNode = fx.Open("127.000.007.005", 1)
        Assert.Equal(onoff._on, SendAndRefresh(mprm, "RDM Enable", onoff._on, "Descriptor_RMPort"))
        Dim rc As TreeNode = fx.Open("127.000.007.006", 1)
        Assert.Equal(CByte(5), SendAndRefresh(rc, "Master_Address", CByte(5)))
    End Sub

    <Fact>
    Public Sub SavedFileRestoresTheDevicesSettings()
        Dim file As String = Path.Combine(dir, "gate.xml")
        Dim dal As TreeNode = fx.Open("127.000.007.003", 0)
        Dim timeout As Integer = Value("Descriptor_Net_Timeout_MGRC")
        Dim root As TreeNode = fx.Open("127.000.007.003", -1)
        Dim place As String = Value("Standort")
        Answer(file)
        Handler("Btn_save_Click")
        Assert.Contains("<DALDARELReply", IO.File.ReadAllText(file))
        Assert.Equal("Elsewhere", SendAndRefresh(root, "Standort", "Elsewhere"))
        fx.Open("127.000.007.003", 0)
        Assert.Equal(timeout + 2, SendAndRefresh(dal, "Descriptor_Net_Timeout_MGRC", timeout + 2))
        fx.Open("127.000.007.003", -1)
        Answer(file)
        Handler("Btn_Restore_Click")
        Assert.True(fx.WaitFor(Function() root.Tag.Standort = place AndAlso dal.Tag.Net_Timeout_MGRC = timeout))
    End Sub

End Class
