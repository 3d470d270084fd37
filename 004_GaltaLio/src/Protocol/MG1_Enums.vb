' Declares setting choices as Byte- or Integer-backed enums, each member tagged with a Description
' text and each type with the EnumDescriptionConverter type converter. Most of these enums take
' implicit values counting from 0, so a member's number is its position; only Phase_conn assigns
' separate bits. Several enums come in pairs with the same members and values, such as Patch_Buf
' (German texts) and Patch_Buf_en (English texts), or Nwprot and Nwprot_Send. A stored number
' therefore means the same member in either enum of a pair.
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Protocol

#Region " MG1.01 Patch"

    ''' <summary>
    ''' Buffer1 to Buffer8 take the implicit values 0 to 7. So a value of 0, including an unset
    ''' field, reads as Buffer1, and OR-ing two members can yield a third member: Buffer2 Or Buffer3
    ''' = 1 Or 2 = 3 = Buffer4.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum Patch_Buf As Byte
        '*** Patch_buf 1 ***
        <Description("Puffer 1")> Buffer1
        '*** Patch_buf 2 ***
        <Description("Puffer 2")> Buffer2
        '*** Patch_buf 3 ***
        <Description("Puffer 3")> Buffer3
        '*** Patch_buf 4 ***
        <Description("Puffer 4")> Buffer4
        '*** Patch_buf 5 ***
        <Description("Puffer 5")> Buffer5
        '*** Patch_buf 6 ***
        <Description("Puffer 6")> Buffer6
        '*** Patch_buf 7 ***
        <Description("Puffer 7")> Buffer7
        '*** Patch_buf 8 ***
        <Description("Puffer 8")> Buffer8
    End Enum

    ''' <summary>
    ''' Same members and values as Patch_Buf, with English texts, so a value carries over between
    ''' the two by casting its number.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum Patch_Buf_en As Byte
        '*** Patch_buf 1 ***
        <Description("Buffer 1")> Buffer1
        '*** Patch_buf 2 ***
        <Description("Buffer 2")> Buffer2
        '*** Patch_buf 3 ***
        <Description("Buffer 3")> Buffer3
        '*** Patch_buf 4 ***
        <Description("Buffer 4")> Buffer4
        '*** Patch_buf 5 ***
        <Description("Buffer 5")> Buffer5
        '*** Patch_buf 6 ***
        <Description("Buffer 6")> Buffer6
        '*** Patch_buf 7 ***
        <Description("Buffer 7")> Buffer7
        '*** Patch_buf 8 ***
        <Description("Buffer 8")> Buffer8
    End Enum

    ''' <summary>
    ''' ArtNet is 0 through sACN at 4, and the same five names and numbers open NwprotGMA,
    ''' NwprotGMA_Send and Nwprot_Send.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum Nwprot As Byte
        <Description("Art-Net")> ArtNet
        <Description("AVAB/IPX")> AVAB_IPX
        <Description("AVAB/UDP")> AVAB_UDP
        <Description("ShowNet")> ShowNet
        <Description("sACN")> sACN
    End Enum

    ''' <summary>
    ''' Extends the five Nwprot members with two more at 5 and 6, so a value above 4 has no Nwprot
    ''' counterpart.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum NwprotGMA As Byte
        <Description("Art-Net")> ArtNet
        <Description("AVAB/IPX")> AVAB_IPX
        <Description("AVAB/UDP")> AVAB_UDP
        <Description("ShowNet")> ShowNet
        <Description("sACN")> sACN
        <Description("GMA1")> GMA1
        <Description("GMA2")> GMA2
    End Enum

    ''' <summary>
    ''' Member for member the same names, values and texts as NwprotGMA.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum NwprotGMA_Send As Byte
        <Description("Art-Net")> ArtNet
        <Description("AVAB/IPX")> AVAB_IPX
        <Description("AVAB/UDP")> AVAB_UDP
        <Description("ShowNet")> ShowNet
        <Description("sACN")> sACN
        <Description("GMA1")> GMA1
        <Description("GMA2")> GMA2
    End Enum

    ''' <summary>
    ''' Member for member the same names, values and texts as Nwprot.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum Nwprot_Send As Byte
        <Description("Art-Net")> ArtNet
        <Description("AVAB/IPX")> AVAB_IPX
        <Description("AVAB/UDP")> AVAB_UDP
        <Description("ShowNet")> ShowNet
        <Description("sACN")> sACN
    End Enum

    ''' <summary>
    ''' _0, labelled "...", is 0 and so is also the value of an unset field; the three profiles are
    ''' 1 to 3.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum MG1Profile As Byte
        <Description("...")> _0
        <Description("DMX-Merger 2in8")> _merger
        <Description("Network Node 8out")> _networknode8out
        <Description("Cues-to-Network 8out")> _cues2network8out
    End Enum

