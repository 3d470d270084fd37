Imports System.ComponentModel

Namespace Protocol

Partial Public Class DALDARELReply

    ' Grid rows of DALDARELReply that its GetProperties and the property tabs add.

    Public Class Descriptor_DMX_In_1
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_1", My.Resources.Strings.Name_DMXin1, My.Resources.Strings.Description_DMXin1, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_1_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_1", My.Resources.Strings.Name_DMXin1 & " (*)", My.Resources.Strings.Description_DMXin1 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_1_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_1", My.Resources.Strings.Name_DMXin1, My.Resources.Strings.Description_DMXin1, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_1_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_1", "DMX Out 1 Dimmer", "DMX Out 1 Dimmer", My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_1_Dimmer_DMXOut
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_1", My.Resources.Strings.Name_DMXout1, My.Resources.Strings.Description_DMXout1, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_2
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_2", My.Resources.Strings.Name_DMXin2, My.Resources.Strings.Description_DMXin2, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_2_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_2", My.Resources.Strings.Name_DMXin2 & " (*)", My.Resources.Strings.Description_DMXin2 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_2_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_2", My.Resources.Strings.Name_DMXin2, My.Resources.Strings.Description_DMXin2, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_2_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_2", "DMX Out 2 Dimmer", "DMX Out 2 Dimmer", My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_2_Dimmer_DMXOut
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_2", My.Resources.Strings.Name_DMXout2, My.Resources.Strings.Description_DMXout2, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_3
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_3", My.Resources.Strings.Name_DMXin3, My.Resources.Strings.Description_DMXin3, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_3_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_3", My.Resources.Strings.Name_DMXin3 & " (*)", My.Resources.Strings.Description_DMXin3 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_3_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_3", My.Resources.Strings.Name_DMXin3, My.Resources.Strings.Description_DMXin3, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_3
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_3", My.Resources.Strings.Name_DMXout3, My.Resources.Strings.Description_DMXout3, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_3_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_3", My.Resources.Strings.Name_DMXout3 & " (*)", My.Resources.Strings.Description_DMXout3 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_3_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_3", My.Resources.Strings.Name_DMXout3_Dimmer, My.Resources.Strings.Description_DMXout3_Dimmer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_3_Dimmer_DMXOut
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_3", My.Resources.Strings.Name_DMXout3, My.Resources.Strings.Description_DMXout3, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_4
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_4", My.Resources.Strings.Name_DMXin4, My.Resources.Strings.Description_DMXin4, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_4_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_4", My.Resources.Strings.Name_DMXin4 & " (*)", My.Resources.Strings.Description_DMXin4 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_In_4_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Input_4", My.Resources.Strings.Name_DMXin4, My.Resources.Strings.Description_DMXin4, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_4
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_4", My.Resources.Strings.Name_DMXout4, My.Resources.Strings.Description_DMXout4, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_4_Puffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_4", My.Resources.Strings.Name_DMXout4 & " (*)", My.Resources.Strings.Description_DMXout4 & My.Resources.Strings.Str_Puffer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_4_Dimmer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_4", My.Resources.Strings.Name_DMXout4_Dimmer, My.Resources.Strings.Description_DMXout4_Dimmer, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_DMX_Out_4_Dimmer_DMXOut
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(DALDARELReply), "DMX_Output_4", My.Resources.Strings.Name_DMXout4, My.Resources.Strings.Description_DMXout4, My.Resources.Strings.Str_Routing)
        End Sub
    End Class

    Public Class Descriptor_CountersInfo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Counters", My.Resources.Strings.Name_Counters, My.Resources.Strings.Description_Counters, category)
        End Sub
    End Class

    Public Class Descriptor_HardwareInfo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Hardware", My.Resources.Strings.Name_Hardware_Informationen, My.Resources.Strings.Description_Hardware_Informationen, category)
        End Sub
    End Class

    Public Class Descriptor_SoftwareInfo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Software", My.Resources.Strings.Name_Software_Informationen, My.Resources.Strings.Description_Software_Informationen, category)
        End Sub
    End Class

    Public Class Descriptor_NetworkInfo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Network", My.Resources.Strings.Name_Netzwerk_Informationen, My.Resources.Strings.Description_Netzwerk_Informationen, category)
        End Sub
    End Class

    Public Class Descriptor_Curve
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LED_Linear", "LED Linear", "LED Linear", category)
        End Sub
    End Class

    Public Class Descriptor_Curve_en
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LED_Linear_en", "LED Linear", "LED Linear", category)
        End Sub
    End Class

    Public Class Descriptor_Sync
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LED_Sync", My.Resources.Strings.Name_LED_Sync, My.Resources.Strings.Description_LED_Sync, category)
        End Sub
    End Class

    Public Class Descriptor_Sync_en
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LED_Sync_en", My.Resources.Strings.Name_LED_Sync, My.Resources.Strings.Description_LED_Sync, category)
        End Sub
    End Class

    Public Class Descriptor_DMX_tx_Protlen
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "DMX_tx_Protlen", My.Resources.Strings.Name_DMX_tx_Protlen, My.Resources.Strings.Description_DMX_tx_Protlen, category)
        End Sub
    End Class

    Public Class Descriptor_Net_txProtlen
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Net_txProtlen", My.Resources.Strings.Name_Net_txProtlen, My.Resources.Strings.Description_Net_txProtlen, category)
        End Sub
    End Class

    Public Class Descriptor_LogSources
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LogSources", My.Resources.Strings.Name_LogSources, My.Resources.Strings.Description_LogSources, category)
        End Sub
    End Class

    Public Class Descriptor_LogTargets
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "LogTargets", My.Resources.Strings.Name_LogTargets, My.Resources.Strings.Description_LogTargets, category)
        End Sub
    End Class

    Public Class Descriptor_Log_Priority
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Log_Priority", My.Resources.Strings.Name_Log_Priority, My.Resources.Strings.Description_Log_Priority, category)
        End Sub
    End Class

    Public Class Descriptor_MG_Timeouts
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "MG_Timeouts", My.Resources.Strings.Name_DMXTimeout, My.Resources.Strings.Description_DMXTimeout, category)
        End Sub
    End Class

    Public Class Descriptor_RC_Timeouts
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "RC_Timeouts", My.Resources.Strings.Name_Net_Timeout, My.Resources.Strings.Description_Net_Timeout, category)
        End Sub
    End Class

    Public Class Descriptor_MP_OutputBehaviour
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "DMX_OutputBehaviour", My.Resources.Strings.Name_DMX_Output_behavior_embedded, My.Resources.Strings.Description_DMX_Output_behavior_embedded, category)
        End Sub
    End Class

    Public Class Descriptor_PDim_OutputBehaviour
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "PDim_OutputBehaviour", My.Resources.Strings.Name_DMX_Output_behavior_embedded, My.Resources.Strings.Description_DMX_Output_behavior_embedded, category)
        End Sub
    End Class

    Public Class Descriptor_Menutmo_Time
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Menutmo_Time", My.Resources.Strings.Name_Menutmo_Time, My.Resources.Strings.Description_Menutmo_Time, category)
        End Sub
    End Class

    Public Class Descriptor_Menutmo_Time_MGRC
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Menutmo_Time_MGRC", My.Resources.Strings.Name_Menutmo_Time, My.Resources.Strings.Description_Menutmo_Time, category)
        End Sub
    End Class

    Public Class Descriptor_RDM_Discovery_Time
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "RDM_Discovery_Time", My.Resources.Strings.Name_RDM_Discovery_Time, My.Resources.Strings.Description_RDM_Discovery_Time, category)
        End Sub
    End Class

    Public Class Descriptor_RDM_Options
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "RDM_Options", My.Resources.Strings.Name_RDM_Options, My.Resources.Strings.Description_RDM_Options, category)
        End Sub
    End Class

    Public Class Descriptor_Slx_Menuconfig_DimTime_out
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Slx_Menuconfig_DimTime_out", My.Resources.Strings.Name_Slx_Menuconfig_DimTime_out, My.Resources.Strings.Description_Slx_Menuconfig_DimTime_out, category)
        End Sub
    End Class

    Public Class Descriptor_Slx_Menuconfig_Dimmtmo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Slx_Menuconfig_Dimmtmo", My.Resources.Strings.Name_SLX_Dimmtmo, My.Resources.Strings.Description_SLX_Dimmtmo, category)
        End Sub
    End Class

    Public Class Descriptor_Slx_Menuconfig_SLPagetmo
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Slx_Menuconfig_SLPagetmo", My.Resources.Strings.Name_Slx_Menuconfig_SLPagetmotmo, My.Resources.Strings.Description_Slx_Menuconfig_SLPagetmo, category)
        End Sub
    End Class

    Public Class Descriptor_Syslog_Port
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Syslog_Port", My.Resources.Strings.Name_Syslog_Port, My.Resources.Strings.Description_Syslog_Port, category)
        End Sub
    End Class

    Public Class Descriptor_UnivList
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "UnivList", "Universe list", "Universe list", category)
        End Sub
    End Class

    Public Class Descriptor_Syslog_IP
        Inherits IPReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(DALDARELReply), "Syslog_IP", My.Resources.Strings.Name_Syslog_IP, My.Resources.Strings.Description_Syslog_IP, category)
        End Sub
    End Class

    Public Class Descriptor_Warntemp
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(GetType(DALDARELReply), "Warntemp", My.Resources.Strings.Name_Warntemp, My.Resources.Strings.Description_Warntemp, category, serv)
        End Sub
    End Class

    Public Class Descriptor_Offtemp
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(GetType(DALDARELReply), "Offtemp", My.Resources.Strings.Name_Offtemp, My.Resources.Strings.Description_Offtemp, category, serv)
        End Sub
    End Class

End Class

End Namespace
