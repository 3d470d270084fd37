' Declares status and setting enums, each tagged with Description texts and the
' EnumDescriptionConverter type converter. Two encodings appear. PSU_State and Patch_Flags give
' each member its own bit, so one number can hold several members at once. PB_State and both
' PSU_MaxStrom enums number their members 0, 1, 2 in order, so a value names exactly one member.
' In the maximum-current enums, that number is the displayed setting times ten.
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Protocol

#Region " PSU and PB enums "

    ''' <summary>
    ''' Bits 0 to 15 form a status word, and any of them may be set together. For example, &amp;H900
    ''' reads as PSU_EIN (bit 8, 256) Or Ueberlast (bit 11, 2048). As the texts state, bits 0-4
    ''' report voltage thresholds, bits 5-6 current, bits 9-11 load level and bits 12-15 faults.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    <Editor(GetType(EnumTypeEditor), GetType(UITypeEditor))>
    Public Enum PSU_State
        <Description("(none)")> none = 0
        <Description("Primaere 24V < 2V")> Pri_kl_2V = 2 ^ 0 'Bit 0
        <Description("Primaere 24V < 20V")> Pri_kl_20V = 2 ^ 1 'Bit 1
        <Description("Primaere 24V > 26V")> Pri_gr_26V = 2 ^ 2 'Bit 2
        <Description("Sekundaere 24V < 18V")> Sek_kl_18V = 2 ^ 3 'Bit 3
        <Description("Sekundaere 24V > 26V")> Sek_gr_26V = 2 ^ 4 'Bit 4
        <Description("Strom < 0,1A")> Strom_kl_0_1A = 2 ^ 5 'Bit 5
        <Description("Strom > Maximalstrom")> Strom_Max = 2 ^ 6 'Bit 6
        <Description("Diagnosebit vom Switch")> Switch = 2 ^ 7 'Bit 7
        <Description("PSU EIN")> PSU_EIN = 2 ^ 8 'Bit 8
        <Description("Keine Last")> Keine_Last = 2 ^ 9 'Bit 9
        <Description("Normale Last")> Normale_Last = 2 ^ 10 'Bit 10
        <Description("ueberlast")> Ueberlast = 2 ^ 11 'Bit 11
        <Description("Primaerspannung fehlt")> Primaerspannung_fehlt = 2 ^ 12 'Bit 12
        ''' <summary>
        ''' The label is joined from two constant strings at compile time, which an attribute
        ''' argument allows because the result is still a constant; the converter sees one text.
        ''' </summary>
        <Description("Kurzschluss oder " & "Temperaturfehler")> Temperaturfehler = 2 ^ 13 'Bit 13
        <Description("Kurzschluss gegen Vcc")> Kurzschluss_Vcc = 2 ^ 14 'Bit 14
        ''' <summary>
        ''' Bit 15 is the highest status bit (2 ^ 15 = 32768), so every defined status fits in 16
        ''' bits, though the enum itself is Integer.
        ''' </summary>
        <Description("Spannungsbereichsfehler")> Spannungsbereichsfehler = 2 ^ 15 'Bit 15
    End Enum

    ''' <summary>
    ''' Members take the implicit values 0 to 8, so a value names one state rather than a set of
    ''' bits. 0 is Bus_Error, which is also what an unset field holds. Data_Exchange_AUe is its own
    ''' value 8, not Data_Exchange (7) combined with another bit.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum PB_State As Byte
        <Description("Bus Error")> Bus_Error
        <Description("Init Error")> Init_Error
        <Description("Param Error")> Param_Error
        <Description("Config Error")> Config_Error
        <Description("Init SPC3")> Init_SPC3
        <Description("Unknown Error")> Unknown_Error
        <Description("Baudrate found")> Baudrate_found
        <Description("Data Exchange")> Data_Exchange
        <Description("Data Exchange + WD")> Data_Exchange_AUe
    End Enum

#End Region

