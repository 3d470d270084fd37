Namespace Protocol

    ''' <summary>
    ''' One DMX port of a device. It implements ICustomTypeDescriptor so the property grid lists
    ''' only the rows that fit the port mode and network protocol. The nested descriptor classes map
    ''' each row to one property.
    ''' </summary>
    <Serializable()> _
    <System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
    Public Class LSSMPRMPort_Prot17_MG1
        Implements System.ComponentModel.ICustomTypeDescriptor


        ''' <summary>
        ''' Board revision as text. Only the default constructor fills it, and the Revision property
        ''' reads and writes it. Every TimeUnitConfig3 that the data constructor builds receives
        ''' whatever this field holds at that moment.
        ''' </summary>
        Private valRevision As String
        ''' <summary>
        ''' Port index in an Int16. Both constructors copy pos into it, and Number widens it to
        ''' Integer on read. No offset is computed from it, so changing Number never moves where
        ''' this port reads in the block.
        ''' </summary>
        Private valnumber As Int16
        ''' <summary>
        ''' Default buffer of 1501 bytes (indices 0 to 1500). The data constructor replaces it with
        ''' the caller's array.
        ''' </summary>
        Private data(1500) As Byte
        ''' <summary>
        ''' Port index that every offset in the data constructor multiplies by the 76-byte stride.
        ''' It is also passed to AddConfig, RemoveConfig, MG1MergeConfig and the four
        ''' TimeUnitConfig3 objects, so they all locate the same port slice. No property exposes it,
        ''' so it keeps its constructed value.
        ''' </summary>
        Private mypos As Int16
        ''' <summary>
        ''' The default constructor assigns it from its Integer argument. The data constructor
        ''' assigns it from the 16-bit value at offset 14. Both rely on implicit conversion to OEM.
        ''' </summary>
        Private oem As OEM

        ''' <summary>
        ''' Network protocol code. GetProperties reads it on each call to choose the NetTXUniverse
        ''' row and its range, and to decide whether the priority row appears. A change therefore
        ''' takes effect the next time the grid asks for properties.
        ''' </summary>
        Private valNWprot As Byte
        ''' <summary>
        ''' Stored and returned only through NWProt_Send. Neither constructor assigns it, so it
        ''' starts at 0.
        ''' </summary>
        Private valNWprot_send As Byte

        ''' <summary>
        ''' Raw output code, public, and read directly by the mode properties: 0 none, 1 physical, 2
        ''' virtual, as mapped by DMXConfigMG1.
        ''' </summary>
        Public valDMXOutConfig As Byte
        ''' <summary>
        ''' Output timeout kept as a raw Byte. The data constructor reads it from offset 19 and the
        ''' default constructor stores RM_Timeouts_Out.a_1. The grid row casts it to RM_Timeouts_Out
        ''' for display and limits edits to 0..10.
        ''' </summary>
        Private valDMXOutTimeout As Byte

        ''' <summary>
        ''' Merge setting for the output. The data constructor builds it from the shared array and
        ''' port index. The default constructor only sets its DMXOutMergeMG1 member to NO_MERGE.
        ''' </summary>
        Private valDMXOutMergeMG1 As MG1MergeConfig
        ''' <summary>
        ''' Patch flags. The data constructor fills them from a 32-bit read, and the grid row passes
        ''' edits through CInt. The default constructor leaves the field at its type default.
        ''' </summary>
        Private valDMXOutPatchFlags As Patch_Flags
        ''' <summary>
        ''' Output behaviour read from offset 20. The Byte is cast straight to off_hold_backup, so a
        ''' byte with no named member still lands in the field as that number.
        ''' </summary>
        Private valDMXOutMode As off_hold_backup
        ''' <summary>
        ''' Start code byte. The data constructor reads it from offset 21 and the default
        ''' constructor sets 0.
        ''' </summary>
        Private valDMXOutStartcode As Byte
        ''' <summary>
        ''' Protocol length. The DMXOutProt_len setter limits it to 2..512, but both constructors
        ''' write the field directly, so a value read from the block is stored unchecked.
        ''' </summary>
        Private valDMXOutProt_len As Integer
        ''' <summary>
        ''' Break, MAB, MBB and MBSL timing objects. The data constructor builds all four from the
        ''' array. The default constructor sets only the Value of Break (20) and MAB (2). The
        ''' property setters reject any Value outside 0..999.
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
        ''' Multipliers for the four timings, one byte each, read from offsets 30 to 33 of the port
        ''' slice. The Integer properties narrow to Byte on write.
        ''' </summary>
        Private valBreak_mult As Byte
        Private valMAB_mult As Byte
        Private valMBB_mult As Byte
        Private valMBSL_mult As Byte
        ''' <summary>
        ''' Fifteen entries, indices 0 to 14, each read from a 16-bit value in the block.
        ''' </summary>
        Private valDMXOutUniverse(0 To 14) As Integer
        ''' <summary>
        ''' The data constructor builds both from the shared array and port index. The default
        ''' constructor leaves them at their type default.
        ''' </summary>
        Private valAddConfig As AddConfig
        Private valRemoveConfig As RemoveConfig


        ''' <summary>
        ''' Raw input code, public: 1 means physical input in the DMXConfigMG1 mapping, and 0 means
        ''' none.
        ''' </summary>
        Public valDMXInConfig As Byte
        ''' <summary>
        ''' Input timeout byte. The data constructor reads it from offset 83 and the default
        ''' constructor stores RM_Timeouts_In.a_2.
        ''' </summary>
        Private valDMXInTimeout As Byte

        ''' <summary>
        ''' Network transmit universe, a 16-bit read at offset 86. A value of 0 makes the data
        ''' constructor force NetTXMode off, and the NetTXUniverse setter turns negative input into
        ''' 0.
        ''' </summary>
        Private valNetTXUniverse As Integer
        ''' <summary>
        ''' Priority read at offset 88. Only the grid row checks its 0..200 range, and that row
        ''' appears only for protocol codes 1 to 4.
        ''' </summary>
        Private valNetTXPriority As Integer
        ''' <summary>
        ''' Transmit mode, converted implicitly from the byte at offset 84. The data constructor
        ''' then resets it to off when the universe is 0.
        ''' </summary>
        Private valNetTXMode As off_buffer_direct
        ''' <summary>
        ''' Cached mode, in the German and the English enum. The DMXConfigMG1 and DMXConfigMG1_en
        ''' getters recompute both from valDMXOutConfig and valDMXInConfig. ToString reads these
        ''' caches directly, so it shows whatever the last getter or constructor left.
        ''' </summary>
        Private valDmxConfigMG1 As DMX_ConfigMG1
        Private valDmxConfigMG1_en As DMX_ConfigMG1_en
        ''' <summary>
        ''' RDM flags. Out and discovery come from bits 7 and 6 of the output config byte, and in
        ''' comes from bit 7 of the input config byte. The default constructor sets all three off.
        ''' </summary>
        Private valRDMOut_Enable As onoff
        Private valRDMIn_Enable As onoff
        Private valRDM_Discovery_Enable As onoff

        Public strNoMergemode As String = "Kein MergeMode verfuegbar"
        Public strNoMergemode_en As String = "no MergeMode available"
        Public strNoParameter As String = "Parameter nicht verfuegbar"
        Public strNoParameter_en As String = "Parameter not available"

        ''' <summary>
        ''' Builds a port with default settings without a data block. pos selects the role: 0 to 5
        ''' become physical outputs with no input, and 6 and 7 get a physical input and a virtual
        ''' output. boardrev is stored as its decimal text, for example 3 becomes "3". NWProt is
        ''' left at 0.
        ''' </summary>
        Public Sub New(ByVal _oem As Integer, ByVal pos As Int16, ByVal boardrev As Byte)
            ' The offset index and the visible number both start from the same pos, as in the data
            ' constructor.
            mypos = pos
            valnumber = pos
            oem = _oem
            ' The implicit Byte to String conversion here compiles only with Option Strict Off.
            valRevision = boardrev
            valRDMOut_Enable = onoff.off
            valRDM_Discovery_Enable = onoff.off
            ' An enum member is stored in a Byte field here. The grid row casts the byte back to
            ' RM_Timeouts_Out for display.
            valDMXOutTimeout = RM_Timeouts_Out.a_1
            ' Sets all fifteen entries to 0, the value the universe list row treats as unused, so
            ' that row starts out empty.
            For i = 0 To 14
                valDMXOutUniverse(i) = 0
            Next
            ' Written through the merge object's member rather than by building one from a data
            ' block, because this constructor has no block.
            valDMXOutMergeMG1.DMXOutMergeMG1 = MergeMG1.NO_MERGE
            valDMXOutMode = off_hold_backup.off
            valDMXOutStartcode = 0
            ' 512 is the upper limit the DMXOutProt_len setter accepts.
            valDMXOutProt_len = 512
            ' Written to Value directly, so the 0..999 check in the property setters is bypassed;
            ' both numbers lie inside that range. MBB and MBSL are not given a Value here.
            valDMXOutBreak_lengthRM.Value = 20
            valDMXOutMAB_lengthRM.Value = 2
            valBreak_mult = 3
            valMAB_mult = 3
            valMBB_mult = 3
            valMBSL_mult = 0
            ' No Case Else, so for pos outside 0..7 both config fields keep the Byte default of 0.
            Select Case pos
                ' Ports 0 to 5 become output-only ports, so the mapping chain below yields physOUT
                ' for them.
                Case 0, 1, 2, 3, 4, 5
                    valDMXInConfig = DMXPortConfig.not_available
                    valDMXOutConfig = DMXPortConfig.Physical_DMX
                ' Ports 6 and 7 get a physical input with a virtual output. The chain below turns
                ' that into physIN, which ToString shows in English as "physical IN, virtual OUT".
                Case 6, 7
                    valDMXInConfig = DMXPortConfig.Physical_DMX
                    valDMXOutConfig = DMXPortConfig.Virtual_DMX
            End Select
            ' Maps the pair of raw codes to the cached mode in both languages, and the first
            ' matching branch wins. VB's And evaluates both comparisons every time. Example: pos 3
            ' gives in not_available and out Physical_DMX, so the second branch sets physOUT.
            If valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.not_available Then
                valDmxConfigMG1 = DMX_ConfigMG1.not_available
                valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
            ElseIf valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.Physical_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.physOUT
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physOUT
            ElseIf valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.Virtual_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.virtOUT
                valDmxConfigMG1_en = DMX_ConfigMG1_en.virtOUT
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.not_available Then
                valDmxConfigMG1 = DMX_ConfigMG1.physIN
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.Physical_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.physIN
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.Virtual_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.physIN
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
            Else
                valDmxConfigMG1 = DMX_ConfigMG1.not_available
                valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
            End If
            ' Input defaults: RDM in off and RM_Timeouts_In.a_2 as the input timeout.
            valRDMIn_Enable = onoff.off
            valDMXInTimeout = RM_Timeouts_In.a_2
            ' Universe 0 with mode off is the same state the data constructor forces when it reads
            ' a universe of 0.
            valNetTXUniverse = 0
            valNetTXPriority = 0
            valNetTXMode = off_buffer_direct.off

        End Sub

        ''' <summary>
        ''' Reads one port from the device data block. Each port uses a 76-byte stride, so a field
        ''' at base offset b sits at b + pos * 76. For pos 2 the output config byte is at 18 + 152 =
        ''' 170. mypos * 76 is computed as Integer because 76 is an Integer literal, so the Int16
        ''' position cannot overflow here. For pos 7 the highest start offset read is 88 + 532 =
        ''' 620, so the passed array must be at least that long for the chosen pos.
        ''' </summary>
        Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)
            ' Keeps the caller's array itself rather than a copy, since arrays are reference
            ' types. The TimeUnitConfig3, AddConfig, RemoveConfig and MG1MergeConfig constructors
            ' below receive this same array along with the port index.
            data = daten
            ' mypos must be set before any read below, because every offset is computed from it.
            mypos = pos
            valnumber = pos
            ' Read from fixed offset 14, outside the per-port stride, so every port built from the
            ' same block gets the same value.
            oem = Mainform.MakeInt16(data, 14)
            ' Only the low three bits hold the output configuration; bits 7 and 6 of the same byte
            ' carry the RDM flags read next. Example: a byte of &HC1 gives config 1, RDM out on
            ' and discovery on.
            valDMXOutConfig = CType(data(18 + (mypos * 76)) And &H7, Byte)
            ' Masking then shifting by 7 leaves exactly 0 or 1 before the cast to onoff.
            valRDMOut_Enable = CType((data(18 + (mypos * 76)) And &H80) >> 7, onoff)
            valRDM_Discovery_Enable = CType((data(18 + (mypos * 76)) And &H40) >> 6, onoff)
            ' Output timeout byte from offset 19, taken whole with no mask.
            valDMXOutTimeout = data(19 + (mypos * 76))
            ' The CType keeps any byte value, whether or not off_hold_backup names it.
            valDMXOutMode = CType(data(20 + (mypos * 76)), off_hold_backup)
            ' Start code from offset 21. It is stored without going through the DMXOutStartcode
            ' setter.
            valDMXOutStartcode = data(21 + (mypos * 76))
            ' The four timing objects are given the whole array and the port index and pick their
            ' parameter through ParameterTypus.
            valDMXOutBreak_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.Break, valRevision)
            valDMXOutMAB_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MAB, valRevision)
            valDMXOutMBB_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MBB, valRevision)
            valDMXOutMBSL_lengthRM = New TimeUnitConfig3(data, mypos, ParameterTypus.MBSL, valRevision)
            ' The four multipliers follow at offsets 30 to 33, one byte each, in the order Break,
            ' MAB, MBB, MBSL.
            valBreak_mult = data(30 + (mypos * 76))
            valMAB_mult = data(31 + (mypos * 76))
            valMBB_mult = data(32 + (mypos * 76))
            valMBSL_mult = data(33 + (mypos * 76))
            ' Protocol length from offset 34. It goes straight into the field, so the 2..512 rule
            ' of DMXOutProt_len is not applied to block data.
            valDMXOutProt_len = (Mainform.MakeInt16(data, 34 + (mypos * 76)))

            ' Fifteen universe entries, two bytes apart, start at offset 38. Entry i is read at 38
            ' + 2 * i + pos * 76, so for pos 1 entry 14 starts at 38 + 28 + 76 = 142. The bound 14
            ' must match the 0 To 14 array and the loop in the list descriptor.
            For i As Int16 = 0 To 14
                ' i is Int16 and 2 is an Integer literal, so i * 2 is computed as Integer. The
                ' largest step added here is 28.
                valDMXOutUniverse(i) = Mainform.MakeInt16(data, 38 + (i * 2) + (mypos * 76))
            Next
            ' The Add, Remove and merge objects are built from the same array and port index as
            ' the timing objects. Each receives mypos, not valnumber.
            valAddConfig = New AddConfig(data, mypos)
            valRemoveConfig = New RemoveConfig(data, mypos)
            valDMXOutMergeMG1 = New MG1MergeConfig(data, mypos)
            ' Patch flags come from a 32-bit read at offset 74 of the port slice.
            valDMXOutPatchFlags = Mainform.MakeInt32(data, 74 + (mypos * 76))
            ' The input byte follows the output byte's layout: low three bits for the
            ' configuration, bit 7 for RDM in. No discovery bit is read from it.
            valDMXInConfig = CType(data(82 + (mypos * 76)) And &H7, Byte)
            valRDMIn_Enable = CType((data(82 + (mypos * 76)) And &H80) >> 7, onoff)
            ' Input timeout byte from offset 83, stored whole.
            valDMXInTimeout = data(83 + (mypos * 76))
            ' Transmit mode from offset 84, converted implicitly from Byte to off_buffer_direct.
            ' It may be overridden two steps later.
            valNetTXMode = data(84 + (mypos * 76))
            ' Transmit universe from offset 86. It is written to the field directly, so the
            ' negative clamp in the NetTXUniverse setter does not run.
            valNetTXUniverse = Mainform.MakeInt16(data, 86 + (mypos * 76))
            ' A stored universe of 0 forces the transmit mode off, whatever offset 84 held. This
            ' check has to stay after the mode read at offset 84, or the raw byte would overwrite
            ' it.
            If valNetTXUniverse = 0 Then valNetTXMode = off_buffer_direct.off
            ' Priority from offset 88, with no range check. The grid row's 0..200 limit applies
            ' only to edits.
            valNetTXPriority = Mainform.MakeInt16(data, 88 + (mypos * 76))
            ' Same pair-to-mode chain as in the default constructor, except for physical in with
            ' physical out. Example: a port with a physical input and a virtual output reaches the
            ' sixth test and becomes physIN.
            If valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.not_available Then
                valDmxConfigMG1 = DMX_ConfigMG1.not_available
                valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
            ElseIf valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.Physical_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.physOUT
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physOUT
            ElseIf valDMXInConfig = DMXPortConfig.not_available And valDMXOutConfig = DMXPortConfig.Virtual_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.virtOUT
                valDmxConfigMG1_en = DMX_ConfigMG1_en.virtOUT
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.not_available Then
                valDmxConfigMG1 = DMX_ConfigMG1.physIN
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.Physical_DMX Then
                ' Here a physical input combined with a physical output yields not_available,
                ' which differs from the default constructor's mapping of the same pair.
                valDmxConfigMG1 = DMX_ConfigMG1.not_available
                valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
            ElseIf valDMXInConfig = DMXPortConfig.Physical_DMX And valDMXOutConfig = DMXPortConfig.Virtual_DMX Then
                valDmxConfigMG1 = DMX_ConfigMG1.physIN
                valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
            Else
                valDmxConfigMG1 = DMX_ConfigMG1.not_available
                valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
            End If
        End Sub

        ''' <summary>
        ''' Board revision text. Only the default constructor fills it, and the setter stores any
        ''' string it is given.
        ''' </summary>
        Public Property Revision() As String
            Get
                Return valRevision
            End Get
            Set(ByVal value As String)
                valRevision = value
            End Set
        End Property

        ''' <summary>
        ''' Protocol code that GetProperties uses to pick the NetTXUniverse row and decide whether
        ''' priority is shown. Neither constructor assigns it, so it stays 0 and the Artnet row is
        ''' offered until a caller sets it.
        ''' </summary>
        Public Property NWProt() As Byte
            Get
                Return valNWprot
            End Get
            Set(ByVal value As Byte)
                ' Setting the code does not rebuild the grid by itself. The rows change on the
                ' next GetProperties call.
                valNWprot = value
            End Set
        End Property

        Public Property NWProt_Send() As Byte
            Get
                Return valNWprot_send
            End Get
            Set(ByVal value As Byte)
                valNWprot_send = value
            End Set
        End Property

        ''' <summary>
        ''' Integer in, Int16 field, so only values in the Int16 range fit. Both constructors set it
        ''' to pos.
        ''' </summary>
        Public Property Number() As Integer
            Get
                ' The Int16 field widens to Integer on read.
                Return valnumber
            End Get
            Set(ByVal value As Integer)
                valnumber = value
            End Set
        End Property

        ''' <summary>
        ''' Stored flag with no check. The data constructor fills it from bit 7 of the input config
        ''' byte.
        ''' </summary>
        Public Property RDMIn_Enable() As onoff
            Get
                Return valRDMIn_Enable
            End Get
            Set(ByVal value As onoff)
                valRDMIn_Enable = value
            End Set
        End Property

        ''' <summary>
        ''' Stored flag with no check. The data constructor fills it from bit 7 of the output config
        ''' byte.
        ''' </summary>
        Public Property RDMOut_Enable() As onoff
            Get
                Return valRDMOut_Enable
            End Get
            Set(ByVal value As onoff)
                valRDMOut_Enable = value
            End Set
        End Property

        ''' <summary>
        ''' Stored flag with no check. The data constructor fills it from bit 6 of the output config
        ''' byte.
        ''' </summary>
        Public Property RDM_Discovery_Enable() As onoff
            Get
                Return valRDM_Discovery_Enable
            End Get
            Set(ByVal value As onoff)
                valRDM_Discovery_Enable = value
            End Set
        End Property

        ''' <summary>
        ''' Derived from the raw config codes on every read, so direct writes to the public
        ''' valDMXOutConfig and valDMXInConfig fields show up here. Five pairs have a named mode:
        ''' out 0 with in 0, out 1 with in 0, out 2 with in 0, and out 0 or 2 with in 1. Every
        ''' other pair, including codes above 2, reads as not_available. The getter also rewrites
        ''' both cached mode fields, which ToString and GetProperties depend on.
        ''' </summary>
        <System.ComponentModel.DefaultValue(DMX_ConfigMG1.not_available)> _
        Public Property DMXConfigMG1() As DMX_ConfigMG1
            Get
                ' Tests the raw codes in a fixed order. Example: out 1 with in 0 matches the
                ' second test and yields physOUT. Out 1 with in 1 passes the first four tests and
                ' yields not_available at the fifth.
                If valDMXOutConfig = 0 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physOUT
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physOUT
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.virtOUT
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.virtOUT
                ElseIf valDMXOutConfig = 0 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physIN
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physIN
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
                ElseIf valDMXOutConfig = 0 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                Else
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                End If
                Return valDmxConfigMG1
            End Get
            Set(ByVal value As DMX_ConfigMG1)
                ' Stores the chosen mode, then writes the raw codes that the getter maps back to
                ' it. Round trip: physOUT sets out 1 and in 0, which the getter reads as physOUT
                ' again. physIN sets out 0 and in 1, so a port that had out 2 and in 1 drops its
                ' virtual output code. The English cache stays unchanged until a getter runs.
                valDmxConfigMG1 = value
                If valDmxConfigMG1 = DMX_ConfigMG1.not_available Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 0
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.physOUT Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 1
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.virtOUT Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 2
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.physIN Then
                    valDMXInConfig = 1
                    valDMXOutConfig = 0
                Else
                    valDMXInConfig = 0
                    valDMXOutConfig = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' English twin of DMXConfigMG1. It works from the same raw config codes and recomputes
        ''' both caches on every read.
        ''' </summary>
        <System.ComponentModel.DefaultValue(DMX_ConfigMG1_en.not_available)> _
        Public Property DMXConfigMG1_en() As DMX_ConfigMG1_en
            Get
                ' Same tests in the same order as the DMXConfigMG1 getter. The two getters must
                ' stay identical, or the German and English rows would disagree for the same
                ' codes.
                If valDMXOutConfig = 0 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physOUT
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physOUT
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 0 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.virtOUT
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.virtOUT
                ElseIf valDMXOutConfig = 0 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physIN
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 1 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.physIN
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN
                ElseIf valDMXOutConfig = 0 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 1 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                ElseIf valDMXOutConfig = 2 And valDMXInConfig = 2 Then
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                Else
                    valDmxConfigMG1 = DMX_ConfigMG1.not_available
                    valDmxConfigMG1_en = DMX_ConfigMG1_en.not_available
                End If
                ' Returns the English cache just written. The German cache is refreshed as a side
                ' effect.
                Return valDmxConfigMG1_en
            End Get
            Set(ByVal value As DMX_ConfigMG1_en)
                ' Stores a DMX_ConfigMG1_en value into the DMX_ConfigMG1 field and then tests it
                ' against DMX_ConfigMG1 members. This works only while both enums give each mode
                ' the same underlying number, so keep the two enums aligned when adding or
                ' reordering members.
                valDmxConfigMG1 = value
                If valDmxConfigMG1 = DMX_ConfigMG1.not_available Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 0
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.physOUT Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 1
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.virtOUT Then
                    valDMXInConfig = 0
                    valDMXOutConfig = 2
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.physIN Then
                    valDMXInConfig = 1
                    valDMXOutConfig = 0
                Else
                    valDMXInConfig = 0
                    valDMXOutConfig = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' No range check here. The output timeout row checks 0..10 before storing.
        ''' </summary>
        Public Property DMXOutTimeout() As Byte
            Get
                Return valDMXOutTimeout
            End Get
            Set(ByVal value As Byte)
                valDMXOutTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the array instance itself, so edits through it change this port directly. The
        ''' list descriptor reads indices 0 to 14, so a replacement array needs at least 15
        ''' elements. Entries of 0 count as unused.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> _
        Public Property DMXOutUniverse() As Integer()
            Get
                Return valDMXOutUniverse
            End Get
            Set(ByVal value As Integer())
                valDMXOutUniverse = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the object itself, and the remove row edits it in place through its Value.
        ''' </summary>
        Public Property RemoveConfig() As RemoveConfig
            Get
                Return valRemoveConfig
            End Get
            Set(ByVal value As RemoveConfig)
                valRemoveConfig = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the object itself, and the add row edits it in place through its Value.
        ''' </summary>
        Public Property AddConfig() As AddConfig
            Get
                Return valAddConfig
            End Get
            Set(ByVal value As AddConfig)
                valAddConfig = value
            End Set
        End Property


        ''' <summary>
        ''' The merge row replaces the object as a whole, with no check.
        ''' </summary>
        Public Property DMXOutMergeMG1() As MG1MergeConfig
            Get
                Return valDMXOutMergeMG1
            End Get
            Set(ByVal value As MG1MergeConfig)
                valDMXOutMergeMG1 = value
            End Set
        End Property

        ''' <summary>
        ''' No check on write. The grid row passes its value through CInt first.
        ''' </summary>
        Public Property DMXOutPatchFlags() As Patch_Flags
            Get
                Return valDMXOutPatchFlags
            End Get
            Set(ByVal value As Patch_Flags)
                valDMXOutPatchFlags = value
            End Set
        End Property

        ''' <summary>
        ''' Stored without a check. The output mode row converts its value through CInt.
        ''' </summary>
        Public Property DMXOutMode() As off_hold_backup
            Get
                Return valDMXOutMode
            End Get
            Set(ByVal value As off_hold_backup)
                valDMXOutMode = value
            End Set
        End Property

        Public Property DMXOutStartcode() As Byte
            Get
                Return valDMXOutStartcode
            End Get
            Set(ByVal value As Byte)
                If ((value < 0) Or (value > 255)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Startcode, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..255")
                Else
                    valDMXOutStartcode = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts 2 to 512; the default constructor starts at 512.
        ''' </summary>
        Public Property DMXOutProt_len() As Integer
            Get
                Return valDMXOutProt_len
            End Get
            Set(ByVal value As Integer)
                ' Example: 1 and 513 throw, while 2 and 512 are stored. When the exception is
                ' thrown, the old length stays in place.
                If ((value < 2) Or (value > 512)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte + "2..512")
                Else
                    valDMXOutProt_len = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Only value.Value is checked, against 0 to 999. The same range applies to the MAB, MBB
        ''' and MBSL lengths below.
        ''' </summary>
        Public Property DMXOutBreak_lengthRM() As TimeUnitConfig3
            Get
                Return valDMXOutBreak_lengthRM
            End Get
            Set(ByVal value As TimeUnitConfig3)
                ' Example: a Value of 1000 throws and the previous object stays, while 999 is
                ' stored. Only the range is checked, not the parameter type inside the object.
                If ((value.Value < 0) Or (value.Value > 999)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte + "0..999")
                Else
                    valDMXOutBreak_lengthRM = value
                End If
            End Set
        End Property

        Public Property DMXOutMAB_lengthRM() As TimeUnitConfig3
            Get
                Return valDMXOutMAB_lengthRM
            End Get
            Set(ByVal value As TimeUnitConfig3)
                If ((value.Value < 0) Or (value.Value > 999)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MAB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte + "0..999")
                Else
                    valDMXOutMAB_lengthRM = value
                End If
            End Set
        End Property

        Public Property DMXOutMBB_lengthRM() As TimeUnitConfig3
            Get
                Return valDMXOutMBB_lengthRM
            End Get
            Set(ByVal value As TimeUnitConfig3)
                If ((value.Value < 0) Or (value.Value > 999)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte + "0..999")
                Else
                    valDMXOutMBB_lengthRM = value
                End If
            End Set
        End Property

        Public Property DMXOutMBSL_lengthRM() As TimeUnitConfig3
            Get
                Return valDMXOutMBSL_lengthRM
            End Get
            Set(ByVal value As TimeUnitConfig3)
                If ((value.Value < 0) Or (value.Value > 999)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBSL_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte + "0..999")
                Else
                    valDMXOutMBSL_lengthRM = value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Integer in, Byte field, so only 0 to 255 fit. The default constructor sets 3 for Break,
        ''' MAB and MBB and 0 for MBSL.
        ''' </summary>
        Public Property Break_mult() As Integer
            Get
                ' The Byte field widens to Integer on read.
                Return valBreak_mult
            End Get
            Set(ByVal value As Integer)
                valBreak_mult = value
            End Set
        End Property
        ''' <summary>
        ''' The data constructor reads it from offset 31. Writes narrow to Byte as in Break_mult.
        ''' </summary>
        Public Property MAB_mult() As Integer
            Get
                Return valMAB_mult
            End Get
            Set(ByVal value As Integer)
                valMAB_mult = value
            End Set
        End Property
        ''' <summary>
        ''' The data constructor reads it from offset 32. Writes narrow to Byte as in Break_mult.
        ''' </summary>
        Public Property MBB_mult() As Integer
            Get
                Return valMBB_mult
            End Get
            Set(ByVal value As Integer)
                valMBB_mult = value
            End Set
        End Property
        ''' <summary>
        ''' The data constructor reads it from offset 33. Writes narrow to Byte as in Break_mult.
        ''' </summary>
        Public Property MBSL_mult() As Integer
            Get
                Return valMBSL_mult
            End Get
            Set(ByVal value As Integer)
                valMBSL_mult = value
            End Set
        End Property

        ''' <summary>
        ''' No check here. The input timeout row limits edits to 1..10.
        ''' </summary>
        Public Property DMXInTimeout() As Byte
            Get
                Return valDMXInTimeout
            End Get
            Set(ByVal value As Byte)
                valDMXInTimeout = value
            End Set
        End Property

        ''' <summary>
        ''' Negative input is clamped to 0 rather than rejected. 0 is also the value at which the
        ''' data constructor forces NetTXMode off. Upper limits depend on the protocol and are
        ''' checked in the NetTXUniverse descriptors, not here.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> _
        Public Property NetTXUniverse() As Integer
            Get
                Return valNetTXUniverse
            End Get
            Set(ByVal value As Integer)
                ' Example: -5 is stored as 0 and 300 as 300.
                If value >= 0 Then
                    valNetTXUniverse = value
                Else : valNetTXUniverse = 0
                End If
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
        Public Property NetTXPriority() As Integer
            Get
                ' No check here. The priority row limits edits to 0..200.
                Return valNetTXPriority
            End Get
            Set(ByVal value As Integer)
                valNetTXPriority = value
            End Set
        End Property

        ''' <summary>
        ''' Setting a mode does not look at NetTXUniverse. Only the data constructor ties mode off
        ''' to a universe of 0.
        ''' </summary>
        Public Property NetTXMode() As off_buffer_direct
            Get
                Return valNetTXMode
            End Get
            Set(ByVal value As off_buffer_direct)
                valNetTXMode = value
            End Set
        End Property

        ''' <summary>
        ''' Text shown for the port row, in the program language at call time. The German branch
        ''' reads valDmxConfigMG1 and the English branch reads valDmxConfigMG1_en. Both setters
        ''' update only the former, so the English text follows a mode change only after one of the
        ''' getters or a constructor has run. In English, physIN reads "physical IN, virtual OUT".
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Every branch below assigns a text, so the empty start value is never returned.
            Dim retString As String = String.Empty
            ' The language is read on every call, so a language switch changes the text on the
            ' next call without touching the port.
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                If valDmxConfigMG1 = DMX_ConfigMG1.physIN Then
                    ' In German, physIN, physOUT and virtOUT each have their own text. Any other
                    ' cached value reads as "nicht verfuegbar".
                    retString = "Physikalischer IN"
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.physOUT Then
                    retString = "Physikalischer OUT"
                ElseIf valDmxConfigMG1 = DMX_ConfigMG1.virtOUT Then
                    retString = "Virtueller OUT"
                Else : retString = "nicht verfuegbar"
                End If
            Else
                ' The English branch tests the English cache, which the setters leave unchanged
                ' until a getter runs.
                If valDmxConfigMG1_en = DMX_ConfigMG1_en.physIN Then
                    retString = "physical IN, virtual OUT"
                ElseIf valDmxConfigMG1_en = DMX_ConfigMG1_en.physOUT Then
                    retString = "physical OUT"
                ElseIf valDmxConfigMG1_en = DMX_ConfigMG1_en.virtOUT Then
                    retString = "virtual OUT"
                Else : retString = "not available"
                End If
            End If
            Return retString
        End Function

#Region "Deskriptoren"
        ''' <summary>
        ''' Grid row for RDM input enable. SetValue passes the chosen value through CInt into the
        ''' onoff property. It uses the same display-name resource as the RDM out row.
        ''' </summary>
        Public Class Descriptor_RDMIn_Enable
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' RefreshProperties.All makes the grid query GetProperties again after an edit, so
                ' mode and protocol changes alter the visible rows. CanResetValue False and an
                ' empty ResetValue give no reset option. ShouldSerializeValue False means the
                ' value is never marked as changed. The other descriptors follow the same pattern.
                MyBase.New(My.Resources.Strings.Name_RDM_Enable, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable) _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            ''' <summary>
            ''' Names the port class, which matches the casts in GetValue and SetValue.
            ''' </summary>
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns the boxed enum, which the grid displays through the onoff type.
                Return CType(component, LSSMPRMPort_Prot17_MG1).RDMIn_Enable
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    ' Declaring onoff lets the grid offer the enum's named values as choices.
                    Return (GetType(onoff))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt turns the boxed enum into an Integer, which converts implicitly back to
                ' onoff on assignment with Option Strict Off.
                CType(component, LSSMPRMPort_Prot17_MG1).RDMIn_Enable = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Grid row for RDM output enable, converted through CInt like the input row.
        ''' </summary>
        Public Class Descriptor_RDMOut_Enable
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_RDM_Enable, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable) _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Reads the flag that the data constructor takes from bit 7 of the output config
                ' byte.
                Return CType(component, LSSMPRMPort_Prot17_MG1).RDMOut_Enable
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(onoff))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                CType(component, LSSMPRMPort_Prot17_MG1).RDMOut_Enable = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Grid row for the RDM discovery flag taken from bit 6 of the output config byte.
        ''' </summary>
        Public Class Descriptor_RDM_Discovery_Enable
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' Uses its own name and description resources, whereas the two enable rows share
                ' one pair.
                MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable) _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).RDM_Discovery_Enable
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(onoff))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt first, then implicit conversion to onoff on assignment.
                CType(component, LSSMPRMPort_Prot17_MG1).RDM_Discovery_Enable = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Read-only mode row in German. SetValue does nothing, so the mode can only be changed in
        ''' code through DMXConfigMG1.
        ''' </summary>
        Public Class Descriptor_DMX_ConfigMG1
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' Shares its display name and description with the English row. GetProperties adds
                ' only one of the two per call, depending on the language.
                MyBase.New(My.Resources.Strings.Name_ConfigMG1, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Config) _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Goes through the getter, so each display recomputes both caches from the raw
                ' codes.
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXConfigMG1
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    ' True makes the grid show the value without an editor.
                    Return True
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(DMX_ConfigMG1))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            ''' <summary>
            ''' Left empty; the grid does not edit a row whose IsReadOnly is True.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' English read-only mode row. It reads DMXConfigMG1_en, which recomputes from the raw
        ''' codes.
        ''' </summary>
        Public Class Descriptor_DMX_ConfigMG1_en
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ConfigMG1, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Config) _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXConfigMG1_en
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    ' PropertyType must be the English enum so that the displayed names come from
                    ' DMX_ConfigMG1_en.
                    Return (GetType(DMX_ConfigMG1_en))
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
        ''' Output timeout row, shown as RM_Timeouts_Out. Input is accepted from 0 to 10 before
        ''' CByte narrows it.
        ''' </summary>
        Public Class Descriptor_DMXOut_Timeout
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' Literal display name and description, unlike the resource strings used by the
                ' RDM and config rows.
                MyBase.New("DMX-Out Timeout", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out Timeout") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' The raw byte is cast to RM_Timeouts_Out so the grid shows the enum's names. The
                ' field itself stays a Byte.
                Return CType(CType(component, LSSMPRMPort_Prot17_MG1).DMXOutTimeout, RM_Timeouts_Out)
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(RM_Timeouts_Out))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            ''' <summary>
            ''' The boxed value is compared late-bound before CByte. Out-of-range input therefore
            ''' raises ArgumentOutOfRangeException rather than OverflowException.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                If ((value < 0) Or (value > 10)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..10")
                Else
                    ' CByte cannot overflow here, because the range test above has already passed.
                    CType(component, LSSMPRMPort_Prot17_MG1).DMXOutTimeout = CByte(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Read-only comma list of the non-zero universe entries. Entries 3, 0, 7 with the rest 0
        ''' give "3,7"; all zeros give an empty string.
        ''' </summary>
        Public Class Descriptor_DMXOutUniverseList
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("RX Universes ", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("RX Universes ") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Builds the text by appending each kept value followed by a comma.
                Dim retStr As String = String.Empty
                For i As Int16 = 0 To 14
                    ' Each pass reads the DMXOutUniverse property again, which returns the same
                    ' array instance every time.
                    Dim val As Integer = CType(component, LSSMPRMPort_Prot17_MG1).DMXOutUniverse(i)
                    ' The test val > 0 also hides any negative entry.
                    If val > 0 Then
                        retStr = retStr & val.ToString & ","
                    End If
                Next
                ' An empty string means no entry passed the test. Remove at index -1 would throw
                ' on it, so it is returned as is.
                If retStr.Equals(String.Empty) Then
                    Return String.Empty
                Else
                    ' Drops the trailing comma the loop leaves after the last entry.
                    Return retStr.Remove(retStr.Length - 1, 1)
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    ' Typed as String because the row shows the joined text, not the array.
                    Return (GetType(String))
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
        ''' Grid row for removing universes. Edits go to Value on the existing RemoveConfig object
        ''' instead of replacing it, so other holders of that object see the change.
        ''' </summary>
        Public Class Descriptor_DMXOutUniverseRemove
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Remove RX Universe(s) ", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Remove RX Universe(s) ") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns the RemoveConfig object, so the grid displays that object rather than a
                ' number.
                Return CType(component, LSSMPRMPort_Prot17_MG1).RemoveConfig
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(RemoveConfig))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt throws InvalidCastException if the grid value cannot be read as a number.
                ' In that case the Value is left as it was.
                CType(component, LSSMPRMPort_Prot17_MG1).RemoveConfig.Value = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Grid row for adding a universe. Like the remove row, it writes Value on the existing
        ''' AddConfig object.
        ''' </summary>
        Public Class Descriptor_DMXOutUniverseAddTest
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Add RX Universe ", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Add RX Universe ") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).AddConfig
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(AddConfig))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Writes Value on the object that the AddConfig property returns, so the port
                ' keeps its existing AddConfig instance.
                CType(component, LSSMPRMPort_Prot17_MG1).AddConfig.Value = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Merge row; SetValue assigns the object from the grid directly with no range check.
        ''' </summary>
        Public Class Descriptor_DMXOutMergeMG1
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("DMX-Out Merge", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out Merge") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMergeMG1
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(MG1MergeConfig))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' The Object is narrowed implicitly to MG1MergeConfig, which throws
                ' InvalidCastException for a value of any other type.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMergeMG1 = value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Patch flags row; the value goes through CInt before it reaches the Patch_Flags property.
        ''' </summary>
        Public Class Descriptor_DMXOutPatchFlags
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("DMX-Out Patch Flags", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out Patch Flags") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutPatchFlags
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Patch_Flags))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt first, then the Integer converts implicitly to Patch_Flags on assignment.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutPatchFlags = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class


        ''' <summary>
        ''' Start code row, typed as Byte.
        ''' </summary>
        Public Class Descriptor_DMXOutStartcode
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' Adds a second, empty CategoryAttribute after CategoryAttribute.Data. The
                ' protocol length and timing rows below do the same.
                MyBase.New("DMX-Out Startcode", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out Startcode"), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns a boxed Byte, matching the Byte PropertyType.
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutStartcode
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Byte))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            ''' <summary>
            ''' CByte throws OverflowException for values outside 0..255 before the property setter
            ''' runs.
            ''' </summary>
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutStartcode = CByte(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Protocol length row; the DMXOutProt_len setter enforces 2..512.
        ''' </summary>
        Public Class Descriptor_DMXOutProt_len
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' Literal display name, but the description comes from a resource.
                MyBase.New("DMX-Out Protlen", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RM_Prot_len), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutProt_len
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                ' CInt first, then the property setter, which throws outside 2..512. Example: 600
                ' raises ArgumentOutOfRangeException and the stored length stays unchanged.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutProt_len = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Break length row; the setter rejects a Value outside 0..999 with
        ''' ArgumentOutOfRangeException, which the grid reports to the user.
        ''' </summary>
        Public Class Descriptor_DMXOutBreak_lengthRM
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' The display name joins a literal prefix with the resource name. The setter uses
                ' the same name resource to label its exception.
                MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_Break_length, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RM_Break_length), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutBreak_lengthRM
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    ' Typed as TimeUnitConfig3, so the grid edits the object through that type
                    ' rather than as a plain number.
                    Return (GetType(TimeUnitConfig3))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                ' The Object is narrowed implicitly to TimeUnitConfig3 before the setter's range
                ' check runs.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutBreak_lengthRM = value

            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' MAB length row, with the same 0..999 check in the setter.
        ''' </summary>
        Public Class Descriptor_DMXOutMAB_lengthRM
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' Built like the break row, with the MAB name and description resources.
                MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_MAB_length, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RM_MAB_length), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMAB_lengthRM
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(TimeUnitConfig3))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                ' Same implicit narrowing and setter check as the break row.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMAB_lengthRM = value

            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' MBB length row, with the same 0..999 check in the setter.
        ''' </summary>
        Public Class Descriptor_DMXOutMBB_lengthRM
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' Built like the break row, with the MBB name and description resources.
                MyBase.New("DMX-Out " & My.Resources.Strings.Name_RM_MBB_length, New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_RM_MBB_length), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMBB_lengthRM
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(TimeUnitConfig3))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMBB_lengthRM = value

            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' MBSL length row, with the same 0..999 check in the setter.
        ''' </summary>
        Public Class Descriptor_DMXOutMBSL_lengthRM
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' Literal display name and description, unlike the resource names used by the
                ' other three timing rows.
                MyBase.New("DMX-Out MBSL Länge", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out MBSL Länge"), _
                    New System.ComponentModel.CategoryAttribute("") _
                }
                )

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMBSL_lengthRM
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(TimeUnitConfig3))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMBSL_lengthRM = value

            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Input timeout row; it accepts 1 to 10, whereas the output timeout also accepts 0.
        ''' </summary>
        Public Class Descriptor_DMXInTimeout
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("DMX-In Timeout", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("DMX-In Timeout") _
                }
                )
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns Nothing for any other component type instead of throwing on the cast.
                If (TypeOf (component) Is LSSMPRMPort_Prot17_MG1) Then
                    ' Cast to RM_Timeouts_In so the grid shows the input timeout names.
                    Return CType(CType(component, LSSMPRMPort_Prot17_MG1).DMXInTimeout, RM_Timeouts_In)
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
                    Return (GetType(RM_Timeouts_In))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Compared late-bound, like the output row, but 0 is rejected here. Example: 0 and
                ' 11 throw, while 1 through 10 are stored after CByte.
                If ((value < 1) Or (value > 10)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "1..10")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).DMXInTimeout = CByte(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

#Region "Art/Shownet/GMA2"
        ''' <summary>
        ''' Universe row for protocol code 1. It accepts 0 to 12, so universe 0 can be set here.
        ''' </summary>
        Public Class Descriptor_NetTXUniverseAVABIPX
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                ' GetProperties adds only one universe row per call, chosen by NWProt; this row is
                ' added for code 1.
                MyBase.New("Net TX Universe (AVABIPX)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Every universe row reads the same NetTXUniverse property; only their SetValue
                ' ranges differ.
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse

            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Late-bound comparison on the boxed value. Example: 12 is stored and 13 throws.
                If ((value < 0) Or (value > 12)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..12")
                Else
                    ' The value is already non-negative at this point, so the setter's clamp to 0
                    ' is never reached from this row.
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Universe row for protocol code 2; it accepts 0 to 32.
        ''' </summary>
        Public Class Descriptor_NetTXUniverse_AVABUDP
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Universe (AVABUDP)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse

            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Example: 0 and 32 are stored, and 33 throws.
                If ((value < 0) Or (value > 32)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..32")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Universe row for protocol code 4; it accepts 0 to 65279.
        ''' </summary>
        Public Class Descriptor_NetTXUniverse_sACN
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Universe (sACN)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Example: 65279 is stored and 65280 throws.
                If ((value < 0) Or (value > 65279)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + " 1..65279")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Universe row for protocol code 3; it accepts 1 to 36 and rejects 0.
        ''' </summary>
        Public Class Descriptor_NetTXUniverse_Shownet
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Universe (Shownet)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Example: 0 throws, 1 and 36 are stored, and 37 throws.
                If ((value < 1) Or (value > 36)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + " 1..36")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Universe row for protocol code 0; it accepts 1 to 255 and rejects 0.
        ''' </summary>
        Public Class Descriptor_NetTXUniverse_Art
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Universe (Artnet)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Dim tester As Integer = CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
                If tester > 0 Then
                    Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
                Else
                    Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
                End If

            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' 0 throws here, yet a universe of 0 can come from the block or from the default
                ' constructor, and GetValue shows it as 0.
                If ((value < 1) Or (value > 255)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + " 1..255")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Universe row shared by protocol codes 5 and 6; it accepts 1 to 256.
        ''' </summary>
        Public Class Descriptor_NetTXUniverse_GMA
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Universe (GMA)", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Universe") _
                }
                )

            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Example: 256 is stored, while 0 and 257 throw.
                If ((value < 1) Or (value > 256)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + " 1..256")
                Else
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXUniverse = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
#End Region

        ''' <summary>
        ''' Priority row, offered only for protocol codes 1 to 4; it accepts 0 to 200.
        ''' </summary>
        Public Class Descriptor_NetTXPriority
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Priority", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute("Net TX Priority") _
                }
                )

            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXPriority
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(Integer))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Example: 200 is stored, while -1 and 201 throw.
                If ((value < 0) Or (value > 200)) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte + " 0..200")
                Else
                    ' The property stores the Integer with no further check.
                    CType(component, LSSMPRMPort_Prot17_MG1).NetTXPriority = CInt(value)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Transmit mode row. It has no RefreshProperties attribute, so an edit here does not make
        ''' the grid rebuild its rows.
        ''' </summary>
        Public Class Descriptor_NetTXMode
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("Net TX Mode ", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.DescriptionAttribute("Net TX Mode ") _
                }
                )
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).NetTXMode
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(off_buffer_direct))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt first, then implicit conversion to off_buffer_direct. Nothing here checks
                ' the universe.
                CType(component, LSSMPRMPort_Prot17_MG1).NetTXMode = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Output mode row. Like the transmit mode row, it has no RefreshProperties attribute.
        ''' </summary>
        Public Class Descriptor_DMXOut_Mode
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()

                MyBase.New("DMX-Out Mode", New System.Attribute() _
                { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.DescriptionAttribute("DMX-Out Mode") _
                }
                )

            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(LSSMPRMPort_Prot17_MG1)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMode
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return (GetType(off_hold_backup))
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' CInt first, then implicit conversion to off_hold_backup on assignment.
                CType(component, LSSMPRMPort_Prot17_MG1).DMXOutMode = CInt(value)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
