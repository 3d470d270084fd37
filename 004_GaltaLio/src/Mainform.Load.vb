' Runs the main window's startup: it builds three hidden helper windows (debug messages, received
' protocols, map) in code, reads registry values and command-line switches, and logs a header
' describing the environment. It then picks the local addresses to work on. These come from /IP:
' arguments, from the stored StrIP and StrSubn lists, or from adapter detection, in that order of
' precedence, and the result lands in alleaddr. That array then sizes the per-address read locks,
' fills the address labels and drives the loop that binds a UDP socket to each address on port
' 6454 and sends one broadcast poll. The unicast poll timer starts after that. The form stays
' hidden until that work succeeds. Most failures log through DebugPrint, open the messages window
' via its menu item and return early.
Imports System.Threading
Imports System
Imports System.Collections.ObjectModel
Imports System.Char
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.ComponentModel
Imports System.Management
Imports Microsoft.Win32
Imports GetRTFResource
Imports CCore
Imports System.Threading.Thread
Imports GaltaLio.Protocol
Imports GaltaLio.Helper
Imports GaltaLio.MS_CODE

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here: alleaddr must be filled before UDPReadLock, the labels and the poll loop
    ''' index into it, and StartListening runs before any poll is sent.
    ''' </summary>
    Private Sub Mainform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept invisible while the controls and network are set up; it is shown again only near
        ' the end of a successful run.
        Me.Visible = False
        Try
            ' GetEntryAssembly returns Nothing when there is no managed entry assembly, and the
            ' resulting exception drops to the fixed fallback string.
            BUILD = Assembly.GetEntryAssembly().GetName().Version.ToString
        Catch ex As Exception
            BUILD = "1.0.7.1000"
        End Try

        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        MenuStrip1.ShowItemToolTips = False

        ' The debug window is built entirely in code. With no control box and no taskbar button,
        ' the X button wired below is the only built-in way to close it.
        debugform.Size = New Size(600, 650)
        debugform.MaximizeBox = False
        debugform.MinimizeBox = False
        debugform.Text = "Debug messages"
        debugform.Visible = False
        debugform.BackColor = Color.White
        debugform.FormBorderStyle = FormBorderStyle.FixedSingle
        debugform.ShowInTaskbar = False
        debugform.ControlBox = False

        ' Same layout is reused for all three helper windows: one full-width column, a 5% row for
        ' the button strip above a 95% row for the content.
        debugTLP.ColumnCount = 1
        debugTLP.RowCount = 2
        debugTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        debugTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 5))
        debugTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 95))
        debugTLP.Dock = DockStyle.Fill
        debugform.Controls.Add(debugTLP)

        debugButtonsTLP.ColumnCount = 2
        debugButtonsTLP.RowCount = 1
        debugButtonsTLP.Margin = New Padding(0)
        debugButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        debugButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        debugButtonsTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        debugButtonsTLP.Dock = DockStyle.Fill
        ' Added without a cell, the button strip takes the first free cell, row 0, because the
        ' text box is only placed into row 1 afterwards.
        debugTLP.Controls.Add(debugButtonsTLP)

        Diagprintbox.Location = New Point(1, 1)
        Diagprintbox.Dock = DockStyle.Fill
        debugTLP.Controls.Add(Diagprintbox, 0, 1)
        Diagprintbox.Multiline = True
        Diagprintbox.ScrollBars = ScrollBars.Both
        Diagprintbox.BringToFront()

        ' The hide button sits docked right in the second column at 32x16, so it stays small while
        ' the Stop button fills the first column.
        debug_btn_hide.Dock = DockStyle.Right
        debug_btn_hide.Size = New Size(32, 16)
        debug_btn_hide.Text = " X "
        debug_btn_hide.Margin = New Padding(0)
        debugButtonsTLP.Controls.Add(debug_btn_hide, 1, 0)
        AddHandler debug_btn_hide.Click, New System.EventHandler(AddressOf debug_btn_hide_Click)

        debug_btn_stop.Dock = DockStyle.Fill
        debug_btn_stop.Text = "Stop"
        debug_btn_stop.Margin = New Padding(0)
        debugButtonsTLP.Controls.Add(debug_btn_stop, 0, 0)
        AddHandler debug_btn_stop.Click, New System.EventHandler(AddressOf debug_btn_stop_Click)
        ' The debug window's Stop button is hidden. The protocol window's Stop button below stays
        ' visible.
        debug_btn_stop.Visible = False

        protdebugform.Size = New Size(400, 650)
        protdebugform.MaximizeBox = False
        protdebugform.MinimizeBox = False
        protdebugform.Text = "Empfangene Protokolle"
        protdebugform.Visible = False
        protdebugform.BackColor = Color.White
        protdebugform.FormBorderStyle = FormBorderStyle.FixedSingle
        protdebugform.ShowInTaskbar = False
        protdebugform.ControlBox = False

        protdebugTLP.ColumnCount = 1
        protdebugTLP.RowCount = 2
        protdebugTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        protdebugTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 5))
        protdebugTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 95))
        protdebugTLP.Dock = DockStyle.Fill
        protdebugform.Controls.Add(protdebugTLP)

        ProtDiagprintbox.Location = New Point(1, 1)
        protdebugTLP.Controls.Add(ProtDiagprintbox, 0, 1)
        ProtDiagprintbox.Dock = DockStyle.Fill
        ProtDiagprintbox.Multiline = True
        ' Courier New is fixed-width, so the columns of logged protocol lines stay aligned.
        ProtDiagprintbox.Font = MyFont("Courier New", 10, FontStyle.Regular)
        ProtDiagprintbox.ScrollBars = ScrollBars.Both
        ProtDiagprintbox.BringToFront()
        ProtDiagprintbox.AppendText("Protokolle:" & vbCrLf)

        protdebugButtonsTLP.ColumnCount = 2
        protdebugButtonsTLP.RowCount = 1
        protdebugButtonsTLP.Margin = New Padding(0)
        protdebugButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        protdebugButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        protdebugButtonsTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        protdebugButtonsTLP.Dock = DockStyle.Fill
        protdebugTLP.Controls.Add(protdebugButtonsTLP)

        btn_hide.Dock = DockStyle.Right
        btn_hide.Size = New Size(32, 16)
        btn_hide.Text = " X "
        btn_hide.Margin = New Padding(0)
        protdebugButtonsTLP.Controls.Add(btn_hide, 1, 0)
        AddHandler btn_hide.Click, New System.EventHandler(AddressOf btn_hide_Click)

        btn_stop.Dock = DockStyle.Fill
        btn_stop.Text = "Stop"
        btn_stop.Margin = New Padding(0)
        protdebugButtonsTLP.Controls.Add(btn_stop, 0, 0)
        AddHandler btn_stop.Click, New System.EventHandler(AddressOf btn_stop_Click)

        ' Clears the protocol dump in the temp folder at each start, so it only holds this
        ' session's data. File.Delete does not throw when the file is absent. This runs outside
        ' the main Try, so other IO errors leave the handler.
        IO.File.Delete(IO.Path.GetTempPath() & "protdebug.txt")

        mapform.Size = New Size(640, 480)
        mapform.MaximizeBox = False
        mapform.MinimizeBox = False
        mapform.Text = "Map"
        mapform.Visible = False
        mapform.BackColor = Color.White
        mapform.FormBorderStyle = FormBorderStyle.FixedSingle
        mapform.ShowInTaskbar = False
        mapform.ControlBox = False

        mapTLP.ColumnCount = 1
        mapTLP.RowCount = 2
        mapTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        mapTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 5))
        mapTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 95))
        mapTLP.Dock = DockStyle.Fill
        mapform.Controls.Add(mapTLP)

        mapButtonsTLP.ColumnCount = 2
        mapButtonsTLP.RowCount = 1
        mapButtonsTLP.Margin = New Padding(0)
        mapButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        mapButtonsTLP.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
        mapButtonsTLP.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        mapButtonsTLP.Dock = DockStyle.Fill
        mapTLP.Controls.Add(mapButtonsTLP)

        mapPicturebox.Location = New Point(1, 1)
        mapPicturebox.Dock = DockStyle.Fill
        mapTLP.Controls.Add(mapPicturebox, 0, 1)
        ' Any error loading the map image is swallowed, leaving the map window with an empty
        ' picture box.
        Try
            mapPicturebox.Image = Image.FromFile("C:\Users\exampleuser\Pictures\Map.jpg")
        Catch ex As Exception
        End Try
        mapPicturebox.BringToFront()

        map_btn_hide.Dock = DockStyle.Right
        map_btn_hide.Size = New Size(32, 16)
        map_btn_hide.Text = " X "
        map_btn_hide.Margin = New Padding(0)
        mapButtonsTLP.Controls.Add(map_btn_hide, 1, 0)
        AddHandler map_btn_hide.Click, New System.EventHandler(AddressOf map_btn_hide_Click)

        map_btn_save.Dock = DockStyle.Fill
        map_btn_save.Text = "Save"
        map_btn_save.Margin = New Padding(0)
        mapButtonsTLP.Controls.Add(map_btn_save, 0, 0)
        AddHandler map_btn_save.Click, New System.EventHandler(AddressOf map_btn_save_Click)

        ' Process.ToString has the form "System.Diagnostics.Process (name)", so the suffix test
        ' matches processes whose name ends in GaltaLio. The scan stops once two are counted.
        Dim con As Int16 = 0
        For Each prozess As Process In Process.GetProcesses
            Try
                If prozess.ToString.EndsWith("GaltaLio)") Then con = con + 1
            Catch ex As InvalidOperationException ' a process that ended while listed has no name
            End Try
            If con > 1 Then Exit For
        Next
        If con > 1 Then con = 0
        con = 0

        ' Registry.GetValue returns Nothing when the key or value does not exist, which leads to
        ' the c:\ default. The path is written back further down, so the value exists on the next
        ' start.
        akt_ofd_pfad = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Nothing)
        If akt_ofd_pfad Is Nothing Then akt_ofd_pfad = "c:\"

        DMXSender = New ListView
        IPList = New StringList

        ' This walks into the PropertyGrid's internal child controls by position (child 2, then
        ' its child 0) to widen that control to 22 pixels. It depends on that internal order. It
        ' runs before the Try, so a failure here is not caught by the handlers at the end.
        ' Mono's PropertyGrid has no such child; there vbar keeps its own scroll bar.
        If Environment.OSVersion.ToString.StartsWith("Microsoft") Then
            Dim evh As Control = PropertyGrid1.Controls(2)
            Dim d As Control = evh.Controls(0)
            vbar = d
        End If
        vbar.Width = 22

        Dim applicationArgs As ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        ' Only an exact, case-sensitive "Update_false" argument hides Button_set and Label4. Other
        ' arguments are ignored here.
        For Args As Int16 = 0 To applicationArgs.Count - 1
            Dim Arg As String = applicationArgs(Args)
            If Arg.Equals("Update_false") Then
                Button_set.Visible = False
                Label4.Visible = False
            End If
        Next

        Dim osvn As String = String.Empty
        ' WMI is Windows only; elsewhere the OS line comes from Environment.OSVersion.
        If Environment.OSVersion.ToString.StartsWith("Microsoft") Then
            Dim osv As New ManagementObjectSearcher("SELECT Caption, Version FROM Win32_OperatingSystem")
            Dim osvc As ManagementObjectCollection = osv.Get()

            ' Each result row overwrites osvn, so the string keeps the last row's caption and
            ' version.
            For Each mo As ManagementObject In osvc
                osvn = mo.GetPropertyValue("Caption").ToString & ", Version " & mo.GetPropertyValue("Version").ToString
            Next
        Else
            osvn = Environment.OSVersion.ToString
        End If

        Try
            ' Writes a framed header to the debug log: tool name, build, start time, user and
            ' machine, OS, and bitness.
            Helper.CCoreHelper.DebugPrint("")
            Helper.CCoreHelper.DebugPrint("")
            Helper.CCoreHelper.DebugPrint("---------------------------------------------------------------------------------")
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Debugging_DALDAREL_Konfigurationstool)
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Programmversion & BUILD)
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Programmstart_am & Now.ToString)
            Helper.CCoreHelper.DebugPrint("User   : " & Environment.UserDomainName & "\" & Environment.UserName & " ( " & Environment.MachineName & " )")
            Helper.CCoreHelper.DebugPrint("OS     : " & osvn)
            ' IntPtr.Size is 8 only in a 64-bit process, so this reports the process bitness, not
            ' the OS bitness.
            If IntPtr.Size = 8 Then
                Helper.CCoreHelper.DebugPrint("64bit  : " & My.Resources.Strings.Str_Ja)
            Else
                Helper.CCoreHelper.DebugPrint("64bit  : " & My.Resources.Strings.Str_Nein)
            End If
            Helper.CCoreHelper.DebugPrint("---------------------------------------------------------------------------------")
            ' The language menu item always offers the other language: with an en-US UI it reads
            ' "Deutsch", otherwise "English". The saved language setting may change this further
            ' down.
            If System.Globalization.CultureInfo.CurrentUICulture.ToString = "en-US" Then
                SpracheToolStripMenuItem.Text = "Deutsch"
            Else
                SpracheToolStripMenuItem.Text = "English"
            End If


            initialtime = DateTime.Now
            Try
                ' If the localized strings cannot be loaded, the whole startup is abandoned. The
                ' recurring exit pattern logs the exception, restores the window state, triggers
                ' the Messages menu item so the log is visible, and returns.
                Helper.CCoreHelper.Refresh_Strings()
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x101F5:Refresh_Strings " & ex.ToString)
                WindowState = FormWindowState.Normal
                MessagesToolStripMenuItem.PerformClick()
                Exit Sub
            End Try

            ' The device filter selects its first entry and the location filter gets an "all
            ' locations" entry, which becomes selected. The two event flags are set only after
            ' these initial selections.
            Dev_Choice.SelectedItem = Dev_Choice.Items(0)
            CB_Dev_Ort.Items.Add(My.Resources.Strings.Str_alle_Orte)
            CB_Dev_Ort.SelectedItem = CB_Dev_Ort.Items(0)
            choiceevent = True
            ortevent = True
            Dim CoreIPfound As Boolean = False
            ' Address source precedence: any /IP: argument wins, otherwise a non-empty StrIP
            ' registry value, otherwise adapter detection.
            If applicationArgs.Count > 0 Then
                Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Kommandozeilenparameter)
                ' The loop leaves at the first /IP: argument, which decides that addresses come
                ' from the command line.
                For Args As Int16 = 0 To applicationArgs.Count - 1
                    If (applicationArgs(Args)).StartsWith("/IP:") Then
                        CoreIPfound = True
                        Exit For
                    End If
                Next
            End If
            Dim HasStrIPinReg As Boolean = False

            ' A missing value and an empty string both count as "no stored addresses".
            If Not String.IsNullOrEmpty(CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", Nothing))) Then
                HasStrIPinReg = True
            End If

            If CoreIPfound Then
                Dim IPfromArgcounter As Int16 = 0
                Dim SubfromArgcounter As Int16 = 0
                For Args As Int16 = 0 To applicationArgs.Count - 1
                    Dim Arg As String = applicationArgs(Args)
                    Helper.CCoreHelper.DebugPrint(Arg)
                    If Arg.StartsWith("/IP:") Then
                        Try
                            ipsfromargs(IPfromArgcounter) = IPAddress.Parse(Arg.Split(":"c)(1))
                            Helper.CCoreHelper.DebugPrint("Found IP in args: " & ipsfromargs(IPfromArgcounter).ToString)
                            IPfromArgcounter += 1
                        Catch ex As Exception
                            Helper.CCoreHelper.DebugPrint("Exception 0x101F2:Parsing IPs from Args " & ex.ToString)
                            WindowState = FormWindowState.Normal
                            MessagesToolStripMenuItem.PerformClick()
                            Exit Sub
                        End Try
                    End If
                Next

                ' Trims the preallocated array to the exact count. With two /IP: arguments, Arr(1)
                ' holds elements 0 and 1.
                Dim Arr(IPfromArgcounter - 1) As IPAddress
                For a As Int16 = 0 To IPfromArgcounter - 1
                    Arr(a) = ipsfromargs(a)
                Next
                ipsfromargs = Arr

            ElseIf HasStrIPinReg Then
                Dim IPfromRegcounter As Int16 = 0
                Dim SubfromRegcounter As Int16 = 0
                Dim ResultIP As String
                Dim ResultSub As String
                ResultIP = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrIP", Nothing)
                If ResultIP.EndsWith(",") Then
                    ResultIP = ResultIP.Substring(0, ResultIP.Length - 1)
                End If
                ' StrSubn is read without a Nothing check. If it is missing, EndsWith throws a
                ' NullReferenceException, which the outer handler catches.
                ResultSub = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "StrSubn", Nothing)
                If ResultSub.EndsWith(",") Then
                    ResultSub = ResultSub.Substring(0, ResultSub.Length - 1)
                End If
                Dim IPs() As String = ResultIP.Split(","c)
                Dim Subs() As String = ResultSub.Split(","c)
                ' IP and subnet lists are paired by position, so their counts must match. On a
                ' mismatch both are cleared and the loop below is skipped, which leaves zero
                ' entries.
                If Not IPs.Length.Equals(Subs.Length) Then
                    Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Registry_error_Number_of_Entries_for_IP_and_Subnet_dont_match)
                    ResultIP = Nothing
                    ResultSub = Nothing
                End If
                If ResultIP IsNot Nothing Then
                    If Not ResultIP.Equals(String.Empty) Then
                        ' Entry i of the IP list is paired with entry i of the subnet list. One
                        ' unparsable entry in either list aborts the startup.
                        For counter As Int16 = 0 To ResultIP.Split(","c).Length - 1

                            Dim ip As String = ResultIP.Split(","c)(counter)
                            Dim sub_ As String = ResultSub.Split(","c)(counter)
                            Try
                                ipsfromreg(IPfromRegcounter) = IPAddress.Parse(ip)
                            Catch ex As Exception
                                ResultIP = Nothing
                                ResultSub = Nothing
                                Helper.CCoreHelper.DebugPrint("Exception 0x101F3:Parsing IPs from Regs " & ex.ToString)
                                WindowState = FormWindowState.Normal
                                MessagesToolStripMenuItem.PerformClick()
                                Exit Sub
                            End Try
                            Try
                                subsfromreg(IPfromRegcounter) = IPAddress.Parse(sub_)
                            Catch ex As Exception
                                ResultIP = Nothing
                                ResultSub = Nothing
                                Helper.CCoreHelper.DebugPrint("Exception 0x101F4:Parsing Subs from Regs " & ex.ToString)
                                WindowState = FormWindowState.Normal
                                MessagesToolStripMenuItem.PerformClick()
                                Exit Sub
                            End Try
                            Helper.CCoreHelper.DebugPrint("Found IP in Registry: " & ipsfromreg(IPfromRegcounter).ToString)
                            IPfromRegcounter += 1
                        Next
                    End If
                End If

                ' Trims both arrays to the parsed count. With zero entries, the upper bound of -1
                ' gives empty arrays, and the Length check below then skips AllIP.
                Dim ArrIP(IPfromRegcounter - 1) As IPAddress
                Dim ArrSub(IPfromRegcounter - 1) As IPAddress
                For a As Int16 = 0 To IPfromRegcounter - 1
                    ArrIP(a) = ipsfromreg(a)
                    ArrSub(a) = subsfromreg(a)
                Next
                ipsfromreg = ArrIP
                subsfromreg = ArrSub
                If ipsfromreg.Length > 0 Then
                    Try
                        ' AllIP turns the parallel IP and subnet arrays into address records with
                        ' the fields ipaddr, subnetaddr, macaddr, nicno and bcastaddr, as used
                        ' below.
                        alleaddr = New AllIP(ipsfromreg, subsfromreg).Adressen
                    Catch ex As Exception
                        Helper.CCoreHelper.DebugPrint("Exception 0x101F7:AllIP from Reg " & ex.ToString)
                        WindowState = FormWindowState.Normal
                        MessagesToolStripMenuItem.PerformClick()
                        Exit Sub
                    End Try
                End If
            Else
                ' state is assigned only on the Windows branch. Elsewhere AllIP receives the
                ' structure's default value.
                Dim state As PrepareNetwork.Adapterstate
                If Environment.OSVersion.ToString.StartsWith("Microsoft") Then
                    ' XAUTHORITY is an X11 variable. If it is present while the OS string says
                    ' Windows, the program marks itself as running under Wine, and the poll then
                    ' goes to the limited broadcast address instead of each adapter's broadcast.
                    For Each i As System.Collections.DictionaryEntry In Environment.GetEnvironmentVariables()
                        If i.Key.ToString.Equals("XAUTHORITY") Then
                            Helper.CCoreHelper.DebugPrint("Wine detected")
                            wine = True
                        End If
                    Next
                    Try
                        state = Helper.CCoreHelper.Startpic(Programmeinstellungen.IPHinweis2, wine)
                    Catch ex As Exception
                        Helper.CCoreHelper.DebugPrint("Exception 0x101F6:Startpic " & ex.ToString)
                        WindowState = FormWindowState.Normal
                        MessagesToolStripMenuItem.PerformClick()
                        Exit Sub
                    End Try
                End If
                Try
                    alleaddr = New AllIP(state).Adressen
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101F8:AllIP NOT from Reg " & ex.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    Exit Sub
                End Try
                ' With IPHinweis2 set, an empty str_ip, or an error while reading it, replaces
                ' alleaddr with one loopback record. Every later per-address loop then runs
                ' exactly once.
                If Programmeinstellungen.IPHinweis2 Then
                    Try
                        If state.str_ip.Equals(String.Empty) Then
                            ReDim alleaddr(0)
                            alleaddr(0).ipaddr = "127.0.0.1"
                            alleaddr(0).subnetaddr = "255.0.0.0"
                            alleaddr(0).macaddr = "FF:FF:FF:FF:FF:FF"
                            alleaddr(0).nicno = 1
                            alleaddr(0).bcastaddr = "255.255.255.255"
                        End If
                    Catch ex As Exception
                        ReDim alleaddr(0)
                        alleaddr(0).ipaddr = "127.0.0.1"
                        alleaddr(0).subnetaddr = "255.0.0.0"
                        alleaddr(0).macaddr = "FF:FF:FF:FF:FF:FF"
                        alleaddr(0).nicno = 1
                        alleaddr(0).bcastaddr = "255.255.255.255"
                    End Try
                End If
            End If


            ' tmpipaddr has 21 slots (0 to 20). A 22nd address raises IndexOutOfRangeException,
            ' which the outer handler catches. ArrIPS receives a trimmed copy.
            Dim tmpipaddr(20) As String
            Dim counter__ As Int16 = 0
            For i As Int16 = 0 To alleaddr.Length - 1
                tmpipaddr(i) = alleaddr(i).ipaddr
                counter__ += 1
            Next

            Dim ArrIPS(counter__ - 1) As String
            For a As Int16 = 0 To counter__ - 1
                ArrIPS(a) = tmpipaddr(a)
            Next

            ' Removes a CCoreIP.exe left in the startup folder, if one exists.
            If IO.File.Exists(Application.StartupPath & "\CCoreIP.exe") Then
                IO.File.Delete(Application.StartupPath & "\CCoreIP.exe")
            End If

            ' Creates one lock object per address, so UDPReadLock must have at least
            ' alleaddr.Length slots.
            For i As Int16 = 0 To alleaddr.Length - 1
                UDPReadLock(i) = New Object()
            Next

            ' This state is the form-level member. The Adapterstate local from the detection
            ' branch went out of scope with that block.
            state = New UdpState()
            DiagFIFO = New StringBuffer

            ' A missing help file is only logged. Startup continues.
            If IO.File.Exists(Application.StartupPath & My.Resources.Strings.Str_DALDARELTool_chm) = False Then
                Helper.CCoreHelper.DebugPrint("=== GaltaLio_xxx.chm not in the start directory of application === ")
            End If
            Try
                ' Up to eight labels show the first eight addresses in order. With three
                ' addresses, Label1, Label13 and Label2 are filled, alleaddr(3) throws, and the
                ' remaining labels keep their old text.
                Label1.Text = alleaddr(0).ipaddr
                Label13.Text = alleaddr(1).ipaddr
                Label2.Text = alleaddr(2).ipaddr
                Label14.Text = alleaddr(3).ipaddr
                Label3.Text = alleaddr(4).ipaddr
                Label15.Text = alleaddr(5).ipaddr
                Label5.Text = alleaddr(6).ipaddr
                Label16.Text = alleaddr(7).ipaddr
            Catch ex As IndexOutOfRangeException
                Helper.CCoreHelper.DebugPrint("IP-Label zugewiesen")
            End Try
            Label1.ForeColor = Color.Black
            Label13.ForeColor = Color.Black
            Label2.ForeColor = Color.Black
            Label14.ForeColor = Color.Black
            Label3.ForeColor = Color.Black
            Label15.ForeColor = Color.Black
            Label5.ForeColor = Color.Black
            Label16.ForeColor = Color.Black


            ' Sizes the controls before the status panel is started and then initialised.
            Resize_Controls()
            Start_Statepanel()
            Init_Statepanel(True)

            Me.Cursor = System.Windows.Forms.Cursors.Default
            PropertyGrid1.Enabled = True
            OpenFileDialog1.Reset()
            OpenFileDialog1.InitialDirectory = akt_ofd_pfad
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", akt_ofd_pfad)
            OpenFileDialog1.Title = My.Resources.Strings.Name_OpenFileDialog
            OpenFileDialog1.Filter = _
            "Text Files (*.txt)|*.txt|All files (*.*)|*.*|Artistic License Firmware Files (*.alf)|*.alf|INI Files (*.ini)|*.ini|Binary Files (*.bin)|*.bin|Hex Files (*.hex)|*.hex"
            ' FilterIndex is 1-based, so 2 preselects "All files (*.*)".
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.RestoreDirectory = True
            wait.Interval = 10
            Picture1.Visible = False
            firm_ack = 2

            Dim ttip As ToolTip = New ToolTip()
            ttip.ShowAlways = True
            ' Hovering over the progress bar shows the build string.
            ttip.SetToolTip(Me.ProgressBar1, BUILD)

            PropertyGrid1.Height = 641
            ' The saved language setting takes precedence over the current UI culture. When they
            ' differ, the code switches the culture, re-applies texts to all controls via tci,
            ' reloads the strings and repaints, and the menu item again offers the other language.
            If Programmeinstellungen.Language = Lang_enum.deutsch And Not String.Equals(System.Globalization.CultureInfo.CurrentUICulture.Name, "de-DE") Then
                Helper.CCoreHelper.Switch_to("de-DE")
                SpracheToolStripMenuItem.Text = "English"
                Helper.CCoreHelper.tci(Me.Controls)
                Helper.CCoreHelper.Refresh_Strings()
                Refresh()
            ElseIf Programmeinstellungen.Language = Lang_enum.english And Not String.Equals(System.Globalization.CultureInfo.CurrentUICulture.Name, "en-US") Then
                Helper.CCoreHelper.Switch_to("en-US")
                SpracheToolStripMenuItem.Text = "Deutsch"
                Helper.CCoreHelper.tci(Me.Controls)
                Helper.CCoreHelper.Refresh_Strings()
                Refresh()
            End If

            Helper.CCoreHelper.keys_()


            ' With OwnerDrawText, TreeView1_DrawNode paints each node's label, while lines, icons
            ' and expanders stay default.
            TreeView1.DrawMode = TreeViewDrawMode.OwnerDrawText
            AddHandler TreeView1.DrawNode, AddressOf TreeView1_DrawNode

            Refresh()
            Helper.CCoreHelper.DebugPrint("Starte Listening")
            ' The listener starts before any poll is sent, so replies to the broadcasts can be
            ' received.
            StartListening()
            Helper.CCoreHelper.DebugPrint("Starte Broadcastpolling")
            ' For each local address: open a broadcast-enabled socket, bind it to that address on
            ' port 6454, send one poll, close it. A failure at any step aborts the rest of the
            ' startup.
            For i As Int16 = 0 To alleaddr.Length - 1
                Try
                    Helper.CCoreHelper.DebugPrint("  Socket for " & alleaddr(i).ipaddr)
                    SendSocket = New UdpClient() With {.EnableBroadcast = True}
                Catch ex As SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x101C3: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    Exit Sub
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101C4: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    Exit Sub
                End Try
                ' ReuseAddress must be set before Bind to have any effect. It lets this bind share
                ' the address and port with another socket already bound there.
                SendSocket.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                ' The address string passes through prepare_to_parse before IPAddress.Parse. The
                ' fixed source port 6454 makes the poll leave from that port on the chosen
                ' interface.
                Dim boundipand6454 As IPEndPoint = New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(i).ipaddr)), 6454)
                Try
                    SendSocket.Client.Bind(boundipand6454)
                Catch ex As SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x101C5: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    SendSocket.Close()
                    Exit Sub
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101C6: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    SendSocket.Close()
                    Exit Sub
                End Try
                Try
                    If wine Then
                        SendSocket.Send(Pollbytes(False, IPAddress.None), 14, New IPEndPoint(IPAddress.Broadcast, 6454))
                    Else
                        SendSocket.Send(Pollbytes(False, IPAddress.None), 14, New IPEndPoint(IPAddress.Parse(CCoreHelper.prepare_to_parse(alleaddr(i).bcastaddr)), 6454))
                    End If
                Catch ex As SocketException
                    Helper.CCoreHelper.DebugPrint("SocketException 0x101C1: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    SendSocket.Close()
                    Exit Sub
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x101C2: " & ex.ToString)
                    Helper.CCoreHelper.DebugPrint(ex.Message.ToString)
                    WindowState = FormWindowState.Normal
                    MessagesToolStripMenuItem.PerformClick()
                    SendSocket.Close()
                    Exit Sub
                End Try

                ' The socket serves only this single poll and is closed right after sending.
                SendSocket.Close()
                WindowState = FormWindowState.Normal
                ' Centres on the primary screen: a 1920x1080 screen with an 800x600 form gives
                ' Location (560, 240).
                Location = New System.Drawing.Point(CInt(Screen.PrimaryScreen.Bounds.Width / 2 - Width / 2), CInt(Screen.PrimaryScreen.Bounds.Height / 2 - Height / 2))

                ' Spins with DoEvents until MyMilliSecTimer exceeds the start value by more than
                ' 10, so pending window messages are handled between adapters.
                Dim loadedtime As Long = Helper.CCoreHelper.MyMilliSecTimer()
                Do
                    Application.DoEvents()
                Loop Until CCoreHelper.MyMilliSecTimer() > loadedtime + 10
            Next
            ' After all broadcasts, the Button_new action runs, then the unicast poll timer
            ' starts.
            Button_new.PerformClick()
            Helper.CCoreHelper.DebugPrint("Starte Timer für Unicastpolling")
            StandardPollTimer.Enabled = True

            ' The button caption reflects the Autopoll setting: with autopoll on it offers "Poll
            ' off", otherwise "Single Poll".
            If Programmeinstellungen.Autopoll Then
                Button_Polloff.Text = "Poll off"
            Else
                Button_Polloff.Text = "Single Poll"
            End If

            ' If AccessRights returns False, the user sees a message box. Startup still continues.
            If Not Helper.CCoreHelper.AccessRights() Then
                MsgBox(My.Resources.Strings.Str_Zugriff_auf_Dateisystem_nicht_moeglich_Administrator_Account_verwendet)
            End If

            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Mainform_Load_ohne_Catch_beendet)
            WindowState = FormWindowState.Normal
            ' The form becomes visible only here. The saved settings then decide between maximized
            ' and normal and between borderless and sizable.
            Me.Visible = True
            If Programmeinstellungen.StartMaximized Then
                WindowState = FormWindowState.Maximized
            Else
                WindowState = FormWindowState.Normal
            End If
            If Programmeinstellungen.Start_as_Toolwindow Then
                FormBorderStyle = FormBorderStyle.None
            Else
                FormBorderStyle = FormBorderStyle.Sizable
            End If
            ' A borderless tool window has no title bar to close it, so an OK button is added in
            ' code, sized and styled like Button_new. It sits near the bottom-right: on a normal
            ' 800x600 form, Top = 510 and Left = 710; when maximized the offsets are 100 and 150.
            If Programmeinstellungen.Start_as_Toolwindow Then

                Btn_OK.Size = Button_new.Size
                If WindowState = FormWindowState.Maximized Then
                    Btn_OK.Top = Height - 100
                    Btn_OK.Left = Width - 150
                Else
                    Btn_OK.Top = Height - 90
                    Btn_OK.Left = Width - 90
                End If
                Btn_OK.Text = "OK"
                Btn_OK.Font = Button_new.Font
                Btn_OK.UseVisualStyleBackColor = True
                Me.Controls.Add(Btn_OK)
                Btn_OK.BringToFront()
                AddHandler Btn_OK.Click, New System.EventHandler(AddressOf Btn_OK_Click)
            End If

        Catch ex As NullReferenceException
            ' Exceptions that escape the main Try each run the same sequence. Only the logged type
            ' and code differ. The steps are: log the error, show a pink notice, briefly raise the
            ' form, delete the XML file, show a green restart notice, and return.
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung & ex.ToString)
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei, 1000, Color.LightPink)
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x10118: " & ex.ToString)
            ' Setting TopMost and then clearing it brings the form to the front once without
            ' keeping it always on top.
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            ' The relative file name resolves against the current working directory, not the
            ' startup folder. Errors while deleting it are ignored.
            If IO.File.Exists("DALDAREL_GaltaLio.xml") Then
                Try
                    IO.File.Delete("DALDAREL_GaltaLio.xml")
                Catch ex2 As IOException

                Catch ex2 As Exception

                End Try
            End If
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Programm_reinitialisiert_Neustart_erforderlich, 1000, Color.LightGreen)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            Exit Sub
        Catch ex As SocketException
            ' Socket errors not handled inside the poll loop arrive here, for example from an
            ' address that cannot be parsed.
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung & ex.ToString)
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei, 1000, Color.LightPink)
            Helper.CCoreHelper.DebugPrint("SocketException 0x10119: " & ex.ToString)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            If IO.File.Exists("DALDAREL_GaltaLio.xml") Then
                Try
                    IO.File.Delete("DALDAREL_GaltaLio.xml")
                Catch ex2 As IOException

                Catch ex2 As Exception

                End Try
            End If
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Programm_reinitialisiert_Neustart_erforderlich, 1000, Color.LightGreen)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            Exit Sub
        Catch ex As IndexOutOfRangeException
            ' Index errors arrive here, such as a 22nd address overflowing tmpipaddr or
            ' UDPReadLock being too short.
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung & ex.ToString)
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei, 1000, Color.LightPink)
            Helper.CCoreHelper.DebugPrint("IndexOutOfRangeException 0x101DC: " & ex.ToString)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            If IO.File.Exists("DALDAREL_GaltaLio.xml") Then
                Try
                    IO.File.Delete("DALDAREL_GaltaLio.xml")
                Catch ex2 As IOException

                Catch ex2 As Exception

                End Try
            End If
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Programm_reinitialisiert_Neustart_erforderlich, 1000, Color.LightGreen)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            Exit Sub
        Catch ex As Exception
            ' VB takes the first matching Catch, so this general handler sits last and receives
            ' only exceptions the specific handlers above did not match.
            Helper.CCoreHelper.DebugPrint(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung & ex.ToString)
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei, 1000, Color.LightPink)
            Helper.CCoreHelper.DebugPrint("Exception 0x1011A: " & ex.ToString)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            If IO.File.Exists("DALDAREL_GaltaLio.xml") Then
                Try
                    IO.File.Delete("DALDAREL_GaltaLio.xml")
                Catch ex2 As IOException

                Catch ex2 As Exception

                End Try
            End If
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Programm_reinitialisiert_Neustart_erforderlich, 1000, Color.LightGreen)
            TopMost = True
            Me.UpdateZOrder()
            TopMost = False
            Exit Sub
        End Try
    End Sub

End Class
