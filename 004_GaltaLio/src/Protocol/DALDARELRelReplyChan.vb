' Holds one output channel's settings and status and shows them in a property grid, building the
' channel either from position-based defaults or by decoding a byte buffer. In the buffer each
' channel owns a block with a 40-byte stride. The decoded values sit in private val fields behind
' public properties, some of which validate or convert on the way in and out. Each nested
' PropertyDescriptor class binds one grid row to one of those properties. Through
' ICustomTypeDescriptor, GetProperties picks which rows appear, based on the program language and
' the channel's error bit. The other interface members fall back to TypeDescriptor's default
' answers.
Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Protocol
''' <summary>
''' Serializable allows .NET serialization of whole instances, and the TypeConverter attribute makes
''' VTPropertyTypeConverter the converter the grid uses when it shows the channel as a nested value.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> Public Class DALDARELRelReplyChan
	Implements ICustomTypeDescriptor

	''' <summary>
	''' Channel number as shown to users. It starts equal to the position passed to a constructor
	''' and can be changed through Number, which does not move the decode position held in mypos.
	''' </summary>
	Private valnumber As Int16
	''' <summary>
	''' Buffer tied to the channel; the decoding constructor points it at the array it was given.
	''' </summary>
	Private data As Byte()
	''' <summary>
	''' Builds a channel from defaults chosen only by position, without any buffer. Positions 0 to
	''' 11 get working timing, relay and current-offset values. Any other position, negative ones
	''' included, takes the Case Else branch and gets zeros and the Bit_keine error state. The
	''' split-out bit fields such as valBits16bit are not assigned here, so they keep the zero
	''' default of their enum types.
	''' </summary>
	Public Sub New(ByVal _oem As OEM, ByVal pos As Int16)
		data = new Byte(1500) {}
		mypos = pos
		valnumber = pos
		myOem = _oem
        valMode = DimmerMode._a0 'only one default mode
        ' Stored already converted with Level_to_DMX, the same form the Swlvl2 setter stores and
        ' the getter converts back with DMX_to_Level, so the field is always read through that
        ' conversion.
        valSwlvl2 = CONSTANT.Level_to_DMX(50) '50% power
        ' Starts with no configuration bit set; the Bits getter masks to the low six bits in any
        ' case.
        valBits = CType(0, DimConfigBits)
        Select Case pos
			' Positions 0 to 5 share one default set in which the second output follows the
			' position: position 0 gets 7 and position 5 gets 12. Pwmlvl stays 0.
			Case 0,1,2,3,4,5
                valTo = 50000
                valTi = 12500
                valPwmlvl = 0
                valRelaybits = Relaybits.Bit_0
				valIoffset = 46
                valOut2 = pos + 7
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			' Positions 6 to 11 keep the same timing, relay and offset defaults as 0 to 5, but
			' their second output is 0 and each gets its own fixed Pwmlvl value.
			Case 6
                valTo = 50000
                valTi = 12500
				valPwmlvl = 59507
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			Case 7
                valTo = 50000
                valTi = 12500
				valPwmlvl = 13392
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			Case 8
                valTo = 50000
                valTi = 12500
				valPwmlvl = 51710
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			Case 9
                valTo = 50000
                valTi = 12500
				valPwmlvl = 21063
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			Case 10
                valTo = 50000
                valTi = 12500
				valPwmlvl = 37032
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			Case 11
                valTo = 50000
                valTi = 12500
				valPwmlvl = 14126
				valRelaybits = Relaybits.Bit_0
				valIoffset = 46 'Stromangabe 6A
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_0
                valDimmer_errs_en = DimErrors_en.Bit_0
			' Unknown positions get an all-zero channel, and their error fields are set to
			' Bit_keine instead of Bit_0.
			Case Else
                valTo = 0
                valTi = 0
                valPwmlvl = 0
				valRelaybits = 0
				valIoffset = 0
                valOut2 = 0
                valDimmer_errs = DimErrors.Bit_keine
                valDimmer_errs_en = DimErrors_en.Bit_keine
		End Select
		' Set after the Select, so every position, including the Case Else one, starts with zero
		' down current and zero non-dimmed output current.
		valCurdown = 0
		valNonDim_Output_Current = 0
	End Sub

	''' <summary>
	''' Decodes channel pos from a byte buffer. Every field sits at a fixed offset plus pos*40, so
	''' channel 0 reads bytes 102 to 135 and channel 1 reads bytes 142 to 175. Direct indexing
	''' reaches up to 129 + pos*40 and throws IndexOutOfRangeException on a shorter array. The
	''' highest offset used is 134 + pos*40, which is handed to MakeInt16. Nothing is range-checked
	''' here, so values the Out2 and Swlvl2 setters would reject can still be loaded.
	''' </summary>
	Public Sub New(ByVal daten As Byte(), ByVal pos As Int16)
		data = new Byte(1500) {}
        ' Array assignment keeps a reference to the caller's array, so later writes to that array
        ' are visible through data.
        data = daten
        mypos		= pos
        valnumber	= pos
        ' Read from the fixed offset 14, outside the per-channel blocks, so every channel decoded
        ' from the same buffer gets the same value.
        myOem = MainForm.MakeInt16(daten, 14)
		' Example for pos 2: the block is shifted by 80 bytes, so the second output comes from
		' offset 182, the mode from 186 and the configuration byte from 196.
		valOut2	= MainForm.MakeInt16( daten, 102+mypos*40)
		valMode	= CType(daten(106 + mypos*40), DimmerMode)	 'Dimmer mode
		' Stored raw in its DMX-scaled form; the Swlvl2 getter turns it into a level with
		' DMX_to_Level.
		valSwlvl2	= daten(109+mypos*40)	 'Dimmer switching level
		' The whole configuration byte goes into valBits, and the following lines also split
		' single bits into separate fields. After this the two are independent: setting Bits does
		' not change the split fields, and setting a split field does not change valBits.
		valBits	= CType(daten(116 + mypos*40), DimConfigBits)	 'Dimmer bits
        ' Each flag is masked, shifted down to 0 or 1 and cast into both the anaus-style and
        ' onoff-style field, so each pair starts with the same number. Example byte 0x31 (binary
        ' 00110001): bit 4 gives 16bit = 1, bit 0 gives Baseload = 1, bit 1 gives Bypass = 0, bit
        ' 2 gives Priority = 0 and bit 5 gives RelayBackupLvl = 1.
        valBits16bit		= CType(((daten(116 + mypos*40) and  &B00010000) >> 4), anaus)
        valBits16bit_en     = CType(((daten(116 + mypos * 40) And &B00010000) >> 4), onoff)
		valBitsBaseload	= CType(daten(116 + mypos*40) and  &B00000001, anaus)
        valBitsBaseload_en = CType(daten(116 + mypos * 40) And &B00000001, onoff)
		valBitsBypass	= CType(((daten(116 + mypos*40) and  &B00000010) >> 1), ausauto)
        valBitsBypass_en = CType(((daten(116 + mypos * 40) And &B00000010) >> 1), offauto)
		valBitsPriority	= CType(((daten(116 + mypos*40) and  &B00000100) >> 2), anaus)
        valBitsPriority_en = CType(((daten(116 + mypos * 40) And &B00000100) >> 2), onoff)
		valBitsRelayBackupLvl	= CType(((daten(116 + mypos*40) and  &B00100000) >> 5), anaus)
        valBitsRelayBackupLvl_en = CType(((daten(116 + mypos * 40) And &B00100000) >> 5), onoff)
		' A single byte that is exposed only through the read-only Ioffset property.
		valIoffset	= daten(118 + mypos*40)	 'off load current in digits
		' Kept as a whole byte. ToString is the shown reader of its bit with value 8.
		valRelaybits	= CType(daten(119+mypos*40), Relaybits)	 'relaybits, look for a bit markes with 8!
		valPwmlvl	= MainForm.MakeInt16( daten, 120 + mypos*40)	'wert ist nicht relevant daher auch keine umrechung
		' Read as 16-bit values by MakeInt16 and widened into the Int32 fields; no scaling is
		' applied at this point.
		valTi	        = MainForm.MakeInt16(daten, 122 + mypos*40)	'needed to be recalculated
		valTo	        = MainForm.MakeInt16(daten, 124 + mypos*40)	'needed to be recalculated
        ' Block offsets 126 and 127 are not read; the down current is the single byte at 128.
        valCurdown	= daten(128 + mypos*40) 'needed to be recalculated
        ' Only bit 0 of the error byte survives, so 0x05 yields 1 and 0x04 yields 0. The same
        ' number goes into both error fields.
        valDimmer_errs	= CType(CByte(daten(129 + mypos*40) and  &B00000001), DimErrors)
        valDimmer_errs_en	= CType(CByte(daten(129 + mypos*40) and  &B00000001), DimErrors_en)
        ' Two bytes from block offsets 134 and 135, skipping 130 to 133. NonDim_Output_Current
        ' later formats this value as tenths of an ampere.
        valNonDim_Output_Current = MainForm.MakeInt16(daten, 134 + mypos*40)	'needed to be recalculated
	End Sub

    ''' <summary>
    ''' Changes only the displayed number. The value is stored into the Int16 field, and the decode
    ''' position mypos is not affected.
    ''' </summary>
    Public Property Number() As Int32
		Get
			Return valnumber
		End Get
        Set(ByVal value As Int32)
            valnumber = value
        End Set
	End Property


    'Properties of Channel 1 Dimmer settings
