' Exposes the device-specific settings and readings of a DALDAREL reply as public properties, each
' tagged with Category, Description and Browsable attributes so that a property-grid style editor
' can group and show them. Most settings come in pairs, a plain property and an _en twin, backed
' by two fields that every setter of the pair writes together, so either view can be edited and
' both keep the same underlying number. Text-based properties such as the PINs and the Slx times
' turn stored numbers into display strings and parse them back with Val, then range-check the
' result. The two SL mode properties are two text views of one shared mode code, valSL_Mode.
Namespace Protocol
Partial Public Class DALDARELReply
    Implements System.ComponentModel.ICustomTypeDescriptor

    'Protection


#Region "geraetespezifische Werte RM-II"
    'Fan
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FanControl_RM As FanControl_RM
        Get
            ' Reads the field that FanControl_RM_en also reads, so both properties always show the
            ' same stored setting.
            Return valFanControl_RM
        End Get
        Set(ByVal value As FanControl_RM)
            ' Setting either RM fan property writes both valFanControl_RM and valFanControl_RM_en.
            ' The value passes between the two enum types by its underlying number, so the other
            ' view changes to the entry with the same number.
            valFanControl_RM = value
            valFanControl_RM_en = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its neighbours, this fan setting has no partner field in its setter, so a change here
    ''' touches only valFanControlWM.
    ''' </summary>
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FanControlWM As FanControl_WM
        Get
            Return valFanControlWM
        End Get
        Set(ByVal value As FanControl_WM)
            valFanControlWM = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FanControl_en As FanControl_en
        Get
            ' The getter reads valFanControl, not valFanControl_en. Because the setter writes both
            ' fields, they hold the same number after any set made through this property.
            Return valFanControl
        End Get
        Set(ByVal value As FanControl_en)
            valFanControl = value
            valFanControl_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FanControlMGneu_en As FanControlMGneu_en
        Get
            ' The getter reads valFanControlMGneu_en, while the setter also updates
            ' valFanControlMGneu, so the plain field follows every change made here.
            Return valFanControlMGneu_en
        End Get
        Set(ByVal value As FanControlMGneu_en)
            valFanControlMGneu = value
            valFanControlMGneu_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FanControl_RM_en As FanControl_RM_en
        Get
            ' Reads the same field as FanControl_RM, making this a second view of one stored
            ' number, typed by the _en enum.
            Return valFanControl_RM
        End Get
        Set(ByVal value As FanControl_RM_en)
            valFanControl_RM = value
            valFanControl_RM_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property RDM_over_Eth As RDMoverEth
        Get
            ' RDM_over_Eth and RDM_over_Eth_en both read valRDM_over_Eth, and both setters write
            ' both fields, so either property can change the setting.
            Return valRDM_over_Eth
        End Get
        Set(ByVal value As RDMoverEth)
            valRDM_over_Eth = value
            valRDM_over_Eth_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property RDM_over_Eth_en As RDMoverEth_en
        Get
            Return valRDM_over_Eth
        End Get
        Set(ByVal value As RDMoverEth_en)
            valRDM_over_Eth = value
            valRDM_over_Eth_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FreqControl As anaus
        Get
            ' FreqControl and FreqControl_en set the pattern for the anaus/onoff pairs below. Each
            ' getter reads its own field, and each setter writes its own field and then its
            ' partner's, so after any set the two hold the same number.
            Return valFreqControl
        End Get
        Set(ByVal value As anaus)
            valFreqControl = value
            valFreqControl_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property FreqControl_en As onoff
        Get
            Return valFreqControl_en
        End Get
        Set(ByVal value As onoff)
            ' Both assignments are needed to keep the twins equal. With only one of them, the two
            ' grid entries would show different states for one device setting.
            valFreqControl_en = value
            valFreqControl = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property DebugMode As onoff
        Get
            ' DebugMode has no twin; it is a single onoff value stored as given.
            Return valDebug
        End Get
        Set(ByVal value As onoff)
            valDebug = value
        End Set
    End Property

    Public Property Joinbits As Byte
        Get
            ' Joinbits is a plain Byte pass-through with no range check, so any value from 0 to
            ' 255 is stored.
            Return valjoinbits
        End Get
        Set(ByVal value As Byte)
            valjoinbits = value
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property JoinSettings As anaus
        Get
            Return valJoinSettings
        End Get
        Set(ByVal value As anaus)
            ' JoinSettings and JoinSettings_en mirror each other through valJoinSettings and
            ' valJoinSettings_en, the same way the FreqControl pair does.
            valJoinSettings = value
            valJoinSettings_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property JoinSettings_en As onoff
        Get
            Return valJoinSettings_en
        End Get
        Set(ByVal value As onoff)
            valJoinSettings_en = value
            valJoinSettings = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property TermPort6 As anaus
        Get
            Return valTermPort6
        End Get
        Set(ByVal value As anaus)
            ' TermPort6 and TermPort7 are separate pairs with separate fields, so setting one port
            ' never changes the other.
            valTermPort6 = value
            valTermPort6_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property TermPort6_en As onoff
        Get
            Return valTermPort6_en
        End Get
        Set(ByVal value As onoff)
            valTermPort6_en = value
            valTermPort6 = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property TermPort7 As anaus
        Get
            Return valTermPort7
        End Get
        Set(ByVal value As anaus)
            valTermPort7 = value
            valTermPort7_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property TermPort7_en As onoff
        Get
            Return valTermPort7_en
        End Get
        Set(ByVal value As onoff)
            valTermPort7_en = value
            valTermPort7 = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property StaticFilter As anaus
        Get
            Return valStaticFilter
        End Get
        Set(ByVal value As anaus)
            valStaticFilter = value
            valStaticFilter_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property StaticFilter_en As onoff
        Get
            Return valStaticFilter_en
        End Get
        Set(ByVal value As onoff)
            valStaticFilter_en = value
            valStaticFilter = value
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property JoinDMX As anaus
        Get
            Return valJoinDMX
        End Get
        Set(ByVal value As anaus)
            ' JoinDMX keeps its own pair of fields, independent of JoinSettings and Joinbits.
            valJoinDMX = value
            valJoinDMX_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property JoinDMX_en As onoff
        Get
            Return valJoinDMX_en
        End Get
        Set(ByVal value As onoff)
            valJoinDMX_en = value
            valJoinDMX = value
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property ArtnetRemote_Control As anaus
        Get
            Return valArtnetRemote_Ctl
        End Get
        Set(ByVal value As anaus)
            ' The ArtNet remote control flag and DEMO_Mode below follow the same twin-write
            ' pattern.
            valArtnetRemote_Ctl = value
            valArtnetRemote_Ctl_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property ArtnetRemote_Control_en As onoff
        Get
            Return valArtnetRemote_Ctl_en
        End Get
        Set(ByVal value As onoff)
            valArtnetRemote_Ctl_en = value
            valArtnetRemote_Ctl = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property DEMO_Mode As anaus
        Get
            Return valDEMO_Mode
        End Get
        Set(ByVal value As anaus)
            valDEMO_Mode = value
            valDEMO_Mode_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property DEMO_Mode_en As onoff
        Get
            Return valDEMO_Mode_en
        End Get
        Set(ByVal value As onoff)
            valDEMO_Mode_en = value
            valDEMO_Mode = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property Pin_MP As String
        Get
            ' A stored PIN of 0 is shown as the localized off text rather than a digit, so 0 means
            ' no PIN. Any other value is shown as its number, and the text is also cached in
            ' strPin.
            If valPin = 0 Then
                strPin = My.Resources.Strings.Str_off1
            Else
                strPin = valPin.ToString
            End If
            Return strPin
        End Get
        Set(ByVal value As String)
            ' The previous number is saved as text before anything changes, so it can be restored
            ' if the new value is rejected.
            Dim strPin_old As String = valPin.ToString
            strPin = value

            ' Val reads only the leading numeric part of the text. "1234" and "1234 abc" both give
            ' 1234, while empty text or text with no leading digits gives 0, which the getter then
            ' shows as off.
            valPin = Val(value)
            ' Example: "40000" yields 40000, which is above 30000, so valPin and strPin are reset
            ' from the saved text before the exception is raised. A rejected entry therefore
            ' leaves the property as it was, and "-5" is refused the same way.
            If valPin < 0 Or valPin > 30000 Then
                strPin = strPin_old
                valPin = Val(strPin_old)
                Throw New System.ArgumentOutOfRangeException("Pin", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..30000")
            End If

        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Pin_MG As String
        Get
            ' Pin_MG applies the same off-at-zero display and 0..30000 check as Pin_MP, but to its
            ' own fields valPinMG and strPinMG, so the two PINs never affect each other.
            If valPinMG = 0 Then
                strPinMG = My.Resources.Strings.Str_off1
            Else
                strPinMG = valPinMG.ToString
            End If
            Return strPinMG
        End Get
        Set(ByVal value As String)
            Dim strPin_old As String = valPinMG.ToString
            strPinMG = value

            ' As in Pin_MP, the field is written before the range check, and the restore step
            ' below is what undoes an out-of-range value.
            valPinMG = Val(value)
            If valPinMG < 0 Or valPinMG > 30000 Then
                strPinMG = strPin_old
                valPinMG = Val(strPin_old)
                Throw New System.ArgumentOutOfRangeException("Pin", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..30000")
            End If
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property Contrast As Byte
        Get
            Return valContrast
        End Get
        Set(ByVal value As Byte)
            ' The check runs before the assignment, so a value above 100 throws and valContrast
            ' keeps its previous value; 100 itself is accepted.
            If value < 0 Or value > 100 Then Throw New System.ArgumentOutOfRangeException("Contrast", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..100%")
            valContrast = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property ArtNetwork As Integer
        Get
            Return valArtNetwork
        End Get
        Set(ByVal value As Integer)
            ' The 0..127 range is enforced before storing. The parameter name in the exception
            ' comes from a localized resource string.
            If value < 0 Or value > 127 Then Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_NetSwitch, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..127")
            valArtNetwork = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)> _
    Public Property UnivList As Integer()
        Get
            ' The array reference is returned and stored as is, without copying, so element
            ' changes by the caller show up in this object and the reverse. Nothing is accepted
            ' without a check.
            Return valUnivList
        End Get
        Set(ByVal value As Integer())
            valUnivList = value
        End Set
    End Property
#End Region

#Region "geraetespezifische Werte MPOND"
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("5. Geraetespezifische Anzeigen")>
    <System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Input_Voltage1_PSU As String
        Get
            ' NUL characters are stripped from both ends of the stored text before " V" is
            ' appended; for example, "24.1" followed by two Chr(0) becomes "24.1 V". The field
            ' must not be Nothing when this is read, or the Trim call fails.
            Return valInput_Voltage1_PSU.Trim(Chr(0)) & " V"
        End Get
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("5. Geraetespezifische Anzeigen")>
    <System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Input_Voltage2_PSU As String
        Get
            ' The second PSU input voltage is formatted exactly like the first, from its own
            ' field.
            Return valInput_Voltage2_PSU.Trim(Chr(0)) & " V"
        End Get
    End Property
#End Region


    Public Property Warntemp As Byte
        Get
            Return valWarntemp
        End Get
        Set(ByVal value As Byte)
            ' Warntemp accepts 0..99 and validates before storing, so a rejected value leaves the
            ' old limit in place.
            If value < 0 Or value > 99 Then Throw New System.ArgumentOutOfRangeException("Warntemp", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..99")
            valWarntemp = value
        End Set
    End Property

    Public Property OverCurrent_OffTime_PSU As Off_Time
        Get
            ' Stored without any validation.
            Return valOverCurrent_OffTime_PSU
        End Get
        Set(ByVal value As Off_Time)
            valOverCurrent_OffTime_PSU = value
        End Set
    End Property

    Public Property Offtemp As Byte
        Get
            Return valOfftemp
        End Get
        Set(ByVal value As Byte)
            ' Offtemp is checked only against 0..99. Nothing here compares it with Warntemp, so
            ' either limit may be set above the other.
            If value < 0 Or value > 99 Then Throw New System.ArgumentOutOfRangeException("Offtemp", value, My.Resources.Strings.Str_Erlaubte_Werte & "0..99")
            valOfftemp = value
        End Set
    End Property

    Public Property PSU_Output_1 As PSU_Output
        Get
            ' PSU_Output_1 to PSU_Output_4 map to elements 0 to 3 of valPSU_Output. That array
            ' must exist and hold at least four elements, or reads and writes of the higher
            ' outputs fail with an index error.
            Return valPSU_Output(0)
        End Get
        Set(ByVal value As PSU_Output)
            valPSU_Output(0) = value
        End Set
    End Property
    Public Property PSU_Output_2 As PSU_Output
        Get
            Return valPSU_Output(1)
        End Get
        Set(ByVal value As PSU_Output)
            valPSU_Output(1) = value
        End Set
    End Property
    Public Property PSU_Output_3 As PSU_Output
        Get
            Return valPSU_Output(2)
        End Get
        Set(ByVal value As PSU_Output)
            valPSU_Output(2) = value
        End Set
    End Property
    Public Property PSU_Output_4 As PSU_Output
        Get
            Return valPSU_Output(3)
        End Get
        Set(ByVal value As PSU_Output)
            valPSU_Output(3) = value
        End Set
    End Property

    Public Property RDM_Discovery_Time As Integer
        Get
            ' The discovery time and the two protocol-length values below are plain Integer
            ' pass-throughs with no range check.
            Return valRDM_Discovery_Time
        End Get
        Set(ByVal value As Integer)
            valRDM_Discovery_Time = value
        End Set
    End Property

    Public Property DMX_tx_Protlen As Integer
        Get
            Return valDMX_tx_Protlen
        End Get
        Set(ByVal value As Integer)
            valDMX_tx_Protlen = value
        End Set
    End Property
    Public Property Net_txProtlen As Integer
        Get
            Return valNet_txProtlen
        End Get
        Set(ByVal value As Integer)
            valNet_txProtlen = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(GaltaLio.Protocol.SLModeStringConverter_MG))>
    Public Property SL_Mode_MG As String
        Get
            ' SL_Mode_MG and SL_Mode_MGSL share valSL_Mode. This getter knows only codes 0 to 3
            ' and returns the localized error text for any other, including code 4.
            Select Case valSL_Mode
                Case 0
                    Return My.Resources.Strings.Value_Profibus
                Case 1
                    Return My.Resources.Strings.Value_DMXIn2
                Case 2
                    Return My.Resources.Strings.Value_Art_Net
                Case 3
                    Return My.Resources.Strings.Value_6_In
            End Select

            Return My.Resources.Strings.Value_Error
        End Get
        Set(ByVal Value As String)
            ' The incoming text is matched against the localized display strings, so it must equal
            ' one of those resource texts. Code 4 is accepted here even though the getter above
            ' then shows it as the error text, and any unmatched text, including empty text,
            ' silently becomes 0 instead of throwing.
            Select Case Value
                Case My.Resources.Strings.Value_Profibus
                    valSL_Mode = 0
                Case My.Resources.Strings.Value_DMXIn2
                    valSL_Mode = 1
                Case My.Resources.Strings.Value_Art_Net
                    valSL_Mode = 2
                Case My.Resources.Strings.Value_6_In
                    valSL_Mode = 3
                Case My.Resources.Strings.Value_6_plus_8_In
                    valSL_Mode = 4
                Case Else
                    valSL_Mode = 0
            End Select
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(GaltaLio.Protocol.SLModeStringConverter_MGSL))>
    Public Property SL_Mode_MGSL As String
        Get
            ' This variant covers codes 0 to 7, a superset of SL_Mode_MG, so a code written
            ' through either property reads back here by name; codes above 7 give the error text.
            Select Case valSL_Mode
                Case 0
                    Return My.Resources.Strings.Value_Profibus
                Case 1
                    Return My.Resources.Strings.Value_DMXIn2
                Case 2
                    Return My.Resources.Strings.Value_Art_Net
                Case 3
                    Return My.Resources.Strings.Value_6_In
                Case 4
                    Return My.Resources.Strings.Value_6_plus_8_In
                Case 5
                    Return My.Resources.Strings.Value_Keyboard_plus_6_In
                Case 6
                    Return My.Resources.Strings.Value_Keyboard_plus_14_In
                Case 7
                    Return My.Resources.Strings.Value_Keyboard
            End Select

            Return My.Resources.Strings.Value_Error
        End Get
        Set(ByVal Value As String)
            ' Same text-to-code mapping as SL_Mode_MG, extended with codes 5 to 7. Unmatched text
            ' again falls back to 0 rather than raising an error.
            Select Case Value
                Case My.Resources.Strings.Value_Profibus
                    valSL_Mode = 0
                Case My.Resources.Strings.Value_DMXIn2
                    valSL_Mode = 1
                Case My.Resources.Strings.Value_Art_Net
                    valSL_Mode = 2
                Case My.Resources.Strings.Value_6_In
                    valSL_Mode = 3
                Case My.Resources.Strings.Value_6_plus_8_In
                    valSL_Mode = 4
                Case My.Resources.Strings.Value_Keyboard_plus_6_In
                    valSL_Mode = 5
                Case My.Resources.Strings.Value_Keyboard_plus_14_In
                    valSL_Mode = 6
                Case My.Resources.Strings.Value_Keyboard
                    valSL_Mode = 7
                Case Else
                    valSL_Mode = 0
            End Select
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Outbuf As Slx_Menucfg_Outbuf
        Get
            ' Slx_Menuconfig_Outbuf and its _en twin write both backing fields, as do the
            ' Savemode, Savebuf and Trigger pairs below, so each pair stays numerically in step.
            Return valSlx_Menucfg_Outbuf
        End Get
        Set(value As Slx_Menucfg_Outbuf)
            valSlx_Menucfg_Outbuf = value
            valSlx_Menucfg_Outbuf_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Outbuf_en As Slx_Menucfg_Outbuf_en
        Get
            Return valSlx_Menucfg_Outbuf_en
        End Get
        Set(value As Slx_Menucfg_Outbuf_en)
            valSlx_Menucfg_Outbuf_en = value
            valSlx_Menucfg_Outbuf = value
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Savemode As toggleSL
        Get
            Return valSlx_Menucfg_Savemode
        End Get
        Set(value As toggleSL)
            valSlx_Menucfg_Savemode = value
            valSlx_Menucfg_Savemode_en = value
        End Set
    End Property
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Savemode_en As toggleSL_en
        Get
            Return valSlx_Menucfg_Savemode_en
        End Get
        Set(value As toggleSL_en)
            ' Here the plain field is assigned before the _en field, the reverse of the other
            ' twins. The two fields are independent, so both end up with the same value either
            ' way.
            valSlx_Menucfg_Savemode = value
            valSlx_Menucfg_Savemode_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Savebuf As Slx_Menucfg_Savebuf
        Get
            Return valSlx_Menucfg_Savebuf
        End Get
        Set(value As Slx_Menucfg_Savebuf)
            valSlx_Menucfg_Savebuf = value
            valSlx_Menucfg_Savebuf_en = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Savebuf_en As Slx_Menucfg_Savebuf_en
        Get
            Return valSlx_Menucfg_Savebuf_en
        End Get
        Set(value As Slx_Menucfg_Savebuf_en)
            valSlx_Menucfg_Savebuf_en = value
            valSlx_Menucfg_Savebuf = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Trigger As anaus
        Get
            Return valSlx_Menucfg_Trigger
        End Get
        Set(value As anaus)
            valSlx_Menucfg_Trigger = value
            valSlx_Menucfg_Trigger_en = value
        End Set
    End Property
    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Trigger_en As onoff
        Get
            Return valSlx_Menucfg_Trigger_en
        End Get
        Set(value As onoff)
            valSlx_Menucfg_Trigger_en = value
            valSlx_Menucfg_Trigger = value
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Time_in As String
        Get
            ' The stored seconds are shown with " s" appended; for example, 12 becomes "12 s".
            Return valSlx_Menucfg_Time_in.ToString & " s"
        End Get
        Set(Value As String)
            ' old holds the current value in the displayed form, such as "12 s", which Val turns
            ' back into 12. A failed set therefore reassigns the unchanged value.
            Dim old As String = valSlx_Menucfg_Time_in.ToString & " s"
            ' Val stops at the first character that cannot be part of a number, so the getter's
            ' own text round-trips: "20 s" gives 20. "32" or "-1" fall outside 0..31 and throw,
            ' while empty text gives 0 and is accepted.
            If Val(Value) < 0 Or Val(Value) > 31 Then
                valSlx_Menucfg_Time_in = Val(old)
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Slx_Menuconfig_Time_in, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31s")
            End If

            ' Reached only when the range check passed, so the field receives the validated number
            ' once.
            valSlx_Menucfg_Time_in = Val(Value)
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_Time_out As String
        Get
            Return valSlx_Menucfg_Time_out.ToString & " s"
        End Get
        Set(Value As String)
            ' Time_out repeats the Time_in logic over valSlx_Menucfg_Time_out with its own
            ' resource-based parameter name.
            Dim old As String = valSlx_Menucfg_Time_out.ToString & " s"
            If Val(Value) < 0 Or Val(Value) > 31 Then
                valSlx_Menucfg_Time_out = Val(old)
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Slx_Menuconfig_Time_out, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31s")
            End If

            valSlx_Menucfg_Time_out = Val(Value)
        End Set
    End Property


    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_DimTime_in As String
        Get
            Return valSlx_Menucfg_Dimtime_in.ToString & " s"
        End Get
        Set(Value As String)
            ' DimTime_in follows the Time_in pattern exactly over valSlx_Menucfg_Dimtime_in:
            ' display with " s", parse with Val, allow 0..31 seconds.
            Dim old As String = valSlx_Menucfg_Dimtime_in.ToString & " s"
            If Val(Value) < 0 Or Val(Value) > 31 Then
                valSlx_Menucfg_Dimtime_in = Val(old)
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Slx_Menuconfig_DimTime_in, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31s")
            End If

            valSlx_Menucfg_Dimtime_in = Val(Value)
        End Set
    End Property

    <System.ComponentModel.Description("")>
    <System.ComponentModel.Category("3. Geraetespezifische Einstellungen")>
    <System.ComponentModel.Browsable(True)>
    Public Property Slx_Menuconfig_DimTime_out As String
        Get
            Return valSlx_Menucfg_Dimtime_out.ToString & " s"
        End Get
        Set(Value As String)
            ' DimTime_out uses the same 0..31 second range and round-trip parsing, stored in
            ' valSlx_Menucfg_Dimtime_out.
            Dim old As String = valSlx_Menucfg_Dimtime_out.ToString & " s"
            If Val(Value) < 0 Or Val(Value) > 31 Then
                valSlx_Menucfg_Dimtime_out = Val(old)
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_Slx_Menuconfig_Time_out, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31s")
            End If

            ' Each of the four Slx time fields is independent; nothing here ties the in and out
            ' times or the dim times to one another.
            valSlx_Menucfg_Dimtime_out = Val(Value)
        End Set
    End Property

End Class
End Namespace
