Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' One dimmer channel taken from a device reply and shown in a PropertyGrid. It implements
''' ICustomTypeDescriptor so the grid gets rows chosen at run time from the mode and the program
''' language, instead of every public property.
''' </summary>
<Serializable()> <System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class DALDARELDimReplyChanWM
    Implements System.ComponentModel.ICustomTypeDescriptor

    'Arrays
    Dim valnumber As Short
    ''' <summary>
    ''' The upper bound 1500 gives 1501 bytes, indexes 0 to 1500.
    ''' </summary>
    Dim data(1500) As Byte
    ''' <summary>
    ''' mypos fixes which 40-byte block of the reply the second constructor reads. No property
    ''' writes it, so it keeps the position given at construction even after Number is changed.
    ''' </summary>
    Dim mypos As Short
    ''' <summary>
    ''' Held per channel. The first constructor takes the value from its caller and the second reads
    ''' it from the reply, so code that builds channels by hand decides this value itself.
    ''' </summary>
    Dim oem As OEM

    'Variables
    Dim valOut1 As Integer
    ''' <summary>
    ''' The mode is only ever compared against _0_0_0_0_0_0_1_1. That one value selects the dimming
    ''' rows in GetProperties and the level text in ToString. Every other value selects the switched
    ''' layout, including numbers the enum does not name.
    ''' </summary>
    Dim valMode As DimmerMode
    ''' <summary>
    ''' Both curve setters keep this in step with valCurve_en, and the reply constructor fills both
    ''' from one byte. The two fields therefore hold one number under two enum types.
    ''' </summary>
    Dim valCurve As DimmerCurve
    Dim valCurve_en As DimmerCurve_en

    ''' <summary>
    ''' Levels are held as DMX bytes. Each level setter checks a percentage and stores
    ''' CONSTANT.Level_to_DMX of it, and each getter returns CONSTANT.DMX_to_Level of the stored
    ''' byte. The conversion happens only at the property boundary.
    ''' </summary>
    Dim valSwlvl1 As Byte
    Dim valMinlvl As Byte
    Dim valMaxlvl As Byte
    ''' <summary>
    ''' Public, so code elsewhere can write the raw index directly without going through the string
    ''' table. Any index above 37 then reads back as Value_0.
    ''' </summary>
    Public valTin As Byte
    ''' <summary>
    ''' Holds the last text passed to Tin. The Tin getter never reads it and rebuilds the text from
    ''' valTin instead. Text that fell to Case Else therefore stays here while Tin reads back as
    ''' Value_0.
    ''' </summary>
    Dim strTin As String
    ''' <summary>
    ''' Public and raw, like valTin. The Tout getter maps this index through the same 38-entry
    ''' table, so a value above 37 also reads back as Value_0.
    ''' </summary>
    Public valTout As Byte
    ''' <summary>
    ''' Plays the same role as strTin: the Tout setter writes it and the Tout getter does not read
    ''' it.
    ''' </summary>
    Dim strTout As String
    ''' <summary>
    ''' The reply constructor stores the back level byte from block offset 14 unchanged. Backlvl
    ''' converts it to a percentage only when it is read.
    ''' </summary>
    Dim valBacklvl As Byte
    ''' <summary>
    ''' The manual level comes from block offset 15 of a reply and is converted by Manlvl in the
    ''' same way as the back level.
    ''' </summary>
    Dim valManlvl As Byte

    'Gleiche Bedeutung, einmal eindeutig für WM an einmal gleich belegt für 16bit und onoff
    'das gleiche gilt für valBitsWMxxxx und valBitsWMxxxx_en
    Dim valBitsWM As DimConfigBitsWM
    ''' <summary>
    ''' The constructor without a reply assigns none of these eight fields, so they keep the enum
    ''' default of 0, which agrees with valBitsWM = 0. After a reply, each German and English pair
    ''' holds the same 0 or 1 taken from one bit of block offset 16.
    ''' </summary>
    Dim valBitsWM16bit As anaus
    Dim valBitsWM16bit_en As onoff
    Dim valBitsWMBaseload As anaus
    Dim valBitsWMBaseload_en As onoff
    ''' <summary>
    ''' Bypass pairs the types ausauto and offauto instead of anaus and onoff. Its setters still
    ''' copy only the number from one field to the other.
    ''' </summary>
    Dim valBitsWMBypass As ausauto
    Dim valBitsWMBypass_en As offauto
    Dim valBitsWMPriority As anaus
    Dim valBitsWMPriority_en As onoff

    ''' <summary>
    ''' Filled from block offset 18 of a reply, or set to 46 by the constructor without a reply. It
    ''' is read only through Ioffset.
    ''' </summary>
    Dim valIoffset As Byte
    ''' <summary>
    ''' Holds the whole relay byte from block offset 19. ToString tests bit &amp;H4 for the bypass
    ''' suffix, and outside the dimming mode it tests bit &amp;H8 to choose ON or OFF.
    ''' </summary>
    Dim valRelaybitsWM As RelaybitsWM
    ''' <summary>
    ''' Holds the 16-bit PWM word. ToString turns it into a percentage by multiplying by 100 and
    ''' dividing by 65280.
    ''' </summary>
    Dim valPwmlvl As Integer
    ''' <summary>
    ''' Held as Integer, so the default of 50000 for valTo fits. After a reply, both values come
    ''' from 16-bit words at block offsets 22 and 24.
    ''' </summary>
    Dim valTi As Integer
    Dim valTo As Integer
    ''' <summary>
    ''' ToString tests bit &amp;H40 of this word for the baseload suffix. The grid shows the word
    ''' only through Descriptor_Mbits, which applies a mask on each read.
    ''' </summary>
    Dim valMbits As DimMessageBits
    ''' <summary>
    ''' Holds the same word under the English-named enum and is read by Descriptor_Mbits_en.
    ''' </summary>
    Dim valMbits_en As DimMessageBits_en
    ''' <summary>
    ''' A single byte from block offset 28, read only through Curdown and 0 by default.
    ''' </summary>
    Dim valCurdown As Byte
    ''' <summary>
    ''' Holds the raw error byte. Everything else reads it through the Dimmer_Errs getter, which
    ''' reduces it to bit 0 before any comparison.
    ''' </summary>
    Dim valDimmer_Errs As DimErrors
    Dim valDimmer_Errs_en As DimErrors_en
    ''' <summary>
    ''' Kept as text made of the whole part, a comma and one digit. Both constructors build it that
    ''' way, and Cube_Temp converts it to Double on every read.
    ''' </summary>
    Dim valCube_Temp As String
    ''' <summary>
    ''' Holds tenths of an ampere, taken from block offset 32 of a reply. Dimmer_Output_Current
    ''' turns it into text for the grid.
    ''' </summary>
    Dim valDimmer_Output_Current As Integer

    'Construktoren
    Public Sub New(ByVal _oem As OEM, ByVal pos As Short)
        ' This constructor fills in defaults without a reply. data keeps the zero-filled 1501-byte
        ' array from its declaration, and the OEM value comes from the caller.
        mypos = pos
        ' Number and mypos start out equal, but later only Number can change.
        valnumber = pos
        oem = _oem

        'Initialisierung der Standartwerte
        valMode = DimmerMode._0_0_0_0_0_0_1_1
        ' Both curve fields start at _a0, so the German and the English curve rows show the same
        ' entry from the start.
        valCurve_en = DimmerCurve_en._a0
        valCurve = DimmerCurve._a0
        ' The default switch level is given in percent and converted once. This is the same path
        ' the Swlvl1 setter takes, so the stored byte equals what a grid entry of 50 would store.
        valSwlvl1 = CONSTANT.Level_to_DMX(50)
        ' Written as the raw byte 0 without Level_to_DMX, unlike the switch level and the maximum
        ' level on either side of it.
        valMinlvl = 0
        ' 100 percent is the top of the Maxlvl setter's 30..100 range, and it is converted the
        ' same way a grid entry of 100 would be.
        valMaxlvl = CONSTANT.Level_to_DMX(100)
        ' Index 3 is the Value_30ms entry of the Tin table.
        valTin = 3
        ' Index 0 reads back from Tout as Value_0, the first entry of the time table.
        valTout = 0
        ' The back and manual levels start as the raw byte 0, without conversion.
        valBacklvl = 0
        valManlvl = 0

        ' After the &H3F mask in its getter, BitsWM reads 0. This matches the single-bit fields,
        ' which stay unassigned.
        valBitsWM = 0
        ' The default address is the channel position plus one, so channel 0 starts at address 1.
        valOut1 = pos + 1

        valIoffset = 46

        valRelaybitsWM = RelaybitsWM.Bit_0

        ' With Pwmlvl at 0 and the default dimming mode, ToString shows "Level: 0%" for a channel
        ' built without a reply, because 0 * 100 / 65280 is 0.
        valPwmlvl = 0
        valTi = 12500
        valTo = 50000

        ' Both copies of the message word start with the same two flags, so switching the program
        ' language does not change what the message row shows.
        valMbits = DimMessageBits.Bit_2 Or DimMessageBits.Bit_6
        valMbits_en = DimMessageBits_en.Bit_2 Or DimMessageBits_en.Bit_6
        valCurdown = 0
        ' Both error copies start with the same flag. Through the Dimmer_Errs getter, this flag
        ' also decides whether GetProperties adds the temperature and current rows for a channel
        ' built without a reply.
        valDimmer_Errs = DimErrors.Bit_0
        valDimmer_Errs_en = DimErrors_en.Bit_0

        'Aufbereitungen erzeugen um den String zum Faktor zu machen
        Dim pre As Double
        pre = 0 / 256
        Dim str As String
        ' CStr formats with the current culture, while the reply constructor formats with the
        ' invariant culture. With pre fixed at 0, both give "0".
        str = CStr(pre)

        ' Here pre is 0, so the text is "0" with no comma. The else branch runs, and a channel
        ' built without a reply shows the temperature string "0,0".
        If str.Split(",").Length > 1 Then
            valCube_Temp = CStr(0) + "," + str.Substring(2, 1)
        Else : valCube_Temp = CStr(0) + "," + str
        End If


        ' Through Dimmer_Output_Current, a stored 0 shows as "0,0 A".
        valDimmer_Output_Current = 0

    End Sub

    ''' <summary>
    ''' Every value here comes from the reply buffer, and none is range-checked. Values outside the
    ''' setters' ranges are kept exactly as read, and only later writes through the properties are
    ''' checked.
    ''' </summary>
    Public Sub New(ByVal daten() As Byte, ByVal pos As Short)
        ' The caller's array is kept by reference, not copied, and it replaces the 1501-byte array
        ' from the field declaration.
        data = daten
        ' mypos must be set before any read below, because every offset is computed from it.
        ' Reordering these lines would read channel 0's block for every channel.
        mypos = pos
        valnumber = pos
        ' The OEM value comes from offset 14 of the reply, outside the channel blocks, so every
        ' channel built from the same reply gets the same value.
        oem = Mainform.MakeInt16(data, 14)

        ' Each channel owns a 40-byte block that starts at offset 100 + pos * 40, so channel 0
        ' starts at 100 and channel 2 at 180. Every read below uses this same base plus a fixed
        ' offset inside the block, so the offsets must stay unique within the 40 bytes.
        ' Single-byte fields sit at block offsets 6 to 31, and the 16-bit fields go through
        ' Mainform.MakeInt16. The reply must reach at least index 131 + pos * 40 for the
        ' single-byte reads, or the array access throws IndexOutOfRangeException; for channel 3
        ' that is index 251.
        valOut1 = Mainform.MakeInt16(data, 100 + mypos * 40)
        ' The mode byte is cast to DimmerMode without a range check. Any value other than
        ' _0_0_0_0_0_0_1_1 makes GetProperties and ToString take the non-dimming path.
        valMode = data(106 + mypos * 40)
        ' Curve and Curve_en read the same byte: one enum carries German names and the other
        ' English names for the grid. Their setters keep the two equal.
        valCurve_en = data(107 + mypos * 40)
        valCurve = data(107 + mypos * 40)
        ' Stored as the raw DMX byte from block offset 8. Swlvl1 converts it to a percentage when
        ' it is read.
        valSwlvl1 = data(108 + mypos * 40)
        valMinlvl = data(110 + mypos * 40)
        valMaxlvl = data(111 + mypos * 40)
        ' Block offsets 12 and 13 hold the Tin and Tout indexes. Each is stored raw and later
        ' mapped through the 38-entry time table by its getter.
        valTin = data(112 + mypos * 40)
        valTout = data(113 + mypos * 40)
        valBacklvl = data(114 + mypos * 40)
        valManlvl = data(115 + mypos * 40)

        ' Block offset 16 holds the config bits. valBitsWM keeps the whole byte, and the lines
        ' below split out bit 4 (16-bit), bit 0 (baseload), bit 1 (bypass) and bit 2 (priority),
        ' each as 0 or 1. Example: a byte of &H13 gives 16-bit 1, baseload 1, bypass 1, priority
        ' 0. After construction valBitsWM and the single-bit fields are independent, so writing
        ' one does not change the other.
        valBitsWM = data(116 + mypos * 40)
        ' Mask, then shift, so the result is 0 or 1 and fits the two-value enums.
        valBitsWM16bit = (data(116 + mypos * 40) And 16) >> 4
        valBitsWM16bit_en = (data(116 + mypos * 40) And 16) >> 4

        valBitsWMBaseload = data(116 + mypos * 40) And 1
        valBitsWMBaseload_en = data(116 + mypos * 40) And 1

        valBitsWMBypass = (data(116 + mypos * 40) And 2) >> 1
        valBitsWMBypass_en = (data(116 + mypos * 40) And 2) >> 1

        valBitsWMPriority = (data(116 + mypos * 40) And 4) >> 2
        valBitsWMPriority_en = (data(116 + mypos * 40) And 4) >> 2

        ' The Ioffset and relay bits have no setters, so only a new reply changes them.
        valIoffset = data(118 + mypos * 40)
        valRelaybitsWM = data(119 + mypos * 40)

        ' The 16-bit words start two bytes apart at block offsets 20, 22, 24 and 26, and the next
        ' single byte follows at block offset 28.
        valPwmlvl = Mainform.MakeInt16(data, 120 + mypos * 40)
        valTi = Mainform.MakeInt16(data, 122 + mypos * 40)
        valTo = Mainform.MakeInt16(data, 124 + mypos * 40)
        valMbits = Mainform.MakeInt16(data, 126 + mypos * 40)
        ' Mbits and Mbits_en read the same 16-bit word. Neither has a setter, so they cannot
        ' diverge.
        valMbits_en = Mainform.MakeInt16(data, 126 + mypos * 40)
        valCurdown = data(128 + mypos * 40)
        ' The error byte at block offset 29 feeds both error copies.
        valDimmer_Errs = data(129 + mypos * 40)
        valDimmer_Errs_en = data(129 + mypos * 40)
        ' pre exists only to build the temperature text below and is not kept after the
        ' constructor ends.
        Dim pre As Double
        ' The fraction byte at block offset 31 becomes a fraction of one. Its highest value is 255
        ' / 256 = 0.99609375, so pre stays below 1 and its text always starts with "0". The
        ' Substring(2, 1) below relies on that leading "0,".
        pre = data(131 + mypos * 40) / 256
        Dim str As String
        str = pre.ToString(Globalization.CultureInfo.InvariantCulture).Replace(".", ",")

        ' Written in the invariant culture with the dot replaced by a comma, the text splits into
        ' two parts and Substring(2, 1) takes the first digit after "0,". The stored string is the
        ' integer byte at block offset 30, a comma, and that one digit, so the value is truncated,
        ' not rounded.
        ' Example: integer byte 42 and fraction byte 200 give 200 / 256 = 0.78125, text "0,78125",
        ' stored "42,7". A fraction byte of 0 gives the text "0" with no comma, so the else branch
        ' stores "42,0".
        If str.Split(",").Length > 1 Then
            valCube_Temp = CStr(data(130 + mypos * 40)) + "," + str.Substring(2, 1)
        Else : valCube_Temp = CStr(data(130 + mypos * 40)) + "," + str
        End If

        ' The current is a 16-bit value in tenths of an ampere. Dimmer_Output_Current formats it.
        valDimmer_Output_Current = Mainform.MakeInt16(data, 132 + mypos * 40)

    End Sub

    'Get/Set
    Public Property Number() As Integer
        Get
            ' Number starts equal to the position but is separate from mypos, so changing it does
            ' not change which block was read.
            Return valnumber
        End Get
        Set(ByVal value As Integer)
            ' valnumber is Short, so a value outside -32768 to 32767 throws OverflowException on
            ' assignment.
            valnumber = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns whatever is stored, including an unchecked reply value or the pos + 1
    ''' default. Only writes through this setter are limited to 0..512. Example: position 511 gets a
    ''' default of 512, while position 512 gets 513, which the setter would refuse.
    ''' </summary>
    Public Property Out1() As Integer
        Set(ByVal value As Integer)
            ' Accepts 0 to 512 inclusive. Anything else throws ArgumentOutOfRangeException before
            ' the assignment, so the old address stays in place.
            If value < 0 Or value > 512 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Out1, value, My.Resources.Str_Erlaubte_Werte + "0..512")
            valOut1 = value
        End Set
        Get
            Return valOut1
        End Get
    End Property

    ''' <summary>
    ''' The setter accepts any DimmerMode value without a check. Because GetProperties and ToString
    ''' both test valMode directly, writing Mode changes both the row set and the summary text.
    ''' </summary>
    Public Property Mode() As DimmerMode
        Get
            Return valMode
        End Get
        Set(ByVal value As DimmerMode)
            valMode = value
        End Set
    End Property

    Public Property Curve() As DimmerCurve
        Get
            Return valCurve
        End Get
        Set(ByVal value As DimmerCurve)
            ' Curve and Curve_en share one numeric value. Setting either one copies the number
            ' into the other, so the German and English views never disagree.
            valCurve = value
            valCurve_en = value
        End Set
    End Property

    Public Property Curve_en() As DimmerCurve_en
        Get
            Return valCurve_en
        End Get
        Set(ByVal value As DimmerCurve_en)
            valCurve_en = value
            valCurve = value
        End Set
    End Property

    ''' <summary>
    ''' This row appears only outside the dimming mode. Example: writing 0 throws, writing 1 stores
    ''' Level_to_DMX(1), and writing 101 throws.
    ''' </summary>
    Public Property Swlvl1() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valSwlvl1)
        End Get
        Set(ByVal value As Byte)
            ' The switch level accepts 1 to 100 percent, so 0 is rejected. The byte holds
            ' CONSTANT.Level_to_DMX of the percentage, and the getter returns
            ' CONSTANT.DMX_to_Level of that byte, not the number that was written.
            If value < 1 Or value > 100 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Swlvl1, value, My.Resources.Str_Erlaubte_Werte + "1..100")

            valSwlvl1 = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' This row appears only in the dimming mode, next to Maxlvl. Its setter and Maxlvl's setter
    ''' check against fixed bounds, not against each other's current value.
    ''' </summary>
    Public Property Minlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valMinlvl)
        End Get
        Set(ByVal value As Byte)
            ' The minimum level is capped at 29 and Maxlvl starts at 30, so values entered through
            ' these setters always keep the minimum below the maximum. Values read from the reply
            ' do not pass through either check.
            If value < 0 Or value > 29 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Minlvl, value, My.Resources.Str_Erlaubte_Werte + "0..29")

            valMinlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' Example: writing 29 throws, 30 and 100 are accepted, and 101 throws. In each rejected case
    ''' the stored byte is unchanged.
    ''' </summary>
    Public Property Maxlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valMaxlvl)
        End Get
        Set(ByVal value As Byte)
            ' The lower limit of 30 is one above Minlvl's upper limit of 29.
            If value < 30 Or value > 100 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Maxlvl, value, My.Resources.Str_Erlaubte_Werte + "30..100")
            valMaxlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' These attributes describe the property to code that reflects on it directly. The grid row
    ''' comes from Descriptor_Tin, which brings its own category and converter.
    ''' </summary>
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(TimeStringConverter2))> _
    Public Property Tin() As String
        Set(ByVal value As String)
            ' The text is saved in strTin before it is mapped, whether or not it matches a table
            ' entry.
            strTin = value

            ' Maps the displayed time text to its index 0 to 37. The steps are 10 ms up to 90 ms,
            ' 0.1 s up to 0.9 s, 1 s up to 9 s, and 10 s up to 100 s. The text is compared against
            ' the resource strings of the current language, so text in another language or any
            ' unknown text falls to Case Else and stores 0. If two resource strings were equal,
            ' the first matching case would win, so the order of the cases matters.
            Select Case strTin
                Case My.Resources.Value_0 : valTin = 0
                Case My.Resources.Value_10ms : valTin = 1
                Case My.Resources.Value_20ms : valTin = 2
                Case My.Resources.Value_30ms : valTin = 3
                Case My.Resources.Value_40ms : valTin = 4
                Case My.Resources.Value_50ms : valTin = 5
                Case My.Resources.Value_60ms : valTin = 6
                Case My.Resources.Value_70ms : valTin = 7
                Case My.Resources.Value_80ms : valTin = 8
                Case My.Resources.Value_90ms : valTin = 9
                Case My.Resources.Value_0p1s : valTin = 10
                Case My.Resources.Value_0p2s : valTin = 11
                Case My.Resources.Value_0p3s : valTin = 12
                Case My.Resources.Value_0p4s : valTin = 13
                Case My.Resources.Value_0p5s : valTin = 14
                Case My.Resources.Value_0p6s : valTin = 15
                Case My.Resources.Value_0p7s : valTin = 16
                Case My.Resources.Value_0p8s : valTin = 17
                Case My.Resources.Value_0p9s : valTin = 18
                Case My.Resources.Value_1s : valTin = 19
                Case My.Resources.Value_2s : valTin = 20
                Case My.Resources.Value_3s : valTin = 21
                Case My.Resources.Value_4s : valTin = 22
                Case My.Resources.Value_5s : valTin = 23
                Case My.Resources.Value_6s : valTin = 24
                Case My.Resources.Value_7s : valTin = 25
                Case My.Resources.Value_8s : valTin = 26
                Case My.Resources.Value_9s : valTin = 27
                Case My.Resources.Value_10s : valTin = 28
                Case My.Resources.Value_20s : valTin = 29
                Case My.Resources.Value_30s : valTin = 30
                Case My.Resources.Value_40s : valTin = 31
                Case My.Resources.Value_50s : valTin = 32
                Case My.Resources.Value_60s : valTin = 33
                Case My.Resources.Value_70s : valTin = 34
                Case My.Resources.Value_80s : valTin = 35
                Case My.Resources.Value_90s : valTin = 36
                Case My.Resources.Value_100s : valTin = 37

                Case Else : valTin = 0
            End Select
        End Set
        Get
            ' Reverse of the setter. An index above 37, which a reply byte can hold, reads back as
            ' Value_0, while valTin keeps the raw number.
            Select Case valTin

                ' Example: valTin 10 reads as Value_0p1s and valTin 28 reads as Value_10s.
                Case 0 : Return My.Resources.Value_0
                Case 1 : Return My.Resources.Value_10ms
                Case 2 : Return My.Resources.Value_20ms
                Case 3 : Return My.Resources.Value_30ms
                Case 4 : Return My.Resources.Value_40ms
                Case 5 : Return My.Resources.Value_50ms
                Case 6 : Return My.Resources.Value_60ms
                Case 7 : Return My.Resources.Value_70ms
                Case 8 : Return My.Resources.Value_80ms
                Case 9 : Return My.Resources.Value_90ms
                Case 10 : Return My.Resources.Value_0p1s
                Case 11 : Return My.Resources.Value_0p2s
                Case 12 : Return My.Resources.Value_0p3s
                Case 13 : Return My.Resources.Value_0p4s
                Case 14 : Return My.Resources.Value_0p5s
                Case 15 : Return My.Resources.Value_0p6s
                Case 16 : Return My.Resources.Value_0p7s
                Case 17 : Return My.Resources.Value_0p8s
                Case 18 : Return My.Resources.Value_0p9s
                Case 19 : Return My.Resources.Value_1s
                Case 20 : Return My.Resources.Value_2s
                Case 21 : Return My.Resources.Value_3s
                Case 22 : Return My.Resources.Value_4s
                Case 23 : Return My.Resources.Value_5s
                Case 24 : Return My.Resources.Value_6s
                Case 25 : Return My.Resources.Value_7s
                Case 26 : Return My.Resources.Value_8s
                Case 27 : Return My.Resources.Value_9s
                Case 28 : Return My.Resources.Value_10s
                Case 29 : Return My.Resources.Value_20s
                Case 30 : Return My.Resources.Value_30s
                Case 31 : Return My.Resources.Value_40s
                Case 32 : Return My.Resources.Value_50s
                Case 33 : Return My.Resources.Value_60s
                Case 34 : Return My.Resources.Value_70s
                Case 35 : Return My.Resources.Value_80s
                Case 36 : Return My.Resources.Value_90s
                Case 37 : Return My.Resources.Value_100s
                Case Else : Return My.Resources.Value_0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Carries the same attribute set as Tin. As with Tin, the grid row itself comes from
    ''' Descriptor_Tout.
    ''' </summary>
    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(TimeStringConverter2))> _
    Public Property Tout() As String
        Set(ByVal value As String)
            strTout = value

            ' Same table and same fallback as Tin. Both tables must list the same 38 entries in
            ' the same order, or a time written to one reads back differently from the other.
            Select Case strTout
                Case My.Resources.Value_0 : valTout = 0
                Case My.Resources.Value_10ms : valTout = 1
                Case My.Resources.Value_20ms : valTout = 2
                Case My.Resources.Value_30ms : valTout = 3
                Case My.Resources.Value_40ms : valTout = 4
                Case My.Resources.Value_50ms : valTout = 5
                Case My.Resources.Value_60ms : valTout = 6
                Case My.Resources.Value_70ms : valTout = 7
                Case My.Resources.Value_80ms : valTout = 8
                Case My.Resources.Value_90ms : valTout = 9
                Case My.Resources.Value_0p1s : valTout = 10
                Case My.Resources.Value_0p2s : valTout = 11
                Case My.Resources.Value_0p3s : valTout = 12
                Case My.Resources.Value_0p4s : valTout = 13
                Case My.Resources.Value_0p5s : valTout = 14
                Case My.Resources.Value_0p6s : valTout = 15
                Case My.Resources.Value_0p7s : valTout = 16
                Case My.Resources.Value_0p8s : valTout = 17
                Case My.Resources.Value_0p9s : valTout = 18
                Case My.Resources.Value_1s : valTout = 19
                Case My.Resources.Value_2s : valTout = 20
                Case My.Resources.Value_3s : valTout = 21
                Case My.Resources.Value_4s : valTout = 22
                Case My.Resources.Value_5s : valTout = 23
                Case My.Resources.Value_6s : valTout = 24
                Case My.Resources.Value_7s : valTout = 25
                Case My.Resources.Value_8s : valTout = 26
                Case My.Resources.Value_9s : valTout = 27
                Case My.Resources.Value_10s : valTout = 28
                Case My.Resources.Value_20s : valTout = 29
                Case My.Resources.Value_30s : valTout = 30
                Case My.Resources.Value_40s : valTout = 31
                Case My.Resources.Value_50s : valTout = 32
                Case My.Resources.Value_60s : valTout = 33
                Case My.Resources.Value_70s : valTout = 34
                Case My.Resources.Value_80s : valTout = 35
                Case My.Resources.Value_90s : valTout = 36
                Case My.Resources.Value_100s : valTout = 37

                Case Else : valTout = 0
            End Select
        End Set
        Get
            ' This mirrors the Tin getter. Example: a raw index of 19 reads as Value_1s, and a raw
            ' 200 from a reply reads as Value_0.
            Select Case valTout

                Case 0 : Return My.Resources.Value_0
                Case 1 : Return My.Resources.Value_10ms
                Case 2 : Return My.Resources.Value_20ms
                Case 3 : Return My.Resources.Value_30ms
                Case 4 : Return My.Resources.Value_40ms
                Case 5 : Return My.Resources.Value_50ms
                Case 6 : Return My.Resources.Value_60ms
                Case 7 : Return My.Resources.Value_70ms
                Case 8 : Return My.Resources.Value_80ms
                Case 9 : Return My.Resources.Value_90ms
                Case 10 : Return My.Resources.Value_0p1s
                Case 11 : Return My.Resources.Value_0p2s
                Case 12 : Return My.Resources.Value_0p3s
                Case 13 : Return My.Resources.Value_0p4s
                Case 14 : Return My.Resources.Value_0p5s
                Case 15 : Return My.Resources.Value_0p6s
                Case 16 : Return My.Resources.Value_0p7s
                Case 17 : Return My.Resources.Value_0p8s
                Case 18 : Return My.Resources.Value_0p9s
                Case 19 : Return My.Resources.Value_1s
                Case 20 : Return My.Resources.Value_2s
                Case 21 : Return My.Resources.Value_3s
                Case 22 : Return My.Resources.Value_4s
                Case 23 : Return My.Resources.Value_5s
                Case 24 : Return My.Resources.Value_6s
                Case 25 : Return My.Resources.Value_7s
                Case 26 : Return My.Resources.Value_8s
                Case 27 : Return My.Resources.Value_9s
                Case 28 : Return My.Resources.Value_10s
                Case 29 : Return My.Resources.Value_20s
                Case 30 : Return My.Resources.Value_30s
                Case 31 : Return My.Resources.Value_40s
                Case 32 : Return My.Resources.Value_50s
                Case 33 : Return My.Resources.Value_60s
                Case 34 : Return My.Resources.Value_70s
                Case 35 : Return My.Resources.Value_80s
                Case 36 : Return My.Resources.Value_90s
                Case 37 : Return My.Resources.Value_100s
                Case Else : Return My.Resources.Value_0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Shown in every row set and in both languages, so this check applies whatever the mode is.
    ''' </summary>
    Public Property Backlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valBacklvl)
        End Get
        Set(ByVal value As Byte)
            ' Back and manual levels take the full range 0 to 100 and are stored as DMX, like the
            ' other levels.
            If value < 0 Or value > 100 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Backlvl, value, My.Resources.Str_Erlaubte_Werte + "0..100")

            valBacklvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 0..100 range and the same DMX conversion as Backlvl, and is also shown in
    ''' every row set.
    ''' </summary>
    Public Property Manlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(valManlvl)
        End Get
        Set(ByVal value As Byte)
            If value < 0 Or value > 100 Then Throw New ArgumentOutOfRangeException(My.Resources.Name_Dim_Manlvl, value, My.Resources.Str_Erlaubte_Werte + "0..100")

            valManlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' Descriptor_BitsWM reads and writes through this property. The four single-bit properties
    ''' below neither read nor write it.
    ''' </summary>
    Public Property BitsWM() As DimConfigBitsWM
        Get
            ' Only bits 0 to 5 are returned, and bits 6 and 7 of the raw byte are dropped.
            ' Example: a raw &HD5 reads as &H15. The setter stores the value without masking.
            Return valBitsWM And &H3F
        End Get
        Set(ByVal value As DimConfigBitsWM)
            valBitsWM = value
        End Set
    End Property

    ''' <summary>
    ''' The German row sets use this property and the English ones use BitsWM16bit_en. Because both
    ''' setters write both fields, switching language keeps the shown value.
    ''' </summary>
    Public Property BitsWM16bit() As anaus
        Get
            Return valBitsWM16bit
        End Get
        Set(ByVal value As anaus)
            ' Each bit option has an anaus or ausauto form and an onoff or offauto form, and a
            ' write to either form updates both. Only the number is carried across, so both enums
            ' of a pair must give 0 and 1 the same meaning. None of these setters changes
            ' valBitsWM.
            valBitsWM16bit = value
            valBitsWM16bit_en = value
        End Set
    End Property

    ''' <summary>
    ''' The English row sets use this property. In both modes it is the only bit option shown
    ''' outside the dimming layout.
    ''' </summary>
    Public Property BitsWM16bit_en() As onoff
        Get
            Return valBitsWM16bit_en
        End Get
        Set(ByVal value As onoff)
            valBitsWM16bit_en = value
            valBitsWM16bit = value
        End Set
    End Property

    ''' <summary>
    ''' Baseload is shown only in the dimming mode. After a reply it holds bit 0 of block offset 16.
    ''' </summary>
    Public Property BitsWMBaseload() As anaus
        Get
            Return valBitsWMBaseload
        End Get
        Set(ByVal value As anaus)
            valBitsWMBaseload = value
            valBitsWMBaseload_en = value
        End Set
    End Property

    Public Property BitsWMBaseload_en() As onoff
        Get
            Return valBitsWMBaseload_en
        End Get
        Set(ByVal value As onoff)
            valBitsWMBaseload_en = value
            valBitsWMBaseload = value
        End Set
    End Property

    ''' <summary>
    ''' Holds bit 1 of block offset 16 after a reply. The bypass suffix in ToString does not read
    ''' this field.
    ''' </summary>
    Public Property BitsWMBypass() As ausauto
        Get
            Return valBitsWMBypass
        End Get
        Set(ByVal value As ausauto)
            valBitsWMBypass = value
            valBitsWMBypass_en = value
        End Set
    End Property

    Public Property BitsWMBypass_en() As offauto
        Get
            Return valBitsWMBypass_en
        End Get
        Set(ByVal value As offauto)
            valBitsWMBypass_en = value
            valBitsWMBypass = value
        End Set
    End Property

    ''' <summary>
    ''' Holds bit 2 of block offset 16 after a reply, and is shown only in the dimming mode.
    ''' </summary>
    Public Property BitsWMPriority() As anaus
        Get
            Return valBitsWMPriority
        End Get
        Set(ByVal value As anaus)
            valBitsWMPriority = value
            valBitsWMPriority_en = value
        End Set
    End Property

    Public Property BitsWMPriority_en() As onoff
        Get
            Return valBitsWMPriority_en
        End Get
        Set(ByVal value As onoff)
            valBitsWMPriority_en = value
            valBitsWMPriority = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so the value changes only when a new instance is built from another
    ''' reply.
    ''' </summary>
    Public ReadOnly Property Ioffset() As Byte
        Get
            Return valIoffset
        End Get
    End Property

    ''' <summary>
    ''' Returns the whole relay byte. ToString reads the field directly instead of going through
    ''' this property.
    ''' </summary>
    Public ReadOnly Property RelaybitsWM() As RelaybitsWM
        Get
            Return valRelaybitsWM
        End Get
    End Property

    ''' <summary>
    ''' The Editor attribute names VisualizedPWMConverter as the UITypeEditor. The grid row comes
    ''' from Descriptor_Pwmlvl, which repeats the attribute.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(VisualizedPWMConverter), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Pwmlvl() As Integer
        Get
            Return valPwmlvl
        End Get
        Set(ByVal value As Integer)
            ' The setter does no range check. Example for the ToString percentage: 65280 gives 100
            ' %, and 65535 gives 100.39, which CInt turns into 100.
            valPwmlvl = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only. It holds the reply word, or 12500 by default.
    ''' </summary>
    Public ReadOnly Property Ti() As Integer
        Get
            Return valTi
        End Get
    End Property

    ''' <summary>
    ''' The trailing underscore is needed because To is a reserved word in Visual Basic. The
    ''' property is read-only, with a default of 50000.
    ''' </summary>
    Public ReadOnly Property To_() As Integer
        Get
            Return valTo
        End Get
    End Property

    ''' <summary>
    ''' Returns the whole word. Masking to &amp;HFF or &amp;H3F happens only in the descriptors, so
    ''' ToString still sees bit &amp;H40 in either mode.
    ''' </summary>
    Public ReadOnly Property Mbits() As DimMessageBits
        Get
            Return valMbits
        End Get
    End Property

    Public ReadOnly Property Mbits_en() As DimMessageBits_en
        Get
            Return valMbits_en
        End Get
    End Property


    ''' <summary>
    ''' Read-only byte from block offset 28, 0 when the channel is built without a reply.
    ''' </summary>
    Public ReadOnly Property Curdown() As Byte
        Get
            Return valCurdown
        End Get
    End Property

    Public ReadOnly Property Dimmer_Errs() As DimErrors
        Get
            ' Masking with &HFFFFFFFF, which is Integer -1 in VB, keeps every bit, so the test is
            ' only "is any bit set". When a bit is set, only bit 0 is returned; when none is set,
            ' And &HFF also gives 0. This getter therefore only returns 0 or bit 0. Example: a raw
            ' value of 6 reads as 0, and a raw 5 reads as 1. ToString and GetProperties both
            ' depend on this result.
            If (valDimmer_Errs And &HFFFFFFFF) <> 0 Then
                Return valDimmer_Errs And 1
            Else
                Return valDimmer_Errs And &HFF
            End If
        End Get
    End Property

    Public ReadOnly Property Dimmer_Errs_en() As DimErrors_en
        Get
            ' Same rule as Dimmer_Errs: only bit 0 of the English-named copy survives, so both
            ' getters agree for the same reply byte.
            If (valDimmer_Errs_en And &HFFFFFFFF) <> 0 Then
                Return valDimmer_Errs_en And 1
            Else
                Return valDimmer_Errs_en And &HFF
            End If
        End Get
    End Property

    ''' <summary>
    ''' Example: the default "0,0" becomes "0.0" and parses to 0, and "42,7" parses to 42.7.
    ''' </summary>
    Public ReadOnly Property Cube_Temp() As Double
        Get
            ' The stored string is converted to Double on every read, with the comma in "42,7"
            ' taken as the decimal separator whatever the culture.
            Return Double.Parse(valCube_Temp.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Public ReadOnly Property Dimmer_Output_Current() As String
        Get
            ' The value is in tenths of an ampere. Integer division and Mod split it into whole
            ' and tenth parts. Example: 123 gives "12,3 A", and 5 gives "0,5 A". The comma is
            ' fixed text and does not come from the culture.
            Return (valDimmer_Output_Current \ 10) & "," & (valDimmer_Output_Current Mod 10) & " A"
        End Get
    End Property
    ''' <summary>
    ''' Builds a one-line summary from the address, the mode and flags in the relay, message and
    ''' error fields. In the dimming mode the suffixes follow in the order bypass, baseload, error.
    ''' Outside it only the error suffix is used.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim m_str_Err As String = String.Empty
        Dim m_str_Baseload As String = String.Empty
        Dim m_str_Bypass As String = String.Empty

        ' Only Dimmer_Errs feeds the error suffix, so the suffix appears only when its bit-0 flag
        ' is set. The language setting only picks the word.
        If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            ' Dimmer_Errs only returns 0 or its bit-0 value, so this comparison tests that single
            ' flag.
            If Me.Dimmer_Errs > 0 Then m_str_Err = ", Fehler"
        Else
            If Me.Dimmer_Errs > 0 Then m_str_Err = ", error"
        End If

        ' The bypass text comes from relay bit &H4, not from the bypass config bit. The baseload
        ' text comes from message bit &H40, not from the baseload config bit.
        If valRelaybitsWM And &H4 Then m_str_Bypass = ", Bypass"
        ' Under Option Strict Off the And result is converted to Boolean, so any nonzero result
        ' counts as set. Example: valMbits &H44 And &H40 gives &H40, which is True.
        If valMbits And &H40 Then m_str_Baseload = ", Baseload"

        ' Uses the same mode test as GetProperties, so the summary text and the grid rows always
        ' follow one mode. Example: Pwmlvl 653 gives 65300 / 65280 = 1.0003 and shows "Level: 1%".
        If valMode = DimmerMode._0_0_0_0_0_0_1_1 Then
            ' Pwmlvl is scaled so that 65280 reads as 100 %, and CInt rounds the quotient.
            ' Example: Pwmlvl 32640 gives 32640 * 100 / 65280 = 50, shown as "Level: 50%".
            Return "DMX: " & Out1.ToString & ", Level: " & CInt(Pwmlvl * 100 / 65280) & "%" & m_str_Bypass & m_str_Baseload & m_str_Err
        Else
            ' Outside the dimming mode the channel is shown as switched, and relay bit &H8 picks
            ' ON or OFF.
            If valRelaybitsWM And &H8 Then
                ' "ON" is followed by two spaces so that "ON  (NonDim)" and "OFF (NonDim)" have
                ' the same length.
                Return "DMX: " & Out1.ToString + ", ON  (NonDim)" & m_str_Err
            Else : Return "DMX: " & Out1.ToString + ", OFF (NonDim)" & m_str_Err
            End If
        End If

    End Function

    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        ' Passing True as noCustomTypeDesc makes TypeDescriptor skip this class's own
        ' ICustomTypeDescriptor. Without it, the call would come back here endlessly. The other
        ' Get methods below use the same flag.
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    ''' <summary>
    ''' Returns the full type name from reflection. Passing True skips this class's own descriptor,
    ''' just as in GetAttributes.
    ''' </summary>
    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    ''' <summary>
    ''' The TypeConverter attribute on this class names VTPropertyTypeConverter, and this call
    ''' returns the converter chosen from the class's attributes.
    ''' </summary>
    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    ''' <summary>
    ''' The class declares no events, so there is no default event to report.
    ''' </summary>
    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    ''' <summary>
    ''' The class carries no DefaultProperty attribute, so no row is marked as the default.
    ''' </summary>
    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    ''' <summary>
    ''' Returns an editor for the object as a whole. Editors for single rows come from each
    ''' descriptor's own attributes, as with Pwmlvl.
    ''' </summary>
    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    ''' <summary>
    ''' The class declares no events, so this overload returns an empty collection.
    ''' </summary>
    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' With no events declared, the attribute filter has nothing to act on and the collection is
    ''' empty here too.
    ''' </summary>
    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Delegates to the overload, so both entry points return the same rows.
        Return GetProperties(Nothing)
    End Function

    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Passing Nothing creates an empty collection, and each Add below appends one descriptor.
        ' New descriptor objects are created on every call, so no descriptor is shared between
        ' instances.
        Dim myPropertDesciptorCollection As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        ' The row set depends on the mode and the program language, and it is rebuilt on every
        ' call. The dimming mode gets curve, back and manual level, the four WM bit options, min
        ' and max level, fade times, message bits, errors and PWM level. Any other mode gets only
        ' address, mode, switch level, back and manual level, the 16-bit option, message bits and
        ' errors. Swlvl1 appears only outside the dimming mode, and Minlvl, Maxlvl, Tin and Tout
        ' only inside it. The attributes argument does not change the result.
        If valMode = DimmerMode._0_0_0_0_0_0_1_1 Then

            ' Address and mode come first in both row sets.
            myPropertDesciptorCollection.Add(New Descriptor_Out1("1. Dimmer Setup"))
            ' The Mode row is present in both layouts, so the user can always switch back to the
            ' other one.
            myPropertDesciptorCollection.Add(New Descriptor_Mode("1. Dimmer Setup"))

            ' The German and English rows differ only in which enum of each pair is shown. Both
            ' descriptors of a pair end up in the same underlying fields.
            If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                ' The German dimming rows pair Curve with the four anaus and ausauto option rows.
                myPropertDesciptorCollection.Add(New Descriptor_Curve("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Backlvl("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Manlvl("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWM16bit("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMBaseload("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMBypass("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMPriority("1. Dimmer Setup"))
            Else
                ' These are the English rows in the same order. Only the curve and bit-option
                ' descriptors change, while Backlvl and Manlvl are the same objects in both
                ' languages.
                myPropertDesciptorCollection.Add(New Descriptor_Curve_en("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Backlvl("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Manlvl("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWM16bit_en("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMBaseload_en("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMBypass_en("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_BitsWMPriority_en("1. Dimmer Setup"))
            End If


            ' Minlvl and Maxlvl appear only in this branch, so their paired ranges can be edited
            ' only in the dimming mode.
            myPropertDesciptorCollection.Add(New Descriptor_Minlvl("1. Dimmer Setup"))
            myPropertDesciptorCollection.Add(New Descriptor_Maxlvl("1. Dimmer Setup"))

            ' The Tin and Tout rows get their TimeStringConverter2 from the descriptors' own
            ' attribute lists.
            myPropertDesciptorCollection.Add(New Descriptor_Tin("1. Dimmer Setup"))
            myPropertDesciptorCollection.Add(New Descriptor_Tout("1. Dimmer Setup"))

            If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                ' The dimming view shows the message bits through mask &HFF, which covers all
                ' eight low bits. The non-dimming view uses &H3F instead.
                myPropertDesciptorCollection.Add(New Descriptor_Mbits("1. Dimmer Setup", &HFF))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Errs("1. Dimmer Setup"))
            Else
                myPropertDesciptorCollection.Add(New Descriptor_Mbits_en("1. Dimmer Setup", &HFF))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Errs_en("1. Dimmer Setup"))
            End If

            ' This read-only PWM row, with its VisualizedPWMConverter editor, exists only in the
            ' dimming mode.
            myPropertDesciptorCollection.Add(New Descriptor_Pwmlvl("1. Dimmer Setup"))

            ' The temperature and current rows are added only while the Bit_0 flag of Dimmer_Errs
            ' is clear. With that flag set, the grid shows neither value.
            If (Dimmer_Errs And DimErrors.Bit_0) = 0 Then
                myPropertDesciptorCollection.Add(New Descriptor_Cube_Temp("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Output_Current("1. Dimmer Setup"))
            End If


        Else
            ' The non-dimming layout starts with the same address and mode rows as the dimming
            ' layout.
            myPropertDesciptorCollection.Add(New Descriptor_Out1("1. Dimmer Setup"))
            myPropertDesciptorCollection.Add(New Descriptor_Mode("1. Dimmer Setup"))
            ' Swlvl1 appears only in this branch, in place of the Minlvl, Maxlvl, Tin and Tout
            ' rows.
            myPropertDesciptorCollection.Add(New Descriptor_Swlvl1("1. Dimmer Setup"))
            myPropertDesciptorCollection.Add(New Descriptor_Backlvl("1. Dimmer Setup"))
            myPropertDesciptorCollection.Add(New Descriptor_Manlvl("1. Dimmer Setup"))
            ' Of the four bit options, only the 16-bit option is shown outside the dimming mode.
            ' Baseload, bypass and priority are left out.
            If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                myPropertDesciptorCollection.Add(New Descriptor_BitsWM16bit("1. Dimmer Setup"))
            Else
                myPropertDesciptorCollection.Add(New Descriptor_BitsWM16bit_en("1. Dimmer Setup"))
            End If


            If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                ' The mask &H3F keeps bits 0 to 5, so bits 6 and 7 of the message word never
                ' appear in the non-dimming view, even when they are set.
                myPropertDesciptorCollection.Add(New Descriptor_Mbits("1. Dimmer Setup", &H3F))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Errs("1. Dimmer Setup"))
            Else
                myPropertDesciptorCollection.Add(New Descriptor_Mbits_en("1. Dimmer Setup", &H3F))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Errs_en("1. Dimmer Setup"))
            End If

            ' The same error test as in the dimming branch decides whether the temperature and
            ' current rows appear.
            If (Dimmer_Errs And DimErrors.Bit_0) = 0 Then
                myPropertDesciptorCollection.Add(New Descriptor_Cube_Temp("1. Dimmer Setup"))
                myPropertDesciptorCollection.Add(New Descriptor_Dimmer_Output_Current("1. Dimmer Setup"))
            End If

        End If

        ' Each call returns a new collection, so later edits cannot change a collection the grid
        ' already holds.
        Return myPropertDesciptorCollection

    End Function


    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' Descriptors get this instance as their component.
        Return Me
    End Function

    ''' <summary>
    ''' Every descriptor below follows this pattern. GetValue and SetValue cast the component to
    ''' DALDARELDimReplyChanWM and go through its public property, so the range checks in the setters
    ''' still apply to grid edits. RefreshProperties.All makes the grid query GetProperties again
    ''' after each edit, and that is what swaps the row set when Mode changes. CanResetValue and
    ''' ShouldSerializeValue return False, so the grid offers no reset and never shows a value in
    ''' bold as changed.
    ''' </summary>
    Public Class Descriptor_Out1 : Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' The row name and description come from My.Resources strings. The category argument is
        ''' passed in by GetProperties.
        ''' </summary>
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Out1,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Out1),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The cast throws InvalidCastException when the component is some other type. The grid
            ' passes the instance that GetPropertyOwner returns.
            Return CType(component, DALDARELDimReplyChanWM).Out1
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' Because PropertyType is Integer, the grid's converter turns typed text into an
                ' Integer before SetValue runs.
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A number outside 0..512 throws in the Out1 setter, the grid reports the exception,
            ' and the stored address stays as it was.
            CType(component, DALDARELDimReplyChanWM).Out1 = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Because PropertyType is DimmerMode, the grid offers the enum's values for selection.
    ''' </summary>
    Public Class Descriptor_Mode : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Mode,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Mode),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Mode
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writing Mode changes the row layout, and with RefreshProperties.All the grid
            ' rebuilds its rows at once.
            CType(component, DALDARELDimReplyChanWM).Mode = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the German curve row. It shows DimmerCurve values.
    ''' </summary>
    Public Class Descriptor_Curve : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Curve,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Curve),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Curve
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerCurve)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The Curve setter already copies into Curve_en, so the next line leaves the pair as
            ' it is.
            CType(component, DALDARELDimReplyChanWM).Curve = value
            CType(component, DALDARELDimReplyChanWM).Curve_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Uses the same resource name and description as Descriptor_Curve. Only the enum type differs.
    ''' </summary>
    Public Class Descriptor_Curve_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Curve,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Curve),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Curve_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerCurve_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Curve is assigned first and Curve_en second. Both setters copy the same number, so
            ' the pair ends up equal.
            CType(component, DALDARELDimReplyChanWM).Curve = value
            CType(component, DALDARELDimReplyChanWM).Curve_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A Byte row, so the grid rejects text that is not a byte before the setter's 1..100 check
    ''' runs.
    ''' </summary>
    Public Class Descriptor_Swlvl1 : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Swlvl1,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Swlvl1),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Swlvl1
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A value that passes the grid's Byte conversion but lies outside 1..100 throws in the
            ' Swlvl1 setter.
            CType(component, DALDARELDimReplyChanWM).Swlvl1 = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A Byte row, shown only in the dimming layout.
    ''' </summary>
    Public Class Descriptor_Minlvl : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Minlvl,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Minlvl),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Minlvl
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A value of 30 or more throws in the Minlvl setter, and the stored level stays as it
            ' was.
            CType(component, DALDARELDimReplyChanWM).Minlvl = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A Byte row, shown only in the dimming layout next to Minlvl.
    ''' </summary>
    Public Class Descriptor_Maxlvl : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Maxlvl,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Maxlvl),
                               New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Maxlvl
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A value below 30 or above 100 throws in the Maxlvl setter.
            CType(component, DALDARELDimReplyChanWM).Maxlvl = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A String row whose choices come from the TimeStringConverter2 attribute added in the
    ''' constructor.
    ''' </summary>
    Public Class Descriptor_Tin : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            ' The descriptor repeats the TimeStringConverter2 attribute because the grid takes the
            ' converter from the descriptor's own attributes, not from the property it wraps.
            MyBase.New(My.Resources.Name_Dim_Tin,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Tin), New System.ComponentModel.CategoryAttribute(""),
                               New System.ComponentModel.TypeConverterAttribute(GetType(TimeStringConverter2))
                               })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Any exception from the Tin getter is swallowed, and the row shows an empty value
            ' instead of an error.
            Try
                Return CType(component, DALDARELDimReplyChanWM).Tin
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' The row holds the displayed time text, not the index stored in valTin.
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Text not found in the table is not rejected. The Tin setter stores index 0, so the
            ' row then shows Value_0.
            CType(component, DALDARELDimReplyChanWM).Tin = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Built the same way as Descriptor_Tin, but it reads and writes Tout.
    ''' </summary>
    Public Class Descriptor_Tout : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Tout,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Tout), New System.ComponentModel.CategoryAttribute(""),
                               New System.ComponentModel.TypeConverterAttribute(GetType(TimeStringConverter2))
                               })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Any exception from the Tout getter is swallowed, and the row shows an empty value
            ' instead of an error.
            Try
                Return CType(component, DALDARELDimReplyChanWM).Tout
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Same mapping as Tin: text outside the table becomes index 0.
            CType(component, DALDARELDimReplyChanWM).Tout = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Has no converter or editor attribute. The same descriptor type is used in both languages and
    ''' both modes.
    ''' </summary>
    Public Class Descriptor_Backlvl : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Backlvl,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Backlvl), New System.ComponentModel.CategoryAttribute("")
                               })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Backlvl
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The Backlvl setter checks 0..100 and stores the converted DMX byte.
            CType(component, DALDARELDimReplyChanWM).Backlvl = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Built like Descriptor_Backlvl, and likewise used in every row set.
    ''' </summary>
    Public Class Descriptor_Manlvl : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Manlvl,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                                New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Manlvl), New System.ComponentModel.CategoryAttribute("")
                               })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Manlvl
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The Manlvl setter applies the 0..100 check before it stores the byte.
            CType(component, DALDARELDimReplyChanWM).Manlvl = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Wraps the whole config byte through the masked BitsWM getter, so bits 6 and 7 never show
    ''' here.
    ''' </summary>
    Public Class Descriptor_BitsWM : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Bits,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Bits),
                              New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).BitsWM
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimConfigBitsWM)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes valBitsWM only. The four single-bit fields keep their values.
            CType(component, DALDARELDimReplyChanWM).BitsWM = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the German 16-bit row, typed as anaus.
    ''' </summary>
    Public Class Descriptor_BitsWM16bit : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Bits16bit,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Bits16bit),
                              New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWM16bit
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Goes through the BitsWM16bit setter, which updates both the anaus and the onoff
            ' field.
            CType(component, DALDARELDimReplyChanWM).BitsWM16bit = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the English 16-bit row, typed as onoff, with the same resource name as the German
    ''' row.
    ''' </summary>
    Public Class Descriptor_BitsWM16bit_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Bits16bit,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Bits16bit),
                              New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWM16bit_en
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
            ' The BitsWM16bit_en setter copies the number into the German field as well.
            CType(component, DALDARELDimReplyChanWM).BitsWM16bit_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the German priority row, typed as anaus, and it appears only in the dimming layout.
    ''' </summary>
    Public Class Descriptor_BitsWMPriority : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsPriority,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsPriority),
                              New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMPriority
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Goes through the BitsWMPriority setter, which writes both priority fields.
            CType(component, DALDARELDimReplyChanWM).BitsWMPriority = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the English priority row, typed as onoff.
    ''' </summary>
    Public Class Descriptor_BitsWMPriority_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsPriority,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsPriority),
                              New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMPriority_en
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
            CType(component, DALDARELDimReplyChanWM).BitsWMPriority_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the German baseload row, typed as anaus.
    ''' </summary>
    Public Class Descriptor_BitsWMBaseload : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsBaseload,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsBaseload),
                               New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMBaseload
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The BitsWMBaseload setter keeps the English field equal to this one.
            CType(component, DALDARELDimReplyChanWM).BitsWMBaseload = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the English baseload row, typed as onoff.
    ''' </summary>
    Public Class Descriptor_BitsWMBaseload_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsBaseload,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsBaseload),
                               New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMBaseload_en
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
            CType(component, DALDARELDimReplyChanWM).BitsWMBaseload_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the German bypass row, typed as ausauto.
    ''' </summary>
    Public Class Descriptor_BitsWMBypass : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsBypass,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsBypass),
                               New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMBypass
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The BitsWMBypass setter keeps the offauto field equal to this one.
            CType(component, DALDARELDimReplyChanWM).BitsWMBypass = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' This is the English bypass row, typed as offauto.
    ''' </summary>
    Public Class Descriptor_BitsWMBypass_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_BitsBypass,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_BitsBypass),
                               New System.ComponentModel.CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChanWM).BitsWMBypass_en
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReplyChanWM).BitsWMBypass_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A read-only Byte row over Ioffset.
    ''' </summary>
    Public Class Descriptor_Ioffset : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Ioffset,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Ioffset),
                              New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Ioffset
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' IsReadOnly is True and SetValue does nothing, matching the read-only class
                ' property.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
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
    ''' A read-only row over the whole relay byte. As with Ioffset, IsReadOnly is True and SetValue
    ''' does nothing.
    ''' </summary>
    Public Class Descriptor_RelaybitsWM : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Relaybits,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Relaybits),
                              New System.ComponentModel.CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).RelaybitsWM
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(RelaybitsWM)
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
    ''' Shows the PWM level with the VisualizedPWMConverter editor taken from the attribute list
    ''' below.
    ''' </summary>
    Public Class Descriptor_Pwmlvl : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            ' The Editor attribute is repeated here for the same reason as the converter on Tin:
            ' the grid takes the editor from the descriptor's attributes.
            MyBase.New(My.Resources.Name_Dim_Lvl,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Lvl),
                              New System.ComponentModel.CategoryAttribute(""),
                              New System.ComponentModel.EditorAttribute(GetType(VisualizedPWMConverter), GetType(System.Drawing.Design.UITypeEditor))
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the Integer from the Pwmlvl property, without scaling.
            Return CType(component, DALDARELDimReplyChanWM).Pwmlvl
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Read-only in the grid even though the class property has a setter. Grid edits of
                ' the PWM level are not possible.
                Return True
            End Get
        End Property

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
    ''' A read-only Integer row over Ti.
    ''' </summary>
    Public Class Descriptor_Ti : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Ti,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Ti),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).Ti
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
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

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A read-only Integer row over To_.
    ''' </summary>
    Public Class Descriptor_To : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_To,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_To),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChanWM).To_
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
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

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' PropertyType is DimMessageBits, so the grid shows the masked word using that enum's names.
    ''' </summary>
    Public Class Descriptor_Mbits : Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' The mask is stored per instance, so one descriptor type serves both views: GetProperties
        ''' passes &amp;HFF for the dimming mode and &amp;H3F otherwise. The mask is applied on each
        ''' read, and the stored message word stays whole.
        ''' </summary>
        Private mybitmask As Integer
        Sub New(ByVal category As String, ByVal bitmask As Integer)
            MyBase.New(My.Resources.Name_Dim_Mbits,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Mbits),
                              New System.ComponentModel.CategoryAttribute("")
                         })
            mybitmask = bitmask
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Example: Mbits &HC4 with mask &H3F shows &H04.
            Return CType(component, DALDARELDimReplyChanWM).Mbits And CType(mybitmask, DimMessageBits)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimMessageBits)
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
    ''' Works the same way as Descriptor_Mbits, but over the English-named copy of the message word.
    ''' </summary>
    Public Class Descriptor_Mbits_en : Inherits System.ComponentModel.PropertyDescriptor
        Private mybitmask As Integer
        Sub New(ByVal category As String, ByVal bitmask As Integer)
            MyBase.New(My.Resources.Name_Dim_Mbits,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Mbits),
                              New System.ComponentModel.CategoryAttribute("")
                         })
            mybitmask = bitmask
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The mask is converted to DimMessageBits_en so that the And stays within that enum
            ' type.
            Return CType(component, DALDARELDimReplyChanWM).Mbits_en And CType(mybitmask, DimMessageBits_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimMessageBits_en)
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
    ''' A read-only DimErrors row, used by the German row sets.
    ''' </summary>
    Public Class Descriptor_Dimmer_Errs : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Dimmer_errs,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Dimmer_errs),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Goes through Dimmer_Errs, so only the bit-0 flag ever shows here.
            Return CType(component, DALDARELDimReplyChanWM).Dimmer_Errs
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A read-only DimErrors_en row, used by the English row sets.
    ''' </summary>
    Public Class Descriptor_Dimmer_Errs_en : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Dimmer_errs,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Dimmer_errs),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Goes through Dimmer_Errs_en, which also keeps only bit 0.
            Return CType(component, DALDARELDimReplyChanWM).Dimmer_Errs_en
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' A read-only Double row. It appears only while the bit-0 error flag is clear.
    ''' </summary>
    Public Class Descriptor_Cube_Temp : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Cube_Temp,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Cube_Temp),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the Double that Cube_Temp converts from the stored string.
            Return CType(component, DALDARELDimReplyChanWM).Cube_Temp
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Double)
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
    ''' A read-only text row that appears under the same condition as the temperature row.
    ''' </summary>
    Public Class Descriptor_Dimmer_Output_Current : Inherits System.ComponentModel.PropertyDescriptor
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Name_Dim_Dimmer_Output_Current,
                               New System.Attribute() {CategoryAttribute.Data,
                               New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All),
                               New System.ComponentModel.DescriptionAttribute(My.Resources.Description_Dim_Dimmer_Output_Current),
                              New System.ComponentModel.CategoryAttribute("")
                         })
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChanWM)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the formatted "whole,tenth A" text, which is why PropertyType is String.
            Return CType(component, DALDARELDimReplyChanWM).Dimmer_Output_Current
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

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


End Class
End Namespace
