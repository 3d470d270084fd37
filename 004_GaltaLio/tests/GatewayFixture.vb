Imports System.Diagnostics
Imports System.IO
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

    ''' <summary>The program's address: not 127.0.0.1, so that another instance listening there
    ''' on this machine takes none of the stand-in's replies.</summary>
    Public Const ProgramIp As String = "127.0.0.11"
    Private Shared uiThread As Thread
    Private Shared mainWindow As GaltaLio.Mainform
    Private ReadOnly standIn As Process

    Public Sub New()
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", ProgramIp)
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", "255.0.0.0")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GatewayStandIn.exe")
        standIn = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        standIn.StandardOutput.ReadLine()   ' "gateway stand-in: ..." once its sockets are bound
        If uiThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            uiThread = New Thread(Sub()
                                      ' The default instance belongs to the thread that makes it.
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

    ''' <summary>Waits up to the given seconds for the condition, checked on the window's thread.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            If Ui(condition) Then Return True
            Thread.Sleep(100)
        Loop While DateTime.Now < until
        Return False
    End Function

    ''' <summary>The stand-in's devices in the tree, in tree order, by their last address byte
    ''' ("127.000.000.003" gives "3"); devices of other stand-ins on this machine are left out.</summary>
    Public Function Listed() As String
        Return Ui(Function() String.Join(" ", mainWindow.TreeView1.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Name.StartsWith("127.000.000.")).Select(Function(n) CInt(n.Name.Split("."c)(3)))))
    End Function

    ''' <summary>The tree node of the device with this address, or Nothing.</summary>
    Public Function Node(ip As String) As TreeNode
        Return Ui(Function() mainWindow.TreeView1.Nodes.Find(ip, False).FirstOrDefault())
    End Function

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

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing would dispose the window, and its Disposed handler ends the process.
        Ui(Sub() mainWindow.Hide())
        standIn.StandardInput.Close()
        standIn.WaitForExit(5000)
    End Sub
End Class
