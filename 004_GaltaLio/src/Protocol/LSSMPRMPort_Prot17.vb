' Holds the settings of one DMX port of a device and lets a property grid edit them. An instance
' is built either from defaults that depend on the port position or by parsing a per-port region
' of a shared configuration buffer, placed at a 76-byte stride. The class implements
' ICustomTypeDescriptor, so GetProperties decides at run time which nested PropertyDescriptor rows
' appear. That choice depends on program language, board revision, the derived DMX configuration,
' the network protocol number and the RDM output switch. Each nested descriptor reads and writes
' one public property of the port, often checking a range first. Most rows request a full refresh,
' so an edit makes the grid rebuild the row list.
Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' No field is marked NonSerialized, so binary serialization captures every field listed below, the
''' buffer reference and the cached enums included.
''' </summary>
<Serializable()>
<TypeConverter(GetType(VTPropertyTypeConverter))>
Public Class LSSMPRMPort_Prot17
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Revision as text. Val of it decides the timing ranges in the four length setters. A value of
    ''' 51 also makes GetProperties offer nothing but the configuration row.
    ''' </summary>
    Private valRevision As String
    ''' <summary>
    ''' Port number returned by Number. Both constructors seed it with the zero-based position, e.g.
    ''' 0 for the first port.
    ''' </summary>
    Private valnumber As Int16
    ''' <summary>
    ''' Default 1501-byte buffer. The byte-array constructor replaces it with a reference to the
    ''' caller's array, not a copy, so both share the same bytes afterwards.
    ''' </summary>
    Dim data(1500) As Byte
    ''' <summary>
    ''' Port index used as the stride multiplier. Every per-port offset in the byte-array
    ''' constructor is a fixed offset plus mypos * 76.
    ''' </summary>
    Dim mypos As Int16 ' Position in der Klasse
    ''' <summary>
    ''' Read from offset 14 of the buffer, outside the per-port stride, so all ports parsed from one
    ''' buffer receive the same value.
    ''' </summary>
    Private myOem As OEM
    ''' <summary>
    ''' Set only through NWProt, never parsed from the buffer. GetProperties switches on it to
    ''' choose the transmit-universe row and whether a priority row follows.
    ''' </summary>
    Private valNWprot As Byte ' Netzwerkprotokoll (0=Artnet, 1= AVAB, 2= MA-Net, 3= Philips, 4= ShowNetLON,5=GMA)
    Private valNWprot_send As Byte '       Netzwerkprotokoll Senden. Wird Hier nur Dummy for Vergleich mit LSSMPRM

    ''' <summary>
    ''' Output mode code. The byte constructor keeps only the low three bits of the port's config
    ''' byte, so the RDM flag bits never leak into it. Together with valDMXInConfig it determines
    ''' DMXConfig.
    ''' </summary>
    Public valDMXOutConfig As Byte ' 1= physical OUT, 2= virtual OUT
    ''' <summary>
    ''' Raw output timeout byte. The grid shows it cast to RM_Timeouts_Out, and its descriptor
    ''' accepts 0..10.
    ''' </summary>
    Private valDMXOutTimeout As Byte

    Private valDMXOutMerge As RMMergeConfig

    ''' <summary>
    ''' Patch flags, loaded as a 32-bit value from offset 74 of the port region.
    ''' </summary>
    Private valDMXOutPatchFlags As Patch_Flags

    ''' <summary>
    ''' Output mode enum, loaded from the single byte at offset 20.
    ''' </summary>
    Private valDMXOutMode As off_hold_backup
    Private valDMXOutStartcode As Byte
    ''' <summary>
    ''' Slot count for output. The property accepts 2..512, and the default constructor starts at
    ''' 512.
    ''' </summary>
    Private valDMXOutProt_len As Integer
    ''' <summary>
    ''' Timing values of the output signal. Their accepted ranges depend on Revision, as checked in
    ''' the property setters.
    ''' </summary>
    Private valDMXOutBreak_lengthRM As TimeUnitConfig3
    Private valDMXOutMAB_lengthRM As TimeUnitConfig3
    Private valDMXOutMBB_lengthRM As TimeUnitConfig3
    Private valDMXOutMBSL_lengthRM As TimeUnitConfig3

    Private strDMXOutBreak_lengthRM As String
    Private strDMXOutMAB_lengthRM As String
    Private strDMXOutMBB_lengthRM As String
    Private strDMXOutMBSL_lengthRM As String

    ''' <summary>
    ''' Multiplier bytes, loaded from offsets 30..33 of each port region. Their properties widen
    ''' them to Integer.
    ''' </summary>
    Private valBreak_mult As Byte
    Private valMAB_mult As Byte
    Private valMBB_mult As Byte
    Private valMBSL_mult As Byte

    ''' <summary>
    ''' Fifteen receive universes, indices 0..14. Each is loaded as a 16-bit value two bytes apart,
    ''' starting at offset 38. The list row hides entries that are zero or negative.
    ''' </summary>
    Private valDMXOutUniverse(14) As Integer
    Private valAddConfig As AddConfig
    Private valRemoveConfig As RemoveConfig

    ''' <summary>
    ''' Input mode code, also masked to its low three bits. The DMXConfig getter has distinct
    ''' branches for 0, 1 and 2 here; any other value yields not_available.
    ''' </summary>
    Public valDMXInConfig As Byte ' 0=reserviert 1= physical In, 2= virtual In 
    Private valDMXInTimeout As Byte
    ''' <summary>
    ''' Transmit universe. On load, zero forces valNetTXMode off, and the property setter stores
    ''' negative numbers as zero.
    ''' </summary>
    Private valNetTXUniverse As Integer
    Private valNetTXPriority As Integer
    ''' <summary>
    ''' Transmit mode. The byte constructor overrides it to off whenever the loaded universe is
    ''' zero.
    ''' </summary>
    Private valNetTXMode As off_buffer_direct

    ''' <summary>
    ''' Cached configuration, one field per language enum. Every read of DMXConfig or DMXConfig_en
    ''' recomputes both, and ToString reports whichever one matches the program language.
    ''' </summary>
    Private valDmxConfig As DMX_Config
    Private valDmxConfig_en As DMX_Config_en
    ''' <summary>
    ''' RDM output switch. While it is on and the port is physOUT, GetProperties also offers the
    ''' discovery row.
    ''' </summary>
    Private valRDMOut_Enable As onoff
    Private valRDMIn_Enable As onoff
    Private valRDM_Discovery_Enable As onoff

    ''' <summary>
    ''' Fixed German and English texts kept as public fields, next to the resource-based messages
    ''' used elsewhere in the class.
    ''' </summary>
    Public strNoMergemode As String = "Kein MergeMode verfuegbar"
    Public strNoMergemode_en As String = "no MergeMode available"
    Public strNoParameter As String = "Parameter nicht verfuegbar"
    Public strNoParameter_en As String = "Parameter not available"


    ''' <summary>
    ''' Builds a port from defaults for the given position. The revision byte is stored in the
    ''' string field through implicit conversion, e.g. 51 becomes "51", which later selects the
    ''' wider timing ranges and the reduced row list.
    ''' </summary>
    Public Sub New(ByVal _oem As Integer, ByVal pos As Int16, ByVal boardrev As Byte)

        mypos = pos ' Zwischenspeichern der eigenen Position für andere Operationen in der Klasse
        valnumber = pos
        myOem = _oem
        valRevision = boardrev
        valRDMOut_Enable = onoff.off
        valRDM_Discovery_Enable = onoff.off
        valDMXOutTimeout = 1
        ' Clears all fifteen receive universes, so the universe list row starts out empty.
        For i As Int16 = 0 To 14
            valDMXOutUniverse(i) = 0
        Next


        ' Writes members of the merge and timing fields directly instead of assigning new objects.
        ' The MBB and MBSL lengths keep their default values.
        valDMXOutMerge.DMXOutMerge = 4096
        valDMXOutMode = off_hold_backup.off
        valDMXOutStartcode = 0
        valDMXOutProt_len = 512

        ' The break default of 20 and the MAB default of 2 lie inside the ranges of both
        ' revisions. They are written to the fields directly, so the property setters' checks do
        ' not run here.
        valDMXOutBreak_lengthRM.Value = 20
        valDMXOutMAB_lengthRM.Value = 2
        valBreak_mult = 3
        valMAB_mult = 3
        valMBB_mult = 3
        valMBSL_mult = 0

        ' Position decides the port role. Positions 0..5 get In 0, Out 1 (physOUT), and 6 and 7
        ' get In 1, Out 2 (physIN). Any other position leaves both bytes at 0, which the table
        ' below turns into not_available.
        Select Case pos
            Case 0, 1, 2, 3, 4, 5
                valDMXInConfig = 0
                valDMXOutConfig = 1
            Case 6, 7
                valDMXInConfig = 1
                valDMXOutConfig = 2
        End Select

        ' Derives both cached enums from the two codes: In 0 with Out 1 gives physOUT, In 0 with
        ' Out 2 gives virtOUT, and In 1 with Out 0, 1 or 2 gives physIN. ToString shows this
        ' result until DMXConfig or DMXConfig_en is next read.
        If valDMXInConfig = 0 And valDMXOutConfig = 0 Then
            valDmxConfig = DMX_Config.not_available
            valDmxConfig_en = DMX_Config_en.not_available
        ElseIf valDMXInConfig = 0 And valDMXOutConfig = 1 Then
            valDmxConfig = DMX_Config.physOUT
            valDmxConfig_en = DMX_Config_en.physOUT
        ElseIf valDMXInConfig = 0 And valDMXOutConfig = 2 Then
            valDmxConfig = DMX_Config.virtOUT
            valDmxConfig_en = DMX_Config_en.virtOUT
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 0 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 1 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 2 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        Else
            valDmxConfig = DMX_Config.not_available
            valDmxConfig_en = DMX_Config_en.not_available
        End If

        ' Input defaults: RDM input off and timeout 2, which lies inside the 1..10 range the input
        ' timeout row enforces.
        valRDMIn_Enable = onoff.off
        valDMXInTimeout = 2
        '=======================================================================
        valNetTXUniverse = 0
        ' Transmit starts at universe 0 with mode off, the same pairing the byte constructor
        ' enforces when it reads a zero universe.
        valNetTXPriority = 0
        valNetTXMode = off_buffer_direct.off

    End Sub

    ''' <summary>
    ''' Parses one port from the device buffer, with every offset relative to pos * 76. For pos 2
    ''' the base is 152: the output config byte is data(170), the universes start at 190 in steps of
    ''' two, the input config byte is data(234) and the transmit universe starts at 238. Offset 84
    ''' is the highest byte indexed directly, so the array needs at least 85 + pos * 76 bytes.
    ''' </summary>
    Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)

        ' Keeps the caller's array instead of copying it. The helper objects built below receive
        ' this same array and position.
        data = daten
        mypos = pos
        valnumber = pos
        ' The OEM value comes from the buffer header at offset 14, independent of pos.
        myOem = Mainform.MakeInt16(data, 14)
        ' Low three bits give the output mode, bit 7 the RDM output switch and bit 6 the discovery
        ' switch. For a byte of &HC1 this yields Out 1, and both shifted flag values are 1, which
        ' convert to onoff.
        valDMXOutConfig = data(18 + (mypos * 76)) And &H7 ' 1= physical OUT, 2= virtual OUT
        valRDMOut_Enable = (data(18 + (mypos * 76)) And &H80) >> 7
        valRDM_Discovery_Enable = (data(18 + (mypos * 76)) And &H40) >> 6
        valDMXOutTimeout = data(19 + (mypos * 76))

        ' The mode byte is cast straight to the enum. An unknown number is kept as an undefined
        ' enum value rather than rejected.
        valDMXOutMode = CType(data(20 + (mypos * 76)), off_hold_backup)
        valDMXOutStartcode = data(21 + (mypos * 76))

        ' Each timing object parses itself from the same buffer and position, told which parameter
        ' it represents through ParameterTypus.
        valDMXOutBreak_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.Break, valRevision)
        valDMXOutMAB_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MAB, valRevision)
        valDMXOutMBB_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MBB, valRevision)
        valDMXOutMBSL_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MBSL, valRevision)

        ' Multipliers are single bytes at offsets 30, 31, 32 and 33 of the port region.
        valBreak_mult = data(30 + (mypos * 76))
        valMAB_mult = data(31 + (mypos * 76))
        valMBB_mult = data(32 + (mypos * 76))
        valMBSL_mult = data(33 + (mypos * 76))

        ' Slot count as a 16-bit value at offset 34. Loading does not apply the 2..512 check that
        ' the property setter has.
        valDMXOutProt_len = Mainform.MakeInt16(data, 34 + (mypos * 76))
        ' Universe i sits at offset 38 + 2 * i, so start offsets run from 38 for i = 0 to 66 for i
        ' = 14.
        For i As Int16 = 0 To 14
            valDMXOutUniverse(i) = Mainform.MakeInt16(data, 38 + (i * 2) + (mypos * 76))
        Next
        ' The add, remove and merge objects parse their own parts of the region from the same
        ' buffer and position.
        valAddConfig = New AddConfig(data, mypos)
        valRemoveConfig = New RemoveConfig(data, mypos)
        valDMXOutMerge = New RMMergeConfig(data, mypos)
        ' Patch flags are the 32-bit value at offset 74, cast to the flag enum without filtering
        ' unknown bits.
        valDMXOutPatchFlags = CType(Mainform.MakeInt32(data, 74 + (mypos * 76)), Patch_Flags)

        ' Input mode comes from the low three bits of offset 82, and bit 7 of the same byte is the
        ' RDM input switch.
        valDMXInConfig = data(82 + (mypos * 76)) And &H7 ' 1= physical IN
        valRDMIn_Enable = (data(82 + (mypos * 76)) And &H80) >> 7

        valDMXInTimeout = data(83 + (mypos * 76))
        ' The mode is read before the universe so that the zero-universe rule below can override
        ' it.
        valNetTXMode = CType(data(84 + (mypos * 76)), off_buffer_direct)
        valNetTXUniverse = Mainform.MakeInt16(data, 86 + (mypos * 76))
        ' A zero transmit universe forces the mode off whatever the stored mode byte says. For
        ' example, mode byte 2 with universe 0 loads as off.
        If valNetTXUniverse = 0 Then
            valNetTXMode = off_buffer_direct.off
        End If
        valNetTXPriority = Mainform.MakeInt16(data, 88 + (mypos * 76))

        ' Same code-to-enum table as the default constructor, applied to the codes just parsed.
        If valDMXInConfig = 0 And valDMXOutConfig = 0 Then
            valDmxConfig = DMX_Config.not_available
            valDmxConfig_en = DMX_Config_en.not_available
        ElseIf valDMXInConfig = 0 And valDMXOutConfig = 1 Then
            valDmxConfig = DMX_Config.physOUT
            valDmxConfig_en = DMX_Config_en.physOUT
        ElseIf valDMXInConfig = 0 And valDMXOutConfig = 2 Then
            valDmxConfig = DMX_Config.virtOUT
            valDmxConfig_en = DMX_Config_en.virtOUT
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 0 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 1 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        ElseIf valDMXInConfig = 1 And valDMXOutConfig = 2 Then
            valDmxConfig = DMX_Config.physIN
            valDmxConfig_en = DMX_Config_en.physIN
        Else
            valDmxConfig = DMX_Config.not_available
            valDmxConfig_en = DMX_Config_en.not_available
        End If
    End Sub


    ''' <summary>
    ''' Board revision text. The length setters and GetProperties read it through Val, so a
    ''' non-numeric text counts as 0, which gets the 0..999 ranges and the full row list.
    ''' </summary>
    Public Property Revision() As String
        Get
            Return valRevision
        End Get
        Set(value As String)
            valRevision = value
        End Set
    End Property

    ''' <summary>
    ''' Network protocol number. The buffer is never parsed for it, so callers set it after
    ''' construction to make GetProperties offer the matching universe row.
    ''' </summary>
    Public Property NWProt() As Byte
        Get
            Return valNWprot
        End Get
        Set(value As Byte)
            valNWprot = value
        End Set
    End Property

    Public Property NWProt_Send() As Byte
        Get
            Return valNWprot_send
        End Get
        Set(value As Byte)
            valNWprot_send = value
        End Set
    End Property

    ''' <summary>
    ''' Port number, seeded with the zero-based position by both constructors. The property exposes
    ''' the Int16 field as Integer.
    ''' </summary>
    Public Property Number() As Integer
        Get
            Return valnumber ' mypos + 1
        End Get
        Set(value As Integer)
            valnumber = value
        End Set
    End Property

    ''' <summary>
    ''' RDM input switch. GetProperties offers it only in the physIN layout.
    ''' </summary>
    Public Property RDMIn_Enable() As onoff
        Get
            Return valRDMIn_Enable
        End Get
        Set(value As onoff)
            valRDMIn_Enable = value
        End Set
    End Property

    ''' <summary>
    ''' RDM output switch. It is offered only in the physOUT layout, where switching it on adds the
    ''' discovery row on the next refresh.
    ''' </summary>
    Public Property RDMOut_Enable() As onoff
        Get
            Return valRDMOut_Enable
        End Get
        Set(value As onoff)
            valRDMOut_Enable = value
        End Set
    End Property


    ''' <summary>
    ''' Discovery switch. It is offered only while RDM output is on and the port is physOUT.
    ''' </summary>
    Public Property RDM_Discovery_Enable() As onoff
        Get
            Return valRDM_Discovery_Enable
        End Get
        Set(value As onoff)
            valRDM_Discovery_Enable = value
        End Set
    End Property


    ''' <summary>
    ''' Derived configuration, recomputed on every read. Out 1 with In 0 gives physOUT, Out 0 or Out
    ''' 2 with In 1 gives physIN, and every other pair gives not_available, In 2 and Out 2 with In 0
    ''' included. Each read also rewrites valDmxConfig_en.
    ''' </summary>
    <DefaultValue(0)>
    Public Property DMXConfig() As DMX_Config
        Get
            If valDMXOutConfig = 0 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.not_available
                valDmxConfig_en = DMX_Config_en.not_available
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.physOUT
                valDmxConfig_en = DMX_Config_en.physOUT
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.not_available ' virtOUT
                valDmxConfig_en = DMX_Config_en.not_available ' virtOUT
            ElseIf valDMXOutConfig = 0 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.physIN
                valDmxConfig_en = DMX_Config_en.physIN
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.not_available ' physOUT
                valDmxConfig_en = DMX_Config_en.not_available ' physOUT
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.physIN
                valDmxConfig_en = DMX_Config_en.physIN
            ElseIf valDMXOutConfig = 0 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM
                valDmxConfig_en = DMX_Config_en.not_available ' RDM
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM+Out
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+Out
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM+Out
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+Out
            Else
                valDmxConfig = DMX_Config.not_available ' RDM+physOUT
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+physOUT
            End If

            Return valDmxConfig
        End Get
        Set(value As DMX_Config)
            ' Writes codes that read back as the same value. physIN stores In 1 and Out 2, which
            ' the getter maps back to physIN. physOUT stores In 0 and Out 1. Any other value
            ' clears both codes, so the next read yields not_available.
            valDmxConfig = value
            If valDmxConfig = DMX_Config.not_available Then
                valDMXInConfig = 0
                valDMXOutConfig = 0
            ElseIf valDmxConfig = DMX_Config.physOUT Then
                valDMXInConfig = 0
                valDMXOutConfig = 1
            ElseIf valDmxConfig = DMX_Config.physIN Then
                valDMXInConfig = 1
                valDMXOutConfig = 2
            Else
                valDMXInConfig = 0
                valDMXOutConfig = 0
            End If

        End Set
    End Property

    ''' <summary>
    ''' English-enum counterpart of DMXConfig, using the same table. Whichever configuration
    ''' descriptor GetProperties adds determines which of the two the grid edits.
    ''' </summary>
    <DefaultValue(0)>
    Public Property DMXConfig_en() As DMX_Config_en
        Get
            If valDMXOutConfig = 0 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.not_available
                valDmxConfig_en = DMX_Config_en.not_available
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.physOUT
                valDmxConfig_en = DMX_Config_en.physOUT
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 0 Then
                valDmxConfig = DMX_Config.not_available ' virtOUT
                valDmxConfig_en = DMX_Config_en.not_available ' virtOUT
            ElseIf valDMXOutConfig = 0 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.physIN
                valDmxConfig_en = DMX_Config_en.physIN
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.not_available ' physOUT
                valDmxConfig_en = DMX_Config_en.not_available ' physOUT
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 1 Then
                valDmxConfig = DMX_Config.physIN
                valDmxConfig_en = DMX_Config_en.physIN
            ElseIf valDMXOutConfig = 0 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM
                valDmxConfig_en = DMX_Config_en.not_available ' RDM
            ElseIf valDMXOutConfig = 1 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM+Out
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+Out
            ElseIf valDMXOutConfig = 2 And valDMXInConfig = 2 Then
                valDmxConfig = DMX_Config.not_available ' RDM+Out
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+Out
            Else
                valDmxConfig = DMX_Config.not_available ' RDM+physOUT
                valDmxConfig_en = DMX_Config_en.not_available ' RDM+physOUT
            End If

            Return valDmxConfig_en
        End Get
        Set(value As DMX_Config_en)
            ' Converts by underlying number, so DMX_Config_en and DMX_Config must keep matching
            ' numeric values for the table below to pick the right codes.
            valDmxConfig = CType(value, DMX_Config)
            If valDmxConfig = DMX_Config.not_available Then
                valDMXInConfig = 0
                valDMXOutConfig = 0
            ElseIf valDmxConfig = DMX_Config.physOUT Then
                valDMXInConfig = 0
                valDMXOutConfig = 1
            ElseIf valDmxConfig = DMX_Config.physIN Then
                valDMXInConfig = 1
                valDMXOutConfig = 2
            Else
                valDMXInConfig = 0
                valDMXOutConfig = 0
            End If

        End Set
    End Property

    ''' <summary>
    ''' Raw output timeout with no range check here. The grid descriptor limits edits to 0..10.
    ''' </summary>
    Public Property DMXOutTimeout() As Byte
        Get
            Return valDMXOutTimeout
        End Get
        Set(value As Byte)
            valDMXOutTimeout = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the live array rather than a copy, so changes through the returned array change this
    ''' port directly. The list row reads indices 0..14, so any array assigned here needs at least
    ''' fifteen elements.
    ''' </summary>
    <DefaultValue(0)>
    Public Property DMXOutUniverse() As Integer()
        Get
            Return valDMXOutUniverse
        End Get
        Set(value As Integer())
            valDMXOutUniverse = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the object itself. The remove row writes into its Value member instead of replacing
    ''' it, so the port keeps the same object.
    ''' </summary>
    Public Property RemoveConfig() As RemoveConfig
        Get
            Return valRemoveConfig
        End Get
        Set(value As RemoveConfig)
            valRemoveConfig = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the object itself. The add row writes into its Value member, so the port keeps the
    ''' same object.
    ''' </summary>
    Public Property AddConfig() As AddConfig
        Get
            Return valAddConfig
        End Get
        Set(value As AddConfig)
            valAddConfig = value
        End Set
    End Property

    ''' <summary>
    ''' Merge object. Its row replaces it with the edited value.
    ''' </summary>
    Public Property DMXOutMerge() As RMMergeConfig
        Get
            Return valDMXOutMerge
        End Get
        Set(value As RMMergeConfig)
            valDMXOutMerge = value
        End Set
    End Property

    Public Property DMXOutPatchFlags() As Patch_Flags
        Get
            Return valDMXOutPatchFlags
        End Get
        Set(value As Patch_Flags)
            valDMXOutPatchFlags = value
        End Set
    End Property

    Public Property DMXOutMode() As off_hold_backup
        Get
            Return valDMXOutMode
        End Get
        Set(value As off_hold_backup)
            valDMXOutMode = value
        End Set
    End Property

    ''' <summary>
    ''' The descriptor converts with CByte before calling this setter, so a number outside 0..255
    ''' already fails there with an OverflowException.
    ''' </summary>
    Public Property DMXOutStartcode() As Byte
        Get
            Return valDMXOutStartcode
        End Get
        Set(value As Byte)
            If value < 0 Or value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Startcode, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
            valDMXOutStartcode = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts 2..512. Anything else throws ArgumentOutOfRangeException naming the resource
    ''' parameter and the allowed range. For example, 1 and 513 throw, while 24 is stored.
    ''' </summary>
    Public Property DMXOutProt_len() As Integer
        Get
            Return valDMXOutProt_len
        End Get
        Set(value As Integer)
            If value < 2 Or value > 512 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "2..512")
            valDMXOutProt_len = value
        End Set
    End Property

    ''' <summary>
    ''' Revision 51 accepts 9..4200, and every other revision 0..999. Only value.Value is checked,
    ''' so a break of 1000 is stored on revision 51 and refused otherwise.
    ''' </summary>
    Public Property DMXOutBreak_lengthRM() As TimeUnitConfig3
        Get
            Return valDMXOutBreak_lengthRM
        End Get
        Set(value As TimeUnitConfig3)
            If Val(Revision) = 51 Then
                If value.Value < 9 Or value.Value > 4200 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "9..4200")
                valDMXOutBreak_lengthRM = value
            Else
                If value.Value < 0 Or value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
                valDMXOutBreak_lengthRM = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' MAB accepts 1..4200 on revision 51 and 0..999 otherwise, so a value of 0 is refused only on
    ''' revision 51.
    ''' </summary>
    Public Property DMXOutMAB_lengthRM() As TimeUnitConfig3
        Get
            Return valDMXOutMAB_lengthRM
        End Get
        Set(value As TimeUnitConfig3)
            If Val(Revision) = 51 Then
                If value.Value < 1 Or value.Value > 4200 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MAB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "1..4200")
                valDMXOutMAB_lengthRM = value
            Else
                If value.Value < 0 Or value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MAB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
                valDMXOutMAB_lengthRM = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' MBB accepts 0..4200 on revision 51 and 0..999 otherwise, so only the upper bound differs
    ''' between revisions.
    ''' </summary>
    Public Property DMXOutMBB_lengthRM() As TimeUnitConfig3
        Get
            Return valDMXOutMBB_lengthRM
        End Get
        Set(value As TimeUnitConfig3)
            If Val(Revision) = 51 Then
                If value.Value < 0 Or value.Value > 4200 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..4200")
                valDMXOutMBB_lengthRM = value
            Else
                If value.Value < 0 Or value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
                valDMXOutMBB_lengthRM = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' MBSL accepts 0..999 on every revision. Revision is not consulted here.
    ''' </summary>
    Public Property DMXOutMBSL_lengthRM() As TimeUnitConfig3
        Get
            Return valDMXOutMBSL_lengthRM
        End Get
        Set(value As TimeUnitConfig3)
            If value.Value < 0 Or value.Value > 999 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBSL_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            valDMXOutMBSL_lengthRM = value
        End Set
    End Property

    ''' <summary>
    ''' The four multiplier properties widen the byte fields to Integer. Assigning a number above
    ''' 255 narrows back to Byte, which raises OverflowException under Visual Basic's default
    ''' overflow checking.
    ''' </summary>
    Public Property Break_mult() As Integer
        Get
            Return valBreak_mult
        End Get
        Set(value As Integer)
            valBreak_mult = value
        End Set
    End Property
    Public Property MAB_mult() As Integer
        Get
            Return valMAB_mult
        End Get
        Set(value As Integer)
            valMAB_mult = value
        End Set
    End Property
    Public Property MBB_mult() As Integer
        Get
            Return valMBB_mult
        End Get
        Set(value As Integer)
            valMBB_mult = value
        End Set
    End Property
    Public Property MBSL_mult() As Integer
        Get
            Return valMBSL_mult
        End Get
        Set(value As Integer)
            valMBSL_mult = value
        End Set
    End Property

    ''' <summary>
    ''' Input timeout byte. The grid shows it as RM_Timeouts_In, and its row limits edits to 1..10.
    ''' </summary>
    Public Property DMXInTimeout() As Byte
        Get
            Return valDMXInTimeout
        End Get
        Set(value As Byte)
            valDMXInTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Negative values are stored as 0 instead of throwing, e.g. -5 becomes 0. The upper limit
    ''' depends on the protocol and is enforced by the per-protocol rows before they call this
    ''' setter.
    ''' </summary>
    <DefaultValue(0I)>
    Public Property NetTXUniverse() As Integer
        Get
            Return valNetTXUniverse
        End Get
        Set(ByVal value As Integer)
            If value >= 0 Then
                valNetTXUniverse = value
            Else
                valNetTXUniverse = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Priority with no range check here. Descriptor_NetTXPriority enforces 0..200.
    ''' </summary>
    <DefaultValue(0I)>
    Public Property NetTXPriority() As Integer
        Get
            Return valNetTXPriority
        End Get
        Set(value As Integer)
            valNetTXPriority = value
        End Set
    End Property

    ''' <summary>
    ''' Transmit mode. Only the byte constructor ties it to the universe; this setter stores any
    ''' value.
    ''' </summary>
    Public Property NetTXMode() As off_buffer_direct
        Get
            Return valNetTXMode
        End Get
        Set(value As off_buffer_direct)
            valNetTXMode = value
        End Set
    End Property

    ''' <summary>
    ''' Summary text in German or English, according to the program setting. physIN reads as
    ''' physical in with virtual out, physOUT as physical out, and anything else as not available.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim s As String = String.Empty

        ' German uses valDmxConfig and every other language valDmxConfig_en. Both caches are
        ' refreshed together, so they agree after any configuration read.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            If valDmxConfig = DMX_Config.physIN Then
                s = "Physikalischer IN, virtueller OUT"
            ElseIf valDmxConfig = DMX_Config.physOUT Then
                s = "Physikalischer OUT"
            Else
                s = "nicht verfuegbar"
            End If
        Else
            If valDmxConfig_en = DMX_Config_en.physIN Then
                s = "physical IN, virtual OUT"
            ElseIf valDmxConfig_en = DMX_Config_en.physOUT Then
                s = "physical OUT"
            Else
                s = "not available"
            End If
        End If

        Return s

    End Function

    ''' <summary>
    ''' The pass-through members call TypeDescriptor with noCustomTypeDesc set to True. This returns
    ''' the reflection-based defaults and avoids calling back into this class's own descriptor
    ''' methods.
    ''' </summary>
    Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' The parameterless overload forwards Nothing, so both overloads return the same dynamic list.
    ''' </summary>
    Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return Me.GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Builds the grid rows for the current state, ignoring the attribute filter. A fresh
    ''' descriptor set is created on every call, so attributes read from program settings reflect
    ''' their value at that moment.
    ''' </summary>
    Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

        Dim newprops As New PropertyDescriptorCollection(Nothing)

        ' Picks the German or English configuration row, which edit DMXConfig or DMXConfig_en
        ' respectively. Exactly one of them is added.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            newprops.Add(New Descriptor_DMX_Config)
        Else
            newprops.Add(New Descriptor_DMX_Config_en)
        End If

        ' Revision 51 adds nothing further, so such a port shows only its configuration row. Every
        ' other revision gets the layouts below, a non-numeric text included, since Val turns it
        ' into 0.
        Select Case CInt(Val(Revision))
            Case 51

            Case Else

                ' OUT gewählt
                Select Case True
                    ' Select Case True runs the first branch whose condition holds. Each condition
                    ' reads DMXConfig, which refreshes the cached enums. A not_available port
                    ' matches neither branch and keeps only the configuration row.
                    Case DMXConfig = DMX_Config.physOUT
                        newprops.Add(New Descriptor_DMXOut_Timeout)
                        newprops.Add(New Descriptor_DMXOut_Mode)
                        newprops.Add(New Descriptor_DMXOutStartcode)
                        newprops.Add(New Descriptor_DMXOutBreak_lengthRM)
                        newprops.Add(New Descriptor_DMXOutMAB_lengthRM)
                        newprops.Add(New Descriptor_DMXOutMBB_lengthRM)
                        newprops.Add(New Descriptor_DMXOutMBSL_lengthRM)

                        newprops.Add(New Descriptor_DMXOutProt_len)
                        ' Universes
                        newprops.Add(New Descriptor_DMXOutUniverseList)

                        newprops.Add(New Descriptor_DMXOutUniverseAddTest)
                        newprops.Add(New Descriptor_DMXOutUniverseRemove)


                        newprops.Add(New Descriptor_DMXOutMerge)
                        newprops.Add(New Descriptor_DMXOutPatchFlags)

                        newprops.Add(New Descriptor_DMXInTimeout)
                        newprops.Add(New Descriptor_NetTXMode)
                        ' Chooses the transmit-universe row by protocol number. Number 0 gets the
                        ' Art-Net row without priority, 1 to 4 add a priority row, 5 and 6 share
                        ' the GMA row without priority, and any other number adds no universe row.
                        Select Case valNWprot
                            Case 0 '                  Art-Net
                                newprops.Add(New Descriptor_NetTXUniverse_Art)
                            Case 1 '                  AVAB-IPX
                                newprops.Add(New Descriptor_NetTXUniverseAVABIPX)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 2 '                  AVAB-UDP
                                newprops.Add(New Descriptor_NetTXUniverse_AVABUDP)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 4 '                   sACN
                                newprops.Add(New Descriptor_NetTXUniverse_sACN)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 3 '                   Shownet
                                newprops.Add(New Descriptor_NetTXUniverse_Shownet)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 5 '                   GMA
                                newprops.Add(New Descriptor_NetTXUniverse_GMA)
                            Case 6 '                   GMA2
                                newprops.Add(New Descriptor_NetTXUniverse_GMA)
                            Case Else
                        End Select
                        ' RDM output is always offered here, and discovery only while it is on.
                        ' Because the RDM output row requests a full refresh, toggling it rebuilds
                        ' this list.
                        newprops.Add(New Descriptor_RDMOut_Enable)
                        If valRDMOut_Enable = onoff._on Then newprops.Add(New Descriptor_RDM_Discovery_Enable)

                        ' IN gewählt
                    Case DMXConfig = DMX_Config.physIN
                        ' The physIN layout leaves out the start code, timing and slot count rows.
                        ' It keeps the timeouts, universe rows, merge, patch flags and transmit
                        ' settings.
                        newprops.Add(New Descriptor_DMXOut_Timeout)
                        newprops.Add(New Descriptor_DMXOut_Mode)
                        ' Universes
                        newprops.Add(New Descriptor_DMXOutUniverseList)
                        newprops.Add(New Descriptor_DMXOutUniverseAddTest)
                        newprops.Add(New Descriptor_DMXOutUniverseRemove)

                        newprops.Add(New Descriptor_DMXOutMerge)
                        newprops.Add(New Descriptor_DMXOutPatchFlags)

                        newprops.Add(New Descriptor_DMXInTimeout)
                        newprops.Add(New Descriptor_NetTXMode)
                        ' Same protocol switch as in the output layout, so both layouts present
                        ' identical transmit rows.
                        Select Case valNWprot
                            Case 0 '                  Art-Net
                                newprops.Add(New Descriptor_NetTXUniverse_Art)
                            Case 1 ' AVAB-IPX
                                newprops.Add(New Descriptor_NetTXUniverseAVABIPX)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 2 '                  AVAB-UDP
                                newprops.Add(New Descriptor_NetTXUniverse_AVABUDP)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 4 '                   sACN
                                newprops.Add(New Descriptor_NetTXUniverse_sACN)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 3 '                   Shownet
                                newprops.Add(New Descriptor_NetTXUniverse_Shownet)
                                newprops.Add(New Descriptor_NetTXPriority)
                            Case 5 '                   GMA
                                newprops.Add(New Descriptor_NetTXUniverse_GMA)
                            Case 6 '                   GMA2
                                newprops.Add(New Descriptor_NetTXUniverse_GMA)
                            Case Else
                        End Select
                        ' Input ports get the RDM input switch instead of the RDM output and
                        ' discovery rows.
                        newprops.Add(New Descriptor_RDMIn_Enable)

                End Select


        End Select

        Return newprops

    End Function

    ''' <summary>
    ''' Returns this instance, so every descriptor's GetValue and SetValue receive this port as the
    ''' component.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Grid row for RDMIn_Enable. It shares its name and description resources with the RDM output
    ''' row, and GetProperties never adds both to the same list.
    ''' </summary>
    Public Class Descriptor_RDMIn_Enable
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
        End Sub
        ''' <summary>
        ''' Reset is disabled, and ResetValue below is empty, so the grid offers no reset action for
        ''' this row. The other rows follow the same pattern.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Names the port class as the component type the row belongs to.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Casts the component directly, so it must be an LSSMPRMPort_Prot17. GetPropertyOwner
            ' supplies this port when the grid asks.
            Return CType(component, LSSMPRMPort_Prot17).RDMIn_Enable
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' An enum type lets the grid's standard enum conversion offer the onoff members as a
        ''' drop-down.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts the grid value with CInt and relies on implicit conversion to onoff, so the
            ' enum's numeric value is assigned.
            CType(component, LSSMPRMPort_Prot17).RDMIn_Enable = CInt(value)

        End Sub

        ''' <summary>
        ''' Returning False marks the value as not persisted, and the grid shows it in normal rather
        ''' than bold text.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid row for RDMOut_Enable. Its refresh attribute makes the grid call GetProperties again,
    ''' so the discovery row appears or disappears right after an edit.
    ''' </summary>
    Public Class Descriptor_RDMOut_Enable
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the switch that GetProperties also tests when deciding on the discovery row.
            Return CType(component, LSSMPRMPort_Prot17).RDMOut_Enable
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Same CInt conversion into onoff as the input switch.
            CType(component, LSSMPRMPort_Prot17).RDMOut_Enable = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid row for the discovery switch. It exists in the list only while RDM output is on in the
    ''' physOUT layout.
    ''' </summary>
    Public Class Descriptor_RDM_Discovery_Enable
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the switch parsed from bit 6 of the output config byte, or off from the
            ' default constructor.
            Return CType(component, LSSMPRMPort_Prot17).RDM_Discovery_Enable
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigned through CInt like the other switches.
            CType(component, LSSMPRMPort_Prot17).RDM_Discovery_Enable = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' German configuration row. An edit changes the two codes behind DMXConfig, and the refresh
    ''' attribute makes the grid rebuild the list for the new layout.
    ''' </summary>
    Public Class Descriptor_DMX_Config
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads DMXConfig, so displaying this row also recomputes both cached enums.
            Return CType(component, LSSMPRMPort_Prot17).DMXConfig
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Gives the grid the members of the German configuration enum as choices.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DMX_Config)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte turns the chosen enum into its number, which converts implicitly back to
            ' DMX_Config for the setter.
            CType(component, LSSMPRMPort_Prot17).DMXConfig = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English counterpart of the configuration row. GetProperties adds it instead of the German
    ''' one when the language is not German.
    ''' </summary>
    Public Class Descriptor_DMX_Config_en
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads DMXConfig_en, which recomputes both caches the same way as the German getter.
            Return CType(component, LSSMPRMPort_Prot17).DMXConfig_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DMX_Config_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Goes through DMXConfig_en, whose setter maps the value by its underlying number.
            CType(component, LSSMPRMPort_Prot17).DMXConfig_en = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output timeout row, shown as the RM_Timeouts_Out enum while the port stores a plain byte.
    ''' </summary>
    Public Class Descriptor_DMXOut_Timeout
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Timeout", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-Out Timeout")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Casts the byte to the enum. A stored number without a matching member shows as that
            ' number.
            Return CType(CType(component, LSSMPRMPort_Prot17).DMXOutTimeout, RM_Timeouts_Out)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(RM_Timeouts_Out)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Accepts 0..10 before narrowing with CByte. The comparison is done on Object, so it
            ' relies on late-bound numeric comparison of whatever value the grid passes.
            If value < 0 Or value > 10 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            CType(component, LSSMPRMPort_Prot17).DMXOutTimeout = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Read-only summary row listing the receive universes as text.
    ''' </summary>
    Public Class Descriptor_DMXOutUniverseList
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("RX Universes ", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("RX Universes ")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        ''' <summary>
        ''' Joins every positive universe with commas and drops the trailing comma. Entries 3, 0 and
        ''' 7 with the rest zero give "3,7", and all zeros give an empty string.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim s As String = String.Empty

            For i As Int16 = 0 To 14
                Dim _res As Int32 = CType(component, LSSMPRMPort_Prot17).DMXOutUniverse(i)
                If _res > 0 Then s = s & _res.ToString & ","
            Next
            If s.Equals(String.Empty) Then
                Return String.Empty
            Else
                Return s.Remove(s.Length - 1, 1)
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Marked read-only, so the grid shows the joined text without allowing edits, and
                ' the empty SetValue below has no effect.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' A string type makes the grid show the joined list as plain text.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Row whose value is the port's RemoveConfig object. Edits go into that object's Value member.
    ''' </summary>
    Public Class Descriptor_DMXOutUniverseRemove
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Remove RX Universe(s) ", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Remove RX Universe(s) ")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the object itself, so the grid displays it through that type's own
            ' presentation.
            Return CType(component, LSSMPRMPort_Prot17).RemoveConfig
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(RemoveConfig)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes CInt of the edited value into the existing object's Value member. The port
            ' keeps the same object.
            CType(component, LSSMPRMPort_Prot17).RemoveConfig.Value = CInt(value)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row whose value is the port's AddConfig object. Edits go into that object's Value member.
    ''' </summary>
    Public Class Descriptor_DMXOutUniverseAddTest
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Add RX Universe ", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Add RX Universe ")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).AddConfig
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(AddConfig)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes CInt of the edited value into the existing object's Value member, mirroring
            ' the remove row.
            CType(component, LSSMPRMPort_Prot17).AddConfig.Value = CInt(value)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Merge row. An edit replaces the port's merge object with the value the grid hands back.
    ''' </summary>
    Public Class Descriptor_DMXOutMerge
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Merge", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-Out Merge")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).DMXOutMerge
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(RMMergeConfig)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct cast, so the value must already be an RMMergeConfig, or the cast throws.
            CType(component, LSSMPRMPort_Prot17).DMXOutMerge = CType(value, RMMergeConfig)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Patch flags row. The flag enum type drives how the grid presents and edits the value.
    ''' </summary>
    Public Class Descriptor_DMXOutPatchFlags
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Patch Flags", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-Out Patch Flags")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).DMXOutPatchFlags
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Patch_Flags)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct cast to Patch_Flags. Unknown bits pass through unchanged.
            CType(component, LSSMPRMPort_Prot17).DMXOutPatchFlags = CType(value, Patch_Flags)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Start code row. Besides the Data category it carries a second CategoryAttribute, read from
    ''' Mainform.Programmeinstellungen.Name_MA each time GetProperties creates the descriptor.
    ''' </summary>
    Public Class Descriptor_DMXOutStartcode
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Startcode", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-Out Startcode"), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).DMXOutStartcode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' A Byte type lets the grid parse typed text into a byte before SetValue.
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte fails with an OverflowException for numbers outside 0..255 before the port
            ' setter runs.
            CType(component, LSSMPRMPort_Prot17).DMXOutStartcode = CByte(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Slot count row. The name is a fixed literal, but the description comes from resources.
    ''' </summary>
    Public Class Descriptor_DMXOutProt_len
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Protlen", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Prot_len), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).DMXOutProt_len
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Passes CInt of the value to the port property, whose 2..512 check raises the error
            ' for bad input.
            CType(component, LSSMPRMPort_Prot17).DMXOutProt_len = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Break timing row. Validation happens in the port property, which picks the range by
    ''' Revision.
    ''' </summary>
    Public Class Descriptor_DMXOutBreak_lengthRM
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_Break_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Break_length), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the timing object itself for the grid to present.
            Return (CType(component, LSSMPRMPort_Prot17).DMXOutBreak_lengthRM)

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The TimeUnitConfig3 type decides how the grid shows and edits the timing value.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(TimeUnitConfig3)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Casts to TimeUnitConfig3 and assigns through the validating setter, so an
            ' out-of-range Value throws before it is stored.
            CType(component, LSSMPRMPort_Prot17).DMXOutBreak_lengthRM = CType(value, TimeUnitConfig3)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' MAB timing row. Its range is checked by the port setter according to Revision.
    ''' </summary>
    Public Class Descriptor_DMXOutMAB_lengthRM
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_MAB_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_MAB_length), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (CType(component, LSSMPRMPort_Prot17).DMXOutMAB_lengthRM)

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(TimeUnitConfig3)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns through the validating MAB setter.
            CType(component, LSSMPRMPort_Prot17).DMXOutMAB_lengthRM = CType(value, TimeUnitConfig3)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' MBB timing row. Its range is checked by the port setter according to Revision.
    ''' </summary>
    Public Class Descriptor_DMXOutMBB_lengthRM
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_MBB_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_MBB_length), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (CType(component, LSSMPRMPort_Prot17).DMXOutMBB_lengthRM)

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(TimeUnitConfig3)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns through the validating MBB setter.
            CType(component, LSSMPRMPort_Prot17).DMXOutMBB_lengthRM = CType(value, TimeUnitConfig3)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' MBSL timing row. Unlike the other timing rows, its name and description are a fixed German
    ''' literal, not resource strings.
    ''' </summary>
    Public Class Descriptor_DMXOutMBSL_lengthRM
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out MBSL Länge", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-Out MBSL Länge"), New CategoryAttribute(Mainform.Programmeinstellungen.Name_MA)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (CType(component, LSSMPRMPort_Prot17).DMXOutMBSL_lengthRM)

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(TimeUnitConfig3)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns through the MBSL setter, which applies 0..999 on every revision.
            CType(component, LSSMPRMPort_Prot17).DMXOutMBSL_lengthRM = CType(value, TimeUnitConfig3)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Input timeout row. Its GetValue checks the component type and returns Nothing for anything
    ''' else, which the other rows do not do.
    ''' </summary>
    Public Class Descriptor_DMXInTimeout
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-In Timeout", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("DMX-In Timeout")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If TypeOf component Is LSSMPRMPort_Prot17 Then
                ' Casts the stored byte to RM_Timeouts_In for display.
                Return CType(CType(component, LSSMPRMPort_Prot17).DMXInTimeout, RM_Timeouts_In)
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(RM_Timeouts_In)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Accepts 1..10, so 0 is refused here while the output timeout row accepts it.
            If value < 1 Or value > 10 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")

            CType(component, LSSMPRMPort_Prot17).DMXInTimeout = CByte(value)


        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row for protocol number 1, limited to 0..12.
    ''' </summary>
    Public Class Descriptor_NetTXUniverseAVABIPX
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (AVABIPX)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Zero is accepted here. If a zero universe is read back by the byte constructor,
            ' transmit mode is forced off.
            If value < 0 Or value > 12 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..12")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row for protocol number 2, limited to 0..32.
    ''' </summary>
    Public Class Descriptor_NetTXUniverse_AVABUDP
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (AVABUDP)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Checks 0..32 before delegating to the port setter.
            If value < 0 Or value > 32 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row for protocol number 4, with the widest range, up to 65279.
    ''' </summary>
    Public Class Descriptor_NetTXUniverse_sACN
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (sACN)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The comparison admits values from 0 up to 65279.
            If value < 0 Or value > 65279 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row for protocol number 3, limited to 1..36, so 0 is refused.
    ''' </summary>
    Public Class Descriptor_NetTXUniverse_Shownet
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (Shownet)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Checks 1..36 before delegating to the port setter.
            If value < 1 Or value > 36 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..36")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row for protocol number 0, limited to 1..255.
    ''' </summary>
    Public Class Descriptor_NetTXUniverse_Art
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (Artnet)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns NetTXUniverse as stored, 0 included.
            If CType(component, LSSMPRMPort_Prot17).NetTXUniverse > 0 Then
                Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
            Else
                Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
            End If

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Checks 1..255 before delegating, so a zero universe cannot be entered through this
            ' row.
            If value < 1 Or value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..255")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit universe row shared by protocol numbers 5 and 6, limited to 1..256.
    ''' </summary>
    Public Class Descriptor_NetTXUniverse_GMA
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Universe (GMA)", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Universe")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Checks 1..256 before delegating to the port setter.
            If value < 1 Or value > 256 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            CType(component, LSSMPRMPort_Prot17).NetTXUniverse = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Priority row, offered for protocol numbers 1 to 4.
    ''' </summary>
    Public Class Descriptor_NetTXPriority
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Priority", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("Net TX Priority")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXPriority
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Accepts 0..200 before storing through the unchecked port property.
            If value < 0 Or value > 200 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..200")
            CType(component, LSSMPRMPort_Prot17).NetTXPriority = CInt(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Transmit mode row. Unlike most rows it has no refresh attribute, so changing it does not
    ''' rebuild the list.
    ''' </summary>
    Public Class Descriptor_NetTXMode
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("Net TX Mode ", New Attribute() {CategoryAttribute.Data, New DescriptionAttribute("Net TX Mode ")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).NetTXMode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(off_buffer_direct)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct enum cast. Unlike the byte constructor, setting the mode here does not look
            ' at the universe.
            CType(component, LSSMPRMPort_Prot17).NetTXMode = CType(value, off_buffer_direct)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output mode row, also without a refresh attribute, so editing it leaves the row list
    ''' unchanged.
    ''' </summary>
    Public Class Descriptor_DMXOut_Mode
        Inherits PropertyDescriptor

        Sub New()
            MyBase.New("DMX-Out Mode", New Attribute() {CategoryAttribute.Data, New DescriptionAttribute("DMX-Out Mode")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort_Prot17).DMXOutMode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(off_hold_backup)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct cast to off_hold_backup, stored without any range check.
            CType(component, LSSMPRMPort_Prot17).DMXOutMode = CType(value, off_hold_backup)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Class
End Namespace
