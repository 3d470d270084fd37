' Declares the numeric codes and display metadata for device settings: one plain list of parameter
' identifiers, and many small enums whose members carry a Description text for the user interface.
' Every enum after the first is marked Flags and names EnumDescriptionConverter as its
' TypeConverter. Some also name a UITypeEditor, so designers and property grids that read these
' attributes route conversion and editing through those types. Several enums come in pairs, one
' with German and one with English descriptions, with identical member names and values, so a
' stored number can be shown in either language by casting. There are no methods and no shared
' state; the only contract is the numeric value of each member.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel


Namespace Protocol

    ''' <summary>
    ''' Members have no explicit values, so they are numbered from 0 in declaration order, for
    ''' example DMXInMode is 0, Source1 is 15 and DMXOutMergesrc17 is 45. Inserting or reordering a
    ''' member shifts every later value, so new entries belong at the end, as DMXOutMergesrc17 is.
    ''' </summary>
    Public Enum State_Params

        DMXInMode
        DMXInStartcode
        DMXInProtlen
        DMXInBreak
        DMXInMAB
        DMXInMBB
        DMXInMBSL

        DMXOutMode
        DMXOutMergesrc

        EthProtlen
        EthFramerate
        EthMAC
        EthPri

        PBState
        PBAnsp

        Source1
        Source2
        Source3
        Source4

        DMXInFPS

        SLXMenucfgOutbuf
        SLXMenucfgSavemode
        SLXMenucfgSavebuf
        SLXMenucfgTimeIn
        SLXMenucfgTimeOut
        SLXMenucfgDimtimeIn
        SLXMenucfgDimtimeOut

        SLXSkeys
        SLXKeys
        SLXDimIn
        SLXDimOut
        SLXPotctrl
        SLXPotival5
        SLXLabel

        SLLabel

        PBLabel

        SLLastCue
        SLFlags
        SLPotiA
        SLPotiB
        SLPotiC
        SLPotiD
        SLSumme
        SLStatus
        SLUsedreg

        DMXOutMergesrc17
    End Enum


#Region "Enums"

    ''' <summary>
    ''' With only 0 and 1 defined, Flags changes nothing visible here; the zero member doubles as
    ''' the default value of any field of this type.
    ''' </summary>
    <Flags()> _
    <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum dimmode As Integer
        <Description("1 aus n")> eins_aus_n = 0
        <Description("Mixing-Modus")> mix
    End Enum

    <Flags()> _
    <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum dimmode_en As Integer
        <Description("1 from n")> eins_aus_n = 0
        <Description("Mixing mode")> mix
    End Enum

    <Flags()> _
    <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum onoff As Integer
        <Description("off")> off = 0
        <Description("on")> _on
    End Enum

    ''' <summary>
    ''' The values 0, 1 and 2 are sequential, not independent bits, so under Flags an out-of-range 3
    ''' is formatted as the combination "hold, backup" rather than as a number.
    ''' </summary>
    <Flags()> _
   <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum off_hold_backup As Integer
        <Description("off")> off = 0
        <Description("hold")> hold
        <Description("Backup")> backup
    End Enum


    <Flags()> _
 <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum off_buffer_direct As Integer
        <Description("off")> off = 0
        <Description("DMX-Out-Buffer")> buffer
        <Description("DMX-In direct")> direct
    End Enum

    ''' <summary>
    ''' Stored as a Byte. The members count up from 0 rather than being single bits, so Or-ing two
    ''' of them can land on a third: empty Or normal is 1 Or 2 = 3, which is full.
    ''' </summary>
    <Flags()> _
   <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum accu As Byte
        <Description("Error")> err = 0
        <Description("Empty")> empty
        <Description("Normal")> normal
        <Description("Full")> full
        <Description("Loading")> loading
    End Enum

    ''' <summary>
    ''' Implicit numbering continues from dataexchange, so notexist is 1 and notready is 2, while
    ''' the others are fixed at 6, 32 and 66. Values with no exact member are split into bits under
    ''' Flags, for example 34 = 32 + 2 formats as "notready, error_".
    ''' </summary>
    <Flags()> _
   <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum telediag As Integer
        <Description("Datenaustausch")> dataexchange = 0
        <Description("existiert nicht")> notexist
        <Description("nicht bereit")> notready
        <Description("Konfigurationsfehler")> configerror = 6
        <Description("Fehler")> error_ = 32
        <Description("Parametrierfehler")> paramerror = 66
    End Enum

    ''' <summary>
    ''' Same values as telediag, so a number stored for one can be cast to the other to change the
    ''' description language.
    ''' </summary>
    <Flags()> _
   <TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum telediag_en As Integer
        <Description("Data Exchange")> dataexchange = 0
        <Description("not exist")> notexist
        <Description("not ready")> notready
        <Description("Config error")> configerror = 6
        <Description("Error")> error_ = 32
        <Description("Param error")> paramerror = 66
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum ausauto As Integer
        <Description("off")> off = 0
        <Description("auto")> _auto
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum offauto As Integer
        <Description("off")> off = 0
        <Description("auto")> _auto
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum anaus As Integer
        <Description("off")> off = 0
        <Description("on")> _on
    End Enum

    ''' <summary>
    ''' The zero member is the default for an uninitialised field, so an unset value reads as slow.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum netspeed As Integer
        <Description("10 MBit")> slow = 0
        <Description("100 MBit")> fast
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
Public Enum fulldup As Integer
        <Description("Half Duplex")> half = 0
        <Description("Full Duplex")> full
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum autoneg As Integer
        <Description("Autonegotiation")> autonegotiation = 0
        <Description("Manuell")> setting
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum autoneg_en As Integer
        <Description("Autonegotiation")> autonegotiation = 0
        <Description("Set network parameters")> setting
    End Enum


    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   Public Enum inoutoff As Integer
        <Description("off")> off = 0
        <Description("out")> _out
        <Description("in")> _in
    End Enum

