Imports System.ComponentModel
Imports System.Threading
Imports GaltaLio.MessageLogger
Imports GaltaLio.Protocol.TXRX.Global_V_for_COM_and_NET

Namespace Protocol

Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor


#Region "Make CSV"



    ''' <summary>
    ''' Writes this device's settings, hardware and software details and, for most models, its
    ''' network counters as CSV entries, one Write_CSV_Entry call per key. SWParam is passed through
    ''' unchanged to every call. Which keys appear depends on OEM and, for the gate and dimmer
    ''' models, on Board_Revision. Every model, even one no branch matches, then gets the five log
    ''' keys written after the Select.
    ''' </summary>
    Public Sub MakeCSV(SWParam As String)

        Select OEM
            ' Gate branch. Three things depend on the board revision here: the DMX input/output
            ' block, the filter and fan keys, and a handful of single keys further down.
            Case OEM.OemDaldarelMasterGate
                ' This value goes in as an Integer, while most flags nearby are first turned into
                ' text with CStr. Write_CSV_Entry is called with many argument types in this
                ' method, so changing the type passed here may change how the entry is written.
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                ' CStr(CInt(...)) writes the number as text. If the source is a Boolean, VB's CInt
                ' turns True into -1, so the entry reads "-1" or "0", not "1" or "0".
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                ' Turns the values held in this reply object into a flat series of key and value
                ' entries by walking a fixed list of Write_CSV_Entry calls for each device model.
                ' The values come from the object's own fields and from its hardware, software,
                ' counter, network and timeout info objects, and the method itself assigns none of
                ' them, so whatever they hold at call time is what gets written. The same key name
                ' can be fed from different fields in different models, and the same field can
                ' appear under different keys, so each branch must be traced on its own to find
                ' where a column comes from. There is no Case Else, and no error handling, so any
                ' conversion or indexing error inside a branch stops the method before the
                ' trailing log keys are reached.
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                ' Like ArtNet_as_BC, this flag goes out as text built from its Integer value. All
                ' eight model branches convert this key the same way, so a change to how it is
                ' formatted has to be repeated in every one of them to keep the exports alike.
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))
                ' ArtNetwork is passed with no conversion, so the entry receives the field with
                ' whatever type it has, unlike the CStr-converted flags on either side of it.
                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                ' Batt is written under its own name only by the gate, rail controller and rack
                ' branches, the three that also write BIOS_Ver and DOS_Ver.
                Write_CSV_Entry(SWParam, "Batt", valhardwareinfo.Batt)
                Write_CSV_Entry(SWParam, "BIOS_Ver", valsoftwareinfo.BIOS_Ver)
                ' The Board_Version key comes from valhardwareinfo.BoardVersion, while the
                ' revision tests in this branch read the separate Board_Revision value. The
                ' written Board_Version therefore plays no part in choosing which keys are
                ' written.
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CMOS_RAM", valhardwareinfo.CMOS_RAM)
                ' CPU_Board and CPU_Manufacturer are written by all eight model branches, always
                ' as an adjacent pair in this order.
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                ' Debug_Mode, filled from valDebug, is one of the keys every model branch shares;
                ' only its position in the list differs from branch to branch.
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)

                ' Component_Info2 feeds the DMX_104 key and Component_Info1 feeds the DMX_CPU key.
                ' The numbering of the source fields does not follow the order of the keys.
                Write_CSV_Entry(SWParam, "DMX_104_FirmwareVersion", valhardwareinfo.Component_Info2)
                ' The gate and rail controller are the only branches with these two firmware keys.
                ' The rack writes the same two fields under Component_Info1 and Component_Info2,
                ' and the dimmer under DimCPU_Firmware_1 and DimCPU_Firmware_2.
                Write_CSV_Entry(SWParam, "DMX_CPU_FirmwareVersion", valhardwareinfo.Component_Info1)

                ' Val reads the leading number from the revision text and stops at the first
                ' character it cannot use. For example, "4" and "4b" both give 4, and an empty or
                ' non-numeric revision gives 0. Only revision 4 skips this block, so every other
                ' value, including 0 and 54, writes the eight inputs, the eight outputs and the
                ' break/mark lengths.
                If Not (Val(Board_Revision) = &H4) Then
                    ' The gate reads its inputs and outputs from Buffer_1 to Buffer_8, while the
                    ' switch, both port models, DMX-V and dimmer read separate DMX_Input_n and
                    ' DMX_Output_n fields for keys of the same names.
                    Write_CSV_Entry(SWParam, "DMX_Input_1", Buffer_1)
                    Write_CSV_Entry(SWParam, "DMX_Input_2", Buffer_2)
                    Write_CSV_Entry(SWParam, "DMX_Input_3", Buffer_3)
                    Write_CSV_Entry(SWParam, "DMX_Input_4", Buffer_4)
                    Write_CSV_Entry(SWParam, "DMX_Input_5", Buffer_5)
                    Write_CSV_Entry(SWParam, "DMX_Input_6", Buffer_6)
                    Write_CSV_Entry(SWParam, "DMX_Input_7", Buffer_7)
                    Write_CSV_Entry(SWParam, "DMX_Input_8", Buffer_8)

                    ' The output keys are filled from the same Buffer_1 to Buffer_8 as the input
                    ' keys above, so each numbered input and output pair holds the same source.
                    Write_CSV_Entry(SWParam, "DMX_Output_1", Buffer_1)
                    Write_CSV_Entry(SWParam, "DMX_Output_2", Buffer_2)
                    Write_CSV_Entry(SWParam, "DMX_Output_3", Buffer_3)
                    Write_CSV_Entry(SWParam, "DMX_Output_4", Buffer_4)
                    Write_CSV_Entry(SWParam, "DMX_Output_5", Buffer_5)
                    Write_CSV_Entry(SWParam, "DMX_Output_6", Buffer_6)
                    Write_CSV_Entry(SWParam, "DMX_Output_7", Buffer_7)
                    Write_CSV_Entry(SWParam, "DMX_Output_8", Buffer_8)

                    ' The transmit break and mark lengths sit inside the revision check, so a
                    ' revision-4 gate writes neither of them.
                    Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                    Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)
                End If

                ' DOS_Ver sits after the revision block, so it is written for every gate revision,
                ' as is every key in this branch that is not inside one of the If tests.
                Write_CSV_Entry(SWParam, "DOS_Ver", valsoftwareinfo.DOS_Ver)
                ' DP_Buffer_Mode is written by the gate branch alone; no other model has this key.
                Write_CSV_Entry(SWParam, "DP_Buffer_Mode", valDP_Buffer_Mode)
                ' EtherMedia comes from the set value valSetEtherMedia and Ethmedia from the
                ' network info's Eth_media_value. Every branch writes both keys, one directly
                ' after the other in this order, so the two similar names carry two different
                ' sources.
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                ' Or evaluates both Val calls, which changes nothing here since Val only reads its
                ' argument. A revision of "54" or "&H36" gives 54 and "4.0" gives 4, so all three
                ' take this path, while revisions such as "5", "40" or an empty text fall to the
                ' Else.
                If Val(Board_Revision) = 4 Or Val(Board_Revision) = 54 Then
                    ' This branch uses valFanControlMGneu. The other models use valFanControl or
                    ' valFanControl_RM under the same FanControl key.
                    Write_CSV_Entry(SWParam, "FanControl", valFanControlMGneu)
                    ' FilterEna_MG2 is written only for revisions 4 and 54, and every other
                    ' revision writes Filter_config instead, so a gate export always holds exactly
                    ' one of the two filter keys.
                    Write_CSV_Entry(SWParam, "FilterEna_MG2", CStr(CInt(FilterEna_MG2)))
                Else
                    ' For a numeric value, CByte raises an overflow if Filter_config lies outside
                    ' 0 to 255, and the rest of the export does not run.
                    Write_CSV_Entry(SWParam, "Filter_config", CStr(CByte(Filter_config)))
                End If

                ' In every branch the Build key is written directly before Flash_Size rather than
                ' next to the other keys starting with B, so its position in the output is the
                ' same relative to Flash_Size across all models.
                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                ' Free_Mem, like Used_Mem further down, is written only by the gate, rail
                ' controller and rack branches.
                Write_CSV_Entry(SWParam, "Free_Mem", valsoftwareinfo.Free_Mem)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                ' FTP is written by every model branch except the switch.
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                ' The gateway, IP and subnet values are turned into text with their own ToString
                ' before the call, so the entry holds that text form rather than the value itself.
                ' Every branch converts these three keys the same way, and Syslog_IP after the
                ' Select does too.
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)
                ' The MAC entry is given the whole hardware info object, not one of its members.
                ' Every branch passes it the same way.
                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                ' The five keys from Net_IPMode to Net_TXRate appear in this same order in every
                ' branch; of the five, only the Net_Timeout source changes between models.
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                ' The gate, rail controller and rack models read the timeout from
                ' Net_Timeout_MGRC. The port, switch and dimmer models read Net_Timeout_MP under
                ' the same key.
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MGRC)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)
                ' The OEM entry writes the same field the Select tested to pick this branch, and
                ' each branch writes it in the same form.
                Write_CSV_Entry(SWParam, "OEM", OEM)
                ' The gate, rail controller and rack models use valPinMG. The others use valPin
                ' under the same Pin key.
                Write_CSV_Entry(SWParam, "Pin", valPinMG)
                ' PN is written only by the gate, rail controller and rack branches.
                Write_CSV_Entry(SWParam, "PN", valhardwareinfo.PN)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prod_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                ' RDM_over_Eth is written by every model branch except the switch.
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                ' RDMNet_Scope is filled from valScope, and the switch and DMX-V branches leave
                ' this key out.
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)
                ' Remote_IP is written under its own name only in this branch. The rail controller
                ' writes the same field as Discovery_IP, and the remaining branches do not write
                ' it at all.
                Write_CSV_Entry(SWParam, "Remote_IP", Remote_IP)
                Write_CSV_Entry(SWParam, "Remote_Protocol", MGRemoteProt)
                ' Remote_Timeout is written only by the gate and rail controller branches; the
                ' rack shares their remote protocol key but not this one.
                Write_CSV_Entry(SWParam, "Remote_Timeout", Remote_Timeout)
                Write_CSV_Entry(SWParam, "Rep_Date", valhardwareinfo.Rep_date)
                ' The Repair_Counter key is filled from the Failed_Starts counter. The switch,
                ' port and dimmer branches write that same counter under the key Failed_Starts
                ' instead.
                Write_CSV_Entry(SWParam, "Repair_Counter", valcountersinfo.Failed_Starts)
                ' The extra parentheses only group the member access. The counter is converted
                ' with its own ToString, so the entry is text, and all eight branches write
                ' Running_Time this way.
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)
                ' Scr_Events is written by every branch except the rail controller, always as text
                ' built from its Integer value.
                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                ' SendACNDraft is written by the gate, rail controller, switch, both port models
                ' and rack; the DMX-V and dimmer branches leave it out.
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                ' SL_Keyboard_FirmwareVersion reads Component_Info3 in the gate, rail controller
                ' and rack branches, which completes the mapping in which Component_Info1 and
                ' Component_Info2 feed the two DMX firmware keys above.
                Write_CSV_Entry(SWParam, "SL_Keyboard_FirmwareVersion", valhardwareinfo.Component_Info3)
                ' SL_Mode is written only by the gate branch.
                Write_CSV_Entry(SWParam, "SL_Mode", valSL_Mode)
                ' Slow_DMX follows the same rule as the DMX block: it is written for every
                ' revision except 4.
                If Not (Val(Board_Revision) = &H4) Then Write_CSV_Entry(SWParam, "Slow_DMX", valSlow_Dmx)
                ' DNS_SD_on is written by every model branch except the switch.
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                ' The eleven Slx_Menucfg keys from here to Trigger are written only by the gate
                ' branch. Dimmode and Trigger go through CStr(CInt(...)), while the other nine are
                ' passed as they are, so their entries may differ in form.
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Dimmode", CStr(CInt(valSlx_Menucfg_Dimmode)))
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Dimmtmo", valSlx_Menucfg_Dimmtmo)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Dimtime_in", valSlx_Menucfg_Dimtime_in)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Dimtime_out", valSlx_Menucfg_Dimtime_out)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Outbuf", valSlx_Menucfg_Outbuf)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Savebuf", valSlx_Menucfg_Savebuf)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Savemode", valSlx_Menucfg_Savemode)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_SLPagetmo", valSlx_Menucfg_SLPagetmo)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Time_in", valSlx_Menucfg_Time_in)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Time_out", valSlx_Menucfg_Time_out)
                Write_CSV_Entry(SWParam, "Slx_Menucfg_Trigger", CStr(CInt(valSlx_Menucfg_Trigger)))
                ' Software_Version is written by all eight branches from the same software info
                ' member.
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                ' StaticFilter is the opposite case: it is written only for revision 4.
                If Val(Board_Revision) = &H4 Then Write_CSV_Entry(SWParam, "StaticFilter", CStr(CInt(valStaticFilter)))
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                ' Telnet_on is written by every branch except the switch and DMX-V.
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)
                ' Temp_CPU is written only by the gate, rail controller and rack branches, and the
                ' switch writes no temperature key of any kind.
                Write_CSV_Entry(SWParam, "Temp_Board", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "Temp_CPU", valhardwareinfo.Temp_CPU)
                ' Revision 4 adds the termination flags for ports 6 and 7 and no other revision
                ' writes them.
                If Val(Board_Revision) = &H4 Then
                    ' Taken together, a revision-4 gate gains StaticFilter, FilterEna_MG2, the
                    ' valFanControlMGneu fan value and these two port flags, and loses the DMX
                    ' block, the transmit lengths, Slow_DMX, Filter_config and the ten timeouts.
                    Write_CSV_Entry(SWParam, "TermPort6", CStr(CInt(valTermPort6)))
                    Write_CSV_Entry(SWParam, "TermPort7", CStr(CInt(valTermPort7)))
                End If
                ' This_Station is written by the gate branch alone.
                Write_CSV_Entry(SWParam, "This_Station", This_Station)
                ' Gate timeouts are written as text from MG_Timeouts: two inputs and eight
                ' outputs. They are skipped for revision 4, like the DMX block they belong to.
                If Not (Val(Board_Revision) = &H4) Then
                    ' A revision-54 gate writes these ten timeouts and the DMX block while also
                    ' taking the valFanControlMGneu and FilterEna_MG2 path, so 54 is the only
                    ' revision that gets both groups.
                    Write_CSV_Entry(SWParam, "Timeout_In1", MG_Timeouts.DMXIn1_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_In2", MG_Timeouts.DMXIn2_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out1", MG_Timeouts.DMXOut1_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out2", MG_Timeouts.DMXOut2_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out3", MG_Timeouts.DMXOut3_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out4", MG_Timeouts.DMXOut4_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out5", MG_Timeouts.DMXOut5_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out6", MG_Timeouts.DMXOut6_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out7", MG_Timeouts.DMXOut7_Tmo_String)
                    Write_CSV_Entry(SWParam, "Timeout_Out8", MG_Timeouts.DMXOut8_Tmo_String)
                End If
                ' The gate writes UDP_Receive_Checksum_Off before UDP_Send_Checksum_Off, as do the
                ' rail controller, switch and rack. The two port models, DMX-V and dimmer write
                ' the send key first.
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                ' Used_Mem, Voltage and XPR close the gate's list and appear only in the gate,
                ' rail controller and rack branches.
                Write_CSV_Entry(SWParam, "Used_Mem", valsoftwareinfo.Used_Mem)
                Write_CSV_Entry(SWParam, "Voltage", valhardwareinfo.Voltage)
                ' The gate branch ends here without any of the RX or TX network counters that each
                ' of the other seven branches writes.
                Write_CSV_Entry(SWParam, "XPR", valsoftwareinfo.XPR)
            ' Rail controller branch. It has no revision checks, so it always writes all eight DMX
            ' inputs and outputs.
            Case OEM.OemDaldarelRailController
                ' The rail controller list opens with the same ArtNet and hardware keys in the
                ' same order as the gate, then departs from it at Demo_Mode and the Discovery
                ' keys.
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))
                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Batt", valhardwareinfo.Batt)
                Write_CSV_Entry(SWParam, "BIOS_Ver", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CMOS_RAM", valhardwareinfo.CMOS_RAM)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                ' Demo_Mode is written only by the rail controller, DMX-V and dimmer branches,
                ' each time as text built from its Integer value.
                Write_CSV_Entry(SWParam, "Demo_Mode", CStr(CInt(DEMO_Mode)))
                ' The Discovery_IP key is filled from Remote_IP. This branch never writes a
                ' Remote_IP key itself.
                Write_CSV_Entry(SWParam, "Discovery_IP", Remote_IP)
                ' DiscoveryAutoSwitch, LightAutoSwitch and MA_RemoteCtl are written by the rail
                ' controller alone.
                Write_CSV_Entry(SWParam, "DiscoveryAutoSwitch", CStr(CInt(valDiscoveryAutoSwitch)))
                Write_CSV_Entry(SWParam, "DMX_104_FirmwareVersion", valhardwareinfo.Component_Info2)
                Write_CSV_Entry(SWParam, "DMX_CPU_FirmwareVersion", valhardwareinfo.Component_Info1)
                ' As in the gate branch, input and output keys with the same number both read the
                ' same Buffer_1 to Buffer_8.
                Write_CSV_Entry(SWParam, "DMX_Input_1", Buffer_1)
                Write_CSV_Entry(SWParam, "DMX_Input_2", Buffer_2)
                Write_CSV_Entry(SWParam, "DMX_Input_3", Buffer_3)
                Write_CSV_Entry(SWParam, "DMX_Input_4", Buffer_4)
                Write_CSV_Entry(SWParam, "DMX_Input_5", Buffer_5)
                Write_CSV_Entry(SWParam, "DMX_Input_6", Buffer_6)
                Write_CSV_Entry(SWParam, "DMX_Input_7", Buffer_7)
                Write_CSV_Entry(SWParam, "DMX_Input_8", Buffer_8)
                Write_CSV_Entry(SWParam, "DMX_Output_1", Buffer_1)
                Write_CSV_Entry(SWParam, "DMX_Output_2", Buffer_2)
                Write_CSV_Entry(SWParam, "DMX_Output_3", Buffer_3)
                Write_CSV_Entry(SWParam, "DMX_Output_4", Buffer_4)
                Write_CSV_Entry(SWParam, "DMX_Output_5", Buffer_5)
                Write_CSV_Entry(SWParam, "DMX_Output_6", Buffer_6)
                Write_CSV_Entry(SWParam, "DMX_Output_7", Buffer_7)
                Write_CSV_Entry(SWParam, "DMX_Output_8", Buffer_8)
                Write_CSV_Entry(SWParam, "DOS_Ver", valsoftwareinfo.DOS_Ver)
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                ' The rail controller reads valFanControl with no revision test and writes no
                ' filter key of either kind.
                Write_CSV_Entry(SWParam, "FanControl", valFanControl)
                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "Free_Mem", valsoftwareinfo.Free_Mem)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)
                ' LightAutoSwitch and MA_RemoteCtl both go through CStr(CInt(...)), so they are
                ' written as text like the other flags of this branch.
                Write_CSV_Entry(SWParam, "LightAutoSwitch", CStr(CInt(valLightAutoSwitch)))
                Write_CSV_Entry(SWParam, "MA_RemoteCtl", CStr(CInt(valMA_RemoteCtl)))
                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MGRC)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)

                ' The rail controller and the DMX-V model read the protocol settings from the GMA
                ' fields. The other models use valNwprot and valNwprot_Send under the same keys.
                Write_CSV_Entry(SWParam, "NWProt", valNwprotGMA)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprotGMA_Send)

                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPinMG)
                Write_CSV_Entry(SWParam, "PN", valhardwareinfo.PN)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prod_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)

                ' The rail controller takes its remote protocol from RCRemoteProt. The gate and
                ' rack models use MGRemoteProt under the same key.
                Write_CSV_Entry(SWParam, "Remote_Protocol", RCRemoteProt)

                Write_CSV_Entry(SWParam, "Remote_Timeout", Remote_Timeout)
                ' Rep_Date appears only in the gate, rail controller and rack branches.
                Write_CSV_Entry(SWParam, "Rep_Date", valhardwareinfo.Rep_date)

                Write_CSV_Entry(SWParam, "Repair_Counter", valcountersinfo.Failed_Starts)

                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)

                ' The rail controller writes Scrsave_Time but, unlike every other branch, no
                ' Scr_Events key.
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "SL_Keyboard_FirmwareVersion", valhardwareinfo.Component_Info3)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)
                Write_CSV_Entry(SWParam, "Temp_Board", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "Temp_CPU", valhardwareinfo.Temp_CPU)

                ' Here the output timeouts come from RC_Timeouts as the DMXOut*_Tmo members, not
                ' the string members used for the gate. No input timeout keys are written for this
                ' model.
                Write_CSV_Entry(SWParam, "Timeout_Out1", RC_Timeouts.DMXOut1_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out2", RC_Timeouts.DMXOut2_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out3", RC_Timeouts.DMXOut3_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out4", RC_Timeouts.DMXOut4_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out5", RC_Timeouts.DMXOut5_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out6", RC_Timeouts.DMXOut6_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out7", RC_Timeouts.DMXOut7_Tmo)
                Write_CSV_Entry(SWParam, "Timeout_Out8", RC_Timeouts.DMXOut8_Tmo)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "Used_Mem", valsoftwareinfo.Used_Mem)
                Write_CSV_Entry(SWParam, "Voltage", valhardwareinfo.Voltage)
                Write_CSV_Entry(SWParam, "XPR", valsoftwareinfo.XPR)
                ' The rail controller writes only the first seven network counters, ending at
                ' RX_Dropped. The TX_Dropped and error-detail keys that the switch, port and
                ' dimmer models add are absent.
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)

            ' Switch branch. It has only DMX inputs 1 and 2 and outputs 3 and 4, each output
            ' paired with its behaviour key.
            Case OEM.OemMasterSwitch
                ' The switch list has no Batt, Free_Mem, Used_Mem or temperature keys. It adds the
                ' screen keys Contrast, Default_Screen and DefaultScreenNumber, which the two port
                ' models, DMX-V and dimmer also write.
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))
                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                ' The Compiler_* keys reuse the fields that other models write as Prod_Date,
                ' BIOS_Ver and DOS_Ver. The same source field therefore appears under different
                ' keys depending on the model.
                Write_CSV_Entry(SWParam, "Compiler_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Compiler_Time", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Compiler_Ver", valsoftwareinfo.DOS_Ver)
                ' The single Component_Info key takes only Component_Info1; Component_Info2 and
                ' Component_Info3 are not written by this branch.
                Write_CSV_Entry(SWParam, "Component_Info", valhardwareinfo.Component_Info1)
                Write_CSV_Entry(SWParam, "Contrast", valContrast)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "Default_Screen", valDefault_Screen)
                Write_CSV_Entry(SWParam, "DefaultScreenNumber", valdefaultScreenNumber)
                ' DMX_Input_1 and DMX_Input_2 are passed as whole values here, and their Timeout
                ' members are written again further down as Timeout_In1 and Timeout_In2.
                Write_CSV_Entry(SWParam, "DMX_Input_1", DMX_Input_1)
                Write_CSV_Entry(SWParam, "DMX_Input_2", DMX_Input_2)
                ' The output keys keep the numbers 3 and 4 instead of being renumbered from 1, so
                ' this branch never writes DMX_Output_1, DMX_Output_2 or their behaviour keys.
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour3", DMX_OutputBehaviour.DMXOut3_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour4", DMX_OutputBehaviour.DMXOut4_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_Output_3", DMX_Output_3)
                Write_CSV_Entry(SWParam, "DMX_Output_4", DMX_Output_4)
                ' The switch writes the transmit break and mark lengths with no revision
                ' condition, unlike the gate.
                Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)
                ' EEPROM is filled from CMOS_RAM. The gate, rail and rack branches write that
                ' value under the key CMOS_RAM.
                Write_CSV_Entry(SWParam, "EEPROM", valhardwareinfo.CMOS_RAM)

                Write_CSV_Entry(SWParam, "FanControl", valFanControl)

                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                Write_CSV_Entry(SWParam, "Failed_Starts", valcountersinfo.Failed_Starts)
                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)
                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MP)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)
                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPin)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)
                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                ' The switch writes no Telnet_on, DNS_SD_on, RDM_over_Eth or RDMNet_Scope key, so
                ' its list goes straight from the software details to the subnet and the input
                ' timeouts.
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                ' Input timeouts here are read from the Timeout member of each DMX input object,
                ' not from a separate timeout table.
                Write_CSV_Entry(SWParam, "Timeout_In1", DMX_Input_1.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In2", DMX_Input_2.Timeout)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                ' The switch, both port models, DMX-V and the dimmer write this full block of 23
                ' network counters in the same order.
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
                Write_CSV_Entry(SWParam, "TX_Dropped", valNetworkinfo.TX_Dropped)
                Write_CSV_Entry(SWParam, "Multicast", valNetworkinfo.Multicast)
                Write_CSV_Entry(SWParam, "Collisions", valNetworkinfo.Collisions)
                Write_CSV_Entry(SWParam, "RX_Length_Errors", valNetworkinfo.RX_Length_Errors)
                Write_CSV_Entry(SWParam, "RX_Over_Errors", valNetworkinfo.RX_Over_Errors)
                Write_CSV_Entry(SWParam, "RX_CRC_Errors", valNetworkinfo.RX_CRC_Errors)
                Write_CSV_Entry(SWParam, "RX_Frame_Errors", valNetworkinfo.RX_Frame_Errors)
                Write_CSV_Entry(SWParam, "RX_Fifo_Errors", valNetworkinfo.RX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "RX_Missed_Errors", valNetworkinfo.RX_Missed_Errors)
                Write_CSV_Entry(SWParam, "TX_Aborted_Errors", valNetworkinfo.TX_Aborted_Errors)
                Write_CSV_Entry(SWParam, "TX_Carrier_Errors", valNetworkinfo.TX_Carrier_Errors)
                Write_CSV_Entry(SWParam, "TX_Fifo_Errors", valNetworkinfo.TX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "TX_Heartbeat_Errors", valNetworkinfo.TX_Heartbeat_Errors)
                Write_CSV_Entry(SWParam, "TX_Window_Errors", valNetworkinfo.TX_Window_Errors)
                Write_CSV_Entry(SWParam, "RX_Compressed", valNetworkinfo.RX_Compressed)
                Write_CSV_Entry(SWParam, "TX_Compressed", valNetworkinfo.TX_Compressed)
            ' Port branch. It writes four DMX inputs and four outputs, with one behaviour key per
            ' output and one input timeout per input.
            Case OEM.OemMasterPort
                ' AktTemp is filled from Temp_Board. The gate, rail and rack branches write that
                ' value as Temp_Board.
                Write_CSV_Entry(SWParam, "AktTemp", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))

                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Compiler_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Compiler_Time", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Compiler_Ver", valsoftwareinfo.DOS_Ver)

                Write_CSV_Entry(SWParam, "Component_Info", valhardwareinfo.Component_Info1)

                Write_CSV_Entry(SWParam, "Contrast", valContrast)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "Default_Screen", valDefault_Screen)
                Write_CSV_Entry(SWParam, "DefaultScreenNumber", valdefaultScreenNumber)

                ' The port writes all four inputs and all four outputs, each read from its own
                ' DMX_Input_n or DMX_Output_n field rather than from shared buffers.
                Write_CSV_Entry(SWParam, "DMX_Input_1", DMX_Input_1)
                Write_CSV_Entry(SWParam, "DMX_Input_2", DMX_Input_2)
                Write_CSV_Entry(SWParam, "DMX_Input_3", DMX_Input_3)
                Write_CSV_Entry(SWParam, "DMX_Input_4", DMX_Input_4)

                ' The behaviour keys read members of DMX_OutputBehaviour. The dimmer writes keys
                ' of the same names from a separate PDim_OutputBehaviour object with _Dim members.
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour1", DMX_OutputBehaviour.DMXOut1_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour2", DMX_OutputBehaviour.DMXOut2_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour3", DMX_OutputBehaviour.DMXOut3_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour4", DMX_OutputBehaviour.DMXOut4_Behaviour)

                Write_CSV_Entry(SWParam, "DMX_Output_1", DMX_Output_1)
                Write_CSV_Entry(SWParam, "DMX_Output_2", DMX_Output_2)
                Write_CSV_Entry(SWParam, "DMX_Output_3", DMX_Output_3)
                Write_CSV_Entry(SWParam, "DMX_Output_4", DMX_Output_4)
                Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)
                ' DMX_tx_Protlen is written only by the two port models and the dimmer.
                Write_CSV_Entry(SWParam, "DMX_tx_Protlen", valDMX_tx_Protlen)

                Write_CSV_Entry(SWParam, "EEPROM", valhardwareinfo.CMOS_RAM)
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                Write_CSV_Entry(SWParam, "Failed_Starts", valcountersinfo.Failed_Starts)
                Write_CSV_Entry(SWParam, "FanControl", valFanControl)

                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)
                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                ' MaxTemp reads Temp_max_MP for the port, port PS, DMX-V and dimmer models.
                Write_CSV_Entry(SWParam, "MaxTemp", valhardwareinfo.Temp_max_MP)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MP)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)
                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPin)

                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                ' The RDM discovery time and options keys are written only by the port, port PS,
                ' dimmer and rack branches.
                Write_CSV_Entry(SWParam, "RDM_Discovery_Time", valRDM_Discovery_Time)
                ' RDM_Options goes through CStr(CInt(...)) while RDM_Discovery_Time above is
                ' passed as it is, and every branch that writes the pair converts them this way.
                Write_CSV_Entry(SWParam, "RDM_Options", CStr(CInt(valRDM_Options)))
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)
                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)


                ' Timeout_In1 to Timeout_In4 match the four inputs one to one.
                Write_CSV_Entry(SWParam, "Timeout_In1", DMX_Input_1.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In2", DMX_Input_2.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In3", DMX_Input_3.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In4", DMX_Input_4.Timeout)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
                Write_CSV_Entry(SWParam, "TX_Dropped", valNetworkinfo.TX_Dropped)
                Write_CSV_Entry(SWParam, "Multicast", valNetworkinfo.Multicast)
                Write_CSV_Entry(SWParam, "Collisions", valNetworkinfo.Collisions)
                Write_CSV_Entry(SWParam, "RX_Length_Errors", valNetworkinfo.RX_Length_Errors)
                Write_CSV_Entry(SWParam, "RX_Over_Errors", valNetworkinfo.RX_Over_Errors)
                Write_CSV_Entry(SWParam, "RX_CRC_Errors", valNetworkinfo.RX_CRC_Errors)
                Write_CSV_Entry(SWParam, "RX_Frame_Errors", valNetworkinfo.RX_Frame_Errors)
                Write_CSV_Entry(SWParam, "RX_Fifo_Errors", valNetworkinfo.RX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "RX_Missed_Errors", valNetworkinfo.RX_Missed_Errors)
                Write_CSV_Entry(SWParam, "TX_Aborted_Errors", valNetworkinfo.TX_Aborted_Errors)
                Write_CSV_Entry(SWParam, "TX_Carrier_Errors", valNetworkinfo.TX_Carrier_Errors)
                Write_CSV_Entry(SWParam, "TX_Fifo_Errors", valNetworkinfo.TX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "TX_Heartbeat_Errors", valNetworkinfo.TX_Heartbeat_Errors)
                Write_CSV_Entry(SWParam, "TX_Window_Errors", valNetworkinfo.TX_Window_Errors)
                Write_CSV_Entry(SWParam, "RX_Compressed", valNetworkinfo.RX_Compressed)
                Write_CSV_Entry(SWParam, "TX_Compressed", valNetworkinfo.TX_Compressed)
            ' Port PS branch. It writes the same keys as the port branch plus the power supply
            ' values.
            Case OEM.OemMasterPortPs
                ' This list follows the port branch key for key, in the same order, apart from the
                ' power supply additions, so a change to a shared key here has to be repeated in
                ' the port branch to keep the two exports alike.
                Write_CSV_Entry(SWParam, "AktTemp", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))

                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Compiler_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Compiler_Time", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Compiler_Ver", valsoftwareinfo.DOS_Ver)

                Write_CSV_Entry(SWParam, "Component_Info", valhardwareinfo.Component_Info1)

                Write_CSV_Entry(SWParam, "Contrast", valContrast)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "Default_Screen", valDefault_Screen)
                Write_CSV_Entry(SWParam, "DefaultScreenNumber", valdefaultScreenNumber)

                Write_CSV_Entry(SWParam, "DMX_Input_1", DMX_Input_1)
                Write_CSV_Entry(SWParam, "DMX_Input_2", DMX_Input_2)
                Write_CSV_Entry(SWParam, "DMX_Input_3", DMX_Input_3)
                Write_CSV_Entry(SWParam, "DMX_Input_4", DMX_Input_4)

                Write_CSV_Entry(SWParam, "DMX_OutBehaviour1", DMX_OutputBehaviour.DMXOut1_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour2", DMX_OutputBehaviour.DMXOut2_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour3", DMX_OutputBehaviour.DMXOut3_Behaviour)
                Write_CSV_Entry(SWParam, "DMX_OutBehaviour4", DMX_OutputBehaviour.DMXOut4_Behaviour)

                Write_CSV_Entry(SWParam, "DMX_Output_1", DMX_Output_1)
                Write_CSV_Entry(SWParam, "DMX_Output_2", DMX_Output_2)
                Write_CSV_Entry(SWParam, "DMX_Output_3", DMX_Output_3)
                Write_CSV_Entry(SWParam, "DMX_Output_4", DMX_Output_4)
                Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Protlen", valDMX_tx_Protlen)

                Write_CSV_Entry(SWParam, "EEPROM", valhardwareinfo.CMOS_RAM)
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                Write_CSV_Entry(SWParam, "Failed_Starts", valcountersinfo.Failed_Starts)
                Write_CSV_Entry(SWParam, "FanControl", valFanControl)

                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)
                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "MaxTemp", valhardwareinfo.Temp_max_MP)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MP)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)
                Write_CSV_Entry(SWParam, "OEM", OEM)
                ' OverCurrent_OffTime_PSU, the Prim24V pair, PSU_Offtemp, the PSU_Out keys,
                ' PSU_Warntemp and Sek24V are the keys this branch adds to the port list.
                Write_CSV_Entry(SWParam, "OverCurrent_OffTime_PSU", valOverCurrent_OffTime_PSU)
                Write_CSV_Entry(SWParam, "Pin", valPin)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                ' The two Prim24V keys come from the PSU input voltages, and Sek24V further down
                ' reuses the Batt field.
                Write_CSV_Entry(SWParam, "Prim24V_1", Input_Voltage1_PSU)
                Write_CSV_Entry(SWParam, "Prim24V_2", Input_Voltage2_PSU)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "PSU_Offtemp", valOfftemp)

                ' valPSU_Output is read at indexes 0 to 3, so it must hold at least four entries
                ' before this runs. Output 1 is always written.
                Write_CSV_Entry(SWParam, "PSU_Out1", valPSU_Output(0))
                ' An Integer in an If is true when it is non-zero. Outputs 2 to 4 are therefore
                ' written only when CInt of their State_PSU is non-zero, and the key is simply
                ' missing otherwise.
                If CInt(valPSU_Output(1).State_PSU) Then Write_CSV_Entry(SWParam, "PSU_Out2", valPSU_Output(1))
                ' For example, a State_PSU of 0 leaves PSU_Out3 out, while 2, or a Boolean True
                ' that CInt turns into -1, writes it. CInt rounds a fraction to the nearest even
                ' integer, so 0.5 gives 0 and skips the key, while 1.5 gives 2 and writes it.
                If CInt(valPSU_Output(2).State_PSU) Then Write_CSV_Entry(SWParam, "PSU_Out3", valPSU_Output(2))
                ' Each of outputs 2 to 4 is tested on its own, so PSU_Out4 can be written while
                ' PSU_Out3 is left out, and the key numbers then skip one.
                If CInt(valPSU_Output(3).State_PSU) Then Write_CSV_Entry(SWParam, "PSU_Out4", valPSU_Output(3))

                Write_CSV_Entry(SWParam, "PSU_Warntemp", valWarntemp)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                Write_CSV_Entry(SWParam, "RDM_Discovery_Time", valRDM_Discovery_Time)
                Write_CSV_Entry(SWParam, "RDM_Options", CStr(CInt(valRDM_Options)))
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)
                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                ' Sek24V is filled from the Batt field. The DMX-V branch writes the same field as
                ' Accu_Voltage.
                Write_CSV_Entry(SWParam, "Sek24V", valhardwareinfo.Batt)
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)


                Write_CSV_Entry(SWParam, "Timeout_In1", DMX_Input_1.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In2", DMX_Input_2.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In3", DMX_Input_3.Timeout)
                Write_CSV_Entry(SWParam, "Timeout_In4", DMX_Input_4.Timeout)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
                Write_CSV_Entry(SWParam, "TX_Dropped", valNetworkinfo.TX_Dropped)
                Write_CSV_Entry(SWParam, "Multicast", valNetworkinfo.Multicast)
                Write_CSV_Entry(SWParam, "Collisions", valNetworkinfo.Collisions)
                Write_CSV_Entry(SWParam, "RX_Length_Errors", valNetworkinfo.RX_Length_Errors)
                Write_CSV_Entry(SWParam, "RX_Over_Errors", valNetworkinfo.RX_Over_Errors)
                Write_CSV_Entry(SWParam, "RX_CRC_Errors", valNetworkinfo.RX_CRC_Errors)
                Write_CSV_Entry(SWParam, "RX_Frame_Errors", valNetworkinfo.RX_Frame_Errors)
                Write_CSV_Entry(SWParam, "RX_Fifo_Errors", valNetworkinfo.RX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "RX_Missed_Errors", valNetworkinfo.RX_Missed_Errors)
                Write_CSV_Entry(SWParam, "TX_Aborted_Errors", valNetworkinfo.TX_Aborted_Errors)
                Write_CSV_Entry(SWParam, "TX_Carrier_Errors", valNetworkinfo.TX_Carrier_Errors)
                Write_CSV_Entry(SWParam, "TX_Fifo_Errors", valNetworkinfo.TX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "TX_Heartbeat_Errors", valNetworkinfo.TX_Heartbeat_Errors)
                Write_CSV_Entry(SWParam, "TX_Window_Errors", valNetworkinfo.TX_Window_Errors)
                Write_CSV_Entry(SWParam, "RX_Compressed", valNetworkinfo.RX_Compressed)
                Write_CSV_Entry(SWParam, "TX_Compressed", valNetworkinfo.TX_Compressed)
            ' DMX-V branch. It writes DMX input 1, outputs 2 to 4 and the behaviour for output 2
            ' only. Unlike the other models, it writes no ArtNet_as_BC, Telnet_on or RDMNet_Scope
            ' keys.
            Case OEM.OemMasterDmxV
                ' Only this model writes the accumulator state. Its voltage comes from the same
                ' Batt field used for Batt and Sek24V elsewhere.
                Write_CSV_Entry(SWParam, "Accu_State", valhardwareinfo.AccuState)
                Write_CSV_Entry(SWParam, "Accu_Voltage", valhardwareinfo.Batt)
                Write_CSV_Entry(SWParam, "AktTemp", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))

                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Compiler_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Compiler_Time", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Compiler_Ver", valsoftwareinfo.DOS_Ver)

                Write_CSV_Entry(SWParam, "Component_Info", valhardwareinfo.Component_Info1)

                Write_CSV_Entry(SWParam, "Contrast", valContrast)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "Default_Screen", valDefault_Screen)
                Write_CSV_Entry(SWParam, "DefaultScreenNumber", valdefaultScreenNumber)
                Write_CSV_Entry(SWParam, "Demo_Mode", CStr(CInt(DEMO_Mode)))

                Write_CSV_Entry(SWParam, "DMX_Input_1", DMX_Input_1)

                Write_CSV_Entry(SWParam, "DMX_OutBehaviour2", DMX_OutputBehaviour.DMXOut2_Behaviour)

                ' Output keys here keep the numbers 2 to 4, so the export holds no DMX_Output_1
                ' key for this model.
                Write_CSV_Entry(SWParam, "DMX_Output_2", DMX_Output_2)
                Write_CSV_Entry(SWParam, "DMX_Output_3", DMX_Output_3)
                Write_CSV_Entry(SWParam, "DMX_Output_4", DMX_Output_4)
                Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)

                Write_CSV_Entry(SWParam, "EEPROM", valhardwareinfo.CMOS_RAM)
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                Write_CSV_Entry(SWParam, "Failed_Starts", valcountersinfo.Failed_Starts)
                Write_CSV_Entry(SWParam, "FanControl", valFanControl)

                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)

                ' The LED linear and sync keys are written only for this model.
                Write_CSV_Entry(SWParam, "LED_Linear", CStr(CInt(valLED_Linear)))
                Write_CSV_Entry(SWParam, "LED_Sync_Mode", CStr(CInt(valLED_Sync)))

                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "MaxTemp", valhardwareinfo.Temp_max_MP)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MP)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprotGMA)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprotGMA_Send)
                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPin)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                ' This branch writes RDM_over_Eth but neither RDM_Discovery_Time nor RDM_Options.
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)

                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)

                ' Scrsave_Time is followed directly by Serial_No, so no SendACNDraft key is
                ' written; the dimmer also leaves it out.
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)


                ' Only input 1 exists here, so only its timeout is written.
                Write_CSV_Entry(SWParam, "Timeout_In1", DMX_Input_1.Timeout)

                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
                Write_CSV_Entry(SWParam, "TX_Dropped", valNetworkinfo.TX_Dropped)
                Write_CSV_Entry(SWParam, "Multicast", valNetworkinfo.Multicast)
                Write_CSV_Entry(SWParam, "Collisions", valNetworkinfo.Collisions)
                Write_CSV_Entry(SWParam, "RX_Length_Errors", valNetworkinfo.RX_Length_Errors)
                Write_CSV_Entry(SWParam, "RX_Over_Errors", valNetworkinfo.RX_Over_Errors)
                Write_CSV_Entry(SWParam, "RX_CRC_Errors", valNetworkinfo.RX_CRC_Errors)
                Write_CSV_Entry(SWParam, "RX_Frame_Errors", valNetworkinfo.RX_Frame_Errors)
                Write_CSV_Entry(SWParam, "RX_Fifo_Errors", valNetworkinfo.RX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "RX_Missed_Errors", valNetworkinfo.RX_Missed_Errors)
                Write_CSV_Entry(SWParam, "TX_Aborted_Errors", valNetworkinfo.TX_Aborted_Errors)
                Write_CSV_Entry(SWParam, "TX_Carrier_Errors", valNetworkinfo.TX_Carrier_Errors)
                Write_CSV_Entry(SWParam, "TX_Fifo_Errors", valNetworkinfo.TX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "TX_Heartbeat_Errors", valNetworkinfo.TX_Heartbeat_Errors)
                Write_CSV_Entry(SWParam, "TX_Window_Errors", valNetworkinfo.TX_Window_Errors)
                Write_CSV_Entry(SWParam, "RX_Compressed", valNetworkinfo.RX_Compressed)
                Write_CSV_Entry(SWParam, "TX_Compressed", valNetworkinfo.TX_Compressed)
            ' Dimmer branch. The three DimCPU firmware keys take all three Component_Info fields,
            ' in numeric order.
            Case OEM.OemDALDARELPowerDim
                ' The dimmer shares most of its keys with the port list, but it writes no
                ' ArtNet_as_BC, Component_Info or SendACNDraft key, and it picks its DMX keys by
                ' board revision.
                Write_CSV_Entry(SWParam, "AktTemp", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))

                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Compiler_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Compiler_Time", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Compiler_Ver", valsoftwareinfo.DOS_Ver)
                Write_CSV_Entry(SWParam, "Contrast", valContrast)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "Default_Screen", valDefault_Screen)
                Write_CSV_Entry(SWParam, "DefaultScreenNumber", valdefaultScreenNumber)
                Write_CSV_Entry(SWParam, "Demo_Mode", CStr(CInt(DEMO_Mode)))

                Write_CSV_Entry(SWParam, "DimCPU_Firmware_1", valhardwareinfo.Component_Info1)
                Write_CSV_Entry(SWParam, "DimCPU_Firmware_2", valhardwareinfo.Component_Info2)
                Write_CSV_Entry(SWParam, "DimCPU_Firmware_3", valhardwareinfo.Component_Info3)

                ' Val reads the leading number from the revision text, and text with no leading
                ' number gives 0. Any revision below 22 therefore takes the Else layout.
                If Val(Board_Revision) >= 22 Then
                    ' For revision 22 and above, the dimmer reports input 4 and the behaviours of
                    ' outputs 1 to 3. The dimmer channel comes from output 3, and the two plain
                    ' outputs from outputs 1 and 2.
                    Write_CSV_Entry(SWParam, "DMX_Input_4", DMX_Input_4)

                    ' Val("22") and Val("30b") give 22 and 30 and land here, while Val("21") gives
                    ' 21 and Val("B2") gives 0, so both of those take the Else layout.
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour1", PDim_OutputBehaviour.DMXOut1_Behaviour_Dim)
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour2", PDim_OutputBehaviour.DMXOut2_Behaviour_Dim)
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour3", PDim_OutputBehaviour.DMXOut3_Behaviour_Dim)

                    ' Whichever layout runs, exactly one DMX input, three behaviour keys and the
                    ' three PDim keys are written, so the number of dimmer keys does not change
                    ' with the revision.
                    Write_CSV_Entry(SWParam, "PDim_DMX_Dimmer", DMX_Output_3)
                    Write_CSV_Entry(SWParam, "PDim_DMX_Output_1", DMX_Output_1)
                    Write_CSV_Entry(SWParam, "PDim_DMX_Output_2", DMX_Output_2)
                Else
                    ' For revisions below 22, the dimmer reports input 1 and the behaviours of
                    ' outputs 2 to 4. The dimmer channel comes from output 2, and the plain
                    ' outputs from outputs 3 and 4. The PDim key names stay the same in both
                    ' layouts, so each key keeps its meaning whichever physical output feeds it.
                    Write_CSV_Entry(SWParam, "DMX_Input_1", DMX_Input_1)

                    ' In this layout DMX_OutBehaviour1 is never written and DMX_OutBehaviour4 is,
                    ' the reverse of the layout for revision 22 and above.
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour2", PDim_OutputBehaviour.DMXOut2_Behaviour_Dim)
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour3", PDim_OutputBehaviour.DMXOut3_Behaviour_Dim)
                    Write_CSV_Entry(SWParam, "DMX_OutBehaviour4", PDim_OutputBehaviour.DMXOut4_Behaviour_Dim)

                    Write_CSV_Entry(SWParam, "PDim_DMX_Dimmer", DMX_Output_2)
                    Write_CSV_Entry(SWParam, "PDim_DMX_Output_1", DMX_Output_3)
                    Write_CSV_Entry(SWParam, "PDim_DMX_Output_2", DMX_Output_4)
                End If

                ' The transmit lengths and DMX_tx_Protlen come after the revision block, so they
                ' are written for both layouts.
                Write_CSV_Entry(SWParam, "DMX_tx_Breaklen", DMX_tx_Breaklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Marklen", DMX_tx_Marklen)
                Write_CSV_Entry(SWParam, "DMX_tx_Protlen", valDMX_tx_Protlen)

                Write_CSV_Entry(SWParam, "EEPROM", valhardwareinfo.CMOS_RAM)
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)
                Write_CSV_Entry(SWParam, "Failed_Starts", valcountersinfo.Failed_Starts)
                Write_CSV_Entry(SWParam, "FanControl", valFanControl)

                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                ' FrequenceControl_60Hz, JoinDMX_Adr and JoinSettings are written only by the
                ' dimmer branch.
                Write_CSV_Entry(SWParam, "FrequenceControl_60Hz", CStr(CInt(FreqControl)))
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)

                Write_CSV_Entry(SWParam, "JoinDMX_Adr", CStr(CInt(JoinDMX)))
                Write_CSV_Entry(SWParam, "JoinSettings", CStr(CInt(JoinSettings)))

                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "MaxTemp", valhardwareinfo.Temp_max_MP)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)
                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MP)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)
                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)
                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPin)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)
                Write_CSV_Entry(SWParam, "RDM_Discovery_Time", valRDM_Discovery_Time)
                Write_CSV_Entry(SWParam, "RDM_Options", CStr(CInt(valRDM_Options)))
                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)
                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)

                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)

                ' Only one input timeout is written, always from DMX_Input_1, whichever revision
                ' layout was used above.
                Write_CSV_Entry(SWParam, "Timeout_In1", DMX_Input_1.Timeout)

                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
                Write_CSV_Entry(SWParam, "TX_Dropped", valNetworkinfo.TX_Dropped)
                Write_CSV_Entry(SWParam, "Multicast", valNetworkinfo.Multicast)
                Write_CSV_Entry(SWParam, "Collisions", valNetworkinfo.Collisions)
                Write_CSV_Entry(SWParam, "RX_Length_Errors", valNetworkinfo.RX_Length_Errors)
                Write_CSV_Entry(SWParam, "RX_Over_Errors", valNetworkinfo.RX_Over_Errors)
                Write_CSV_Entry(SWParam, "RX_CRC_Errors", valNetworkinfo.RX_CRC_Errors)
                Write_CSV_Entry(SWParam, "RX_Frame_Errors", valNetworkinfo.RX_Frame_Errors)
                Write_CSV_Entry(SWParam, "RX_Fifo_Errors", valNetworkinfo.RX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "RX_Missed_Errors", valNetworkinfo.RX_Missed_Errors)
                Write_CSV_Entry(SWParam, "TX_Aborted_Errors", valNetworkinfo.TX_Aborted_Errors)
                Write_CSV_Entry(SWParam, "TX_Carrier_Errors", valNetworkinfo.TX_Carrier_Errors)
                Write_CSV_Entry(SWParam, "TX_Fifo_Errors", valNetworkinfo.TX_Fifo_Errors)
                Write_CSV_Entry(SWParam, "TX_Heartbeat_Errors", valNetworkinfo.TX_Heartbeat_Errors)
                Write_CSV_Entry(SWParam, "TX_Window_Errors", valNetworkinfo.TX_Window_Errors)
                Write_CSV_Entry(SWParam, "RX_Compressed", valNetworkinfo.RX_Compressed)
                Write_CSV_Entry(SWParam, "TX_Compressed", valNetworkinfo.TX_Compressed)

            ' Rack branch. It writes no DMX input or output keys. It shares the gate's memory,
            ' version, Pin and remote keys and adds the RDM keys of the port models.
            Case OEM.OemMasterPortRM
                ' The rack writes ArtNet_as_BC before ArtNet_2nd_IP, the reverse of the order used
                ' by every other branch that writes both keys.
                Write_CSV_Entry(SWParam, "ArtNet_as_BC", CStr(CInt(valArtnet_as_BC)))
                Write_CSV_Entry(SWParam, "ArtNet_2nd_IP", CInt(valArtnet_2nd_IP))
                Write_CSV_Entry(SWParam, "ArtNet4", valArtnet4)
                Write_CSV_Entry(SWParam, "ArtnetRemote_Control", CStr(CInt(ArtnetRemote_Control)))

                Write_CSV_Entry(SWParam, "ArtNetwork", ArtNetwork)

                Write_CSV_Entry(SWParam, "Batt", valhardwareinfo.Batt)

                Write_CSV_Entry(SWParam, "BIOS_Ver", valsoftwareinfo.BIOS_Ver)
                Write_CSV_Entry(SWParam, "Board_Version", valhardwareinfo.BoardVersion)

                Write_CSV_Entry(SWParam, "CMOS_RAM", valhardwareinfo.CMOS_RAM)
                ' Component_Info3 is written here and again as SL_Keyboard_FirmwareVersion further
                ' down, so the same value appears under two keys.
                Write_CSV_Entry(SWParam, "Component_Info1", valhardwareinfo.Component_Info1)
                Write_CSV_Entry(SWParam, "Component_Info2", valhardwareinfo.Component_Info2)
                Write_CSV_Entry(SWParam, "Component_Info3", valhardwareinfo.Component_Info3)
                Write_CSV_Entry(SWParam, "CPU_Board", valhardwareinfo.CPU_Board)
                Write_CSV_Entry(SWParam, "CPU_Manufacturer", valhardwareinfo.CPU_Manufacturer)
                Write_CSV_Entry(SWParam, "Debug_Mode", valDebug)
                Write_CSV_Entry(SWParam, "DOS_Ver", valsoftwareinfo.DOS_Ver)


                ' Besides having no DMX input or output keys, the rack writes no DMX_tx keys and
                ' no Timeout keys at all.
                Write_CSV_Entry(SWParam, "EtherMedia", valSetEtherMedia)
                Write_CSV_Entry(SWParam, "Ethmedia", valNetworkinfo.Eth_media_value)

                ' The rack model reads valFanControl_RM under the same FanControl key the other
                ' models use.
                Write_CSV_Entry(SWParam, "FanControl", valFanControl_RM)

                Write_CSV_Entry(SWParam, "Build", valsoftwareinfo.Build)
                Write_CSV_Entry(SWParam, "Flash_Size", valhardwareinfo.Flash_Size)
                Write_CSV_Entry(SWParam, "Free_Mem", valsoftwareinfo.Free_Mem)
                Write_CSV_Entry(SWParam, "FrontLED", valFrontLED)
                Write_CSV_Entry(SWParam, "FTP", valFTP)
                Write_CSV_Entry(SWParam, "FullDuplex", valFullDuplex)
                Write_CSV_Entry(SWParam, "GW", valGW.ToString)
                Write_CSV_Entry(SWParam, "IP", valIP.ToString)

                Write_CSV_Entry(SWParam, "MAC", valhardwareinfo)
                Write_CSV_Entry(SWParam, "Menutmo_Time", valMenutmo_Time)

                ' MultiUniverseRouting is written only by this branch.
                Write_CSV_Entry(SWParam, "MultiUniverseRouting", valMultiUniv)

                Write_CSV_Entry(SWParam, "Net_IPMode", valNet_Ipmode)
                Write_CSV_Entry(SWParam, "Net_Speed", Net_Speed)
                Write_CSV_Entry(SWParam, "Net_Timeout", Net_Timeout_MGRC)
                Write_CSV_Entry(SWParam, "Net_txProtlen", valNet_txProtlen)
                Write_CSV_Entry(SWParam, "Net_TXRate", valNet_TXRate)


                Write_CSV_Entry(SWParam, "NWProt", valNwprot)
                Write_CSV_Entry(SWParam, "NWProt_Send", valNwprot_Send)

                Write_CSV_Entry(SWParam, "OEM", OEM)
                Write_CSV_Entry(SWParam, "Pin", valPinMG)
                Write_CSV_Entry(SWParam, "PN", valhardwareinfo.PN)
                Write_CSV_Entry(SWParam, "PowerOn_Starts", valcountersinfo.PowerON_Starts)
                Write_CSV_Entry(SWParam, "Prod_Date", valhardwareinfo.Prod_date)
                Write_CSV_Entry(SWParam, "Prog_Size", valsoftwareinfo.Prog_Size)
                Write_CSV_Entry(SWParam, "RAM_Size", valhardwareinfo.RAM_Size)

                Write_CSV_Entry(SWParam, "RDM_Discovery_Time", valRDM_Discovery_Time)
                Write_CSV_Entry(SWParam, "RDM_Options", CStr(CInt(valRDM_Options)))

                Write_CSV_Entry(SWParam, "RDM_over_Eth", RDM_over_Eth)
                Write_CSV_Entry(SWParam, "RDMNet_Scope", valScope)

                ' The rack writes Remote_Protocol from MGRemoteProt but has no Remote_IP or
                ' Remote_Timeout key.
                Write_CSV_Entry(SWParam, "Remote_Protocol", MGRemoteProt)

                Write_CSV_Entry(SWParam, "Rep_Date", valhardwareinfo.Rep_date)

                ' As in the gate branch, Repair_Counter is filled from the Failed_Starts counter.
                Write_CSV_Entry(SWParam, "Repair_Counter", valcountersinfo.Failed_Starts)

                Write_CSV_Entry(SWParam, "Running_Time", (valcountersinfo.Running_Time).ToString)

                Write_CSV_Entry(SWParam, "Scr_Events", CStr(CInt(valScr_Events)))
                Write_CSV_Entry(SWParam, "Scrsave_Time", valScrsave_Time)
                Write_CSV_Entry(SWParam, "SendACNDraft", CStr(CInt(valSendACNDraft)))
                Write_CSV_Entry(SWParam, "Serial_No", valhardwareinfo.Serial_No)
                Write_CSV_Entry(SWParam, "SL_Keyboard_FirmwareVersion", valhardwareinfo.Component_Info3)
                Write_CSV_Entry(SWParam, "DNS_SD_on", valDNS_SD_on)
                Write_CSV_Entry(SWParam, "Software_Version", valsoftwareinfo.Software_Version)
                Write_CSV_Entry(SWParam, "Subn", valSubn.ToString)
                Write_CSV_Entry(SWParam, "SW_Date_Time", valsoftwareinfo.SW_Date_Time)
                Write_CSV_Entry(SWParam, "Telnet_on", Telnet_on)
                Write_CSV_Entry(SWParam, "Temp_Board", valhardwareinfo.Temp_Board)
                Write_CSV_Entry(SWParam, "Temp_CPU", valhardwareinfo.Temp_CPU)

                Write_CSV_Entry(SWParam, "UDP_Receive_Checksum_Off", valRecv_ChkSOff)
                Write_CSV_Entry(SWParam, "UDP_Send_Checksum_Off", valSend_ChkSOff)
                Write_CSV_Entry(SWParam, "Used_Mem", valsoftwareinfo.Used_Mem)
                Write_CSV_Entry(SWParam, "Voltage", valhardwareinfo.Voltage)
                Write_CSV_Entry(SWParam, "XPR", valsoftwareinfo.XPR)
                ' The rack model writes the same short set of seven network counters as the rail
                ' controller, ending at RX_Dropped.
                Write_CSV_Entry(SWParam, "RX_Packets", valNetworkinfo.RX_Packets)
                Write_CSV_Entry(SWParam, "TX_Packets", valNetworkinfo.TX_Packets)
                Write_CSV_Entry(SWParam, "RX_Bytes", valNetworkinfo.RX_Bytes)
                Write_CSV_Entry(SWParam, "TX_Bytes", valNetworkinfo.TX_Bytes)
                Write_CSV_Entry(SWParam, "RX_Errors", valNetworkinfo.RX_Errors)
                Write_CSV_Entry(SWParam, "TX_Errors", valNetworkinfo.TX_Errors)
                Write_CSV_Entry(SWParam, "RX_Dropped", valNetworkinfo.RX_Dropped)
            ' An OEM value of 1140 matches this empty branch. It writes no model keys, only the
            ' log keys below.
            Case CType(1140, OEM)
        End Select

        ' The syslog and log filter keys are written for every OEM value, after the model block,
        ' so they always come last.
        Write_CSV_Entry(SWParam, "Syslog_IP", valSyslog_IP.ToString)
        ' Syslog_Port, Log_Priority, LogTargets and LogSources are passed as they are, while
        ' Syslog_IP above goes through ToString like the IP, GW and Subn keys. If any earlier
        ' Write_CSV_Entry call or conversion raises an error, none of these keys is reached.
        Write_CSV_Entry(SWParam, "Syslog_Port", valSyslog_Port)
        Write_CSV_Entry(SWParam, "Log_Priority", valLog_Priority)
        Write_CSV_Entry(SWParam, "LogTargets", valLogTargets)
        ' For the 1140 case and for an OEM value no Case matches, the export consists only of
        ' these five entries, with no OEM key to tell which model it came from.
        Write_CSV_Entry(SWParam, "LogSources", valLogSources)

    End Sub


#End Region

End Class

End Namespace