#Region " PSU-Max Strom "

    ''' <summary>
    ''' A member's number is its text times ten: a_37 is 37 and reads 3.7. The range is therefore 0
    ''' to 50 in steps of 0.1, and a value above 50 matches no member.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum PSU_MaxStrom
        <Description("0.0")> a_00
        <Description("0.1")> a_01
        <Description("0.2")> a_02
        <Description("0.3")> a_03
        <Description("0.4")> a_04
        <Description("0.5")> a_05
        <Description("0.6")> a_06
        <Description("0.7")> a_07
        <Description("0.8")> a_08
        <Description("0.9")> a_09
        <Description("1.0")> a_10
        <Description("1.1")> a_11
        <Description("1.2")> a_12
        <Description("1.3")> a_13
        <Description("1.4")> a_14
        <Description("1.5")> a_15
        <Description("1.6")> a_16
        <Description("1.7")> a_17
        <Description("1.8")> a_18
        <Description("1.9")> a_19
        <Description("2.0")> a_20
        <Description("2.1")> a_21
        <Description("2.2")> a_22
        <Description("2.3")> a_23
        <Description("2.4")> a_24
        <Description("2.5")> a_25
        <Description("2.6")> a_26
        <Description("2.7")> a_27
        <Description("2.8")> a_28
        <Description("2.9")> a_29
        <Description("3.0")> a_30
        <Description("3.1")> a_31
        <Description("3.2")> a_32
        <Description("3.3")> a_33
        <Description("3.4")> a_34
        <Description("3.5")> a_35
        <Description("3.6")> a_36
        <Description("3.7")> a_37
        <Description("3.8")> a_38
        <Description("3.9")> a_39
        <Description("4.0")> a_40
        <Description("4.1")> a_41
        <Description("4.2")> a_42
        <Description("4.3")> a_43
        <Description("4.4")> a_44
        <Description("4.5")> a_45
        <Description("4.6")> a_46
        <Description("4.7")> a_47
        <Description("4.8")> a_48
        <Description("4.9")> a_49
        <Description("5.0")> a_50
    End Enum

    ''' <summary>
    ''' Continues the same scale up to a_100 = 10.0. Values 0 to 50 match PSU_MaxStrom member for
    ''' member, so within that range a number casts between the two unchanged.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum PSU_MaxStrom_10A
        <Description("0.0")> a_00
        <Description("0.1")> a_01
        <Description("0.2")> a_02
        <Description("0.3")> a_03
        <Description("0.4")> a_04
        <Description("0.5")> a_05
        <Description("0.6")> a_06
        <Description("0.7")> a_07
        <Description("0.8")> a_08
        <Description("0.9")> a_09
        <Description("1.0")> a_10
        <Description("1.1")> a_11
        <Description("1.2")> a_12
        <Description("1.3")> a_13
        <Description("1.4")> a_14
        <Description("1.5")> a_15
        <Description("1.6")> a_16
        <Description("1.7")> a_17
        <Description("1.8")> a_18
        <Description("1.9")> a_19
        <Description("2.0")> a_20
        <Description("2.1")> a_21
        <Description("2.2")> a_22
        <Description("2.3")> a_23
        <Description("2.4")> a_24
        <Description("2.5")> a_25
        <Description("2.6")> a_26
        <Description("2.7")> a_27
        <Description("2.8")> a_28
        <Description("2.9")> a_29
        <Description("3.0")> a_30
        <Description("3.1")> a_31
        <Description("3.2")> a_32
        <Description("3.3")> a_33
        <Description("3.4")> a_34
        <Description("3.5")> a_35
        <Description("3.6")> a_36
        <Description("3.7")> a_37
        <Description("3.8")> a_38
        <Description("3.9")> a_39
        <Description("4.0")> a_40
        <Description("4.1")> a_41
        <Description("4.2")> a_42
        <Description("4.3")> a_43
        <Description("4.4")> a_44
        <Description("4.5")> a_45
        <Description("4.6")> a_46
        <Description("4.7")> a_47
        <Description("4.8")> a_48
        <Description("4.9")> a_49
        <Description("5.0")> a_50
        <Description("5.1")> a_51
        <Description("5.2")> a_52
        <Description("5.3")> a_53
        <Description("5.4")> a_54
        <Description("5.5")> a_55
        <Description("5.6")> a_56
        <Description("5.7")> a_57
        <Description("5.8")> a_58
        <Description("5.9")> a_59
        <Description("6.0")> a_60
        <Description("6.1")> a_61
        <Description("6.2")> a_62
        <Description("6.3")> a_63
        <Description("6.4")> a_64
        <Description("6.5")> a_65
        <Description("6.6")> a_66
        <Description("6.7")> a_67
        <Description("6.8")> a_68
        <Description("6.9")> a_69
        <Description("7.0")> a_70
        <Description("7.1")> a_71
        <Description("7.2")> a_72
        <Description("7.3")> a_73
        <Description("7.4")> a_74
        <Description("7.5")> a_75
        <Description("7.6")> a_76
        <Description("7.7")> a_77
        <Description("7.8")> a_78
        <Description("7.9")> a_79
        <Description("8.0")> a_80
        <Description("8.1")> a_81
        <Description("8.2")> a_82
        <Description("8.3")> a_83
        <Description("8.4")> a_84
        <Description("8.5")> a_85
        <Description("8.6")> a_86
        <Description("8.7")> a_87
        <Description("8.8")> a_88
        <Description("8.9")> a_89
        <Description("9.0")> a_90
        <Description("9.1")> a_91
        <Description("9.2")> a_92
        <Description("9.3")> a_93
        <Description("9.4")> a_94
        <Description("9.5")> a_95
        <Description("9.6")> a_96
        <Description("9.7")> a_97
        <Description("9.8")> a_98
        <Description("9.9")> a_99
        <Description("10.0")> a_100
    End Enum

