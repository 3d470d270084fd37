' Collects the machine's IPv4 addresses into Mainform.Addr records and sends a UDP poll out
' through each address. AllIP picks its source by constructor overload: the live NetworkInterface
' list, a WMI adapter configuration, an adapter number looked up through WMI, parallel IP and mask
' arrays, or a PrepareNetwork.Adapterstate. Each path fills records with address, mask, MAC and
' adapter number, plus a broadcast address computed by BCastaddr, and the result is read through
' Adressen. SendPoll_Broadcast takes such an array, binds one socket per address on port 6454 and
' sends the poll to that address's broadcast. The Mainform part also tracks whether the property
' grid's Mergemode row is selected, so that mouse wheel input can be moved to the tree view.
Imports System.Management
Imports System.Net
Imports System.Net.Sockets
Imports GaltaLio.Helper
Imports GaltaLio.Languages
Imports Microsoft.Win32
Imports System.Net.NetworkInformation

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' One IPv4 address of one adapter, with its mask, the derived broadcast address and the
    ''' adapter's MAC. nicno is filled differently by each AllIP source: the ordinal among up
    ''' Ethernet adapters, the number parsed from a WMI caption, the position in an Adapterstate
    ''' list, or 0 for registry input. dwIndex is set only by GetRegistryIPs, to 0.
    ''' </summary>
    Public Structure Addr
        Dim ipaddr As String
        Dim subnetaddr As String
        Dim bcastaddr As String
        Dim macaddr As String
        Dim dwIndex As Integer
        Dim nicno As Int16
    End Structure

    Structure ChannelPosition
        Dim x As Int16
        Dim y As Int16
    End Structure

    Public Delegate Sub Sock_ErrorEventHandler(ByVal str As String)

    Structure datenstruct ' For Outqueue
        Dim art() As Byte
        Dim time As Double
    End Structure

    Structure artstruct
        Dim artprot() As Byte
        Dim receiver_index As Integer
    End Structure


    Structure gwdns
        Dim gw() As String
        Dim dns() As String
        Dim MAC As String
        Dim adapter As ManagementObject
    End Structure


    Public Sub SendPoll_Broadcast(ByVal addr As Addr())
        Dim i As Int16
        Dim ipep, ipbcast, ipep255 As IPEndPoint ' nun einfach IP + Port
        Dim sock As UdpClient ' erst nur der Port

        For i = 0 To addr.Length - 1
            ' The local endpoint is the adapter's own address, so the poll leaves through that
            ' adapter. The same port 6454 is used as both source and destination.
            ipep = New IPEndPoint(IPAddress.Parse(prepare_to_parse(addr(i).ipaddr)), 6454) ' nun einfach IP + Port
            ipbcast = New IPEndPoint(IPAddress.Parse(prepare_to_parse(addr(i).bcastaddr)), 6454) ' nun einfach IP + Port
            ipep255 = New IPEndPoint(IPAddress.Parse(prepare_to_parse("255.255.255.255")), 6454)
            ' A fresh socket is made for each address. EnableBroadcast must be on, or sending to a
            ' broadcast address raises a SocketException.
            sock = New UdpClient() With {.EnableBroadcast = True}
            '!!!! SO_REUSEADDR must be set before the bind
            sock.Client.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)
            ' A failed bind skips only this entry; the remaining adapters still get a poll.
            Try
                sock.Client.Bind(ipep)

            Catch ex1 As NullReferenceException
                DebugPrint("NullReferenceException 0x101BE: " & ex1.ToString)
                sock.Close()
                Continue For
            Catch ex2 As SocketException
                DebugPrint("SocketException 0x101BF: " & ex2.ToString)
                sock.Close()
                Continue For
            Catch ex As Exception
                DebugPrint("Exception 0x101C0: " & ex.ToString)
                sock.Close()
                Continue For
            End Try

            Try
                If wine Then
                    sock.Send(Pollbytes(False, IPAddress.None), 14, ipep255)
                Else
                    sock.Send(Pollbytes(False, IPAddress.None), 14, ipbcast)
                End If


            Catch ex1 As NullReferenceException
                DebugPrint("NullReferenceException 0x101B8: " & ex1.ToString)
            Catch ex2 As SocketException
                DebugPrint("SocketException 0x101B9: " & ex2.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x101BA: " & ex.ToString)
            End Try
            sock.Close()
        Next
    End Sub


    Private Sub PropertyGrid1_MouseWheel(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles PropertyGrid1.MouseWheel
        ' mergegriditem is set in SelectedGridItemChanged. While the Mergemode row is selected, a
        ' wheel event moves focus to TreeView1, so later wheel input goes to the tree view rather
        ' than the grid.
        If mergegriditem Then
            TreeView1.Focus()
        End If
    End Sub


    Private Sub PropertyGrid1_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles PropertyGrid1.SelectedGridItemChanged


        ' The label match is exact and case-sensitive, and selecting any other row clears the
        ' flag.
        If e.NewSelection.Label.Equals("Mergemode") Then
            mergegriditem = True
        Else
            mergegriditem = False
        End If
    End Sub



    Private Sub HilfeToolStripMenuItem_Dropdownclosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles HilfeToolStripMenuItem.DropDownClosed

    End Sub
End Class

Public Class AllIP
    Private addresses() As Mainform.Addr
#Region "GetIp"
    ''' <summary>
    ''' Takes only interfaces of type Ethernet that are Up, so wireless, loopback and down adapters
    ''' are skipped. nicno counts the qualifying adapters: two addresses on the first such adapter
    ''' both get 0, and the next adapter's addresses get 1. The scratch array has slots 0 to 20, and
    ''' the result is copied into an exactly sized array, which is empty when nothing qualifies
    ''' because New Addr(-1) {} has length zero.
    ''' </summary>
    Private Function GetAllV4IP(ByVal ifs() As NetworkInterface) As Mainform.Addr()

        Dim uAC As UnicastIPAddressInformationCollection = Nothing
        Dim index As Int16 = 0
        Dim anzIPs As Int16 = 0
        Dim ips(20) As Mainform.Addr
        Dim nics(64) As NetworkInterface
        Dim anzadapter As Int16 = 0
        Dim reta() As Mainform.Addr
        For Each nic As NetworkInterface In ifs
            If nic.NetworkInterfaceType = NetworkInterfaceType.Ethernet Then
                If nic.OperationalStatus = OperationalStatus.Up Then
                    nics(anzadapter) = nic
                    'Info: Wollen wir ein IP+ Sub_Net#nicNO
                    uAC = nic.GetIPProperties().UnicastAddresses
                    For Each uai As UnicastIPAddressInformation In uAC
                        If uai.Address.AddressFamily = AddressFamily.InterNetwork Then
                            ips(index).ipaddr = uai.Address.ToString
                            ips(index).subnetaddr = uai.IPv4Mask.ToString
                            ' BitConverter joins the bytes with dashes, so 00-1A-2B becomes
                            ' 00:1A:2B after the replace.
                            ips(index).macaddr = BitConverter.ToString(nic.GetPhysicalAddress().GetAddressBytes()).Replace("-", ":")
                            ips(index).bcastaddr = BCastaddr(ips(index).ipaddr, ips(index).subnetaddr)
                            ips(index).nicno = anzadapter
                            index += 1
                        End If
                    Next
                    anzadapter += 1
                End If
            End If
        Next
        reta = New Mainform.Addr(index - 1) {}
        For i As Int16 = 0 To index - 1
            reta(i) = ips(i)
        Next
        Return reta
    End Function

    ''' <summary>
    ''' Reads the WMI IPAddress, IPSubnet and MACAddress properties of one adapter configuration
    ''' object. IPSubnet is indexed at the same position as IPAddress, so the two arrays are taken
    ''' as parallel. A null IPAddress makes the loop run zero times and yields an empty array.
    ''' </summary>
    Private Function GetV4IPfromAktada(ByVal Adapter2 As ManagementObject) As Mainform.Addr()
        Dim uAC As UnicastIPAddressInformationCollection = Nothing
        Dim index As Int16 = 0
        Dim anzIPs As Int16 = 0
        Dim ips(20) As Mainform.Addr
        Dim nics(64) As NetworkInterface
        Dim anzadapter As Int16 = 0
        Dim ips_a() As String = Adapter2.GetPropertyValue("IPAddress")
        Dim subs_a() As String = Adapter2.GetPropertyValue("IPSubnet")
        Dim mac As String = Adapter2.GetPropertyValue("MACAddress")
        Dim reta() As Mainform.Addr
        For i_1 As Int16 = 0 To If(ips_a Is Nothing, -1, ips_a.Length - 1)
            Dim ipString As String = String.Empty
            Dim subnetMask As String = String.Empty
            If ips_a IsNot Nothing Then
                ' An entry containing a colon is treated as IPv6 and skipped without advancing
                ' anzadapter, so the result holds IPv4 entries only.
                If ips_a(i_1).Split(":").Length > 1 Then
                    Continue For
                End If
                ips(anzadapter).ipaddr = ips_a(i_1)
                ips(anzadapter).subnetaddr = subs_a(i_1)
                ips(anzadapter).macaddr = mac
                ips(anzadapter).bcastaddr = BCastaddr(ips(anzadapter).ipaddr, ips(anzadapter).subnetaddr)
                'Info: Wollen wir ein IP+ Sub_Net#nicNO
                ips(anzadapter).nicno = Val(Adapter2.GetPropertyValue("Caption").split("]")(0).Substring(1).Trim).ToString
                anzadapter += 1
            End If
        Next
        reta = New Mainform.Addr(anzadapter - 1) {}
        For i As Int16 = 0 To anzadapter - 1
            reta(i) = ips(i)
        Next
        Return reta
    End Function


    ''' <summary>
    ''' Finds the IP-enabled configuration whose caption number equals _adanumberused. It runs one
    ''' WMI query over adapters that have a connection status and a MAC, then one configuration
    ''' query per adapter Index.
    ''' </summary>
    Private Function GetV4IPfromadAnumberused(ByVal _adanumberused As Integer) As Mainform.Addr()
        Dim uAC As UnicastIPAddressInformationCollection = Nothing
        Dim index As Int16 = 0
        Dim anzIPs As Int16 = 0
        Dim ips(20) As Mainform.Addr
        Dim nics(64) As NetworkInterface
        Dim anzadapter As Int16 = 0
        Dim Adapter2 As ManagementObject = Nothing
        Dim query As New Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter WHERE NetConnectionStatus Is Not NULL And MACAddress Is Not NULL")
        Dim objCol As ManagementObjectCollection = query.Get
        Dim reta() As Mainform.Addr
        Dim objMOC As ManagementObjectCollection

        'Search for both Adapters we need for GridView..(No Wlan...)
        For Each objMO As ManagementObject In objCol
            Dim objMoc3 As New Management.ManagementObjectSearcher("Select * from Win32_NetworkAdapterConfiguration Where Index = " & objMO.GetPropertyValue("Index").ToString & " And IPEnabled = True")
            objMOC = objMoc3.Get
            ' Iterate through each member of this collection instance.
            For Each objMO3 As ManagementObject In objMOC
                If CBool(objMO3.GetPropertyValue("IPEnabled")) Then
                    Dim adaNumber As Integer = CInt(Val(objMO3.GetPropertyValue("Caption").Split("]")(0).Substring(1).Trim))

                    If adaNumber = _adanumberused Then
                        Adapter2 = objMO3
                        ' Exit For leaves only the inner loop, so the outer loop keeps querying
                        ' and a later match would replace Adapter2.
                        Exit For
                    End If
                End If
            Next
        Next


        If Adapter2 Is Nothing Then
            ips(0).ipaddr = "127.0.0.1"
            ips(0).subnetaddr = "255.0.0.0"
            ips(0).macaddr = "FF:FF:FF:FF:FF:FF"
            ips(0).nicno = 1
            ips(0).bcastaddr = "255.255.255.255"
            anzadapter += 1
        Else
            Dim ips_a() As String = Adapter2.GetPropertyValue("IPAddress")
            Dim subs_a() As String = Adapter2.GetPropertyValue("IPSubnet")
            Dim mac As String = Adapter2.GetPropertyValue("MACAddress")

            For i_1 As Int16 = 0 To If(ips_a Is Nothing, -1, ips_a.Length - 1)
                Dim ipString As String = String.Empty
                Dim subnetMask As String = String.Empty

                If ips_a IsNot Nothing Then
                    If ips_a(i_1).Split(":").Length > 1 Then
                        Continue For
                    End If
                    ips(anzadapter).ipaddr = ips_a(i_1)
                    ips(anzadapter).subnetaddr = subs_a(i_1)
                    ips(anzadapter).macaddr = mac
                    ips(anzadapter).bcastaddr = BCastaddr(ips(anzadapter).ipaddr, ips(anzadapter).subnetaddr)
                    'Info: Wollen wir ein IP+ Sub_Net#nicNO

                    ips(anzadapter).nicno = CShort(Val(Adapter2.GetPropertyValue("Caption").split("]")(0).Substring(1).Trim))

                    anzadapter += 1
                End If
            Next
        End If

        reta = New Mainform.Addr(anzadapter - 1) {}
        For i As Int16 = 0 To anzadapter - 1
            reta(i) = ips(i)
        Next
        Return reta
    End Function

#End Region


    Private Function BCastaddr(ByVal _ip As String, ByVal _subn As String) As String
        Dim IP1 As IPAddress = IPAddress.Parse(prepare_to_parse(_ip))
        Dim subnet1 As IPAddress = IPAddress.Parse(prepare_to_parse(_subn))
        Dim IPBytes() As Byte = IP1.GetAddressBytes()
        Dim SubnetBytes() As Byte = subnet1.GetAddressBytes()
        Dim networkAddressBytes(3) As Byte
        Dim inverseSubnetBytes(3) As Byte
        Dim bcastAddressBytes(3) As Byte
        Dim bcastaddress As IPAddress

        Dim i As Int16 = 0
        Do
            networkAddressBytes(i) = IPBytes(i) And SubnetBytes(i)
            inverseSubnetBytes(i) = Not SubnetBytes(i)
            bcastAddressBytes(i) = networkAddressBytes(i) Or inverseSubnetBytes(i)
            i = i + 1
        Loop While i < 4
        bcastaddress = New System.Net.IPAddress(bcastAddressBytes)
        Return bcastaddress.ToString
    End Function
    ''' <summary>
    ''' Holds whatever the chosen constructor produced. It is Nothing when the object was built from
    ''' an Adapterstate without a GUID.
    ''' </summary>
    Public ReadOnly Property Adressen() As Mainform.Addr()
        Get
            Return addresses
        End Get
    End Property

    Public Sub New(ByVal _ifs() As NetworkInterface)
        addresses = GetAllV4IP(_ifs)
    End Sub

    Public Sub New(ByVal _ips() As IPAddress, ByVal _subs() As IPAddress)
        addresses = GetRegistryIPs(_ips, _subs)
    End Sub
    ''' <summary>
    ''' ips and subs are parallel: subs(i) is the mask of ips(i). The result has ips.Length entries
    ''' and is empty for an empty input. The placeholder MAC and the zero nicno and dwIndex mark
    ''' records that come without adapter data.
    ''' </summary>
    Private Function GetRegistryIPs(ByVal ips() As IPAddress, ByVal subs() As IPAddress) As Mainform.Addr()
        Dim allipadds(20) As Mainform.Addr
        Dim index As Int16 = 0
        For i As Int16 = 0 To ips.Length - 1
            allipadds(i).bcastaddr = BCastaddr(ips(i).ToString, subs(i).ToString)
            allipadds(i).ipaddr = prepare_to_parse(ips(i).ToString)
            allipadds(i).subnetaddr = prepare_to_parse(subs(i).ToString)
            allipadds(i).nicno = 0
            allipadds(i).dwIndex = 0
            allipadds(i).macaddr = "FF:FF:FF:FF:FF:FF" ' The Adapterindex is Nothing, so we need Foto Ips by handl, No MAC no show...
            index += 1
        Next
        Dim Advalues(index - 1) As Mainform.Addr
        For i As Int16 = 0 To index - 1
            Advalues(i) = allipadds(i)
        Next
        Return Advalues
    End Function
    Public Sub New(ByVal _aktAdaState As PrepareNetwork.Adapterstate)
        addresses = GetV4IPfromAdapterstate(_aktAdaState)
    End Sub

    ''' <summary>
    ''' str_ip and str_Subn are space-separated lists read in parallel, so the nth mask belongs to
    ''' the nth address. Here nicno is the position in that list, not an adapter number.
    ''' </summary>
    Private Function GetV4IPfromAdapterstate(ByVal _aktAdaState As PrepareNetwork.Adapterstate) As Mainform.Addr()
        If _aktAdaState.GUID Is Nothing Then
            Return Nothing
        Else
            Dim ips_a() As String = _aktAdaState.str_ip.Split(" ")
            Dim subs_a() As String = _aktAdaState.str_Subn.Split(" ")
            Dim mac As String = _aktAdaState.MAC
            Dim cap As String = _aktAdaState.cap

            Dim reta(ips_a.Length - 1) As Mainform.Addr
            For i_1 As Int16 = 0 To ips_a.Length - 1
                reta(i_1).ipaddr = ips_a(i_1)
                reta(i_1).subnetaddr = subs_a(i_1)
                reta(i_1).macaddr = mac
                reta(i_1).nicno = i_1
                reta(i_1).bcastaddr = BCastaddr(ips_a(i_1).ToString, subs_a(i_1).ToString)
            Next
            Return reta
        End If
    End Function

    Public Sub New(ByVal _aktada As ManagementObject)
        addresses = GetV4IPfromAktada(_aktada)
    End Sub

    ''' <summary>
    ''' The adapter is looked up through WMI by its caption number, with the loopback record as the
    ''' fallback when no adapter matches.
    ''' </summary>
    Public Sub New(ByVal adanumberused As Integer)
        addresses = GetV4IPfromadAnumberused(adanumberused)
    End Sub
End Class
