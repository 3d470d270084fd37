' Timer handlers of the main form run the periodic work: keeping the property grid in step with
' the tree selection, toggling control lock state, aging device nodes by their timestamp, polling,
' garbage collection, shutdown and sorting. Shared form fields carry state between ticks and other
' code, notably messagelock/lockflag, pollcnt, progressbar1_value, packetcounter and the tree
' nodes' tag timestamps. StartListening binds one UDP socket on port 6454 per local address in
' alleaddr, so alleaddr and the ListenSocket array must be filled and sized before it is called.
Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GaltaLio.Protocol
Imports System.Collections.Generic
Imports GaltaLio.Helper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a change of object type switches the grid to the selected node's tag; a selection whose
    ''' tag has the same type as the grid's object leaves the grid unchanged in this tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            Dim TypA As Type = Nothing
            Dim TypB As Type = Nothing

            Try
                ' With no grid object, GetType throws and TypA stays Nothing; TypA.Equals then
                ' throws further down, and the outer Catch fills the grid from the selected node.
                TypA = PropertyGrid1.SelectedObject.GetType
            Catch ex As Exception
                TypA = Nothing
            End Try
            Try
                TypB = TreeView1.SelectedNode.Tag.GetType
            Catch ex As Exception
                TypB = Nothing
            End Try

            Dim IPB As System.Net.IPAddress
            Dim IPA As System.Net.IPAddress

            Try
                ' The reply IP is taken from the first child of the top-level node. If that child
                ' is missing or its tag is not a DALDARELReply, the tick ends without touching the
                ' grid.
                If TreeView1.SelectedNode.Parent IsNot Nothing Then 'Wenn kein Master:
                    Dim antwort As GaltaLio.Protocol.DALDARELReply = TreeView1.SelectedNode.Parent.Nodes(0).Tag
                    IPB = System.Net.IPAddress.Parse(prepare_to_parse(antwort.IP))

                Else 'Wenn Master:
                    Dim antwort As GaltaLio.Protocol.DALDARELReply = TreeView1.SelectedNode.Nodes(0).Tag
                    IPB = System.Net.IPAddress.Parse(prepare_to_parse(antwort.IP))
                End If
            Catch ex As Exception
                Return
            End Try

            ' IPA stays IPAddress.Any when the grid object is none of the five reply types below.
            IPA = System.Net.IPAddress.Any

            ' Select Case True runs the first Case whose TypeOf test holds, reading the IP of that
            ' reply type.
            Select Case True
                Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.ArtReply
                    IPA = System.Net.IPAddress.Parse(prepare_to_parse(DirectCast(PropertyGrid1.SelectedObject, GaltaLio.Protocol.ArtReply).IP))
                Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.DALDARELReply
                    IPA = System.Net.IPAddress.Parse(prepare_to_parse(DirectCast(PropertyGrid1.SelectedObject, GaltaLio.Protocol.DALDARELReply).IP))
                Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.LSSRCReply
                    IPA = System.Net.IPAddress.Parse(prepare_to_parse(DirectCast(PropertyGrid1.SelectedObject, GaltaLio.Protocol.LSSRCReply).IP))
                Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.LSSMPRMReply
                    IPA = System.Net.IPAddress.Parse(prepare_to_parse(DirectCast(PropertyGrid1.SelectedObject, GaltaLio.Protocol.LSSMPRMReply).IP))
                Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.DALDARELDimReply
                    IPA = System.Net.IPAddress.Parse(prepare_to_parse(DirectCast(PropertyGrid1.SelectedObject, GaltaLio.Protocol.DALDARELDimReply).IP))
            End Select

            '-----------------------

            If TypA.Equals(TypB) = False Then

                PropertyGrid1.SelectedObject = TreeView1.SelectedNode.Tag

            ElseIf IPA.Equals(IPB) = False Then 'Wenn IP unterschiedlich. Am Besten so oft prüfen, wie Targetfeld auf andere Reiter abgefragt wird.

            Else

            End If

        Catch ex As Exception
            Try
                ' Fallback for any failure above: show the selected node's tag, or clear the grid
                ' when there is no selection.
                PropertyGrid1.SelectedObject = TreeView1.SelectedNode.Tag
            Catch exe As Exception
                PropertyGrid1.SelectedObject = Nothing
            End Try

        End Try

    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If errStr.Length > 0 Then
            LastErrorsToolStripMenuItem.Visible = True
        Else
            LastErrorsToolStripMenuItem.Visible = False
        End If

        If fpb.Length > 0 Then
            'ofd1,ofd2,ofd3  loaded with firmware
        Else
            'ofd1,ofd2,ofd3  loaded with ProjektDatei
        End If

        ' lockflag remembers whether controls are currently disabled, so enable_controls runs only
        ' on a transition; e.g. messagelock going 0 to 2 disables once, staying at 2 does nothing,
        ' returning to 0 re-enables once.
        If messagelock = 0 And lockflag = True Then
            CCoreHelper.enable_controls(True)
            lockflag = False

        ElseIf messagelock > 0 And lockflag = False Then
            CCoreHelper.enable_controls(False)
            lockflag = True

        End If

        Dim IPAValue As Integer = 0
        Dim IPBValue As Integer = 0

        Try
            ' Label6 gets the node count minus the value RedEntries returns for that count and
            ' Label8 gets that value; any exception shows 0 in both.
            IPAValue = TreeView1.Nodes.Count - RedEntries(TreeView1.Nodes.Count)
            IPBValue = RedEntries(TreeView1.Nodes.Count)
        Catch ex As Exception
            IPAValue = 0
            IPBValue = 0
        End Try

        Label6.Text = IPAValue.ToString
        Label8.Text = IPBValue.ToString

        'Refreshing Propertygrid1 every tick (Problem in Mono):

        Select Case True
            ' Order matters: the empty-tree and no-selection checks come before
            ' SelectedNode.Parent is read. The grid is refreshed only for a selected top-level
            ' node whose grid object is not an ArtReply.
            Case TreeView1.Nodes.Count = 0
            Case TreeView1.SelectedNode Is Nothing
            Case TreeView1.SelectedNode.Parent IsNot Nothing
            Case TypeOf PropertyGrid1.SelectedObject Is GaltaLio.Protocol.ArtReply
            Case Else
                PropertyGrid1.Refresh()
        End Select

        Dim timeout As Integer = 0
        Dim multiplicator As Integer = 0
        Dim pollinterval As Short = 0
        Dim autopoll As Boolean = Nothing
        ' Each setting falls back to a default that is also written back: timeout 0, multiplicator
        ' 5, poll interval 3000, autopoll True. If the menu or progress bar update throws, the
        ' rest of the tick, including node aging, is skipped.
        Try
            MenuStrip1.Enabled = True
            ProgressBar1.Value = progressbar1_value

            Try
                timeout = Programmeinstellungen.CommunicationTimeout
            Catch ex As Exception 'Was ist, wenn Registry gelöscht wurde? Falls zum Ausführungszeitpunkt kein Standardwert hinterlegt ist?
                DebugPrint("Ex: CommunicationTimeout, Defaults loaded")
                DebugPrint(ex.ToString)
                timeout = 0
                Programmeinstellungen.CommunicationTimeout = 0
            End Try
            Try
                multiplicator = Programmeinstellungen.TimeoutAfterPollinterval
            Catch ex As Exception
                DebugPrint("Ex: TimeoutAfterPollinterval, Defaults loaded")
                DebugPrint(ex.ToString)
                multiplicator = 5
                Programmeinstellungen.TimeoutAfterPollinterval = 5
            End Try
            Try
                pollinterval = Programmeinstellungen.PollInterval
            Catch ex As Exception
                DebugPrint("Ex: PollInterval, Defaults loaded")
                DebugPrint(ex.ToString)
                pollinterval = 3000
                Programmeinstellungen.PollInterval = 3000
            End Try
            Try
                autopoll = Programmeinstellungen.Autopoll
            Catch ex As Exception
                DebugPrint("Ex: Autopoll, Defaults loaded")
                DebugPrint(ex.ToString)
                autopoll = True
                Programmeinstellungen.Autopoll = True
            End Try

        Catch ex As Exception
            Return
        End Try

        ' Seconds since midnight, converted to Integer; node tags store timestamps on the same
        ' scale.
        Dim timestamp As Integer = DateTime.Now.TimeOfDay.TotalSeconds

        ' Nodes are copied to an array so node.Remove inside the loop does not change the
        ' collection being iterated.
        Dim topnodes(TreeView1.Nodes.Count - 1) As TreeNode
        TreeView1.Nodes.CopyTo(topnodes, 0)
        For Each node As TreeNode In topnodes
            Try
                Dim nodevalue As Integer = node.Tag.timestamp
                ' A timestamp of 0 marks a node that is never aged: it is shown dark green and its
                ' background is left as is.
                If nodevalue = 0 Then
                    node.ForeColor = Color.DarkGreen
                    Continue For
                Else
                    ' A stamp later than now comes from before midnight; e.g. node 86390 and now 5
                    ' gives -10, an age of 15 seconds.
                    If nodevalue > timestamp Then nodevalue -= 86400
                    ' Stale nodes are removed only when timeout is positive, so a timeout of 0
                    ' disables removal; e.g. timeout 30, node 100, now 131 removes the node.
                    If (nodevalue + timeout < timestamp) Then

                        If timeout > 0 Then
                            node.Remove()
                            Continue For
                        End If
                    End If

                    Select Case True
                        ' Colour bands are measured in poll intervals converted by GetSec. Example
                        ' with multiplicator 5 and GetSec giving 3: age up to 9 black, over 9 to
                        ' 12 orange, over 12 to 15 dark orange, over 15 dark red. With autopoll
                        ' off every aged node is black.
                        Case ((nodevalue + (multiplicator - 2) * GetSec(pollinterval) < timestamp) And (nodevalue + (multiplicator - 1) * GetSec(pollinterval) >= timestamp)) And autopoll = True
                            node.ForeColor = Color.Orange
                        Case ((nodevalue + (multiplicator - 1) * GetSec(pollinterval) < timestamp) And (nodevalue + (multiplicator) * GetSec(pollinterval) >= timestamp)) And autopoll = True
                            node.ForeColor = Color.DarkOrange
                        Case ((nodevalue + (multiplicator) * GetSec(pollinterval) < timestamp) And autopoll = True)
                            node.ForeColor = Color.DarkRed
                            ' A dark-red node whose short name matches that text also has its IP
                            ' removed from IPList.
                            If DirectCast(node.Tag, GaltaLio.Protocol.ArtReply).Shortname.Trim.Equals("DALDAREL GaltaLio") Then IPList.Del(IPAddress.Parse(prepare_to_parse(DirectCast(node.Tag, GaltaLio.Protocol.ArtReply).IP)))
                        Case Else
                            node.ForeColor = Color.Black
                    End Select
                End If
                ' Grey background marks nodes while messages hold the lock.
                If messagelock > 0 Then
                    node.BackColor = Color.DarkGray
                Else
                    node.BackColor = Color.White
                End If
                nodevalue = Nothing
            Catch err As NullReferenceException
                ' A node whose tag or fields are Nothing is logged and drawn black instead of
                ' aborting the loop.
                If node Is Nothing Then
                    DebugPrint("NullReferenceException in Timer2 for Node (Nothing)")
                Else
                    DebugPrint("NullReferenceException in Timer2 for Node " & node.Text)
                End If
                DebugPrint(err.ToString)
                node.ForeColor = Color.Black
            End Try
        Next
        timestamp = Nothing
    End Sub
    ''' <summary>
    ''' Forces two full collection and finalizer passes per tick, then handles a pending shutdown
    ''' request and re-sorts the tree when sorted is False.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        If shutdownflag Then 'Server asked the Core to shutdown
            ' Log line uses the first 10 characters of the date string and the first 8 of the time
            ' of day, hh:mm:ss.
            DebugPrint(DateTime.Now.Date.ToString.Substring(0, 10) & " " & DateTime.Now.TimeOfDay.ToString.Substring(0, 8) & ": Shutdown request from " & requestor)
            ' Runs the same handler as the exit menu item before closing and disposing the form.
            BeendenToolStripMenuItem_Click(Me, New EventArgs)
            Me.Close()
            Me.Dispose()
        End If

        If sorted = False Then
            CCoreHelper.Sortiere(0, True)
        End If

    End Sub
    ''' <summary>
    ''' One-shot: the timer disables itself, then selects the first top-level node only when the
    ''' tree has nodes and none is selected.
    ''' </summary>
    Private Sub Timer5_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer5.Tick
        Timer5.Enabled = False
        Select Case True
            Case TreeView1.Nodes.Count = 0
            Case Not TreeView1.SelectedNode Is Nothing
            Case Else
                TreeView1.SelectedNode = TreeView1.Nodes(0)
        End Select
    End Sub
    Private Sub Timer6_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer6.Tick
        ' Interlocked.Exchange reads and zeroes packetcounter in one step, so packets counted by
        ' receive callbacks between the read and the reset are not lost; the count is divided by
        ' 5, which gives packets per second when the tick interval is five seconds. The current
        ' dialog path is saved to the registry on every tick.
        lb_counter.Text = "Art Packets/s : " & CInt(System.Threading.Interlocked.Exchange(packetcounter, 0) / 5).ToString
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", akt_ofd_pfad)
    End Sub

    Private Sub Timer7_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer7.Tick
        If Programmeinstellungen.Autopoll = True Then
        End If
    End Sub
    ''' <summary>
    ''' With autopoll on, ticks at pollcnt 0 to 3 broadcast, 4 to 8 unicast, 9 broadcasts and jumps
    ''' to 10, then 10 to 18 unicast and 19 broadcasts and returns to 10. From the tenth tick on,
    ''' every tenth tick is a broadcast. With autopoll off pollcnt stays where it is.
    ''' </summary>
    Private Sub StandardPollTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandardPollTimer.Tick

        If Programmeinstellungen.Autopoll = True Then

            Select Case pollcnt
                Case 0 : pollcnt += 1
                    SendPoll_Broadcast(alleaddr)
                Case 1 : pollcnt += 1
                    SendPoll_Broadcast(alleaddr)
                Case 2 : pollcnt += 1
                    SendPoll_Broadcast(alleaddr)
                Case 3 : pollcnt += 1
                    SendPoll_Broadcast(alleaddr)

                Case 9 : pollcnt = 10
                    SendPoll_Broadcast(alleaddr)
                Case 19 : pollcnt = 10
                    SendPoll_Broadcast(alleaddr)

                Case Else : pollcnt += 1
                    SendPoll_Unicast(alleaddr)
            End Select


        End If


    End Sub

    Private Sub wait_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wait.Tick
        ' Flips waitflag on each tick so other code can wait for alternating states.
        waitflag = Not waitflag

    End Sub

    Private Sub ofd_centering_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ofd_centering.Tick


        ' The delegate is held in a local while EnumWindows calls EnumTitleDescription for each
        ' top-level window; disposing the timer afterwards makes this a single run.
        Dim msgbox As WIN32AP2.EnumWindowsProc
        msgbox = AddressOf EnumTitleDescription
        WIN32AP2.EnumWindows(msgbox, IntPtr.Zero)
        ofd_centering.Dispose()
        msgbox = Nothing
    End Sub

    Private Sub Blinktimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Blinktimer.Tick
        ' Alternating between the two colours on each tick makes the menu item blink.
        If LastErrorsToolStripMenuItem.ForeColor = Color.Maroon Then
            LastErrorsToolStripMenuItem.ForeColor = SystemColors.ControlLight
        Else
            LastErrorsToolStripMenuItem.ForeColor = Color.Maroon
        End If
    End Sub

    ''' <summary>
    ''' Calls the numbered start helpers for as many of the first ten entries as alleaddr holds;
    ''' entries past the tenth get no listener.
    ''' </summary>
    Private Sub StartListening()
        If alleaddr.Length > 0 Then startlistening0()
        If alleaddr.Length > 1 Then startlistening1()
        If alleaddr.Length > 2 Then startlistening2()
        If alleaddr.Length > 3 Then startlistening3()
        If alleaddr.Length > 4 Then startlistening4()
        If alleaddr.Length > 5 Then startlistening5()
        If alleaddr.Length > 6 Then startlistening6()
        If alleaddr.Length > 7 Then startlistening7()
        If alleaddr.Length > 8 Then startlistening8()
        If alleaddr.Length > 9 Then startlistening9()

    End Sub
    Private Sub startlistening0()
        Try
            ListenSocket(0) = New UdpClient
            ' ReuseAddress must be set before Bind so that several sockets can share port 6454.
            ListenSocket(0).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            Dim endpoint As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(alleaddr(0).ipaddr)), 6454)
            DebugPrint("Now binding local IP " & alleaddr(0).ipaddr)
            ListenSocket(0).Client.Bind(endpoint)
            ' Receiving is asynchronous; ProcessPacket0 gets a UdpState holding this endpoint and
            ' client.
            ListenSocket(0).BeginReceive(New AsyncCallback(AddressOf ProcessPacket0), New UdpState(endpoint, ListenSocket(0)))

        Catch excepnull As NullReferenceException
            ' On any failure the socket for this address is not listening, and the address is only
            ' marked red and logged.
            PaintInRed(alleaddr(0).ipaddr) 'this failing address is shown in red in the iplist
            DebugPrint("NullReferenceException 0x100E5: " & excepnull.ToString)
        Catch ex As SocketException
            PaintInRed(alleaddr(0).ipaddr) 'this failing address is shown in red in the iplist
            DebugPrint("SocketException 0x100E6: " & ex.ToString)
        Catch excep As Exception
            PaintInRed(alleaddr(0).ipaddr) 'this failing address is shown in red in the iplist
            DebugPrint("Exception 0x100E7: " & excep.ToString)
        End Try
    End Sub

End Class
