' Exposes one partial part of DALDARELReply as property-grid settings: each property carries
' System.ComponentModel attributes for category and visibility and reads or writes a backing field
' declared elsewhere in the class. String properties translate between localized resource texts
' and stored numeric codes, and range-checked setters throw ArgumentOutOfRangeException with a
' localized message. Many settings come as a pair, a plain property and an _en twin of a different
' enum type, whose setters write the same value into both backing fields so either view reads back
' the same setting. Some properties also share one backing field, so setting one changes what
' another shows.
Imports System.ComponentModel

Namespace Protocol
Partial Public Class DALDARELReply

#Region " Basic Configs "
    ''' <summary>
    ''' Timeout für automatische Uebernahme (Min/Max/Clear/...) 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("1. Allgemeine Einstellungen"), _
    Browsable(True), _
    TypeConverter(GetType(TimeStringConverter_ohne_OFF))> _
    Public Property Menutmo_Time() As String
        Get
            ' Maps the stored code 1..18 to its localized duration text, e.g. valMenutmo_Time = 4
            ' returns Value_3min. Every other code, including 0, reads as the 30 s text, so a code
            ' 0 set through Menutmo_Time_MGRC shows as 30 s here while Menutmo_Time_MGRC itself
            ' shows OFF.
            Select Case valMenutmo_Time
                Case 1
                    Return My.Resources.Strings.Value_15s
                Case 2
                    Return My.Resources.Strings.Value_30s
                Case 3
                    Return My.Resources.Strings.Value_1min
                Case 4
                    Return My.Resources.Strings.Value_3min
                Case 5
                    Return My.Resources.Strings.Value_5min
                Case 6
                    Return My.Resources.Strings.Value_10min
                Case 7
                    Return My.Resources.Strings.Value_15min
                Case 8
                    Return My.Resources.Strings.Value_20min
                Case 9
                    Return My.Resources.Strings.Value_30min
                Case 10
                    Return My.Resources.Strings.Value_45min
                Case 11
                    Return My.Resources.Strings.Value_1h
                Case 12
                    Return My.Resources.Strings.Value_2h
                Case 13
                    Return My.Resources.Strings.Value_3h
                Case 14
                    Return My.Resources.Strings.Value_4h
                Case 15
                    Return My.Resources.Strings.Value_6h
                Case 16
                    Return My.Resources.Strings.Value_8h
                Case 17
                    Return My.Resources.Strings.Value_12h
                Case 18
                    Return My.Resources.Strings.Value_24h
                Case Else
                    Return My.Resources.Strings.Value_30s
            End Select
        End Get
        Set(ByVal Value As String)
            ' Keeps the raw input in strMenutmo_Time, then finds the code by comparing the text
            ' with each resource string; VB Select Case on strings needs an exact match under the
            ' file's compare option. Text that matches none, including the OFF text, which this
            ' list lacks, falls to code 2, the same 30 s code the getter uses as its fallback, so
            ' a bad input reads back as 30 s.
            strMenutmo_Time = Value
            Select Case strMenutmo_Time
                Case My.Resources.Strings.Value_15s
                    valMenutmo_Time = 1
                Case My.Resources.Strings.Value_30s
                    valMenutmo_Time = 2
                Case My.Resources.Strings.Value_1min
                    valMenutmo_Time = 3
                Case My.Resources.Strings.Value_3min
                    valMenutmo_Time = 4
                Case My.Resources.Strings.Value_5min
                    valMenutmo_Time = 5
                Case My.Resources.Strings.Value_10min
                    valMenutmo_Time = 6
                Case My.Resources.Strings.Value_15min
                    valMenutmo_Time = 7
                Case My.Resources.Strings.Value_20min
                    valMenutmo_Time = 8
                Case My.Resources.Strings.Value_30min
                    valMenutmo_Time = 9
                Case My.Resources.Strings.Value_45min
                    valMenutmo_Time = 10
                Case My.Resources.Strings.Value_1h
                    valMenutmo_Time = 11
                Case My.Resources.Strings.Value_2h
                    valMenutmo_Time = 12
                Case My.Resources.Strings.Value_3h
                    valMenutmo_Time = 13
                Case My.Resources.Strings.Value_4h
                    valMenutmo_Time = 14
                Case My.Resources.Strings.Value_6h
                    valMenutmo_Time = 15
                Case My.Resources.Strings.Value_8h
                    valMenutmo_Time = 16
                Case My.Resources.Strings.Value_12h
                    valMenutmo_Time = 17
                Case My.Resources.Strings.Value_24h
                    valMenutmo_Time = 18
                Case Else
                    valMenutmo_Time = 2
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Timeout für automatische Uebernahme (Min/Max/Clear/...) 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("1. Allgemeine Einstellungen"), _
    Browsable(True), _
    TypeConverter(GetType(TimeStringConverter))> _
    Public Property Menutmo_Time_MGRC() As String
        Get
            ' Reads the same valMenutmo_Time field as Menutmo_Time but adds code 0 as OFF. Codes
            ' outside 0..18 also read as OFF rather than 30 s, so the two properties can show
            ' different texts for one stored code.
            Select Case valMenutmo_Time
                Case 0
                    Return My.Resources.Strings.Value_OFF
                Case 1
                    Return My.Resources.Strings.Value_15s
                Case 2
                    Return My.Resources.Strings.Value_30s
                Case 3
                    Return My.Resources.Strings.Value_1min
                Case 4
                    Return My.Resources.Strings.Value_3min
                Case 5
                    Return My.Resources.Strings.Value_5min
                Case 6
                    Return My.Resources.Strings.Value_10min
                Case 7
                    Return My.Resources.Strings.Value_15min
                Case 8
                    Return My.Resources.Strings.Value_20min
                Case 9
                    Return My.Resources.Strings.Value_30min
                Case 10
                    Return My.Resources.Strings.Value_45min
                Case 11
                    Return My.Resources.Strings.Value_1h
                Case 12
                    Return My.Resources.Strings.Value_2h
                Case 13
                    Return My.Resources.Strings.Value_3h
                Case 14
                    Return My.Resources.Strings.Value_4h
                Case 15
                    Return My.Resources.Strings.Value_6h
                Case 16
                    Return My.Resources.Strings.Value_8h
                Case 17
                    Return My.Resources.Strings.Value_12h
                Case 18
                    Return My.Resources.Strings.Value_24h
                Case Else
                    Return My.Resources.Strings.Value_OFF
            End Select
        End Get
        Set(ByVal Value As String)
            ' Writes the same strMenutmo_Time and valMenutmo_Time fields as Menutmo_Time, so a
            ' value set here is what Menutmo_Time reads next. Unmatched text becomes code 0 (OFF)
            ' here, where Menutmo_Time's setter would store 2; e.g. an empty string stores 0
            ' through this property but 2 through the other.
            strMenutmo_Time = Value
            Select Case strMenutmo_Time
                Case My.Resources.Strings.Value_OFF
                    valMenutmo_Time = 0
                Case My.Resources.Strings.Value_15s
                    valMenutmo_Time = 1
                Case My.Resources.Strings.Value_30s
                    valMenutmo_Time = 2
                Case My.Resources.Strings.Value_1min
                    valMenutmo_Time = 3
                Case My.Resources.Strings.Value_3min
                    valMenutmo_Time = 4
                Case My.Resources.Strings.Value_5min
                    valMenutmo_Time = 5
                Case My.Resources.Strings.Value_10min
                    valMenutmo_Time = 6
                Case My.Resources.Strings.Value_15min
                    valMenutmo_Time = 7
                Case My.Resources.Strings.Value_20min
                    valMenutmo_Time = 8
                Case My.Resources.Strings.Value_30min
                    valMenutmo_Time = 9
                Case My.Resources.Strings.Value_45min
                    valMenutmo_Time = 10
                Case My.Resources.Strings.Value_1h
                    valMenutmo_Time = 11
                Case My.Resources.Strings.Value_2h
                    valMenutmo_Time = 12
                Case My.Resources.Strings.Value_3h
                    valMenutmo_Time = 13
                Case My.Resources.Strings.Value_4h
                    valMenutmo_Time = 14
                Case My.Resources.Strings.Value_6h
                    valMenutmo_Time = 15
                Case My.Resources.Strings.Value_8h
                    valMenutmo_Time = 16
                Case My.Resources.Strings.Value_12h
                    valMenutmo_Time = 17
                Case My.Resources.Strings.Value_24h
                    valMenutmo_Time = 18
                Case Else
                    valMenutmo_Time = 0
            End Select
        End Set
    End Property
