Namespace My.Resources

    Partial Friend Class Strings

        Friend Shared ReadOnly Property Name_Broker_Port() As String
            Get
                Return ResourceManager.GetString("Name_Broker_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Buffer() As String
            Get
                Return ResourceManager.GetString("Name_Buffer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Build() As String
            Get
                Return ResourceManager.GetString("Name_Build", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BypassLevel() As String
            Get
                Return ResourceManager.GetString("Name_BypassLevel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BypassTime() As String
            Get
                Return ResourceManager.GetString("Name_BypassTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_CMOS_RAM() As String
            Get
                Return ResourceManager.GetString("Name_CMOS_RAM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Collisions() As String
            Get
                Return ResourceManager.GetString("Name_Collisions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_CommunicationTimeout() As String
            Get
                Return ResourceManager.GetString("Name_CommunicationTimeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Compiler_date() As String
            Get
                Return ResourceManager.GetString("Name_Compiler_date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Compiler_Time() As String
            Get
                Return ResourceManager.GetString("Name_Compiler_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Compiler_Ver() As String
            Get
                Return ResourceManager.GetString("Name_Compiler_Ver", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Component_Info() As String
            Get
                Return ResourceManager.GetString("Name_Component_Info", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Component_Info1() As String
            Get
                Return ResourceManager.GetString("Name_Component_Info1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Component_Info2() As String
            Get
                Return ResourceManager.GetString("Name_Component_Info2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Component_Info3() As String
            Get
                Return ResourceManager.GetString("Name_Component_Info3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Config() As String
            Get
                Return ResourceManager.GetString("Name_Config", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ConfigMG1() As String
            Get
                Return ResourceManager.GetString("Name_ConfigMG1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Contrast() As String
            Get
                Return ResourceManager.GetString("Name_Contrast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Control_Mask() As String
            Get
                Return ResourceManager.GetString("Name_Control_Mask", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Controlmode_DMXView() As String
            Get
                Return ResourceManager.GetString("Name_Controlmode_DMXView", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Controlmode_PSU() As String
            Get
                Return ResourceManager.GetString("Name_Controlmode_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Counters() As String
            Get
                Return ResourceManager.GetString("Name_Counters", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_CPU_Board() As String
            Get
                Return ResourceManager.GetString("Name_CPU_Board", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_CPU_Manufacturer() As String
            Get
                Return ResourceManager.GetString("Name_CPU_Manufacturer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Data_Control_Time() As String
            Get
                Return ResourceManager.GetString("Name_Data_Control_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Debug() As String
            Get
                Return ResourceManager.GetString("Name_Debug", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Debuglevel() As String
            Get
                Return ResourceManager.GetString("Name_Debuglevel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Default_Screen() As String
            Get
                Return ResourceManager.GetString("Name_Default_Screen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DEMO() As String
            Get
                Return ResourceManager.GetString("Name_DEMO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Backlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Backlvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Bits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Bits", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Bits16bit() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Bits16bit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_BitsBaseload() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsBaseload", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_BitsBypass() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsBypass", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_BitsPriority() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsPriority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_BitsRelayBackupLvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_BitsRelayBackupLvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Channel_Max_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Channel_Max_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Cube_Temp() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Cube_Temp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Curdown() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Curdown", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Current_Offset_Calibration() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Current_Offset_Calibration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Curve() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Curve", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Dimmer_errs() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Dimmer_errs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Dimmer_Output_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Dimmer_Output_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Dimmer_Type() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Dimmer_Type", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Err_Inv() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Err_Inv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Err_Mask() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Err_Mask", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Hilvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Hilvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Input_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Input_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Ioffset() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Ioffset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Line_Freq() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Line_Freq", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Line_Max_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Line_Max_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Line_Volt_Cal() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Line_Volt_Cal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Line_Voltage() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Line_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Lolvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Lolvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Lvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Lvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Manlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Manlvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Maxlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Maxlvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Mbits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Mbits", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Minlvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Minlvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Mode() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Nom_Line_Voltage() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Nom_Line_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_NonDim_Output_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_NonDim_Output_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Adr() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Adr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Backup_Lvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Backup_Lvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Errs() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Errs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Lvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Lvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Manual_Lvl() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Manual_Lvl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_MaxCurr() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_MaxCurr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Opt_Rel_Output_Current() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Opt_Rel_Output_Current", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Out1() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Out1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Out2_5kW_Relay() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Out2_5kW_Relay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Out2_NonDim() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Out2_NonDim", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Out3() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Out3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Relaybits() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Relaybits", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Swlvl1() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Swlvl1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Swlvl2() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Swlvl2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Ti() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Ti", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Tin() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Tin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_To() As String
            Get
                Return ResourceManager.GetString("Name_Dim_To", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dim_Tout() As String
            Get
                Return ResourceManager.GetString("Name_Dim_Tout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Dimmer() As String
            Get
                Return ResourceManager.GetString("Name_Dimmer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DiscoveryAutoSwitch() As String
            Get
                Return ResourceManager.GetString("Name_DiscoveryAutoSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_Chan() As String
            Get
                Return ResourceManager.GetString("Name_DMX_Chan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_Channel() As String
            Get
                Return ResourceManager.GetString("Name_DMX_Channel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_Config2() As String
            Get
                Return ResourceManager.GetString("Name_DMX_Config2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_Output_behavior_embedded() As String
            Get
                Return ResourceManager.GetString("Name_DMX_Output_behavior_embedded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_PortConfig() As String
            Get
                Return ResourceManager.GetString("Name_DMX_PortConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_Start() As String
            Get
                Return ResourceManager.GetString("Name_DMX_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_tx_Breaklen() As String
            Get
                Return ResourceManager.GetString("Name_DMX_tx_Breaklen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_tx_Marklen() As String
            Get
                Return ResourceManager.GetString("Name_DMX_tx_Marklen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX_tx_Protlen() As String
            Get
                Return ResourceManager.GetString("Name_DMX_tx_Protlen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX1() As String
            Get
                Return ResourceManager.GetString("Name_DMX1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMX2() As String
            Get
                Return ResourceManager.GetString("Name_DMX2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin() As String
            Get
                Return ResourceManager.GetString("Name_DMXin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin1() As String
            Get
                Return ResourceManager.GetString("Name_DMXin1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin2() As String
            Get
                Return ResourceManager.GetString("Name_DMXin2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin3() As String
            Get
                Return ResourceManager.GetString("Name_DMXin3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin4() As String
            Get
                Return ResourceManager.GetString("Name_DMXin4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin5() As String
            Get
                Return ResourceManager.GetString("Name_DMXin5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin6() As String
            Get
                Return ResourceManager.GetString("Name_DMXin6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin7() As String
            Get
                Return ResourceManager.GetString("Name_DMXin7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXin8() As String
            Get
                Return ResourceManager.GetString("Name_DMXin8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout() As String
            Get
                Return ResourceManager.GetString("Name_DMXout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout1() As String
            Get
                Return ResourceManager.GetString("Name_DMXout1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout2() As String
            Get
                Return ResourceManager.GetString("Name_DMXout2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout3() As String
            Get
                Return ResourceManager.GetString("Name_DMXout3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout3_Dimmer() As String
            Get
                Return ResourceManager.GetString("Name_DMXout3_Dimmer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout4() As String
            Get
                Return ResourceManager.GetString("Name_DMXout4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout4_Dimmer() As String
            Get
                Return ResourceManager.GetString("Name_DMXout4_Dimmer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout5() As String
            Get
                Return ResourceManager.GetString("Name_DMXout5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout6() As String
            Get
                Return ResourceManager.GetString("Name_DMXout6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout7() As String
            Get
                Return ResourceManager.GetString("Name_DMXout7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXout8() As String
            Get
                Return ResourceManager.GetString("Name_DMXout8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DMXTimeout() As String
            Get
                Return ResourceManager.GetString("Name_DMXTimeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DNS() As String
            Get
                Return ResourceManager.GetString("Name_DNS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DNS_SD_on() As String
            Get
                Return ResourceManager.GetString("Name_DNS_SD_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Domain() As String
            Get
                Return ResourceManager.GetString("Name_Domain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DOS_Ver() As String
            Get
                Return ResourceManager.GetString("Name_DOS_Ver", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_DP_Buffer_Mode() As String
            Get
                Return ResourceManager.GetString("Name_DP_Buffer_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EAN() As String
            Get
                Return ResourceManager.GetString("Name_EAN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EEPROM_Size() As String
            Get
                Return ResourceManager.GetString("Name_EEPROM_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ESTAcode() As String
            Get
                Return ResourceManager.GetString("Name_ESTAcode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Eth_Merge() As String
            Get
                Return ResourceManager.GetString("Name_Eth_Merge", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Eth_Merge_allg() As String
            Get
                Return ResourceManager.GetString("Name_Eth_Merge_allg", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthMedia() As String
            Get
                Return ResourceManager.GetString("Name_EthMedia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut1() As String
            Get
                Return ResourceManager.GetString("Name_EthOut1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut2() As String
            Get
                Return ResourceManager.GetString("Name_EthOut2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut3() As String
            Get
                Return ResourceManager.GetString("Name_EthOut3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut4() As String
            Get
                Return ResourceManager.GetString("Name_EthOut4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut5() As String
            Get
                Return ResourceManager.GetString("Name_EthOut5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut6() As String
            Get
                Return ResourceManager.GetString("Name_EthOut6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut7() As String
            Get
                Return ResourceManager.GetString("Name_EthOut7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_EthOut8() As String
            Get
                Return ResourceManager.GetString("Name_EthOut8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Expert() As String
            Get
                Return ResourceManager.GetString("Name_Expert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Failed_Starts() As String
            Get
                Return ResourceManager.GetString("Name_Failed_Starts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_FanControl() As String
            Get
                Return ResourceManager.GetString("Name_FanControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Filter_config() As String
            Get
                Return ResourceManager.GetString("Name_Filter_config", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Firmware() As String
            Get
                Return ResourceManager.GetString("Name_Firmware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_FirmwareVersion() As String
            Get
                Return ResourceManager.GetString("Name_FirmwareVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Flash_Size() As String
            Get
                Return ResourceManager.GetString("Name_Flash_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Free_Mem() As String
            Get
                Return ResourceManager.GetString("Name_Free_Mem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_FreqControl() As String
            Get
                Return ResourceManager.GetString("Name_FreqControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_FullDuplex() As String
            Get
                Return ResourceManager.GetString("Name_FullDuplex", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Gap() As String
            Get
                Return ResourceManager.GetString("Name_Gap", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_GW() As String
            Get
                Return ResourceManager.GetString("Name_GW", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Hardware() As String
            Get
                Return ResourceManager.GetString("Name_Hardware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Hardware_Informationen() As String
            Get
                Return ResourceManager.GetString("Name_Hardware_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_HelpDialog() As String
            Get
                Return ResourceManager.GetString("Name_HelpDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_HelpDialog_default() As String
            Get
                Return ResourceManager.GetString("Name_HelpDialog_default", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Hsa() As String
            Get
                Return ResourceManager.GetString("Name_Hsa", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Input_Voltage1() As String
            Get
                Return ResourceManager.GetString("Name_Input_Voltage1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Input_Voltage2() As String
            Get
                Return ResourceManager.GetString("Name_Input_Voltage2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_IP() As String
            Get
                Return ResourceManager.GetString("Name_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_IPHinweis() As String
            Get
                Return ResourceManager.GetString("Name_IPHinweis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_IPSet() As String
            Get
                Return ResourceManager.GetString("Name_IPSet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_JitterTime() As String
            Get
                Return ResourceManager.GetString("Name_JitterTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_JoinDMX() As String
            Get
                Return ResourceManager.GetString("Name_JoinDMX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_JoinSettings() As String
            Get
                Return ResourceManager.GetString("Name_JoinSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_DMX1_Out() As String
            Get
                Return ResourceManager.GetString("Name_LCon_DMX1_Out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_DMX1_Start() As String
            Get
                Return ResourceManager.GetString("Name_LCon_DMX1_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_DMX2_Len() As String
            Get
                Return ResourceManager.GetString("Name_LCon_DMX2_Len", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_DMX2_Out() As String
            Get
                Return ResourceManager.GetString("Name_LCon_DMX2_Out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_DMX2_Start() As String
            Get
                Return ResourceManager.GetString("Name_LCon_DMX2_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_IO_Type() As String
            Get
                Return ResourceManager.GetString("Name_LCon_IO_Type", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_Param_set() As String
            Get
                Return ResourceManager.GetString("Name_LCon_Param_set", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_Param_set_name() As String
            Get
                Return ResourceManager.GetString("Name_LCon_Param_set_name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_Telescope_Diag() As String
            Get
                Return ResourceManager.GetString("Name_LCon_Telescope_Diag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LCon_Telescope_Number() As String
            Get
                Return ResourceManager.GetString("Name_LCon_Telescope_Number", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LED_Kurve() As String
            Get
                Return ResourceManager.GetString("Name_LED_Kurve", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LED_Sync() As String
            Get
                Return ResourceManager.GetString("Name_LED_Sync", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Lichtconfig() As String
            Get
                Return ResourceManager.GetString("Name_Lichtconfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LightAutoSwitch() As String
            Get
                Return ResourceManager.GetString("Name_LightAutoSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Log_Priority() As String
            Get
                Return ResourceManager.GetString("Name_Log_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogOutput_ArtDiag() As String
            Get
                Return ResourceManager.GetString("Name_LogOutput_ArtDiag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogOutput_serial() As String
            Get
                Return ResourceManager.GetString("Name_LogOutput_serial", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogOutput_Syslog() As String
            Get
                Return ResourceManager.GetString("Name_LogOutput_Syslog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogOutput_Telnet() As String
            Get
                Return ResourceManager.GetString("Name_LogOutput_Telnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogSources() As String
            Get
                Return ResourceManager.GetString("Name_LogSources", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_LogTargets() As String
            Get
                Return ResourceManager.GetString("Name_LogTargets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Longname() As String
            Get
                Return ResourceManager.GetString("Name_Longname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MA_Buffer() As String
            Get
                Return ResourceManager.GetString("Name_MA_Buffer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MA_RemoteCtl() As String
            Get
                Return ResourceManager.GetString("Name_MA_RemoteCtl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MA_Trigchan_Receive() As String
            Get
                Return ResourceManager.GetString("Name_MA_Trigchan_Receive", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MA_Trigchan_Send() As String
            Get
                Return ResourceManager.GetString("Name_MA_Trigchan_Send", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MAC() As String
            Get
                Return ResourceManager.GetString("Name_MAC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Master_Address() As String
            Get
                Return ResourceManager.GetString("Name_Master_Address", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Max_Retry() As String
            Get
                Return ResourceManager.GetString("Name_Max_Retry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Max_Tsdr() As String
            Get
                Return ResourceManager.GetString("Name_Max_Tsdr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Maximal_Current_PSU() As String
            Get
                Return ResourceManager.GetString("Name_Maximal_Current_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_mDNS_on() As String
            Get
                Return ResourceManager.GetString("Name_mDNS_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Menutmo_Time() As String
            Get
                Return ResourceManager.GetString("Name_Menutmo_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Mergemode() As String
            Get
                Return ResourceManager.GetString("Name_Mergemode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MGRemoteProt() As String
            Get
                Return ResourceManager.GetString("Name_MGRemoteProt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Min_Slave_Int() As String
            Get
                Return ResourceManager.GetString("Name_Min_Slave_Int", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Min_Tsdr() As String
            Get
                Return ResourceManager.GetString("Name_Min_Tsdr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Modus() As String
            Get
                Return ResourceManager.GetString("Name_Modus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_MPRMProfile() As String
            Get
                Return ResourceManager.GetString("Name_MPRMProfile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Multicast() As String
            Get
                Return ResourceManager.GetString("Name_Multicast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Net_Speed() As String
            Get
                Return ResourceManager.GetString("Name_Net_Speed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Net_Timeout() As String
            Get
                Return ResourceManager.GetString("Name_Net_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Net_txProtlen() As String
            Get
                Return ResourceManager.GetString("Name_Net_txProtlen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Net_TXRate() As String
            Get
                Return ResourceManager.GetString("Name_Net_TXRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_NetIpmode() As String
            Get
                Return ResourceManager.GetString("Name_NetIpmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_NetSwitch() As String
            Get
                Return ResourceManager.GetString("Name_NetSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Network() As String
            Get
                Return ResourceManager.GetString("Name_Network", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Netzwerk_Informationen() As String
            Get
                Return ResourceManager.GetString("Name_Netzwerk_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_NodeReport() As String
            Get
                Return ResourceManager.GetString("Name_NodeReport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_NumPorts() As String
            Get
                Return ResourceManager.GetString("Name_NumPorts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Nwprot() As String
            Get
                Return ResourceManager.GetString("Name_Nwprot", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Nwprot_Sende() As String
            Get
                Return ResourceManager.GetString("Name_Nwprot_Sende", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Offtemp() As String
            Get
                Return ResourceManager.GetString("Name_Offtemp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_OpenFileDialog() As String
            Get
                Return ResourceManager.GetString("Name_OpenFileDialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_OverCurrent_OffTime_PSU() As String
            Get
                Return ResourceManager.GetString("Name_OverCurrent_OffTime_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Password() As String
            Get
                Return ResourceManager.GetString("Name_Password", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Patching() As String
            Get
                Return ResourceManager.GetString("Name_Patching", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Phase_Conn() As String
            Get
                Return ResourceManager.GetString("Name_Phase_Conn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Pin_MP() As String
            Get
                Return ResourceManager.GetString("Name_Pin_MP", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
