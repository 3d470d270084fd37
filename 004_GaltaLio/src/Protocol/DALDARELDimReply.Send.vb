' Builds a fixed 564-byte UDP configuration packet from the DALDARELDimReply held in a tree node's
' Tag and sends it to the device on port 6454. The same file holds the class's property accessors
' that the packet builder reads. Send lays out a header, line-level settings, 24 twenty-byte
' channel records and three option-relay records, and picks one of two layouts from the Revision
' string. It then takes the destination IP from dest or from the tree node text, and sends once
' from each qualifying local interface in Mainform.alleaddr. The three Dimmer type properties keep
' their enum fields in step, and several setters throw ArgumentOutOfRangeException for values
' outside their allowed range.
Imports System.ComponentModel
Imports GaltaLio.Helper
Imports GaltaLio.Protocol
Imports System.Runtime.InteropServices

Namespace Protocol
Partial Public Class DALDARELDimReply
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Returns True only when the address lookup and send loop finish without an exception and the
    ''' reply has a LocalIP. node.Tag must hold the reply to send. dest is either a DALDARELReply,
    ''' whose IP is used, or any other object, in which case the IP comes from the tree node text.
    ''' report controls whether a status notice is shown afterwards.
    ''' </summary>
    Public Function Send(node As TreeNode, dest As Object, report As Boolean, modus As Int16) As Boolean

        ' The upper bound of 1500 gives 1501 elements, all starting at zero. Only bytes 0 to 563
        ' are sent, so any byte in that range that is not written below goes out as zero.
        Dim dataout(1500) As Byte 'max. mtu in wine is 1500
        Dim devIP As String = Nothing
        Dim sent As Boolean = False
        ' TryCast gives Nothing instead of throwing when Tag holds another type, and that leads
        ' into the error branch below.
        Dim DALDARELDimData As DALDARELDimReply = TryCast(node.Tag, DALDARELDimReply)

        If DALDARELDimData Is Nothing Then
            CCoreHelper.DebugPrint("Error 0x301A9: no DALDARELDimData")
            ' Without an DALDARELDimReply in node.Tag, nothing is built or sent and the user only sees
            ' an error notice.
            CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
        Else
            ' The first eight bytes are a fixed header copied from a literal table.
            Array.Copy(New Byte() {65, 114, 116, 45, 78, 101, 116, 0}, 0, dataout, 0, 8)
            ' Bytes 8 to 13 are fixed and bytes 14 and 15 carry the OEM code, high byte first. For
            ' example, OEM 258 is written as 1 and 2.
            Array.Copy(New Byte() {88, 76, 0, 14, 0, 0, CByte(vbHiByte(DALDARELDimData.OEM)), CByte(vbLoByte(DALDARELDimData.OEM))}, 0, dataout, 8, 8)
            ' The dimmer type goes into bytes 16 and 17 as a 16-bit value, using the _neu view
            ' that the three Dimmer_Type setters keep in sync.
            dataout(16) = vbHiByte(DALDARELDimData.Dimmer_Type_neu)
            dataout(17) = vbLoByte(DALDARELDimData.Dimmer_Type_neu)

            ' Revision is a string. Val reads its leading number, so "23" or "25" selects the WM
            ' layout, and a non-numeric revision yields 0 and takes the other layout. The same
            ' test is repeated for the channel records, so the header and all channels always use
            ' the same layout.
            If Val(DALDARELDimData.Revision) = 23 Or Val(DALDARELDimData.Revision) = 25 Then
                ' The WM layout has no phase-connection fields, so bytes 18 to 25 are zeroed.
                For cx As Int16 = 18 To 25
                    dataout(cx) = 0
                Next
                dataout(26) = vbHiByte(DALDARELDimData.Nom_Line_Voltage1)
                dataout(27) = vbLoByte(DALDARELDimData.Nom_Line_Voltage1)
                dataout(28) = vbHiByte(DALDARELDimData.Nom_Line_Voltage2)
                dataout(29) = vbLoByte(DALDARELDimData.Nom_Line_Voltage2)
                dataout(30) = vbHiByte(DALDARELDimData.Nom_Line_Voltage3)
                dataout(31) = vbLoByte(DALDARELDimData.Nom_Line_Voltage3)
                ' The WM variants of the line current values are written one byte each to bytes 32
                ' to 34.
                dataout(32) = DALDARELDimData.Line_Max_Current1WM 'Summenstrom Line1
                dataout(33) = DALDARELDimData.Line_Max_Current2WM 'Summenstrom Line2
                dataout(34) = DALDARELDimData.Line_Max_Current3WM 'Summenstrom Line3
                ' In this layout the sum current is written as the property value minus 57. For
                ' example, a stored 80 goes out as 23.
                dataout(35) = DALDARELDimData.Sum_Max_CurrentWM - 57 'max Summenstrom
            Else
                ' Phase connections are written as three 16-bit values in bytes 18 to 23, high
                ' byte first, followed by two zero bytes.
                dataout(18) = vbHiByte(DALDARELDimData.Phase_Conn1)
                dataout(19) = vbLoByte(DALDARELDimData.Phase_Conn1)
                dataout(20) = vbHiByte(DALDARELDimData.Phase_Conn2)
                dataout(21) = vbLoByte(DALDARELDimData.Phase_Conn2)
                dataout(22) = vbHiByte(DALDARELDimData.Phase_Conn3)
                dataout(23) = vbLoByte(DALDARELDimData.Phase_Conn3)
                For cx As Int16 = 24 To 25
                    dataout(cx) = 0
                Next
                dataout(26) = vbHiByte(DALDARELDimData.Nom_Line_Voltage1)
                dataout(27) = vbLoByte(DALDARELDimData.Nom_Line_Voltage1)
                dataout(28) = vbHiByte(DALDARELDimData.Nom_Line_Voltage2)
                dataout(29) = vbLoByte(DALDARELDimData.Nom_Line_Voltage2)
                dataout(30) = vbHiByte(DALDARELDimData.Nom_Line_Voltage3)
                dataout(31) = vbLoByte(DALDARELDimData.Nom_Line_Voltage3)
                ' These are the plain current properties. Line_Max_Current1's setter limits its
                ' value to 0..80 before it reaches this byte.
                dataout(32) = DALDARELDimData.Line_Max_Current1 'Summenstrom Line1
                dataout(33) = DALDARELDimData.Line_Max_Current2 'Summenstrom Line2
                dataout(34) = DALDARELDimData.Line_Max_Current3 'Summenstrom Line3
                dataout(35) = DALDARELDimData.Sum_Max_Current 'max Summenstrom
            End If

            ' The three line-voltage calibration values fill bytes 36 to 41, high byte first. Both
            ' layouts share this part of the packet.
            dataout(36) = vbHiByte(DALDARELDimData.Line_Volt_Cal1)
            dataout(37) = vbLoByte(DALDARELDimData.Line_Volt_Cal1)
            dataout(38) = vbHiByte(DALDARELDimData.Line_Volt_Cal2)
            dataout(39) = vbLoByte(DALDARELDimData.Line_Volt_Cal2)
            dataout(40) = vbHiByte(DALDARELDimData.Line_Volt_Cal3)
            dataout(41) = vbLoByte(DALDARELDimData.Line_Volt_Cal3)
            ' The error mask, error inversion, channel current limit and offset-calibration switch
            ' are copied as single bytes to 42 to 45.
            dataout(42) = DALDARELDimData.Err_Mask
            dataout(43) = DALDARELDimData.Err_Inv
            'Max. zu steuernder Kanalstrom 
            dataout(44) = DALDARELDimData.Channel_Max_Current
            dataout(45) = DALDARELDimData.Current_Offset_Calibration 'Kanalstrom anpassen ON/OFF
            ' Sync time is sent as 875 minus five times SyncTime. For example, SyncTime 10 gives
            ' 825, which is written as bytes 3 and 57 (3 × 256 + 57).
            dataout(46) = vbHiByte(875 - DALDARELDimData.SyncTime * 5)
            dataout(47) = vbLoByte(875 - DALDARELDimData.SyncTime * 5)
            ' Jitter time is scaled by 5 before splitting. For example, 4 becomes 20, written as 0
            ' and 20.
            dataout(48) = vbHiByte(DALDARELDimData.JitterTime * 5)
            dataout(49) = vbLoByte(DALDARELDimData.JitterTime * 5)
            dataout(50) = vbHiByte(DALDARELDimData.BypassTime)
            dataout(51) = vbLoByte(DALDARELDimData.BypassTime)
            dataout(52) = vbHiByte(DALDARELDimData.BypassLevel)
            dataout(53) = vbLoByte(DALDARELDimData.BypassLevel)

            ' Bytes 54 to 59 are zero padding before the first channel record starts at byte 60.
            For cx As Int16 = 54 To 59
                dataout(cx) = 0
            Next
            Dim joinR, joinG As Boolean

            ' Bit 6 and bit 7 of Joinbits are masked and shifted down to 0 or 1, then become the
            ' two join flags. They only affect channels 1 to 23; channel 0 is always written in
            ' full.
            joinR = (DALDARELDimData.Joinbits And &H40) >> 6 'split1: von begrenzten auf freie werte!
            joinG = (DALDARELDimData.Joinbits And &H80) >> 7

            If Val(DALDARELDimData.Revision) = 23 Or Val(DALDARELDimData.Revision) = 25 Then

                ' The channel 0 record occupies bytes 60 to 79. In the WM layout it holds the
                ' output address in 60 and 61, and bytes 62 to 65 are zero.
                dataout(60) = vbHiByte(DALDARELDimData.DimmerReplyWM(0).Out1)
                dataout(61) = vbLoByte(DALDARELDimData.DimmerReplyWM(0).Out1)
                dataout(62) = 0
                dataout(63) = 0
                dataout(64) = 0
                dataout(65) = 0
                dataout(66) = DALDARELDimData.DimmerReplyWM(0).Mode
                dataout(67) = DALDARELDimData.DimmerReplyWM(0).Curve
                ' Level values pass through Level_to_DMX before packing, while Mode, Curve, valTin
                ' and valTout are copied unchanged.
                dataout(68) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(0).Swlvl1)
                dataout(69) = 0
                dataout(70) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(0).Minlvl)
                dataout(71) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(0).Maxlvl)
                dataout(72) = DALDARELDimData.DimmerReplyWM(0).valTin
                dataout(73) = DALDARELDimData.DimmerReplyWM(0).valTout
                dataout(74) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(0).Backlvl)
                dataout(75) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(0).Manlvl)
                ' The flag byte packs the 16-bit flag at bit 4, priority at bit 2, bypass at bit 1
                ' and baseload at bit 0. For example, 16-bit and bypass both set to 1 give 16 + 2
                ' = 18 (&H12).
                Dim BitsWM As Byte = 0
                BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(0).BitsWM16bit << 4)
                BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(0).BitsWMPriority << 2)
                BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(0).BitsWMBypass << 1)
                BitsWM = BitsWM Or DALDARELDimData.DimmerReplyWM(0).BitsWMBaseload
                dataout(76) = BitsWM

            Else
                ' The non-WM record adds the relay's Out2 address in bytes 62 and 63 and the relay
                ' switch level in byte 69.
                dataout(60) = vbHiByte(DALDARELDimData.DimmerReply(0).Out1)
                dataout(61) = vbLoByte(DALDARELDimData.DimmerReply(0).Out1)
                dataout(62) = vbHiByte(DALDARELDimData.RelayReply(0).Out2)
                dataout(63) = vbLoByte(DALDARELDimData.RelayReply(0).Out2)
                dataout(64) = 0
                dataout(65) = 0
                dataout(66) = DALDARELDimData.DimmerReply(0).Mode
                dataout(67) = DALDARELDimData.DimmerReply(0).Curve
                dataout(68) = Level_to_DMX(DALDARELDimData.DimmerReply(0).Swlvl1)
                dataout(69) = Level_to_DMX(DALDARELDimData.RelayReply(0).Swlvl2)
                dataout(70) = Level_to_DMX(DALDARELDimData.DimmerReply(0).Minlvl)
                dataout(71) = Level_to_DMX(DALDARELDimData.DimmerReply(0).Maxlvl)
                dataout(72) = DALDARELDimData.DimmerReply(0).valTin
                dataout(73) = DALDARELDimData.DimmerReply(0).valTout
                dataout(74) = Level_to_DMX(DALDARELDimData.DimmerReply(0).Backlvl)
                dataout(75) = Level_to_DMX(DALDARELDimData.DimmerReply(0).Manlvl)
                ' This is the same flag layout as the WM case, plus the relay backup level at bit
                ' 5.
                Dim Bits As Byte = 0
                Bits = Bits Or (DALDARELDimData.RelayReply(0).BitsRelayBackupLvl << 5)
                Bits = Bits Or (DALDARELDimData.DimmerReply(0).Bits16bit << 4)
                Bits = Bits Or (DALDARELDimData.DimmerReply(0).BitsPriority << 2)
                Bits = Bits Or (DALDARELDimData.DimmerReply(0).BitsBypass << 1)
                Bits = Bits Or DALDARELDimData.DimmerReply(0).BitsBaseload
                dataout(76) = Bits
            End If

            'Bits bzw BypassLevel1 und Relay2
            For i As Int16 = 77 To 79
                ' Zeroing bytes 77 to 79 completes channel 0's twenty bytes.
                dataout(i) = 0
            Next

            ' Channels 1 to 23 each take twenty bytes starting at 60 + 20 × n. Channel 23 starts
            ' at 520 and ends at 539, just before the option relays at 540.
            For dimcount As Int16 = 1 To 23
                If joinR Or joinG Then
                    ' If either join flag is set, the six address bytes of this channel are zeroed
                    ' instead of filled.
                    Array.Copy(New Byte(5) {}, 0, dataout, 60 + 20 * dimcount, 6)
                Else
                    If Val(DALDARELDimData.Revision) = 23 Or Val(DALDARELDimData.Revision) = 25 Then
                        dataout(60 + 20 * dimcount) = vbHiByte(DALDARELDimData.DimmerReplyWM(dimcount).Out1)
                        dataout(61 + 20 * dimcount) = vbLoByte(DALDARELDimData.DimmerReplyWM(dimcount).Out1)
                        dataout(62 + 20 * dimcount) = 0
                        dataout(63 + 20 * dimcount) = 0
                        dataout(64 + 20 * dimcount) = 0
                        dataout(65 + 20 * dimcount) = 0
                    Else
                        dataout(60 + 20 * dimcount) = vbHiByte(DALDARELDimData.DimmerReply(dimcount).Out1)
                        dataout(61 + 20 * dimcount) = vbLoByte(DALDARELDimData.DimmerReply(dimcount).Out1)
                        dataout(62 + 20 * dimcount) = vbHiByte(DALDARELDimData.RelayReply(dimcount).Out2)
                        dataout(63 + 20 * dimcount) = vbLoByte(DALDARELDimData.RelayReply(dimcount).Out2)
                        dataout(64 + 20 * dimcount) = 0
                        dataout(65 + 20 * dimcount) = 0
                    End If

                End If
                If joinR Then
                    ' With joinR set, bytes 66 to 74 of the record are zeroed. Only the manual
                    ' level at 75 and a masked flag byte at 76 are written, then 77 to 79 are
                    ' zeroed.
                    Array.Copy(New Byte(8) {}, 0, dataout, 66 + 20 * dimcount, 9)
                    If Val(DALDARELDimData.Revision) = 23 Or Val(DALDARELDimData.Revision) = 25 Then
                        dataout(75 + 20 * dimcount) = DALDARELDimData.DimmerReplyWM(dimcount).Manlvl
                        Dim Bits As Byte = 0
                        Bits = Bits Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWM16bit << 4)
                        Bits = Bits Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWMPriority << 2)
                        Bits = Bits Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWMBypass << 1)
                        Bits = Bits Or DALDARELDimData.DimmerReplyWM(dimcount).BitsWMBaseload
                        dataout(76 + 20 * dimcount) = Bits And &H8
                    Else
                        dataout(75 + 20 * dimcount) = DALDARELDimData.DimmerReply(dimcount).Manlvl
                        Dim Bits As Byte = 0
                        Bits = Bits Or (DALDARELDimData.RelayReply(dimcount).BitsRelayBackupLvl << 5)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).Bits16bit << 4)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).BitsPriority << 2)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).BitsBypass << 1)
                        Bits = Bits Or DALDARELDimData.DimmerReply(dimcount).BitsBaseload
                        dataout(76 + 20 * dimcount) = Bits And &H8
                    End If

                    Array.Copy(New Byte(2) {}, 0, dataout, 77 + 20 * dimcount, 3)

                Else
                    ' Without joinR, the channel gets the full settings block at its 20 × n
                    ' offset, in the same byte order as channel 0.
                    If Val(DALDARELDimData.Revision) = 23 Or Val(DALDARELDimData.Revision) = 25 Then
                        dataout(66 + 20 * dimcount) = DALDARELDimData.DimmerReplyWM(dimcount).Mode
                        dataout(67 + 20 * dimcount) = DALDARELDimData.DimmerReplyWM(dimcount).Curve
                        dataout(68 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(dimcount).Swlvl1)
                        dataout(69 + 20 * dimcount) = 0
                        dataout(70 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(dimcount).Minlvl)
                        dataout(71 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(dimcount).Maxlvl)
                        dataout(72 + 20 * dimcount) = DALDARELDimData.DimmerReplyWM(dimcount).valTin
                        dataout(73 + 20 * dimcount) = DALDARELDimData.DimmerReplyWM(dimcount).valTout
                        dataout(74 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(dimcount).Backlvl)
                        dataout(75 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReplyWM(dimcount).Manlvl)
                        Dim BitsWM As Byte = 0
                        BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWM16bit << 4)
                        BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWMPriority << 2)
                        BitsWM = BitsWM Or (DALDARELDimData.DimmerReplyWM(dimcount).BitsWMBypass << 1)
                        BitsWM = BitsWM Or DALDARELDimData.DimmerReplyWM(dimcount).BitsWMBaseload
                        dataout(76 + 20 * dimcount) = BitsWM
                    Else
                        dataout(66 + 20 * dimcount) = DALDARELDimData.DimmerReply(dimcount).Mode
                        dataout(67 + 20 * dimcount) = DALDARELDimData.DimmerReply(dimcount).Curve
                        dataout(68 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReply(dimcount).Swlvl1)
                        dataout(69 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.RelayReply(dimcount).Swlvl2)
                        dataout(70 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReply(dimcount).Minlvl)
                        dataout(71 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReply(dimcount).Maxlvl)
                        dataout(72 + 20 * dimcount) = DALDARELDimData.DimmerReply(dimcount).valTin
                        dataout(73 + 20 * dimcount) = DALDARELDimData.DimmerReply(dimcount).valTout
                        dataout(74 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReply(dimcount).Backlvl)
                        dataout(75 + 20 * dimcount) = Level_to_DMX(DALDARELDimData.DimmerReply(dimcount).Manlvl)
                        Dim Bits As Byte = 0
                        Bits = Bits Or (DALDARELDimData.RelayReply(dimcount).BitsRelayBackupLvl << 5)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).Bits16bit << 4)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).BitsPriority << 2)
                        Bits = Bits Or (DALDARELDimData.DimmerReply(dimcount).BitsBypass << 1)
                        Bits = Bits Or DALDARELDimData.DimmerReply(dimcount).BitsBaseload
                        dataout(76 + 20 * dimcount) = Bits
                    End If

                    'Bits R u G
                    Array.Copy(New Byte(2) {}, 0, dataout, 77 + 20 * dimcount, 3)
                End If
            Next

            ' Three option-relay records of eight bytes each start at 540, 548 and 556. The last
            ' ends at byte 563, matching the 564 bytes handed to Send.
            For cx As Int16 = 0 To 2
                ' The relay address sits in the low bits, with the backup level ORed in at bit 14
                ' and the manual level at bit 15, forming one 16-bit word. For example, address
                ' 100 with backup 1 and manual 0 gives 16484, written as 64 and 100.
                Dim tmp_Int As Integer = DALDARELDimData.OptionRelay(cx).Opt_Rel_Adr
                tmp_Int = tmp_Int Or DALDARELDimData.OptionRelay(cx).Opt_Rel_Backup_Lvl << 14
                tmp_Int = tmp_Int Or DALDARELDimData.OptionRelay(cx).Opt_Rel_Manual_Lvl << 15

                dataout(540 + 8 * cx) = vbHiByte(tmp_Int)
                dataout(541 + 8 * cx) = vbLoByte(tmp_Int)
                dataout(542 + 8 * cx) = vbHiByte(DALDARELDimData.OptionRelay(cx).Opt_Rel_Lvl)
                dataout(543 + 8 * cx) = vbLoByte(DALDARELDimData.OptionRelay(cx).Opt_Rel_Lvl)
                ' The relay's maximum current fills two bytes, and the record ends with two zero
                ' bytes.
                dataout(544 + 8 * cx) = vbHiByte(DALDARELDimData.OptionRelay(cx).valOpt_Rel_MaxCurr)
                dataout(545 + 8 * cx) = vbLoByte(DALDARELDimData.OptionRelay(cx).valOpt_Rel_MaxCurr)
                dataout(546 + 8 * cx) = 0
                dataout(547 + 8 * cx) = 0
            Next

            Try
                ' Mainform.updatestop is set before any network work starts, and it is not reset
                ' anywhere in this method.
                Mainform.updatestop = True
                ' A DALDARELReply passed as dest supplies the IP directly. Otherwise the IP is
                ' read from the tree: the parent node's text if there is a parent, or else the
                ' node's own text.
                If TypeOf dest Is DALDARELReply Then
                    devIP = prepare_to_parse(DirectCast(dest, DALDARELReply).IP)
                Else
                    If Not node.Parent Is Nothing Then
                        ' The tree text is split at spaces and its first word is taken as the IP.
                        ' Text beginning with "XML" gives no IP, which leaves devIP as Nothing.
                        If Not node.Parent.Text.StartsWith("XML") Then devIP = prepare_to_parse(node.Parent.Text.Split(" "c)(0))
                    Else
                        If Not node.Text.StartsWith("XML") Then devIP = prepare_to_parse(node.Text.Split(" "c)(0))
                    End If
                End If

                Dim addr As System.Net.IPEndPoint = Nothing
                ' A parse failure here is only logged and does not leave the outer Try, so addr
                ' stays Nothing and the send loop still runs.
                Try
                    addr = New System.Net.IPEndPoint(Net.IPAddress.Parse(prepare_to_parse(devIP)), 6454)
                Catch nexcp As System.NullReferenceException
                    CCoreHelper.DebugPrint("NullReferenceException 0x301AF: " & nexcp.ToString)
                Catch ex As Exception
                    CCoreHelper.DebugPrint("Exception 0x301B0: " & ex.ToString)
                End Try

                ' Each local address in alleaddr is tested against the destination's subnet, and
                ' each one that qualifies sends its own copy of the packet.
                For anx As Int16 = 0 To Mainform.alleaddr.Length - 1

                    Dim tmplocaliptree As Net.IPAddress = Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(anx).ipaddr))
                    Dim tmpnetmtree As Net.IPAddress = Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(anx).subnetaddr))
                    Dim tmpdestiptree As Net.IPAddress = Net.IPAddress.Parse(prepare_to_parse(devIP))
                    Dim tmplocaliplss As Net.IPAddress = DALDARELDimData.LocalIP

                    ' When the reply has no LocalIP, Exit Try leaves the outer Try at once.
                    ' Nothing is sent, no sound plays and sent stays False.
                    If tmplocaliplss Is Nothing Then
                        Exit Try
                    Else
                        ' Under wine, every local interface on the destination's subnet sends the
                        ' packet. Otherwise the interface must also equal the reply's LocalIP.
                        If Mainform.wine Then
                            If Mainform.SameSubnet(tmplocaliptree, tmpnetmtree, tmpdestiptree) Then

                                Using tmpclient As New System.Net.Sockets.UdpClient
                                ' ReuseAddress lets the bind to the local interface on port 6454
                                ' succeed even when another socket already holds that port. The
                                ' first 564 bytes of dataout are then sent to addr.
                                tmpclient.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                                Dim tmpep As New Net.IPEndPoint(Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(anx).ipaddr)), 6454)

                                tmpclient.Client.Bind(tmpep)
                                tmpclient.Send(dataout, 564, addr)
                                tmpclient.Close()
                                End Using

                            End If
                        Else

                            ' This is the same send as the wine branch, restricted to the
                            ' interface whose address equals the device's recorded LocalIP.
                            If (Mainform.SameSubnet(tmplocaliptree, tmpnetmtree, tmpdestiptree)) And tmplocaliplss.Equals(tmplocaliptree) Then

                                Using tmpclient As New System.Net.Sockets.UdpClient
                                tmpclient.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                                Dim tmpep As New Net.IPEndPoint(Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(anx).ipaddr)), 6454)

                                tmpclient.Client.Bind(tmpep)
                                tmpclient.Send(dataout, 564, addr)
                                tmpclient.Close()
                                End Using

                            End If
                        End If
                    End If
                Next


                ' This is reached when the loop completes without an exception, whether or not any
                ' interface matched, and sent then becomes True.
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
                ' The tooltip is set on the tree's currently selected node, which is not
                ' necessarily the node passed in.
                Mainform.TreeView1.SelectedNode.ToolTipText = "data requested"
                Mainform.PropertyGrid1.Refresh()

                sent = True
            Catch nexcp As System.NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0x301B1: " & nexcp.ToString)
                sent = False
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0x301B2: " & ex.ToString)
                sent = False
            End Try

            ' The report reads the remote-control state from the first child of the selected
            ' node's parent, then falls back to the selected node's own first child. It runs
            ' whether or not the send succeeded. Remote control off is reported as an update
            ' error, and a failed send as an update that cannot be done.
            If report Then
                Try
                    If DirectCast(Mainform.TreeView1.SelectedNode.Parent.Nodes.Item(0).Tag, DALDARELReply).ArtnetRemote_Control = anaus.off Then
                        CCoreHelper.Info(My.Resources.Strings.Str_Updatefehler_Remote_Steuerung_aus, 1500, Color.LightPink)
                    ElseIf Not sent Then
                        CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
                    Else : CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Color.LightGreen)
                    End If
                Catch ex As Exception
                    Try
                        If DirectCast(Mainform.TreeView1.SelectedNode.Nodes.Item(0).Tag, DALDARELReply).ArtnetRemote_Control = anaus.off Then
                            CCoreHelper.Info(My.Resources.Strings.Str_Updatefehler_Remote_Steuerung_aus, 1500, Color.LightPink)
                        ElseIf Not sent Then
                            CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
                        Else : CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Color.LightGreen)
                        End If
                    Catch ex2 As Exception
                        CCoreHelper.DebugPrint("Exception 0x301E9: " & ex.ToString)
                        CCoreHelper.Info("Error 0x301E9, check debug file", 1500, Color.LightPink)
                    End Try
                End Try
            End If
            DALDARELDimData = Nothing
            devIP = Nothing

        End If

        ' The method returns False when node.Tag held no reply, when LocalIP was missing, or when
        ' an exception was caught during sending.
        Return sent
    End Function

    ''' <summary>
    ''' The OEM code combines the high and low fields as hi × 256 + lo. For example, hi 1 and lo 2
    ''' give 258, and Send splits this back into bytes 14 and 15.
    ''' </summary>
    Public ReadOnly Property OEM() As OEM
        Get
            Return CType(valOemHi * 256 + valOem, OEM)
        End Get
    End Property

    ''' <summary>
    ''' Each MAC byte is written as two uppercase hex digits followed by a colon. Six bytes give 18
    ''' characters, and Remove(17, 1) drops the trailing colon, leaving a form like
    ''' "AA:BB:CC:DD:EE:FF".
    ''' </summary>
    Public ReadOnly Property MAC() As String

        Get
            Dim tmpstr As String = Nothing
            For Each b As Byte In valMACBytes
                tmpstr += b.ToString("X2") & ":"
            Next

            Return tmpstr.Remove(17, 1)

        End Get

    End Property

    <Description("")> _
    <Category("1. Allgemeine Einstellungen")> _
    <Browsable(True)> _
    Public Property IP() As String
        Get
            Dim adr() As Byte = valIP.GetAddressBytes

            Dim tmpstr As String = ""

            For i As Int16 = 0 To 3
                If adr(i) < 10 Then tmpstr &= "0"
                If adr(i) < 100 Then tmpstr &= "0"
                tmpstr &= adr(i).ToString
                If Not i = 3 Then tmpstr &= "."
            Next

            Return tmpstr
        End Get
        Set(ByVal value As String)
            ' If the input cannot be parsed, an ArgumentOutOfRangeException with a localized
            ' message is thrown and valIP keeps its previous value.
            Dim tmpip As String = prepare_to_parse(value)
            Try
                valIP = System.Net.IPAddress.Parse(tmpip)
            Catch Excp As Exception
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_IP, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
            End Try
        End Set
    End Property

    <Description("")> _
    <Category("Reports")> _
    <Browsable(True)> _
    Public Property Revision() As String
        Get
            ' The revision is kept as raw text. Send reads it with Val and compares the result
            ' with 23 and 25 to choose the packet layout.
            Return valRevision
        End Get
        Set(ByVal value As String)
            valRevision = value
        End Set
    End Property

    <Description("")> _
    <Category("Reports")> _
    <Browsable(True)> _
    Public Property Pin() As String
        Get
            Return valPin.ToString
        End Get
        Set(ByVal value As String)
            ' Val keeps only the leading number. For example, "12ab" becomes 12 and "abc" becomes
            ' 0, so no input is rejected here.
            valPin = Val(value)
        End Set
    End Property

    Public Property Dimmer_Type_alt() As DimmerType_alt
        Get
            Return valDimmer_Type_alt
        End Get
        Set(ByVal value As DimmerType_alt)
            ' Each Dimmer_Type setter casts the same numeric value into the other two enum fields.
            ' Whichever view is edited, Send sees the change through Dimmer_Type_neu.
            valDimmer_Type_alt = value
            valDimmer_Type_neu = CType(value, DimmerType_neu)
            valDimmer_Type_shuttle = CType(value, DimmerType_shuttle)
        End Set
    End Property

    Public Property Dimmer_Type_neu() As DimmerType_neu
        Get
            Return valDimmer_Type_neu
        End Get
        Set(ByVal value As DimmerType_neu)
            ' Setting the _neu view updates the _alt and _shuttle fields to the same number.
            valDimmer_Type_neu = value
            valDimmer_Type_alt = CType(value, DimmerType_alt)
            valDimmer_Type_shuttle = CType(value, DimmerType_shuttle)
        End Set
    End Property

    Public Property Dimmer_Type_shuttle() As DimmerType_shuttle
        Get
            Return valDimmer_Type_shuttle
        End Get
        Set(ByVal value As DimmerType_shuttle)
            ' Setting the shuttle view likewise updates the other two fields by casting.
            valDimmer_Type_shuttle = value
            valDimmer_Type_neu = CType(value, DimmerType_neu)
            valDimmer_Type_alt = CType(value, DimmerType_alt)
        End Set
    End Property

    'Line 1
    Public ReadOnly Property NonDim1_exist() As Boolean
        Get
            Return valNonDim1_exist
        End Get
    End Property

    'Line 2
    Public ReadOnly Property NonDim2_exist() As Boolean
        Get
            Return valNonDim2_exist
        End Get
    End Property

    'Line 3
    Public ReadOnly Property NonDim3_exist() As Boolean
        Get
            Return valNonDim3_exist
        End Get
    End Property

    ''' <summary>
    ''' Phase connections are stored without any range check. Send writes them only in the non-WM
    ''' layout, as bytes 18 to 23.
    ''' </summary>
    Public Property Phase_Conn1() As Phase_conn
        Get
            Return valPhase_Conn1
        End Get
        Set(ByVal value As Phase_conn)
            valPhase_Conn1 = value
        End Set
    End Property

    Public Property Phase_Conn2() As Phase_conn
        Get
            Return valPhase_Conn2
        End Get
        Set(ByVal value As Phase_conn)
            valPhase_Conn2 = value
        End Set
    End Property

    Public Property Phase_Conn3() As Phase_conn
        Get
            Return valPhase_Conn3
        End Get
        Set(ByVal value As Phase_conn)
            valPhase_Conn3 = value
        End Set
    End Property

    Public Property Nom_Line_Voltage1() As Integer
        Get
            Return valNom_Line_Voltage1
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0..300 are rejected. The exception names the line and the allowed
            ' range. Send writes the value as two bytes at 26 and 27, so 230 goes out as 0 and
            ' 230.
            If value < 0 Or value > 300 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Nom_Line_Voltage & " 1 (V)", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..300")
            valNom_Line_Voltage1 = value
        End Set
    End Property

    Public Property Nom_Line_Voltage2() As Integer
        Get
            Return valNom_Line_Voltage2
        End Get
        Set(ByVal value As Integer)
            If value < 0 Or value > 300 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Nom_Line_Voltage & " 2 (V)", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..300")
            valNom_Line_Voltage2 = value
        End Set
    End Property

    Public Property Nom_Line_Voltage3() As Integer
        Get
            Return valNom_Line_Voltage3
        End Get
        Set(ByVal value As Integer)
            If value < 0 Or value > 300 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Nom_Line_Voltage & " 3 (V)", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..300")
            valNom_Line_Voltage3 = value
        End Set
    End Property

    Public Property Line_Max_Current1() As Byte
        Get
            Return valLine_Max_Current1
        End Get
        Set(ByVal value As Byte)
            ' The value is limited to 0..80, and Send writes it as a single byte at 32 in the
            ' non-WM layout.
            If value < 0 Or value > 80 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Line_Max_Current & " L1 (A)", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..80")
            valLine_Max_Current1 = value
        End Set
    End Property

End Class

End Namespace
