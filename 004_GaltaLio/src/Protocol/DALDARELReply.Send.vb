' Builds a setup frame from the DALDARELReply stored in a tree node's Tag and sends it over UDP to
' port 6454 of a target address. Send fills a zeroed byte buffer field by field at fixed offsets:
' a fixed header, OEM bytes, IP settings, per-port input and output blocks, display and PIN
' fields, packed flag words, PSU, RDM and syslog values, and three ASCII text slots. The OEM value
' of the reply decides which layout and bits are written, and for some fields so do the global
' Board_Revision or the revision of the tree's selected node. Sending runs inside a Try, with one
' socket per matching local address from Mainform.alleaddr. After that, Mainform state, the node
' tooltip and the property grid are updated, and a result message is shown if requested.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.ComponentModel
Imports System.Management
Imports GaltaLio.Helper
Imports GaltaLio.ArtnetReply
Imports GaltaLio.Controls

Namespace Protocol
Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor
    '****************************************************
    '** DALDAREL: Setup Frame Data senden
    Public Function Send(ByVal node As System.Windows.Forms.TreeNode, ByVal dest As Object, ByVal report As Boolean, ByVal modus As Short) As Boolean

        ' An upper bound of 1500 gives 1501 bytes, all zero at first. Any offset not written below
        ' goes out as zero, such as 310-313, 324-331 or the tail after each text field.
        Dim Packetdata(1500) As Byte
        ' Holds the target address text. One of the two branches below sets it, and it is parsed
        ' again when the endpoint is built and when each local subnet is checked.
        Dim dip As String = Nothing
        ' Becomes True only when the send block reaches its end; every early exit and every caught
        ' exception leaves it False.
        Dim success As Boolean = False
        ' TryCast gives Nothing instead of throwing when Tag holds some other type, and the next
        ' check turns that into a False return.
        Dim mydata As DALDARELReply = TryCast(node.Tag, DALDARELReply)
        'Target IP Address from data
        If mydata Is Nothing Then
            ' Without a DALDARELReply in node.Tag nothing is built or sent, and Send returns False.
            CCoreHelper.DebugPrint("Error 0x101A9: no LSSdata")
            CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
            Return False
        End If

        ' Bytes 0-7 are the same fixed header for every frame.
        System.Array.Copy(New Byte() {&H41, &H72, &H74, &H2D, &H4E, &H65, &H74, &H0}, 0, Packetdata, 0, 8)
        ' Bytes 8-15 hold two fixed bytes, the pair &H00 &H0E, ArtNetwork narrowed by CByte, a
        ' zero, then valOemHi and valoem. These steps run before the Try further down, so a
        ' conversion exception here propagates to the caller.
        System.Array.Copy(New Byte() {&H53, &H4C, &H0, &HE, CByte(mydata.ArtNetwork), 0, mydata.valOemHi, mydata.valoem}, 0, Packetdata, 8, 8)

        ' A DALDARELReply passed as dest supplies every address and the target. Any other dest,
        ' Nothing included, writes the node's own addresses and aims at the address in the tree
        ' label. Only IP values pass through prepare_to_parse; Subnet, Gateway, DNS and Broker_IP
        ' are parsed as they are.
        If TypeOf (dest) Is DALDARELReply Then
            ' Each address is stored as the four bytes from GetAddressBytes, most significant
            ' first: IP at 16-19, subnet 20-23, gateway 24-27, DNS 314-317 and broker 318-321.
            ' IPAddress.Parse throws FormatException on malformed text, and that also escapes Send
            ' because no Try surrounds it.
            System.Array.Copy(Net.IPAddress.Parse(prepare_to_parse(DirectCast(dest, DALDARELReply).IP)).GetAddressBytes(), 0, Packetdata, 16, 4)
            System.Array.Copy(Net.IPAddress.Parse(DirectCast(dest, DALDARELReply).Subnet).GetAddressBytes(), 0, Packetdata, 20, 4)
            System.Array.Copy(Net.IPAddress.Parse(DirectCast(dest, DALDARELReply).Gateway).GetAddressBytes(), 0, Packetdata, 24, 4)
            System.Array.Copy(Net.IPAddress.Parse(DirectCast(dest, DALDARELReply).DNS).GetAddressBytes(), 0, Packetdata, 314, 4)
            System.Array.Copy(Net.IPAddress.Parse(DirectCast(dest, DALDARELReply).Broker_IP).GetAddressBytes(), 0, Packetdata, 318, 4)
            ' The address written into bytes 16-19 is also the one the frame is sent to, so a dest
            ' reply both configures the device and receives the frame.
            dip = prepare_to_parse(DirectCast(dest, DALDARELReply).IP)
        Else
            ' Only the IP is taken from text here. The other four addresses come from IPAddress
            ' values that mydata already holds.
            System.Array.Copy(Net.IPAddress.Parse(prepare_to_parse(mydata.IP)).GetAddressBytes(), 0, Packetdata, 16, 4)
            System.Array.Copy(mydata.valSubn.GetAddressBytes(), 0, Packetdata, 20, 4)
            System.Array.Copy(mydata.valGW.GetAddressBytes(), 0, Packetdata, 24, 4)
            System.Array.Copy(mydata.valDNS.GetAddressBytes(), 0, Packetdata, 314, 4)
            System.Array.Copy(mydata.valBroker_IP.GetAddressBytes(), 0, Packetdata, 318, 4)
            ' The target is the label text before the first space, and a label with no space is
            ' used whole. A child node uses its parent's label, so settings shown under a sub-node
            ' are sent to the parent's address.
            If (Not IsNothing(node.Parent)) Then
                dip = prepare_to_parse(node.Parent.Text.Split(" "c)(0))
            Else
                dip = prepare_to_parse(node.Text.Split(" "c)(0))
            End If
        End If


        ' Byte 28 is the IP mode, and bytes 29-30 carry a protocol pair whose source depends on
        ' the OEM.
        Packetdata(28) = mydata.valNet_Ipmode
        ' RailController and MasterDmxV read the GMA variants of the protocol settings; every
        ' other OEM reads valNwprot and valNwprot_Send.
        If (mydata.OEM = Protocol.OEM.OemDaldarelRailController) Or (mydata.OEM = Protocol.OEM.OemMasterDmxV) Then
            Packetdata(29) = mydata.valNwprotGMA
            Packetdata(30) = mydata.valNwprotGMA_Send
        Else
            Packetdata(29) = mydata.valNwprot
            Packetdata(30) = mydata.valNwprot_Send
        End If
        ' Byte 31 is the TX rate. Bytes 32-37 hold three 16-bit values, each written as its
        ' vbHiByte result followed by its vbLoByte result, which is the order used for every
        ' two-byte field in this frame.
        Packetdata(31) = mydata.valNet_TXRate
        Packetdata(32) = VBHLP32.vbHiByte(mydata.valNet_Timeout)
        Packetdata(33) = VBHLP32.vbLoByte(mydata.valNet_Timeout)
        Packetdata(34) = VBHLP32.vbHiByte(mydata.valDmx_tx_Breaklen)
        Packetdata(35) = VBHLP32.vbLoByte(mydata.valDmx_tx_Breaklen)
        Packetdata(36) = VBHLP32.vbHiByte(mydata.valDmx_tx_Marklen)
        Packetdata(37) = VBHLP32.vbLoByte(mydata.valDmx_tx_Marklen)

        '** Inputbuffer Properties
        '**
        Select Case (mydata.OEM)
            ' Bytes 38-197 are sixteen 10-byte port blocks: input port cnt starts at 38+10*cnt and
            ' output port cnt at 118+10*cnt, so port 7 uses 108-117 and 188-197. An OEM with no
            ' Case here leaves the whole area zero.
            Case Protocol.OEM.OemDaldarelMasterGate

                '** a/b Port Out 1 & 2
                '**
                Dim cnt As Short = 0
                Dim revision As Short = 0

                ' The revision is read from the tree's currently selected node or its parent, not
                ' from the node argument. Val turns the Revision text into a number, giving 0 when
                ' the text starts with no number. DirectCast throws if that Tag is not an
                ' ArtReply, and the exception leaves Send.
                If (Not IsNothing(Mainform.TreeView1.SelectedNode.Parent)) Then
                    revision = Val(DirectCast(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision)
                Else
                    revision = Val(DirectCast(Mainform.TreeView1.SelectedNode.Tag, ArtReply).Revision)
                End If

                ' Above revision 50 the port area is sent as zeros. The first loop clears 38-103
                ' in pairs plus 104-136, and the second clears 137-197, so together they cover
                ' exactly 38-197.
                If (revision > 50) Then

                    For cnt = 0 To 32
                        '** undoc
                        Packetdata(38 + cnt * 2 + 0) = 0
                        Packetdata(38 + cnt * 2 + 1) = 0
                        Packetdata(104 + cnt) = 0
                    Next

                    For i = 137 To 197
                        '** undoc
                        Packetdata(i) = 0
                    Next

                Else

                    ' Up to revision 50 each of the eight ports gets its input block, and every
                    ' byte from 38+10*cnt through 47+10*cnt is written; for example, cnt 2 fills
                    ' 58-67.
                    For cnt = 0 To 7
                        '** DMX Protokoll, Port Subnet, Port Universe
                        'Flags

                        Dim akdmx_in As Byte = mydata.valDMX_in(cnt).valDMXInProp.Config
                        ' Shift binds tighter than Or, so RDM_enable moves to bit 7 and is merged
                        ' into the Config flags. If bit 7 is already set in Config, it stays set
                        ' whatever RDM_enable is.
                        akdmx_in = akdmx_in Or mydata.valDMX_in(cnt).RDM_enable << 7
                        Packetdata(38 + 10 * cnt) = akdmx_in
                        ' In this layout the flag byte comes from valDMX_in, but subnet, universe
                        ' and priority come from the TX side of valBuffers.
                        Packetdata(39 + 10 * cnt) = mydata.valBuffers(cnt).TXSubnet

                        ' Port Universe, Port Sync Universe, Port Priority
                        If (mydata.valBuffers(cnt).TXModus = onoff.off) Then
                            ' A buffer whose TXModus is off sends universe 0 instead of its stored
                            ' TXUniverse.
                            Packetdata(40 + 10 * cnt) = 0
                            Packetdata(41 + 10 * cnt) = 0
                        Else
                            Packetdata(40 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).TXUniverse)
                            Packetdata(41 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).TXUniverse)
                        End If

                        '** undoc

                        Packetdata(42 + 10 * cnt) = 0
                        Packetdata(43 + 10 * cnt) = 0

                        '** SyncBehaviour
                        '** Timeout

                        Select Case (cnt)
                            ' Only ports 0 and 1 have input timeouts, valDMXIn1_Tmo and
                            ' valDMXIn2_Tmo, written at 44-45 and 54-55; ports 2-7 send zero
                            ' there.
                            Case 0
                                Packetdata(44 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXIn1_Tmo)
                                Packetdata(45 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXIn1_Tmo)
                            Case 1
                                Packetdata(44 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXIn2_Tmo)
                                Packetdata(45 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXIn2_Tmo)
                            Case Else
                                Packetdata(44 + 10 * cnt) = 0
                                Packetdata(45 + 10 * cnt) = 0
                        End Select

                        '** Priority
                        Packetdata(46 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).TXPriority)
                        ' Bytes 46-47 close the ten-byte block, and nothing is written for the
                        ' StandbyFallBackSzene comment below.
                        Packetdata(47 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).TXPriority)

                        '** StandbyFallBackSzene
                        '** unused
                    Next

                    '* OutputBufferProperty a/b
                    '**
                    For cnt = 0 To 7

                        '** Outputprota & masterslavempmode
                        Packetdata(118 + 10 * cnt) = mydata.valBuffers(cnt).valBuffers.Config
                        ' Each output block holds Config, then RXSubnet, RXUniverse at 120-121 and
                        ' Mergemode as a 16-bit pair at 122-123, all taken from the RX side of
                        ' valBuffers.
                        Packetdata(119 + 10 * cnt) = mydata.valBuffers(cnt).RXSubnet

                        ' Port Universe, Port Sync Universe, Port Priority
                        Packetdata(120 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).RXUniverse)
                        Packetdata(121 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).RXUniverse)
                        Packetdata(122 + 10 * cnt) = VBHLP32.vbHiByte(CInt(mydata.valBuffers(cnt).Mergemode))
                        Packetdata(123 + 10 * cnt) = VBHLP32.vbLoByte(CInt(mydata.valBuffers(cnt).Mergemode))
                        ' Each of the eight ports has its own output timeout: port cnt maps to
                        ' valDMXOut(cnt+1)_Tmo at 124+10*cnt, so port 5 writes 174-175. Because
                        ' cnt stays within 0-7, the Case Else branch is not taken in this loop.
                        Select Case (cnt)
                            Case 0
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut1_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut1_Tmo)
                            Case 1
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut2_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut2_Tmo)
                            Case 2
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut3_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut3_Tmo)
                            Case 3
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut4_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut4_Tmo)
                            Case 4
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut5_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut5_Tmo)
                            Case 5
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut6_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut6_Tmo)
                            Case 6
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut7_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut7_Tmo)
                            Case 7
                                Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut8_Tmo)
                                Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.MG_Timeouts.valMG_Timeout.valDMXOut8_Tmo)
                            Case Else
                                Packetdata(124 + (10 * cnt)) = 0
                                Packetdata(125 + (10 * cnt)) = 0
                        End Select

                        '** unused
                        Packetdata(126 + (10 * cnt)) = 0
                        ' Bytes 126-127 of each output block are zero, which completes the 10-byte
                        ' block.
                        Packetdata(127 + (10 * cnt)) = 0
                    Next
                End If

            ' RailController fills the blocks with no revision check. Unlike MasterGate, its input
            ' flag byte starts from the valBuffers Config instead of valDMX_in, TXModus is
            ' ignored, and bytes 42-45 are all zero.
            Case Protocol.OEM.OemDaldarelRailController
                '* IB Property a/b
                For cnt = 0 To 7
                    '** DMX Protokoll, Port Subnet, Port Universe
                    Dim akdmx_in As Byte = mydata.valBuffers(cnt).valBuffers.Config
                    akdmx_in = akdmx_in Or mydata.valBuffers(cnt).RDM_enable << 7
                    Packetdata(38 + (10 * cnt)) = akdmx_in
                    Packetdata(39 + (10 * cnt)) = mydata.valBuffers(cnt).TXSubnet

                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(40 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).TXUniverse)
                    Packetdata(41 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).TXUniverse)

                    '** undoc
                    Packetdata(42 + (10 * cnt)) = 0
                    Packetdata(43 + (10 * cnt)) = 0

                    '** SyncBehaviour
                    Packetdata(44 + (10 * cnt)) = 0


                    '** Timeout
                    Packetdata(45 + (10 * cnt)) = 0
                    ' Priority goes to 46-47 as a 16-bit pair taken from TXPriority.
                    Packetdata(46 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).TXPriority)
                    Packetdata(47 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).TXPriority)
                Next

                '* OutputBufferProperty a/b
                '**
                For cnt = 0 To 7
                    '** Outputprota & masterslavempmode
                    Packetdata(118 + 10 * cnt) = mydata.valBuffers(cnt).valBuffers.Config
                    ' The output blocks follow the MasterGate layout at 118-197, with timeouts for
                    ' all eight ports taken from RC_Timeouts.
                    Packetdata(119 + 10 * cnt) = mydata.valBuffers(cnt).RXSubnet
                    Packetdata(120 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valBuffers(cnt).RXUniverse)
                    Packetdata(121 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valBuffers(cnt).RXUniverse)
                    Packetdata(122 + 10 * cnt) = VBHLP32.vbHiByte(CInt(mydata.valBuffers(cnt).Mergemode))
                    Packetdata(123 + 10 * cnt) = VBHLP32.vbLoByte(CInt(mydata.valBuffers(cnt).Mergemode))
                    Select Case (cnt)
                        Case 0
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut1_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut1_Tmo)
                        Case 1
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut2_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut2_Tmo)
                        Case 2
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut3_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut3_Tmo)
                        Case 3
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut4_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut4_Tmo)
                        Case 4
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut5_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut5_Tmo)
                        Case 5
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut6_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut6_Tmo)
                        Case 6
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut7_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut7_Tmo)
                        Case 7
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut8_Tmo)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.RC_Timeouts.valRC_Timeout.DMXOut8_Tmo)
                        Case Else
                            Packetdata(124 + (10 * cnt)) = 0
                            Packetdata(125 + (10 * cnt)) = 0
                    End Select

                    '** unused
                    Packetdata(126 + (10 * cnt)) = 0
                    Packetdata(127 + (10 * cnt)) = 0
                Next

            ' Both MasterPort variants take their input and output settings from the per-port
            ' valDMX_in and valDMX_out entries instead of valBuffers.
            Case Protocol.OEM.OemMasterPort, Protocol.OEM.OemMasterPortPs

                For cnt = 0 To 7
                    '** DMX Protokoll, Port Subnet, Port Universe
                    Dim akdmx_in As Byte = mydata.valDMX_in(cnt).valDMXInProp.Config
                    akdmx_in = akdmx_in Or mydata.valDMX_in(cnt).RDM_enable << 7
                    Packetdata(38 + (10 * cnt)) = akdmx_in
                    Packetdata(39 + (10 * cnt)) = mydata.valDMX_in(cnt).Subnet

                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(40 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Universe)
                    Packetdata(41 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Universe)

                    '** undoc
                    Packetdata(42 + (10 * cnt)) = 0
                    Packetdata(43 + (10 * cnt)) = 0

                    '** SyncBehaviour
                    Packetdata(44 + (10 * cnt)) = VBHLP32.vbHiByte(CByte(mydata.valDMX_in(cnt).Timeout))
                    ' Timeout is first narrowed with CByte, so it must lie within 0-255 or an
                    ' OverflowException leaves Send. The pair is then written like the other
                    ' 16-bit fields.
                    Packetdata(45 + (10 * cnt)) = VBHLP32.vbLoByte(CByte(mydata.valDMX_in(cnt).Timeout))

                    '** DMXIn Priority
                    Packetdata(46 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Priority)
                    ' Input priority goes to 46-47, and nothing later in the block is written, as
                    ' in the other layouts.
                    Packetdata(47 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Priority)

                    '** unused
                Next

                ' The output flag byte is Config with RDM_enable in bit 7 and RDM_Discovery in bit
                ' 6. The shift runs before the Or, so Config 3 with both flags set gives 3 Or 128
                ' Or 64 = 195.
                For cnt = 0 To 7

                    Dim akout As Byte = mydata.valDMX_out(cnt).valDMX_Outputs.Config
                    akout = akout Or mydata.valDMX_out(cnt).RDM_enable << 7
                    akout = akout Or mydata.valDMX_out(cnt).RDM_Discovery << 6
                    Packetdata(118 + 10 * cnt) = akout
                    Packetdata(119 + 10 * cnt) = mydata.valDMX_out(cnt).Subnet

                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(120 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valDMX_out(cnt).Universe)
                    Packetdata(121 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valDMX_out(cnt).Universe)
                    ' The merge setting comes from Merge_MP and is converted with CInt before the
                    ' split.
                    Packetdata(122 + 10 * cnt) = VBHLP32.vbHiByte(CInt(mydata.valDMX_out(cnt).Merge_MP))
                    Packetdata(123 + 10 * cnt) = VBHLP32.vbLoByte(CInt(mydata.valDMX_out(cnt).Merge_MP))

                    ' Only ports 0-3 have a behaviour value, from valDMXOut1_Behaviour to
                    ' valDMXOut4_Behaviour; ports 4-7 send zero at 164-165, 174-175, 184-185 and
                    ' 194-195.
                    Select Case (cnt)
                        Case 0
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut1_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut1_Behaviour)
                        Case 1
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut2_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut2_Behaviour)
                        Case 2
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut3_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut3_Behaviour)
                        Case 3
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut4_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut4_Behaviour)
                        Case Else
                            Packetdata(124 + 10 * cnt) = 0
                            Packetdata(125 + 10 * cnt) = 0
                    End Select

                    '** unused
                    Packetdata(126 + 10 * cnt) = 0
                    Packetdata(127 + 10 * cnt) = 0
                Next

            ' MasterSwitch and MasterDmxV send a zero input flag byte and an output flag byte
            ' without RDM bits. Otherwise they follow the MasterPort layout, except that the merge
            ' value is Merge_MS.
            Case Protocol.OEM.OemMasterSwitch, Protocol.OEM.OemMasterDmxV
                '** Inputbuffer Properties

                For cnt = 0 To 7
                    '** DMX Protokoll, Port Subnet, Port Universe
                    Packetdata(38 + (10 * cnt)) = 0
                    Packetdata(39 + (10 * cnt)) = mydata.valDMX_in(cnt).Subnet
                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(40 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Universe)
                    Packetdata(41 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Universe)

                    '** undoc
                    Packetdata(42 + (10 * cnt)) = 0
                    Packetdata(43 + (10 * cnt)) = 0

                    '** SyncBehaviour
                    Packetdata(44 + (10 * cnt)) = VBHLP32.vbHiByte(CByte(mydata.valDMX_in(cnt).Timeout))
                    Packetdata(45 + (10 * cnt)) = VBHLP32.vbLoByte(CByte(mydata.valDMX_in(cnt).Timeout))
                    '** Priority
                    Packetdata(46 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Priority)
                    Packetdata(47 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Priority)

                    '** StandbyFallBackSzene
                    '** unused
                Next

                '** OutputBufferProperty a/b
                '**

                For cnt = 0 To 7

                    '** Outputprota & masterslavempmode
                    Packetdata(118 + 10 * cnt) = mydata.valDMX_out(cnt).valDMX_Outputs.Config
                    Packetdata(119 + 10 * cnt) = mydata.valDMX_out(cnt).Subnet
                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(120 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valDMX_out(cnt).Universe)
                    Packetdata(121 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valDMX_out(cnt).Universe)
                    Packetdata(122 + 10 * cnt) = VBHLP32.vbHiByte(CInt(mydata.valDMX_out(cnt).Merge_MS))
                    Packetdata(123 + 10 * cnt) = VBHLP32.vbLoByte(CInt(mydata.valDMX_out(cnt).Merge_MS))

                    '**Outputbehaviour
                    Select Case (cnt)

                        Case 0
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut1_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut1_Behaviour)

                        Case 1
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut2_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut2_Behaviour)

                        Case 2
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut3_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut3_Behaviour)

                        Case 3
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut4_Behaviour)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.DMX_OutputBehaviour.valDMX_OutputBehaviour.valDMXOut4_Behaviour)
                        Case Else
                            Packetdata(124 + 10 * cnt) = 0
                            Packetdata(125 + 10 * cnt) = 0
                    End Select

                    '** unused
                    Packetdata(126 + 10 * cnt) = 0
                    Packetdata(127 + 10 * cnt) = 0
                Next

            ' PowerDim matches the MasterPort layout, with RDM bits in both flag bytes. It differs
            ' in the merge field and in taking its behaviour values from PDim_OutputBehaviour.
            Case Protocol.OEM.OemDALDARELPowerDim
                '** Inputbuffer Properties
                For cnt = 0 To 7
                    '** DMX Protokoll, Port Subnet, Port Universe
                    Dim akdmx_in As Byte = mydata.valDMX_in(cnt).valDMXInProp.Config
                    akdmx_in = akdmx_in Or mydata.valDMX_in(cnt).RDM_enable << 7
                    Packetdata(38 + (10 * cnt)) = akdmx_in
                    Packetdata(39 + (10 * cnt)) = mydata.valDMX_in(cnt).Subnet

                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(40 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Universe)
                    Packetdata(41 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Universe)

                    '** undoc
                    Packetdata(42 + (10 * cnt)) = 0
                    Packetdata(43 + (10 * cnt)) = 0

                    '** SyncBehaviour
                    Packetdata(44 + (10 * cnt)) = VBHLP32.vbHiByte(CByte(mydata.valDMX_in(cnt).Timeout))
                    Packetdata(45 + (10 * cnt)) = VBHLP32.vbLoByte(CByte(mydata.valDMX_in(cnt).Timeout))
                    '** Priority
                    Packetdata(46 + (10 * cnt)) = VBHLP32.vbHiByte(mydata.valDMX_in(cnt).Priority)
                    Packetdata(47 + (10 * cnt)) = VBHLP32.vbLoByte(mydata.valDMX_in(cnt).Priority)

                    '** StandbyFallBackSzene
                    '** unused
                Next

                '** OutputBufferProperty a/b
                '**

                For cnt = 0 To 7

                    '** Outputprota & masterslavempmode
                    Dim akdmx_out As Byte = mydata.valDMX_out(cnt).valDMX_Outputs.Config

                    akdmx_out = akdmx_out Or mydata.valDMX_out(cnt).RDM_enable << 7
                    akdmx_out = akdmx_out Or mydata.valDMX_out(cnt).RDM_Discovery << 6
                    Packetdata(118 + 10 * cnt) = akdmx_out
                    Packetdata(119 + 10 * cnt) = mydata.valDMX_out(cnt).Subnet
                    ' Port Universe, Port Sync Universe, Port Priority
                    Packetdata(120 + 10 * cnt) = VBHLP32.vbHiByte(mydata.valDMX_out(cnt).Universe)
                    Packetdata(121 + 10 * cnt) = VBHLP32.vbLoByte(mydata.valDMX_out(cnt).Universe)
                    ' The merge pair reads Merge_PDim_In1 from each port's own valDMX_out entry.
                    Packetdata(122 + 10 * cnt) = VBHLP32.vbHiByte(CInt(mydata.valDMX_out(cnt).Merge_PDim_In1))
                    Packetdata(123 + 10 * cnt) = VBHLP32.vbLoByte(CInt(mydata.valDMX_out(cnt).Merge_PDim_In1))

                    '**Outputbehaviour
                    Select Case (cnt)

                        ' As in the MasterPort layout, ports 0-3 carry behaviour values and ports
                        ' 4-7 send zero.
                        Case 0
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim)

                        Case 1
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim)

                        Case 2
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim)

                        Case 3
                            Packetdata(124 + 10 * cnt) = VBHLP32.vbHiByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim)
                            Packetdata(125 + 10 * cnt) = VBHLP32.vbLoByte(mydata.PDim_OutputBehaviour.valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim)
                        Case Else
                            Packetdata(124 + 10 * cnt) = 0
                            Packetdata(125 + 10 * cnt) = 0
                    End Select

                    '** unused
                    Packetdata(126 + 10 * cnt) = 0
                    Packetdata(127 + 10 * cnt) = 0
                Next

            ' MasterPortRM reads the revision the same way MasterGate does, but both of its
            ' branches end with bytes 38-197 all zero.
            Case Protocol.OEM.OemMasterPortRM
                Dim cnt As Short = 0
                Dim revision As Short = 0

                If (Not IsNothing(Mainform.TreeView1.SelectedNode.Parent)) Then
                    revision = Val(DirectCast(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision)
                Else
                    revision = Val(DirectCast(Mainform.TreeView1.SelectedNode.Tag, ArtReply).Revision)
                End If

                If (revision > 50) Then

                    For cnt = 0 To 32
                        '** undoc
                        Packetdata(38 + cnt * 2 + 0) = 0
                        Packetdata(38 + cnt * 2 + 1) = 0
                        Packetdata(104 + cnt) = 0
                    Next

                    For i = 137 To 197
                        '** undoc
                        Packetdata(i) = 0
                    Next
                Else

                    ' Copying in a fresh ten-byte array, which is all zeros, clears each input
                    ' block and then each output block, so the result equals the revision-above-50
                    ' branch.
                    For cnt = 0 To 7
                        '** DMX Protokoll, Port Subnet, Port Universe
                        System.Array.Copy(New Byte(9) {}, 0, Packetdata, 38 + (10 * cnt), 10)
                        '** undoc
                        '** SyncBehaviour
                        '** Timeout
                        '** Priority
                        '** StandbyFallBackSzene
                        '** unused
                    Next

                    '* OutputBufferProperty a/b
                    '**
                    For cnt = 0 To 7
                        '** Outputprota & masterslavempmode
                        System.Array.Copy(New Byte(9) {}, 0, Packetdata, 118 + (10 * cnt), 10)
                        '** unused
                    Next
                End If
        End Select

        ' Byte 198 adds DefaultScreenNumber shifted left by 4 to valDefault_Screen; for example,
        ' screen 2 with number 3 gives 2 + 48 = 50.
        Packetdata(198) = CByte(mydata.valDefault_Screen + (CByte(mydata.DefaultScreenNumber) << 4))
        Packetdata(199) = mydata.valScrsave_Time
        Packetdata(200) = mydata.valMenutmo_Time
        ' Bytes 199-201 are single-byte timing values, with Remote_Timeout narrowed by CByte.
        Packetdata(201) = CByte(mydata.Remote_Timeout)

        ' Bytes 202-205 are the four address bytes of valRemote_IP, and cnt - 202 indexes them
        ' from 0 to 3.
        For cnt As Short = 202 To 205
            Packetdata(cnt) = mydata.valRemote_IP.GetAddressBytes(cnt - 202)
        Next

        Packetdata(206) = mydata.valSlow_Dmx

        ' Byte 207 depends on the global Board_Revision, not on the tree revision used for the
        ' port blocks: 4 sends valFilterEna_MG2, and any other value sends valFilter_config.
        If Val(Board_Revision) = 4 Then
            Packetdata(207) = mydata.valFilterEna_MG2
        Else
            Packetdata(207) = mydata.valFilter_config
        End If

        ' Byte 208 is valThis_Station, and the PIN field follows at 209-215.
        Packetdata(208) = mydata.valThis_Station


        ' With oldpin set, strOldPinMG is written one character per byte from 209 and padded with
        ' spaces up to 214, and 215 is zero. For example, "42" gives '4', '2', four spaces, then
        ' 0.
        If oldpin = True Then
            For cnt As Short = 1 To mydata.strOldPinMG.Length
                Packetdata(cnt + 208) = Asc(Mid(mydata.strOldPinMG, cnt, 1))
            Next
            For i As Short = mydata.strOldPinMG.Length + 1 To 6
                Packetdata(i + 208) = Asc(" ")
            Next
            Packetdata(215) = 0
        Else

            ' Otherwise, a Pin_MG equal to the Str_off1 resource string is sent as the single
            ' character "0" at 209, with zeros at 210-215.
            If mydata.Pin_MG.Equals(My.Resources.Strings.Str_off1) Then
                Dim tmp2c As String = "0"
                For cnt As Short = 1 To tmp2c.Length
                    Packetdata(cnt + 208) = Asc(Mid(tmp2c, cnt, 1))
                Next
                For i As Short = tmp2c.Length + 1 To 7
                    Packetdata(i + 208) = 0
                Next
            Else
                ' Any other Pin_MG is written character by character from 209 with zero padding
                ' through 215, so "1234" fills 209-212 and leaves 213-215 zero.
                For cnt As Short = 1 To mydata.Pin_MG.Length
                    Packetdata(cnt + 208) = Asc(Mid(mydata.Pin_MG, cnt, 1))
                Next
                For i As Short = mydata.Pin_MG.Length + 1 To 7
                    Packetdata(i + 208) = 0
                Next
            End If

        End If

        ' Bytes 216-229 are one-byte settings, except Slx_Menuconfig_Dimmode, which takes the
        ' 16-bit pair at 220-221.
        Packetdata(216) = mydata.valSL_Mode
        Packetdata(217) = CByte(mydata.Slx_Menuconfig_Outbuf)
        Packetdata(218) = mydata.valSlx_Menucfg_Savemode
        Packetdata(219) = mydata.valSlx_Menucfg_Savebuf
        Packetdata(220) = VBHLP32.vbHiByte(CInt(mydata.Slx_Menuconfig_Dimmode))
        Packetdata(221) = VBHLP32.vbLoByte(CInt(mydata.Slx_Menuconfig_Dimmode))
        Packetdata(222) = mydata.valSlx_Menucfg_Trigger
        Packetdata(223) = mydata.valSlx_Menucfg_Time_in
        Packetdata(224) = mydata.valSlx_Menucfg_Time_out
        Packetdata(225) = mydata.valSlx_Menucfg_Dimtime_in
        Packetdata(226) = mydata.valSlx_Menucfg_Dimtime_out
        Packetdata(227) = mydata.valSlx_Menucfg_Dimmtmo
        Packetdata(228) = mydata.valSlx_Menucfg_SLPagetmo
        Packetdata(229) = mydata.valDP_Buffer_Mode

        ' i2 is reused for the four packed 16-bit words at 230-231, 232-233, 302-303 and 308-309.
        ' An OEM with no Case in the next Select leaves 230-231 zero.
        Dim i2 As Integer

        ' Every variant adds the constant 8, so bit 3 is set whenever a Case runs. The fields are
        ' combined with +, so each must fit its bit width; a field that is too large carries into
        ' the next bits instead of staying in place.
        Select Case mydata.OEM
            Case Protocol.OEM.OemDaldarelMasterGate
                ' MasterGate picks its word by Board_Revision. 4 uses MG2Profile with TermPort6
                ' and TermPort7 in bits 6-7 and no MultiUniv; 51 uses MG1Profile with MultiUniv in
                ' bit 14 and no TermPort bits; above 51 uses MG2Profile with both TermPorts and
                ' MultiUniv. Any other value has no profile and no TermPort, MultiUniv or
                ' StaticFilter bits.
                If Val(Board_Revision) = 4 Then
                    i2 = mydata.MG2Profile +
                        (mydata.Scr_Events << 2) +
                        8 +
                        (mydata.TermPort6 << 6) +
                        (mydata.TermPort7 << 7) +
                        (mydata.SendACNDraft << 10) +
                        (mydata.ArtNet_as_BC << 12) +
                        (mydata.Patching << 13) +
                        (mydata.StaticFilter << 15)
                    Packetdata(230) = VBHLP32.vbHiByte(i2)
                    Packetdata(231) = VBHLP32.vbLoByte(i2)
                ElseIf Val(Board_Revision) = 51 Then
                    i2 = mydata.MG1Profile +
                        (mydata.Scr_Events << 2) +
                        8 +
                        0 +
                        0 +
                        (mydata.SendACNDraft << 10) +
                        (mydata.ArtNet_as_BC << 12) +
                        (mydata.Patching << 13) +
                        (mydata.MultiUniv << 14) +
                        (mydata.StaticFilter << 15)
                    Packetdata(230) = VBHLP32.vbHiByte(i2)
                    Packetdata(231) = VBHLP32.vbLoByte(i2)
                ElseIf Val(Board_Revision) > 51 Then
                    i2 = mydata.MG2Profile +
                        (mydata.Scr_Events << 2) +
                        8 +
                        (mydata.TermPort6 << 6) +
                        (mydata.TermPort7 << 7) +
                        (mydata.SendACNDraft << 10) +
                        (mydata.ArtNet_as_BC << 12) +
                        (mydata.Patching << 13) +
                        (mydata.MultiUniv << 14) +
                        (mydata.StaticFilter << 15)
                    Packetdata(230) = VBHLP32.vbHiByte(i2)
                    Packetdata(231) = VBHLP32.vbLoByte(i2)
                Else
                    ' In this last branch, Scr_Events 1, SendACNDraft 1, ArtNet_as_BC 0 and
                    ' Patching 1 give 4 + 8 + 1024 + 8192 = 9228.
                    i2 =
                        (mydata.Scr_Events << 2) +
                        8 +
                        (mydata.SendACNDraft << 10) +
                        (mydata.ArtNet_as_BC << 12) +
                        (mydata.Patching << 13
                    )
                    Packetdata(230) = VBHLP32.vbHiByte(i2)
                    Packetdata(231) = VBHLP32.vbLoByte(i2)
                End If

            Case Protocol.OEM.OemMasterPortRM
                ' MasterPortRM puts its profile in the low bits, then screen events, the constant
                ' bit 3, and bits 10, 12, 13 and 14.
                i2 = mydata.MPRMProfile +
                    (mydata.Scr_Events << 2) +
                    8 +
                    (mydata.SendACNDraft << 10) +
                    (mydata.ArtNet_as_BC << 12) +
                    (mydata.Patching << 13) +
                    (mydata.MultiUniv << 14)
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemDaldarelRailController
                ' RailController has no profile and no Scr_Events. Besides the shared bits 3, 10,
                ' 12 and 13, it uses bit 4 for DEMO_Mode, bits 8-9 for LightAutoSwitch and
                ' MA_RemoteCtl, and bit 11 for DiscoveryAutoSwitch.
                i2 =
                    8 +
                    (mydata.DEMO_Mode << 4) +
                    (mydata.LightAutoSwitch << 8) +
                    (mydata.MA_RemoteCtl << 9) +
                    (mydata.SendACNDraft << 10) +
                    (mydata.DiscoveryAutoSwitch << 11) +
                    (mydata.ArtNet_as_BC << 12) +
                    (mydata.Patching << 13
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemMasterSwitch
                ' MasterSwitch, MasterPort and MasterPortPs build the same word from bits 2, 3, 10
                ' and 12.
                i2 =
                    (mydata.Scr_Events << 2) +
                    8 +
                    (mydata.SendACNDraft << 10) +
                    (mydata.ArtNet_as_BC << 12
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemMasterPort
                i2 =
                    ((mydata.Scr_Events << 2)) +
                    (8) +
                    ((mydata.SendACNDraft << 10)) +
                    ((mydata.ArtNet_as_BC << 12)
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemMasterPortPs
                i2 =
                    ((mydata.Scr_Events << 2)) +
                    (8) +
                    ((mydata.SendACNDraft << 10)) +
                    ((mydata.ArtNet_as_BC << 12)
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemMasterDmxV
                ' MasterDmxV uses bit 0 for LED_Linear and bit 1 for LED_Sync, then bits 2, 3 and
                ' 4.
                i2 =
                    (mydata.LED_Linear) +
                    (mydata.LED_Sync << 1) +
                    (mydata.Scr_Events << 2) +
                    (8) +
                    (mydata.DEMO_Mode << 4
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

            Case Protocol.OEM.OemDALDARELPowerDim
                ' PowerDim adds FreqControl, JoinSettings and JoinDMX in bits 5-7, after the
                ' screen-event, constant and demo bits.
                i2 =
                    ((mydata.Scr_Events << 2)) +
                    (8) +
                    ((mydata.DEMO_Mode << 4)) +
                    ((mydata.FreqControl << 5)) +
                    ((mydata.JoinSettings << 6)) +
                    ((mydata.JoinDMX << 7)
                )
                Packetdata(230) = VBHLP32.vbHiByte(i2)
                Packetdata(231) = VBHLP32.vbLoByte(i2)

        End Select

        ' The fan setting is masked to three bits and placed at bits 12-14 of the next word. Its
        ' source depends on Board_Revision, checked as 23 or 25, then 2 or 52, then 4 or 54, then
        ' any other value. A value of 9 becomes 9 And 7 = 1, which is 4096.
        Dim dp As Integer = 0
        If Val(Board_Revision) = 23 Or Val(Board_Revision) = 25 Then
            dp = (mydata.valFanControlWM And 7) << 12
        ElseIf Val(Board_Revision) = 2 Or Val(Board_Revision) = 52 Then
            dp = (mydata.valFanControl_RM And 7) << 12
        ElseIf Val(Board_Revision) = 4 Or Val(Board_Revision) = 54 Then
            dp = (mydata.valFanControlMGneu And 7) << 12
        Else
            dp = (mydata.valFanControl And 7) << 12
        End If

        ' Both variables read UDP_ChkSOff, and the If below leaves them equal either way, so bits
        ' 8 and 9 of the next word always match.
        Dim ipc As Byte = mydata.UDP_ChkSOff
        Dim ipc2 As Byte = mydata.UDP_ChkSOff

        If ipc = ipc2 Then
        Else
            ipc2 = ipc
        End If

        ' Bytes 232-233 hold these fields by bit: 0 SetEtherMedia, 1 FullDuplex, 2 Net_Speed, 3
        ' mDNS_on, 4-5 RDM_over_Eth masked to two bits, 6 Telnet_on, 7 FTP, 8-9 checksum, 10
        ' FrontLED, 11 DNS_SD_on, 12-14 fan, 15 DebugMode. Here Or joins the fields, so an
        ' oversized one sets extra bits instead of carrying. FullDuplex, mDNS_on and FTP at 1 give
        ' 2 + 8 + 128 = 138.
        i2 =
            CInt(mydata.SetEtherMedia) Or
            CInt(mydata.FullDuplex) << 1 Or
            CInt(mydata.Net_Speed) << 2 Or
            CInt(mydata.mDNS_on) << 3 Or
            ((mydata.RDM_over_Eth And 3) << 4) Or
            CInt(mydata.Telnet_on) << 6 Or
            CInt(mydata.FTP) << 7 Or
            CInt(ipc) << 8 Or
            CInt(ipc2) << 9 Or
            CInt(mydata.FrontLED) << 10 Or
            CInt(mydata.DNS_SD_on) << 11 Or
            dp Or
            CInt(mydata.DebugMode) << 15

        Packetdata(232) = VBHLP32.vbHiByte(i2)
        Packetdata(233) = VBHLP32.vbLoByte(i2)

        ' In bytes 234-235, MasterGate and RailController send their remote protocol choice
        ' narrowed with CByte; every other OEM sends valPin.
        Select Case mydata.OEM
            Case OEM.OemDaldarelMasterGate
                Packetdata(234) = VBHLP32.vbHiByte(CByte(mydata.MGRemoteProt))
                Packetdata(235) = VBHLP32.vbLoByte(CByte(mydata.MGRemoteProt))
            Case OEM.OemDaldarelRailController
                Packetdata(234) = VBHLP32.vbHiByte(CByte(mydata.RCRemoteProt))
                Packetdata(235) = VBHLP32.vbLoByte(CByte(mydata.RCRemoteProt))
            Case Else
                Packetdata(234) = VBHLP32.vbHiByte(mydata.valPin)
                Packetdata(235) = VBHLP32.vbLoByte(mydata.valPin)
        End Select


        ' Byte 236 is the contrast value.
        Packetdata(236) = mydata.valContrast

        ' Only MasterPortPs fills 237-255 with power-supply settings, and for it 256-287 are
        ' written as zero. For every other OEM the whole range 237-287 is zero.
        Select Case mydata.OEM
            Case Protocol.OEM.OemMasterPortPs

                ' Output 1 takes 237-238 and its channel at 240-241, with the over-current off
                ' time at 239 and the warning and off temperatures at 242-243 in between. Outputs
                ' 2, 3 and 4 each use four bytes, starting at 244, 248 and 252: current, control
                ' mode, then the channel pair.
                Packetdata(237) = CInt(mydata.PSU_Output_1.Maximal_Current_PSU)
                Packetdata(238) = mydata.PSU_Output_1.Controlmode_PSU
                Packetdata(239) = mydata.valOverCurrent_OffTime_PSU
                Packetdata(240) = VBHLP32.vbHiByte(mydata.PSU_Output_1.Channel_PSU)
                Packetdata(241) = VBHLP32.vbLoByte(mydata.PSU_Output_1.Channel_PSU)
                Packetdata(242) = mydata.Warntemp
                Packetdata(243) = mydata.Offtemp
                Packetdata(244) = CInt(mydata.PSU_Output_2.Maximal_Current_PSU)
                Packetdata(245) = mydata.PSU_Output_2.Controlmode_PSU
                Packetdata(246) = VBHLP32.vbHiByte(mydata.PSU_Output_2.Channel_PSU)
                Packetdata(247) = VBHLP32.vbLoByte(mydata.PSU_Output_2.Channel_PSU)
                Packetdata(248) = CInt(mydata.PSU_Output_3.Maximal_Current_PSU)
                Packetdata(249) = mydata.PSU_Output_3.Controlmode_PSU
                Packetdata(250) = VBHLP32.vbHiByte(mydata.PSU_Output_3.Channel_PSU)
                Packetdata(251) = VBHLP32.vbLoByte(mydata.PSU_Output_3.Channel_PSU)
                Packetdata(252) = CInt(mydata.PSU_Output_4.Maximal_Current_PSU)
                Packetdata(253) = mydata.PSU_Output_4.Controlmode_PSU
                Packetdata(254) = VBHLP32.vbHiByte(mydata.PSU_Output_4.Channel_PSU)
                Packetdata(255) = VBHLP32.vbLoByte(mydata.PSU_Output_4.Channel_PSU)
                For f As Integer = 256 To 287
                    Packetdata(f) = 0
                Next
            Case Else
                For f As Integer = 237 To 287
                    Packetdata(f) = 0
                Next
        End Select

        ' Bytes 288-295 are four 16-bit pairs: RDM discovery time, RDM options, DMX protocol
        ' length and network protocol length.
        Packetdata(288) = VBHLP32.vbHiByte(mydata.RDM_Discovery_Time)
        Packetdata(289) = VBHLP32.vbLoByte(mydata.RDM_Discovery_Time)

        Packetdata(290) = VBHLP32.vbHiByte(CInt(mydata.RDM_Options))
        Packetdata(291) = VBHLP32.vbLoByte(CInt(mydata.RDM_Options))
        Packetdata(292) = VBHLP32.vbHiByte(mydata.DMX_tx_Protlen)
        Packetdata(293) = VBHLP32.vbLoByte(mydata.DMX_tx_Protlen)
        Packetdata(294) = VBHLP32.vbHiByte(mydata.Net_txProtlen)
        Packetdata(295) = VBHLP32.vbLoByte(mydata.Net_txProtlen)

        ' The syslog target goes to 296-299 as its address bytes, and its port goes to 300-301 as
        ' a 16-bit pair.
        System.Array.Copy(mydata.Syslog_IP.GetAddressBytes(), 0, Packetdata, 296, 4)
        Packetdata(300) = VBHLP32.vbHiByte(mydata.Syslog_Port)
        Packetdata(301) = VBHLP32.vbLoByte(mydata.Syslog_Port)

        ' The log word at 302-303 is Log_Priority in the low bits Or'd with LogTargets shifted
        ' left by 4; priority 6 with targets 3 gives 6 Or 48 = 54. The shift happens before CInt,
        ' in the type LogTargets already has.
        i2 =
            CInt(mydata.Log_Priority) Or
            CInt(mydata.LogTargets << 4)

        Packetdata(302) = VBHLP32.vbHiByte(i2)
        Packetdata(303) = VBHLP32.vbLoByte(i2)

        ' LogSources is split into four bytes, most significant first, at 304-307. Each mask
        ' isolates one byte, and dividing by 16777216, 65536 or 256 moves it down to 0-255. A
        ' value of &H0A0B0C0D yields 10, 11, 12 and 13.
        Dim v1 As Long = ((mydata.LogSources And &HFF000000) / 16777216)
        Dim v2 As Long = ((mydata.LogSources And &HFF0000L) / 65536)
        Dim v3 As Long = ((mydata.LogSources And &HFF00L) / 256)
        Dim v4 As Long = mydata.LogSources And &HFF

        Packetdata(304) = CByte(v1)
        Packetdata(305) = CByte(v2)
        Packetdata(306) = CByte(v3)
        Packetdata(307) = CByte(v4)

        ' Bytes 308-309 carry only Artnet4 in bit 3 and Artnet_2nd_IP in bit 4, and all other bits
        ' are zero, so both set gives 24.
        i2 =
            (CInt(mydata.Artnet4) << 3) Or
            (CInt(mydata.Artnet_2nd_IP) << 4
        )

        Packetdata(308) = VBHLP32.vbHiByte(i2)
        Packetdata(309) = VBHLP32.vbLoByte(i2)

        ' The broker port goes to 322-323; bytes 324-331 are not written anywhere in this method
        ' and stay zero.
        Packetdata(322) = VBHLP32.vbHiByte(mydata.Broker_Port)
        Packetdata(323) = VBHLP32.vbLoByte(mydata.Broker_Port)

        ' The text slots are 256 bytes each: Domain from 332, Broker_Domain from 588 and Scope
        ' from 844. Each is plain ASCII with no length byte, and its end is marked only by the
        ' zero bytes left in the buffer. A 256-byte text leaves no zero before the next slot, and
        ' a longer one is partly overwritten by that slot. Characters outside ASCII become '?'.
        Dim x As Byte() = Encoding.ASCII.GetBytes(mydata.Domain)
        For ctr As Short = 0 To x.Length - 1
            Packetdata(ctr + 332) = x(ctr)
        Next

        Dim x2 As Byte() = Encoding.ASCII.GetBytes(mydata.Broker_Domain)
        For ctr As Short = 0 To x2.Length - 1
            Packetdata(ctr + 332 + 256) = x2(ctr)
        Next

        ' Only 908 bytes are sent, so just the first 64 bytes of Scope, at 844-907, are
        ' transmitted.
        Dim y As Byte() = Encoding.ASCII.GetBytes(mydata.Scope)
        For ctr As Short = 0 To y.Length - 1
            Packetdata(ctr + 332 + 256 + 256) = y(ctr)
        Next

        ' From here on, exceptions are caught and turn into a False result instead of leaving
        ' Send.
        Try

            ' updatestop is set before sending and is not cleared in this method.
            Mainform.updatestop = True
            Dim temp_endpoint As IPEndPoint = Nothing

            ' The destination is dip on port 6454. A parse failure here is only logged and leaves
            ' temp_endpoint as Nothing; dip is parsed again inside the loop, where the same
            ' failure reaches the outer Catch.
            Try
                temp_endpoint = New IPEndPoint(IPAddress.Parse(prepare_to_parse(dip)), 6454)
            Catch ex As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x20032: " & ex.ToString)
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x20033: " & ex.ToString)
            End Try
            ' The tooltip changes before any send, so it reads the same whether or not a frame
            ' goes out.
            node.ToolTipText = ("data requested")

            ' Each alleaddr entry is a local address with its subnet mask. A frame is sent from
            ' every entry that passes the check below, so one call can send several copies.
            For i3 As Short = 0 To Mainform.alleaddr.Length - 1

                Dim node_add As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i3).ipaddr))
                Dim node_sub As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i3).subnetaddr))

                Dim daldarel_add As IPAddress = IPAddress.Parse(prepare_to_parse(dip))
                Dim local_add As IPAddress = mydata.LocalIP

                ' Exit Try leaves the whole Try block at once: no further entries are tried, the
                ' completion steps are skipped and success stays False.
                If local_add Is Nothing Then
                    Exit Try
                ElseIf (Mainform.wine = True) Then
                    ' With Mainform.wine set, any local entry whose subnet contains the target, as
                    ' SameSubnet decides, sends the frame.
                    If ((Mainform.SameSubnet(node_add, node_sub, daldarel_add))) Then

                        ' ReuseAddress is set before Bind so the socket can take local port 6454
                        ' even when another socket already uses that address. Using closes the
                        ' socket after the single send.
                        Using sendsocket As New Sockets.UdpClient
                        sendsocket.Client.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)

                        Dim endpoint As New IPEndPoint(IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i3).ipaddr)), 6454)
                        sendsocket.Client.Bind(endpoint)
                        ' The length 8 + 900 sends bytes 0-907 of the buffer.
                        sendsocket.Send(Packetdata, 8 + 900, temp_endpoint)
                        End Using
                        ' ipchanged is set only while changed_ip holds text.
                        If (Not (Mainform.changed_ip.Equals(String.Empty))) Then
                            Mainform.ipchanged = True
                        End If
                    End If
                Else
                    ' Without wine, the entry must also equal mydata.LocalIP, so only a matching
                    ' entry that is that exact local address sends.
                    If (((Mainform.SameSubnet(node_add, node_sub, daldarel_add)) And (local_add.Equals(node_add)))) Then

                        Using sendsocket As New Sockets.UdpClient
                        sendsocket.Client.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)

                        Dim endpoint As New IPEndPoint(IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i3).ipaddr)), 6454)
                        sendsocket.Client.Bind(endpoint)
                        sendsocket.Send(Packetdata, 8 + 900, temp_endpoint)
                        End Using
                        If (Not (Mainform.changed_ip.Equals(String.Empty))) Then
                            Mainform.ipchanged = True
                        End If
                    End If
                End If
            Next

            ' StrNode_IP is updated with the frame's IP for every OEM except RailController.
            If Not (mydata.OEM = Protocol.OEM.OemDaldarelRailController) Then
                Mainform.StrNode_IP = prepare_to_parse(mydata.IP)
            End If
            ' When modus equals vbNormal, waitbar(5000) runs before the completion steps; any
            ' other value skips the wait.
            If modus = vbNormal Then
                CCoreHelper.waitbar(5000)
            Else

            End If
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
            ' timestamp records seconds since midnight, for example 52200 at 14:30.
            mydata.timestamp = System.DateTime.Now.TimeOfDay.TotalSeconds
            Mainform.PropertyGrid1.Refresh()
            ' success becomes True once the loop ends, including when no entry matched and nothing
            ' was sent.
            success = True
        Catch ex As NullReferenceException
            CCoreHelper.DebugPrint("NullReferenceException 0x20034: " & ex.ToString)
            success = False
        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0x20035: " & ex.ToString)
            success = False
        End Try

        ' The result message appears only when dest is Nothing and report is True. Which message
        ' depends on ArtnetRemote_Control and on success.
        If ((dest Is Nothing And report = True)) Then
            ' The remote-control check comes first, so its message is shown even after a
            ' successful send.
            If (mydata.ArtnetRemote_Control = anaus.off) Then
                CCoreHelper.Info(My.Resources.Strings.Str_Updatefehler_Remote_Steuerung_aus, 1000, Color.LightPink)
            ElseIf Not success Then
                CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
            Else
                CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Color.LightGreen)
            End If
        End If
        ' The locals are cleared before returning, and only success leaves the method.
        i2 = Nothing
        mydata = Nothing
        dip = Nothing
        Return success
    End Function


End Class
End Namespace
