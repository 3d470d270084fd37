Namespace My.Resources

    Partial Friend Class Strings

        Friend Shared ReadOnly Property Name_PN() As String
            Get
                Return ResourceManager.GetString("Name_PN", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Poll_Timeout() As String
            Get
                Return ResourceManager.GetString("Name_Poll_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Pollinterval() As String
            Get
                Return ResourceManager.GetString("Name_Pollinterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Port() As String
            Get
                Return ResourceManager.GetString("Name_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_In_0() As String
            Get
                Return ResourceManager.GetString("Name_Ports_In_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_In_1() As String
            Get
                Return ResourceManager.GetString("Name_Ports_In_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_In_2() As String
            Get
                Return ResourceManager.GetString("Name_Ports_In_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_In_3() As String
            Get
                Return ResourceManager.GetString("Name_Ports_In_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_Out_0() As String
            Get
                Return ResourceManager.GetString("Name_Ports_Out_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_Out_1() As String
            Get
                Return ResourceManager.GetString("Name_Ports_Out_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_Out_2() As String
            Get
                Return ResourceManager.GetString("Name_Ports_Out_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Ports_Out_3() As String
            Get
                Return ResourceManager.GetString("Name_Ports_Out_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_PowerOn_Starts() As String
            Get
                Return ResourceManager.GetString("Name_PowerOn_Starts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Priority() As String
            Get
                Return ResourceManager.GetString("Name_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Prod_Date() As String
            Get
                Return ResourceManager.GetString("Name_Prod_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Profibus() As String
            Get
                Return ResourceManager.GetString("Name_Profibus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Prog_Size() As String
            Get
                Return ResourceManager.GetString("Name_Prog_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_PSU_Strom() As String
            Get
                Return ResourceManager.GetString("Name_PSU_Strom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RAM_Size() As String
            Get
                Return ResourceManager.GetString("Name_RAM_Size", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RCRemoteProt() As String
            Get
                Return ResourceManager.GetString("Name_RCRemoteProt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDM_Discovery_Enable() As String
            Get
                Return ResourceManager.GetString("Name_RDM_Discovery_Enable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDM_Discovery_Time() As String
            Get
                Return ResourceManager.GetString("Name_RDM_Discovery_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDM_Enable() As String
            Get
                Return ResourceManager.GetString("Name_RDM_Enable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDM_Options() As String
            Get
                Return ResourceManager.GetString("Name_RDM_Options", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDM_over_Eth() As String
            Get
                Return ResourceManager.GetString("Name_RDM_over_Eth", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RDMNet_on() As String
            Get
                Return ResourceManager.GetString("Name_RDMNet_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Recv_Checksum_Off() As String
            Get
                Return ResourceManager.GetString("Name_Recv_Checksum_Off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Remote_IP() As String
            Get
                Return ResourceManager.GetString("Name_Remote_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Remote_Timeout() As String
            Get
                Return ResourceManager.GetString("Name_Remote_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Rep_Date() As String
            Get
                Return ResourceManager.GetString("Name_Rep_Date", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Result_PSU() As String
            Get
                Return ResourceManager.GetString("Name_Result_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RevCheck() As String
            Get
                Return ResourceManager.GetString("Name_RevCheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Revision() As String
            Get
                Return ResourceManager.GetString("Name_Revision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_Break_length() As String
            Get
                Return ResourceManager.GetString("Name_RM_Break_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_MAB_length() As String
            Get
                Return ResourceManager.GetString("Name_RM_MAB_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_MBB_length() As String
            Get
                Return ResourceManager.GetString("Name_RM_MBB_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_MBSL_length() As String
            Get
                Return ResourceManager.GetString("Name_RM_MBSL_length", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_Mode() As String
            Get
                Return ResourceManager.GetString("Name_RM_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_Prot_len() As String
            Get
                Return ResourceManager.GetString("Name_RM_Prot_len", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RM_Startcode() As String
            Get
                Return ResourceManager.GetString("Name_RM_Startcode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Running_Time() As String
            Get
                Return ResourceManager.GetString("Name_Running_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Bytes() As String
            Get
                Return ResourceManager.GetString("Name_RX_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Compressed() As String
            Get
                Return ResourceManager.GetString("Name_RX_Compressed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Crc_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Crc_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Dropped() As String
            Get
                Return ResourceManager.GetString("Name_RX_Dropped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Fifo_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Fifo_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Frame_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Frame_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Length_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Length_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Missed_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Missed_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Over_Errors() As String
            Get
                Return ResourceManager.GetString("Name_RX_Over_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Packets() As String
            Get
                Return ResourceManager.GetString("Name_RX_Packets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Session() As String
            Get
                Return ResourceManager.GetString("Name_RX_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Subnet() As String
            Get
                Return ResourceManager.GetString("Name_RX_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RX_Universe() As String
            Get
                Return ResourceManager.GetString("Name_RX_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXConfig() As String
            Get
                Return ResourceManager.GetString("Name_RXConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXPriority() As String
            Get
                Return ResourceManager.GetString("Name_RXPriority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXSession() As String
            Get
                Return ResourceManager.GetString("Name_RXSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXStatus() As String
            Get
                Return ResourceManager.GetString("Name_RXStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXSubnet() As String
            Get
                Return ResourceManager.GetString("Name_RXSubnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_RXUniverse() As String
            Get
                Return ResourceManager.GetString("Name_RXUniverse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_sACNRange_Start() As String
            Get
                Return ResourceManager.GetString("Name_sACNRange_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_sACNVersion() As String
            Get
                Return ResourceManager.GetString("Name_sACNVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Scope() As String
            Get
                Return ResourceManager.GetString("Name_Scope", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Screensaver_Events() As String
            Get
                Return ResourceManager.GetString("Name_Screensaver_Events", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Scrsave_Time() As String
            Get
                Return ResourceManager.GetString("Name_Scrsave_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Secondary_Voltage() As String
            Get
                Return ResourceManager.GetString("Name_Secondary_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Send_Checksum_Off() As String
            Get
                Return ResourceManager.GetString("Name_Send_Checksum_Off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SendACNDraft() As String
            Get
                Return ResourceManager.GetString("Name_SendACNDraft", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Serial_No() As String
            Get
                Return ResourceManager.GetString("Name_Serial_No", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Session() As String
            Get
                Return ResourceManager.GetString("Name_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SetEtherMedia() As String
            Get
                Return ResourceManager.GetString("Name_SetEtherMedia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Shortname() As String
            Get
                Return ResourceManager.GetString("Name_Shortname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SL_Mode() As String
            Get
                Return ResourceManager.GetString("Name_SL_Mode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slave_Count() As String
            Get
                Return ResourceManager.GetString("Name_Slave_Count", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrmSet_DMX2_Count() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrmSet_DMX2_Count", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrmSet_Param_Bytes() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrmSet_Param_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrmSet_Param_datei() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrmSet_Param_datei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrmSet_SlaveName() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrmSet_SlaveName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_0() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_0", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_1() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_2() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_3() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_4() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_5() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_6() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_7() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_8() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SlavePrnSet_9() As String
            Get
                Return ResourceManager.GetString("Name_SlavePrnSet_9", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slow_DMX() As String
            Get
                Return ResourceManager.GetString("Name_Slow_DMX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SLP_on() As String
            Get
                Return ResourceManager.GetString("Name_SLP_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SLX() As String
            Get
                Return ResourceManager.GetString("Name_SLX", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SLX_Dimmmode() As String
            Get
                Return ResourceManager.GetString("Name_SLX_Dimmmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SLX_Dimmtmo() As String
            Get
                Return ResourceManager.GetString("Name_SLX_Dimmtmo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_DimTime_in() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_DimTime_in", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_DimTime_out() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_DimTime_out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Outbuf() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Outbuf", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Savebuf() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Savebuf", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Savemode() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Savemode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_SLPagetmotmo() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_SLPagetmotmo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Time_in() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Time_in", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Time_out() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Time_out", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Slx_Menuconfig_Trigger() As String
            Get
                Return ResourceManager.GetString("Name_Slx_Menuconfig_Trigger", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Software() As String
            Get
                Return ResourceManager.GetString("Name_Software", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Software_Informationen() As String
            Get
                Return ResourceManager.GetString("Name_Software_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Software_Version() As String
            Get
                Return ResourceManager.GetString("Name_Software_Version", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Standort() As String
            Get
                Return ResourceManager.GetString("Name_Standort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Start_as_Toolwindow() As String
            Get
                Return ResourceManager.GetString("Name_Start_as_Toolwindow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_StartMaximized() As String
            Get
                Return ResourceManager.GetString("Name_StartMaximized", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_State_PSU() As String
            Get
                Return ResourceManager.GetString("Name_State_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_StaticFilter() As String
            Get
                Return ResourceManager.GetString("Name_StaticFilter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status() As String
            Get
                Return ResourceManager.GetString("Name_Status", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1() As String
            Get
                Return ResourceManager.GetString("Name_Status1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1_Authority() As String
            Get
                Return ResourceManager.GetString("Name_Status1_Authority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1_Bootmode() As String
            Get
                Return ResourceManager.GetString("Name_Status1_Bootmode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1_Indicatorstate() As String
            Get
                Return ResourceManager.GetString("Name_Status1_Indicatorstate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1_RDM() As String
            Get
                Return ResourceManager.GetString("Name_Status1_RDM", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status1_UBEA() As String
            Get
                Return ResourceManager.GetString("Name_Status1_UBEA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status2_ArtNet3_supported() As String
            Get
                Return ResourceManager.GetString("Name_Status2_ArtNet3_supported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status2_BrowserConfig() As String
            Get
                Return ResourceManager.GetString("Name_Status2_BrowserConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status2_DHCP_capable() As String
            Get
                Return ResourceManager.GetString("Name_Status2_DHCP_capable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Status2_DHCP_configured() As String
            Get
                Return ResourceManager.GetString("Name_Status2_DHCP_configured", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Sub() As String
            Get
                Return ResourceManager.GetString("Name_Sub", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Subnet() As String
            Get
                Return ResourceManager.GetString("Name_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SubSwitch() As String
            Get
                Return ResourceManager.GetString("Name_SubSwitch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SW_Date_Time() As String
            Get
                Return ResourceManager.GetString("Name_SW_Date_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SWBuild() As String
            Get
                Return ResourceManager.GetString("Name_SWBuild", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SWName() As String
            Get
                Return ResourceManager.GetString("Name_SWName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SWPath() As String
            Get
                Return ResourceManager.GetString("Name_SWPath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SWVersion() As String
            Get
                Return ResourceManager.GetString("Name_SWVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_SyncTime() As String
            Get
                Return ResourceManager.GetString("Name_SyncTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Syslog_IP() As String
            Get
                Return ResourceManager.GetString("Name_Syslog_IP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Syslog_Port() As String
            Get
                Return ResourceManager.GetString("Name_Syslog_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Telnet_on() As String
            Get
                Return ResourceManager.GetString("Name_Telnet_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Temp_Board() As String
            Get
                Return ResourceManager.GetString("Name_Temp_Board", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Temp_CPU() As String
            Get
                Return ResourceManager.GetString("Name_Temp_CPU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Temp_max_MP() As String
            Get
                Return ResourceManager.GetString("Name_Temp_max_MP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TermPort() As String
            Get
                Return ResourceManager.GetString("Name_TermPort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_This_Station() As String
            Get
                Return ResourceManager.GetString("Name_This_Station", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Time_PSU() As String
            Get
                Return ResourceManager.GetString("Name_Time_PSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Timeout() As String
            Get
                Return ResourceManager.GetString("Name_Timeout", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TimeoutAfterPollinterval() As String
            Get
                Return ResourceManager.GetString("Name_TimeoutAfterPollinterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Tqui() As String
            Get
                Return ResourceManager.GetString("Name_Tqui", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Tset() As String
            Get
                Return ResourceManager.GetString("Name_Tset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TSL() As String
            Get
                Return ResourceManager.GetString("Name_TSL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TTR() As String
            Get
                Return ResourceManager.GetString("Name_TTR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Aborted_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Aborted_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Bytes() As String
            Get
                Return ResourceManager.GetString("Name_TX_Bytes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Carrier_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Carrier_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Compressed() As String
            Get
                Return ResourceManager.GetString("Name_TX_Compressed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Dropped() As String
            Get
                Return ResourceManager.GetString("Name_TX_Dropped", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Fifo_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Fifo_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Heartbeat_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Heartbeat_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Packets() As String
            Get
                Return ResourceManager.GetString("Name_TX_Packets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Priority() As String
            Get
                Return ResourceManager.GetString("Name_TX_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Session() As String
            Get
                Return ResourceManager.GetString("Name_TX_Session", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Subnet() As String
            Get
                Return ResourceManager.GetString("Name_TX_Subnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Universe() As String
            Get
                Return ResourceManager.GetString("Name_TX_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TX_Window_Errors() As String
            Get
                Return ResourceManager.GetString("Name_TX_Window_Errors", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXConfig() As String
            Get
                Return ResourceManager.GetString("Name_TXConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXPriority() As String
            Get
                Return ResourceManager.GetString("Name_TXPriority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXSession() As String
            Get
                Return ResourceManager.GetString("Name_TXSession", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXStatus() As String
            Get
                Return ResourceManager.GetString("Name_TXStatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXSubnet() As String
            Get
                Return ResourceManager.GetString("Name_TXSubnet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_TXUniverse() As String
            Get
                Return ResourceManager.GetString("Name_TXUniverse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Type_of_Device() As String
            Get
                Return ResourceManager.GetString("Name_Type_of_Device", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Universe() As String
            Get
                Return ResourceManager.GetString("Name_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Update() As String
            Get
                Return ResourceManager.GetString("Name_Update", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Used_Mem() As String
            Get
                Return ResourceManager.GetString("Name_Used_Mem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Voltage() As String
            Get
                Return ResourceManager.GetString("Name_Voltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Warntemp() As String
            Get
                Return ResourceManager.GetString("Name_Warntemp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_WD_Time() As String
            Get
                Return ResourceManager.GetString("Name_WD_Time", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_XMLIndentModus() As String
            Get
                Return ResourceManager.GetString("Name_XMLIndentModus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_XPR() As String
            Get
                Return ResourceManager.GetString("Name_XPR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Yoke_Axis() As String
            Get
                Return ResourceManager.GetString("Name_Yoke_Axis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Name_Yoke_Start() As String
            Get
                Return ResourceManager.GetString("Name_Yoke_Start", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_0_fuer_Hold_1_bis_10() As String
            Get
                Return ResourceManager.GetString("Str_0_fuer_Hold_1_bis_10", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_0_fuer_OFF_1_fuer_HOLD_2_fuer_ZERO() As String
            Get
                Return ResourceManager.GetString("Str_0_fuer_OFF_1_fuer_HOLD_2_fuer_ZERO", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_1() As String
            Get
                Return ResourceManager.GetString("Str_1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_1_Select_a_port_view() As String
            Get
                Return ResourceManager.GetString("Str_1_Select_a_port_view", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_10() As String
            Get
                Return ResourceManager.GetString("Str_10", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_16bit_auf_ab() As String
            Get
                Return ResourceManager.GetString("Str_16bit_auf_ab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_2() As String
            Get
                Return ResourceManager.GetString("Str_2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_2_select_channels_ranges_by() As String
            Get
                Return ResourceManager.GetString("Str_2_select_channels_ranges_by", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_3() As String
            Get
                Return ResourceManager.GetString("Str_3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_3_deselect_channels_ranges_by() As String
            Get
                Return ResourceManager.GetString("Str_3_deselect_channels_ranges_by", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_4() As String
            Get
                Return ResourceManager.GetString("Str_4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_4_set_the_selected_Channels() As String
            Get
                Return ResourceManager.GetString("Str_4_set_the_selected_Channels", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_5() As String
            Get
                Return ResourceManager.GetString("Str_5", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_5_send_the_patches() As String
            Get
                Return ResourceManager.GetString("Str_5_send_the_patches", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_6() As String
            Get
                Return ResourceManager.GetString("Str_6", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_7() As String
            Get
                Return ResourceManager.GetString("Str_7", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_8() As String
            Get
                Return ResourceManager.GetString("Str_8", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_9() As String
            Get
                Return ResourceManager.GetString("Str_9", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Abbruch() As String
            Get
                Return ResourceManager.GetString("Str_Abbruch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Abbruch1() As String
            Get
                Return ResourceManager.GetString("Str_Abbruch1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Abstand() As String
            Get
                Return ResourceManager.GetString("Str_Abstand", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Achtung() As String
            Get
                Return ResourceManager.GetString("Str_Achtung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Activate() As String
            Get
                Return ResourceManager.GetString("Str_Activate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Adresse() As String
            Get
                Return ResourceManager.GetString("Str_Adresse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_aktiv() As String
            Get
                Return ResourceManager.GetString("Str_aktiv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Aktualisieren_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Aktualisieren_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_aktuelle_Geraeterevision() As String
            Get
                Return ResourceManager.GetString("Str_aktuelle_Geraeterevision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_alle_an() As String
            Get
                Return ResourceManager.GetString("Str_alle_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_alle_aus() As String
            Get
                Return ResourceManager.GetString("Str_alle_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_alle_ausgewaehlten_Geraete() As String
            Get
                Return ResourceManager.GetString("Str_alle_ausgewaehlten_Geraete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_alle_Geraete() As String
            Get
                Return ResourceManager.GetString("Str_alle_Geraete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Alle_Geraeteinformationen_wurden_geloescht() As String
            Get
                Return ResourceManager.GetString("Str_Alle_Geraeteinformationen_wurden_geloescht", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_alle_Orte() As String
            Get
                Return ResourceManager.GetString("Str_alle_Orte", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Alle_Programmeinstellungen_werden_zurueckgesetzt_Sicher() As String
            Get
                Return ResourceManager.GetString("Str_Alle_Programmeinstellungen_werden_zurueckgesetzt_Sicher", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Altes_Passwort() As String
            Get
                Return ResourceManager.GetString("Str_Altes_Passwort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Angefordertes_XML_Attribute_nicht_vorhanden() As String
            Get
                Return ResourceManager.GetString("Str_Angefordertes_XML_Attribute_nicht_vorhanden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Another_GaltaLio_detected_T2Me_disabled() As String
            Get
                Return ResourceManager.GetString("Str_Another_GaltaLio_detected_T2Me_disabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Ansicht_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Ansicht_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Anwenden() As String
            Get
                Return ResourceManager.GetString("Str_Anwenden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Anzahl() As String
            Get
                Return ResourceManager.GetString("Str_Anzahl", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