#Region "Properties of Channel 1 Dimmer settings"
    ''' <summary>
    ''' Grid row bound to the Out2 property of the channel passed as component. GetPropertyOwner
    ''' returns the channel itself, so the CType casts in GetValue and SetValue see the right type.
    ''' The name and description come from resource strings. RefreshPropertiesAttribute(All) makes
    ''' the grid requery and redraw every row after an edit here, which runs GetProperties again.
    ''' </summary>
    Public Class Descriptor_Out2_NonDim

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Out2_NonDim, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Out2_NonDim), New CategoryAttribute("")})
        End Sub

        ''' <summary>
        ''' Returning False keeps the grid's reset command disabled, which matches the empty
        ''' ResetValue below.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        ''' <summary>
        ''' Reads through the public property, so any getter conversion applies to what the grid
        ''' shows.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Out2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        ''' <summary>
        ''' Writes through the Out2 setter, so a number outside 0..512 raises
        ''' ArgumentOutOfRangeException, which reaches the grid as an edit error. CInt throws before
        ''' that for text that is not a number.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Out2 = CInt(value)
        End Sub

        ''' <summary>
        ''' The value is never reported as differing from its default, so descriptor-driven
        ''' persistence skips it and the grid does not show it as modified.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same binding to Out2 as Descriptor_Out2_NonDim, but with its own resource name and
    ''' description. Both rows read and write one field and share the 0..512 check.
    ''' </summary>
    Public Class Descriptor_Out2_5kW_Relay

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Out2_5kW_Relay, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Out2_5kW_Relay), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Out2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Out2 = CInt(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Grid row for Mode. The value the grid supplies is cast to DimmerMode and stored by a setter
    ''' that does no range check.
    ''' </summary>
    Public Class Descriptor_Mode

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Mode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Mode), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Mode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerMode)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        ''' <summary>
        ''' CType on the boxed value lets through any number the grid produces, including one that
        ''' matches no named DimmerMode member.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Mode = CType(value, DimmerMode)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Grid row for the switching level, expressed as a level from 1 to 100 rather than the stored
    ''' DMX-scaled byte.
    ''' </summary>
    Public Class Descriptor_Swlvl2

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Swlvl2, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Swlvl2), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Goes through the getter, which converts the stored byte with DMX_to_Level before the
            ' grid sees it.
            Return CType(component, DALDARELRelReplyChan).Swlvl2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte throws OverflowException for numbers outside 0..255. After that, the setter
            ' rejects anything outside 1..100 and then stores the Level_to_DMX form.
            CType(component, DALDARELRelReplyChan).Swlvl2 = CByte(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

	#End Region

    'Properties of Channel 2 Dimmer settings
#Region "Properties of Channel 2 Dimmer settings"
    ''' <summary>
    ''' Grid row for the whole configuration byte as DimConfigBits. The shown value is masked to the
    ''' low six bits by the getter, while SetValue stores all eight bits.
    ''' </summary>
    Public Class Descriptor_Bits

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Bits
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimConfigBits)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Bits = CType(value, DimConfigBits)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row for the relay backup level flag, bit 5 of the configuration byte, typed anaus.
    ''' GetProperties adds it only when the language is Lang_enum.deutsch, and in any other language
    ''' adds the onoff twin instead.
    ''' </summary>
    Public Class Descriptor_BitsRelayBackupLvl

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsRelayBackupLvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsRelayBackupLvl), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsRelayBackupLvl
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writing through the property also rewrites the onoff twin field, so switching
            ' language later shows the same number.
            CType(component, DALDARELRelReplyChan).BitsRelayBackupLvl = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Twin of the previous row, typed onoff and with the same resource name. It is added only when
    ''' the language is not Lang_enum.deutsch, so the two never appear together, and writing it also
    ''' updates the anaus field.
    ''' </summary>
    Public Class Descriptor_BitsRelayBackupLvl_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsRelayBackupLvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsRelayBackupLvl), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsRelayBackupLvl_en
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
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsRelayBackupLvl_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row for bit 4 of the configuration byte, typed anaus. It is added by GetProperties for the
    ''' Lang_enum.deutsch language.
    ''' </summary>
    Public Class Descriptor_Bits16bit

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits16bit, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits16bit), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Bits16bit
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Bits16bit = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    ''' <summary>
    ''' Onoff twin of Descriptor_Bits16bit, sharing its resource name. It is added for every
    ''' language other than Lang_enum.deutsch.
    ''' </summary>
    Public Class Descriptor_Bits16bit_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits16bit, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits16bit), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Bits16bit_en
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
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).Bits16bit_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row for the priority flag, bit 2 of the configuration byte, typed anaus. Writing it also
    ''' sets the onoff twin field.
    ''' </summary>
    Public Class Descriptor_BitsPriority

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsPriority), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsPriority
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsPriority = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Onoff twin of Descriptor_BitsPriority, sharing its resource name. Writing it also sets the
    ''' anaus field.
    ''' </summary>
    Public Class Descriptor_BitsPriority_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsPriority), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsPriority_en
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
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsPriority_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row for the base-load flag, bit 0 of the configuration byte, typed anaus. The setter keeps
    ''' the onoff field in step.
    ''' </summary>
    Public Class Descriptor_BitsBaseload

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBaseload, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBaseload), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsBaseload
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsBaseload = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Onoff twin of Descriptor_BitsBaseload, sharing its resource name. The setter keeps the anaus
    ''' field in step.
    ''' </summary>
    Public Class Descriptor_BitsBaseload_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBaseload, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBaseload), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsBaseload_en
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
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsBaseload_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Row for the bypass flag, bit 1 of the configuration byte, typed ausauto. Writing it also
    ''' sets the offauto field to the same number.
    ''' </summary>
    Public Class Descriptor_BitsBypass

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBypass, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBypass), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ausauto)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsBypass
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ausauto)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsBypass = CType(value, ausauto)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Offauto twin of Descriptor_BitsBypass, sharing its resource name. Writing it also sets the
    ''' ausauto field to the same number.
    ''' </summary>
    Public Class Descriptor_BitsBypass_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBypass, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBypass), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(offauto)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).BitsBypass_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(offauto)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELRelReplyChan).BitsBypass_en = CType(value, offauto)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only row for the off-load current offset byte. IsReadOnly True makes the grid block
    ''' editing, and SetValue ignores writes as well.
    ''' </summary>
    Public Class Descriptor_Ioffset

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Ioffset, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Ioffset), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Ioffset
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        ''' <summary>
        ''' Discarding the value is required because Ioffset has no setter; the byte stays as the
        ''' constructor left it.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only row showing the relay byte as the Relaybits type; only the constructors set the
    ''' field.
    ''' </summary>
    Public Class Descriptor_Relaybits

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Relaybits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Relaybits), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Relaybits
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Relaybits)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    ''' <summary>
    ''' Read-only row for the PWM level. The EditorAttribute attaches VisualizedPWMConverter as the
    ''' UITypeEditor for this row, the same editor declared on the Pwmlvl property, so the grid can
    ''' offer that visual editor.
    ''' </summary>
    Public Class Descriptor_Pwmlvl

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Lvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Lvl), New CategoryAttribute(""), New EditorAttribute(GetType(VisualizedPWMConverter), GetType(UITypeEditor))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Pwmlvl
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    ''' <summary>
    ''' Read-only row for Ti. The value is either decoded from the buffer or taken from the position
    ''' defaults.
    ''' </summary>
    Public Class Descriptor_Ti

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Ti, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Ti), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Ti
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only row for To_. The property needs the trailing underscore because To is a Visual
    ''' Basic keyword.
    ''' </summary>
    Public Class Descriptor_To

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_To, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_To), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).To_
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only error row used for the Lang_enum.deutsch language. It shows the value after the
    ''' Dimmer_Errs getter has masked it.
    ''' </summary>
    Public Class Descriptor_Dimmer_Errs

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_errs, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_errs), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Dimmer_Errs
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimErrors)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only twin of the error row, used for every other language. It reads through the
    ''' Dimmer_Errs_en getter.
    ''' </summary>
    Public Class Descriptor_Dimmer_Errs_en

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_errs, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_errs), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).Dimmer_Errs_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimErrors_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only row typed String, because the property returns formatted text such as "12,3 A".
    ''' GetProperties adds it only while the error bit is clear.
    ''' </summary>
    Public Class Descriptor_NonDim_Output_Current

        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_NonDim_Output_Current, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_NonDim_Output_Current), New CategoryAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELRelReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELRelReplyChan).NonDim_Output_Current
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
            'nicht reset
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'read only
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
	#End Region

	''' <summary>
	''' Zero-based channel position that fixes the decode offsets. Each step adds 40 bytes to every
	''' field offset.
	''' </summary>
	Private mypos As Int16
	''' <summary>
	''' Value taken from offset 14 of the buffer, or passed in by the default constructor.
	''' </summary>
	Private myOem As OEM

    ''' <summary>
    ''' Backing fields. Where a property converts, the field keeps the raw form: valSwlvl2 holds the
    ''' DMX-scaled byte and valNonDim_Output_Current holds tenths of an ampere.
    ''' </summary>
    Private valOut2 As Int32
    Private valMode As DimmerMode
    Private valSwlvl2 As Byte
    Private valBits As DimConfigBits
    ''' <summary>
    ''' Paired flag fields: each flag is stored once as anaus, ausauto and once as onoff, offauto.
    ''' All shown writers set both members of a pair to the same number.
    ''' </summary>
    Private valBits16bit As anaus
    Private valBits16bit_en As onoff
    Private valBitsBaseload As anaus
    Private valBitsBaseload_en As onoff
    Private valBitsBypass As ausauto
    Private valBitsBypass_en As offauto
    Private valBitsPriority As anaus
    Private valBitsPriority_en As onoff
    Private valBitsRelayBackupLvl As anaus
    Private valBitsRelayBackupLvl_en As onoff
    Private valIoffset As Byte
    Private valRelaybits As Relaybits
    Private valPwmlvl As Int32
	Private valTi As Int32
	Private valTo As Int32
    Private valCurdown As Byte
    Private valDimmer_Errs As DimErrors
    Private valDimmer_Errs_en As DimErrors_en
    Private valNonDim_Output_Current As Int32

    ''' <summary>
    ''' Second output number, limited to 0..512 inclusive: 0 and 512 pass, while -1 and 513 throw.
    ''' Only this setter checks the range; the constructors write the field directly.
    ''' </summary>
    Public Property Out2() As Int32
        Get
            Return valOut2
        End Get
        Set(value As Int32)
            If value < 0 Or value > 512 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Out2_NonDim, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            valOut2 = value
        End Set
    End Property
    ''' <summary>
    ''' No validation: any DimmerMode value, named or not, is stored as given.
    ''' </summary>
    Public Property Mode() As DimmerMode
        Get
            Return valMode
        End Get
        Set(value As DimmerMode)
            valMode = value
        End Set
    End Property
    ''' <summary>
    ''' The property speaks in levels from 1 to 100 while the field holds the DMX-scaled byte. The
    ''' getter converts with DMX_to_Level, and the setter checks the range before converting with
    ''' Level_to_DMX. Bytes loaded by the decoding constructor bypass the check.
    ''' </summary>
    Public Property Swlvl2() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valSwlvl2)
        End Get
        Set(value As Byte)
            If value < 1 Or value > 100 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Swlvl2, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..100")
            valSwlvl2 = CONSTANT.Level_to_DMX(value)
        End Set
    End Property
    Public Property Bits() As DimConfigBits
        Get
            ' Drops the top two bits, so a stored 0xF3 reads as 0x33. The setter stores all eight
            ' bits, which then stay in the field but are hidden from readers.
            Return CType(valBits And &B00111111, DimConfigBits)
        End Get
        Set(value As DimConfigBits)
            valBits = value
        End Set
    End Property
    ''' <summary>
    ''' Each setter of a flag pair also writes the twin through a numeric cast. Whichever of the two
    ''' rows the grid shows, both fields keep the same number, so changing the language does not
    ''' change the flag.
    ''' </summary>
    Public Property Bits16bit() As anaus
        Get
            Return valBits16bit
        End Get
        Set(value As anaus)
            valBits16bit = value
            valBits16bit_en = CType(value, onoff)
        End Set
    End Property
    Public Property Bits16bit_en() As onoff
        Get
            Return valBits16bit_en
        End Get
        Set(value As onoff)
            valBits16bit_en = value
            valBits16bit = CType(value, anaus)
        End Set
    End Property
    ''' <summary>
    ''' Same pairing rule as Bits16bit: writing either property updates both base-load fields.
    ''' </summary>
    Public Property BitsBaseload() As anaus
        Get
            Return valBitsBaseload
        End Get
        Set(value As anaus)
            valBitsBaseload = value
            valBitsBaseload_en = CType(value, onoff)
        End Set
    End Property
    Public Property BitsBaseload_en() As onoff
        Get
            Return valBitsBaseload_en
        End Get
        Set(value As onoff)
            valBitsBaseload_en = value
            valBitsBaseload = CType(value, anaus)
        End Set
    End Property
    ''' <summary>
    ''' Same pairing rule: the ausauto and offauto bypass fields always receive the same number.
    ''' </summary>
    Public Property BitsBypass() As ausauto
        Get
            Return valBitsBypass
        End Get
        Set(value As ausauto)
            valBitsBypass = value
            valBitsBypass_en = CType(value, offauto)
        End Set
    End Property
    Public Property BitsBypass_en() As offauto
        Get
            Return valBitsBypass_en
        End Get
        Set(value As offauto)
            valBitsBypass_en = value
            valBitsBypass = CType(value, ausauto)
        End Set
    End Property
    ''' <summary>
    ''' Same pairing rule for the priority flag fields.
    ''' </summary>
    Public Property BitsPriority() As anaus
        Get
            Return valBitsPriority
        End Get
        Set(value As anaus)
            valBitsPriority = value
            valBitsPriority_en = CType(value, onoff)
        End Set
    End Property
    Public Property BitsPriority_en() As onoff
        Get
            Return valBitsPriority_en
        End Get
        Set(value As onoff)
            valBitsPriority_en = value
            valBitsPriority = CType(value, anaus)
        End Set
    End Property
    ''' <summary>
    ''' Same pairing rule for the relay backup level flag fields.
    ''' </summary>
    Public Property BitsRelayBackupLvl() As anaus
        Get
            Return valBitsRelayBackupLvl
        End Get
        Set(value As anaus)
            valBitsRelayBackupLvl = value
            valBitsRelayBackupLvl_en = CType(value, onoff)
        End Set
    End Property
    Public Property BitsRelayBackupLvl_en() As onoff
        Get
            Return valBitsRelayBackupLvl_en
        End Get
        Set(value As onoff)
            valBitsRelayBackupLvl_en = value
            valBitsRelayBackupLvl = CType(value, anaus)
        End Set
    End Property
    ''' <summary>
    ''' Has no setter; only the constructors fill the field.
    ''' </summary>
    Public ReadOnly Property Ioffset() As Byte
        Get
            Return valIoffset
        End Get
    End Property
    ''' <summary>
    ''' Has no setter; the value comes from offset 119 of the block or from the position defaults.
    ''' </summary>
    Public ReadOnly Property Relaybits() As Relaybits
        Get
            Return valRelaybits
        End Get
    End Property
    ''' <summary>
    ''' Has a setter, but the grid row for it is read-only, so new values can only come from code.
    ''' </summary>
    <Editor(GetType(VisualizedPWMConverter), GetType(UITypeEditor))> _
    Public Property Pwmlvl() As Int32
        Get
            Return valPwmlvl
        End Get
        Set(value As Int32)
            valPwmlvl = value
        End Set
    End Property
    ''' <summary>
    ''' Has no setter; the value comes from the decode or from the position defaults.
    ''' </summary>
    Public ReadOnly Property Ti() As Int32
        Get
            Return valTi
        End Get
    End Property
    Public ReadOnly Property To_() As Int32
        Get
            Return valTo
        End Get
    End Property
    ''' <summary>
    ''' Read-only, and none of the grid rows built here shows it.
    ''' </summary>
    Public ReadOnly Property Curdown() As Byte
        Get
            Return valCurdown
        End Get
    End Property
    Public ReadOnly Property Dimmer_Errs() As DimErrors
        Get
            ' When the stored value contains the bits of DimErrors.Bit_0, only bit 0 is returned.
            ' Otherwise the low eight bits are returned. Values decoded from a buffer already hold
            ' nothing but bit 0.
            If (valDimmer_Errs And DimErrors.Bit_0) = DimErrors.Bit_0 Then Return CType(valDimmer_Errs And &B00000001, DimErrors)
            Return CType(valDimmer_Errs And &B11111111, DimErrors)
        End Get
    End Property
    Public ReadOnly Property Dimmer_Errs_en() As DimErrors_en
        Get
            ' The If converts the masked low byte to Boolean, so any set low bit takes the first
            ' branch and keeps only bit 0. A zero low byte takes the second branch.
            If (valDimmer_Errs_en And &B11111111) Then Return CType(valDimmer_Errs_en And &B00000001, DimErrors_en)
            Return CType(valDimmer_Errs_en And &B11111111, DimErrors_en)
        End Get
    End Property

    Public ReadOnly Property NonDim_Output_Current() As String
        Get
            ' Integer division gives the whole amperes and Mod gives the tenths, joined by a
            ' literal comma whatever the culture: 123 formats as "12,3 A" and 40 as "4,0 A".
            Return CStr(valNonDim_Output_Current \ 10) & "," & valNonDim_Output_Current Mod 10 & " A"
        End Get

    End Property
	''' <summary>
	''' Short summary line for the channel. Example: with Out2 at 10, the relay bit with value 8 set
	''' and Dimmer_Errs equal to DimErrors.Bit_0, a non-deutsch language gives "DMX: 10, ON, error".
	''' </summary>
	Public Overrides Function ToString() As String
        Dim tmp As String = String.Empty
        ' The language setting is read on every call, so the text follows a language switch
        ' without rebuilding the channel.
        If (MainForm.Programmeinstellungen.Language = Lang_enum.deutsch) Then
            If Dimmer_Errs = DimErrors.Bit_0 Then tmp = ", Fehler"
        Else
            If Dimmer_Errs = DimErrors.Bit_0 Then tmp = ", error"
        End If
		' The masked number converts to Boolean, so relay values 8 and 9 print ON while 7 prints
		' OFF.
		If (valRelaybits And 8) Then
            Return "DMX: " & Out2.ToString & ", ON" & tmp
		Else
            Return "DMX: " & Out2.ToString & ", OFF" & tmp
		End If
	End Function


    ''' <summary>
    ''' Every ICustomTypeDescriptor member except GetProperties and GetPropertyOwner returns
    ''' TypeDescriptor's default answer. Passing True as noCustomTypeDesc stops TypeDescriptor from
    ''' calling back into this interface and recursing.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
		Return TypeDescriptor.GetAttributes(Me, True)
	End Function

	Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
		Return TypeDescriptor.GetClassName(Me, True)
	End Function

	Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
		Return TypeDescriptor.GetComponentName(Me, True)
	End Function

	Public Function GetConverter() As System.ComponentModel.TypeConverter Implements ICustomTypeDescriptor.GetConverter
		' Still reads the TypeConverter attribute on the class, so callers receive
		' VTPropertyTypeConverter.
		Return TypeDescriptor.GetConverter(Me, True)
	End Function

	Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
		Return TypeDescriptor.GetDefaultEvent(Me, True)
	End Function

	Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
		Return TypeDescriptor.GetDefaultProperty(Me, True)
	End Function

	Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
		Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
	End Function

	Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, True)
	End Function

	Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, attributes, True)
	End Function

	Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
		' Passes Nothing, so both overloads produce the same rows.
		Return GetProperties(Nothing)
	End Function

	''' <summary>
	''' Builds the row set fresh on each call, so it reflects the language and error state at that
	''' moment. The rows chosen do not depend on the attributes passed in. The rows are added in
	''' this order: second output, switching level, three language-dependent rows, then the current
	''' row when allowed.
	''' </summary>
	Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties

		' A collection created from Nothing starts empty and is not read-only, which Add requires.
		Dim props As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)

        props.Add(New Descriptor_Out2_NonDim("1. Dimmer Setup"))
        props.Add(New Descriptor_Swlvl2("1. Dimmer Setup"))

        ' Only one row of each anaus/onoff pair is added. Each pair shares one resource name, so
        ' this keeps the same label from appearing twice.
        If (MainForm.Programmeinstellungen.Language = Lang_enum.deutsch) Then
            props.Add(New Descriptor_BitsRelayBackupLvl("1. Dimmer Setup"))
            props.Add(New Descriptor_Bits16bit("1. Dimmer Setup"))
            props.Add(New Descriptor_Dimmer_Errs("1. Dimmer Setup"))
        Else
            props.Add(New Descriptor_BitsRelayBackupLvl_en("1. Dimmer Setup"))
            props.Add(New Descriptor_Bits16bit_en("1. Dimmer Setup"))
            props.Add(New Descriptor_Dimmer_Errs_en("1. Dimmer Setup"))
        End If

        ' Checks the masked getter. When Dimmer_Errs shares any bit with DimErrors.Bit_0, the
        ' current row is left out, so a channel reporting that error shows no current reading.
        ' Because the rows use RefreshProperties.All, the grid rebuilds this list after edits.
        If (Dimmer_Errs And DimErrors.Bit_0) = 0 Then props.Add(New Descriptor_NonDim_Output_Current("1. Dimmer Setup"))

		Return props
	End Function

	Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
		' Returning the channel itself is what lets every descriptor's GetValue and SetValue cast
		' component to DALDARELRelReplyChan.
		Return Me
    End Function
End Class
End Namespace