#End Region

#Region " Remote Configs (TE, SH, IRS) "

    Private strRemote_IP As String
    ''' <summary>
    ''' Timeout [s]
    ''' TE, IRS, SHIA
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Remote_Timeout() As Short
        Get
            ' Returns the stored value unchanged; validation happens only in the setter.
            Return valRemote_Timeout
        End Get
        Set(ByVal Value As Short)
            ' The check rejects anything below 0 or above 99 before the field is touched, so a
            ' failed set leaves the previous timeout in place. 0 itself passes the check.
            If Value < 0 _
            Or Value > 99 _
            Then Throw New ArgumentOutOfRangeException("Remote_Timeout", Value, My.Resources.Strings.Str_Erlaubte_Werte & "1..99s")
            valRemote_Timeout = Value
        End Set
    End Property
    ''' <summary>
    ''' Adresse der Gegenstelle (TE, SH, IRS)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Remote_IP() As String
        Get
            Dim teile() As Byte
            teile = valRemote_IP.GetAddressBytes
            ' Assigning to the property's own name inside Get sets VB's implicit return value; the
            ' string is built up in it and returned when the Get ends, with no explicit Return.
            Remote_IP = ""
            ' The loop reads exactly bytes 0..3, so it expects the four-byte array of an IPv4
            ' address.
            For i As Short = 0 To 3
                If teile(i) < 10 Then Remote_IP &= "0"
                If teile(i) < 100 Then Remote_IP &= "0"
                Remote_IP &= teile(i).ToString
                If i <> 3 Then Remote_IP &= "."
            Next i
        End Get
        Set(ByVal Value As String)
            ' The input first passes through prepare_to_parse, and only its result reaches
            ' IPAddress.Parse; the original Value is kept for the error message.
            Dim parsed As String = prepare_to_parse(Value)
            ' Any exception from parsing is replaced by ArgumentOutOfRangeException carrying the
            ' localized property name and the caller's original text, and valRemote_IP keeps its
            ' previous address because the assignment never completes.
            Try
                valRemote_IP = Net.IPAddress.Parse(parsed)
            Catch ex As Exception
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Remote_IP, Value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Wird als Readback benötigt
    ''' Values 3..44
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Slow_DMX() As String
        Get
            ' Rebuilds the display text from the number on every read, so strSlow_Dmx always
            ' matches the number after a get, e.g. 25 becomes "25 Frames/s".
            strSlow_Dmx = valSlow_Dmx.ToString & " Frames/s"
            Return strSlow_Dmx
        End Get
        Set(ByVal Value As String)
            ' Saves the current value as text before changing anything, so a rejected input can be
            ' rolled back to exactly the previous state.
            Dim MerkOld As String
            MerkOld = valSlow_Dmx.ToString & " Frames/s"
            strSlow_Dmx = Value
            ' Val reads only the leading number and skips the unit, e.g. "30 Frames/s" gives 30;
            ' text with no leading digits gives 0, which then fails the range check.
            valSlow_Dmx = Val(strSlow_Dmx)
            ' Accepts 3..44 inclusive. For input "45" both fields are first restored from the
            ' saved text (Val("20 Frames/s") gives back 20 if 20 was stored) and only then is the
            ' exception thrown, so the object never keeps an out-of-range value.
            If valSlow_Dmx < 3 _
            Or valSlow_Dmx > 44 _
            Then
                strSlow_Dmx = MerkOld
                valSlow_Dmx = Val(MerkOld)
                Throw New ArgumentOutOfRangeException("Slow_DMX", Value, My.Resources.Strings.Str_Erlaubte_Werte & "3..44")
            End If
        End Set
    End Property