#End Region


#Region "Schnittstelle stellt Merkmale für die Eigenschaften bereit"
#Region "Infrastruktur für DynamicCustomTypeDescriptor"

        ''' <summary>
        ''' The True argument makes TypeDescriptor skip this ICustomTypeDescriptor implementation,
        ''' which stops it from calling back into these methods without end. The other forwarding
        ''' members below rely on the same argument.
        ''' </summary>
        Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
            Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
            ' With True, TypeDescriptor answers from the type itself instead of calling back into
            ' this class.
            Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
            Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
        End Function

        ''' <summary>
        ''' Resolved through the class attributes, which name VTPropertyTypeConverter.
        ''' </summary>
        Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
            Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
            Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
            ' The default property comes from the type's attributes, not from the rows that
            ' GetProperties builds.
            Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
            ' Looks up an editor for the port as a whole, by the requested base type.
            Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            ' The class declares no events, so both event overloads answer from the type alone.
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        ''' <summary>
        ''' Forwards to the filtered overload, which ignores the filter.
        ''' </summary>
        Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        ''' <summary>
        ''' Builds the grid rows from the current mode and network protocol. The attributes filter
        ''' is ignored. The first row is always the config selector in the program language. Reading
        ''' DMXConfigMG1 in the Select refreshes both cached mode fields. Select Case True takes the
        ''' first case that is true. physOUT and virtOUT get the same output rows, physIN gets only
        ''' the input timeout, and not_available shows the config row alone.
        ''' </summary>
        Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            ' A collection created from Nothing starts empty and is not read-only, so Add works on
            ' it.
            Dim PropertiesColl As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
            ' Exactly one config row is added, chosen by the language at call time.
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                PropertiesColl.Add(New Descriptor_DMX_ConfigMG1)
            Else
                PropertiesColl.Add(New Descriptor_DMX_ConfigMG1_en)
            End If
            ' Each Case expression is evaluated in order until one is True, so DMXConfigMG1 is
            ' read up to three times. not_available matches no case and leaves the config row
            ' alone.
            Select Case True

                Case Me.DMXConfigMG1 = DMX_ConfigMG1.physOUT
                    ' Output rows in collection order: timeout, mode, universe list, add, remove,
                    ' merge, patch flags and transmit mode. The protocol-dependent universe and
                    ' priority rows follow.
                    PropertiesColl.Add(New Descriptor_DMXOut_Timeout)
                    PropertiesColl.Add(New Descriptor_DMXOut_Mode)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseList)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseAddTest)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseRemove)
                    PropertiesColl.Add(New Descriptor_DMXOutMergeMG1)
                    PropertiesColl.Add(New Descriptor_DMXOutPatchFlags)
                    PropertiesColl.Add(New Descriptor_NetTXMode)
                    ' Protocol code to universe row: 0 Artnet 1..255, 1 AVABIPX 0..12, 2 AVABUDP
                    ' 0..32, 3 Shownet 1..36, 4 sACN 0..65279, 5 and 6 GMA 1..256. Priority is
                    ' offered only for codes 1 to 4. Any other code adds no universe row.
                    Select Case valNWprot
                        Case 0
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_Art)
                        Case 1
                            PropertiesColl.Add(New Descriptor_NetTXUniverseAVABIPX)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 2
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_AVABUDP)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 4
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_sACN)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 3
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_Shownet)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 5
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_GMA)
                        Case 6
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_GMA)

                    End Select

                ' virtOUT adds exactly the same rows as physOUT.
                Case Me.DMXConfigMG1 = DMX_ConfigMG1.virtOUT
                    PropertiesColl.Add(New Descriptor_DMXOut_Timeout)
                    PropertiesColl.Add(New Descriptor_DMXOut_Mode)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseList)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseAddTest)
                    PropertiesColl.Add(New Descriptor_DMXOutUniverseRemove)
                    PropertiesColl.Add(New Descriptor_DMXOutMergeMG1)
                    PropertiesColl.Add(New Descriptor_DMXOutPatchFlags)
                    PropertiesColl.Add(New Descriptor_NetTXMode)
                    ' Same mapping as the physOUT branch; keep both lists identical when a
                    ' protocol is added or a range changes.
                    Select Case valNWprot
                        Case 0
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_Art)
                        Case 1
                            PropertiesColl.Add(New Descriptor_NetTXUniverseAVABIPX)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 2
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_AVABUDP)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 4
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_sACN)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 3
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_Shownet)
                            PropertiesColl.Add(New Descriptor_NetTXPriority)
                        Case 5
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_GMA)
                        Case 6
                            PropertiesColl.Add(New Descriptor_NetTXUniverse_GMA)

                    End Select

                ' Input ports get only the input timeout row besides the config row.
                Case Me.DMXConfigMG1 = DMX_ConfigMG1.physIN
                    PropertiesColl.Add(New Descriptor_DMXInTimeout)
            End Select

            ' New descriptor instances are created on every call, and none are kept between calls.
            Return PropertiesColl
        End Function

        ''' <summary>
        ''' Every descriptor receives this port as its component; their casts to
        ''' LSSMPRMPort_Prot17_MG1 depend on it.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

#End Region
#End Region
    End Class
End Namespace