#Region "behavior curve"
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum behavior As Integer
        <Description("off")> off = 0
        <Description("hold")> hold
        <Description("zero")> zero
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum curve As Integer
        <Description("linear")> linear = 0
        <Description("logarithmisch")> logarithmic
    End Enum
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum curve_en As Integer
        <Description("linear")> linear = 0
        <Description("logarithmic")> logarithmic
    End Enum

#End Region

    ''' <summary>
    ''' Merge_1_4 is &amp;HC3 = 1100_0011, which contains every bit of Merge_1_4b (3) and of
    ''' First_only (1). A HasFlag test for either of those is therefore also true when the value is
    ''' Merge_1_4, so an exact comparison is needed to tell them apart.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
 Public Enum merge_Mode As Integer
        <Description("off")> off = 0
        <Description("First only")> First_only = 1
        <Description("Merge 4Max bugfixed")> Merge_1_4b = 3
        <Description("Merge 4Max")> Merge_1_4 = &HC3
        <Description("DMX 1")> DMX1 = 4
        <Description("DMX 2")> DMX2 = 8
        <Description("Profibus")> Profibus = &H10
    End Enum

    ''' <summary>
    ''' Shares the values 0, 1 and &amp;HC3 with merge_Mode, so those three settings convert between
    ''' the two types by a plain cast.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_RC As Integer
        <Description("off")> off = 0
        <Description("First only")> First_only = 1
        <Description("Merge 1-4")> Merge_1_4 = &HC3
    End Enum

    ''' <summary>
    ''' Member names and values match merge_Mode one for one, so the two types are interchangeable
    ''' by cast.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum merge_Mode_MG As Integer
        <Description("off")> off = 0
        <Description("First only")> First_only = 1
        <Description("Merge 4Max bugfixed")> Merge_1_4b = 3
        <Description("Merge 4Max")> Merge_1_4 = &HC3
        <Description("DMX 1")> DMX1 = 4
        <Description("DMX 2")> DMX2 = 8
        <Description("Profibus")> Profibus = &H10
    End Enum

    ''' <summary>
    ''' Each member is a single bit, so any set of sources can be combined with Or, for example P1
    ''' Or Eth0 = &amp;H1001. Bits &amp;H400 and &amp;H800 have no member, and P9 is shown with the
    ''' text "Profibus".
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
   Public Enum merge_Mode_MG2 As Integer
        <Description("off")> off = &H0
        <Description("P1")> P1 = &H1
        <Description("P2")> P2 = &H2
        <Description("P3")> P3 = &H4
        <Description("P4")> P4 = &H8
        <Description("P5")> P5 = &H10
        <Description("P6")> P6 = &H20
        <Description("P7")> P7 = &H40
        <Description("P8")> P8 = &H80
        <Description("Profibus")> P9 = &H100
        <Description("CueMem")> P10 = &H200
        <Description("Eth0")> Eth0 = &H1000
        <Description("Eth1")> Eth1 = &H2000
        <Description("Eth2")> Eth2 = &H4000
        <Description("Eth3")> Eth3 = &H8000
    End Enum

    ''' <summary>
    ''' Merge_1_4 covers the low four bits, &amp;HF. The value all = &amp;H3F equals &amp;HF Or DMX1
    ''' (&amp;H10) Or &amp;H20, and the last of these bits has no member of its own.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_DMXView As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn1")> DMX1 = &H10
        <Description("all")> all = &H3F
    End Enum


    ''' <summary>
    ''' In each of the four PDim_In enums, all is Merge_1_4 Or that enum's single DMX input bit:
    ''' &amp;HF Or &amp;H10 = &amp;H1F here.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_PDim_In1 As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn")> DMX1 = &H10
        <Description("all")> all = &H1F
    End Enum

    ''' <summary>
    ''' Here the input bit is &amp;H20, giving all = &amp;HF Or &amp;H20 = &amp;H2F.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_PDim_In2 As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn")> DMX2 = &H20
        <Description("all")> all = &H2F
    End Enum

    ''' <summary>
    ''' Here the input bit is &amp;H40, giving all = &amp;HF Or &amp;H40 = &amp;H4F.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_PDim_In3 As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn")> DMX3 = &H40
        <Description("all")> all = &H4F
    End Enum

    ''' <summary>
    ''' Here the input bit is &amp;H80, giving all = &amp;HF Or &amp;H80 = &amp;H8F.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_PDim_In4 As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn")> DMX4 = &H80
        <Description("all")> all = &H8F
    End Enum

    ''' <summary>
    ''' One bit per source, with P1 to P13 in bits 0 to 12 and Eth0 to Eth2 in bits 13 to 15. Eth0
    ''' is &amp;H2000 here but &amp;H1000 in merge_Mode_MG2, so casting a number between these two
    ''' types does not keep the meaning of same-named members.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum merge_Mode_RM As Integer
        <Description("off")> off = &H0
        <Description("P1")> P1 = &H1
        <Description("P2")> P2 = &H2
        <Description("P3")> P3 = &H4
        <Description("P4")> P4 = &H8
        <Description("P5")> P5 = &H10
        <Description("P6")> P6 = &H20
        <Description("P7")> P7 = &H40
        <Description("P8")> P8 = &H80
        <Description("P9")> P9 = &H100
        <Description("P10")> P10 = &H200
        <Description("P11")> P11 = &H400
        <Description("P12")> P12 = &H800
        <Description("P13")> P13 = &H1000
        <Description("Eth0")> Eth0 = &H2000
        <Description("Eth1")> Eth1 = &H4000
        <Description("Eth2")> Eth2 = &H8000
    End Enum

    ''' <summary>
    ''' DMX12 = &amp;H30 is exactly DMX1 Or DMX2, and all = &amp;H3F is Merge_1_4 Or DMX12. Flags
    ''' formatting therefore prefers these single names over listing the separate bits.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum merge_Mode_MS As Integer
        <Description("off")> off = &H0
        <Description("single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn1")> DMX1 = &H10
        <Description("DMXIn2")> DMX2 = &H20
        <Description("DMX1+2")> DMX12 = &H30
        <Description("all")> all = &H3F
    End Enum

    ''' <summary>
    ''' The four DMX inputs take bits 4 to 7 on top of the &amp;HF merge bits, but there is no
    ''' combined member. A value such as &amp;H30 is formatted as "DMX1, DMX2". This enum names
    ''' MergeEnumTypeEditor rather than EnumTypeEditor as its editor.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(MergeEnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum merge_Mode_MP As Integer
        <Description("off")> off = &H0
        <Description("Single")> First_only = &H1
        <Description("Merge4")> Merge_1_4 = &HF
        <Description("DMXIn1")> DMX1 = &H10
        <Description("DMXIn2")> DMX2 = &H20
        <Description("DMXIn3")> DMX3 = &H40
        <Description("DMXIn4")> DMX4 = &H80
    End Enum

#Region "toggle for block"
    ''' <summary>
    ''' On uses only the top bit of a byte, &amp;H80, so it can be Or-ed onto a value whose lower
    ''' seven bits carry other data and tested with And &amp;H80.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum toggleSL As Integer
        <Description("off")> off = &H0
        <Description("on")> _on = &H80
    End Enum

    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum toggleSL_en As Integer
        <Description("off")> off = &H0
        <Description("on")> _on = &H80
    End Enum
