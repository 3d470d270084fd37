' Decodes one raw device reply buffer into the typed fields of a partial class that also
' implements ICustomTypeDescriptor. The constructor pads the incoming bytes into a fixed 1501-byte
' buffer and then reads every setting from a fixed offset: single bytes, 16- and 32-bit values
' through Mainform helpers, four-byte IPv4 addresses, fixed-width ASCII strings, and bit fields
' masked out of 16-bit flag words. Related groups (DMX ports, buffers, timeouts, PSU outputs, info
' blocks) go to helper objects that get the same padded buffer, some with an index or offset and
' some with this reply. Many bytes are decoded twice into paired fields of different enum types.
Imports System.ComponentModel
Imports System.Text
Imports System.Net

Namespace Protocol
    Partial Public Class DALDARELReply
        Implements ICustomTypeDescriptor




        ''' <summary>
        ''' The input may be at most 1501 bytes, or the Array.Copy below throws. A shorter input is
        ''' zero-padded, so offsets past its end read as 0 rather than throwing.
        ''' </summary>
        Public Sub New(ByVal data As Byte())
            ' Keeps the caller's unpadded array. From here on the parameter name points at the
            ' padded copy, and every later read uses that copy.
            Me.data = data
            Dim e As Encoding = Encoding.ASCII
            Dim datacopy As Byte() = New Byte(1500) {}
            Array.Copy(data, datacopy, data.Length)
            data = datacopy

            Me.timestamp = Mainform.MakeInt32(data, 1487)

            valMAC = New Byte(5) {}
            Array.Copy(data, 236, valMAC, 0, 6)

            valArtID = e.GetString(data, 0, 8)
            Me.valOpCode = Mainform.MakeInt16(data, 8)
            ' Firmware version is read big-endian from bytes 10 and 11. For example, bytes 0x01
            ' and 0x2C give 256 + 44 = 300.
            Me.valFWVersion = (CInt(data(10) * 256 + CInt(data(11))))
            Me.valArtNetwork = data(12)

            ' tmp is reused for each later four-byte IPv4 address, with the next copy overwriting
            ' it. The device IP alone uses its own array, tmp2.
            Dim tmp As Byte() = New Byte(3) {}

            Dim tmp2 As Byte() = New Byte(3) {}
            Array.Copy(data, 16, tmp2, 0, 4)
            Me.valIP = New IPAddress(tmp2)

            Array.Copy(data, 20, tmp, 0, 4)
            Me.valSubn = New IPAddress(tmp)
            Array.Copy(data, 24, tmp, 0, 4)
            Me.valGW = New IPAddress(tmp)

            Array.Copy(data, 812, tmp, 0, 4)
            Me.valDNS = New IPAddress(tmp)
            Array.Copy(data, 816, tmp, 0, 4)
            Me.valBroker_IP = New IPAddress(tmp)

            Me.valOemHi = data(14)
            Me.valoem = data(15)

            Me.valNet_Ipmode = data(28)

            ' Byte 29 feeds two fields and byte 30 feeds two more, so each pair always starts from
            ' the same value.
            Me.valNwprot = data(29)
            Me.valNwprotGMA = data(29)
            Me.valNwprot_Send = data(30)
            Me.valNwprotGMA_Send = data(30)
            Me.valNet_TXRate = data(31)
            Me.valNet_Timeout = Mainform.MakeInt16(data, 32)
            Me.valDmx_tx_Breaklen = Mainform.MakeInt16(data, 34)
            Me.valDmx_tx_Marklen = Mainform.MakeInt16(data, 36)


            ' The DMX outputs start at offset 118 and the buffers at 38, each 10 bytes apart.
            ' Output 7 starts at 118 + 70 = 188 and buffer 7 at 108. If any helper constructor in
            ' this block throws, the catch reads 33 16-bit values from offsets 38, 40 … 102 (38 +
            ' 32 × 2) instead.
            Try
                Me.valDMX_in = New DMXInProperty(8) {}
                For i As Short = 0 To 7
                    Me.valDMX_in(i) = New DMXInProperty(i, data)
                Next

                Me.valDMX_out = New DMXOutProperty(7) {}
                For i As Short = 0 To 7
                    Me.valDMX_out(i) = New DMXOutProperty(118 + i * 10, data, Me)
                Next
                Me.valBuffers = New BufferProperty(7) {}
                For i As Short = 0 To 7
                    Me.valBuffers(i) = New BufferProperty(38 + i * 10, data, Me)
                Next


                Me.valMG_Timeouts = New MG_Timeouts(data)
                Me.valRC_Timeouts = New RC_Timeouts(data)
                Me.valDMX_OutputBehaviour = New DMX_OutputBehaviour(data)
                Me.valPDim_OutputBehaviour = New PDim_OutputBehaviour(data)

            Catch ex As Exception

                For i As Short = 0 To 32
                    Me.valUnivList(i) = Mainform.MakeInt16(data, (38 + i * 2))
                Next
            End Try

            ' Byte 198 holds two 4-bit values. For example, 0x52 gives default screen 2 (low
            ' nibble) and screen number 5 (high nibble).
            Me.valDefault_Screen = CByte(data(198) And 15)
            Me.valdefaultScreenNumber = CByte((data(198) And 240) >> 4)

            Me.valScrsave_Time = data(199)
            Me.valMenutmo_Time = data(200)
            Me.valRemote_Timeout = data(201)
            Array.Copy(data, 202, tmp, 0, 4)
            Me.valRemote_IP = New IPAddress(tmp)

            Me.valSlow_Dmx = data(206)


            ' Byte 207 is stored three times: as two different enums and as the raw byte.
            Me.valFilter_config = CType(data(207), Filter_config)
            Me.valFilter_config_en = CType(data(207), Filter_config_en)
            Me.valFilterEna_MG2 = data(207)
            Me.valThis_Station = data(208)
            ' The PIN is six ASCII characters at offset 209. Any lower-case or whitespace
            ' character sets oldpin and keeps the raw text in strOldPinMG. Val then parses only
            ' the leading number, so "1234  " flags oldpin and still yields 1234.
            Me.strPinMG = e.GetString(data, 209, 6)
            Dim tmpPinArray() As Char = Me.strPinMG.ToCharArray
            For i As Short = 0 To tmpPinArray.Length - 1S
                If Char.IsLower(tmpPinArray(i)) = True Or Char.IsWhiteSpace(tmpPinArray(i)) = True Then
                    Me.oldpin = True
                    Me.strOldPinMG = Me.strPinMG
                    Exit For
                End If
            Next
            Me.valPinMG = Val(Me.strPinMG)

            Dim tmp_Gpflags As Int32

            Me.valDP_Buffer_Mode = data(229)
            ' Word 230 is a set of single-bit flags. Each flag is masked and shifted down to 0 or
            ' 1 before the enum cast. For example, flags 0x0048 set bit 3 (Art-Net remote) and bit
            ' 6, and bit 6 turns on both JoinSettings and TermPort6.
            tmp_Gpflags = Mainform.MakeInt16(data, (230))
            ' Both profiles are always reset to _0, whatever the buffer holds.
            Me.valMPRMProfile = MPRMProfile._0
            Me.valMg2Profile = MG2Profile._0
            Me.valLED_Linear = CType(tmp_Gpflags And 1, curve)
            Me.valLED_Linear_en = CType(tmp_Gpflags And 1, curve_en)

            Me.valLED_Sync = CType((tmp_Gpflags And 2) >> 1, anaus)
            Me.valLED_Sync_en = CType((tmp_Gpflags And 2) >> 1, onoff)
            ' Bit 2 is stored as a plain number without an enum cast.
            Me.valScr_Events = (tmp_Gpflags And 4) >> 2
            Me.valScr_Events_en = (tmp_Gpflags And 4) >> 2

            Me.valArtnetRemote_Ctl = CType((tmp_Gpflags And 8) >> 3, anaus)
            Me.valArtnetRemote_Ctl_en = CType((tmp_Gpflags And 8) >> 3, onoff)
            Me.valDEMO_Mode = CType((tmp_Gpflags And 16) >> 4, anaus)
            Me.valDEMO_Mode_en = CType((tmp_Gpflags And 16) >> 4, onoff)
            Me.valFreqControl = CType((tmp_Gpflags And 32) >> 5, anaus)
            Me.valFreqControl_en = CType((tmp_Gpflags And 32) >> 5, onoff)
            Me.valJoinSettings = CType((tmp_Gpflags And 64) >> 6, anaus)
            Me.valJoinSettings_en = CType((tmp_Gpflags And 64) >> 6, onoff)
            ' Bits 6 and 7 each drive two settings, so those pairs can never differ.
            Me.valTermPort6 = CType((tmp_Gpflags And 64) >> 6, anaus)
            Me.valTermPort6_en = CType((tmp_Gpflags And 64) >> 6, onoff)
            Me.valJoinDMX = CType((tmp_Gpflags And 128) >> 7, anaus)
            Me.valJoinDMX_en = CType((tmp_Gpflags And 128) >> 7, onoff)
            Me.valTermPort7 = CType((tmp_Gpflags And 128) >> 7, anaus)
            Me.valTermPort7_en = CType((tmp_Gpflags And 128) >> 7, onoff)
            Me.valLightAutoSwitch = CType((tmp_Gpflags And 256) >> 8, anaus)
            Me.valLightAutoSwitch_en = CType((tmp_Gpflags And 256) >> 8, onoff)
            Me.valMA_RemoteCtl = CType((tmp_Gpflags And 512) >> 9, anaus)
            Me.valMA_RemoteCtl_en = CType((tmp_Gpflags And 512) >> 9, onoff)

            Me.valSendACNDraft = CType((tmp_Gpflags And 1024) >> 10, anaus)
            Me.valSendACNDraft_en = CType((tmp_Gpflags And 1024) >> 10, onoff)
            Me.valDiscoveryAutoSwitch = CType((tmp_Gpflags And 2048) >> 11, anaus)
            Me.valDiscoveryAutoSwitch_en = CType((tmp_Gpflags And 2048) >> 11, onoff)
            Me.valArtnet_as_BC = CType((tmp_Gpflags And 4096) >> 12, anaus)
            Me.valArtnet_as_BC_en = CType((tmp_Gpflags And 4096) >> 12, onoff)
            Me.valPatching = CType((tmp_Gpflags And 8192) >> 13, anaus)
            Me.valPatching_en = CType((tmp_Gpflags And 8192) >> 13, onoff)
            Me.valMultiUniv = CType((tmp_Gpflags And 16384) >> 14, onoff)
            Me.valStaticFilter = CType((tmp_Gpflags And 32768) >> 15, anaus)
            Me.valStaticFilter_en = CType((tmp_Gpflags And 32768) >> 15, onoff)

            ' Keeps only the top two bits of byte 231 without shifting, so the result is 0, 64,
            ' 128 or 192.
            Me.valjoinbits = data(231) And 192

            ' Word 232 holds the network flags. Bits 4 and 5 form a 2-bit RDM-over-Ethernet field
            ' (0–3), and bits 12–14 form a 3-bit fan field (0–7). For example, 0x3000 gives fan
            ' value 3.
            tmp_Gpflags = Mainform.MakeInt16(data, 232)
            Me.valSetEtherMedia = CType(tmp_Gpflags And 1, autoneg)
            Me.valSetEtherMedia_en = CType(tmp_Gpflags And 1, autoneg)
            Me.valFullDuplex = CType((tmp_Gpflags And 2) >> 1, fulldup)
            Me.valNet_Speed = CType((tmp_Gpflags And 4) >> 2, netspeed)
            Me.valmDNS_on = CType((tmp_Gpflags And 8) >> 3, onoff)
            Me.valRDM_over_Eth = CType((tmp_Gpflags And 48) >> 4, RDMoverEth)
            Me.valRDM_over_Eth_en = CType((tmp_Gpflags And 48) >> 4, RDMoverEth_en)
            Me.valTelnet_on = CType((tmp_Gpflags And 64) >> 6, onoff)

            Me.valFTP = CType((tmp_Gpflags And 128) >> 7, onoff)

            Me.valSend_ChkSOff = (tmp_Gpflags And 256) >> 8
            Me.valRecv_ChkSOff = (tmp_Gpflags And 512) >> 9
            Me.valFrontLED = (tmp_Gpflags And 1024) >> 10
            Me.valDNS_SD_on = (tmp_Gpflags And 2048) >> 11
            Me.valFanControl = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControl)
            ' Each fan decoding folds certain raw codes into one value. Auto2/Auto3 become Auto1,
            ' High2/High3 become Medium2, and the two combined MGneu flag sets become Full. The WM
            ' variant below is stored unchanged.
            If Me.valFanControl = FanControl.Auto2 Or Me.valFanControl = FanControl.Auto3 Then
                Me.valFanControl = FanControl.Auto1
            End If
            Me.valFanControl_RM = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControl_RM)
            If Me.valFanControl_RM = FanControl_RM.High2 Or Me.valFanControl_RM = FanControl_RM.High3 Then
                Me.valFanControl_RM = FanControl_RM.Medium2
            End If
            Me.valFanControl_en = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControl_en)
            If Me.valFanControl_en = FanControl_en.Auto2 Or Me.valFanControl_en = FanControl_en.Auto3 Then
                Me.valFanControl_en = FanControl_en.Auto1
            End If
            Me.valFanControl_RM_en = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControl_RM_en)
            If Me.valFanControl_RM_en = FanControl_RM_en.High2 Or Me.valFanControl_RM_en = FanControl_RM_en.High3 Then
                Me.valFanControl_RM_en = FanControl_RM_en.Medium2
            End If
            Me.valFanControlMGneu = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControlMGneu)
            If Me.valFanControlMGneu = (FanControlMGneu.lownoise Or FanControlMGneu.cool) Or _
                Me.valFanControlMGneu = (FanControlMGneu.silent Or FanControlMGneu.lownoise Or FanControlMGneu.cool) Then
                Me.valFanControlMGneu = FanControlMGneu.Full
            End If
            Me.valFanControlMGneu_en = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControlMGneu_en)
            If Me.valFanControlMGneu_en = (FanControlMGneu_en.lownoise Or FanControlMGneu_en.cool) Or _
                Me.valFanControlMGneu_en = (FanControlMGneu_en.silent Or FanControlMGneu_en.lownoise Or FanControlMGneu_en.cool) Then
                Me.valFanControlMGneu_en = FanControlMGneu_en.Full
            End If
            Me.valFanControlWM = CType((tmp_Gpflags And (4096 + 8192 + 16384)) >> 12, FanControl_WM)
            Me.valDebug = (tmp_Gpflags And 32768) >> 15
            ' Word 234 is read three times: as the numeric PIN and as two remote-protocol enums.
            Me.valPin = Mainform.MakeInt16(data, 234)

            ' A PIN of 0 is shown as the localized "off" resource string; any other PIN is shown
            ' as its decimal text.
            If valPin = 0 Then
                strPin = My.Resources.Strings.Str_off1
            Else : strPin = Me.valPin.ToString
            End If

            Me.valRemoteProt = CType(Mainform.MakeInt16(data, 234), MG_Remote_Prot)
            Me.valRemoteProt_en = CType(Mainform.MakeInt16(data, 234), MG_Remote_Prot_en)
            ' Single settings read from scattered offsets. The two PSU voltage strings are five
            ' ASCII characters each, at 372 and 666.
            Me.valCMOS_RAM = Mainform.MakeInt16(data, 358)
            Me.valContrast = data(658)
            Me.valInput_Voltage1_PSU = e.GetString(data, 372, 5)
            Me.valInput_Voltage2_PSU = e.GetString(data, 666, 5)

            Me.valOverCurrent_OffTime_PSU = CType(data(661), Off_Time)
            Me.valWarntemp = data(672)
            Me.valOfftemp = data(673)

            ' Output 0 uses the constructor without an index, while outputs 1–3 pass their index.
            Me.valPSU_Output = New PSU_Output(3) {}
            Me.valPSU_Output(0) = New PSU_Output(data)
            For i As Short = 1 To 3
                Me.valPSU_Output(i) = New PSU_Output(i, data)
            Next

            Me.valRDM_Discovery_Time = Mainform.MakeInt16(data, 786)

            Me.valRDM_Options = CType(Mainform.MakeInt16(data, 788), RDMOpt)
            Me.valDMX_tx_Protlen = Mainform.MakeInt16(data, 790)
            Me.valNet_txProtlen = Mainform.MakeInt16(data, 792)
            ' Each info block gets the whole padded buffer and reads its own offsets.
            Me.valhardwareinfo = New HardwareInfo(data)
            Me.valsoftwareinfo = New SoftwareInfo(data)
            Me.valcountersinfo = New CountersInfo(data)
            Me.valNetworkinfo = New NetworkInfo(data)
            Me.valAllCountersInfo = New AllCountersInfo(data)
            ' Bytes 216–228 hold the SLX menu settings. Dimmode is the only 16-bit value here
            ' (offset 220). Bytes 217–219, 220 and 222 each feed a pair of differently typed
            ' fields.
            Me.valSL_Mode = data(216)
            Me.valSlx_Menucfg_Outbuf = CType(data(217), Slx_Menucfg_Outbuf)
            Me.valSlx_Menucfg_Outbuf_en = CType(data(217), Slx_Menucfg_Outbuf_en)
            Me.valSlx_Menucfg_Savemode = CType(data(218), anaus)
            Me.valSlx_Menucfg_Savemode_en = CType(data(218), onoff)
            Me.valSlx_Menucfg_Savebuf = CType(data(219), Slx_Menucfg_Savebuf)
            Me.valSlx_Menucfg_Savebuf_en = CType(data(219), Slx_Menucfg_Savebuf_en)
            Me.valSlx_Menucfg_Dimmode = CType(Mainform.MakeInt16(data, 220), dimmode)
            Me.valSlx_Menucfg_Dimmode_en = CType(Mainform.MakeInt16(data, 220), dimmode_en)
            Me.valSlx_Menucfg_Trigger = CType(data(222), anaus)
            Me.valSlx_Menucfg_Trigger_en = CType(data(222), onoff)
            Me.valSlx_Menucfg_Time_in = data(223)
            Me.valSlx_Menucfg_Time_out = data(224)
            Me.valSlx_Menucfg_Dimtime_in = data(225)
            Me.valSlx_Menucfg_Dimtime_out = data(226)
            Me.valSlx_Menucfg_Dimmtmo = data(227)
            Me.valSlx_Menucfg_SLPagetmo = data(228)


            Dim ippart() As Byte = New Byte(3) {}
            Array.Copy(data, 794, ippart, 0, 4)
            Me.valSyslog_IP = New IPAddress(ippart)
            Me.valSyslog_Port = Mainform.MakeInt16(data, 798)


            ' Word 800 packs the log priority into bits 0–2 and the targets into bits 4–8. For
            ' example, 53 (0x35) gives priority 53 And 7 = 5 and targets (53 And 496) >> 4 = 3.
            tmp_Gpflags = Mainform.MakeInt16(data, 800)

            Me.valLog_Priority = CType(tmp_Gpflags And 7, LogPriority)
            Me.valLogTargets = CType((tmp_Gpflags And 496) >> 4, LogTargets)
            Me.valLogSources = CType(Mainform.MakeInt32(data, 802), LogSources)


            ' Word 806 is read twice: bit 3 is the Art-Net 4 switch and bits 4–5 select the
            ' additional light-protocol IP (0–3).
            Me.valArtnet4 = CType((Mainform.MakeInt16(data, 806) And 8) >> 3, onoff)
            Me.valArtnet_2nd_IP = CType((Mainform.MakeInt16(data, 806) And 48) >> 4, AdditionalLightProtIP)

            Me.valBroker_Port = Mainform.MakeInt16(data, 820)

            ' Fixed-width ASCII fields laid end to end: 830 + 256 = 1086, 1086 + 256 = 1342, and
            ' the scope ends at 1406. GetString does not trim, so unused trailing zero bytes stay
            ' in the strings as NUL characters.
            Me.valDomain = e.GetString(data, 830, 256)
            Me.valBroker_Domain = e.GetString(data, 1086, 256)
            Me.valScope = e.GetString(data, 1342, 64)
        End Sub

    End Class
End Namespace