#End Region

#Region " MASTERGATE specific "

    <Description("Filter_config"), _
    Category("MasterGate"), _
    Browsable(True)> _
    Public Property Filter_config() As Filter_config
        Get
            ' Reading an unknown value turns it into _off and writes that back into the field, so
            ' the first read changes stored state rather than only reporting it.
            If valFilter_config = GaltaLio.Protocol.Filter_config.unknown Then valFilter_config = _
                GaltaLio.Protocol.Filter_config._off
            Return valFilter_config
        End Get
        Set(ByVal Value As Filter_config)
            ' Also copies the value into valFilter_config_en, so both Filter_config properties
            ' read back the same setting after either is set.
            valFilter_config = Value
            valFilter_config_en = valFilter_config
        End Set
    End Property
    <Description("Filter_config_en"), _
    Category("MasterGate"), _
    Browsable(True)> _
    Public Property Filter_config_en() As Filter_config_en
        Get
            ' Same read-time replacement as Filter_config: unknown becomes _off and is stored.
            If valFilter_config_en = GaltaLio.Protocol.Filter_config_en.unknown Then valFilter_config_en = _
                GaltaLio.Protocol.Filter_config_en._off
            Return valFilter_config_en
        End Get
        Set(ByVal Value As Filter_config_en)
            ' Writes both backing fields from the one value, mirroring the Filter_config setter.
            valFilter_config = Value
            valFilter_config_en = Value
        End Set
    End Property

    ''' <summary>
    ''' Carries no attributes and keeps a single field with no _en twin; without a Category
    ''' attribute the property grid files it under its default group, and with no Browsable
    ''' attribute it stays visible.
    ''' </summary>
    Public Property FilterEna_MG2() As FilterEna_MG2
        Get
            Return valFilterEna_MG2
        End Get
        Set(ByVal Value As FilterEna_MG2)
            valFilterEna_MG2 = Value
        End Set
    End Property


    ''' <summary>
    ''' MGRemoteProt, RCRemoteProt and both _en properties all share valRemoteProt and
    ''' valRemoteProt_en, and every one of their setters writes both fields. Setting the
    ''' RailController property therefore also changes what the MasterGate properties show, and the
    ''' other way round.
    ''' </summary>
    <Description("Remote Protocol"), _
    Category("MasterGate"), _
    Browsable(True)> _
    Public Property MGRemoteProt() As MG_Remote_Prot
        Get
            Return valRemoteProt
        End Get
        Set(ByVal Value As MG_Remote_Prot)
            valRemoteProt = Value
            valRemoteProt_en = valRemoteProt
        End Set
    End Property

    <Description("Remote Protocol"), _
    Category("RailController"), _
    Browsable(True)> _
    Public Property RCRemoteProt() As RC_Remote_Prot
        Get
            ' Returns the same valRemoteProt field as MGRemoteProt, only seen through the
            ' RC_Remote_Prot enum type.
            Return valRemoteProt
        End Get
        Set(ByVal Value As RC_Remote_Prot)
            valRemoteProt = Value
            valRemoteProt_en = valRemoteProt
        End Set
    End Property

    ''' <summary>
    ''' Setting through the _en view writes valRemoteProt first and copies it to valRemoteProt_en,
    ''' so the plain and _en properties stay equal.
    ''' </summary>
    <Description("Remote Protocol"), _
    Category("MasterGate"), _
    Browsable(True)> _
    Public Property MGRemoteProt_en() As MG_Remote_Prot_en
        Get
            Return valRemoteProt_en
        End Get
        Set(ByVal Value As MG_Remote_Prot_en)
            valRemoteProt = Value
            valRemoteProt_en = valRemoteProt
        End Set
    End Property

    <Description("Remote Protocol"), _
    Category("RailController"), _
    Browsable(True)> _
    Public Property RCRemoteProt_en() As RC_Remote_Prot_en
        Get
            ' Returns the shared valRemoteProt_en field, which every setter of the four
            ' remote-protocol properties keeps equal to valRemoteProt.
            Return valRemoteProt_en
        End Get
        Set(ByVal Value As RC_Remote_Prot_en)
            valRemoteProt = Value
            valRemoteProt_en = valRemoteProt
        End Set
    End Property

    ''' <summary>
    ''' Distech station address
    '''  Value may be set 0..126 (Dezimal)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property This_Station() As Short
        Get
            ' Returns the stored station number as set; only the setter validates.
            Return valThis_Station
        End Get
        Set(ByVal Value As Short)
            ' Valid station numbers are 0..126 inclusive; e.g. 127 throws and the previous value
            ' stays because the assignment below is skipped.
            If Value < 0 _
            Or Value > 126 _
            Then Throw New ArgumentOutOfRangeException("This_Station", Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..126")
            valThis_Station = Value
        End Set
    End Property

    ''' <summary>
    ''' Datareinjection configuration:
    ''' Supported by SHIA and MG2
    ''' In a SHIA the value takes effect immideately
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True), _
    TypeConverter(GetType(MultibufferStringConverter))> _
    Public Property DP_Buffer_Mode() As String
        Get
            ' Code 0 shows the one-universe text and code 1 the eight-universe text; any other
            ' stored code shows the error text.
            Select Case valDP_Buffer_Mode
                Case 0 : Return My.Resources.Strings.Value_1Universe
                Case 1 : Return My.Resources.Strings.Value_8Universes
                Case Else : Return My.Resources.Strings.Value_Error
            End Select
        End Get
        Set(ByVal Value As String)
            ' The raw text is kept in strDP_Buffer_Mode while the code is derived from it. Any
            ' unmatched text, including the error text the getter may show, stores 0, so writing
            ' that text back selects one universe.
            strDP_Buffer_Mode = Value
            Select Case strDP_Buffer_Mode
                Case My.Resources.Strings.Value_1Universe : valDP_Buffer_Mode = 0
                Case My.Resources.Strings.Value_8Universes : valDP_Buffer_Mode = 1
                Case Else : valDP_Buffer_Mode = 0 'KEIN WERT BEI ERROR
            End Select
        End Set
    End Property