#End Region

    ''' <summary>
    ''' The meaning is inverted relative to the numbers: 1 is "off" and 0 is "on". The default value
    ''' 0 of a field of this type therefore means the checksum is on.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum UDP_ChecksumOff As Integer
        <Description("off")> UDP_chkSOff = 1
        <Description("on")> UDP_chkSOn = 0
    End Enum

    ''' <summary>
    ''' Byte-sized with two independent bits; enabling both gives 3, which has no member and is
    ''' formatted as "ArtNetRDM, RDMNet".
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
 Public Enum RDMoverEth_en As Byte 'Bit-masked
        <Description("off")> Off = 0
        <Description("ArtNet RDM")> ArtNetRDM = 1
        <Description("RDMnet")> RDMNet = 2
    End Enum

    ''' <summary>
    ''' Identical values to RDMoverEth_en, so the two types convert by cast.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
  Public Enum RDMoverEth As Byte 'Bit-masked
        <Description("off")> Off = 0
        <Description("ArtNet RDM")> ArtNetRDM = 1
        <Description("RDMnet")> RDMNet = 2
    End Enum

    ''' <summary>
    ''' Starts at 1 and has no zero member, so the default value of a field of this type is not one
    ''' of the listed choices. Flags formatting then shows it as "0".
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum RM_Timeouts_In As Byte
        <Description("1s")> a_1 = 1
        <Description("2s")> a_2 = 2
        <Description("3s")> a_3 = 3
        <Description("4s")> a_4 = 4
        <Description("5s")> a_5 = 5
        <Description("6s")> a_6 = 6
        <Description("7s")> a_7 = 7
        <Description("8s")> a_8 = 8
        <Description("9s")> a_9 = 9
        <Description("10s")> a_10 = 10
    End Enum

    ''' <summary>
    ''' Same numbering as RM_Timeouts_In plus a zero member labelled "Hold", so every In value is
    ''' also a valid Out value.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum RM_Timeouts_Out As Byte
        <Description("Hold")> a_0 = 0
        <Description("1s")> a_1 = 1
        <Description("2s")> a_2 = 2
        <Description("3s")> a_3 = 3
        <Description("4s")> a_4 = 4
        <Description("5s")> a_5 = 5
        <Description("6s")> a_6 = 6
        <Description("7s")> a_7 = 7
        <Description("8s")> a_8 = 8
        <Description("9s")> a_9 = 9
        <Description("10s")> a_10 = 10
    End Enum

    ''' <summary>
    ''' One bit per buffer, with Buffer0 to Buffer7 in bits 0 to 7, which fills the whole Byte.
    ''' Selecting every buffer gives 255, and off (0) means no bit is set.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum Slx_Menucfg_Outbuf As Byte 'Bit-masked
        <Description("aus")> off = 0
        <Description("Puffer 0")> Buffer0 = 1
        <Description("Puffer 1")> Buffer1 = 2
        <Description("Puffer 2")> Buffer2 = 4
        <Description("Puffer 3")> Buffer3 = 8
        <Description("Puffer 4")> Buffer4 = 16
        <Description("Puffer 5")> Buffer5 = 32
        <Description("Puffer 6")> Buffer6 = 64
        <Description("Puffer 7")> Buffer7 = 128
    End Enum

    ''' <summary>
    ''' English labels for the same bit layout as Slx_Menucfg_Outbuf.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
   <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum Slx_Menucfg_Outbuf_en As Byte 'Bit-masked
        <Description("off")> off = 0
        <Description("Buffer 0")> Buffer0 = 1
        <Description("Buffer 1")> Buffer1 = 2
        <Description("Buffer 2")> Buffer2 = 4
        <Description("Buffer 3")> Buffer3 = 8
        <Description("Buffer 4")> Buffer4 = 16
        <Description("Buffer 5")> Buffer5 = 32
        <Description("Buffer 6")> Buffer6 = 64
        <Description("Buffer 7")> Buffer7 = 128
    End Enum

    ''' <summary>
    ''' Unlike Outbuf, this is a buffer index, not a bit mask: the value is one less than the buffer
    ''' number shown (Buffer1 = 0, Buffer8 = 7). The value 8, one past the last index, selects all
    ''' buffers.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Slx_Menucfg_Savebuf As Byte
        <Description("alle")> all = 8
        <Description("Puffer 1")> Buffer1 = 0
        <Description("Puffer 2")> Buffer2 = 1
        <Description("Puffer 3")> Buffer3 = 2
        <Description("Puffer 4")> Buffer4 = 3
        <Description("Puffer 5")> Buffer5 = 4
        <Description("Puffer 6")> Buffer6 = 5
        <Description("Puffer 7")> Buffer7 = 6
        <Description("Puffer 8")> Buffer8 = 7
    End Enum

    ''' <summary>
    ''' Same index layout as Slx_Menucfg_Savebuf, with all = 8.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum Slx_Menucfg_Savebuf_en As Byte
        <Description("all")> all = 8
        <Description("Buffer 1")> Buffer1 = 0
        <Description("Buffer 2")> Buffer2 = 1
        <Description("Buffer 3")> Buffer3 = 2
        <Description("Buffer 4")> Buffer4 = 3
        <Description("Buffer 5")> Buffer5 = 4
        <Description("Buffer 6")> Buffer6 = 5
        <Description("Buffer 7")> Buffer7 = 6
        <Description("Buffer 8")> Buffer8 = 7
    End Enum


#Region "Relais-Bits: Dim, ..., NonDim"

    ''' <summary>
    ''' Stored as UInt32 with one relay bit per member in bits 0 to 3, so any combination is a
    ''' simple Or. Dim_5kW and Bypass together are &amp;H2 Or &amp;H4 = &amp;H6.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
      <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Enum Relaybits As UInt32 'Bit-masked
        <Description("Dim")> Bit_0 = &H1
        <Description("Dim_5kW")> Bit_1 = &H2
        <Description("Bypass")> Bit_2 = &H4
        <Description("NonDim")> Bit_3 = &H8
    End Enum

    ''' <summary>
    ''' Keeps only Bit_0 and Bit_2, with the same values as in Relaybits, so casting between the two
    ''' types keeps their meaning. Bits 1 and 3 from a Relaybits value have no name here.
    ''' </summary>
    <Flags()> _
    <TypeConverter(GetType(EnumDescriptionConverter))> _
        <Editor(GetType(EnumTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Enum RelaybitsWM As UInt32 'Bit-masked
        <Description("Dim")> Bit_0 = &H1
        <Description("Bypass")> Bit_2 = &H4
    End Enum

#End Region

    ''' <summary>
    ''' w_0 = -1 is the "please select" placeholder. Each other member's value is one less than its
    ''' suffix, and its description shows value + 3 in hex: w_1 = 0 reads "Geraet 03h", and w_30 =
    ''' 29 reads "Geraet 20h" (29 + 3 = 32 = &amp;H20). Because -1 has every bit set, a Flags test
    ''' such as HasFlag on w_0 is true for any member.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum uebernahme_enum As Integer
        <Description("bitte auswaehlen")> w_0 = -1
        <Description("Geraet 03h")> w_1 = 0
        <Description("Geraet 04h")> w_2 = 1
        <Description("Geraet 05h")> w_3 = 2
        <Description("Geraet 06h")> w_4 = 3
        <Description("Geraet 07h")> w_5 = 4
        <Description("Geraet 08h")> w_6 = 5
        <Description("Geraet 09h")> w_7 = 6
        <Description("Geraet 0Ah")> w_8 = 7
        <Description("Geraet 0Bh")> w_9 = 8
        <Description("Geraet 0Ch")> w_10 = 9
        <Description("Geraet 0Dh")> w_11 = 10
        <Description("Geraet 0Eh")> w_12 = 11
        <Description("Geraet 0Fh")> w_13 = 12
        <Description("Geraet 10h")> w_14 = 13
        <Description("Geraet 11h")> w_15 = 14
        <Description("Geraet 12h")> w_16 = 15
        <Description("Geraet 13h")> w_17 = 16
        <Description("Geraet 14h")> w_18 = 17
        <Description("Geraet 15h")> w_19 = 18
        <Description("Geraet 16h")> w_20 = 19
        <Description("Geraet 17h")> w_21 = 20
        <Description("Geraet 18h")> w_22 = 21
        <Description("Geraet 19h")> w_23 = 22
        <Description("Geraet 1Ah")> w_24 = 23
        <Description("Geraet 1Bh")> w_25 = 24
        <Description("Geraet 1Ch")> w_26 = 25
        <Description("Geraet 1Dh")> w_27 = 26
        <Description("Geraet 1Eh")> w_28 = 27
        <Description("Geraet 1Fh")> w_29 = 28
        <Description("Geraet 20h")> w_30 = 29
    End Enum

    ''' <summary>
    ''' English descriptions with the same values and the same +3 hex labelling as uebernahme_enum,
    ''' including the -1 placeholder.
    ''' </summary>
    <Flags()> _
<TypeConverter(GetType(EnumDescriptionConverter))> _
    Public Enum uebernahme_enum_en As Integer
        <Description("please select")> w_0 = -1
        <Description("device 03h")> w_1 = 0
        <Description("device 04h")> w_2 = 1
        <Description("device 05h")> w_3 = 2
        <Description("device 06h")> w_4 = 3
        <Description("device 07h")> w_5 = 4
        <Description("device 08h")> w_6 = 5
        <Description("device 09h")> w_7 = 6
        <Description("device 0Ah")> w_8 = 7
        <Description("device 0Bh")> w_9 = 8
        <Description("device 0Ch")> w_10 = 9
        <Description("device 0Dh")> w_11 = 10
        <Description("device 0Eh")> w_12 = 11
        <Description("device 0Fh")> w_13 = 12
        <Description("device 10h")> w_14 = 13
        <Description("device 11h")> w_15 = 14
        <Description("device 12h")> w_16 = 15
        <Description("device 13h")> w_17 = 16
        <Description("device 14h")> w_18 = 17
        <Description("device 15h")> w_19 = 18
        <Description("device 16h")> w_20 = 19
        <Description("device 17h")> w_21 = 20
        <Description("device 18h")> w_22 = 21
        <Description("device 19h")> w_23 = 22
        <Description("device 1Ah")> w_24 = 23
        <Description("device 1Bh")> w_25 = 24
        <Description("device 1Ch")> w_26 = 25
        <Description("device 1Dh")> w_27 = 26
        <Description("device 1Eh")> w_28 = 27
        <Description("device 1Fh")> w_29 = 28
        <Description("device 20h")> w_30 = 29
    End Enum

#End Region


End Namespace
