Namespace My.Resources

    Partial Friend Class Strings

        Friend Shared ReadOnly Property Description_Min_Tsdr() As String
            Get
                Return ResourceManager.GetString("Description_Min_Tsdr", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Modus() As String
            Get
                Return ResourceManager.GetString("Description_Modus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_MPRM_DMXOutput() As String
            Get
                Return ResourceManager.GetString("Description_MPRM_DMXOutput", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_MPRMProfile() As String
            Get
                Return ResourceManager.GetString("Description_MPRMProfile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Multicast() As String
            Get
                Return ResourceManager.GetString("Description_Multicast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_MultiUniv() As String
            Get
                Return ResourceManager.GetString("Description_MultiUniv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Net_Speed() As String
            Get
                Return ResourceManager.GetString("Description_Net_Speed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Net_Timeout() As String
            Get
                Return ResourceManager.GetString("Description_Net_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Net_txProtlen() As String
            Get
                Return ResourceManager.GetString("Description_Net_txProtlen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Net_TXRate() As String
            Get
                Return ResourceManager.GetString("Description_Net_TXRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_NetIpmode() As String
            Get
                Return ResourceManager.GetString("Description_NetIpmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_NetSwitch() As String
            Get
                Return ResourceManager.GetString("Description_NetSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Network() As String
            Get
                Return ResourceManager.GetString("Description_Network", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Netzwerk_Informationen() As String
            Get
                Return ResourceManager.GetString("Description_Netzwerk_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_NodeReport() As String
            Get
                Return ResourceManager.GetString("Description_NodeReport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_NumPorts() As String
            Get
                Return ResourceManager.GetString("Description_NumPorts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Nwprot() As String
            Get
                Return ResourceManager.GetString("Description_Nwprot", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Nwprot_Sende() As String
            Get
                Return ResourceManager.GetString("Description_Nwprot_Sende", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Offtemp() As String
            Get
                Return ResourceManager.GetString("Description_Offtemp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_OverCurrent_OffTime_PSU() As String
            Get
                Return ResourceManager.GetString("Description_OverCurrent_OffTime_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Parameter_Uebernahme_von_hier() As String
            Get
                Return ResourceManager.GetString("Description_Parameter_Uebernahme_von_hier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Password() As String
            Get
                Return ResourceManager.GetString("Description_Password", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Patching() As String
            Get
                Return ResourceManager.GetString("Description_Patching", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Phase_Conn() As String
            Get
                Return ResourceManager.GetString("Description_Phase_Conn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Pin_MP() As String
            Get
                Return ResourceManager.GetString("Description_Pin_MP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_PN() As String
            Get
                Return ResourceManager.GetString("Description_PN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Poll_Timeout() As String
            Get
                Return ResourceManager.GetString("Description_Poll_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Pollinterval() As String
            Get
                Return ResourceManager.GetString("Description_Pollinterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Port() As String
            Get
                Return ResourceManager.GetString("Description_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_In_0() As String
            Get
                Return ResourceManager.GetString("Description_Ports_In_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_In_1() As String
            Get
                Return ResourceManager.GetString("Description_Ports_In_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_In_2() As String
            Get
                Return ResourceManager.GetString("Description_Ports_In_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_In_3() As String
            Get
                Return ResourceManager.GetString("Description_Ports_In_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_Out_0() As String
            Get
                Return ResourceManager.GetString("Description_Ports_Out_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_Out_1() As String
            Get
                Return ResourceManager.GetString("Description_Ports_Out_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_Out_2() As String
            Get
                Return ResourceManager.GetString("Description_Ports_Out_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Ports_Out_3() As String
            Get
                Return ResourceManager.GetString("Description_Ports_Out_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_PowerOn_Starts() As String
            Get
                Return ResourceManager.GetString("Description_PowerOn_Starts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Primary_Voltage() As String
            Get
                Return ResourceManager.GetString("Description_Primary_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Priority() As String
            Get
                Return ResourceManager.GetString("Description_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Prod_Date() As String
            Get
                Return ResourceManager.GetString("Description_Prod_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Prog_Size() As String
            Get
                Return ResourceManager.GetString("Description_Prog_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_PSU_Strom() As String
            Get
                Return ResourceManager.GetString("Description_PSU_Strom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RAM_Size() As String
            Get
                Return ResourceManager.GetString("Description_RAM_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RCRemoteProt() As String
            Get
                Return ResourceManager.GetString("Description_RCRemoteProt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDM_Discovery_Enable() As String
            Get
                Return ResourceManager.GetString("Description_RDM_Discovery_Enable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDM_Discovery_Time() As String
            Get
                Return ResourceManager.GetString("Description_RDM_Discovery_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDM_Enable() As String
            Get
                Return ResourceManager.GetString("Description_RDM_Enable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDM_Options() As String
            Get
                Return ResourceManager.GetString("Description_RDM_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDM_over_Eth() As String
            Get
                Return ResourceManager.GetString("Description_RDM_over_Eth", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RDMNet_on() As String
            Get
                Return ResourceManager.GetString("Description_RDMNet_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Recv_Checksum_Off() As String
            Get
                Return ResourceManager.GetString("Description_Recv_Checksum_Off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Remote_IP() As String
            Get
                Return ResourceManager.GetString("Description_Remote_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Remote_Timeout() As String
            Get
                Return ResourceManager.GetString("Description_Remote_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Rep_Date() As String
            Get
                Return ResourceManager.GetString("Description_Rep_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RevCheck() As String
            Get
                Return ResourceManager.GetString("Description_RevCheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Revision() As String
            Get
                Return ResourceManager.GetString("Description_Revision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_Break_length() As String
            Get
                Return ResourceManager.GetString("Description_RM_Break_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_MAB_length() As String
            Get
                Return ResourceManager.GetString("Description_RM_MAB_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_MBB_length() As String
            Get
                Return ResourceManager.GetString("Description_RM_MBB_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_MBSL_length() As String
            Get
                Return ResourceManager.GetString("Description_RM_MBSL_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_Mode() As String
            Get
                Return ResourceManager.GetString("Description_RM_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_Prot_len() As String
            Get
                Return ResourceManager.GetString("Description_RM_Prot_len", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RM_Startcode() As String
            Get
                Return ResourceManager.GetString("Description_RM_Startcode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Running_Time() As String
            Get
                Return ResourceManager.GetString("Description_Running_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Bytes() As String
            Get
                Return ResourceManager.GetString("Description_RX_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Compressed() As String
            Get
                Return ResourceManager.GetString("Description_RX_Compressed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Crc_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Crc_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Dropped() As String
            Get
                Return ResourceManager.GetString("Description_RX_Dropped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Fifo_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Fifo_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Frame_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Frame_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Length_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Length_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Missed_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Missed_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Over_Errors() As String
            Get
                Return ResourceManager.GetString("Description_RX_Over_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Packets() As String
            Get
                Return ResourceManager.GetString("Description_RX_Packets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Session() As String
            Get
                Return ResourceManager.GetString("Description_RX_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Subnet() As String
            Get
                Return ResourceManager.GetString("Description_RX_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_RX_Universe() As String
            Get
                Return ResourceManager.GetString("Description_RX_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_sACNRange_Start() As String
            Get
                Return ResourceManager.GetString("Description_sACNRange_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_sACNVersion() As String
            Get
                Return ResourceManager.GetString("Description_sACNVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Scope() As String
            Get
                Return ResourceManager.GetString("Description_Scope", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Screensaver_Events() As String
            Get
                Return ResourceManager.GetString("Description_Screensaver_Events", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Scrsave_Time() As String
            Get
                Return ResourceManager.GetString("Description_Scrsave_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Secondary_Voltage() As String
            Get
                Return ResourceManager.GetString("Description_Secondary_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Send_Checksum_Off() As String
            Get
                Return ResourceManager.GetString("Description_Send_Checksum_Off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SendACNDraft() As String
            Get
                Return ResourceManager.GetString("Description_SendACNDraft", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Serial_No() As String
            Get
                Return ResourceManager.GetString("Description_Serial_No", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Session() As String
            Get
                Return ResourceManager.GetString("Description_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SetEtherMedia() As String
            Get
                Return ResourceManager.GetString("Description_SetEtherMedia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Shortname() As String
            Get
                Return ResourceManager.GetString("Description_Shortname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SL_Mode() As String
            Get
                Return ResourceManager.GetString("Description_SL_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slave_Count() As String
            Get
                Return ResourceManager.GetString("Description_Slave_Count", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrmSet_DMX2_Count() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrmSet_DMX2_Count", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrmSet_Param_datei() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrmSet_Param_datei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrmSet_SlaveName() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrmSet_SlaveName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_0() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_1() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_2() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_3() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_4() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_5() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_6() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_7() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_8() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SlavePrnSet_9() As String
            Get
                Return ResourceManager.GetString("Description_SlavePrnSet_9", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slow_DMX() As String
            Get
                Return ResourceManager.GetString("Description_Slow_DMX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SLP_on() As String
            Get
                Return ResourceManager.GetString("Description_SLP_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SLX() As String
            Get
                Return ResourceManager.GetString("Description_SLX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SLX_Dimmmode() As String
            Get
                Return ResourceManager.GetString("Description_SLX_Dimmmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SLX_Dimmtmo() As String
            Get
                Return ResourceManager.GetString("Description_SLX_Dimmtmo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_DimTime_in() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_DimTime_in", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_DimTime_out() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_DimTime_out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Outbuf() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Outbuf", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Savebuf() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Savebuf", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Savemode() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Savemode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_SLPagetmo() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_SLPagetmo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Time_in() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Time_in", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Time_out() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Time_out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Slx_Menuconfig_Trigger() As String
            Get
                Return ResourceManager.GetString("Description_Slx_Menuconfig_Trigger", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Software() As String
            Get
                Return ResourceManager.GetString("Description_Software", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Software_Informationen() As String
            Get
                Return ResourceManager.GetString("Description_Software_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Software_Version() As String
            Get
                Return ResourceManager.GetString("Description_Software_Version", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Standort() As String
            Get
                Return ResourceManager.GetString("Description_Standort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Start_as_Toolwindow() As String
            Get
                Return ResourceManager.GetString("Description_Start_as_Toolwindow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_StartMaximized() As String
            Get
                Return ResourceManager.GetString("Description_StartMaximized", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_State_PSU() As String
            Get
                Return ResourceManager.GetString("Description_State_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_StaticFilter() As String
            Get
                Return ResourceManager.GetString("Description_StaticFilter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status() As String
            Get
                Return ResourceManager.GetString("Description_Status", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status_RC() As String
            Get
                Return ResourceManager.GetString("Description_Status_RC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status1_Authority() As String
            Get
                Return ResourceManager.GetString("Description_Status1_Authority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status1_Bootmode() As String
            Get
                Return ResourceManager.GetString("Description_Status1_Bootmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status1_Indicatorstate() As String
            Get
                Return ResourceManager.GetString("Description_Status1_Indicatorstate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status1_RDM() As String
            Get
                Return ResourceManager.GetString("Description_Status1_RDM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status1_UBEA() As String
            Get
                Return ResourceManager.GetString("Description_Status1_UBEA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status2_ArtNet3_supported() As String
            Get
                Return ResourceManager.GetString("Description_Status2_ArtNet3_supported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status2_BrowserConfig() As String
            Get
                Return ResourceManager.GetString("Description_Status2_BrowserConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status2_DHCP_capable() As String
            Get
                Return ResourceManager.GetString("Description_Status2_DHCP_capable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Status2_DHCP_configured() As String
            Get
                Return ResourceManager.GetString("Description_Status2_DHCP_configured", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Sub() As String
            Get
                Return ResourceManager.GetString("Description_Sub", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Subnet() As String
            Get
                Return ResourceManager.GetString("Description_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SubSwitch() As String
            Get
                Return ResourceManager.GetString("Description_SubSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SW_Date_Time() As String
            Get
                Return ResourceManager.GetString("Description_SW_Date_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SWBuild() As String
            Get
                Return ResourceManager.GetString("Description_SWBuild", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SWName() As String
            Get
                Return ResourceManager.GetString("Description_SWName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SWPath() As String
            Get
                Return ResourceManager.GetString("Description_SWPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SWVersion() As String
            Get
                Return ResourceManager.GetString("Description_SWVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_SyncTime() As String
            Get
                Return ResourceManager.GetString("Description_SyncTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Syslog_IP() As String
            Get
                Return ResourceManager.GetString("Description_Syslog_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Syslog_Port() As String
            Get
                Return ResourceManager.GetString("Description_Syslog_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Telnet_on() As String
            Get
                Return ResourceManager.GetString("Description_Telnet_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Temp_Board() As String
            Get
                Return ResourceManager.GetString("Description_Temp_Board", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Temp_CPU() As String
            Get
                Return ResourceManager.GetString("Description_Temp_CPU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Temp_max_MP() As String
            Get
                Return ResourceManager.GetString("Description_Temp_max_MP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TermPort() As String
            Get
                Return ResourceManager.GetString("Description_TermPort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_This_Station() As String
            Get
                Return ResourceManager.GetString("Description_This_Station", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Timeout() As String
            Get
                Return ResourceManager.GetString("Description_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TimeoutAfterPollinterval() As String
            Get
                Return ResourceManager.GetString("Description_TimeoutAfterPollinterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Tqui() As String
            Get
                Return ResourceManager.GetString("Description_Tqui", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Tset() As String
            Get
                Return ResourceManager.GetString("Description_Tset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TSL() As String
            Get
                Return ResourceManager.GetString("Description_TSL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TTR() As String
            Get
                Return ResourceManager.GetString("Description_TTR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Aborted_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Aborted_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Bytes() As String
            Get
                Return ResourceManager.GetString("Description_TX_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Carrier_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Carrier_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Compressed() As String
            Get
                Return ResourceManager.GetString("Description_TX_Compressed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Dropped() As String
            Get
                Return ResourceManager.GetString("Description_TX_Dropped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Fifo_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Fifo_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Heartbeat_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Heartbeat_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Packets() As String
            Get
                Return ResourceManager.GetString("Description_TX_Packets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Priority() As String
            Get
                Return ResourceManager.GetString("Description_TX_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Session() As String
            Get
                Return ResourceManager.GetString("Description_TX_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Subnet() As String
            Get
                Return ResourceManager.GetString("Description_TX_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Universe() As String
            Get
                Return ResourceManager.GetString("Description_TX_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_TX_Window_Errors() As String
            Get
                Return ResourceManager.GetString("Description_TX_Window_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Type_of_Device() As String
            Get
                Return ResourceManager.GetString("Description_Type_of_Device", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Universe() As String
            Get
                Return ResourceManager.GetString("Description_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Update() As String
            Get
                Return ResourceManager.GetString("Description_Update", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Used_Mem() As String
            Get
                Return ResourceManager.GetString("Description_Used_Mem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Voltage() As String
            Get
                Return ResourceManager.GetString("Description_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Warntemp() As String
            Get
                Return ResourceManager.GetString("Description_Warntemp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_WD_Time() As String
            Get
                Return ResourceManager.GetString("Description_WD_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_XMLIndentModus() As String
            Get
                Return ResourceManager.GetString("Description_XMLIndentModus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_XPR() As String
            Get
                Return ResourceManager.GetString("Description_XPR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Yoke_Axis() As String
            Get
                Return ResourceManager.GetString("Description_Yoke_Axis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description_Yoke_Start() As String
            Get
                Return ResourceManager.GetString("Description_Yoke_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Config() As String
            Get
                Return ResourceManager.GetString("Description0_Config", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Controlmode_DMXView() As String
            Get
                Return ResourceManager.GetString("Description0_Controlmode_DMXView", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Data_Control_Time() As String
            Get
                Return ResourceManager.GetString("Description0_Data_Control_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_DMX_PortConfig() As String
            Get
                Return ResourceManager.GetString("Description0_DMX_PortConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Profibus() As String
            Get
                Return ResourceManager.GetString("Description0_Profibus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_PSU_Strom() As String
            Get
                Return ResourceManager.GetString("Description0_PSU_Strom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_SlavePrmSet_Param_Bytes() As String
            Get
                Return ResourceManager.GetString("Description0_SlavePrmSet_Param_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Time_PSU() As String
            Get
                Return ResourceManager.GetString("Description0_Time_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Timeout() As String
            Get
                Return ResourceManager.GetString("Description0_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Description0_Timeout_MP() As String
            Get
                Return ResourceManager.GetString("Description0_Timeout_MP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_16bitStepsize() As String
            Get
                Return ResourceManager.GetString("Name_16bitStepsize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_AccuState() As String
            Get
                Return ResourceManager.GetString("Name_AccuState", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Artnet_2nd_IP() As String
            Get
                Return ResourceManager.GetString("Name_Artnet_2nd_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtNet_as_BC() As String
            Get
                Return ResourceManager.GetString("Name_ArtNet_as_BC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Artnet4() As String
            Get
                Return ResourceManager.GetString("Name_Artnet4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtnetReceiveLightProt_at_2nd() As String
            Get
                Return ResourceManager.GetString("Name_ArtnetReceiveLightProt_at_2nd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtnetRemote_Control() As String
            Get
                Return ResourceManager.GetString("Name_ArtnetRemote_Control", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtOEM() As String
            Get
                Return ResourceManager.GetString("Name_ArtOEM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtPortProtocol() As String
            Get
                Return ResourceManager.GetString("Name_ArtPortProtocol", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtPortStatus() As String
            Get
                Return ResourceManager.GetString("Name_ArtPortStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_ArtPortUniverse() As String
            Get
                Return ResourceManager.GetString("Name_ArtPortUniverse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Autopoll() As String
            Get
                Return ResourceManager.GetString("Name_Autopoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Batt() As String
            Get
                Return ResourceManager.GetString("Name_Batt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Baudrate() As String
            Get
                Return ResourceManager.GetString("Name_Baudrate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BindIndex() As String
            Get
                Return ResourceManager.GetString("Name_BindIndex", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BindIP() As String
            Get
                Return ResourceManager.GetString("Name_BindIP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BIOS_Ver() As String
            Get
                Return ResourceManager.GetString("Name_BIOS_Ver", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Board_Version() As String
            Get
                Return ResourceManager.GetString("Name_Board_Version", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_BP_Flag() As String
            Get
                Return ResourceManager.GetString("Name_BP_Flag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Broker_Domain() As String
            Get
                Return ResourceManager.GetString("Name_Broker_Domain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Broker_IP() As String
            Get
                Return ResourceManager.GetString("Name_Broker_IP", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
