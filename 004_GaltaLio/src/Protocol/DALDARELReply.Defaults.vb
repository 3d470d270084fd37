' Builds a DALDARELReply pre-filled with per-device defaults. The constructor picks one of six
' branches by the OEM code. Inside some branches it refines break and mark lengths and other
' settings by the board revision string. Each branch assigns the val-prefixed fields, creates the
' per-port DMX input, output and buffer objects where that device has them, and builds the
' hardware, software, counters, network and all-counters info objects from the same OEM code and
' revision. Values come only from constants and the two arguments. An OEM code that matches no
' case leaves every field at its declared initializer.
Imports System.Net

Namespace Protocol
Partial Public Class DALDARELReply
    Implements System.ComponentModel.ICustomTypeDescriptor

    #Region "Common Fields"

    ''' <summary>
    ''' Visual Basic declares the upper index, not the length, so this holds 1501 bytes, indices 0
    ''' to 1500. The constructor does not touch it.
    ''' </summary>
    Dim data(1500) As Byte

    ''' <summary>
    ''' Starts at "0" and keeps it only when the OEM code matches none of the constructor's cases;
    ''' each of the six handled cases copies the boardrev argument into it.
    ''' </summary>
    Public valBoard_Revision As String = "0"

    ''' <summary>
    ''' Default empty. Only the master gate branch for board revisions other than "4" and "54" sets
    ''' it, to six spaces, together with oldpin.
    ''' </summary>
    Dim strOldPinMG As String = String.Empty
    ''' <summary>
    ''' Becomes True only in that same master gate branch, so for every other OEM and revision it
    ''' stays False.
    ''' </summary>
    Public oldpin As Boolean = False

    ''' <summary>
    ''' Upper bound 32 gives 33 elements, index 0 to 32. All start at zero because the constructor
    ''' never assigns them.
    ''' </summary>
    Public valUnivList(32) As Integer

    #End Region

    ''' <summary>
    ''' The OEM code selects the branch and is also split into the two OEM identity byte fields.
    ''' Boardrev is compared as text in Select Case, read as a number through Val or CInt in two
    ''' branches, and passed to HardwareInfo. A field the chosen branch does not assign keeps its
    ''' declared initializer, so a new setting must be added to each branch that needs it.
    ''' </summary>
    Public Sub New(ByVal _oem As Integer, ByVal boardrev As String)
        ' There is no Case Else. An unknown code exits with all fields at their initializers,
        ' including valBoard_Revision at "0".
        Select Case _oem
            Case GaltaLio.Protocol.OEM.OemMasterPort
                ' New Byte(5) makes six zero bytes, indices 0 to 5.
                valMAC = New Byte(5) {}
                valOpCode = 19538
                valFWVersion = 270
                valArtNetwork = 0
                ' IPAddress(0) yields the all-zero address, used here for IP, subnet, gateway, DNS
                ' and broker alike.
                valIP = New IPAddress(0)
                valSubn = New IPAddress(0)
                valGW = New IPAddress(0)
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                ' The VBHLP32 helpers split the OEM code into a high and a low part, and CByte
                ' narrows each part into its own field.
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valNet_Ipmode = 1
                valNwprot = 4
                valNwprotGMA = 4
                valNwprot_Send = 4
                valNwprotGMA_Send = 4
                valNet_TXRate = 7
                valNet_Timeout = 8
                ' The revision is matched as exact text. "13" and "14" get the short 20 and 2
                ' timing, while "12", "013" or " 14" fall to Case Else and get 200 and 20.
                Select Case boardrev
                    Case "14"
                        valDmx_tx_Breaklen = 20
                        valDmx_tx_Marklen = 2
                    Case "13"
                        valDmx_tx_Breaklen = 20
                        valDmx_tx_Marklen = 2
                    Case Else
                        valDmx_tx_Breaklen = 200
                        valDmx_tx_Marklen = 20
                End Select
                ' Ports 0 to 7 each get their own input, output and buffer object, built from the
                ' port index and the OEM code.
                valDMX_in = New DMXInProperty(8) {}
                For i As Short = 0 To 7
                    valDMX_in(i) = New DMXInProperty(i, _oem)
                Next
                valDMX_out = New DMXOutProperty(7) {}
                For i As Short = 0 To 7
                    valDMX_out(i) = New DMXOutProperty(i, _oem)
                Next
                valBuffers = New BufferProperty(7) {}
                For i As Short = 0 To 7
                    ' Me is passed while the constructor is still running. Each buffer therefore
                    ' sees this object with only the fields assigned above; the assignments below
                    ' have not happened yet.
                    valBuffers(i) = New BufferProperty(i, _oem, Me)
                Next
                valDMX_OutputBehaviour = New DMX_OutputBehaviour(_oem)
                valDefault_Screen = 0
                valdefaultScreenNumber = 0
                valScrsave_Time = 7
                valMenutmo_Time = 2
                ' Most feature switches come in pairs, a value field and a matching _en field, and
                ' both are set to the same state. For example, both are on for screen events and
                ' remote control, and both are off for demo mode.
                valLED_Linear = curve.linear
                valLED_Linear_en = curve_en.linear
                valLED_Sync = anaus.off
                valLED_Sync_en = onoff.off
                valScr_Events = anaus._on
                valScr_Events_en = onoff._on
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valDEMO_Mode = anaus.off
                valDEMO_Mode_en = onoff.off
                valFreqControl = anaus.off
                valFreqControl_en = onoff.off
                valJoinSettings = anaus.off
                valJoinSettings_en = onoff.off
                valTermPort6 = anaus.off
                valTermPort6_en = onoff.off
                valJoinDMX = anaus.off
                valJoinDMX_en = onoff.off
                valTermPort7 = anaus.off
                valTermPort7_en = onoff.off
                valLightAutoSwitch = anaus.off
                valLightAutoSwitch_en = onoff.off
                valMA_RemoteCtl = anaus.off
                valMA_RemoteCtl_en = onoff.off
                valSendACNDraft = anaus.off
                valSendACNDraft_en = onoff.off
                valDiscoveryAutoSwitch = anaus.off
                valDiscoveryAutoSwitch_en = onoff.off
                valArtnet_as_BC = anaus.off
                valArtnet_as_BC_en = onoff.off
                valPatching = anaus.off
                ' Set to _n here, as in every branch except the rail controller.
                valArtnet_2nd_IP = AdditionalLightProtIP._n
                valPatching_en = onoff.off
                valMultiUniv = onoff.off
                valStaticFilter = anaus.off
                valStaticFilter_en = onoff.off
                valFullDuplex = fulldup.half
                valNet_Speed = netspeed.slow
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valTelnet_on = onoff.off
                valFTP = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                valFrontLED = LED_Mute.LED_MuteOn
                valFanControl = GaltaLio.Protocol.FanControl.Off
                valFanControl_en = GaltaLio.Protocol.FanControl_en.Off
                valFanControl_RM = GaltaLio.Protocol.FanControl_RM.Off
                valFanControl_RM_en = GaltaLio.Protocol.FanControl_RM_en.Off
                valFanControlWM = FanControl_WM.Off
                valDebug = onoff.off
                valPin = 0
                ' The PIN display text comes from the string resources while the numeric PIN is
                ' zero.
                strPin = My.Resources.Strings.Str_off1
                valCMOS_RAM = 0
                valContrast = 50
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valDMX_tx_Protlen = 512
                valBoard_Revision = boardrev
                ' The info objects are built from the same OEM code, and hardware info also from
                ' the revision, so they match the branch chosen above.
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                valNet_txProtlen = 512
                ' Port 514 is the standard syslog UDP port. The address assigned here differs from
                ' the syslog address the other branches set.
                valSyslog_IP = New IPAddress(New Byte() {2, 2, 2, 254})
                valSyslog_Port = 514
                valLog_Priority = LogPriority._EMERGENCY
                valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                valArtnet4 = onoff.off
                ' Twelve source flags are combined with Or, _p00 to _p06 and _p16 to _p20; any
                ' flag not named stays clear. Priority starts at _EMERGENCY, and a LogTargets
                ' value of 0 has no target flag set.
                valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20

            ' The power-supply variant repeats the master port defaults and adds PSU settings. It
            ' does not assign valFTP, valMultiUniv, the RM fan fields or valFanControlWM, so those
            ' keep their initializers.
            Case GaltaLio.Protocol.OEM.OemMasterPortPs
                valMAC = New Byte(5) {}
                valOpCode = 19538
                valFWVersion = 270
                valArtNetwork = 0
                valIP = New IPAddress(0)
                valSubn = New IPAddress(0)
                valGW = New IPAddress(0)
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valNet_Ipmode = 1
                valNwprot = 4
                valNwprotGMA = 4
                valNwprot_Send = 4
                valNwprotGMA_Send = 4
                valNet_TXRate = 7
                valNet_Timeout = 8
                ' Same exact-text revision match as the master port branch: only "13" and "14" get
                ' 20 and 2.
                Select Case boardrev
                    Case "14"
                        valDmx_tx_Breaklen = 20
                        valDmx_tx_Marklen = 2
                    Case "13"
                        valDmx_tx_Breaklen = 20
                        valDmx_tx_Marklen = 2
                    Case Else
                        valDmx_tx_Breaklen = 200
                        valDmx_tx_Marklen = 20
                End Select
                valDMX_in = New DMXInProperty(8) {}
                For i As Short = 0 To 7
                    valDMX_in(i) = New DMXInProperty(i, _oem)
                Next
                valDMX_out = New DMXOutProperty(7) {}
                For i As Short = 0 To 7
                    valDMX_out(i) = New DMXOutProperty(i, _oem)
                Next
                valBuffers = New BufferProperty(7) {}
                For i As Short = 0 To 7
                    ' Same Me hand-off as the master port branch: the buffers see only the fields
                    ' set before this point.
                    valBuffers(i) = New BufferProperty(i, _oem, Me)
                Next
                valDMX_OutputBehaviour = New DMX_OutputBehaviour(_oem)
                valDefault_Screen = 0
                valdefaultScreenNumber = 0
                valScrsave_Time = 7
                valMenutmo_Time = 2
                valLED_Linear = curve.linear
                valLED_Linear_en = curve_en.linear
                valLED_Sync = anaus.off
                valLED_Sync_en = onoff.off
                valScr_Events = anaus._on
                valScr_Events_en = onoff._on
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valDEMO_Mode = anaus.off
                valDEMO_Mode_en = onoff.off
                valFreqControl = anaus.off
                valFreqControl_en = onoff.off
                valJoinSettings = anaus.off
                valJoinSettings_en = onoff.off
                valTermPort6 = anaus.off
                valTermPort6_en = onoff.off
                valJoinDMX = anaus.off
                valJoinDMX_en = onoff.off
                valTermPort7 = anaus.off
                valTermPort7_en = onoff.off
                valLightAutoSwitch = anaus.off
                valLightAutoSwitch_en = onoff.off
                valMA_RemoteCtl = anaus.off
                valMA_RemoteCtl_en = onoff.off
                valSendACNDraft = anaus.off
                valSendACNDraft_en = onoff.off
                valDiscoveryAutoSwitch = anaus.off
                valDiscoveryAutoSwitch_en = onoff.off
                valArtnet_as_BC = anaus.off
                valArtnet_as_BC_en = onoff.off
                valPatching = anaus.off
                valPatching_en = onoff.off
                valArtnet_2nd_IP = AdditionalLightProtIP._n
                valStaticFilter = anaus.off
                valStaticFilter_en = onoff.off
                valFullDuplex = fulldup.half
                valNet_Speed = netspeed.slow
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valTelnet_on = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                valFrontLED = LED_Mute.LED_MuteOn
                valFanControl = GaltaLio.Protocol.FanControl.Off
                valFanControl_en = GaltaLio.Protocol.FanControl_en.Off
                valDebug = onoff.off
                valPin = 0
                strPin = My.Resources.Strings.Str_off1
                valCMOS_RAM = 0
                valContrast = 50
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valBoard_Revision = boardrev
                valDMX_tx_Protlen = 512
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                ' The input voltages are stored as text; CStr(0) gives "0".
                valInput_Voltage1_PSU = CStr(0)
                valInput_Voltage2_PSU = CStr(0)
                valOverCurrent_OffTime_PSU = Off_Time._6
                ' The warning threshold of 75 sits below the off threshold of 80.
                valWarntemp = 75
                valOfftemp = 80
                ' Upper bound 3 gives four PSU outputs, index 0 to 3, all filled by the loop.
                valPSU_Output = New PSU_Output(3) {}
                For i As Short = 0 To 3
                    ' CInt needs a numeric revision string. "14" gives 14, while an empty or
                    ' non-numeric boardrev throws InvalidCastException here and aborts
                    ' construction.
                    valPSU_Output(i) = New PSU_Output(i, CInt(boardrev))
                Next
                valNet_txProtlen = 512
                valSyslog_IP = New IPAddress(New Byte() {2, 0, 0, 254})
                valSyslog_Port = 514
                valLog_Priority = LogPriority._EMERGENCY
                valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20
                valArtnet4 = onoff.off

            ' The master gate sets the settings shared by all its revisions around an inner
            ' revision switch. Only the Case Else revisions get DMX ports, buffers and timeouts
            ' from this constructor.
            Case GaltaLio.Protocol.OEM.OemDaldarelMasterGate
                valArtnet_as_BC = anaus.off
                valArtnet_as_BC_en = onoff.off
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valArtNetwork = 0
                valCMOS_RAM = 224
                valDebug = onoff.off
                Select Case boardrev
                    ' Revisions "4" and "54" keep network protocol 4 and screen events on. They
                    ' get no DMX, buffer or MG_Timeouts objects here, so those fields keep their
                    ' initializers.
                    Case "4", "54"
                        valFanControlMGneu = GaltaLio.Protocol.FanControlMGneu.lownoise
                        valFanControlMGneu_en = GaltaLio.Protocol.FanControlMGneu_en.lownoise
                        valFilterEna_MG2 = 0
                        valNwprot = 4
                        valNwprot_Send = 4
                        valScr_Events = anaus._on
                        valScr_Events_en = onoff._on
                        valTermPort6 = anaus.off
                        valTermPort6_en = onoff.off
                        valTermPort7 = anaus.off
                        valTermPort7_en = onoff.off
                        valPinMG = 0
                    Case Else
                        ' Any other revision, including an empty string, takes this branch. It
                        ' gets eight DMX ports and buffers, break and mark values of 232 and 38,
                        ' network protocol 0 and screen events off.
                        valDMX_in = New DMXInProperty(8) {}
                        For i As Short = 0 To 7
                            valDMX_in(i) = New DMXInProperty(i, _oem)
                        Next
                        valDMX_out = New DMXOutProperty(7) {}
                        For i As Short = 0 To 7
                            valDMX_out(i) = New DMXOutProperty(i, _oem)
                        Next
                        valBuffers = New BufferProperty(7) {}
                        For i As Short = 0 To 7
                            ' The Me hand-off happens before the timing, protocol and shared
                            ' network fields further down are set.
                            valBuffers(i) = New BufferProperty(i, _oem, Me)
                        Next
                        valDmx_tx_Breaklen = 232
                        valDmx_tx_Marklen = 38
                        valFanControl = GaltaLio.Protocol.FanControl.Off
                        valFanControl_en = GaltaLio.Protocol.FanControl_en.Off
                        valFilter_config = GaltaLio.Protocol.Filter_config._off
                        valFilter_config_en = GaltaLio.Protocol.Filter_config_en._off
                        valNwprot = 0
                        valNwprot_Send = 0
                        valScr_Events = anaus.off
                        valScr_Events_en = onoff.off
                        valSlow_Dmx = 44
                        valMG_Timeouts = New MG_Timeouts()
                        valPinMG = 0
                        ' The only place that sets the old PIN flag, paired with the six-space old
                        ' PIN text.
                        oldpin = True
                        strOldPinMG = "      "
                End Select
                valDP_Buffer_Mode = 0
                valFrontLED = LED_Mute.LED_MuteOn
                valFullDuplex = fulldup.half
                ' Gateway and subnet get fixed non-zero defaults in this branch, while IP, DNS and
                ' broker stay all zero.
                valGW = New IPAddress(New Byte() {2, 0, 0, 254})
                valIP = New IPAddress(0)
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                valMenutmo_Time = 2
                valNet_Ipmode = 1
                valNet_Speed = netspeed.slow
                valNet_Timeout = 8
                valNet_txProtlen = 512
                valNet_TXRate = 7
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valRemote_IP = New IPAddress(0)
                valRemoteProt = MG_Remote_Prot._off
                valRemoteProt_en = MG_Remote_Prot_en._off
                valRemote_Timeout = 5
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valScrsave_Time = 7
                valSendACNDraft = anaus.off
                valSendACNDraft_en = onoff.off
                valSL_Mode = 0
                valFTP = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                ' The Slx menu settings are initialized only in this branch, each value paired
                ' with its _en twin where one exists.
                valSlx_Menucfg_Dimmode = dimmode.eins_aus_n
                valSlx_Menucfg_Dimmode_en = dimmode_en.eins_aus_n
                valSlx_Menucfg_Dimmtmo = 4
                valSlx_Menucfg_Dimtime_in = 3
                valSlx_Menucfg_Dimtime_out = 3
                valSlx_Menucfg_Outbuf = Slx_Menucfg_Outbuf.off
                valSlx_Menucfg_Outbuf_en = Slx_Menucfg_Outbuf_en.off
                valSlx_Menucfg_Savebuf = Slx_Menucfg_Savebuf.Buffer1
                valSlx_Menucfg_Savebuf_en = Slx_Menucfg_Savebuf_en.Buffer1
                valSlx_Menucfg_Savemode = anaus.off
                valSlx_Menucfg_Savemode_en = onoff.off
                valSlx_Menucfg_SLPagetmo = 0
                valSlx_Menucfg_Time_in = 1
                valSlx_Menucfg_Time_out = 1
                valSlx_Menucfg_Trigger = anaus.off
                valSlx_Menucfg_Trigger_en = onoff.off
                ' This subnet mask has only the first byte set. The master port branches leave the
                ' subnet all zero instead.
                valSubn = New IPAddress(New Byte() {255, 0, 0, 0})
                valTelnet_on = onoff._on
                valThis_Station = 0
                valOpCode = 19538
                valFWVersion = 270
                valBoard_Revision = boardrev
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                valSyslog_IP = New IPAddress(New Byte() {2, 0, 0, 254})
                valSyslog_Port = 514
                valLog_Priority = LogPriority._EMERGENCY
                valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20
                valArtnet_2nd_IP = AdditionalLightProtIP._n
                valArtnet4 = onoff.off

            ' The RM variant assigns no DMX, buffer or op code fields, so those keep their
            ' initializers. It is the only branch that sets log sources to zero, and its menu
            ' timeout of 1 is shorter than the 2 used elsewhere.
            Case GaltaLio.Protocol.OEM.OemMasterPortRM
                valArtnet_as_BC = anaus.off
                valArtnet_as_BC_en = onoff.off
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valArtNetwork = 0
                valCMOS_RAM = 224
                valDebug = onoff.off
                ' The fan starts in Auto1 here, while the master port branch sets these RM fan
                ' fields to Off.
                valFanControl_RM = GaltaLio.Protocol.FanControl_RM.Auto1
                valFanControl_RM_en = GaltaLio.Protocol.FanControl_RM_en.Auto1
                valNwprot = 4
                valNwprot_Send = 4
                valScr_Events = anaus.off
                valScr_Events_en = onoff.off
                valFrontLED = LED_Mute.LED_MuteOn
                valFullDuplex = fulldup.half
                valGW = New IPAddress(New Byte() {2, 0, 0, 254})
                valIP = New IPAddress(0)
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                valMenutmo_Time = 1
                valNet_Ipmode = 1
                valNet_Speed = netspeed.slow
                valNet_Timeout = 8
                valNet_txProtlen = 512
                valNet_TXRate = 7
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valPinMG = 0
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valRemote_IP = New IPAddress(0)
                valRemoteProt = MG_Remote_Prot._off
                valRemoteProt_en = MG_Remote_Prot_en._off
                valRemote_Timeout = 5
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valScrsave_Time = 7
                valSendACNDraft = anaus.off
                valSendACNDraft_en = onoff.off
                valFTP = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                valSubn = New IPAddress(0)
                valTelnet_on = onoff._on
                valFWVersion = 270
                valBoard_Revision = boardrev
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                valSyslog_IP = New IPAddress(New Byte() {2, 0, 0, 254})
                valSyslog_Port = 514
                valLog_Priority = LogPriority._EMERGENCY
                valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                valLogSources = CType(0, GaltaLio.Protocol.LogSources)
                valArtnet_2nd_IP = AdditionalLightProtIP._n
                valArtnet4 = onoff.off

            ' The rail controller builds buffers but no DMX ports. It starts with a fixed remote
            ' peer over dplus, both UDP checksum options on, IP mode 0 instead of 1, and every
            ' network protocol field at 0.
            Case GaltaLio.Protocol.OEM.OemDaldarelRailController
                valArtnet_as_BC = anaus.off
                valArtnet_as_BC_en = onoff.off
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valArtNetwork = 0
                valBoard_Revision = boardrev
                valBuffers = New BufferProperty(7) {}
                For i As Short = 0 To 7
                    ' The buffers are built right after the revision is stored. When Me is handed
                    ' over, valBoard_Revision is already set but most other fields of this branch
                    ' are not.
                    valBuffers(i) = New BufferProperty(i, _oem, Me)
                Next
                valCMOS_RAM = 128
                valDebug = onoff.off
                valDEMO_Mode = anaus.off
                valDEMO_Mode_en = onoff.off
                valDiscoveryAutoSwitch = anaus.off
                valDiscoveryAutoSwitch_en = onoff.off
                valDP_Buffer_Mode = 0
                valFanControl = GaltaLio.Protocol.FanControl.Off
                valFanControl_en = GaltaLio.Protocol.FanControl_en.Off
                valFWVersion = 270
                valFrontLED = LED_Mute.LED_MuteOn
                valFullDuplex = fulldup.half
                ' Gateway, subnet and remote IP together form one fixed default network, while the
                ' device IP stays all zero.
                valGW = New IPAddress(New Byte() {192, 168, 170, 254})
                valIP = New IPAddress(0)
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                valLightAutoSwitch = anaus.off
                valLightAutoSwitch_en = onoff.off
                valLog_Priority = LogPriority._EMERGENCY
                valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20
                valMA_RemoteCtl = anaus.off
                valMA_RemoteCtl_en = onoff.off
                valMenutmo_Time = 2
                valNet_Ipmode = 0
                valNet_Speed = netspeed.slow
                valNet_Timeout = 8
                valNet_txProtlen = 512
                valNet_TXRate = 7
                valNwprot = 0
                valNwprot_Send = 0
                valNwprotGMA = 0
                valNwprotGMA_Send = 0
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valOpCode = 19538
                valPinMG = 0
                valRC_Timeouts = New RC_Timeouts(1139)
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valRecv_ChkSOff = UDP_ChecksumOff.UDP_chkSOn
                valRemote_IP = New IPAddress(New Byte() {192, 168, 170, 100})
                valRemoteProt = MG_Remote_Prot.dplus
                valRemoteProt_en = MG_Remote_Prot_en.dplus
                valRemote_Timeout = 10
                valScrsave_Time = 7
                valSend_ChkSOff = UDP_ChecksumOff.UDP_chkSOn
                valSendACNDraft = anaus.off
                valSendACNDraft_en = onoff.off
                valFTP = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                valSubn = New IPAddress(New Byte() {255, 255, 255, 0})
                valSyslog_IP = New IPAddress(New Byte() {2, 0, 0, 254})
                valSyslog_Port = 514
                ' This replaces the zero target set earlier in this branch, so it decides the
                ' result: telnet is the starting log target, matching Telnet being switched on
                ' below.
                valLogTargets = GaltaLio.Protocol.LogTargets._Telnet
                valTelnet_on = onoff._on
                valThis_Station = 0
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                valArtnet4 = onoff.off
                ' The only branch that chooses the _2 option; all others use _n.
                valArtnet_2nd_IP = AdditionalLightProtIP._2

            ' Power dim picks its timing by numeric revision and builds eight input and output
            ' ports in one loop. It does not create buffer objects.
            Case GaltaLio.Protocol.OEM.OemDALDARELPowerDim
                valMAC = New Byte(5) {}
                valOpCode = 19538
                valFWVersion = 270
                valArtNetwork = 0
                valIP = New IPAddress(0)
                valSubn = New IPAddress(New Byte() {255, 0, 0, 0})
                valGW = New IPAddress(New Byte() {192, 168, 172, 254})
                valDNS = New IPAddress(0)
                valBroker_IP = New IPAddress(0)
                valBroker_Port = 0
                valOemHi = CByte(VBHLP32.vbHiByte(_oem))
                valoem = CByte(VBHLP32.vbLoByte(_oem))
                valNet_Ipmode = 1
                valNwprot = 4
                valNwprot_Send = 4
                valSlow_Dmx = 44
                valNet_TXRate = 7
                valNet_Timeout = 8
                ' Val reads the leading number. "22" or "23" take the short 20 and 2 timing, "21"
                ' takes 200 and 20, and an empty or non-numeric revision gives 0 and also takes
                ' 200 and 20. Both arms set the same syslog values: New Byte(3) gives an all-zero
                ' address, with port 0.
                If Val(boardrev) >= 22 Then
                    valDmx_tx_Breaklen = 20
                    valDmx_tx_Marklen = 2
                    valSyslog_IP = New IPAddress(New Byte(3) {})
                    valSyslog_Port = 0
                    valLog_Priority = LogPriority._EMERGENCY
                    valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                    valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20
                Else
                    valDmx_tx_Breaklen = 200
                    valDmx_tx_Marklen = 20
                    valSyslog_IP = New IPAddress(New Byte(3) {})
                    valSyslog_Port = 0
                    valLog_Priority = LogPriority._EMERGENCY
                    valLogTargets = CType(0, GaltaLio.Protocol.LogTargets)
                    valLogSources = GaltaLio.Protocol.LogSources._p00 Or GaltaLio.Protocol.LogSources._p01 Or GaltaLio.Protocol.LogSources._p02 Or GaltaLio.Protocol.LogSources._p03 Or GaltaLio.Protocol.LogSources._p04 Or GaltaLio.Protocol.LogSources._p05 Or GaltaLio.Protocol.LogSources._p06 Or GaltaLio.Protocol.LogSources._p16 Or GaltaLio.Protocol.LogSources._p17 Or GaltaLio.Protocol.LogSources._p18 Or GaltaLio.Protocol.LogSources._p19 Or GaltaLio.Protocol.LogSources._p20
                End If
                ' Upper bound 7 gives exactly the eight slots the loop fills.
                valDMX_in = New DMXInProperty(7) {}
                valDMX_out = New DMXOutProperty(7) {}
                For i As Short = 0 To 7
                    valDMX_in(i) = New DMXInProperty(i, _oem)
                    valDMX_out(i) = New DMXOutProperty(i, _oem)
                    ' valPDim_OutputBehaviour is a single field assigned on each pass, so after
                    ' the loop it holds the object built for index 7.
                    valPDim_OutputBehaviour = New PDim_OutputBehaviour(i, _oem)
                Next
                valDefault_Screen = 0
                valdefaultScreenNumber = 0
                valScrsave_Time = 7
                valMenutmo_Time = 2
                valScr_Events = anaus._on
                valScr_Events_en = onoff._on
                valArtnetRemote_Ctl = anaus._on
                valArtnetRemote_Ctl_en = onoff._on
                valDEMO_Mode = anaus.off
                valDEMO_Mode_en = onoff.off
                ' Unlike the master port defaults, frequency control, joined settings and joined
                ' DMX start on, each with its _en twin.
                valFreqControl = anaus._on
                valFreqControl_en = onoff._on
                valJoinSettings = anaus._on
                valJoinSettings_en = onoff._on
                valJoinDMX = anaus._on
                valJoinDMX_en = onoff._on
                valFullDuplex = fulldup.half
                valNet_Speed = netspeed.slow
                valRDM_over_Eth = RDMoverEth.Off
                valRDM_over_Eth_en = RDMoverEth_en.Off
                valTelnet_on = onoff.off
                valFTP = onoff.off
                valDNS_SD_on = onoff.off
                valmDNS_on = onoff.off
                valFrontLED = LED_Mute.LED_MuteOn
                valFanControl = GaltaLio.Protocol.FanControl.Off
                valFanControl_en = GaltaLio.Protocol.FanControl_en.Off
                valDebug = onoff.off
                valPin = 0
                strPin = My.Resources.Strings.Str_off1
                valCMOS_RAM = 0
                valContrast = 50
                valRDM_Discovery_Time = 10
                valRDM_Options = RDMOpt.none
                valDMX_tx_Protlen = 512
                valBoard_Revision = boardrev
                valhardwareinfo = New HardwareInfo(_oem, boardrev)
                valsoftwareinfo = New SoftwareInfo(_oem)
                valcountersinfo = New CountersInfo()
                valNetworkinfo = New NetworkInfo(_oem)
                valAllCountersInfo = New AllCountersInfo(_oem)
                valNet_txProtlen = 512
                valArtnet_2nd_IP = AdditionalLightProtIP._n
                valArtnet4 = onoff.off
        End Select
    End Sub

    ''' <summary>
    ''' Domain, broker domain and scope start empty, and the constructor leaves them that way for
    ''' every OEM.
    ''' </summary>
    Public valDomain As String = String.Empty

    Public valBroker_Domain As String = String.Empty

    Public valScope As String = String.Empty

End Class
End Namespace