#End Region

#Region " PSU-Kanal "
    ''' <summary>
    ''' Every member except off is a separate bit of the 32-bit Integer, so several targets combine
    ''' in one value: P1 Or uni1 = 1 + 65536 = 65537. P1 to P13 use bits 0-12, Profibus bit 13, SLX
    ''' bit 14, reserved bit 15, and uni1 to uni16 bits 16-31. All sixteen universes together are
    ''' &amp;HFFFF0000.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    <Editor(GetType(EnumTypeEditor), GetType(UITypeEditor))>
    Public Enum Patch_Flags
        ''' <summary>
        ''' off is 0, the value with no bit set, so Enum.HasFlag(off) returns true for every value.
        ''' </summary>
        <Description("off")> off = 0
        <Description("P1")> P1 = 2 ^ 0
        <Description("P2")> P2 = 2 ^ 1
        <Description("P3")> P3 = 2 ^ 2
        <Description("P4")> P4 = 2 ^ 3
        <Description("P5")> P5 = 2 ^ 4
        <Description("P6")> P6 = 2 ^ 5
        <Description("P7")> P7 = 2 ^ 6
        <Description("P8")> P8 = 2 ^ 7
        <Description("P9")> P9 = 2 ^ 8
        <Description("P10")> P10 = 2 ^ 9
        <Description("P11")> P11 = 2 ^ 10
        <Description("P12")> P12 = 2 ^ 11
        <Description("P13")> P13 = 2 ^ 12
        <Description("Profibus")> Profibus = 2 ^ 13
        <Description("SLX")> SLX = 2 ^ 14
        ''' <summary>
        ''' Occupying bit 15 places uni1 at bit 16 = 65536, keeping the universe bits in the upper
        ''' half of the value.
        ''' </summary>
        <Description("reserved")> reserved = 2 ^ 15
        <Description("Network Universe 1")> uni1 = 2 ^ 16
        <Description("Network Universe 2")> uni2 = 2 ^ 17
        <Description("Network Universe 3")> uni3 = 2 ^ 18
        <Description("Network Universe 4")> uni4 = 2 ^ 19
        <Description("Network Universe 5")> uni5 = 2 ^ 20
        <Description("Network Universe 6")> uni6 = 2 ^ 21
        <Description("Network Universe 7")> uni7 = 2 ^ 22
        <Description("Network Universe 8")> uni8 = 2 ^ 23
        <Description("Network Universe 9")> uni9 = 2 ^ 24
        <Description("Network Universe 10")> uni10 = 2 ^ 25
        <Description("Network Universe 11")> uni11 = 2 ^ 26
        <Description("Network Universe 12")> uni12 = 2 ^ 27
        <Description("Network Universe 13")> uni13 = 2 ^ 28
        <Description("Network Universe 14")> uni14 = 2 ^ 29
        <Description("Network Universe 15")> uni15 = 2 ^ 30
        ''' <summary>
        ''' 2 ^ 31 exceeds Integer's maximum of 2147483647, so bit 31 is written as the hex literal
        ''' &amp;H80000000, which VB reads as the Integer -2147483648. uni16 is therefore negative,
        ''' and any value with it set compares below zero.
        ''' </summary>
        <Description("Network Universe 16")> uni16 = &H80000000
    End Enum

#End Region

End Namespace
