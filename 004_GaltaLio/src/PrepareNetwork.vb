' Builds and runs a grid of the machine's network adapters. Each row shows an adapter's GUID,
' name, IPv4 addresses and subnet masks, plus two check boxes that add or remove addresses
' beginning with "2." or "10.". The constructor creates the columns, reads adapters through
' AllAdapters on its NetworkInterface path, and adds one row per adapter via WriteDatagridview2.
' It then looks up the adapter name from the AdapterNrUsed registry value, which AktRow writes.
' Every row's Tag holds an Adapterstate that the cell handlers rebuild after each check-box
' change, and SetIP later applies one Adapterstate through WMI, reporting per-call errors in Info1
' to Info3.
Imports System.Net.NetworkInformation
Imports System.Net.Dns
Imports System.Management
Imports Microsoft.Win32
Imports GaltaLio.Helper.CCoreHelper


''' <summary>
''' Owns the MyGrid it creates and adds to the host form's Controls; Dispose releases that grid.
''' </summary>
Public Class PrepareNetwork
    Implements IDisposable
    Private art2flag As Boolean = False
    Private art10flag As Boolean = False
    Private prevIP As String = String.Empty
    Private prevSubn As String = String.Empty
    ''' <summary>
    ''' Both valDNS and valGW are overwritten by AllAdapters for each adapter it reads, so DNS and
    ''' GW report the last adapter processed, not the selected row. On the NetworkInterface path
    ''' they change only for adapters with at least one DNS server or gateway, so an adapter without
    ''' one leaves the previous value in place.
    ''' </summary>
    Private valDNS As String = String.Empty
    Private valGW As String = String.Empty
    Public WithEvents ofd_centering As New Timer()
    ''' <summary>
    ''' Set True by the value-changed handler and by UpdateRow2 whenever the affected row is not
    ''' read-only; nothing in this class resets it, so callers clear it through Changed.
    ''' </summary>
    Private valChanged As Boolean = False
    Private valEnabled As Boolean = True
    ''' <summary>
    ''' Declared WithEvents so dgv_MouseDoubleClick can use Handles; every other grid event is wired
    ''' with AddHandler in the constructor.
    ''' </summary>
    Public WithEvents dgv As MyGrid
    ''' <summary>
    ''' Column order fixes the cell indexes used throughout: 0 GUID, 1 connection or adapter name, 2
    ''' space-separated IPv4 addresses, 3 the matching masks, 4 the "2." flag, 5 the "10." flag.
    ''' </summary>
    Dim cbcAdapterNr As New DataGridViewTextBoxColumn()
    Dim cbcAdapter As New DataGridViewTextBoxColumn()
    Dim cbcIPs As New DataGridViewTextBoxColumn()
    Dim cbcSubnets As New DataGridViewTextBoxColumn()
    Dim cbcIP2checked As New DataGridViewCheckBoxColumn()
    Dim cbcIP10checked As New DataGridViewCheckBoxColumn()
    ''' <summary>
    ''' Status texts for SetIP, which first sets Info1 to "wait..." and then replaces all three with
    ''' per-call error texts; a cell click clears them again.
    ''' </summary>
    Private strInfo1 As String = String.Empty
    Private strInfo2 As String = String.Empty
    Private strInfo3 As String = String.Empty
    ''' <summary>
    ''' Fallback for AdapterName when no row is current; the constructor fills it from the stored
    ''' GUID, with "Loopback" and "Error" as special results.
    ''' </summary>
    Private valAdapterName As String = String.Empty
    ''' <summary>
    ''' When set, the constructor makes both check-box columns read-only, so the user cannot toggle
    ''' the prefix flags.
    ''' </summary>
    Private wine As Boolean = False
    Private valSize As Size
    Private hostform As Form
    ''' <summary>
    ''' Last key pressed in the grid, exposed through GridKeyDown; Keys.None until the first key.
    ''' </summary>
    Private valGridKeyCode As Keys = Keys.None
    Public Const WMI As Boolean = True
    Public Const ALL_DEBUG_MSG As Boolean = True

    Private Keyenter As Keys = Keys.Enter
    Private Keyescape As Keys = Keys.Escape
    Private _RootKey As RegistryKey = Registry.CurrentUser

    Public ReadOnly Property AdapterNo() As String
        Get
            ' Cell 0 of the row holding the current cell; with no current cell the row index is -1
            ' and the lookup throws to the caller.
            Return dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString()).Cells(0).Value.ToString()
        End Get
    End Property
    ''' <summary>
    ''' The getter trims the selected row's name cell, and any failure, such as no current row,
    ''' returns the stored fallback instead. The setter changes only that fallback, never the grid.
    ''' </summary>
    Public Property AdapterName() As String
        Get
            Try
                Return dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString()).Cells(1).Value.TrimEnd()
            Catch ex As Exception
                Return valAdapterName
            End Try
        End Get
        Set(value As String)
            valAdapterName = value
        End Set
    End Property
    Public ReadOnly Property GW As String
        Get
            Return valGW
        End Get
    End Property
    Public ReadOnly Property DNS As String
        Get
            Return valDNS
        End Get
    End Property
    ''' <summary>
    ''' Unlike AdapterName, neither this nor Subn has a fallback: with no current row the exception
    ''' reaches the caller.
    ''' </summary>
    Public ReadOnly Property IPs As String
        Get
            Return dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString()).Cells(2).Value.TrimEnd()
        End Get
    End Property
    Public ReadOnly Property Subn As String
        Get
            Return dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString()).Cells(3).Value.TrimEnd()
        End Get
    End Property
    Public ReadOnly Property Info1 As String
        Get
            Return strInfo1
        End Get
    End Property
    Public ReadOnly Property Info2 As String
        Get
            Return strInfo2
        End Get
    End Property
    Public ReadOnly Property Info3 As String
        Get
            Return strInfo3
        End Get
    End Property
    Public Property Changed() As Boolean
        Get
            Return valChanged
        End Get
        Set(value As Boolean)
            valChanged = value
        End Set
    End Property
    ''' <summary>
    ''' The setter also greys or restores the grid. The Escape, Enter and double-click handlers all
    ''' disable through this property, and nothing in this class enables it again.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return valEnabled
        End Get
        Set(value As Boolean)
            valEnabled = value
            If valEnabled = False Then
                dgv.Enabled = False
                dgv.ForeColor = Color.Gray
                dgv.BackColor = Color.DarkGray
            Else
                dgv.Enabled = True
                dgv.ForeColor = Color.Black
                dgv.BackColor = Color.White
            End If
        End Set
    End Property
    ''' <summary>
    ''' Besides returning the selected row, this stores the row's GUID in the AdapterNrUsed registry
    ''' value, which the constructor reads to choose the adapter name. Returns Nothing if either
    ''' step throws, for example with no current row.
    ''' </summary>
    Public ReadOnly Property AktRow() As DataGridViewRow
        Get
            Try
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AdapterNrUsed", dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString()).Cells(0).Value.ToString())
                Return dgv.Rows.Item(dgv.CurrentCellAddress.Y.ToString())
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Public ReadOnly Property GridKeyDown() As Keys
        Get
            Return valGridKeyCode
        End Get
    End Property
    ''' <summary>
    ''' Resizing the grid raises SizeChanged, which recomputes the GUID column width.
    ''' </summary>
    Public Property Size() As Drawing.Size
        Get
            Return valSize
        End Get
        Set(value As Drawing.Size)
            valSize = value
            dgv.Width = valSize.Width
            dgv.Height = valSize.Height
        End Set
    End Property
    Public Sub SelectMe()
        dgv.Select()
    End Sub
    ''' <summary>
    ''' Adds a fixed read-only row with GUID "99", the value the constructor treats as Loopback when
    ''' it finds it in the registry. Being read-only, this row never sets Changed in the
    ''' value-changed handler or UpdateRow2. Its Tag has equal current and old addresses, so a
    ''' restore yields the same values.
    ''' </summary>
    Public Sub AddLoopback()
        Dim Row As New DataGridViewRow()
        Row.CreateCells(dgv)
        Row.ReadOnly = True
        Row.SetValues(New Object() {"99", "Loopback", "127.0.0.1", "255.0.0.0", False, False, False})
        Dim Artstate As New Adapterstate
        Artstate.cap = "Loopback"
        Artstate.GUID = "99"
        Artstate.str_ip = "127.0.0.1"
        Artstate.oldstr_ip = "127.0.0.1"
        Artstate.str_Subn = "255.0.0.0"
        Artstate.oldstr_Subn = "255.0.0.0"
        Artstate.MAC = "FF:FF:FF:FF:FF:FF"
        Row.Tag = Artstate
        dgv.Rows.Add(Row)
    End Sub
    ''' <summary>
    ''' The adapter-name lookup at the end reads the grid rows, so it must stay after
    ''' WriteDatagridview2 has filled them.
    ''' </summary>
    Public Sub New(myform As Form, Loc As Point, Siz As Size, _wine As Boolean)
        hostform = myform
        wine = _wine
        dgv = New MyGrid()
        dgv.Size = Siz
        dgv.BackgroundColor = SystemColors.Window
        dgv.Dock = DockStyle.Top
        cbcAdapterNr.Resizable = DataGridViewTriState.True
        cbcAdapter.Resizable = DataGridViewTriState.False
        cbcIPs.Resizable = DataGridViewTriState.False
        cbcSubnets.Resizable = DataGridViewTriState.False
        cbcIP2checked.Resizable = DataGridViewTriState.False
        cbcIP10checked.Resizable = DataGridViewTriState.False
        cbcAdapterNr.SortMode = DataGridViewColumnSortMode.Automatic
        cbcAdapterNr.ReadOnly = True
        cbcAdapter.ReadOnly = True
        cbcIPs.ReadOnly = True
        cbcSubnets.ReadOnly = True
        If wine Then
            cbcIP2checked.ReadOnly = True
            cbcIP10checked.ReadOnly = True
        End If

        cbcAdapterNr.HeaderText = "GUID"
        cbcAdapter.HeaderText = "Adapter"
        cbcIPs.HeaderText = "IPs"
        cbcSubnets.HeaderText = "Subnets"
        cbcIP2checked.HeaderText = "2."
        cbcIP10checked.HeaderText = "10."

        cbcAdapter.Width = 273
        cbcIPs.Width = 105
        cbcSubnets.Width = 105
        cbcIP2checked.Width = 32
        cbcIP10checked.Width = 56
        cbcIP10checked.DividerWidth() = 20

        ' The GUID column takes the width left over after the fixed columns. Example: a grid 700
        ' wide gives 700 - 273 - 105 - 105 - 32 - 56 = 129.
        cbcAdapterNr.Width = dgv.Size.Width - cbcAdapter.Width - cbcIPs.Width - cbcSubnets.Width - cbcIP2checked.Width - cbcIP10checked.Width

        dgv.Columns.Add(cbcAdapterNr)
        dgv.Columns.Add(cbcAdapter)
        dgv.Columns.Add(cbcIPs)
        dgv.Columns.Add(cbcSubnets)
        dgv.Columns.Add(cbcIP2checked)
        dgv.Columns.Add(cbcIP10checked)

        Dim Guid As String = String.Empty
        Dim mValue As Integer = 0

        With dgv
            ' The later FullRowSelect assignment in this block replaces this value.
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .MultiSelect = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .Location = Loc
            .AllowUserToAddRows = False
            .Name = "DataGridView1"
            .Size = Siz
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .RowHeadersVisible = False
            .ColumnHeadersVisible = True
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            .TabIndex = 24
            .ScrollBars = System.Windows.Forms.ScrollBars.Vertical

            'Create custom ContextMenuStrip to Datagridview
            Dim cms As New ContextMenuStrip()
            ' Its single item is handled by dgv_cms_ItemClicked, which copies the cell last
            ' pressed with the mouse.
            cms.Items.Add("Copy")
            .ContextMenuStrip = cms
        End With


        hostform.Controls.Add(dgv)

        AddHandler dgv.CellClick, AddressOf dgv_CellClick
        AddHandler dgv.CurrentCellDirtyStateChanged, AddressOf dgv_CurrentCellDirtyStateChanged
        AddHandler dgv.CellValueChanged, AddressOf dgv_CellValueChanged
        AddHandler dgv.MouseWheel, AddressOf dgv_MouseWheel
        AddHandler dgv.MouseEnter, AddressOf dgv_MouseEnter
        ' Subscribes through the menu assigned above, so ContextMenuStrip must be set before this
        ' line.
        AddHandler dgv.ContextMenuStrip.ItemClicked, AddressOf dgv_cms_ItemClicked
        AddHandler dgv.CellMouseDown, AddressOf dgv_CellMouseDown
        AddHandler dgv.SizeChanged, AddressOf dgv_SizeChanged
        AddHandler dgv.KeyDown, AddressOf dgv_KeyDown
        AddHandler dgv.CellEnterPress, AddressOf dgv_CellEnterPress

        ' Uses the NetworkInterface path of AllAdapters, not WMI, with per-adapter debug output.
        WriteDatagridview2(AllAdapters(False, True))

        ' Text "99" is the loopback GUID. Otherwise the first row whose GUID cell equals the
        ' stored text supplies the name, and no match leaves "Error".
        Dim aktadapternr As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AdapterNrUsed", Nothing)
        If Val(aktadapternr) = 99 Then
            valAdapterName = "Loopback"
            Return
        End If
        For Each row As DataGridViewRow In dgv.Rows
            If row.Cells(0).Value.Equals(aktadapternr) Then
                valAdapterName = row.Cells(1).Value
                Return
            End If
        Next
        valAdapterName = "Error"
    End Sub
    ''' <summary>
    ''' Linear search over the rows' Tag GUIDs, not the GUID cell; returns the first match or
    ''' Nothing. Every row must carry an Adapterstate Tag, as WriteDatagridview2 and AddLoopback
    ''' both set.
    ''' </summary>
    Public Function FindRowByGUID(guid As String) As DataGridViewRow
        Dim retrow As DataGridViewRow = Nothing
        For Each row As DataGridViewRow In dgv.Rows
            If CType(row.Tag, Adapterstate).GUID.Equals(guid) Then
                retrow = row
                Exit For
            End If
        Next
        Return retrow
    End Function

    ''' <summary>
    ''' Collects one Adapterstate per usable adapter, from WMI when useWmi is set and from
    ''' NetworkInterface otherwise, into a 41-slot buffer. It then copies the filled slots into an
    ''' array of exact size, which is empty when nothing was found. Only the NetworkInterface path
    ''' uses alldeb. An exception stops collection and returns what was gathered so far, so a 42nd
    ''' adapter ends the list at 41.
    ''' </summary>
    Public Function AllAdapters(useWmi As Boolean, alldeb As Boolean) As Adapterstate()

        Dim Artstate(40) As Adapterstate
        Dim times As Short = 0
        If useWmi Then
            ' Selects adapters with a connection status and a MAC address, or with configuration
            ' error code 22. Each is then joined to its configuration record through the shared
            ' Index property.
            Dim Objekt As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter WHERE (NetConnectionStatus Is Not NULL And MACAddress Is Not NULL) or (ConfigManagerErrorCode = 22)")
            Dim mo As ManagementObjectCollection = Objekt.Get
            Dim Objekt3 As System.Management.ManagementObjectSearcher
            Dim mo3 As ManagementObjectCollection
            Try
                For Each adapter As ManagementObject In mo

                    Objekt3 = New System.Management.ManagementObjectSearcher("Select * from Win32_NetworkAdapterConfiguration Where Index = " & adapter.GetPropertyValue("Index").ToString)
                    mo3 = Objekt3.Get

                    For Each NIC As ManagementObject In mo3

                        Artstate(times).cap = CType(NIC.GetPropertyValue("Description"), String)
                        Dim str_ip As String = String.Empty
                        Dim str_Subn As String = String.Empty
                        Dim str_gw As String = String.Empty
                        Dim str_dns As String = String.Empty

                        ' IPAddress and IPSubnet are parallel arrays, so the mask at index k
                        ' belongs to the address at index k.
                        Dim ip() As String = CType(NIC.GetPropertyValue("IPAddress"), String())
                        Dim subnArr() As String = CType(NIC.GetPropertyValue("IPSubnet"), String())
                        Dim gwArr() As String = CType(NIC.GetPropertyValue("DefaultIPGateway"), String())
                        Dim dnsArr As String() = CType(NIC.GetPropertyValue("DNSServerSearchOrder"), String())
                        Dim mac As String = NIC.GetPropertyValue("MACAddress")
                        Dim guid As String = adapter.GetPropertyValue("GUID")

                        If Not ip Is Nothing Then
                            For k As Short = 0 To ip.Length - 1
                                If Not ip(k).Split(":").Length = 1 Then
                                    Continue For
                                End If
                                str_ip += ip(k) & " "
                                str_Subn += subnArr(k) & " "
                            Next
                        End If
                        ' Current and old values start equal; the old pair is the snapshot the
                        ' grid falls back to when removing a prefix leaves no address.
                        Artstate(times).str_ip = str_ip.TrimEnd()
                        Artstate(times).str_Subn = str_Subn.TrimEnd()
                        Artstate(times).oldstr_ip = str_ip.TrimEnd()
                        Artstate(times).oldstr_Subn = str_Subn.TrimEnd()
                        If Not gwArr Is Nothing Then
                            For k As Short = 0 To gwArr.Length - 1
                                If Not gwArr(k).Split(":").Length = 1 Then
                                    Continue For
                                End If
                                str_gw += gwArr(k) & " "
                            Next
                        End If
                        Artstate(times).str_gw = str_gw.TrimEnd()
                        valGW = Artstate(times).str_gw
                        If Not dnsArr Is Nothing Then
                            For k As Short = 0 To dnsArr.Length - 1
                                If Not dnsArr(k).Split(":").Length = 1 Then
                                    Continue For
                                End If
                                str_dns += dnsArr(k) & " "
                            Next
                        End If
                        Artstate(times).str_dns = str_dns.TrimEnd()
                        valDNS = Artstate(times).str_dns
                        Artstate(times).MAC = mac
                        Artstate(times).GUID = guid
                        ' Only this path keeps the WMI object; the NetworkInterface path stores
                        ' Nothing.
                        Artstate(times).adapter = adapter
                        times += 1
                    Next
                Next
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x80202: " & ex.ToString())
            Catch ex As Exception
                DebugPrint("Exception 0x80203: " & ex.ToString())
            End Try
            ' VB array bounds are inclusive, so times - 1 gives exactly times slots, and zero
            ' adapters give an empty array.
            Dim ArtstateOut(times - 1) As Adapterstate
            For k As Short = 0 To times - 1
                ArtstateOut(k) = Artstate(k)
            Next
            Return ArtstateOut
        Else
            'no WMI
            Dim Interfaces(40) As IPInterfaceProperties

            Dim ipList() As String = New String(40) {}
            Dim mac() As String = New String(40) {}
            Dim nics As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            ' Dumps every interface before any filtering, driven by the main form's wine flag
            ' rather than this instance's field.
            If My.Forms.Mainform.wine Then
                DebugPrint("Interface count: " & nics.Length.ToString())
                For Each adapter As NetworkInterface In nics
                    DebugPrint("#" & adapter.Id)
                    DebugPrint("  " & adapter.Name)
                    DebugPrint("  " & adapter.NetworkInterfaceType.ToString())
                    DebugPrint("  " & adapter.OperationalStatus.ToString())
                    DebugPrint("  " & adapter.GetPhysicalAddress().ToString())
                    DebugPrint("  " & adapter.GetIPProperties().UnicastAddresses.Count.ToString() & " addresses")
                Next
            End If

            Try
                For Each adapter As NetworkInterface In nics
                    'ignore all interfaces except ethernet
                    If adapter.NetworkInterfaceType <> System.Net.NetworkInformation.NetworkInterfaceType.Ethernet Then
                        Continue For
                    End If
                    'connection status must be up
                    If adapter.OperationalStatus <> System.Net.NetworkInformation.OperationalStatus.Up Then
                        Continue For
                    End If

                    Artstate(times).GUID = adapter.Id
                    ' The connection name comes from the registry via EthCon and may be Nothing,
                    ' in which case WriteDatagridview2 shows the description instead.
                    Artstate(times).Connection = EthCon(Artstate(times).GUID)
                    Dim IP As String = String.Empty
                    Dim subnStr As String = String.Empty
                    Dim gwStr As String = String.Empty
                    Dim dnsStr As String = String.Empty

                    If alldeb Then DebugPrint("")
                    If alldeb Then DebugPrint("---------------------------------------------------------------------------------")
                    If alldeb Then DebugPrint("nic=" & adapter.Description.ToString())
                    If alldeb Then DebugPrint("con=" & Artstate(times).Connection)
                    If alldeb Then DebugPrint("---------------------------------------------------------------------------------")

                    'Unicast(normal) IPs
                    If alldeb Then DebugPrint("UnicastAddresses.Count= " & adapter.GetIPProperties().UnicastAddresses.Count.ToString())
                    ' An interface without unicast addresses is skipped without advancing times,
                    ' so the next adapter reuses its partly written slot.
                    If adapter.GetIPProperties().UnicastAddresses.Count = 0 Then
                        Continue For
                    End If
                    If adapter.GetIPProperties().UnicastAddresses.Count > 0 Then
                        For i As Short = 0 To adapter.GetIPProperties().UnicastAddresses.Count - 1
                            If alldeb Then DebugPrint("  #" & i.ToString())
                            If (adapter.GetIPProperties().UnicastAddresses(i).Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetworkV6) Then
                                If alldeb Then DebugPrint("    IPv6")
                            Else
                                If adapter.GetIPProperties().UnicastAddresses(i).Address.ToString().Equals("0.0.0.0") Then
                                    If alldeb Then DebugPrint("    0.0.0.0")
                                Else
                                    IP += adapter.GetIPProperties().UnicastAddresses(i).Address.ToString() & " "
                                    If alldeb Then DebugPrint("    " & adapter.GetIPProperties().UnicastAddresses(i).Address.ToString())
                                    If Not adapter.GetIPProperties().UnicastAddresses(i).IPv4Mask() Is Nothing Then
                                        subnStr += adapter.GetIPProperties().UnicastAddresses(i).IPv4Mask.ToString() & " "
                                    Else
                                        subnStr += " "
                                    End If
                                End If
                            End If
                        Next
                        Artstate(times).str_ip = IP.TrimEnd()
                        Artstate(times).oldstr_ip = IP.TrimEnd()
                        Artstate(times).str_Subn = subnStr.TrimEnd()
                        Artstate(times).oldstr_Subn = subnStr.TrimEnd()
                    End If

                    'MACAddress
                    For i As Short = 0 To 5
                        ' Formats the first six address bytes through Hexx, joins them with
                        ' colons, then drops the final colon. An address shorter than six bytes
                        ' throws here, which ends collection for all remaining adapters.
                        mac(times) += Hexx(adapter.GetPhysicalAddress().GetAddressBytes()(i)) & ":"
                    Next
                    mac(times) = mac(times).Remove(mac(times).Length - 1, 1)
                    Artstate(times).MAC = mac(times)
                    If alldeb Then DebugPrint("MAC = " & mac(times))

                    'GatewayAddresses
                    If alldeb Then DebugPrint("GatewayAddresses.Count= " & adapter.GetIPProperties().GatewayAddresses.Count.ToString())
                    ' Gateways are taken whatever their address family, unlike the WMI path, which
                    ' drops entries containing a colon.
                    If (adapter.GetIPProperties().GatewayAddresses.Count > 0) Then
                        For i As Short = 0 To adapter.GetIPProperties().GatewayAddresses.Count - 1
                            If alldeb Then DebugPrint("  #" & i.ToString())
                            gwStr += adapter.GetIPProperties().GatewayAddresses(i).Address.ToString() & " "
                            If alldeb Then DebugPrint("    " & adapter.GetIPProperties().GatewayAddresses(i).Address.ToString())
                        Next
                        Artstate(times).str_gw = gwStr.TrimEnd()
                        valGW = Artstate(times).str_gw
                    End If

                    'DnsAddresses()
                    If adapter.GetIPProperties().DnsAddresses.Count > 0 Then
                        For i As Short = 0 To adapter.GetIPProperties().DnsAddresses.Count - 1
                            Dim aa As Byte() = adapter.GetIPProperties().DnsAddresses(i).GetAddressBytes()
                            Dim d1 As String = ""
                            Dim separator As String = ""
                            ' Addresses longer than four bytes are skipped, and four-byte ones are
                            ' written as dotted decimal. Example: bytes 192, 168, 0, 1 build
                            ' "192.168.0.1.", and the trailing dot is removed.
                            If (aa.Length > 4) Then
                                separator = ":"
                                Continue For
                            Else
                                separator = "."
                            End If
                            For j As Short = 0 To aa.Length - 1
                                d1 += aa(j).ToString() + separator
                            Next
                            d1 = d1.Remove(d1.Length - 1, 1)
                            dnsStr += d1 & " "
                        Next
                        Artstate(times).str_dns = dnsStr.TrimEnd()
                        valDNS = Artstate(times).str_dns
                    End If

                    Artstate(times).cap = adapter.Description
                    Artstate(times).adapter = Nothing
                    times += 1
                Next
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x80204: " & ex.ToString())
            Catch ex As Exception
                DebugPrint("Exception 0x80205: " & ex.ToString())
            End Try
            Dim ArtstateOut(times - 1) As Adapterstate
            For k As Short = 0 To times - 1
                ArtstateOut(k) = Artstate(k)
            Next
            Return ArtstateOut
        End If
    End Function
    ''' <summary>
    ''' Finds the connection name for an adapter GUID by scanning every class key under the Network
    ''' control key for a subkey named exactly after the GUID, then reading its Connection\Name
    ''' value. Both levels are opened with write access requested. Any exception at any level,
    ''' including a denied open, ends the search with Nothing instead of moving to the next key, and
    ''' no match also gives Nothing.
    ''' </summary>
    Private Function EthCon(ByVal guid As String) As String
        Dim connection As String = String.Empty
        Try
            Dim rk As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Network", True)
            Dim nwValues() As String = rk.GetSubKeyNames()
            rk.Close()
            For i As Integer = 0 To nwValues.Length - 1
                Try
                    Dim rk2 As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Network\" & nwValues(i), True)
                    Dim nwValues2() As String = rk2.GetSubKeyNames()
                    rk2.Close()
                    For j As Integer = 0 To nwValues2.Length - 1
                        If nwValues2(j).Equals(guid) Then
                            Try
                                EthCon = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Network\" & nwValues(i) & "\" & nwValues2(j) & "\Connection\", "Name", Nothing)
                                Exit Function
                            Catch ex As Exception
                                EthCon = Nothing
                                Exit Function
                            End Try
                        End If
                    Next
                Catch ex As Exception
                    EthCon = Nothing
                    Exit Function
                End Try
            Next
        Catch ex As Exception
            EthCon = Nothing
            Exit Function
        End Try
        EthCon = Nothing
    End Function
    ''' <summary>
    ''' Snapshot of one adapter, stored in each row's Tag. Being a Structure, each read from a Tag
    ''' yields a copy, so a change reaches the row only when the whole value is assigned back, as
    ''' UpdateRow2 and the value-changed handler do.
    ''' </summary>
    Public Structure Adapterstate
        ''' <summary>
        ''' Adapter description; Connection holds the registry connection name when EthCon found
        ''' one.
        ''' </summary>
        Dim cap As String
        Dim Connection As String
        Dim MAC As String
        Dim dhcp As Boolean
        ''' <summary>
        ''' Space-separated IPv4 addresses and masks, aligned by position. The old pair keeps the
        ''' values first read and serves as the restore point.
        ''' </summary>
        Dim str_ip As String
        Dim oldstr_ip As String
        Dim str_Subn As String
        Dim oldstr_Subn As String
        Dim str_gw As String
        Dim str_dns As String
        Dim netbios As Integer
        Dim GUID As String
        ''' <summary>
        ''' WMI object, set only by the WMI path of AllAdapters.
        ''' </summary>
        Dim adapter As ManagementObject
        Dim art2 As Boolean
        Dim art10 As Boolean
    End Structure
    ''' <summary>
    ''' Appends one row per state, showing the connection name when present and the description
    ''' otherwise. It derives the two prefix flags, resets the old snapshot to the current addresses
    ''' and stores that copy in the row's Tag, so cells and Tag agree when the row is added.
    ''' </summary>
    Private Sub WriteDatagridview2(states() As Adapterstate)
        For counter As Short = 0 To states.Length - 1
            Dim AdapterString As String = String.Empty
            Dim ConnectionString As String = String.Empty
            Dim IPString As String = String.Empty
            Dim SubString As String = String.Empty
            Dim art2 As Boolean = False
            Dim art10 As Boolean = False
            Dim DNS() As String
            Dim gwArr() As String
            Dim GUID As String = String.Empty
            AdapterString = states(counter).cap
            ConnectionString = states(counter).Connection
            IPString = states(counter).str_ip
            SubString = states(counter).str_Subn
            Dim IP() As String
            Dim SubN() As String
            ' A colon anywhere in the list skips flag detection and leaves both flags False.
            If Not IPString.Split(":").Length = 1 Then
                'skip ipv6 addresses
            Else
                IP = IPString.Split(" ")
                SubN = SubString.Split(" ")

                For i As Short = 0 To IP.Length - 1
                    If IP(i).StartsWith("2.") Then
                        art2 = True
                    ElseIf IP(i).StartsWith("10.") Then
                        art10 = True
                    End If
                Next
            End If
            Dim MAC As String = states(counter).MAC
            Try
                DNS = states(counter).str_dns.Split(" ")
            Catch ex As Exception
                DNS = Nothing
            End Try
            Try
                gwArr = states(counter).str_gw.Split(" ")
            Catch ex As Exception
                gwArr = Nothing
            End Try
            Try
                GUID = states(counter).GUID
            Catch ex As Exception

            End Try
            Dim Row As New DataGridViewRow()
            Row.CreateCells(dgv)
            If Not ConnectionString Is Nothing Then
                Row.SetValues(New Object() {GUID, ConnectionString.TrimEnd(), IPString.TrimEnd(), SubString.TrimEnd(), art2, art10})
            Else
                Row.SetValues(New Object() {GUID, AdapterString.TrimEnd(), IPString.TrimEnd(), SubString.TrimEnd(), art2, art10})
            End If
            Dim sel As Boolean = False

            states(counter).art2 = art2
            states(counter).art10 = art10
            states(counter).oldstr_ip = states(counter).str_ip
            states(counter).oldstr_Subn = states(counter).str_Subn
            Row.Tag = states(counter)
            dgv.Rows.Add(Row)
        Next
    End Sub
    ''' <summary>
    ''' Refreshes one row from a new NetworkInterface read, matched by the Tag's GUID; without a
    ''' match, the row's own Tag is used. The cells always show the old-snapshot addresses, while
    ''' the Tag's current addresses get the fresh values, or the old ones when oldvals is True.
    ''' Column 1 is set to the description here, not the connection name. Marks Changed unless the
    ''' row is read-only, then focuses the grid.
    ''' </summary>
    Public Sub UpdateRow2(_row As DataGridViewRow, oldvals As Boolean)
        If Not _row.ReadOnly Then
            valChanged = True
        End If
        Dim varAdapter As String = String.Empty
        Dim IPString As String = String.Empty
        Dim SubString As String = String.Empty
        Dim oldIPString As String = String.Empty
        Dim oldSubString As String = String.Empty
        Dim art2 As Boolean = False
        Dim art10 As Boolean = False
        Dim varGUID As String = String.Empty
        ' AllAdapters fills each adapter's old and current addresses from the same read, so when a
        ' match is found the two pairs taken below are equal.
        Dim adapters() As Adapterstate = AllAdapters(False, False)
        Dim roar As Adapterstate = _row.Tag
        Dim artst As Adapterstate = roar

        For counter As Short = 0 To adapters.Length - 1
            If adapters(counter).GUID.Equals(roar.GUID) Then
                artst = adapters(counter)
                Exit For
            End If
        Next

        varAdapter = artst.cap
        IPString = artst.str_ip
        SubString = artst.str_Subn
        oldIPString = artst.oldstr_ip
        oldSubString = artst.oldstr_Subn

        ' As in WriteDatagridview2, a colon anywhere skips flag detection.
        If Not IPString.Split(":").Length = 1 Then
            'skip ipv6 addresses
        Else
            Dim IP() As String = IPString.Split(" ")
            Dim SubN() As String = SubString.Split(" ")

            For i As Short = 0 To IP.Length - 1
                If IP(i).StartsWith("2.") Then
                    art2 = True
                ElseIf IP(i).StartsWith("10.") Then
                    art10 = True
                End If
            Next
        End If
        Dim MAC As String = artst.MAC
        Dim dnsArr() As String
        Try
            dnsArr = artst.str_dns.Split(" ")
        Catch ex As Exception
            dnsArr = Nothing
        End Try
        Dim gwArr() As String
        Try
            gwArr = artst.str_gw.Split(" ")
        Catch ex As Exception
            gwArr = Nothing
        End Try
        Try
            varGUID = artst.GUID
        Catch ex As Exception

        End Try
        ' Starts from a copy of the existing Tag, so the old snapshot, MAC, DNS, gateway and
        ' connection keep their earlier values; only the fields set below change.
        Dim Row As Adapterstate = (CType(_row.Tag, Adapterstate))
        With Row
            .GUID = varGUID
            .cap = varAdapter.TrimEnd()
            .str_ip = IPString.TrimEnd()
            .str_Subn = SubString.TrimEnd()
            .art2 = art2
            .art10 = art10


            If oldvals Then
                .str_ip = oldIPString.TrimEnd()
                .str_Subn = oldSubString.TrimEnd()
            End If

        End With
        _row.SetValues(New Object() {varGUID, varAdapter.TrimEnd(), oldIPString.TrimEnd(), oldSubString.TrimEnd(), art2, art10})
        _row.Tag = Row
        dgv.Focus()
    End Sub
    ''' <summary>
    ''' Copies the value of the cell last pressed with the mouse, as tracked by dgv_CellMouseDown;
    ''' before any press that is cell (0, 0).
    ''' </summary>
    Private Sub dgv_cms_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)
        Clipboard.SetText(dgv.Rows(rowindex).Cells(colindex).Value)
    End Sub
    Dim rowindex As Integer = 0
    Dim colindex As Integer = 0
    ''' <summary>
    ''' Presses on the header row (-1) are ignored. The pressed row is selected so the context menu
    ''' visibly applies to it, and its position is kept for the Copy item.
    ''' </summary>
    Private Sub dgv_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
        If e.RowIndex < 0 Then
            Return
        End If
        rowindex = e.RowIndex
        colindex = e.ColumnIndex

        dgv.ClearSelection()
        dgv.Rows(e.RowIndex).Selected = True
    End Sub

    ''' <summary>
    ''' Gives the GUID column the leftover width, never below its minimum; the other columns keep
    ''' their fixed widths.
    ''' </summary>
    Private Sub dgv_SizeChanged(sender As Object, e As EventArgs)
        cbcAdapterNr.Width = Math.Max(cbcAdapterNr.MinimumWidth, dgv.Size.Width - cbcAdapter.Width - cbcIPs.Width - cbcSubnets.Width - cbcIP2checked.Width - cbcIP10checked.Width)
    End Sub
    ''' <summary>
    ''' Records every key for GridKeyDown; Escape also disables the grid through Enabled.
    ''' </summary>
    Private Sub dgv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        valGridKeyCode = e.KeyCode

        If valGridKeyCode = Keys.Escape Then
            Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Enter reported by the grid disables it as Escape does and sets Cancel on the event
    ''' arguments.
    ''' </summary>
    Private Sub dgv_CellEnterPress(ByVal sender As Object, ByVal e As MyGrid.EnterCellEventArgs)
        Enabled = False
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' The cell last clicked; the value-changed handler reads and clears it to learn which column
    ''' changed.
    ''' </summary>
    Dim clickcell As Object
    ''' <summary>
    ''' Remembers the clicked cell in the current row and clears the SetIP status texts.
    ''' </summary>
    Private Sub dgv_CellClick(ByVal sender As System.Object, e As DataGridViewCellEventArgs)
        Dim strI As String = dgv.CurrentCellAddress.Y.ToString()
        clickcell = dgv.Rows.Item(strI).Cells(e.ColumnIndex)
        strInfo1 = String.Empty
        strInfo2 = String.Empty
        strInfo3 = String.Empty
    End Sub
    ''' <summary>
    ''' Handles check-box changes in columns 4 and 5 by editing the address and mask cells of the
    ''' current row, then rebuilds the row's Tag from the cells. The column comes from clickcell, so
    ''' only a change that follows a click reaches the column cases; any other change only rebuilds
    ''' the Tag.
    ''' </summary>
    Private Sub dgv_CellValueChanged(sender As System.Object, e As DataGridViewCellEventArgs)
        Dim strI As String = dgv.CurrentCellAddress.Y.ToString()
        If Not dgv.Rows.Item(strI).ReadOnly Then
            valChanged = True
        End If
        Dim clickobject As Object = clickcell
        Dim checkedindex As Integer = 0

        If TypeOf (clickobject) Is DataGridViewCheckBoxCell Then
            checkedindex = CType(clickobject, DataGridViewCheckBoxCell).ColumnIndex
        ElseIf TypeOf (clickobject) Is DataGridViewTextBoxCell Then
            checkedindex = CType(clickobject, DataGridViewTextBoxCell).ColumnIndex
        End If
        ' Cleared before cells 2 and 3 are rewritten below. Those writes raise this handler again,
        ' and the nested calls find no clicked cell and skip the column cases.
        clickcell = Nothing

        ' Cells 2 and 3 hold aligned space-separated lists: index i of one belongs to index i of
        ' the other.
        Dim splitted_ip() As String = CType(dgv.Rows.Item(strI).Cells(2).Value, String).Split(" ")
        Dim splitted_sn() As String = CType(dgv.Rows.Item(strI).Cells(3).Value, String).Split(" ")
        Dim str_ip As String = CType(dgv.Rows.Item(strI).Cells(2).Value, String)
        Dim str_sn As String = CType(dgv.Rows.Item(strI).Cells(3).Value, String)
        Select Case checkedindex
            Case 0
            Case 1
            Case 2
            Case 3
            Case 4 'art2 checked
                If CType(clickobject, DataGridViewCheckBoxCell).Value Then

                    For i As Short = 0 To splitted_ip.Length - 1
                        If splitted_ip(i).StartsWith("2.") Then
                            art2flag = True
                        End If
                    Next
                    ' An empty address list gets one random address, 2.168.172.N with N from 1 to
                    ' 255, and mask 255.0.0.0.
                    If str_ip.Length = 0 Then 'is empty
                        Randomize()
                        str_ip = "2.168.172." & CInt(254 * Rnd() + 1).ToString()
                        str_sn = "255.0.0.0"
                    Else
                        Dim aip As String = str_ip.Split(" ")(0)
                        While True
                            aip = aip.Substring(1)
                            If aip.StartsWith(".") Then
                                aip = aip.Substring(1)
                                Exit While
                            End If
                        End While
                        str_ip &= " 2." & aip
                        str_sn &= " 255.0.0.0"
                        Dim IPsplits() As String = str_ip.Split(" ")
                        Dim SNsplits() As String = str_sn.Split(" ")
                        str_ip = String.Empty
                        str_sn = String.Empty
                        For i As Short = 0 To IPsplits.Length - 1
                            If IPsplits(i).StartsWith("169.254.") Then
                                Continue For
                            End If
                            str_ip &= " " & IPsplits(i)
                            str_sn &= " " & SNsplits(i)
                        Next
                        str_ip = str_ip.Trim()
                        str_sn = str_sn.Trim()
                    End If
                    dgv.Rows.Item(strI).Cells(2).Value = str_ip
                    dgv.Rows.Item(strI).Cells(3).Value = str_sn
                Else
                    ' Unchecking removes every address beginning with "2." together with its mask
                    ' and keeps the rest in order.
                    str_ip = String.Empty
                    str_sn = String.Empty
                    For i As Short = 0 To splitted_ip.Length - 1
                        If splitted_ip(i).Trim().StartsWith("2.") Then
                            Continue For
                        End If
                        str_ip += splitted_ip(i) & " "
                        str_sn += splitted_sn(i) & " "

                    Next
                    dgv.Rows.Item(strI).Cells(2).Value = str_ip.TrimEnd()
                    dgv.Rows.Item(strI).Cells(3).Value = str_sn.TrimEnd()
                End If
                ' If nothing remains, the cells fall back to the Tag's old snapshot.
                If str_ip.Equals(String.Empty) Then
                    Dim artst As Adapterstate = dgv.Rows.Item(strI).Tag
                    dgv.Rows.Item(strI).Cells(2).Value = artst.oldstr_ip
                    dgv.Rows.Item(strI).Cells(3).Value = artst.oldstr_Subn
                    artst.str_ip = artst.oldstr_ip
                    artst.str_Subn = artst.oldstr_Subn
                End If

            Case 5 'art10 checked
                If clickobject.Value Then

                    For i As Short = 0 To splitted_ip.Length - 1
                        If splitted_ip(i).StartsWith("10.") Then
                            art10flag = True
                        End If
                    Next
                    If str_ip.Length = 0 Then 'is empty
                        Randomize()
                        str_ip = "10.168.172." & CInt(254 * Rnd() + 1).ToString()
                        str_sn = "255.0.0.0"
                    Else
                        Dim aip As String = str_ip.Split(" ")(0)
                        While True
                            aip = aip.Substring(1)
                            If aip.StartsWith(".") Then
                                aip = aip.Substring(1)
                                Exit While
                            End If
                        End While
                        str_ip &= " 10." & aip
                        str_sn &= " 255.0.0.0"
                        Dim IPsplits() As String = str_ip.Split(" ")
                        Dim SNsplits() As String = str_sn.Split(" ")
                        str_ip = String.Empty
                        str_sn = String.Empty
                        For i As Short = 0 To IPsplits.Length - 1
                            If IPsplits(i).StartsWith("169.254.") Then
                                Continue For
                            End If
                            str_ip &= " " & IPsplits(i)
                            str_sn &= " " & SNsplits(i)
                        Next
                        str_ip = str_ip.Trim()
                        str_sn = str_sn.Trim()

                    End If
                    dgv.Rows.Item(strI).Cells(2).Value = str_ip
                    dgv.Rows.Item(strI).Cells(3).Value = str_sn
                Else
                    str_ip = String.Empty
                    str_sn = String.Empty
                    For i As Short = 0 To splitted_ip.Length - 1
                        If splitted_ip(i).Trim().StartsWith("10.") Then
                            Continue For
                        End If
                        str_ip += splitted_ip(i) & " "
                        str_sn += splitted_sn(i) & " "

                    Next
                    dgv.Rows.Item(strI).Cells(2).Value = str_ip.TrimEnd()
                    dgv.Rows.Item(strI).Cells(3).Value = str_sn.TrimEnd()
                End If
                If str_ip.Equals(String.Empty) Then
                    Dim artst As Adapterstate = dgv.Rows.Item(strI).Tag
                    dgv.Rows.Item(strI).Cells(2).Value = artst.oldstr_ip
                    dgv.Rows.Item(strI).Cells(3).Value = artst.oldstr_Subn
                    artst.str_ip = artst.oldstr_ip
                    artst.str_Subn = artst.oldstr_Subn
                End If


        End Select
        ' The new Tag takes identity, addresses and flags from the cells and the rest from the old
        ' Tag. Connection and the WMI object are not copied, so they are Nothing afterwards, and
        ' cap receives cell 1, which may hold the connection name.
        Dim innerart As New Adapterstate
        innerart.GUID = dgv.Rows.Item(strI).Cells(0).Value
        innerart.cap = dgv.Rows.Item(strI).Cells(1).Value
        innerart.str_ip = dgv.Rows.Item(strI).Cells(2).Value
        innerart.str_Subn = dgv.Rows.Item(strI).Cells(3).Value
        innerart.art2 = dgv.Rows.Item(strI).Cells(4).Value
        innerart.art10 = dgv.Rows.Item(strI).Cells(5).Value
        Dim ar As Adapterstate = CType(dgv.Rows.Item(strI).Tag, Adapterstate)
        innerart.netbios = ar.netbios
        innerart.str_dns = ar.str_dns
        innerart.dhcp = ar.dhcp
        innerart.MAC = ar.MAC
        innerart.str_gw = ar.str_gw
        innerart.oldstr_ip = ar.oldstr_ip
        innerart.oldstr_Subn = ar.oldstr_Subn

        dgv.Rows.Item(strI).Tag = innerart
        dgv.Invalidate()

    End Sub
    ''' <summary>
    ''' Applies one Adapterstate to each WMI adapter whose GUID or MAC matches and whose
    ''' configuration is IP-enabled. It sets static addresses and masks, the first gateway with
    ''' metric 1, the DNS list and NetBIOS option 1. Only the IP, DNS and NetBIOS results feed Info1
    ''' to Info3, and a return of 0 or 1 from EnableStatic counts as no IP error. An exception sets
    ''' Info1 to a generic message and returns whatever text was already set.
    ''' </summary>
    Public Function SetIP(adapter As Adapterstate) As String
        strInfo1 = "wait..."
        strInfo2 = String.Empty
        strInfo3 = String.Empty
        Dim s As Boolean = False

        Dim varStr As String = String.Empty

        Try
            Dim Objekt As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter WHERE (NetConnectionStatus Is Not NULL And MACAddress Is Not NULL) or (ConfigManagerErrorCode = 22)")
            Dim mo As ManagementObjectCollection = Objekt.Get


            For Each cmo As ManagementObject In mo
                Dim Objekt3 As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher("Select * from Win32_NetworkAdapterConfiguration Where Index = " & cmo.GetPropertyValue("Index").ToString)
                Dim mo3 As ManagementObjectCollection = Objekt3.Get
                For Each nc As ManagementObject In mo3
                    Dim mac As String = cmo.GetPropertyValue("MACAddress")
                    Dim guid As String
                    Try
                        guid = cmo.GetPropertyValue("GUID")
                    Catch ex As Exception
                        guid = String.Empty
                    End Try
                    ' A match on either key is enough, so an adapter whose GUID read failed can
                    ' still match by MAC.
                    If (guid IsNot Nothing AndAlso guid.Equals(adapter.GUID)) Or (mac IsNot Nothing AndAlso mac.Equals(adapter.MAC)) Then
                        If CType(nc.GetPropertyValue("IPEnabled"), Boolean) Then
                            s = True
                            Dim newS_IP As Management.ManagementBaseObject = nc.GetMethodParameters("EnableStatic")
                            Dim newS_GateWays As Management.ManagementBaseObject = nc.GetMethodParameters("SetGateways")
                            Dim newS_DNS As Management.ManagementBaseObject = nc.GetMethodParameters("SetDNSServerSearchOrder")
                            Dim newS_Netbios As Management.ManagementBaseObject = nc.GetMethodParameters("SetTcpipNetbios")

                            ' Only the first space-separated gateway is sent; a missing gateway
                            ' string becomes a single empty entry.
                            newS_GateWays("DefaultIPGateway") = New String() {If(adapter.str_gw, String.Empty).Split(" ")(0)}
                            newS_GateWays("GatewayCostMetric") = New Integer() {1}
                            ' Addresses and masks must pair by position, as the grid handlers keep
                            ' them; trailing spaces are trimmed first so no empty last entry is
                            ' sent.
                            newS_IP.SetPropertyValue("IPAddress", CType(adapter.str_ip.TrimEnd().Split(" "), String()))
                            newS_IP.SetPropertyValue("SubnetMask", CType(adapter.str_Subn.TrimEnd().Split(" "), String()))
                            newS_DNS.SetPropertyValue("DNSServerSearchOrder", CType(If(adapter.str_dns, String.Empty).TrimEnd().Split(" "), String()))
                            newS_Netbios.SetPropertyValue("TcpipNetbiosOptions", CType(1, Integer))

                            Dim new_IP As Management.ManagementBaseObject = nc.InvokeMethod("EnableStatic", newS_IP, Nothing)
                            Dim new_GW As Management.ManagementBaseObject = nc.InvokeMethod("SetGateways", newS_GateWays, Nothing)
                            Dim new_DNS As Management.ManagementBaseObject = nc.InvokeMethod("SetDNSServerSearchOrder", newS_DNS, Nothing)
                            Dim new_netbios As Management.ManagementBaseObject = nc.InvokeMethod("SetTcpipNetbios", newS_Netbios, Nothing)

                            Dim str1 As String = String.Empty
                            Dim str2 As String = String.Empty
                            Dim str3 As String = String.Empty
                            If new_IP.Item("ReturnValue") <> 0 And new_IP.Item("ReturnValue") <> 1 Then
                                str1 = "IP Error #" & new_IP.Item("ReturnValue").ToString
                            End If
                            If new_DNS.Item("ReturnValue") <> 0 Then
                                str2 = "DNS Error #" & new_DNS.Item("ReturnValue").ToString
                            End If
                            If new_netbios.Item("ReturnValue") <> 0 Then
                                str3 = "NetBIOS Error #" & new_netbios.Item("ReturnValue").ToString
                            End If
                            strInfo1 = str1
                            strInfo2 = str2
                            strInfo3 = str3
                            ' The result is "done without errors" only when all three calls
                            ' succeeded. Otherwise it is an empty string, with the details in
                            ' Info1 to Info3.
                            If str1.Equals(String.Empty) And str2.Equals(String.Empty) And str3.Equals(String.Empty) Then
                                varStr = "done without errors"
                            End If
                            If Not s Then
                                varStr = "nothing done"
                            End If
                            ' Leaves only the configuration loop. The outer adapter loop keeps
                            ' scanning, so a later matching adapter is configured too and its
                            ' results replace the Info texts.
                            Exit For
                        End If
                    Else

                    End If
                Next
            Next
            If Not s Then
                varStr = "nothing done"
            End If
        Catch ex As Exception
            strInfo1 = "Error while setting the selected ip's"
        End Try
        ' If no adapter matched, this returns "nothing done" and Info1 still reads "wait...".
        Return varStr
    End Function

    ''' <summary>
    ''' A check-box edit otherwise stays uncommitted until the cell loses focus; committing on the
    ''' dirty notice makes each click take effect at once.
    ''' </summary>
    Private Sub dgv_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
        If dgv.IsCurrentCellDirty Then
            ' This fires the cell value changed handler below
            dgv.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    ''' <summary>
    ''' Scrolls by the system's wheel line count, one row per line. Example: with first row 5 and 3
    ''' lines, scrolling up moves to row 2 (never below 0), and scrolling down moves to row 8 only
    ''' if more than 8 rows exist.
    ''' </summary>
    Private Sub dgv_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim indexStart As Integer = dgv.FirstDisplayedScrollingRowIndex
        Dim indexMove As Integer = SystemInformation.MouseWheelScrollLines()

        If e.Delta > 0 Then
            dgv.FirstDisplayedScrollingRowIndex = Math.Max(0, indexStart - indexMove)
        ElseIf e.Delta < 0 Then
            If dgv.Rows.Count > (indexStart + indexMove) Then
                dgv.FirstDisplayedScrollingRowIndex = (indexStart + indexMove)
            End If
        End If

        dgv.Refresh()


    End Sub
    ''' <summary>
    ''' Takes focus on hover so wheel and key events reach the grid.
    ''' </summary>
    Private Sub dgv_MouseEnter(sender As Object, e As EventArgs)
        dgv.Focus()
    End Sub
    ''' <summary>
    ''' Double-click disables the grid, as Escape and Enter do.
    ''' </summary>
    Private Sub dgv_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgv.MouseDoubleClick
        Enabled = False
    End Sub
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Guarded so that repeated Dispose calls release the grid once; no finalizer is declared
        ' here, so only Dispose() calls this.
        If Not Me.disposedValue Then
            If disposing Then
                dgv.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