#End Region

#Region " MERGE PLUS "

    ''' <summary>
    '''  MPRM Profil
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MPRMProfile() As MPRMProfile
        Get
            ' Plain pass-through: no range check, so any value of the MPRMProfile type is stored
            ' as given.
            Return valMPRMProfile
        End Get
        Set(ByVal Value As MPRMProfile)
            valMPRMProfile = Value
        End Set
    End Property

#End Region

#Region " MG1 "

    ''' <summary>
    '''  MG1 Profil
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MG1Profile() As MG1Profile
        Get
            ' Plain pass-through like the other profile properties; the field holds whatever was
            ' last set.
            Return valMg1Profile
        End Get
        Set(ByVal Value As MG1Profile)
            valMg1Profile = Value
        End Set
    End Property

#End Region

#Region " MG2 "

    ''' <summary>
    '''  MG2 Profil
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MG2Profile() As MG2Profile
        Get
            ' Stores and returns the MG2 profile with no validation.
            Return valMg2Profile
        End Get
        Set(ByVal Value As MG2Profile)
            valMg2Profile = Value
        End Set
    End Property

#End Region

#Region " SHIA "

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LED_Linear() As curve
        Get
            ' LED_Linear and LED_Linear_en form a pair over valLED_Linear and valLED_Linear_en;
            ' each setter writes its own field and then copies it to the twin.
            Return valLED_Linear
        End Get
        Set(ByVal Value As curve)
            ' The value is copied into valLED_Linear_en as well, so the curve_en view reads back
            ' the same setting.
            valLED_Linear = Value
            valLED_Linear_en = valLED_Linear
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LED_Linear_en() As curve_en
        Get
            Return valLED_Linear_en
        End Get
        Set(ByVal Value As curve_en)
            ' Writes the _en field first and copies it to valLED_Linear, the reverse order of
            ' LED_Linear's setter with the same end state.
            valLED_Linear_en = Value
            valLED_Linear = valLED_Linear_en
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LED_Sync() As anaus
        Get
            ' LED_Sync and LED_Sync_en keep valLED_Sync and valLED_Sync_en equal; either setter
            ' updates both.
            Return valLED_Sync
        End Get
        Set(ByVal Value As anaus)
            valLED_Sync = Value
            valLED_Sync_en = valLED_Sync
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LED_Sync_en() As onoff
        Get
            Return valLED_Sync_en
        End Get
        Set(ByVal Value As onoff)
            ' Writes the _en field first and then copies it across, so both fields end equal.
            valLED_Sync_en = Value
            valLED_Sync = valLED_Sync_en
        End Set
    End Property

    ''' <summary>
    ''' Lichtschranke
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LightAutoSwitch() As anaus
        Get
            ' Getter returns only valLightAutoSwitch; the setter keeps valLightAutoSwitch_en equal
            ' to it.
            Return valLightAutoSwitch
        End Get
        Set(ByVal Value As anaus)
            valLightAutoSwitch = Value
            valLightAutoSwitch_en = valLightAutoSwitch
        End Set
    End Property

    ''' <summary>
    ''' Lichtschranke (on/off)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property LightAutoSwitch_en() As onoff
        Get
            Return valLightAutoSwitch_en
        End Get
        Set(ByVal Value As onoff)
            ' Assigns the same incoming value directly to both fields; the result matches the
            ' LightAutoSwitch setter.
            valLightAutoSwitch = Value
            valLightAutoSwitch_en = Value
        End Set
    End Property

    ''' <summary>
    ''' MA Fernbedienung
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MA_RemoteCtl() As anaus
        Get
            Return valMA_RemoteCtl
        End Get
        Set(ByVal Value As anaus)
            ' Same twin pattern: setting here also updates valMA_RemoteCtl_en.
            valMA_RemoteCtl = Value
            valMA_RemoteCtl_en = valMA_RemoteCtl
        End Set
    End Property

    ''' <summary>
    ''' MA Fernbedienung (on/off)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MA_RemoteCtl_en() As onoff
        Get
            Return valMA_RemoteCtl_en
        End Get
        Set(ByVal Value As onoff)
            ' Writes the one value into both MA_RemoteCtl fields, so either property reads it
            ' back.
            valMA_RemoteCtl = Value
            valMA_RemoteCtl_en = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property SendACNDraft() As anaus
        Get
            Return valSendACNDraft
        End Get
        Set(ByVal Value As anaus)
            ' Keeps valSendACNDraft_en in step with the plain field.
            valSendACNDraft = Value
            valSendACNDraft_en = valSendACNDraft
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property SendACNDraft_en() As onoff
        Get
            Return valSendACNDraft_en
        End Get
        Set(ByVal Value As onoff)
            ' Sets both SendACNDraft fields from the one incoming value.
            valSendACNDraft = Value
            valSendACNDraft_en = Value
        End Set
    End Property

    ''' <summary>
    ''' Discovery Autoswitch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property DiscoveryAutoSwitch() As anaus
        Get
            Return valDiscoveryAutoSwitch
        End Get
        Set(ByVal Value As anaus)
            ' Copies the new value into valDiscoveryAutoSwitch_en too, keeping the pair equal.
            valDiscoveryAutoSwitch = Value
            valDiscoveryAutoSwitch_en = valDiscoveryAutoSwitch
        End Set
    End Property

    ''' <summary>
    ''' Discovery Autoswitch
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property DiscoveryAutoSwitch_en() As onoff
        Get
            Return valDiscoveryAutoSwitch_en
        End Get
        Set(ByVal Value As onoff)
            ' Both discovery fields receive the same value.
            valDiscoveryAutoSwitch = Value
            valDiscoveryAutoSwitch_en = Value
        End Set
    End Property

    ''' <summary>
    ''' ARTNET = Multicast
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property ArtNet_as_BC() As anaus
        Get
            Return valArtnet_as_BC
        End Get
        Set(ByVal Value As anaus)
            ' Keeps valArtnet_as_BC_en equal to valArtnet_as_BC after every set.
            valArtnet_as_BC = Value
            valArtnet_as_BC_en = valArtnet_as_BC
        End Set
    End Property

    ''' <summary>
    ''' ARTNET = Multicast
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property ArtNet_as_BC_en() As onoff
        Get
            Return valArtnet_as_BC_en
        End Get
        Set(ByVal Value As onoff)
            ' Both ArtNet fields receive the same value, matching the plain property's setter.
            valArtnet_as_BC = Value
            valArtnet_as_BC_en = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Patching() As anaus
        Get
            Return valPatching
        End Get
        Set(ByVal Value As anaus)
            ' Keeps valPatching_en equal to valPatching.
            valPatching = Value
            valPatching_en = valPatching
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Patching_en() As onoff
        Get
            Return valPatching_en
        End Get
        Set(ByVal Value As onoff)
            ' Both Patching fields receive the same value.
            valPatching = Value
            valPatching_en = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property MultiUniv() As onoff
        Get
            Return valMultiUniv
        End Get
        Set(ByVal Value As onoff)
            ' Single field with no _en twin, so nothing else changes when it is set.
            valMultiUniv = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Artnet_2nd_IP() As AdditionalLightProtIP
        Get
            Return valArtnet_2nd_IP
        End Get
        Set(ByVal Value As AdditionalLightProtIP)
            ' Stores the value as given; no twin field or validation.
            valArtnet_2nd_IP = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Artnet4() As onoff
        Get
            Return valArtnet4
        End Get
        Set(ByVal Value As onoff)
            ' Stores the value as given; no twin field or validation.
            valArtnet4 = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Scr_Events() As anaus
        Get
            Return valScr_Events
        End Get
        Set(ByVal Value As anaus)
            ' Keeps valScr_Events_en equal to valScr_Events.
            valScr_Events = Value
            valScr_Events_en = valScr_Events
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Scr_Events_en() As onoff
        Get
            Return valScr_Events_en
        End Get
        Set(ByVal Value As onoff)
            ' Writes the _en field first and copies it to valScr_Events, so both fields end equal.
            valScr_Events_en = Value
            valScr_Events = valScr_Events_en
        End Set
    End Property

