Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Management
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports GaltaLio.Protocol
Imports GaltaLio.Helper.CCoreHelper

Partial Public Class Mainform
    Inherits Form

#Region "---------------------------------------------ArtPoll Parse"
    ''' <summary>
    ''' Dispatches one received Art-Net datagram by its opcode and mirrors the result into the
    ''' form's controls. After the header check, the address bytes at fixed offsets go through
    ''' CheckSubnet against alleaddr. Packets whose source string matches an alleaddr entry, or for
    ''' which CheckSubnet returns Nothing, are dropped whole. Poll replies create or refresh
    ''' top-level TreeView1 nodes keyed by the device IP, and vendor replies then fill child nodes
    ''' under them, reading revision and configuration from the parent and first-child Tags. Because
    ''' this method creates the top-level node only from an ArtPollReply and child 0 only from a
    ''' DALDARELReply, the other vendor replies are ignored until both exist.
    ''' </summary>
    Private Sub ParsePacket(_data() As Byte)
        ' Four bytes each, so the IPAddress constructors below build IPv4 addresses from them.
        Dim anteilIP As Byte() = New Byte(3) {}
        Dim subnet As Byte() = New Byte(3) {}
        Dim lokalip As String
        Dim worldip As String
        Dim artnet_data() As Byte = Nothing
        Dim arraypos As Integer = 0

        Try
            artnet_data = _data
        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0x10103: " & ex.ToString)
            Return
        Catch ex As Exception
            DebugPrint("Exception 0x10104: " & ex.ToString)
            Return
        End Try

        ' Art-Net packets begin with the ASCII id "Art-Net" followed by a zero byte; only the
        ' first seven bytes are compared, so any other packet returns here before the fixed-offset
        ' copies. The caller must pass at least seven bytes, since GetString throws on a shorter
        ' array and this line is outside every Try.
        Dim st As String = System.Text.Encoding.ASCII.GetString(artnet_data, 0, 7)

        If Not st.Equals("Art-Net") Then Return
        ' Precondition: the buffer holds at least 1495 bytes, because the second copy reads up to
        ' index 1494. These copies are outside any Try, so a shorter array throws to the caller.
        ' The four bytes at 1483 are passed to CheckSubnet as the subnet, and the four at 1491
        ' form the sender address compared with alleaddr.
        Array.Copy(artnet_data, 1483, subnet, 0, 4)
        Array.Copy(artnet_data, 1491, anteilIP, 0, 4)
        Dim localipadr As New Net.IPAddress(anteilIP)
        Dim subnetadr As New Net.IPAddress(subnet)
        ' CheckSubnet receives the sender address, the subnet and the alleaddr list. A Nothing
        ' result ends processing here, before the progress counter moves or any opcode is read. A
        ' non-null result is the address later stored as LocalIP on parsed replies and passed to
        ' SendArtPollReply.
        Dim worldadress As Net.IPAddress = CheckSubnet(localipadr, subnetadr, alleaddr)
        If worldadress Is Nothing Then Return
        lokalip = localipadr.ToString
        worldip = worldadress.ToString
        'check IP list
        Dim ipfound As Boolean = False
        For ip As Int16 = 0 To alleaddr.Length - 1 Step 1
            If lokalip = alleaddr(ip).ipaddr Then
                ipfound = True
                Exit For
            End If
        Next
        If Not ipfound Then
            ' Keeps the counter in 0..99: at 99 the increment gives 100 and the next line resets
            ' it to 0, so once this step has run the value is never left at 100.
            progressbar1_value += 1
            If progressbar1_value = 100 Then progressbar1_value = 0
            ' The opcode is the 16-bit field at offsets 8 and 9. BitConverter reads it in host
            ' byte order, which on little-endian machines matches Art-Net's low-byte-first opcode.
            ' For example, bytes 0x00 and 0x20 give &H2000, the poll case below.
            Dim protokoll As Integer = BitConverter.ToUInt16(artnet_data, 8)

            Select Case protokoll
                Case &H2000 'ArtPoll
                    Try
                        ' Every ArtPoll is answered. The first argument is the sender's address
                        ' run through prepare_to_parse and IPAddress.Parse and then turned back
                        ' into a string; the second is the address CheckSubnet chose. A failure is
                        ' only logged, and control still reaches the post-Select steps.
                        SendArtPollReply(IPAddress.Parse(prepare_to_parse(lokalip)).ToString, IPAddress.Parse(worldip))
                        ProtDebugPrint("OpPoll          " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10105: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10106: " & ex.ToString)
                    End Try
                Case &H2100 'ArtPollReply
                    Dim art_reply_prot As ArtReply
                    Try
                        ' The ArtReply is parsed from the whole buffer, its LocalIP is set to the
                        ' CheckSubnet result, and the sender and local pair is added to IPList. If
                        ' any of this throws, Exit Select skips all tree work for this packet, so
                        ' art_reply_prot is never used unassigned below.
                        art_reply_prot = New ArtReply(artnet_data)
                        art_reply_prot.LocalIP = worldadress
                        IPList.Add(localipadr, worldadress)
                        ProtDebugPrint("OpPollReply     " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)

                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10107: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("Exception 0x10108: " & ex.ToString)
                        Exit Select
                    End Try
                    ' Each new Standort value is appended to the location combo. When one is added
                    ' while nothing is selected, item 0 becomes the selection, which the location
                    ' filters for new nodes compare against.
                    If Not CB_Dev_Ort.Items.Contains(art_reply_prot.Standort) Then
                        CB_Dev_Ort.Items.Add(art_reply_prot.Standort)
                        If CB_Dev_Ort.SelectedItem Is Nothing Then CB_Dev_Ort.SelectedItem = CB_Dev_Ort.Items(0)
                    End If

                    Try
                        ' Node reports are examined only for devices whose Shortname has the
                        ' prefix tested here and whose strStartZeichen is not "#". All other
                        ' devices go straight to the tree update.
                        If Not art_reply_prot.Shortname.StartsWith("DALDAREL GaltaLio") Then

                        Else
                            If art_reply_prot.strStartZeichen = "#" Then
                                'nichts tun
                            Else
                                ' With a comma, only the second field counts. For example,
                                ' "abc,CCore off now" splits into "abc" and "CCore off now" and
                                ' triggers shutdown, while "abc, hello " passes "hello" to
                                ' Ackn_news. A blank second field is ignored.
                                If art_reply_prot.NodeReport.Contains(",") Then
                                    If art_reply_prot.NodeReport.Split(",")(1).StartsWith("CCore off") Then
                                        ' Shutdown request: requestor and shutdownflag are left
                                        ' for other code to act on. Return then skips the tree
                                        ' update, the PropertyGrid check and the DMXSender pruning
                                        ' for this packet.
                                        requestor = art_reply_prot.IP
                                        shutdownflag = True
                                        Return

                                    Else
                                        Dim lokalstr As String = art_reply_prot.NodeReport.Split(",")(1).Trim
                                        If lokalstr.Length > 0 Then
                                            Ackn_news(art_reply_prot.NodeReport.Split(",")(1).Trim)
                                        End If
                                    End If
                                Else
                                    ' The same rule as the comma case, applied to the whole
                                    ' report. A report starting with "CCore off" triggers
                                    ' shutdown; otherwise its trimmed text, if not empty, goes to
                                    ' Ackn_news.
                                    If art_reply_prot.NodeReport.StartsWith("CCore off") Then
                                        requestor = art_reply_prot.IP
                                        shutdownflag = True
                                        Return


                                    Else
                                        Dim lokalstr As String = art_reply_prot.NodeReport.Trim
                                        If lokalstr.Length > 0 Then
                                            Ackn_news(art_reply_prot.NodeReport.Trim)
                                        End If
                                    End If
                                End If
                            End If

                        End If
                        Dim args As ArtReply = art_reply_prot
                        ' Nodes are added with the device IP as key, so Find with
                        ' searchAllChildren returns every node carrying this key. An empty result
                        ' means the device has no node yet and takes the new-node path.
                        Dim tn() As TreeNode = TreeView1.Nodes.Find(art_reply_prot.IP, True) 'Ask if same ArtReply already

                        If tn.Length > 0 Then
                            'set available informations
                            For Each tr As TreeNode In tn

                                ' The text is rewritten only when it differs, in the same "IP
                                ' Shortname" form used when the node is created, so an unchanged
                                ' name causes no redraw.
                                If tr.Text <> (art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname) Then tr.Text = art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname
                                ' Late-bound access on the Tag object; the timestamp is refreshed
                                ' on every matching node, whether selected or not.
                                tr.Tag.timestamp = art_reply_prot.timestamp
                                If tr.IsSelected Then
                                    ' fpb holds the device IP while its Status1_Authority equals
                                    ' the front-panel resource string and is cleared otherwise.
                                    ' Only the selected node updates it.
                                    If art_reply_prot.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = art_reply_prot.IP Else fpb = String.Empty
                                    ' A selected node marked "data requested" gets its tooltip
                                    ' cleared, its colour reset and its Tag replaced with the
                                    ' fresh reply. Other selected nodes keep their existing Tag
                                    ' and only pass the reply to StatePanel.
                                    If tr.ToolTipText.Equals("data requested") Then
                                        tr.ForeColor = Color.Black
                                        tr.ToolTipText = ""
                                        tr.Tag = art_reply_prot
                                        If TreeView1.SelectedNode.Tag.GetType.Equals(tr.Tag.GetType) Then
                                        End If
                                    End If
                                    ' StatePanel receives the reply plus the Tags of whatever
                                    ' children exist: with two children both Tags in order, with
                                    ' one child only the first, and with none the reply alone.
                                    If tr.Nodes.Count = 2 Then
                                        StatePanel(art_reply_prot, tr.Nodes(0).Tag, tr.Nodes(1).Tag)
                                    ElseIf tr.Nodes.Count = 1 Then
                                        StatePanel(art_reply_prot, tr.Nodes(0).Tag)
                                    Else
                                        StatePanel(art_reply_prot)

                                    End If
                                Else 'node not selected
                                    ' Val reads the leading number of NumPorts, so "1" gives 1.
                                    ' Any other port count replaces the Tag. Exactly one port adds
                                    ' the reply to the stored ArtReply through AddPort, so the
                                    ' stored object accumulates ports instead of being replaced;
                                    ' the cast needs the Tag to already be an ArtReply.
                                    If Val(art_reply_prot.NumPorts) <> 1 Then
                                        tr.Tag = art_reply_prot
                                    Else 'Gateway
                                        Dim daldarel_prot As ArtReply = CType(tr.Tag, ArtReply)
                                        daldarel_prot.AddPort(art_reply_prot)
                                        tr.Tag = daldarel_prot
                                    End If
                                    tr.ForeColor = Color.Black
                                End If
                            Next
                        Else 'new nodes
                            Dim tr As TreeNode = Nothing
                            ' New nodes are added only when the Dev_Choice text, which starts with
                            ' a space, matches the OEM code and the location filter passes. VB's
                            ' And binds tighter than Or, so each test reads (OEM match And
                            ' Standort equals the selected location) Or (OEM match And the
                            ' selected location is the all-locations string). And and Or do not
                            ' short-circuit, so every operand is evaluated.
                            Select Case Dev_Choice.Text

                                Case " MasterGate"
                                    If art_reply_prot.OEM = OEM.OemDaldarelMasterGate And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemDaldarelMasterGate And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                Case " MasterSwitch"
                                    If art_reply_prot.OEM = OEM.OemMasterSwitch And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemMasterSwitch And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                Case " MasterPort"
                                    ' The MasterPort view accepts any of three OEM codes, each
                                    ' paired with the same location-or-all test.
                                    If (art_reply_prot.OEM = OEM.OemMasterPort And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemMasterPortPs And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemMasterPortRM And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) _
                                                   Or (art_reply_prot.OEM = OEM.OemMasterPort And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Or art_reply_prot.OEM = OEM.OemMasterPortPs And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Or art_reply_prot.OEM = OEM.OemMasterPortRM And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte))) Then
                                        tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                    End If
                                Case " DMXAnalyzer"
                                    If art_reply_prot.OEM = OEM.OemMasterDmxV And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemMasterDmxV And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then
                                        tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                    End If
                                Case " RailController"
                                    If art_reply_prot.OEM = OEM.OemDaldarelRailController And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemDaldarelRailController And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then
                                        tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                    End If
                                Case " PowerDim"
                                    If art_reply_prot.OEM = OEM.OemDALDARELPowerDim And art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or art_reply_prot.OEM = OEM.OemDALDARELPowerDim And CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then
                                        tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                    End If
                                Case Else
                                    ' Any other Dev_Choice text skips the OEM test and filters by
                                    ' location alone.
                                    If art_reply_prot.Standort.Equals(CB_Dev_Ort.SelectedItem) Or CB_Dev_Ort.SelectedItem.Equals(My.Resources.Strings.Str_alle_Orte) Then
                                        tr = TreeView1.Nodes.Add(art_reply_prot.IP, art_reply_prot.IP.ToString & "    " & art_reply_prot.Shortname, 0, 0)
                                    End If
                            End Select

                            ' A filtered-out reply leaves tr as Nothing and creates no node, so
                            ' the device is considered again when its next reply arrives.
                            If tr IsNot Nothing Then
                                tr.Tag = art_reply_prot
                                tr.ForeColor = Color.Black
                                If tr.ToolTipText = "data requested" Then tr.ToolTipText = ""

                                ' A messagelock above zero marks the new node with a dark gray
                                ' background; otherwise it gets white.
                                If messagelock > 0 Then
                                    tr.BackColor = System.Drawing.Color.DarkGray
                                Else
                                    tr.BackColor = System.Drawing.Color.White
                                End If
                                Dim res As Boolean = True

                                tr = Nothing
                            End If

                        End If
                        tn = Nothing

                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10109: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x1010A: " & ex.ToString)
                    End Try

                Case &H4C52 'DALDARELPollReply
                    Dim arg As DALDARELReply
                    Try
                        ' The vendor reply is parsed and given the CheckSubnet address as LocalIP.
                        ' A parse failure logs the sender and skips the tree update through Exit
                        ' Select.
                        arg = New DALDARELReply(artnet_data)
                        arg.LocalIP = Net.IPAddress.Parse(worldip)

                        ProtDebugPrint("OpDALDARELPollReply  " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)

                    Catch ex As NullReferenceException
                        DebugPrint("(" + lokalip + ") NullReferenceException 0x1010B: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("(" + lokalip + ") Exception 0x1010C: " & ex.ToString)
                        Exit Select
                    End Try
                    Try

                        ' Only devices that already have a top-level node take this reply;
                        ' otherwise it is dropped.
                        Dim tn() As TreeNode = TreeView1.Nodes.Find(arg.IP, True) 'Ask if Configreq already for CC_Stat_xxx
                        If tn.Length > 0 Then

                            'set available informations
                            For Each tr As TreeNode In tn

                                Dim lnode As TreeNode = Nothing
                                ' For a top-level tr, TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr))
                                ' is tr itself. The child count picks the branch: with none, the
                                ' extended-features child is created as child 0; with one or two
                                ' children, the existing child 0 is updated.
                                If TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 0 Then

                                    ' The new child is drawn DarkRed, the colour every vendor
                                    ' child gets when it receives data in this method.
                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Add(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features)
                                    ' The parent Tag must be an ArtReply, and its Revision is
                                    ' copied into Board_Revision and valhardwareinfo. A freshly
                                    ' added TreeNode has no Tag, so the inner block runs, also
                                    ' sets BoardVersion and stores arg.
                                    arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                    arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                    lnode.ForeColor = Color.DarkRed
                                    If lnode.Tag Is Nothing Then

                                        arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                        arg.valhardwareinfo.BoardVersion = CType(lnode.Parent.Tag, ArtReply).Revision
                                        lnode.Tag = arg
                                    End If


                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 1 Then


                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(0)
                                    arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                    Try
                                        ' The parent ArtReply's build text comes from the reply's
                                        ' software build; for example, Build 57 gives " (Build
                                        ' 57)". If reading it throws, " (Build 0)" is stored
                                        ' instead.
                                        CType(lnode.Parent.Tag, ArtReply).build = " (Build " & arg.Software.Build & ")"
                                    Catch ex As Exception
                                        CType(lnode.Parent.Tag, ArtReply).build = " (Build 0)"
                                    End Try
                                    arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision


                                    ' A pending request is satisfied: the tooltip is cleared, the
                                    ' Tag is replaced and, if this child is selected, the grid is
                                    ' enabled again.
                                    If lnode.ToolTipText.Equals("data requested") Then
                                        lnode.ForeColor = Color.DarkRed
                                        lnode.ToolTipText = ""
                                        arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                        arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                        lnode.Tag = arg
                                        If lnode.IsSelected Then PropertyGrid1.Enabled = True
                                    End If
                                    ' Tag rule: an unselected child always gets the new reply. A
                                    ' selected child while the grid is disabled gets it only when
                                    ' messagelock is 0, which also enables the grid. A selected
                                    ' child while the grid is enabled keeps its Tag, unless the
                                    ' request branch above replaced it, and the reply goes to
                                    ' StatePanel together with the parent's ArtReply.
                                    If Not lnode.IsSelected Then
                                        lnode.Tag = arg
                                        arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                        arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                    Else
                                        If Not PropertyGrid1.Enabled Then
                                            ' tr.Tag is late-bound here; fpb follows the parent
                                            ' device's authority, as in the poll-reply path.
                                            If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                            If messagelock = 0 Then
                                                lnode.Tag = arg
                                                arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                                arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                                PropertyGrid1.Enabled = True
                                            End If

                                        Else
                                            If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                            StatePanel(arg, lnode.Parent.Tag)
                                        End If
                                    End If


                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 2 Then
                                    ' With two children, child 0 is handled as in the one-child
                                    ' case, but StatePanel also receives the Tag of child 1.
                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(0)

                                    arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                    Try
                                        CType(lnode.Parent.Tag, ArtReply).build = " (Build " & arg.Software.Build & ")"
                                    Catch ex As Exception
                                        CType(lnode.Parent.Tag, ArtReply).build = " (Build 0)"
                                    End Try
                                    arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision

                                    If lnode.ToolTipText.Equals("data requested") Then
                                        lnode.ForeColor = Color.DarkRed
                                        lnode.ToolTipText = ""
                                        lnode.Tag = arg
                                        arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                        arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                        If lnode.IsSelected Then PropertyGrid1.Enabled = True

                                    End If
                                    ' The same Tag rule as the one-child branch applies: replace
                                    ' when unselected, replace when selected only if the grid is
                                    ' disabled and messagelock is 0.
                                    If Not lnode.IsSelected Then
                                        arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                        arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                        lnode.Tag = arg
                                    Else
                                        If Not PropertyGrid1.Enabled Then
                                            If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                            If messagelock = 0 Then
                                                arg.Board_Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                                arg.valhardwareinfo.BoardRev = CType(lnode.Parent.Tag, ArtReply).Revision
                                                lnode.Tag = arg
                                                PropertyGrid1.Enabled = True
                                            End If
                                        Else
                                            If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty


                                            ' The argument order is the reply, then child 1's Tag,
                                            ' then the parent's ArtReply.
                                            StatePanel(arg, lnode.Parent.Nodes(1).Tag, lnode.Parent.Tag)
                                        End If
                                    End If

                                End If
                                lnode = Nothing
                            Next
                        Else
                            ' if not select change nothing
                        End If

                        tn = Nothing
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10007: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10008: " & ex.ToString)
                    End Try


                Case &H4C55 'RC_DALDARELReply
                    Dim arg As LSSRCReply
                    Try
                        ' Parsed like the other vendor replies; a failure logs the error and skips
                        ' the tree update through Exit Select.
                        arg = New LSSRCReply(artnet_data)
                        arg.LocalIP = Net.IPAddress.Parse(worldip)
                        ProtDebugPrint("OpLSSRCReply    " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)

                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10009: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("Exception 0x1000A: " & ex.ToString)
                        Exit Select
                    End Try
                    Try
                        Dim tn() As TreeNode = TreeView1.Nodes.Find(arg.IP, True)
                        If tn.Length > 0 Then

                            For Each tr As TreeNode In tn
                                Dim lnode As TreeNode = Nothing
                                ' Child 0 must exist first, and it is created by the DALDARELReply
                                ' path; with no children this reply is dropped. With exactly one
                                ' child whose text is not Str_Rangierung_props, a new child is
                                ' appended, becomes index 1 and takes this reply as its Tag.
                                If TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 0 Then
                                    'nothing needed
                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 1 Then
                                    If Not TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(0).Text.Equals(My.Resources.Strings.Str_Rangierung_props) Then
                                        lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Add(My.Resources.Strings.Str_Rangierung_props)
                                        lnode.ForeColor = Color.DarkRed
                                        If lnode.Tag Is Nothing Then lnode.Tag = arg
                                    End If
                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count > 1 Then
                                    ' With more than one child, child 1 is taken as this reply's
                                    ' node. An empty Tag is filled, and a pending request replaces
                                    ' the Tag.
                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(1)
                                    If lnode.Tag Is Nothing Then lnode.Tag = arg

                                    If lnode.ToolTipText.Equals("data requested") Then
                                        lnode.ForeColor = Color.DarkRed
                                        lnode.ToolTipText = ""
                                        lnode.Tag = arg
                                        If lnode.IsSelected Then PropertyGrid1.Enabled = True
                                    End If
                                    ' For the selected child, fpb is refreshed. While the grid is
                                    ' enabled, StatePanel gets the reply, child 0's Tag and the
                                    ' parent Tag. RCParameter is rebuilt from the child's current
                                    ' Tag, which is the new reply only if it was just stored
                                    ' above.
                                    If lnode.IsSelected Then
                                        If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                        If PropertyGrid1.Enabled Then
                                            StatePanel(arg, lnode.Parent.Nodes(0).Tag, lnode.Parent.Tag)
                                        End If

                                        ' Uebernahme is built from the Tag as it stands here, not
                                        ' necessarily from arg.
                                        RCParameter = New Uebernahme(lnode.Tag)
                                        Dim deeproot As GridItem = PropertyGrid1.SelectedGridItem
                                        While deeproot.GridItemType <> GridItemType.Root
                                            deeproot = deeproot.Parent
                                        End While
                                        deeproot = Nothing
                                    Else
                                        lnode.Tag = arg
                                    End If
                                    If lnode.IsSelected Then
                                        If PropertyGrid1.Enabled Then
                                            StatePanel(arg, lnode.Parent.Nodes(0).Tag, lnode.Parent.Tag)
                                        End If
                                    Else
                                        lnode.Tag = arg



                                    End If
                                End If
                                lnode = Nothing
                            Next
                        End If

                        tn = Nothing
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x1000B: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x1000C: " & ex.ToString)
                    End Try



                Case &H4C57 'oplssdimreply
                    Dim lssdimr As DALDARELDimReply
                    Try
                        lssdimr = New DALDARELDimReply(artnet_data)
                        lssdimr.LocalIP = Net.IPAddress.Parse(worldip)
                        ProtDebugPrint("OpDALDARELDimReply   " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x1000D: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("Exception 0x1000E: " & ex.ToString)
                        Exit Select
                    End Try

                    Try
                        Dim tn() As TreeNode = TreeView1.Nodes.Find(lssdimr.IP, True)
                        If tn.Length > 0 Then


                            For Each tr As TreeNode In tn

                                Dim lnode As TreeNode = Nothing
                                If TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 0 Then
                                    ' nothing to do

                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 1 Then
                                    ' Revision comes from the parent Tag, and Joinbits and Pin
                                    ' come from child 0's Tag through late binding. Child 0 must
                                    ' therefore carry an object that exposes Joinbits and valPin,
                                    ' or the outer handler logs the failure.
                                    If Not TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(0).Text.Equals(My.Resources.Strings.Str_Dimmerparameter_props) Then
                                        lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Add(My.Resources.Strings.Str_Dimmerparameter_props)
                                        lnode.ForeColor = Color.DarkRed
                                        lssdimr.Revision = lnode.Parent.Tag.Revision
                                        lssdimr.Joinbits = lnode.Parent.Nodes(0).Tag.Joinbits
                                        lssdimr.Pin = lnode.Parent.Nodes(0).Tag.valPin
                                        If lnode.Tag Is Nothing Then lnode.Tag = lssdimr
                                    End If
                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count > 1 Then
                                    ' As with the other reply types, child 1 is taken as this
                                    ' reply's node. Its values are refreshed from the parent and
                                    ' child 0 before any branch stores it.
                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(1)

                                    lssdimr.Revision = lnode.Parent.Tag.Revision
                                    lssdimr.Joinbits = lnode.Parent.Nodes(0).Tag.Joinbits
                                    lssdimr.Pin = lnode.Parent.Nodes(0).Tag.valPin
                                    If lnode.Tag Is Nothing Then lnode.Tag = lssdimr

                                    If lnode.ToolTipText.Equals("data requested") Then
                                        lnode.ForeColor = Color.DarkRed
                                        lnode.ToolTipText = ""
                                        lnode.Tag = lssdimr
                                        If lnode.IsSelected Then PropertyGrid1.Enabled = True
                                    End If
                                    ' When selected, fpb is refreshed and, while the grid is
                                    ' enabled, StatePanel gets the reply, child 0's Tag and the
                                    ' parent Tag. The Tag is replaced only by the pending-request
                                    ' branch; an unselected child always gets the new reply.
                                    If lnode.IsSelected Then
                                        If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                        If PropertyGrid1.Enabled Then


                                            StatePanel(lssdimr, lnode.Parent.Nodes(0).Tag, lnode.Parent.Tag)
                                        End If
                                    Else
                                        lnode.Tag = lssdimr

                                    End If
                                End If
                                lnode = Nothing
                            Next
                        End If

                        tn = Nothing
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x1000F: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10010: " & ex.ToString)
                    End Try


                Case &H4C59 'OpLSSMPrmReply
                    Dim lssmprm As LSSMPRMReply
                    Try
                        lssmprm = New LSSMPRMReply(artnet_data)
                        lssmprm.LocalIP = Net.IPAddress.Parse(worldip)
                        ProtDebugPrint("OpLSSMPRMReply  " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)

                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10011: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("Exception 0x10012: " & ex.ToString)
                        Exit Select
                    End Try

                    Try
                        Dim tn() As TreeNode = TreeView1.Nodes.Find(lssmprm.IP, True)
                        If tn.Length > 0 Then


                            For Each tr As TreeNode In tn

                                Dim lnode As TreeNode = Nothing
                                If TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 0 Then
                                    'do nothing

                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count = 1 Then
                                    If Not TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(0).Text.Equals(My.Resources.Strings.Str_MPRMparameter_props) Then
                                        lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Add(My.Resources.Strings.Str_MPRMparameter_props)
                                        lnode.ForeColor = Color.DarkRed
                                        ' The parent Tag must be an ArtReply and child 0's Tag a
                                        ' DALDARELReply. NWProt is assigned before InitUniverses,
                                        ' which is called with it, and NWProt_Send and Configbits
                                        ' (from DMX_Config) follow.
                                        lssmprm.Revision = CType(lnode.Parent.Tag, ArtReply).Revision

                                        lssmprm.NWProt = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt

                                        lssmprm.InitUniverses(lssmprm.NWProt)

                                        lssmprm.NWProt_Send = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt_Send

                                        lssmprm.Configbits = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).DMX_Config

                                        If lnode.Tag Is Nothing Then lnode.Tag = lssmprm

                                    End If
                                ElseIf TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes.Count > 1 Then
                                    ' Fields are filled from the parent and child 0 before any
                                    ' branch below may store lssmprm. Each storing branch repeats
                                    ' the same copies and calls InitUniverses again.
                                    lnode = TreeView1.Nodes(TreeView1.Nodes.IndexOf(tr)).Nodes(1)
                                    lssmprm.Revision = CType(lnode.Parent.Tag, ArtReply).Revision
                                    lssmprm.NWProt = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt

                                    lssmprm.InitUniverses(lssmprm.NWProt)

                                    lssmprm.NWProt_Send = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt_Send
                                    lssmprm.Configbits = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).DMX_Config


                                    If lnode.Tag Is Nothing Then
                                        lssmprm.Revision = lnode.Parent.Tag.Revision
                                        lssmprm.NWProt = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt
                                        lssmprm.InitUniverses(lssmprm.NWProt)

                                        lssmprm.NWProt_Send = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt_Send
                                        lssmprm.Configbits = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).DMX_Config

                                        lnode.Tag = lssmprm
                                    End If
                                    If lnode.ToolTipText.Equals("data requested") Then
                                        lnode.ForeColor = Color.DarkRed
                                        lnode.ToolTipText = ""
                                        lssmprm.Revision = lnode.Parent.Tag.Revision
                                        lssmprm.NWProt = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt

                                        lssmprm.InitUniverses(lssmprm.NWProt)

                                        lssmprm.NWProt_Send = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt_Send
                                        lssmprm.Configbits = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).DMX_Config
                                        lnode.Tag = lssmprm
                                        If lnode.IsSelected Then PropertyGrid1.Enabled = True
                                    End If

                                    If lnode.IsSelected Then
                                        If tr.Tag.Status1_Authority.Equals(My.Resources.Strings.Str_Frontpanel) Then fpb = tr.Tag.IP Else fpb = String.Empty
                                        If PropertyGrid1.Enabled Then

                                            ' StatePanel gets Nothing as its first argument here,
                                            ' along with child 0's Tag and the parent Tag. The
                                            ' selected child's Tag is replaced only through the
                                            ' pending-request branch above.
                                            StatePanel(Nothing, lnode.Parent.Nodes(0).Tag, lnode.Parent.Tag)
                                        End If
                                    Else
                                        lssmprm.Revision = lnode.Parent.Tag.Revision
                                        lssmprm.NWProt = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt

                                        lssmprm.InitUniverses(lssmprm.NWProt)

                                        lssmprm.NWProt_Send = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).NWProt_Send

                                        lssmprm.Configbits = CType(lnode.Parent.Nodes(0).Tag, DALDARELReply).DMX_Config
                                        lnode.Tag = lssmprm
                                    End If
                                End If
                                lnode = Nothing
                            Next
                        End If

                        tn = Nothing
                    Catch ex As NullReferenceException
                        DebugPrint("(" + lokalip + ") NullReferenceException 0x10013: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("(" + lokalip + ") Exception 0x10014: " & ex.ToString)
                    End Try

                Case &H4C54 'DaldarelState
                    Dim stateReply As DALDARELState
                    Try
                        ' No LocalIP is set for this reply type.
                        stateReply = New DALDARELState(artnet_data)
                        ProtDebugPrint("OpDALDARELState      " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)

                    Catch ex As NullReferenceException
                        DebugPrint("(" + lokalip + ") NullReferenceException 0x10015: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("(" + lokalip + ") Exception 0x10016: " & ex.ToString)
                        Exit Select
                    End Try

                    Try
                        ' The reply becomes AktStateProt only if its MAC equals the mac on the
                        ' selected device: the parent's Tag when a child node is selected, and the
                        ' node's own Tag otherwise. With no selection, or with a different device
                        ' selected, it is discarded.
                        If Not TreeView1.SelectedNode Is Nothing Then
                            If Not TreeView1.SelectedNode.Parent Is Nothing Then

                                If stateReply.MAC.Equals(TreeView1.SelectedNode.Parent.Tag.mac) Then

                                    AktStateProt = stateReply
                                End If
                            Else
                                If stateReply.MAC.Equals(TreeView1.SelectedNode.Tag.mac) Then

                                    AktStateProt = stateReply
                                End If
                            End If
                        End If
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10017: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10018: " & ex.ToString)
                    End Try
                Case &H4C5B 'DALDARELPatchReply
                    Dim patchReply As DALDARELPatchReply

                    Try
                        patchReply = New DALDARELPatchReply(artnet_data)
                        patchReply.LocalIP = Net.IPAddress.Parse(worldip)
                        ProtDebugPrint("OpDALDARELPatchReply " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10019: " & ex.ToString)
                        Exit Select
                    Catch ex As Exception
                        DebugPrint("Exception 0x1001A: " & ex.ToString)
                        Exit Select
                    End Try
                    Try
                        ' Every successfully parsed patch reply replaces AktPatchProt, regardless
                        ' of sender or selection.
                        AktPatchProt = patchReply
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x1001B: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x1001C: " & ex.ToString)
                    End Try


                Case &H4C51 'ArtPollServer-to-Server
                    ' Server-to-server polls are only logged.
                    ProtDebugPrint("OpDALDARELPoll       " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)


                Case &H5000 'ArtDMX
                    ' DMXSender rows are matched by their display text, so there is one row for
                    ' each combination of sender address, Net, Subnet and Universe.
                    Dim datastruct As New datenstruct
                    Dim lvitem As New ListViewItem
                    Dim res As ArtDMX = New ArtDMX(artnet_data)
                    Dim dat As datenstruct
                    Dim found As Boolean = False

                    Try
                        Try
                            ProtDebugPrint("OpOutput        " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                            ' For example, a sender with Net 0, Subnet 1 and Universe 2 gives text
                            ' ending in "  Net:0  Subn:1  Univ:2    (Art-Net)".
                            lvitem.Text = NormIP(lokalip) & "  Net:" & res.NetSwitch.ToString & "  Subn:" & res.Subnet.ToString & "  Univ:" & res.Universe.ToString & "    (Art-Net)"
                            datastruct.time = MyTimer
                            datastruct.art = artnet_data
                            lvitem.Tag = datastruct

                            ' A row with the same text gets its time and data refreshed, with its
                            ' Tag written back; otherwise the new item is added with the current
                            ' MyTimer.
                            For Each li As ListViewItem In DMXSender.Items

                                If li.Text = lvitem.Text Then
                                    found = True 'Exists
                                    dat = li.Tag
                                    dat.time = MyTimer
                                    dat.art = artnet_data
                                    li.Tag = dat
                                    dat = Nothing
                                    Exit For
                                End If
                            Next
                            If Not found Then DMXSender.Items.Add(lvitem)

                        Catch ex As NullReferenceException
                            DebugPrint("NullReferenceException 0x1001D: " & ex.ToString)
                        Catch ex As Exception
                            DebugPrint("Exception 0x1001E: " & ex.ToString)
                        End Try
                    Finally
                        found = Nothing : res = Nothing : datastruct = Nothing : lvitem = Nothing
                    End Try

                Case &HF300
                    Try
                        ' Byte 14 of the firmware reply is stored in firm_ack; the 1495-byte
                        ' precondition means index 14 always exists.
                        firm_ack = artnet_data(14)
                        ProtDebugPrint("OpFirmwareReply " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x1001F: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10020: " & ex.ToString)
                    End Try


                Case &H2300
                    Try
                        ' The whole diagnostic packet is handed to DiagFIFO unchanged.
                        DiagFIFO.Write(artnet_data)
                        ProtDebugPrint("OpDiagData      " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
                    Catch ex As NullReferenceException
                        DebugPrint("NullReferenceException 0x10021: " & ex.ToString)
                    Catch ex As Exception
                        DebugPrint("Exception 0x10022: " & ex.ToString)
                    End Try

                Case Else
                    ' Unknown opcodes are logged with the sender and otherwise ignored.
                    ProtDebugPrint("unknown         " & GetSec(), IPAddress.Parse(prepare_to_parse(lokalip)).ToString)
            End Select
            Try
                ' Runs after every opcode branch that did not Return. The grid is enabled when the
                ' selected node, or its parent, has DarkGreen text; this step never disables it,
                ' and any exception here is swallowed without logging.
                If TreeView1.SelectedNode IsNot Nothing Then
                    If TreeView1.SelectedNode.ForeColor = Color.DarkGreen Then
                        PropertyGrid1.Enabled = True
                    Else
                        If TreeView1.SelectedNode.Parent IsNot Nothing Then
                            If TreeView1.SelectedNode.Parent.ForeColor = Color.DarkGreen Then
                                PropertyGrid1.Enabled = True
                            End If
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try
            Try
                For Each li As ListViewItem In DMXSender.Items
                    ' Rows not refreshed for more than 8 MyTimer units are removed. For example, a
                    ' row stamped 100 survives while MyTimer is at most 108, because 108 < 108 is
                    ' false, and goes at 109. Pruning happens only when a packet gets past the
                    ' address checks.
                    If li.Tag.time + 8 < MyTimer Then
                        li.Remove()

                    End If
                Next
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x10023: " & ex.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x10024: " & ex.ToString)
            End Try
            localipadr = Nothing : protokoll = Nothing : anteilIP = Nothing : lokalip = Nothing
        End If
    End Sub

#End Region
End Class