#End Region

#Region " DALDAREL Patch"

    ''' <summary>
    ''' Every member except off is its own bit, so several outputs combine by OR: Dimmer1 Or NonDim1
    ''' = 1 + 64 = 65. Dimmers use bits 0-5, NonDim bits 6-11 and option relays bits 12-14.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    <Editor(GetType(EnumTypeEditor), GetType(UITypeEditor))>
    Public Enum Phase_conn
        ''' <summary>
        ''' off is 0, the value with no bit set, so Enum.HasFlag(off) returns true for every value.
        ''' </summary>
        <Description("aus")> off = 0
        <Description("Dimmer 1")> Dimmer1 = 2 ^ 0
        <Description("Dimmer 2")> Dimmer2 = 2 ^ 1
        <Description("Dimmer 3")> Dimmer3 = 2 ^ 2
        <Description("Dimmer 4")> Dimmer4 = 2 ^ 3
        <Description("Dimmer 5")> Dimmer5 = 2 ^ 4
        <Description("Dimmer 6")> Dimmer6 = 2 ^ 5
        <Description("NonDim 1")> NonDim1 = 2 ^ 6
        <Description("NonDim 2")> NonDim2 = 2 ^ 7
        <Description("NonDim 3")> NonDim3 = 2 ^ 8
        <Description("NonDim 4")> NonDim4 = 2 ^ 9
        <Description("NonDim 5")> NonDim5 = 2 ^ 10
        <Description("NonDim 6")> NonDim6 = 2 ^ 11
        <Description("Option Relay 1")> OptRelay1 = 2 ^ 12
        <Description("Option Relay 2")> OptRelay2 = 2 ^ 13
        <Description("Option Relay 3")> OptRelay3 = 2 ^ 14
    End Enum

    ''' <summary>
    ''' A member's value counts half-second steps, as its text shows: _7 is 7 × 0.5 = 3.5s, and the
    ''' range ends at _20 = 10.0s.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum Off_Time As Byte
        <Description("0.0s")> _0
        <Description("0.5s")> _1
        <Description("1.0s")> _2
        <Description("1.5s")> _3
        <Description("2.0s")> _4
        <Description("2.5s")> _5
        <Description("3.0s")> _6
        <Description("3.5s")> _7
        <Description("4.0s")> _8
        <Description("4.5s")> _9
        <Description("5.0s")> _10
        <Description("5.5s")> _11
        <Description("6.0s")> _12
        <Description("6.5s")> _13
        <Description("7.0s")> _14
        <Description("7.5s")> _15
        <Description("8.0s")> _16
        <Description("8.5s")> _17
        <Description("9.0s")> _18
        <Description("9.5s")> _19
        <Description("10.0s")> _20
    End Enum

#End Region

#Region " RC_Play Enums"

    ''' <summary>
    ''' _off is 0 and discovery is 1; RC_Remote_Prot_en has the same values, differing only in the
    ''' text of _off.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum RC_Remote_Prot
        <Description("aus")> _off
        <Description("Discovery")> discovery
    End Enum
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum RC_Remote_Prot_en
        <Description("off")> _off
        <Description("Discovery")> discovery
    End Enum

#End Region

#Region " MG_Play Enums"

    ''' <summary>
    ''' Values run 0 to 2, and MG_Remote_Prot_en repeats both the values and the texts.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum MG_Remote_Prot
        <Description("off")> _off
        <Description("DigiPlus")> dplus
        <Description("Nexus")> nexus
    End Enum
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum MG_Remote_Prot_en
        <Description("off")> _off
        <Description("DigiPlus")> dplus
        <Description("Nexus")> nexus
    End Enum

#End Region

#Region " RDMOpt Flags"

    ''' <summary>
    ''' none is 0, inc is 1 and back is 2, so inc Or back gives 3, which no member names.
    ''' </summary>
    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    <Editor(GetType(EnumTypeEditor), GetType(UITypeEditor))>
    Public Enum RDMOpt

        ''' <remarks> no rdm-function is enabled </remarks>
        <Description("none")> none

        ''' <remarks> incremental discovery is enabled </remarks>
        <Description("Incremental Discovery")> inc

        ''' <remarks> background discovery is enabled </remarks>
        <Description("Background Discovery")> back

    End Enum

#End Region

End Namespace
