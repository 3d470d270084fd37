Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Friend Class Strings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaltaLio.Strings", GetType(Strings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property Description_16bitStepsize() As String
            Get
                Return ResourceManager.GetString("Description_16bitStepsize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_AccuState() As String
            Get
                Return ResourceManager.GetString("Description_AccuState", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Artnet_2nd_IP() As String
            Get
                Return ResourceManager.GetString("Description_Artnet_2nd_IP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtNet_as_BC() As String
            Get
                Return ResourceManager.GetString("Description_ArtNet_as_BC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Artnet4() As String
            Get
                Return ResourceManager.GetString("Description_Artnet4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtnetReceiveLightProt_at_2nd() As String
            Get
                Return ResourceManager.GetString("Description_ArtnetReceiveLightProt_at_2nd", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtnetRemote_Control() As String
            Get
                Return ResourceManager.GetString("Description_ArtnetRemote_Control", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtOEM() As String
            Get
                Return ResourceManager.GetString("Description_ArtOEM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtPortProtocol() As String
            Get
                Return ResourceManager.GetString("Description_ArtPortProtocol", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtPortStatus() As String
            Get
                Return ResourceManager.GetString("Description_ArtPortStatus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ArtPortUniverse() As String
            Get
                Return ResourceManager.GetString("Description_ArtPortUniverse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Autopoll() As String
            Get
                Return ResourceManager.GetString("Description_Autopoll", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Batt() As String
            Get
                Return ResourceManager.GetString("Description_Batt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Baudrate() As String
            Get
                Return ResourceManager.GetString("Description_Baudrate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BindIndex() As String
            Get
                Return ResourceManager.GetString("Description_BindIndex", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BindIP() As String
            Get
                Return ResourceManager.GetString("Description_BindIP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BIOS_Ver() As String
            Get
                Return ResourceManager.GetString("Description_BIOS_Ver", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Board_Version() As String
            Get
                Return ResourceManager.GetString("Description_Board_Version", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BP_Flag() As String
            Get
                Return ResourceManager.GetString("Description_BP_Flag", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Broker_Domain() As String
            Get
                Return ResourceManager.GetString("Description_Broker_Domain", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Broker_IP() As String
            Get
                Return ResourceManager.GetString("Description_Broker_IP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Broker_Port() As String
            Get
                Return ResourceManager.GetString("Description_Broker_Port", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Buffer() As String
            Get
                Return ResourceManager.GetString("Description_Buffer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Build() As String
            Get
                Return ResourceManager.GetString("Description_Build", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BypassLevel() As String
            Get
                Return ResourceManager.GetString("Description_BypassLevel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_BypassTime() As String
            Get
                Return ResourceManager.GetString("Description_BypassTime", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_CMOS_RAM() As String
            Get
                Return ResourceManager.GetString("Description_CMOS_RAM", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Collisions() As String
            Get
                Return ResourceManager.GetString("Description_Collisions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_CommunicationTimeout() As String
            Get
                Return ResourceManager.GetString("Description_CommunicationTimeout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Compiler_date() As String
            Get
                Return ResourceManager.GetString("Description_Compiler_date", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Compiler_Time() As String
            Get
                Return ResourceManager.GetString("Description_Compiler_Time", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Compiler_Ver() As String
            Get
                Return ResourceManager.GetString("Description_Compiler_Ver", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Component_Info() As String
            Get
                Return ResourceManager.GetString("Description_Component_Info", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Component_Info1() As String
            Get
                Return ResourceManager.GetString("Description_Component_Info1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Component_Info2() As String
            Get
                Return ResourceManager.GetString("Description_Component_Info2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Component_Info3() As String
            Get
                Return ResourceManager.GetString("Description_Component_Info3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Config() As String
            Get
                Return ResourceManager.GetString("Description_Config", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ConfigMG1() As String
            Get
                Return ResourceManager.GetString("Description_ConfigMG1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Contrast() As String
            Get
                Return ResourceManager.GetString("Description_Contrast", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Control_Mask() As String
            Get
                Return ResourceManager.GetString("Description_Control_Mask", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Controlmode_PSU() As String
            Get
                Return ResourceManager.GetString("Description_Controlmode_PSU", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Counters() As String
            Get
                Return ResourceManager.GetString("Description_Counters", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_CPU_Board() As String
            Get
                Return ResourceManager.GetString("Description_CPU_Board", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_CPU_Manufacturer() As String
            Get
                Return ResourceManager.GetString("Description_CPU_Manufacturer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Data_Control_Time() As String
            Get
                Return ResourceManager.GetString("Description_Data_Control_Time", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Debug() As String
            Get
                Return ResourceManager.GetString("Description_Debug", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Debuglevel() As String
            Get
                Return ResourceManager.GetString("Description_Debuglevel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Default_Screen() As String
            Get
                Return ResourceManager.GetString("Description_Default_Screen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DEMO() As String
            Get
                Return ResourceManager.GetString("Description_DEMO", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Backlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Backlvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Bits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Bits", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Bits16bit() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Bits16bit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_BitsBaseload() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsBaseload", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_BitsBypass() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsBypass", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_BitsPriority() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsPriority", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_BitsRelayBackupLvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_BitsRelayBackupLvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Channel_Max_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Channel_Max_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Cube_Temp() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Cube_Temp", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Curdown() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Curdown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Current_Offset_Calibration() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Current_Offset_Calibration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Curve() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Curve", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Dimmer_errs() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Dimmer_errs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Dimmer_Output_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Dimmer_Output_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Dimmer_Type() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Dimmer_Type", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_DimmerReply() As String
            Get
                Return ResourceManager.GetString("Description_Dim_DimmerReply", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Err_Inv() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Err_Inv", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Err_Mask() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Err_Mask", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Hilvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Hilvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Input_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Input_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Ioffset() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Ioffset", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Line_Freq() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Line_Freq", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Line_Max_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Line_Max_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Line_Volt_Cal() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Line_Volt_Cal", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Line_Voltage() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Line_Voltage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Lolvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Lolvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Lvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Lvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Manlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Manlvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Maxlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Maxlvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Mbits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Mbits", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Minlvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Minlvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Mode() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Mode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Nom_Line_Voltage() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Nom_Line_Voltage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_NonDim_Output_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_NonDim_Output_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Adr() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Adr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Backup_Lvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Backup_Lvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Errs() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Errs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Lvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Lvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Manual_Lvl() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Manual_Lvl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_MaxCurr() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_MaxCurr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Opt_Rel_Output_Current() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Opt_Rel_Output_Current", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_OptionRelay() As String
            Get
                Return ResourceManager.GetString("Description_Dim_OptionRelay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Out1() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Out1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Out2_5kW_Relay() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Out2_5kW_Relay", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Out2_NonDim() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Out2_NonDim", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Out3() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Out3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Relaybits() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Relaybits", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Swlvl1() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Swlvl1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Swlvl2() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Swlvl2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Ti() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Ti", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Tin() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Tin", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_To() As String
            Get
                Return ResourceManager.GetString("Description_Dim_To", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dim_Tout() As String
            Get
                Return ResourceManager.GetString("Description_Dim_Tout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Dimmer() As String
            Get
                Return ResourceManager.GetString("Description_Dimmer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DiscoveryAutoSwitch() As String
            Get
                Return ResourceManager.GetString("Description_DiscoveryAutoSwitch", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_Chan() As String
            Get
                Return ResourceManager.GetString("Description_DMX_Chan", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_Channel() As String
            Get
                Return ResourceManager.GetString("Description_DMX_Channel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_Config2() As String
            Get
                Return ResourceManager.GetString("Description_DMX_Config2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_Output_behavior_embedded() As String
            Get
                Return ResourceManager.GetString("Description_DMX_Output_behavior_embedded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_Start() As String
            Get
                Return ResourceManager.GetString("Description_DMX_Start", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_tx_Breaklen() As String
            Get
                Return ResourceManager.GetString("Description_DMX_tx_Breaklen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_tx_Marklen() As String
            Get
                Return ResourceManager.GetString("Description_DMX_tx_Marklen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX_tx_Protlen() As String
            Get
                Return ResourceManager.GetString("Description_DMX_tx_Protlen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX1() As String
            Get
                Return ResourceManager.GetString("Description_DMX1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMX2() As String
            Get
                Return ResourceManager.GetString("Description_DMX2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin1() As String
            Get
                Return ResourceManager.GetString("Description_DMXin1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin2() As String
            Get
                Return ResourceManager.GetString("Description_DMXin2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin3() As String
            Get
                Return ResourceManager.GetString("Description_DMXin3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin4() As String
            Get
                Return ResourceManager.GetString("Description_DMXin4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin5() As String
            Get
                Return ResourceManager.GetString("Description_DMXin5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin6() As String
            Get
                Return ResourceManager.GetString("Description_DMXin6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin7() As String
            Get
                Return ResourceManager.GetString("Description_DMXin7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXin8() As String
            Get
                Return ResourceManager.GetString("Description_DMXin8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout1() As String
            Get
                Return ResourceManager.GetString("Description_DMXout1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout2() As String
            Get
                Return ResourceManager.GetString("Description_DMXout2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout3() As String
            Get
                Return ResourceManager.GetString("Description_DMXout3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout3_Dimmer() As String
            Get
                Return ResourceManager.GetString("Description_DMXout3_Dimmer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout4() As String
            Get
                Return ResourceManager.GetString("Description_DMXout4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout4_Dimmer() As String
            Get
                Return ResourceManager.GetString("Description_DMXout4_Dimmer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout5() As String
            Get
                Return ResourceManager.GetString("Description_DMXout5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout6() As String
            Get
                Return ResourceManager.GetString("Description_DMXout6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout7() As String
            Get
                Return ResourceManager.GetString("Description_DMXout7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXout8() As String
            Get
                Return ResourceManager.GetString("Description_DMXout8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DMXTimeout() As String
            Get
                Return ResourceManager.GetString("Description_DMXTimeout", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DNS() As String
            Get
                Return ResourceManager.GetString("Description_DNS", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DNS_SD_on() As String
            Get
                Return ResourceManager.GetString("Description_DNS_SD_on", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Domain() As String
            Get
                Return ResourceManager.GetString("Description_Domain", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DOS_Ver() As String
            Get
                Return ResourceManager.GetString("Description_DOS_Ver", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_DP_Buffer_Mode() As String
            Get
                Return ResourceManager.GetString("Description_DP_Buffer_Mode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EAN() As String
            Get
                Return ResourceManager.GetString("Description_EAN", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EEPROM_Size() As String
            Get
                Return ResourceManager.GetString("Description_EEPROM_Size", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_ESTAcode() As String
            Get
                Return ResourceManager.GetString("Description_ESTAcode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Eth_Merge() As String
            Get
                Return ResourceManager.GetString("Description_Eth_Merge", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Eth_Merge_allg() As String
            Get
                Return ResourceManager.GetString("Description_Eth_Merge_allg", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Eth_Merge_MG() As String
            Get
                Return ResourceManager.GetString("Description_Eth_Merge_MG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthMedia() As String
            Get
                Return ResourceManager.GetString("Description_EthMedia", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut1() As String
            Get
                Return ResourceManager.GetString("Description_EthOut1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut2() As String
            Get
                Return ResourceManager.GetString("Description_EthOut2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut3() As String
            Get
                Return ResourceManager.GetString("Description_EthOut3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut4() As String
            Get
                Return ResourceManager.GetString("Description_EthOut4", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut5() As String
            Get
                Return ResourceManager.GetString("Description_EthOut5", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut6() As String
            Get
                Return ResourceManager.GetString("Description_EthOut6", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut7() As String
            Get
                Return ResourceManager.GetString("Description_EthOut7", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_EthOut8() As String
            Get
                Return ResourceManager.GetString("Description_EthOut8", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Expert() As String
            Get
                Return ResourceManager.GetString("Description_Expert", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Failed_Starts() As String
            Get
                Return ResourceManager.GetString("Description_Failed_Starts", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_FanControl() As String
            Get
                Return ResourceManager.GetString("Description_FanControl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Filter_config() As String
            Get
                Return ResourceManager.GetString("Description_Filter_config", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Firmware() As String
            Get
                Return ResourceManager.GetString("Description_Firmware", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_FirmwareVersion() As String
            Get
                Return ResourceManager.GetString("Description_FirmwareVersion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Flash_Size() As String
            Get
                Return ResourceManager.GetString("Description_Flash_Size", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Free_Mem() As String
            Get
                Return ResourceManager.GetString("Description_Free_Mem", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_FreqControl() As String
            Get
                Return ResourceManager.GetString("Description_FreqControl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_FullDuplex() As String
            Get
                Return ResourceManager.GetString("Description_FullDuplex", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Gap() As String
            Get
                Return ResourceManager.GetString("Description_Gap", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_GW() As String
            Get
                Return ResourceManager.GetString("Description_GW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Hardware() As String
            Get
                Return ResourceManager.GetString("Description_Hardware", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Hardware_Informationen() As String
            Get
                Return ResourceManager.GetString("Description_Hardware_Informationen", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Hsa() As String
            Get
                Return ResourceManager.GetString("Description_Hsa", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_IP() As String
            Get
                Return ResourceManager.GetString("Description_IP", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_IPHinweis() As String
            Get
                Return ResourceManager.GetString("Description_IPHinweis", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_IPSet() As String
            Get
                Return ResourceManager.GetString("Description_IPSet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_JitterTime() As String
            Get
                Return ResourceManager.GetString("Description_JitterTime", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_JoinDMX() As String
            Get
                Return ResourceManager.GetString("Description_JoinDMX", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_JoinSettings() As String
            Get
                Return ResourceManager.GetString("Description_JoinSettings", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_DMX1_Out() As String
            Get
                Return ResourceManager.GetString("Description_LCon_DMX1_Out", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_DMX1_Start() As String
            Get
                Return ResourceManager.GetString("Description_LCon_DMX1_Start", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_DMX2_Len() As String
            Get
                Return ResourceManager.GetString("Description_LCon_DMX2_Len", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_DMX2_Out() As String
            Get
                Return ResourceManager.GetString("Description_LCon_DMX2_Out", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_DMX2_Start() As String
            Get
                Return ResourceManager.GetString("Description_LCon_DMX2_Start", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_IO_Type() As String
            Get
                Return ResourceManager.GetString("Description_LCon_IO_Type", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_Param_set() As String
            Get
                Return ResourceManager.GetString("Description_LCon_Param_set", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_Param_set_name() As String
            Get
                Return ResourceManager.GetString("Description_LCon_Param_set_name", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_Telescope_Diag() As String
            Get
                Return ResourceManager.GetString("Description_LCon_Telescope_Diag", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LCon_Telescope_Number() As String
            Get
                Return ResourceManager.GetString("Description_LCon_Telescope_Number", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LED_Kurve() As String
            Get
                Return ResourceManager.GetString("Description_LED_Kurve", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LED_Sync() As String
            Get
                Return ResourceManager.GetString("Description_LED_Sync", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Lichtconfig() As String
            Get
                Return ResourceManager.GetString("Description_Lichtconfig", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LightAutoSwitch() As String
            Get
                Return ResourceManager.GetString("Description_LightAutoSwitch", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Log_Priority() As String
            Get
                Return ResourceManager.GetString("Description_Log_Priority", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogOutput_ArtDiag() As String
            Get
                Return ResourceManager.GetString("Description_LogOutput_ArtDiag", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogOutput_serial() As String
            Get
                Return ResourceManager.GetString("Description_LogOutput_serial", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogOutput_Syslog() As String
            Get
                Return ResourceManager.GetString("Description_LogOutput_Syslog", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogOutput_Telnet() As String
            Get
                Return ResourceManager.GetString("Description_LogOutput_Telnet", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogSources() As String
            Get
                Return ResourceManager.GetString("Description_LogSources", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_LogTargets() As String
            Get
                Return ResourceManager.GetString("Description_LogTargets", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Longname() As String
            Get
                Return ResourceManager.GetString("Description_Longname", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MA_Buffer() As String
            Get
                Return ResourceManager.GetString("Description_MA_Buffer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MA_RemoteCtl() As String
            Get
                Return ResourceManager.GetString("Description_MA_RemoteCtl", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MA_Trigchan_Receive() As String
            Get
                Return ResourceManager.GetString("Description_MA_Trigchan_Receive", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MA_Trigchan_Send() As String
            Get
                Return ResourceManager.GetString("Description_MA_Trigchan_Send", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MAC() As String
            Get
                Return ResourceManager.GetString("Description_MAC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Master_Address() As String
            Get
                Return ResourceManager.GetString("Description_Master_Address", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Max_Retry() As String
            Get
                Return ResourceManager.GetString("Description_Max_Retry", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Max_Tsdr() As String
            Get
                Return ResourceManager.GetString("Description_Max_Tsdr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Maximal_Current_PSU() As String
            Get
                Return ResourceManager.GetString("Description_Maximal_Current_PSU", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_mDNS_on() As String
            Get
                Return ResourceManager.GetString("Description_mDNS_on", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Menutmo_Time() As String
            Get
                Return ResourceManager.GetString("Description_Menutmo_Time", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Mergemode() As String
            Get
                Return ResourceManager.GetString("Description_Mergemode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_MGRemoteProt() As String
            Get
                Return ResourceManager.GetString("Description_MGRemoteProt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Description_Min_Slave_Int() As String
            Get
                Return ResourceManager.GetString("Description_Min_Slave_Int", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
