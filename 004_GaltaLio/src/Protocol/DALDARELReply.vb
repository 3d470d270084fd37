' Holds the decoded contents of one device reply as plain fields. The fields are grouped under hex
' markers and cover identity data, network addresses, DMX and buffer settings, timeouts, menu, fan
' and logging options, and hardware, software and counter blocks. Because the class is marked
' Serializable, binary serialization copies every field, public or private, so renaming or
' retyping any field changes that stored form. Because it implements ICustomTypeDescriptor, the
' type itself decides which properties tools such as a PropertyGrid list. The Private fields can
' be read only from inside the class.
Imports System.Net
Imports System.Xml.Serialization
Imports System.Data.SqlTypes

Namespace Protocol

    <Serializable()>
    Partial Public Class DALDARELReply
        Implements ComponentModel.ICustomTypeDescriptor

        ''' <summary>
        ''' Long with no unit fixed here; like every numeric field it starts at 0, so 0 cannot be
        ''' told apart from a value that was really received.
        ''' </summary>
        Public timestamp As Long
        Private valArtID As String
        ''' <summary>
        ''' UShort holds 0 to 65535 and no negatives, so assigning a wider or signed value outside
        ''' that range throws an OverflowException under default checking.
        ''' </summary>
        Private valOpCode As UShort
        Private valFWVersion As Int32
        Private valArtNetwork As Integer
        ''' <summary>
        ''' Array fields start as Nothing and carry no fixed length here, so readers must check for
        ''' Nothing and for the number of bytes before indexing.
        ''' </summary>
        Public valMAC() As Byte


        '0x79 District, G4x
        Public valOemHi As Byte
        ''' <summary>
        ''' Visual Basic names are case-insensitive, so this field already occupies the name valOem
        ''' and no other member of the class may use it.
        ''' </summary>
        Public valoem As Byte


        '0x80
        Private valBatt As String
        ''' <summary>
        ''' IPAddress fields stay Nothing until assigned; calling ToString or Equals on one that was
        ''' never filled throws a NullReferenceException.
        ''' </summary>
        Private valIP As IPAddress
        Public valSubn As IPAddress
        Public valGW As IPAddress
        Private valDNS As IPAddress
        Private valBroker_IP As IPAddress
        Private valBroker_Port As Integer

        '0x85
        Public valNet_Ipmode As Byte
        ''' <summary>
        ''' Nothing in these declarations ties a str field to the val field beside it, so any code
        ''' that sets one of the pair must also set the other, or they disagree.
        ''' </summary>
        Public strNet_Ipmode As String
        Public valNwprot As Byte
        Public valNwprotGMA As Byte
        Public strNwprot As String
        Public valNwprot_Send As Byte
        Public valNwprotGMA_Send As Byte
        Public strNwprot_Send As String

        '0x8B
        Public valNet_TXRate As Byte
        Public strNet_TXRate As String
        Public valNet_Timeout As Integer

        '0x8E
        Public valDmx_tx_Breaklen As Integer
        Private strDmx_tx_Breaklen As String
        Public valDmx_tx_Marklen As Integer
        Private strDmx_tx_Marklen As String

        '0xA5
        Public valDMX_in() As DMXInProperty
        Public valDMX_out() As DMXOutProperty
        Public valBuffers() As BufferProperty

        '0xA7
        Public valMG_Timeouts As MG_Timeouts

        '0xA9
        Public valRC_Timeouts As RC_Timeouts
        Public valDMX_OutputBehaviour As DMX_OutputBehaviour
        Public valPDim_OutputBehaviour As PDim_OutputBehaviour

        '0xAB
        Public valDefault_Screen As Byte
        Private valdefaultScreenNumber As Byte
        '0xAF
        Public valScrsave_Time As Byte
        Private strScrsave_Time As String
        '0xB0
        Public valMenutmo_Time As Byte
        Private strMenutmo_Time As String
        '0xBA
        Private valRemote_Timeout As Byte
        Public valRemote_IP As IPAddress
        Public valSlow_Dmx As Byte
        Private strSlow_Dmx As String
        '0xBC
        Private valCMOS_RAM As Integer
        '0xE2
        Public valFilter_config As Filter_config
        Public valFilter_config_en As Filter_config_en
        '0xE3
        Public valThis_Station As Byte
        Public valPinMG As Integer
        '0xE8
        Public valSL_Mode As Byte
        '0xE9
        Public valSlx_Menucfg_Outbuf As Slx_Menucfg_Outbuf
        '0xEA
        Public valSlx_Menucfg_Outbuf_en As Slx_Menucfg_Outbuf_en

        '0xEB
        Public valSlx_Menucfg_Savemode As anaus
        Public valSlx_Menucfg_Savemode_en As onoff
        '0xEC
        Public valSlx_Menucfg_Savebuf As Slx_Menucfg_Savebuf
        '0xED
        Public valSlx_Menucfg_Savebuf_en As Slx_Menucfg_Savebuf_en
        '0xEE
        Public valSlx_Menucfg_Dimmode As dimmode
        Public valSlx_Menucfg_Dimmode_en As dimmode_en
        '0xEF
        Public valSlx_Menucfg_Trigger As anaus
        Public valSlx_Menucfg_Trigger_en As onoff
        '0xF0
        Public valSlx_Menucfg_Time_in As Byte
        '0xF1

        Public valSlx_Menucfg_Time_out As Byte

        '0xF2
        Public valSlx_Menucfg_Dimtime_in As Byte
        '0xF3
        Public valSlx_Menucfg_Dimtime_out As Byte
        '0xF4
        Public valSlx_Menucfg_Dimmtmo As Byte
        Private strSlx_Menucfg_Dimmtmo As String
        '0xF5
        Public valSlx_Menucfg_SLPagetmo As Byte
        '0xFA
        Public valDP_Buffer_Mode As Byte
        Private strDP_Buffer_Mode As String

        Private valjoinbits As Byte


        '0xB2 MG_Addings

        Public valScr_Events_en As onoff
        Public valScr_Events As anaus


        ''' <summary>
        ''' From here on most settings come in pairs: the value field and a companion with the _en
        ''' suffix, usually typed onoff or a matching _en type. Keep both in step when adding a
        ''' setting.
        ''' </summary>
        Private valArtnetRemote_Ctl As anaus
        Private valArtnetRemote_Ctl_en As onoff
        Private valLED_Linear As curve
        Private valLED_Linear_en As curve_en
        Private valLED_Sync As anaus
        Private valLED_Sync_en As onoff
        Private valDEMO_Mode As anaus
        Private valDEMO_Mode_en As onoff
        Private valFreqControl As anaus
        Private valFreqControl_en As onoff
        Private valJoinSettings As anaus
        Private valJoinSettings_en As onoff

        Private valTermPort6 As anaus
        Private valTermPort6_en As onoff
        Private valJoinDMX As anaus
        Private valJoinDMX_en As onoff

        Private valTermPort7 As anaus
        Private valTermPort7_en As onoff
        Private valLightAutoSwitch As anaus
        Private valDiscoveryAutoSwitch As anaus
        Private valDiscoveryAutoSwitch_en As onoff
        Private valLightAutoSwitch_en As onoff
        Private valMA_RemoteCtl As anaus
        Private valMA_RemoteCtl_en As onoff
        Private valSendACNDraft As anaus
        Private valSendACNDraft_en As onoff

        Private valArtnet_as_BC As anaus
        Private valArtnet_as_BC_en As onoff
        Private valPatching As anaus
        Private valPatching_en As onoff

        Private valMultiUniv As onoff
        Private valStaticFilter As anaus
        Private valStaticFilter_en As onoff
        Private valRemoteProt As MG_Remote_Prot
        Private valRemoteProt_en As MG_Remote_Prot_en
        ''' <summary>
        ''' Unlike the other pairs, the value and its _en companion share the type autoneg, so
        ''' either one can be assigned to the other directly.
        ''' </summary>
        Public valSetEtherMedia As autoneg
        Public valSetEtherMedia_en As autoneg
        Private valSend_ChkSOff As UDP_ChecksumOff
        ''' <summary>
        ''' The send and receive fields share UDP_ChecksumOff, so one value type describes both
        ''' directions.
        ''' </summary>
        Private valRecv_ChkSOff As UDP_ChecksumOff
        Private valFrontLED As LED_Mute
        Private valFullDuplex As fulldup
        Private valNet_Speed As netspeed
        Private valFTP As onoff
        Private valDNS_SD_on As onoff
        Private valmDNS_on As onoff
        Private valRDM_over_Eth As RDMoverEth
        Private valRDM_over_Eth_en As RDMoverEth_en
        Private valTelnet_on As onoff
        Private valFanControl As FanControl
        Private valFanControl_en As FanControl_en
        Private valFanControlMGneu As FanControlMGneu
        Private valFanControlMGneu_en As FanControlMGneu_en
        Private valFanControl_RM As FanControl_RM
        Private valFanControl_RM_en As FanControl_RM_en
        Private valFanControlWM As FanControl_WM
        Private valDebug As onoff
        ''' <summary>
        ''' The PIN is kept both as Int32 and as text in strPin, and the MG variant as valPinMG and
        ''' strPinMG; these are four separate fields, each assigned on its own.
        ''' </summary>
        Public valPin As Int32
        Public strPin As String
        Public strPinMG As String

        Private valFilterEna_MG2 As Byte

        Public valContrast As Byte

        Private valInput_Voltage1_PSU As String
        Private valInput_Voltage2_PSU As String
        Public valOverCurrent_OffTime_PSU As Off_Time

        Private valWarntemp As Byte
        Private valOfftemp As Byte

        ''' <summary>
        ''' Nothing until assigned, like the other array fields; its length is whatever the code
        ''' that fills it chooses.
        ''' </summary>
        Private valPSU_Output() As PSU_Output
        Private valRDM_Discovery_Time As Int32
        Private valRDM_Options As RDMOpt

        Private valDMX_tx_Protlen As Int32

        Private valNet_txProtlen As Int32

        '0x83
        Public valhardwareinfo As HardwareInfo
        '0x84
        Public valsoftwareinfo As SoftwareInfo
        '0x9D
        Public valcountersinfo As CountersInfo
        '0x92
        Public valNetworkinfo As NetworkInfo
        '0xA0 ' AllCounters
        Public valAllCountersInfo As AllCountersInfo
        '0xCC change IP/MAC behaviour
        Private valLocalIP As IPAddress

        ' 0xFC
        Private valSyslog_IP As IPAddress
        Private valSyslog_Port As Integer
        Private valLog_Priority As LogPriority
        Private valLogTargets As LogTargets
        Private valLogSources As LogSources

        Private valArtnet4 As onoff

        Private valArtnet_2nd_IP As AdditionalLightProtIP

        ''' <summary>
        ''' Three profile fields sit side by side, one per profile type. Nothing here shows which is
        ''' filled for a given reply, so callers should check each for an unset value before use.
        ''' </summary>
        Public valMPRMProfile As MPRMProfile
        Public valMg2Profile As MG2Profile
        Public valMg1Profile As MG1Profile

    End Class

End Namespace
