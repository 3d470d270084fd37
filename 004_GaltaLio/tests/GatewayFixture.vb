Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Shared by the test classes that run the program against the gateway stand-in: starts the
''' stand-in (stubs/GatewayStandIn) with its commands on stdin, and shows the main window, made
''' once on its own thread with a message loop, so that replies, timers and BeginInvoke run as in
''' the program. Ui runs code on that thread; WaitFor polls a condition there.
''' </summary>
Public Class GatewayFixture
    Implements IDisposable

    ''' <summary>The program on 127.0.n.1, the stand-in's five devices on 127.0.n.2-6, with n taken
    ''' from the process id, so that test runs side by side on this machine answer each other not.</summary>
    Public Shared ReadOnly Net As Integer = 20 + Process.GetCurrentProcess().Id Mod 230
    Public Shared ReadOnly ProgramIp As String = Ip(1)
    Private Shared uiThread As Thread
    Private Shared mainWindow As GaltaLio.Mainform
    Private ReadOnly standIn As Process

    Public Sub New()
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", ProgramIp)
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", "255.0.0.0")
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(GatewayFixture).Assembly.Location), "GatewayStandIn.exe")
        standIn = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --base " & Ip(2)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        standIn.StandardOutput.ReadLine()   ' "gateway stand-in: ..." once its sockets are bound
        If uiThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            uiThread = New Thread(Sub()
                                      ' The default instance belongs to the thread that makes it.
                                      mainWindow = GaltaLio.My.MyProject.Forms.Mainform
                                      mainWindow.Show()
                                      ready.Set()
                                      ' Mono's X11 driver can fail inside its loop while another test's
                                      ' window lives on a second thread; the loop then goes on.
                                      Do
                                          Try
                                              Application.Run()
                                              Exit Do
                                          Catch ex As NullReferenceException
                                              Console.WriteLine("window thread: " & ex.ToString())
                                          End Try
                                      Loop
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            ' Mono keeps the default instances in the call context, which a new thread inherits:
            ' without this the thread would get a window another test made on its own thread.
            Using ExecutionContext.SuppressFlow()
                uiThread.Start()
            End Using
            ready.WaitOne()
            ' When the test domain unloads, the window closes on its own thread (its teardown closes the
            ' sockets) and the thread ends, so that no WinForms work is cut off by the unload, whose
            ' finalizers then wait on the X11 driver. Its Disposed handler, which ends the process, is taken off.
            AddHandler AppDomain.CurrentDomain.DomainUnload,
                Sub()
                    Ui(Sub()
                           RemoveHandler mainWindow.Disposed, CType([Delegate].CreateDelegate(GetType(EventHandler), mainWindow, "Mainform_Disposed"), EventHandler)
                           mainWindow.Close()
                           Application.ExitThread()
                       End Sub)
                    uiThread.Join(10000)
                End Sub
            ' Six seconds after the start the program sorts the tree once, with DoEvents between
            ' the steps and no node selected meanwhile: the tests begin after it.
            WaitFor(Function() mainWindow.sorted, 30)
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

    ''' <summary>Waits up to the given seconds for the condition, checked on the window's thread.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            If Ui(condition) Then Return True
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return False
    End Function

    Public Shared Function Ip(n As Integer) As String
        Return "127.0." & Net & "." & n
    End Function

    ''' <summary>The tree's key for the device 127.0.Net.n, as the program writes addresses.</summary>
    Public Shared Function Key(n As Integer) As String
        Return String.Format("127.000.{0:000}.{1:000}", Net, n)
    End Function

    ''' <summary>The stand-in's devices in the tree, in tree order, by their last address byte
    ''' ("127.000.0nn.003" gives "3"); devices of other stand-ins on this machine are left out.</summary>
    Public Function Listed() As String
        Return Ui(Function() String.Join(" ", mainWindow.TreeView1.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Name.StartsWith(Key(0).Remove(12))).Select(Function(n) CInt(n.Name.Split("."c)(3)))))
    End Function

    ''' <summary>The tree node of the device with this address, or Nothing.</summary>
    Public Function Node(ip As String) As TreeNode
        Return Ui(Function() mainWindow.TreeView1.Nodes.Find(ip, False).FirstOrDefault())
    End Function

    ''' <summary>Starts a click or handler on the window's thread without waiting: it may wait for a confirmation.</summary>
    Public Function Post(a As Action) As IAsyncResult
        Return mainWindow.BeginInvoke(a)
    End Function

    ''' <summary>Clicks a button once the program enables it again (it disables its controls while
    ''' a message waits), without waiting for the click's handler.</summary>
    Public Function Press(b As Button) As IAsyncResult
        Assert.True(WaitFor(Function() b.Enabled))
        Return Post(Sub() b.PerformClick())
    End Function

    ''' <summary>Calls a private handler of the main window on its thread.</summary>
    Public Sub Handler(name As String, ParamArray args As Object())
        Ui(Sub() GetType(GaltaLio.Mainform).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mainWindow, args))
    End Sub

    ''' <summary>A private field of the main window (WithEvents fields are properties).</summary>
    Public Function Member(Of T)(name As String) As T
        Return CType(GetType(GaltaLio.Mainform).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mainWindow), T)
    End Function

    ''' <summary>Selects the device as a click does; the selection sets the target of the commands.</summary>
    Public Sub Choose(key As String)
        Assert.True(WaitFor(Function() Node(key) IsNot Nothing))
        ' After a message the program enables its controls again and puts back the selection it had: a user chooses
        ' once that is done.
        Dim lockflag As FieldInfo = GetType(GaltaLio.Mainform).GetField("lockflag", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.True(WaitFor(Function() mainWindow.messagelock = 0 AndAlso Not CBool(lockflag.GetValue(mainWindow))))
        Ui(Sub() mainWindow.TreeView1.SelectedNode = Node(key))
    End Sub

    ''' <summary>Clicks the node as the mouse does, as a new selection: the program polls the device and the
    ''' node takes its next reply.</summary>
    Public Sub Click(node As TreeNode)
        Ui(Sub()
               mainWindow.TreeView1.SelectedNode = Nothing
               node.EnsureVisible()
               Dim r As Drawing.Rectangle = node.Bounds
               Handler("TreeView1_MouseDown", mainWindow.TreeView1, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
           End Sub)
    End Sub

    ''' <summary>Waits up to the given seconds for the condition, checked every half second; each time it does not
    ''' hold, the node (looked up again: the program may have replaced it) is clicked, which asks the device again.</summary>
    Public Function WaitAsking(node As Func(Of TreeNode), condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim tries As Integer = 0
        Return WaitFor(Function()
                           tries += 1
                           If tries Mod 5 > 0 Then Return False
                           If condition() Then Return True
                           If node() IsNot Nothing Then Click(node())
                           Return False
                       End Function, seconds)
    End Function

    ''' <summary>Opens the device's context menu as a right click on it does.</summary>
    Public Function ContextMenu(key As String) As ContextMenuStrip
        Return Ui(Function()
                      Dim r As Drawing.Rectangle = Node(key).Bounds
                      Handler("TreeView1_MouseDown", mainWindow.TreeView1, New MouseEventArgs(MouseButtons.Right, 1, r.X + 2, r.Y + 2, 0))
                      Dim menu As ContextMenuStrip = Member(Of ContextMenuStrip)("CMenu")
                      menu.Show(mainWindow.TreeView1, r.Location)
                      Return menu
                  End Function)
    End Function

    ''' <summary>Clicks a menu item as the mouse does: Mono's PerformClick raises no ItemClicked.</summary>
    Public Function ClickItem(item As ToolStripItem) As IAsyncResult
        Return Post(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item.Owner, {New ToolStripItemClickedEventArgs(item)}))
    End Function

    ''' <summary>Waits for the program's confirmation panel and clicks its button with this text.</summary>
    Public Sub Answer(text As String)
        Dim b As Button = Nothing
        Assert.True(WaitFor(Function()
                                b = mainWindow.Controls.OfType(Of Panel)().Where(Function(p) p.Name = "Ackn_class" AndAlso p.Visible).SelectMany(Function(p) p.Controls.OfType(Of Button)()).FirstOrDefault(Function(x) x.Visible AndAlso x.Text = text)
                                Return b IsNot Nothing
                            End Function))
        Ui(Sub() b.PerformClick())
    End Sub

    ''' <summary>The value of the property grid row whose descriptor class has this name.</summary>
    Public Function GridValue(descriptor As String) As Object
        Return Ui(Function()
                      Dim item As GridItem = mainWindow.PropertyGrid1.SelectedGridItem
                      Do While item.Parent IsNot Nothing
                          item = item.Parent
                      Loop
                      Dim rows As New List(Of GridItem) From {item}
                      For i As Integer = 0 To Integer.MaxValue
                          If i >= rows.Count Then Exit For
                          If rows(i).PropertyDescriptor?.GetType().Name = descriptor Then Return rows(i).Value
                          rows.AddRange(rows(i).GridItems.Cast(Of GridItem)())
                      Next
                      Return Nothing
                  End Function)
    End Function

    ''' <summary>The stand-in's "show" line for the gateway at this address.</summary>
    Public Function Device(ip As String) As String
        SyncLock standIn
            standIn.StandardInput.WriteLine("show")
            Dim found As String = Nothing, n As Integer = 0
            Do While n < 5
                Dim line As String = standIn.StandardOutput.ReadLine()
                If line.StartsWith("127.") Then n += 1
                If line.StartsWith(ip & " ") Then found = line
            Loop
            Return found
        End SyncLock
    End Function

    ''' <summary>One field of the device's "show" line: the word after its name, or the quoted text.</summary>
    Public Function Field(ip As String, name As String) As String
        Dim line As String = Device(ip)
        Dim at As Integer = line.IndexOf(" " & name & " ") + name.Length + 2
        If line(at) = """"c Then Return line.Substring(at + 1, line.IndexOf(""""c, at + 1) - at - 1)
        Return line.Substring(at).Split(" "c)(0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing would dispose the window, and its Disposed handler ends the process.
        Ui(Sub() mainWindow.Hide())
        standIn.StandardInput.Close()
        standIn.WaitForExit(5000)
    End Sub
End Class