#End Region

#Region " ZEEBO, SHIA "

    ''' <summary>
    ''' Die Umschaltung Halb-/Vollduplex und 10/100 Mbit kann auf AUTO-Negotiation oder
    ''' fest eingestellt werden
    ''' Hinweis: Halb-Duplex 10 Mbit ist erst mit FW 4.3 wieder wählbar 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property SetEtherMedia() As autoneg
        Get
            Return valSetEtherMedia
        End Get
        Set(ByVal Value As autoneg)
            ' The chosen media mode is also copied into valSetEtherMedia_en, so SetEtherMedia_en
            ' shows the same choice.
            valSetEtherMedia = Value
            valSetEtherMedia_en = valSetEtherMedia
        End Set
    End Property

    ''' <summary>
    ''' Die Umschaltung Halb-/Vollduplex und 10/100 Mbit kann auf AUTO-Negotiation oder
    ''' fest eingestellt werden
    ''' Hinweis: Halb-Duplex 10 Mbit ist erst mit FW 4.3 wieder wählbar 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property SetEtherMedia_en() As autoneg_en
        Get
            Return valSetEtherMedia_en
        End Get
        Set(ByVal Value As autoneg_en)
            ' Writes the _en field first and then the plain field from the same incoming value.
            valSetEtherMedia_en = Value
            valSetEtherMedia = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property FullDuplex() As fulldup
        Get
            Return valFullDuplex
        End Get
        Set(ByVal Value As fulldup)
            ' Stored independently of SetEtherMedia; nothing here ties the duplex choice to the
            ' media mode.
            valFullDuplex = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Net_Speed() As netspeed
        Get
            Return valNet_Speed
        End Get
        Set(ByVal Value As netspeed)
            ' Stored independently of SetEtherMedia and FullDuplex; no cross-check between them.
            valNet_Speed = Value
        End Set
    End Property
    ''' <summary>
    ''' DNS Service Discover on/off
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property DNS_SD_on() As onoff
        Get
            Return valDNS_SD_on
        End Get
        Set(ByVal Value As onoff)
            ' Plain pass-through of the on/off state.
            valDNS_SD_on = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property FTP() As onoff
        Get
            Return valFTP
        End Get
        Set(ByVal Value As onoff)
            ' Plain pass-through of the on/off state.
            valFTP = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property Telnet_on() As onoff
        Get
            Return valTelnet_on
        End Get
        Set(ByVal Value As onoff)
            ' Plain pass-through of the on/off state.
            valTelnet_on = Value
        End Set
    End Property
    ''' <summary>
    ''' Multicast DNS on/off
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property mDNS_on() As onoff
        Get
            Return valmDNS_on
        End Get
        Set(ByVal Value As onoff)
            ' Plain pass-through of the on/off state.
            valmDNS_on = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property UDP_ChkSOff() As UDP_ChecksumOff
        Get
            ' Reads only the send-side field; the setter writes the same value to both send and
            ' receive fields, so after a set through this property the two are equal.
            Return valSend_ChkSOff
        End Get
        Set(ByVal Value As UDP_ChecksumOff)
            ' One setting drives both directions: valSend_ChkSOff and valRecv_ChkSOff always
            ' receive the same value here.
            valSend_ChkSOff = Value
            valRecv_ChkSOff = Value
        End Set
    End Property

    ''' <summary>
    ''' No attributes, so the grid shows it under its default group; stores the value without a
    ''' twin.
    ''' </summary>
    Public Property FrontLED() As LED_Mute
        Get
            Return valFrontLED
        End Get
        Set(ByVal Value As LED_Mute)
            valFrontLED = Value
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property FanControl() As FanControl
        Get
            Return valFanControl
        End Get
        Set(ByVal Value As FanControl)
            ' Also copies the value into valFanControl_en so the twin field matches.
            valFanControl = Value
            valFanControl_en = valFanControl
        End Set
    End Property

    <Description(""), _
    Category("3. Geraetespezifische Einstellungen"), _
    Browsable(True)> _
    Public Property FanControlMGneu() As FanControlMGneu
        Get
            Return valFanControlMGneu
        End Get
        Set(ByVal Value As FanControlMGneu)
            ' Also copies the value into valFanControlMGneu_en so the twin field matches.
            valFanControlMGneu = Value
            valFanControlMGneu_en = valFanControlMGneu
        End Set
    End Property

#End Region

End Class
End Namespace
