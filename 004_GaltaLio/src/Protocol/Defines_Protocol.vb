' Defines the enumerations the protocol layer uses for device settings and status values: axis
' selections, DMX port roles, dimmer curves, types and configuration bits, error and message bits,
' fan and filter modes, LED mute, language, and log priorities, sources and targets. Many types
' come in pairs, a German-described type and an _en twin with English descriptions and the same
' numeric values, so a stored number maps to matching members in both. Each member's Description
' attribute holds its display text, and the types name EnumDescriptionConverter,
' EnumDescriptionConverter2 or EnumDescriptionConverter3 as their TypeConverter, some also
' EnumTypeEditor as their UITypeEditor. Every type here except ArtAddressCommand carries Flags,
' but only some use one bit per member; the others are plain codes where one value is stored at a
' time.
Imports GaltaLio.Protocol
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO

Namespace Protocol

#Region "Dimmer Protokoll"
    ''' <summary>
    ''' Every member except none is a single power of two from 1 to 16384, so several axes combine
    ''' with Or into one Integer. For example, PAN Or TILT gives 4 + 8 = 12, and none (0) means no
    ''' bit is set.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum Achsen_Config As Integer
        <Description("(none)")> _
        none = 0
        <Description("Teleskop V")> _
        telv = 1
        <Description("Teleskop H")> _
        telh = 2
        <Description("Buegel PAN")> _
        PAN = 4
        <Description("Buegel TILT")> _
        TILT = 8
        <Description("Focus")> _
        Focus = 16
        <Description("Torrotation")> _
        Torrotation = 32
        <Description("Tor 1")> _
        Tor1 = 64
        <Description("Tor 2")> _
        Tor2 = 128
        <Description("Tor 3")> _
        Tor3 = 256
        <Description("Tor 4")> _
        Tor4 = 512
        <Description("Dimmer")> _
        dimmer = 1024
        <Description("Farbwechsler Color")> _
        color = 2048
        <Description("Farbwechsler Speed")> _
        Speed = 4096
        <Description("Farbwechsler Fan")> _
        Fan = 8192
        <Description("Wendelumschaltung")> _
        Wendel = 16384
    End Enum

    ''' <summary>
    ''' Has the same names and values as Achsen_Config, with English descriptions, so a stored
    ''' Integer casts between the two types without changing which bits are set.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum Achsen_Config_en As Integer
        <Description("(none)")> _
        none = 0
        <Description("Telescope V")> _
        telv = 1
        <Description("Telescope H")> _
        telh = 2
        <Description("Yoke PAN")> _
        PAN = 4
        <Description("Yoke TILT")> _
        TILT = 8
        <Description("Focus")> _
        Focus = 16
        <Description("Barndoor Rotation")> _
        Torrotation = 32
        <Description("Barndoor 1")> _
        Tor1 = 64
        <Description("Barndoor 2")> _
        Tor2 = 128
        <Description("Barndoor 3")> _
        Tor3 = 256
        <Description("Barndoor 4")> _
        Tor4 = 512
        <Description("Dimmer")> _
        dimmer = 1024
        <Description("Scroller color")> _
        color = 2048
        <Description("Scroller speed")> _
        Speed = 4096
        <Description("Scroller fan")> _
        Fan = 8192
        <Description("Dual filament bulb switching")> _
        Wendel = 16384
    End Enum

    ''' <summary>
    ''' _2 and _10 are separate bits (1 and 2), so a value of 3 selects both, and 0 (_n) selects
    ''' neither.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum AdditionalLightProtIP As Integer
        <Description("keine")> _
        _n = 0
        <Description("2.")> _
        _2 = 1
        <Description("10.")> _
        _10 = 2
    End Enum

    ''' <summary>
    ''' Has no Flags or Description attributes and is Friend, so it only serves as a command code
    ''' inside this assembly. The groups start at 16, 80 and 144, and the last two bits pick an
    ''' index 0 to 3 within a group. For example, AcMergeLtp2 = 16 + 2 = 18 and AcClearOp3 = 144 + 3
    ''' = 147.
    ''' </summary>
    Friend Enum ArtAddressCommand As Integer
        AcNone = 0
        AcCancelMerge = 1
        AcLedNormal = 2
        AcLedMute = 3
        AcLedLocate = 4
        AcResetRxFlags = 5
        AcMergeLtp0 = 16
        AcMergeLtp1 = 17
        AcMergeLtp2 = 18
        AcMergeLtp3 = 19
        AcMergeHtp0 = 80
        AcMergeHtp1 = 81
        AcMergeHtp2 = 82
        AcMergeHtp3 = 83
        AcClearOp0 = 144
        AcClearOp1 = 145
        AcClearOp2 = 146
        AcClearOp3 = 147
    End Enum

    ''' <summary>
    ''' The values are sequential codes, not single bits, so store only one at a time. An Or of two
    ''' codes gives a different code, for example w_19200 Or w_93750 = 1 Or 2 = 3, which is
    ''' w_187500. No member has the value 10, so a stored byte of 10 matches no named rate.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Baud_rate As Byte
        <Description("9600 bps")> _
        w_9600 = 0
        <Description("19200 bps")> _
        w_19200 = 1
        <Description("93.75 kbps")> _
        w_93750 = 2
        <Description("187.5 kbps")> _
        w_187500 = 3
        <Description("500 kbps")> _
        w_500k = 4
        <Description("750 kbps")> _
        w_750k = 5
        <Description("1.5 Mbps")> _
        w_1500k = 6
        <Description("3 Mbps")> _
        w_3M = 7
        <Description("6 Mbps")> _
        w_6M = 8
        <Description("12 Mbps")> _
        w_12M = 9
        <Description("45.45 kbps")> _
        w_45450 = 11
    End Enum

    ''' <summary>
    ''' Codes 0 to 3 are mutually exclusive modes rather than bits.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Controlmode_PSU As Byte
        <Description("off")> _
        aus = 0
        <Description("on")> _
        an = 1
        <Description("Sense")> _
        Sense = 2
        <Description("DMX")> _
        DMX = 3
    End Enum

    ''' <summary>
    ''' Matches Controlmode_PSU value for value; only the name of 0 differs (Off instead of aus), so
    ''' a cast between the two types maps aus to Off.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Controlmode_PSU_en As Byte
        <Description("off")> _
        Off = 0
        <Description("on")> _
        an = 1
        <Description("Sense")> _
        Sense = 2
        <Description("DMX")> _
        DMX = 3
    End Enum

    ''' <summary>
    ''' Only the values 0, 1, 5 and 6 are named. The two OUT roles (5 and 6) both include the bit
    ''' value 4, which physIN (1) lacks, so a stored byte of 2, 3 or 4 matches no named role.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DMX_Config As Byte
        <Description("nicht verfuegbar")> _
        not_available = 0
        <Description("Physikalischer IN")> _
        physIN = 1
        <Description("Physikalischer OUT")> _
        physOUT = 5
        <Description("Virtueller OUT")> _
        virtOUT = 6
    End Enum

    ''' <summary>
    ''' The only pair of true single-bit flags among the DMX settings; 3 enables both options and 0
    ''' enables neither. Its converter is EnumDescriptionConverter2, not the
    ''' EnumDescriptionConverter used by the DMX_Config types.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter2)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DMX_Config2 As Integer
        <Description("sACN Transmit Discover Protocol")> _
        _p00 = 1
        <Description("sACN Receive Sync")> _
        _p01 = 2
    End Enum

    ''' <summary>
    ''' Holds the same values and German descriptions as DMX_Config as a separate type, so code that
    ''' handles one does not accept the other without a cast.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DMX_ConfigMG1 As Byte
        <Description("nicht verfuegbar")> _
        not_available = 0
        <Description("Physikalischer IN")> _
        physIN = 1
        <Description("Physikalischer OUT")> _
        physOUT = 5
        <Description("Virtueller OUT")> _
        virtOUT = 6
    End Enum

    ''' <summary>
    ''' Matches DMX_ConfigMG1 value for value, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DMX_ConfigMG1_en As Byte
        <Description("not available")> _
        not_available = 0
        <Description("physical IN")> _
        physIN = 1
        <Description("physical OUT")> _
        physOUT = 5
        <Description("virtual OUT")> _
        virtOUT = 6
    End Enum

    ''' <summary>
    ''' Matches DMX_Config value for value, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DMX_Config_en As Byte
        <Description("not available")> _
        not_available = 0
        <Description("physical IN")> _
        physIN = 1
        <Description("physical OUT")> _
        physOUT = 5
        <Description("virtual OUT")> _
        virtOUT = 6
    End Enum

    ''' <summary>
    ''' Codes 0 to 3 each select one screen; they are not meant to be combined.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DefScreen As Byte
        <Description("Scroll Infos")> _
        Scroll_Infos = 0
        <Description("Big addr")> _
        Big_addr = 1
        <Description("User text")> _
        user_text = 2
        <Description("Fix screen")> _
        fix_screen = 3
    End Enum

    ''' <summary>
    ''' The values 0 and 1 are exclusive choices, so Dimmer is also what a zero-initialised field
    ''' holds.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimChanTyp As Integer
        <Description("Dimmer")> _
        Dimmer = 0
        <Description("Relay")> _
        Relay = 1
    End Enum

    ''' <summary>
    ''' Each option is its own bit from 1 to 32, so several combine into one byte. For example,
    ''' Baseload plus 16-Bit mode is 1 + 16 = 17.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimConfigBits As Byte
        <Description("Baseload")> _
        Bit_0 = 1
        <Description("Bypass")> _
        Bit_1 = 2
        <Description("Priority")> _
        Bit_2 = 4
        <Description("NonDim Relay manual on")> _
        Bit_3 = 8
        <Description("16-Bit mode")> _
        Bit_4 = 16
        <Description("Backup Level")> _
        Bit_5 = 32
    End Enum

    ''' <summary>
    ''' Keeps the same bit positions as DimConfigBits but has no members for 8 and 32. The member
    ''' names follow the bit position, so Bit_4 is still 16 and a value moves between the two types
    ''' unchanged. A stored byte with bit 8 or 32 set has no named member here.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimConfigBitsWM As Byte
        <Description("Baseload")> _
        Bit_0 = 1
        <Description("Bypass")> _
        Bit_1 = 2
        <Description("Priority")> _
        Bit_2 = 4
        <Description("16-Bit mode")> _
        Bit_4 = 16
    End Enum

    ''' <summary>
    ''' The eight error bits fill the whole byte, so any byte value from 0 to 255 is a valid
    ''' combination. For example, 4 + 64 = 68 means overtemperature together with overload, and 0
    ''' (Bit_keine) means no error bit is set.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimErrors As Byte
        <Description("keine")> _
        Bit_keine = 0
        <Description("Basemodul Fehler")> _
        Bit_0 = 1
        <Description("Cube Fehler")> _
        Bit_1 = 2
        <Description("Uebertemperatur")> _
        Bit_2 = 4
        <Description("Input-Power Fehler")> _
        Bit_3 = 8
        <Description("Output-Power Fehler")> _
        Bit_4 = 16
        <Description("Ueberspannung")> _
        Bit_5 = 32
        <Description("Ueberlast")> _
        Bit_6 = 64
        <Description("Kurzschluss")> _
        Bit_7 = 128
    End Enum

    ''' <summary>
    ''' Matches DimErrors bit for bit, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimErrors_en As Byte
        <Description("none")> _
        Bit_keine = 0
        <Description("Baseboard fail")> _
        Bit_0 = 1
        <Description("Cube fail")> _
        Bit_1 = 2
        <Description("Overtemp")> _
        Bit_2 = 4
        <Description("Power in fail")> _
        Bit_3 = 8
        <Description("Power Out fail")> _
        Bit_4 = 16
        <Description("Over voltage")> _
        Bit_5 = 32
        <Description("Overload")> _
        Bit_6 = 64
        <Description("Short")> _
        Bit_7 = 128
    End Enum

    ''' <summary>
    ''' The underlying type is UInteger, but only the low eight bits, 1 to 128, have members. A
    ''' value such as 2 Or 64 = 66 reports "on" together with "Baseload on".
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimMessageBits As UInteger
        <Description("keine")> _
        Bit_keine = 0UI
        <Description("Dimmer aus")> _
        Bit_0 = 1UI
        <Description("Dimmer an")> _
        Bit_1 = 2UI
        <Description("Backup Level")> _
        Bit_2 = 4UI
        <Description("Manuell ein")> _
        Bit_3 = 8UI
        <Description("MinLevel erreicht")> _
        Bit_4 = 16UI
        <Description("MaxLevel erreicht")> _
        Bit_5 = 32UI
        <Description("Baseload an")> _
        Bit_6 = 64UI
        <Description("Bypass an")> _
        Bit_7 = 128UI
    End Enum

    ''' <summary>
    ''' Matches DimMessageBits bit for bit, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum DimMessageBits_en As UInteger
        <Description("none")> _
        Bit_keine = 0UI
        <Description("Dimmer off")> _
        Bit_0 = 1UI
        <Description("Dimmer on")> _
        Bit_1 = 2UI
        <Description("Backup Level")> _
        Bit_2 = 4UI
        <Description("Manual on")> _
        Bit_3 = 8UI
        <Description("MinLevel reached")> _
        Bit_4 = 16UI
        <Description("MaxLevel reached")> _
        Bit_5 = 32UI
        <Description("Baseload on")> _
        Bit_6 = 64UI
        <Description("Bypass on")> _
        Bit_7 = 128UI
    End Enum

    ''' <summary>
    ''' Codes 0 to 13 each select a single curve. Only one is stored at a time, and values above 13
    ''' have no named member.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerCurve As Byte
        <Description("Linear")> _
        _a0 = 0
        <Description("Logarithmisch")> _
        _a1 = 1
        <Description("Invers quadratisch")> _
        _a2 = 2
        <Description("TV/BBC")> _
        _a3 = 3
        <Description("VIP90")> _
        _a4 = 4
        <Description("Fluoreszenz")> _
        _a5 = 5
        <Description("S-Law")> _
        _a6 = 6
        <Description("110V")> _
        _a7 = 7
        <Description("Flash")> _
        _a8 = 8
        <Description("NonDim")> _
        _a9 = 9
        <Description("Special 1")> _
        _a10 = 10
        <Description("Special 2")> _
        _a11 = 11
        <Description("Kolberg")> _
        _a12 = 12
        <Description("Analog")> _
        _a13 = 13
    End Enum

    ''' <summary>
    ''' Matches DimmerCurve code for code, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerCurve_en As Byte
        <Description("Linear")> _
        _a0 = 0
        <Description("Logarithmic")> _
        _a1 = 1
        <Description("Inverted square")> _
        _a2 = 2
        <Description("TV/BBC")> _
        _a3 = 3
        <Description("VIP90")> _
        _a4 = 4
        <Description("fluorescence")> _
        _a5 = 5
        <Description("S-Law")> _
        _a6 = 6
        <Description("110V")> _
        _a7 = 7
        <Description("Flash")> _
        _a8 = 8
        <Description("NonDim")> _
        _a9 = 9
        <Description("Special 1")> _
        _a10 = 10
        <Description("Special 2")> _
        _a11 = 11
        <Description("Kolberg")> _
        _a12 = 12
        <Description("Analog")> _
        _a13 = 13
    End Enum

    ''' <summary>
    ''' No member has the value 2, so 3 is the only other named code. It has bits 1 and 2 both set,
    ''' so it also contains _a1's bit.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerMode As Byte
        <Description("Dim")> _
        _a0 = 0
        <Description("NonDim")> _
        _a1 = 1
        <Description("Dim (WM)")> _
        _0_0_0_0_0_0_1_1 = 3
    End Enum

    ''' <summary>
    ''' The values are bit masks, not sequential indexes. For example, 65 = 64 + 1, 195 = 128 + 64 +
    ''' 2 + 1 and 511 = 256 + 128 + 64 + 63. Member names skip _a8 and do not follow the values, so
    ''' look up a member by its value.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerType_alt As Integer
        <Description("1 x 2.5kW")> _
        _a0 = 0
        <Description("1 x 3kW")> _
        _a1 = 1
        <Description("1 x 5kW")> _
        _a2 = 65
        <Description("2 x 3kW")> _
        _a3 = 3
        <Description("2 x 3kW + 1 x 5kW")> _
        _a4 = 67
        <Description("2 x 5kW")> _
        _a5 = 195
        <Description("4 x 3kW")> _
        _a6 = 15
        <Description("4 x 3kW + 2 x 5kW")> _
        _a7 = 207
        <Description("6 x 3kW")> _
        _a9 = 63
        <Description("6 x 3kW + 3 x 5kW")> _
        _a10 = 511
    End Enum

    ''' <summary>
    ''' Shares 0, 1, 3, 15, 63, 65 and 195 with DimmerType_alt, so those stored values name
    ''' corresponding members in both types. Its larger masks are built the same way, for example
    ''' 4095 = 2^12 - 1, 4159 = 4095 + 64, 8191 = 2^13 - 1, 8255 = 8191 + 64 and 12287 = 8191 +
    ''' 4096.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerType_neu As Integer
        <Description("1 x 2.5kW")> _
        _a0 = 0
        <Description("1 x 3/5kW")> _
        _a1 = 1
        <Description("1 x 5kW Rel.")> _
        _a2 = 65
        <Description("2 x 3/5kW")> _
        _a3 = 3
        <Description("2 x 5kW Rel.")> _
        _a5 = 195
        <Description("4 x 3/5kW")> _
        _a6 = 15
        <Description("4 x 5kW Rel.")> _
        _a8 = 975
        <Description("6 x 3/5kW")> _
        _a9 = 63
        <Description("6 x 5kW Rel.")> _
        _a11 = 4095
        <Description("WM 6x")> _
        _a12 = 4159
        <Description("WM 12x")> _
        _a13 = 8191
        <Description("WM 18x")> _
        _a14 = 8255
        <Description("WM 24x")> _
        _a15 = 12287
    End Enum

    ''' <summary>
    ''' Holds only the three smallest masks, 0, 1 and 65, which have the same values in
    ''' DimmerType_alt.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum DimmerType_shuttle As Integer
        <Description("1 x 2.5kW")> _
        _a0 = 0
        <Description("1 x 3kW")> _
        _a1 = 1
        <Description("1 x 5kW")> _
        _a2 = 65
    End Enum

    ''' <summary>
    ''' auto is 1 (2 and 3 are read as auto) and the fixed speeds use 4 to 7.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControl As Byte
        ''' <summary>
        ''' Members marked Browsable(False) are hidden from browsable listings but still give a
        ''' named member for a stored 2 or 3.
        ''' </summary>
        <Description("off")> _
        Off = 0
        <Description("auto")> _
        Auto1 = 1
        <Browsable(False)> _
        Auto2 = 2
        <Browsable(False)> _
        Auto3 = 3
        <Description("langsam")> _
        Slow = 4
        <Description("mittel")> _
        Medium1 = 5
        <Description("schneller")> _
        Medium2 = 6
        <Description("voll")> _
        Full = 7
    End Enum

    ''' <summary>
    ''' Codes 0 to 5 rise from off to full. They are levels, not bits, so only one is stored at a
    ''' time.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControlMGneu As Byte
        <Description("off")> _
        Off = 0
        <Description("sehr leise")> _
        silent = 1
        <Description("leise")> _
        lownoise = 2
        <Description("normal")> _
        normal = 3
        <Description("schneller")> _
        cool = 4
        <Description("voll")> _
        Full = 5
    End Enum

    ''' <summary>
    ''' Matches FanControlMGneu code for code, with English descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControlMGneu_en As Byte
        <Description("off")> _
        Off = 0
        <Description("silent")> _
        silent = 1
        <Description("low noise")> _
        lownoise = 2
        <Description("normal")> _
        normal = 3
        <Description("cool")> _
        cool = 4
        <Description("full")> _
        Full = 5
    End Enum

    ''' <summary>
    ''' Here the codes are not in speed order. Slow is 1 and auto is 2, and Medium2 is 5 while the
    ''' hidden High2 and High3 take 4 and 6. Map by value, not by position.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControl_RM As Byte
        <Description("off")> _
        Off = 0
        <Description("langsam")> _
        Slow = 1
        <Description("auto")> _
        Auto1 = 2
        <Description("mittel")> _
        Medium1 = 3
        <Description("schneller")> _
        Medium2 = 5
        <Browsable(False)> _
        High2 = 4
        <Browsable(False)> _
        High3 = 6
        <Description("voll")> _
        Full = 7
    End Enum

    ''' <summary>
    ''' Declares Slow and Auto1 in the opposite order to FanControl_RM, but every member has the
    ''' same value, so a byte converts between the two types unchanged.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControl_RM_en As Byte
        <Description("off")> _
        Off = 0
        <Description("auto")> _
        Auto1 = 2
        <Description("slow")> _
        Slow = 1
        <Description("medium")> _
        Medium1 = 3
        <Description("faster")> _
        Medium2 = 5
        <Browsable(False)> _
        High2 = 4
        <Browsable(False)> _
        High3 = 6
        <Description("full")> _
        Full = 7
    End Enum

    ''' <summary>
    ''' Codes 1 to 3 run only the first fan, and codes 4 to 7 run fans 1 and 2 together. The values
    ''' are levels and are not combined bit by bit.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControl_WM As Byte
        <Description("off")> _
        Off = 0
        <Description("1 silent")> _
        _1_silent = 1
        <Description("1 normal")> _
        _1_normal = 2
        <Description("1 cool")> _
        _1_cool = 3
        <Description("1+2 silent")> _
        _12_silent = 4
        <Description("1+2 normal")> _
        _12_normal = 5
        <Description("1+2 cool")> _
        _12_cool = 6
        <Description("1+2 full")> _
        _12_full = 7
    End Enum

    ''' <summary>
    ''' Matches FanControl code for code, including the hidden Auto2 and Auto3, with English
    ''' descriptions.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum FanControl_en As Byte
        <Description("off")> _
        Off = 0
        <Description("auto")> _
        Auto1 = 1
        <Browsable(False)> _
        Auto2 = 2
        <Browsable(False)> _
        Auto3 = 3
        <Description("slow")> _
        Slow = 4
        <Description("medium")> _
        Medium1 = 5
        <Description("faster")> _
        Medium2 = 6
        <Description("full")> _
        Full = 7
    End Enum

    ''' <summary>
    ''' Each port has one bit, p1 = 1 through p8 = 128, so all eight fit in the low byte of the
    ''' Integer. For example, ports 1 and 3 together give 1 + 4 = 5, and off (0) means no port bit
    ''' is set.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum FilterEna_MG2 As Integer
        <Description("off")> _
        off = 0
        <Description("Port 1")> _
        p1 = 1
        <Description("Port 2")> _
        p2 = 2
        <Description("Port 3")> _
        p3 = 4
        <Description("Port 4")> _
        p4 = 8
        <Description("Port 5")> _
        p5 = 16
        <Description("Port 6")> _
        p6 = 32
        <Description("Port 7")> _
        p7 = 64
        <Description("Port 8")> _
        p8 = 128
    End Enum

    ''' <summary>
    ''' Off is 3, not 0. Zero is "An (invers)", so a field that was never assigned reads as
    ''' inverted-on. Both "ignorieren" members (6 and 4) include the bit value 4. The hidden unknown
    ''' (&amp;HFF) is outside all named codes and hidden from browsable listings.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Filter_config As Byte
        <Description("Aus")> _
        _off = 3
        <Description("An")> _
        an = 2
        <Description("An (invers)")> _
        aninvers = 0
        <Description("An (ignorieren)")> _
        onignore = 6
        <Description("An (invers/ignorieren)")> _
        ArtNet = 4
        <Browsable(False)> _
        unknown = &HFF
    End Enum

    ''' <summary>
    ''' Matches Filter_config code for code, with English descriptions, including the hidden unknown
    ''' value &amp;HFF.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Filter_config_en As Byte
        <Description("off")> _
        _off = 3
        <Description("on")> _
        an = 2
        <Description("on (invers)")> _
        aninvers = 0
        <Description("on (ignore)")> _
        onignore = 6
        <Description("on (invers/ignore)")> _
        ArtNet = 4
        <Browsable(False)> _
        unknown = &HFF
    End Enum

    ''' <summary>
    ''' The values are inverted: mute on is 0 and mute off is 1. A zero-initialised field therefore
    ''' reads as mute on.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum LED_Mute As Integer
        <Description("off")> _
        LED_MuteOff = 1
        <Description("on")> _
        LED_MuteOn = 0
    End Enum

    ''' <summary>
    ''' The values start at 1, so the default 0 matches neither language.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Lang_enum As Integer
        <Description("deutsch")> _
        deutsch = 1
        <Description("english")> _
        english = 2
    End Enum

    ''' <summary>
    ''' A smaller value means higher priority, running from EMERGENCY (0) to DEBUG (7). A filter
    ''' that keeps messages at or above a priority must compare with less-than-or-equal.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum LogPriority As Integer
        <Description("EMERGENCY (highest)")> _
        _EMERGENCY = 0
        <Description("ALERT")> _
        _ALERT = 1
        <Description("CRITICAL")> _
        _CRITICAL = 2
        <Description("ERROR")> _
        _ERROR = 3
        <Description("WARNING")> _
        WARNING = 4
        <Description("NOTICE")> _
        _NOTICE = 5
        <Description("INFO")> _
        _INFO = 6
        <Description("DEBUG (lowest)")> _
        _DEBUG = 7
    End Enum

    ' Class which generates the converter object.
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter2)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum LogSources As Long
        ' The description is used to convert between name and description
        <Description("Kernel/Hardware")> _
        _p00 = 2 ^ 0
        ''' <summary>
        ''' Each source is one bit, 2 ^ n for n from 0 to 31. _p31 is 2 ^ 31 = 2147483648, which is
        ''' outside the Integer range but fits the Long base type. All 32 sources together give 2 ^
        ''' 32 - 1 = 4294967295.
        ''' </summary>
        <Description("DMX")> _
        _p01 = 2 ^ 1
        <Description("User / Auth")> _
        _p02 = 2 ^ 2
        <Description("Network")> _
        _p03 = 2 ^ 3
        <Description("Control (Dimmer, Telescope,...)")> _
        _p04 = 2 ^ 4
        <Description("File / Mass Memory")> _
        _p05 = 2 ^ 5
        <Description("Daemon (Telnet, TFTP)")> _
        _p06 = 2 ^ 6
        <Description("Reserved")> _
        _p07 = 2 ^ 7
        <Description("RDM Controller")> _
        _p08 = 2 ^ 8
        <Description("RDM Responder")> _
        _p09 = 2 ^ 9
        <Description("RDM ArtNet")> _
        _p10 = 2 ^ 10
        <Description("RDM Net")> _
        _p11 = 2 ^ 11
        <Description("Profibus MAster")> _
        _p12 = 2 ^ 12
        <Description("Profibus REQ")> _
        _p13 = 2 ^ 13
        <Description("Profibus CON")> _
        _p14 = 2 ^ 14
        <Description("Profibus IND")> _
        _p15 = 2 ^ 15
        <Description("Light network")> _
        _p16 = 2 ^ 16
        <Description("Control network")> _
        _p17 = 2 ^ 17
        <Description("mDNS")> _
        _p18 = 2 ^ 18
        <Description("SLP")> _
        _p19 = 2 ^ 19
        <Description("Syslog")> _
        _p20 = 2 ^ 20
        <Description("ARP")> _
        _p21 = 2 ^ 21
        <Description("ASIX Hardware")> _
        _p22 = 2 ^ 22
        <Description("DHCP")> _
        _p23 = 2 ^ 23
        <Description("Ethernet Lowlevel")> _
        _p24 = 2 ^ 24
        <Description("ICMP")> _
        _p25 = 2 ^ 25
        <Description("IGMP")> _
        _p26 = 2 ^ 26
        <Description("IP")> _
        _p27 = 2 ^ 27
        <Description("PKT")> _
        _p28 = 2 ^ 28
        <Description("TCP")> _
        _p29 = 2 ^ 29
        <Description("Timers")> _
        _p30 = 2 ^ 30
        <Description("UDP")> _
        _p31 = 2 ^ 31
    End Enum

    ''' <summary>
    ''' The five targets are bits 1, 2, 4, 8 and 16, so enabling all of them gives 31, and Syslog
    ''' plus File gives 4 + 16 = 20. The converter named here is EnumDescriptionConverter3, not the
    ''' one used by LogSources.
    ''' </summary>
    <Flags(), TypeConverter(GetType(EnumDescriptionConverter3)), Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum LogTargets As Integer
        ' The description is used to convert between name and description
        <Description("Telnet")> _
        _Telnet = 2 ^ 0
        ''' <summary>
        ''' The value 2 ^ 1 = 2, so ArtDiag combines with Telnet (1) to give 3.
        ''' </summary>
        <Description("ArtDiag")> _
        _ArtDiag = 2 ^ 1
        <Description("Syslog")> _
        _Syslog = 2 ^ 2
        <Description("Serial")> _
        _Serial = 2 ^ 3
        ''' <summary>
        ''' File is the highest target bit, 2 ^ 4 = 16, so any valid combination of targets stays
        ''' within 0 to 31.
        ''' </summary>
        <Description("File")> _
        _File = 2 ^ 4
    End Enum

#End Region 'Dimmer Proto

End Namespace
