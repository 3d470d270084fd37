Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' One dimmer channel taken from a reply buffer, shown in a PropertyGrid through
''' ICustomTypeDescriptor. Every option that has a German and an English enum is stored twice, and
''' each setter writes both fields, so the pair always holds the same number whichever language's
''' grid made the change.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class DALDARELDimReplyChan
    Implements ICustomTypeDescriptor
    ''' <summary>
    ''' Starts equal to the constructor's pos argument, and is only ever returned by Number. No
    ''' buffer offset is ever computed from it, so changing it cannot shift which bytes belong to
    ''' this channel.
    ''' </summary>
    Dim valnumber As Int16
    ''' <summary>
    ''' The byte constructor replaces this array with a reference to the caller's buffer, not a
    ''' copy. The default constructor leaves it as 1501 zeroed bytes.
    ''' </summary>
    Dim data(1500) As Byte
    ''' <summary>
    ''' Channel index for every per-channel offset in the byte constructor. Each channel owns a
    ''' 40-byte block starting at 100 + mypos * 40, so channel 0 starts at byte 100 and channel 2 at
    ''' byte 180.
    ''' </summary>
    Private mypos As Int16
    ''' <summary>
    ''' Filled from the word at offset 14 shared by all channels, or passed straight in by the
    ''' default-values constructor.
    ''' </summary>
    Private valOem As OEM
    ''' <summary>
    ''' Word at the start of the channel's block. Out1 limits grid edits to 0..512, but the byte
    ''' constructor copies whatever the buffer holds without that check.
    ''' </summary>
    Private valOut1 As Int32      'DMX-In
    ''' <summary>
    ''' Word at offset 104 of the block. The default constructor sets it to 0 for every position.
    ''' </summary>
    Private valOut3 As Int32
    ''' <summary>
    ''' Decides both the property layout GetProperties builds and the text ToString returns. Only
    ''' _a0 selects the analog layout; any other value selects the switching layout.
    ''' </summary>
    Private valMode As DimmerMode 'Kanalmodi
    ''' <summary>
    ''' German enum view of the curve byte. Curve and Curve_en each write this field and valCurve_en
    ''' together.
    ''' </summary>
    Private valCurve As DimmerCurve 'Kennlinie
    ''' <summary>
    ''' English enum view of the same curve byte, read from the same offset 107 as valCurve.
    ''' </summary>
    Private valCurve_en As DimmerCurve_en 'Kennlinie
    ''' <summary>
    ''' Kept in DMX units, like the other level fields below. The percentage conversion happens only
    ''' in the property getters and setters.
    ''' </summary>
    Private valSwlvl1 As Byte     'Ein/Aus Schwelle
    Private valMinlvl As Byte     '0-Level in v/1000
    Private valMaxlvl As Byte     '100 Level in v/1000
    ''' <summary>
    ''' Public, so code can read or write the raw time code directly without the Tin text mapping.
    ''' The byte constructor reads it from offset 112 of the block.
    ''' </summary>
    Public valTin As Byte         'Einlaufzeit
    ''' <summary>
    ''' Receives the last text passed to the Tin setter. The Tin getter builds its text from valTin,
    ''' not from this field.
    ''' </summary>
    Private strTin As String      'Einlaufzeit
    ''' <summary>
    ''' Public raw fade-out code, read from offset 113. Tout maps it to text with the same 0..37
    ''' table that Tin uses.
    ''' </summary>
    Public valTout As Byte        'Auslaufzeit
    ''' <summary>
    ''' Receives the last text passed to the Tout setter. Only valTout decides what the Tout getter
    ''' returns.
    ''' </summary>
    Private strTout As String     'Auslaufzeit
    ''' <summary>
    ''' DMX-unit level. Backlvl converts it to a percentage on read and accepts 0..100 percent on
    ''' write.
    ''' </summary>
    Private valBacklvl As Byte    'Rückfall Level
    ''' <summary>
    ''' DMX-unit level with the same conversion and 0..100 limit as valBacklvl, applied through
    ''' Manlvl.
    ''' </summary>
    Private valManlvl As Byte     'Manueller Wert in v/1000
    ''' <summary>
    ''' Whole byte 116 of the block. The four flag fields below are single bits copied from it once
    ''' in the byte constructor. Setting a flag property does not change this byte, and setting Bits
    ''' does not change the flags.
    ''' </summary>
    Private valBits As DimConfigBits  'Bit0: Soft-Aus, Bit1= Dimmer defekt, Bit2= Not-Aus
    ''' <summary>
    ''' Bit 4 of byte 116, shifted down to 0 or 1.
    ''' </summary>
    Private valBits16bit As anaus 'Bit4
    ''' <summary>
    ''' Same bit as valBits16bit, typed with the English enum.
    ''' </summary>
    Private valBits16bit_en As onoff 'Bit4
    ''' <summary>
    ''' Bit 0 of byte 116. It needs no shift because masking with 1 already gives 0 or 1.
    ''' </summary>
    Private valBitsBaseload As anaus 'Bit0
    Private valBitsBaseload_en As onoff 'Bit0
    ''' <summary>
    ''' Bit 1 of byte 116, typed with the ausauto enum rather than anaus.
    ''' </summary>
    Private valBitsBypass As ausauto 'Bit1
    Private valBitsBypass_en As offauto 'Bit1
    ''' <summary>
    ''' Bit 2 of byte 116, shifted down to 0 or 1.
    ''' </summary>
    Private valBitsPriority As anaus 'Bit2
    Private valBitsPriority_en As onoff 'Bit2
    ''' <summary>
    ''' Byte at offset 118 of the block. The default constructor sets it to 46 for positions 0..11
    ''' and to 0 above that.
    ''' </summary>
    Private valIoffset As Byte    'Schaltrelais
    ''' <summary>
    ''' Byte at offset 119. ToString tests its Bit_2 for the bypass note and its Bit_3 for the
    ''' ON/OFF text of switching channels.
    ''' </summary>
    Private valRelaybits As Relaybits  'Schaltrelais
    ''' <summary>
    ''' 16-bit word at offset 120. In analog mode ToString turns it into the level percentage.
    ''' </summary>
    Private valPwmlvl As Int32    'PWM in v/1000  (0=aus; 65535=100%)
    ''' <summary>
    ''' Word at offset 122. Positions 0..11 default to 12500.
    ''' </summary>
    Private valTi As Int32        'PWM Einlaufzeit (4-ms Ticks)
    ''' <summary>
    ''' Word at offset 124. Positions 0..11 default to 50000.
    ''' </summary>
    Private valTo As Int32        'PWM Auslaufzeit
    ''' <summary>
    ''' 16-bit word at offset 126. ToString tests its Bit_6 for the Baseload note, and only in this
    ''' German field.
    ''' </summary>
    Private valMbits As DimMessageBits
    ''' <summary>
    ''' English twin of valMbits, read from the same word so both start equal.
    ''' </summary>
    Private valMbits_en As DimMessageBits_en
    ''' <summary>
    ''' Byte at offset 128, exposed only through the read-only Curdown property.
    ''' </summary>
    Private valCurdown As Byte
    ''' <summary>
    ''' Byte at offset 129. Its Bit_0 decides whether the temperature and current rows are listed,
    ''' and it collapses the reported error value to 1.
    ''' </summary>
    Private valDimmer_Errs As DimErrors
    Private valDimmer_Errs_en As DimErrors_en
    ''' <summary>
    ''' Temperature kept as text with a comma separator, such as "25,5". Cube_Temp parses it back to
    ''' Double on every read.
    ''' </summary>
    Dim valCube_Temp As String
    ''' <summary>
    ''' Output current in tenths of an ampere, read from the word at offset 132.
    ''' </summary>
    Dim valDimmer_Output_Current As Int32

    ''' <summary>
    ''' Builds a channel from built-in defaults instead of a reply buffer. pos both fills mypos and
    ''' valnumber and picks one of the preset groups in the Select Case below.
    ''' </summary>
    Sub New(ByVal _oem As OEM, ByVal pos As Int16)
        'Standard-Werte!!

        Me.mypos = pos
        ' Number and mypos start equal, but only mypos is used for buffer offsets.
        Me.valnumber = pos
        ' The OEM value is stored unchanged. None of the defaults below depend on it.
        Me.valOem = _oem
        'Anschlüsse
        Me.valOut3 = 0 ' DMX-In von 3. Gerät in der Gruppe (für Gruppensteuerung)

        ''Kanalmodus:  analog 0..10V; 1 bis 4 Schaltkontakte, verdecktes RGB; DMX-Gerät
        Me.valMode = DimmerMode._a0

        'Kennlinien
        Me.valCurve_en = DimmerCurve_en._a0
        ' Both curve fields get _a0, so the German and English views start equal, the same state
        ' that the curve setters maintain.
        Me.valCurve = DimmerCurve._a0  'Standard DIN EN 60598: x^1.6

        'Schwellen
        Me.valSwlvl1 = CONSTANT.Level_to_DMX(50)   '50% ab dem gehts an
        ' The Minlvl default of 0% and the Maxlvl default of 100% lie inside the 0..29 and 30..100
        ' ranges that the two setters enforce.
        Me.valMinlvl = 0   '0% Level
        Me.valMaxlvl = CONSTANT.Level_to_DMX(100)  '100% Level

        'Zeiten (gelten für alle 5 Kanäle)
        Me.valTout = 0

        'Backlvl und Manuallevel
        Me.valBacklvl = 0 '0%
        ' valTin is not set before the Select Case. Every branch below sets it: code 3 for
        ' positions 0..11 and 0 otherwise.
        Me.valManlvl = 0  'Kein Manueller level (immer ausgeschaltet)

        'Boolsche Einstellungen
        Me.valBits = 0

        'Mixbits
        Select Case pos
            ' Positions 0 to 5 default to DMX addresses 1 to 6 (pos + 1). Positions 6 to 11 get
            ' address 0 and fixed PWM presets.
            Case Is = 0, 1, 2, 3, 4, 5 '.. 0-5 sind reine Dimmer mit Kanalauswahl
                ' Positions 0..5 share message bits 2 and 6 and a PWM level of 0. Only valOut1
                ' differs between them.
                Me.valMbits = DimMessageBits.Bit_2 Or DimMessageBits.Bit_6
                Me.valMbits_en = DimMessageBits_en.Bit_2 Or DimMessageBits_en.Bit_6
                ' Ti 12500 and To 50000 are the same for every position from 0 to 11. Only the
                ' message bits, the PWM level and the DMX address change between presets.
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 0
                Me.valRelaybits = Relaybits.Bit_0
                ' Ioffset 46, relay Bit_0 and Tin code 3 are also shared by positions 0..11. Code
                ' 3 maps to Value_30ms in the Tin table.
                Me.valIoffset = 46
                Me.valTin = 3
                ' Position 4, for example, gets DMX address 5. The highest value reached here is
                ' 6, well inside Out1's 0..512 range.
                Me.valOut1 = pos + 1
                ' Error Bit_0 is set by default. Dimmer_Errs then reads as 1, and GetProperties
                ' hides the temperature and current rows for these channels.
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            ' Positions 6 through 11 differ only in message bits and PWM level. Each has DMX
            ' address 0 and the same timing, relay and error defaults as positions 0..5.
            Case Is = 6
                'LED Blau AA
                Me.valMbits = DimMessageBits.Bit_2
                Me.valMbits_en = DimMessageBits_en.Bit_2
                Me.valTo = 50000
                Me.valTi = 12500
                ' Each of positions 6..11 has its own fixed PWM preset, stored in raw 16-bit units
                ' like a value read from a buffer.
                Me.valPwmlvl = 59507
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                ' Address 0 for the preset channels is also the lowest value the Out1 setter
                ' accepts.
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0

            Case Is = 7
                'LED Blau A
                Me.valMbits = DimMessageBits.Bit_0 Or DimMessageBits.Bit_2 Or DimMessageBits.Bit_3 Or DimMessageBits.Bit_4 Or DimMessageBits.Bit_6
                ' The English field gets the same bit pattern as the German one, keeping the pair
                ' equal as the byte constructor does.
                Me.valMbits_en = DimMessageBits_en.Bit_0 Or DimMessageBits_en.Bit_2 Or DimMessageBits_en.Bit_3 Or DimMessageBits_en.Bit_4 Or DimMessageBits_en.Bit_6
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 13392
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            Case Is = 8
                'LED Blau B
                Me.valMbits = DimMessageBits.Bit_2 Or DimMessageBits.Bit_4 Or DimMessageBits.Bit_6
                Me.valMbits_en = DimMessageBits_en.Bit_2 Or DimMessageBits_en.Bit_4 Or DimMessageBits_en.Bit_6
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 51710
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            Case Is = 9
                'LED Blau
                Me.valMbits = DimMessageBits.Bit_1 Or DimMessageBits.Bit_2 Or DimMessageBits.Bit_6
                Me.valMbits_en = DimMessageBits_en.Bit_1 Or DimMessageBits_en.Bit_2 Or DimMessageBits_en.Bit_6
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 21063
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            Case Is = 10
                'LED Blau OKS
                Me.valMbits = DimMessageBits.Bit_5
                Me.valMbits_en = DimMessageBits_en.Bit_5
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 37032
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            Case Is = 11
                'LED Blau AB
                Me.valMbits = DimMessageBits.Bit_0 Or DimMessageBits.Bit_1 Or DimMessageBits.Bit_3 Or DimMessageBits.Bit_4
                ' Like positions 6 and 10, position 11 lacks message bit 6, so ToString adds no
                ' Baseload note for it. Positions 0..5, 7, 8 and 9 carry that bit.
                Me.valMbits_en = DimMessageBits_en.Bit_0 Or DimMessageBits_en.Bit_1 Or DimMessageBits_en.Bit_3 Or DimMessageBits_en.Bit_4
                Me.valTo = 50000
                Me.valTi = 12500
                Me.valPwmlvl = 14126
                Me.valRelaybits = Relaybits.Bit_0
                Me.valIoffset = 46
                Me.valTin = 3
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_0
                Me.valDimmer_Errs_en = DimErrors_en.Bit_0
            ' Every position above 11 starts with all message, time, relay and error fields at
            ' zero.
            Case Else
                Me.valMbits = DimMessageBits.Bit_keine
                Me.valMbits_en = DimMessageBits_en.Bit_keine
                Me.valTo = 0
                Me.valTi = 0
                Me.valPwmlvl = 0
                ' Relaybits is cleared with the literal 0 here, while positions 0..11 set Bit_0.
                Me.valRelaybits = 0
                Me.valIoffset = 0
                Me.valTin = 0
                Me.valOut1 = 0
                Me.valDimmer_Errs = DimErrors.Bit_keine
                Me.valDimmer_Errs_en = DimErrors_en.Bit_keine
        End Select

        ' Curdown and the output current start at 0 for every position, whatever branch the Select
        ' Case took.
        Me.valCurdown = 0
        ' This default uses the same "integer,digit" text format that the byte constructor builds.
        Me.valCube_Temp = "0,0"
        Me.valDimmer_Output_Current = 0
    End Sub

    ''' <summary>
    ''' Decodes one channel from a reply buffer. Each field is read once here at its offset within
    ''' the channel's block. The fields are plain values, so later changes to the caller's buffer do
    ''' not update them.
    ''' </summary>
    Sub New(ByVal daten() As Byte, ByVal pos As Int16)
        ' The class only reads from this array, and only here in this constructor.
        Me.data = daten
        Me.mypos = pos
        ' valnumber gets the same index as mypos, so Number reports the channel position until
        ' someone sets it.
        Me.valnumber = pos
        ' The OEM word sits at offset 14, the same for all channels, so it does not depend on
        ' mypos.
        Me.valOem = Mainform.MakeInt16(data, 14)

        'Anschlüsse
        Me.valOut1 = Mainform.MakeInt16(data, 100 + mypos * 40)  'DMX-In des 1 Kanals
        Me.valOut3 = Mainform.MakeInt16(data, 104 + mypos * 40) ' DMX-In von 3. Gerät in der Gruppe (für Gruppensteuerung)

        ''Kanalmodus:  analog 0..10V; 1 bis 4 Schaltkontakte, verdecktes RGB; DMX-Gerät
        Me.valMode = data(106 + mypos * 40)  'Bit7 = 1 = verdecktes RGB;  Bit7 = 0 = DMX-Gerät; Bit 0..6 = (Anzahl-1) der Schaltkontakte

        'Kennlinien
        Me.valCurve_en = data(107 + mypos * 40) 'Standard DIN EN 60598: x^1.6
        ' Both curve fields come from the same byte, so the German and English views start out
        ' equal.
        Me.valCurve = data(107 + mypos * 40) 'Standard DIN EN 60598: x^1.6

        'Schwellen
        Me.valSwlvl1 = data(108 + mypos * 40)  '50% ab dem gehts an
        ' Minlvl and Maxlvl are copied without the 0..29 and 30..100 checks their setters apply,
        ' so a buffer can bring in values the grid itself would refuse.
        Me.valMinlvl = data(110 + mypos * 40)  '0% Level
        Me.valMaxlvl = data(111 + mypos * 40)  '100% Level

        'Zeiten (gelten für alle 5 Kanäle)
        Me.valTin = data(112 + mypos * 40)
        ' Both time codes are copied as raw bytes. They are mapped to text only when Tin or Tout
        ' is read.
        Me.valTout = data(113 + mypos * 40)

        'Backlvl und Manuallevel
        Me.valBacklvl = data(114 + mypos * 40) '0%  Soft-Off-Level für den Notaus
        ' Backlvl and Manlvl are already DMX values in the buffer, so they are stored directly
        ' without the percentage conversion or the 0..100 check of their setters.
        Me.valManlvl = data(115 + mypos * 40)  'Kein Manueller level (immer ausgeschaltet)

        'Boolsche Einstellungen
        Me.valBits = data(116 + mypos * 40)     'Bit0: Soft-Aus, Bit1= Dimmer defekt, Bit2= Not-Aus
        ' Each flag is one bit of byte 116, masked and shifted down to 0 or 1 so it can be used as
        ' a value of a two-value enum. Example: a byte of 21 (16 + 4 + 1) gives 16bit = 1,
        ' Baseload = 1, Bypass = 0, Priority = 1.
        Me.valBits16bit = (data(116 + mypos * 40) And 16) >> 4     'Bit4: 16-bit-Dimmen
        ' Each _en flag is filled from the same bit as its German partner, so both language views
        ' of every flag start identical.
        Me.valBits16bit_en = (data(116 + mypos * 40) And 16) >> 4     'Bit4: 16-bit-Dimmen
        ' Bit 0 needs no shift: masking with 1 already leaves 0 or 1.
        Me.valBitsBaseload = (data(116 + mypos * 40) And 1)     'Bit0: Baseload
        Me.valBitsBaseload_en = (data(116 + mypos * 40) And 1)     'Bit0: Baseload
        Me.valBitsBypass = (data(116 + mypos * 40) And 2) >> 1     'Bit1: Bypass
        Me.valBitsBypass_en = (data(116 + mypos * 40) And 2) >> 1     'Bit1: Bypass
        ' The priority flag is bit 2, so it is masked with 4 and shifted down by 2. A byte of 4
        ' gives 1 and a byte of 3 gives 0.
        Me.valBitsPriority = (data(116 + mypos * 40) And 4) >> 2     'Bit2: Notaus
        Me.valBitsPriority_en = (data(116 + mypos * 40) And 4) >> 2     'Bit2: Notaus

        'Schaltrelais
        Me.valIoffset = data(118 + mypos * 40)                        'Schranke ab der gedimmt wird; 'Bit5=baseload an/aus; Bit6; Bit7=NotAus an/aus
        ' The relay byte is stored whole. ToString later picks single bits from it.
        Me.valRelaybits = data(119 + mypos * 40)  'Bit0-3= Ch1-4 on/off; Bit4=Bypass (Relais mit dem der Dimmer gebrückt wird); Bit6=Revers; Bit7=Notaus-contcat on/off

        'Verschiedenes
        Me.valPwmlvl = Mainform.MakeInt16(data, 120 + mypos * 40) 'PWM in v/1000  (0=aus; 65535=100%)
        ' The PWM level, Ti and To words lie at offsets 120, 122 and 124, each two bytes apart,
        ' and each goes into an Int32 field.
        Me.valTi = Mainform.MakeInt16(data, 122 + mypos * 40) 'PWM Einlaufzeit (4-ms Ticks)
        Me.valTo = Mainform.MakeInt16(data, 124 + mypos * 40) 'PWM Auslaufzeit (4-ms Ticks); Bit14 = nicht dimmbar


        ' Both message-bit fields are read from the same 16-bit word.
        Me.valMbits = Mainform.MakeInt16(data, 126 + mypos * 40)
        Me.valMbits_en = Mainform.MakeInt16(data, 126 + mypos * 40)

        ' Curdown is the single byte at offset 128.
        Me.valCurdown = data(128 + mypos * 40)
        ' The error byte is stored raw. The bit-0 reduction happens only when Dimmer_Errs or
        ' Dimmer_Errs_en is read.
        Me.valDimmer_Errs = data(129 + mypos * 40)
        Me.valDimmer_Errs_en = data(129 + mypos * 40)
        ' The temperature is built as text. The integer part comes from byte 130 and one
        ' fractional digit from byte 131 taken as 1/256 steps. The Double is turned into a String
        ' in the invariant culture with the dot replaced by a comma. A byte of 128 gives 0.5, then
        ' "0,5", and Substring(2, 1) takes "5", so the result is "N,5". A byte of 64 gives "0,25",
        ' which is cut to "2", not rounded.
        Dim dummy As Double = data(131 + mypos * 40) / 256
        ' Fixing the invariant culture makes the separator always a dot before the Replace.
        ' Without it, the result of the Replace would depend on the machine's number format.
        Dim st_temp As String = dummy.ToString(Globalization.CultureInfo.InvariantCulture).Replace(".", ",")
        ' More than one part after splitting on a comma means the fraction text contained a comma.
        ' When the fraction byte is 0 the text is just "0", there is no comma, and the else branch
        ' appends the whole text, giving "N,0".
        If st_temp.Split(New [Char]() {","c}).Length > 1 Then
            ' Any fraction byte from 1 to 255 gives a value below 1, so the text starts with "0,"
            ' and index 2 is the first fractional digit. Byte 1 gives 0.00390625, which becomes
            ' "N,0".
            valCube_Temp = data(130 + mypos * 40) & "," & st_temp.Substring(2, 1)
        Else
            valCube_Temp = data(130 + mypos * 40) & "," & st_temp
        End If
        ' The current word is read last and kept as an integer. Dimmer_Output_Current turns it
        ' into text only when read.
        Me.valDimmer_Output_Current = Mainform.MakeInt16(data, 132 + mypos * 40)

    End Sub

    ''' <summary>
    ''' Declared Integer while the backing field is Int16, so the getter always widens without loss.
    ''' </summary>
    Public Property Number() As Integer
        Get
            Return Me.valnumber
        End Get
        Set(ByVal value As Integer)
            ' Changing Number only renames the channel. The offsets were applied once in the
            ' constructor and nothing is read again. Values outside the Int16 range raise an
            ' OverflowException when stored.
            valnumber = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the address as read or as last set. ToString puts it at the front of both its analog
    ''' and switching texts.
    ''' </summary>
    Public Property Out1() As Int32
        Get
            Return Me.valOut1
        End Get
        Set(ByVal value As Int32)
            ' Out1 accepts only 0 to 512. Anything else raises an ArgumentOutOfRangeException
            ' before the field changes, so the old value is kept.
            If (value < 0) Or (value > 512) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Out1, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            ' Reached only when the range check passes, so a rejected value never overwrites the
            ' old address.
            Me.valOut1 = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by valOut3, the word at offset 104 of the channel's block.
    ''' </summary>
    Public Property Out3() As Int32
        Get
            Return Me.valOut3
        End Get
        Set(ByVal value As Int32)
            ' Out3 is stored without any range check.
            Me.valOut3 = value
        End Set
    End Property
    ''' <summary>
    ''' Changing Mode switches which layout GetProperties returns on the next refresh. The setter
    ''' itself accepts any DimmerMode value.
    ''' </summary>
    Public Property Mode() As DimmerMode
        Get
            Return Me.valMode
        End Get
        Set(ByVal value As DimmerMode)
            Me.valMode = value
        End Set
    End Property
    ''' <summary>
    ''' German enum view of the curve. The setter keeps the English field equal.
    ''' </summary>
    Public Property Curve() As DimmerCurve
        Get
            Return Me.valCurve
        End Get
        Set(ByVal value As DimmerCurve)
            ' valCurve is written first. The assignment to valCurve_en then converts between the
            ' two enum types through their shared number.
            Me.valCurve = value
            ' Writing the German curve also writes the English field, so both grids show the same
            ' curve.
            Me.valCurve_en = value
        End Set
    End Property
    Public Property Curve_en() As DimmerCurve_en
        Get
            Return Me.valCurve_en
        End Get
        Set(ByVal value As DimmerCurve_en)
            Me.valCurve_en = value
            ' This is the mirror of Curve. Both fields are always changed together.
            Me.valCurve = value
        End Set
    End Property
    ''' <summary>
    ''' Listed only in the switching layout of GetProperties. The analog layout shows Minlvl and
    ''' Maxlvl instead.
    ''' </summary>
    Public Property Swlvl1() As Byte
        Get
            ' The level is stored in DMX units and exposed as a percentage. Both directions go
            ' through the CONSTANT helpers.
            Return CONSTANT.DMX_to_Level(Me.valSwlvl1)
        End Get
        Set(ByVal value As Byte)
            ' The switching threshold must be 1 to 100%. 0 is rejected.
            If (value < 1) Or (value > 100) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Swlvl1, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..100")
            ' Stored after conversion to DMX units, so the getter returns whatever DMX_to_Level
            ' gives for that stored byte.
            Me.valSwlvl1 = CONSTANT.Level_to_DMX(value)
        End Set
    End Property
    ''' <summary>
    ''' Listed only in the analog layout. Reads convert the DMX byte back to a percentage.
    ''' </summary>
    Public Property Minlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(Me.valMinlvl)
        End Get
        Set(ByVal value As Byte)
            ' The minimum is limited to 0 to 29% and the maximum to 30 to 100%. Because the two
            ' ranges do not overlap, values set through these properties always keep the minimum
            ' below the maximum.
            If (value < 0) Or (value > 29) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Minlvl, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..29")
            Me.valMinlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property
    ''' <summary>
    ''' Listed only in the analog layout, next to Minlvl.
    ''' </summary>
    Public Property Maxlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(Me.valMaxlvl)
        End Get
        Set(ByVal value As Byte)
            ' The lower limit of 30 matches the top of the Minlvl range, so a maximum of 30 is
            ' always above any allowed minimum.
            If (value < 30) Or (value > 100) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Maxlvl, value, My.Resources.Strings.Str_Erlaubte_Werte & "30..100")
            Me.valMaxlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property
    ''' <summary>
    ''' GetProperties exposes Tin through Descriptor_Tin, which carries its own
    ''' TypeConverterAttribute with the same TimeStringConverter2.
    ''' </summary>
    <Description(""), Category("1. Allgemeine Einstellungen"), Browsable(True), _
    TypeConverter(GetType(TimeStringConverter2))> _
    Public Property Tin() As String
        Get
            ' Codes 0 to 37 map to fixed steps. 1 to 9 are 10 to 90 ms, 10 to 18 are 0.1 to 0.9 s,
            ' 19 to 27 are 1 to 9 s, and 28 to 37 are 10 to 100 s in steps of 10 s. The default
            ' code 3 is 30 ms and code 23 is 5 s. Any code above 37 reads back as Value_0.
            Select Case valTin
                ' Code 0 and the Case Else fallback return the same text, so a displayed Value_0
                ' does not show whether the stored code was 0 or above 37.
                Case 0
                    Return (My.Resources.Strings.Value_0)
                Case 1
                    Return My.Resources.Strings.Value_10ms
                Case 2
                    Return My.Resources.Strings.Value_20ms
                Case 3
                    Return My.Resources.Strings.Value_30ms
                Case 4
                    Return My.Resources.Strings.Value_40ms
                Case 5
                    Return My.Resources.Strings.Value_50ms
                Case 6
                    Return My.Resources.Strings.Value_60ms
                Case 7
                    Return My.Resources.Strings.Value_70ms
                Case 8
                    Return My.Resources.Strings.Value_80ms
                Case 9
                    Return My.Resources.Strings.Value_90ms
                Case 10
                    Return My.Resources.Strings.Value_0p1s
                Case 11
                    Return My.Resources.Strings.Value_0p2s
                Case 12
                    Return My.Resources.Strings.Value_0p3s
                Case 13
                    Return My.Resources.Strings.Value_0p4s
                Case 14
                    Return My.Resources.Strings.Value_0p5s
                Case 15
                    Return My.Resources.Strings.Value_0p6s
                Case 16
                    Return My.Resources.Strings.Value_0p7s
                Case 17
                    Return My.Resources.Strings.Value_0p8s
                Case 18
                    Return My.Resources.Strings.Value_0p9s
                Case 19
                    Return My.Resources.Strings.Value_1s
                Case 20
                    Return My.Resources.Strings.Value_2s
                Case 21
                    Return My.Resources.Strings.Value_3s
                Case 22
                    Return My.Resources.Strings.Value_4s
                Case 23
                    Return My.Resources.Strings.Value_5s
                Case 24
                    Return My.Resources.Strings.Value_6s
                Case 25
                    Return My.Resources.Strings.Value_7s
                Case 26
                    Return My.Resources.Strings.Value_8s
                Case 27
                    Return My.Resources.Strings.Value_9s
                Case 28
                    Return My.Resources.Strings.Value_10s
                Case 29
                    Return My.Resources.Strings.Value_20s
                Case 30
                    Return My.Resources.Strings.Value_30s
                Case 31
                    Return My.Resources.Strings.Value_40s
                Case 32
                    Return My.Resources.Strings.Value_50s
                Case 33
                    Return My.Resources.Strings.Value_60s
                Case 34
                    Return My.Resources.Strings.Value_70s
                Case 35
                    Return My.Resources.Strings.Value_80s
                Case 36
                    Return My.Resources.Strings.Value_90s
                Case 37
                    Return My.Resources.Strings.Value_100s
                Case Else
                    Return My.Resources.Strings.Value_0

            End Select
        End Get
        Set(ByVal value As String)
            ' The text is matched against the resource strings of the current UI language. Text
            ' that matches none of them, including text from the other language, stores code 0. An
            ' out-of-range code read from the device is therefore written back as 0.
            Me.strTin = value
            ' If two resource texts were equal, the first matching Case would win and the later
            ' code could not be reached.
            Select Case Me.strTin
                ' Each Case reads its resource text at the moment of the call, so the match
                ' follows the UI culture in effect when the value is set.
                Case My.Resources.Strings.Value_0
                    valTin = 0
                Case My.Resources.Strings.Value_10ms
                    valTin = 1
                Case My.Resources.Strings.Value_20ms
                    valTin = 2
                Case My.Resources.Strings.Value_30ms
                    valTin = 3
                Case My.Resources.Strings.Value_40ms
                    valTin = 4
                Case My.Resources.Strings.Value_50ms
                    valTin = 5
                Case My.Resources.Strings.Value_60ms
                    valTin = 6
                Case My.Resources.Strings.Value_70ms
                    valTin = 7
                Case My.Resources.Strings.Value_80ms
                    valTin = 8
                Case My.Resources.Strings.Value_90ms
                    valTin = 9
                Case My.Resources.Strings.Value_0p1s
                    valTin = 10
                Case My.Resources.Strings.Value_0p2s
                    valTin = 11
                Case My.Resources.Strings.Value_0p3s
                    valTin = 12
                Case My.Resources.Strings.Value_0p4s
                    valTin = 13
                Case My.Resources.Strings.Value_0p5s
                    valTin = 14
                Case My.Resources.Strings.Value_0p6s
                    valTin = 15
                Case My.Resources.Strings.Value_0p7s
                    valTin = 16
                Case My.Resources.Strings.Value_0p8s
                    valTin = 17
                Case My.Resources.Strings.Value_0p9s
                    valTin = 18
                Case My.Resources.Strings.Value_1s
                    valTin = 19
                Case My.Resources.Strings.Value_2s
                    valTin = 20
                Case My.Resources.Strings.Value_3s
                    valTin = 21
                Case My.Resources.Strings.Value_4s
                    valTin = 22
                Case My.Resources.Strings.Value_5s
                    valTin = 23
                Case My.Resources.Strings.Value_6s
                    valTin = 24
                Case My.Resources.Strings.Value_7s
                    valTin = 25
                Case My.Resources.Strings.Value_8s
                    valTin = 26
                Case My.Resources.Strings.Value_9s
                    valTin = 27
                Case My.Resources.Strings.Value_10s
                    valTin = 28
                Case My.Resources.Strings.Value_20s
                    valTin = 29
                Case My.Resources.Strings.Value_30s
                    valTin = 30
                Case My.Resources.Strings.Value_40s
                    valTin = 31
                Case My.Resources.Strings.Value_50s
                    valTin = 32
                Case My.Resources.Strings.Value_60s
                    valTin = 33
                Case My.Resources.Strings.Value_70s
                    valTin = 34
                Case My.Resources.Strings.Value_80s
                    valTin = 35
                Case My.Resources.Strings.Value_90s
                    valTin = 36
                Case My.Resources.Strings.Value_100s
                    valTin = 37
                ' This branch also turns a text from the other language into code 0 instead of
                ' raising an error, so a bad entry silently clears the time.
                Case Else
                    valTin = 0
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Carries the same converter attribute as Tin. The grid row for it comes from Descriptor_Tout.
    ''' </summary>
    <Description(""), Category("1. Allgemeine Einstellungen"), Browsable(True), _
    TypeConverter(GetType(TimeStringConverter2))> _
    Public Property Tout() As String
        Get
            ' This uses the same 0 to 37 code table as Tin. Out-of-range codes show as Value_0.
            Select Case Me.valTout
                Case 0
                    Return (My.Resources.Strings.Value_0)
                Case 1
                    Return My.Resources.Strings.Value_10ms
                Case 2
                    Return My.Resources.Strings.Value_20ms
                Case 3
                    Return My.Resources.Strings.Value_30ms
                Case 4
                    Return My.Resources.Strings.Value_40ms
                Case 5
                    Return My.Resources.Strings.Value_50ms
                Case 6
                    Return My.Resources.Strings.Value_60ms
                Case 7
                    Return My.Resources.Strings.Value_70ms
                Case 8
                    Return My.Resources.Strings.Value_80ms
                Case 9
                    Return My.Resources.Strings.Value_90ms
                Case 10
                    Return My.Resources.Strings.Value_0p1s
                Case 11
                    Return My.Resources.Strings.Value_0p2s
                Case 12
                    Return My.Resources.Strings.Value_0p3s
                Case 13
                    Return My.Resources.Strings.Value_0p4s
                Case 14
                    Return My.Resources.Strings.Value_0p5s
                Case 15
                    Return My.Resources.Strings.Value_0p6s
                Case 16
                    Return My.Resources.Strings.Value_0p7s
                Case 17
                    Return My.Resources.Strings.Value_0p8s
                Case 18
                    Return My.Resources.Strings.Value_0p9s
                Case 19
                    Return My.Resources.Strings.Value_1s
                Case 20
                    Return My.Resources.Strings.Value_2s
                Case 21
                    Return My.Resources.Strings.Value_3s
                Case 22
                    Return My.Resources.Strings.Value_4s
                Case 23
                    Return My.Resources.Strings.Value_5s
                Case 24
                    Return My.Resources.Strings.Value_6s
                Case 25
                    Return My.Resources.Strings.Value_7s
                Case 26
                    Return My.Resources.Strings.Value_8s
                Case 27
                    Return My.Resources.Strings.Value_9s
                Case 28
                    Return My.Resources.Strings.Value_10s
                Case 29
                    Return My.Resources.Strings.Value_20s
                Case 30
                    Return My.Resources.Strings.Value_30s
                Case 31
                    Return My.Resources.Strings.Value_40s
                Case 32
                    Return My.Resources.Strings.Value_50s
                Case 33
                    Return My.Resources.Strings.Value_60s
                Case 34
                    Return My.Resources.Strings.Value_70s
                Case 35
                    Return My.Resources.Strings.Value_80s
                Case 36
                    Return My.Resources.Strings.Value_90s
                Case 37
                    Return My.Resources.Strings.Value_100s
                Case Else
                    Return My.Resources.Strings.Value_0
            End Select
        End Get
        Set(ByVal value As String)
            ' The text is kept in strTout before matching, but nothing reads strTout back to build
            ' the displayed value.
            Me.strTout = value
            ' This uses the same localized matching as Tin. Unknown text stores 0.
            Select Case Me.strTout
                Case My.Resources.Strings.Value_0
                    valTout = 0
                Case My.Resources.Strings.Value_10ms
                    valTout = 1
                Case My.Resources.Strings.Value_20ms
                    valTout = 2
                Case My.Resources.Strings.Value_30ms
                    valTout = 3
                Case My.Resources.Strings.Value_40ms
                    valTout = 4
                Case My.Resources.Strings.Value_50ms
                    valTout = 5
                Case My.Resources.Strings.Value_60ms
                    valTout = 6
                Case My.Resources.Strings.Value_70ms
                    valTout = 7
                Case My.Resources.Strings.Value_80ms
                    valTout = 8
                Case My.Resources.Strings.Value_90ms
                    valTout = 9
                Case My.Resources.Strings.Value_0p1s
                    valTout = 10
                Case My.Resources.Strings.Value_0p2s
                    valTout = 11
                Case My.Resources.Strings.Value_0p3s
                    valTout = 12
                Case My.Resources.Strings.Value_0p4s
                    valTout = 13
                Case My.Resources.Strings.Value_0p5s
                    valTout = 14
                Case My.Resources.Strings.Value_0p6s
                    valTout = 15
                Case My.Resources.Strings.Value_0p7s
                    valTout = 16
                Case My.Resources.Strings.Value_0p8s
                    valTout = 17
                Case My.Resources.Strings.Value_0p9s
                    valTout = 18
                Case My.Resources.Strings.Value_1s
                    valTout = 19
                Case My.Resources.Strings.Value_2s
                    valTout = 20
                Case My.Resources.Strings.Value_3s
                    valTout = 21
                Case My.Resources.Strings.Value_4s
                    valTout = 22
                Case My.Resources.Strings.Value_5s
                    valTout = 23
                Case My.Resources.Strings.Value_6s
                    valTout = 24
                Case My.Resources.Strings.Value_7s
                    valTout = 25
                Case My.Resources.Strings.Value_8s
                    valTout = 26
                Case My.Resources.Strings.Value_9s
                    valTout = 27
                Case My.Resources.Strings.Value_10s
                    valTout = 28
                Case My.Resources.Strings.Value_20s
                    valTout = 29
                Case My.Resources.Strings.Value_30s
                    valTout = 30
                Case My.Resources.Strings.Value_40s
                    valTout = 31
                Case My.Resources.Strings.Value_50s
                    valTout = 32
                Case My.Resources.Strings.Value_60s
                    valTout = 33
                Case My.Resources.Strings.Value_70s
                    valTout = 34
                Case My.Resources.Strings.Value_80s
                    valTout = 35
                Case My.Resources.Strings.Value_90s
                    valTout = 36
                Case My.Resources.Strings.Value_100s
                    valTout = 37
                Case Else
                    valTout = 0
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Shown in both GetProperties layouts, unlike Swlvl1 or Minlvl, which each appear in only one.
    ''' </summary>
    Public Property Backlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(Me.valBacklvl)
        End Get
        Set(ByVal value As Byte)
            ' The upper bound is the rule that matters. A Byte can never be below 0.
            If (value < 0) Or (value > 100) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Backlvl, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..100")
            ' Uses the same percent-to-DMX conversion as the other level properties.
            Me.valBacklvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property
    ''' <summary>
    ''' Also listed in both layouts, directly after Backlvl.
    ''' </summary>
    Public Property Manlvl() As Byte
        Get
            Return CONSTANT.DMX_to_Level(Me.valManlvl)
        End Get
        Set(ByVal value As Byte)
            ' As with Backlvl, only values above 100 can actually be rejected, because a Byte is
            ' never negative.
            If (value < 0) Or (value > 100) Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Manlvl, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..100")
            Me.valManlvl = CONSTANT.Level_to_DMX(value)
        End Set
    End Property

    ''' <summary>
    ''' Works on the whole config byte, independently of the four single-bit flag properties taken
    ''' from it.
    ''' </summary>
    Public Property Bits() As DimConfigBits
        Get
            ' Masking with 63 keeps bits 0 to 5 and hides bits 6 and 7 from readers. The setter
            ' still stores every bit it is given.
            Return Me.valBits And 63 'Bit6=aktiv,Bit7=vorher aktiv
        End Get
        Set(ByVal value As DimConfigBits)
            ' Stores the value as given. Descriptor_Bits narrows the grid value with CByte first,
            ' so values above 255 fail there before reaching this setter.
            Me.valBits = value
        End Set
    End Property
    ''' <summary>
    ''' German view of bit 4, typed anaus. Bits16bit_en shows the same number as onoff.
    ''' </summary>
    Public Property Bits16bit() As anaus
        Get
            Return Me.valBits16bit
        End Get
        Set(ByVal value As anaus)
            ' Each flag pair stays in step because either setter writes both fields.
            Me.valBits16bit = value
            Me.valBits16bit_en = value
        End Set
    End Property
    Public Property Bits16bit_en() As onoff
        Get
            Return Me.valBits16bit_en
        End Get
        Set(ByVal value As onoff)
            Me.valBits16bit_en = value
            ' Assigning the onoff value to the anaus field converts through the shared number, so
            ' 1 stays 1 and 0 stays 0.
            Me.valBits16bit = value
        End Set
    End Property

    ''' <summary>
    ''' Reflects bit 0 of the config byte as it was when the object was built. Setting it does not
    ''' touch valBits.
    ''' </summary>
    Public Property BitsBaseload() As anaus
        Get
            Return Me.valBitsBaseload
        End Get
        Set(ByVal value As anaus)
            Me.valBitsBaseload = value
            Me.valBitsBaseload_en = value
        End Set
    End Property
    Public Property BitsBaseload_en() As onoff
        Get
            Return Me.valBitsBaseload_en
        End Get
        Set(ByVal value As onoff)
            Me.valBitsBaseload_en = value
            Me.valBitsBaseload = value
        End Set
    End Property

    ''' <summary>
    ''' Bypass uses the ausauto and offauto enums instead of anaus and onoff, but holds the same 0
    ''' or 1 taken from bit 1.
    ''' </summary>
    Public Property BitsBypass() As ausauto
        Get
            Return Me.valBitsBypass
        End Get
        Set(ByVal value As ausauto)
            Me.valBitsBypass = value
            Me.valBitsBypass_en = value
        End Set
    End Property
    Public Property BitsBypass_en() As offauto
        Get
            Return Me.valBitsBypass_en
        End Get
        Set(ByVal value As offauto)
            Me.valBitsBypass_en = value
            ' The offauto value is converted into the ausauto field through its number, as with
            ' the other flag pairs.
            Me.valBitsBypass = value
        End Set
    End Property

    ''' <summary>
    ''' Bit 2 of the config byte, shown with the anaus enum.
    ''' </summary>
    Public Property BitsPriority() As anaus
        Get
            Return Me.valBitsPriority
        End Get
        Set(ByVal value As anaus)
            Me.valBitsPriority = value
            Me.valBitsPriority_en = value
        End Set
    End Property
    Public Property BitsPriority_en() As onoff
        Get
            Return Me.valBitsPriority_en
        End Get
        Set(ByVal value As onoff)
            Me.valBitsPriority_en = value
            Me.valBitsPriority = value
        End Set
    End Property

    ''' <summary>
    ''' Ioffset, Relaybits, Ti, To_, Mbits, Curdown and the error fields have no setters. They
    ''' change only through a constructor.
    ''' </summary>
    Public ReadOnly Property Ioffset() As Byte
        Get
            ' Returns the byte set by a constructor: offset 118 from a buffer, or 46 or 0 from the
            ' defaults.
            Return Me.valIoffset
        End Get
    End Property
    Public ReadOnly Property Relaybits() As Relaybits
        Get
            ' Returns the relay byte whole. ToString and the grid row both read it through this
            ' property or its field.
            Return Me.valRelaybits
        End Get
    End Property
    ''' <summary>
    ''' The VisualizedPWMConverter editor is attached both here and in Descriptor_Pwmlvl's attribute
    ''' list.
    ''' </summary>
    <Editor(GetType(VisualizedPWMConverter), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Pwmlvl() As Int32
        Get
            Return Me.valPwmlvl
        End Get
        Set(ByVal value As Int32)
            ' Stores any Int32 without a range check.
            Me.valPwmlvl = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only view of the word at offset 122.
    ''' </summary>
    Public ReadOnly Property Ti() As Int32
        Get
            Return Me.valTi
        End Get
    End Property
    ''' <summary>
    ''' The trailing underscore keeps the name clear of the Visual Basic keyword To.
    ''' </summary>
    Public ReadOnly Property To_() As Int32
        Get
            Return Me.valTo
        End Get
    End Property
    ''' <summary>
    ''' Returns all 16 bits of the message word. Descriptor_Mbits masks it for display.
    ''' </summary>
    Public ReadOnly Property Mbits() As DimMessageBits
        Get
            Return Me.valMbits
        End Get
    End Property
    ''' <summary>
    ''' Returns the English view, read from the same word as Mbits.
    ''' </summary>
    Public ReadOnly Property Mbits_en() As DimMessageBits_en
        Get
            Return Me.valMbits_en
        End Get
    End Property
    ''' <summary>
    ''' Read-only view of the byte at offset 128.
    ''' </summary>
    Public ReadOnly Property Curdown() As Byte
        Get
            Return Me.valCurdown
        End Get
    End Property
    Public ReadOnly Property Dimmer_Errs() As DimErrors
        Get
            ' When bit 0 is set, every other error bit is hidden and the value reads as exactly 1.
            ' Otherwise the full error byte is returned.
            If (valDimmer_Errs And DimErrors.Bit_0) = DimErrors.Bit_0 Then
                ' And 1 on a value whose bit 0 is set always yields exactly 1. A raw byte with
                ' bits 0, 2 and 3 set, 13, gives 1.
                Return (Me.valDimmer_Errs And 1)
            Else
                ' Reached only when bit 0 is clear. A raw byte of 12, for example, comes back as
                ' 12.
                Return Me.valDimmer_Errs
            End If
        End Get
    End Property
    Public ReadOnly Property Dimmer_Errs_en() As DimErrors_en
        Get
            ' When bit 0 is set, every other error bit is hidden and the value reads as exactly 1.
            ' Otherwise the full error byte is returned, as in Dimmer_Errs.
            If (Me.valDimmer_Errs_en And DimErrors_en.Bit_0) = DimErrors_en.Bit_0 Then
                ' Same reduction as Dimmer_Errs, applied to the English field.
                Return (Me.valDimmer_Errs_en And 1)
            Else
                Return Me.valDimmer_Errs_en
            End If
        End Get
    End Property
    ''' <summary>
    ''' Both constructors store text of the form digits, comma, digit, which parses once the comma
    ''' becomes a dot. "25,5" gives 25.5.
    ''' </summary>
    Public ReadOnly Property Cube_Temp() As Double
        Get
            ' The stored text such as "25,5" is converted to Double on every read, with the comma
            ' taken as the decimal separator whatever the culture. The default "0,0" follows the same format.
            Return Double.Parse(Me.valCube_Temp.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property
    ''' <summary>
    ''' The text is rebuilt from the stored integer on every read and never goes through a
    ''' culture-dependent number format.
    ''' </summary>
    Public ReadOnly Property Dimmer_Output_Current() As String
        Get
            ' The current is stored in tenths of an ampere and formatted with a fixed comma,
            ' whatever the culture. For example, 123 gives "12,3 A" and 5 gives "0,5 A". Integer
            ' division and Mod split the value into whole amperes and the tenths digit.
            Return Me.valDimmer_Output_Current \ 10 & "," & Me.valDimmer_Output_Current Mod 10 & " A"
        End Get
    End Property

    ''' <summary>
    ''' Builds a one-line summary of the channel: the DMX address, then a level percentage in analog
    ''' mode or ON/OFF in any other mode, followed by optional notes.
    ''' </summary>
    Public Overrides Function ToString() As String


        Dim strFehler As String
        Dim strBaseload As String
        Dim strBypass As String
        ' The three note strings start empty, so absent notes add nothing to the concatenations
        ' below.
        strFehler = String.Empty
        strBaseload = String.Empty
        strBypass = String.Empty

        ' Only the error suffix is localized. "DMX", "Level", "Bypass", "Baseload" and the ON/OFF
        ' texts are the same in both languages.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            ' Any non-zero error byte adds the suffix. With bit 0 set the getter returns 1, and
            ' without it the getter returns the raw byte.
            If CByte(Me.Dimmer_Errs) > 0 Then strFehler = ", Fehler"
        Else
            ' Both branches test the reduced Dimmer_Errs value, which is non-zero exactly when the
            ' raw error byte is non-zero.
            If CByte(Me.Dimmer_Errs) > 0 Then strFehler = ", error"
        End If

        ' Relay bit 2 adds the bypass note and message bit 6 adds the baseload note. These notes
        ' are only appended in analog mode.
        If Me.valRelaybits And Relaybits.Bit_2 Then strBypass = ", Bypass"
        ' A non-zero result of the And converts to True, so any set bit among those tested adds
        ' the note.
        If Me.valMbits And DimMessageBits.Bit_6 Then strBaseload = ", Baseload"


        ' Only _a0 counts as analog here, matching the test in GetProperties.
        If Me.valMode = DimmerMode._a0 Then
            ' The PWM value is shown as a percentage of 255 * 256 = 65280. For example, 59507 *
            ' 100 / 65280 is about 91.2, which CInt rounds to 91%. The largest 16-bit value,
            ' 65535, gives 100.4, which shows as 100%.
            Return "DMX: " & Me.Out1.ToString & ", Level: " & CInt((Me.Pwmlvl * 100) / (255 * 256)) & "%" & strBypass & strBaseload & strFehler
        Else
            ' In every mode other than _a0, only relay bit 3 is shown, as ON or OFF, and the level
            ' is left out.
            If Me.valRelaybits And Relaybits.Bit_3 Then
                ' ON is followed by two spaces and OFF by one, so both texts are the same length.
                Return "DMX: " & Me.Out1.ToString & ", ON  (NonDim)" & strFehler
            Else
                Return "DMX: " & Me.Out1.ToString & ", OFF (NonDim)" & strFehler
            End If
        End If
    End Function
#Region "ICustomTypeDescriptor impl "
    Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        ' Passing True for noCustomTypeDesc makes TypeDescriptor use the plain reflected metadata.
        ' Without it, TypeDescriptor would call back into this ICustomTypeDescriptor
        ' implementation and recurse.
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        ' As in GetAttributes, the True flag asks TypeDescriptor for the reflected class name
        ' without calling back into this interface.
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        ' Returns the reflected component name, with the same recursion guard.
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        ' With the guard flag, TypeDescriptor reads the class-level TypeConverterAttribute, so
        ' this returns a VTPropertyTypeConverter.
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        ' Reflected default event, looked up without using this interface.
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        ' Reflected default property, looked up the same way.
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        ' Editor lookup uses the reflected class attributes, not the per-property editors set on
        ' the descriptors.
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)

    End Function

    Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        ' Reflected events, returned without filtering.
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        ' Reflected events filtered by the caller's attributes, unlike GetProperties, which drops
        ' its filter.
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' The attribute filter is dropped. The same language- and mode-dependent set is returned
        ' whatever filter the caller asks for.
        Return Me.GetProperties(Nothing)
    End Function

    Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' The collection starts empty, and descriptors are appended in the order of the Add calls
        ' below.
        Dim pdc As New System.ComponentModel.PropertyDescriptorCollection(Nothing) 'Was hier vorher als Argument stand, hat immer für einen Fehler gesorgt

        ' Two layouts are built from the current mode. The descriptors carry
        ' RefreshProperties.All, so after any edit, including a change of Mode, the grid asks
        ' again and switches between the analog and switching layouts. The language setting is
        ' read on every call, so a language change takes effect on the next refresh.
        If Me.valMode = DimmerMode._a0 Then
            'Analog-Dimmer
            pdc.Add(New Descriptor_Out1("1. Dimmer Setup"))
            ' Out1 and Mode head both layouts, so the mode can always be switched back from either
            ' one.
            pdc.Add(New Descriptor_Mode("1. Dimmer Setup"))
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                ' Only one of each German and English pair is added, chosen by the program's
                ' language setting, so the grid never shows both enum views of the same value.
                pdc.Add(New Descriptor_Curve("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_Curve_en("1. Dimmer Setup"))
            End If

            ' Backlvl and Manlvl follow in both layouts.
            pdc.Add(New Descriptor_Backlvl("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Manlvl("1. Dimmer Setup"))
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                pdc.Add(New Descriptor_Bits16bit("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_Bits16bit_en("1. Dimmer Setup"))
            End If

            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                pdc.Add(New Descriptor_BitsBaseload("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_BitsBaseload_en("1. Dimmer Setup"))
            End If

            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                pdc.Add(New Descriptor_BitsBypass("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_BitsBypass_en("1. Dimmer Setup"))
            End If
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                pdc.Add(New Descriptor_BitsPriority("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_BitsPriority_en("1. Dimmer Setup"))
            End If

            ' Minlvl, Maxlvl, Tin and Tout appear only in the analog layout, as do Curve,
            ' Baseload, Bypass and Priority.
            pdc.Add(New Descriptor_Minlvl("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Maxlvl("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Tin("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Tout("1. Dimmer Setup"))
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                ' The analog layout passes mask 255 and the switching layout passes 63, so message
                ' bits 6 and 7 never appear for switching channels. Because the mask is a Byte,
                ' the upper byte of the 16-bit message word is never shown in either layout.
                pdc.Add(New Descriptor_Mbits("1. Dimmer Setup", 255))
                pdc.Add(New Descriptor_Dimmer_Errs("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_Mbits_en("1. Dimmer Setup", 255))
                pdc.Add(New Descriptor_Dimmer_Errs_en("1. Dimmer Setup"))
            End If
            ' Pwmlvl is listed only for analog channels.
            pdc.Add(New Descriptor_Pwmlvl("1. Dimmer Setup"))
            ' Temperature and output current are hidden whenever error bit 0 is set. The German
            ' Dimmer_Errs is tested here in both languages, so the rows appear or vanish the same
            ' way in either language.
            If (Me.Dimmer_Errs And DimErrors.Bit_0) = 0 Then
                pdc.Add(New Descriptor_Cube_Temp("1. Dimmer Setup"))
                pdc.Add(New Descriptor_Dimmer_Output_Current("1. Dimmer Setup"))
            End If
        Else
            'Schalt-Dimmer
            pdc.Add(New Descriptor_Out1("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Mode("1. Dimmer Setup"))
            ' Swlvl1 takes the place of the curve, limit and time rows for switching channels.
            pdc.Add(New Descriptor_Swlvl1("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Backlvl("1. Dimmer Setup"))
            pdc.Add(New Descriptor_Manlvl("1. Dimmer Setup"))
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                pdc.Add(New Descriptor_Bits16bit("1. Dimmer Setup"))
                pdc.Add(New Descriptor_Mbits("1. Dimmer Setup", 63))
                pdc.Add(New Descriptor_Dimmer_Errs("1. Dimmer Setup"))
            Else
                pdc.Add(New Descriptor_Bits16bit_en("1. Dimmer Setup"))
                pdc.Add(New Descriptor_Mbits_en("1. Dimmer Setup", 63))
                pdc.Add(New Descriptor_Dimmer_Errs_en("1. Dimmer Setup"))
            End If

            ' The same error-bit rule as in the analog layout decides whether temperature and
            ' current are listed.
            If (Me.Dimmer_Errs And DimErrors.Bit_0) = 0 Then
                pdc.Add(New Descriptor_Cube_Temp("1. Dimmer Setup"))
                pdc.Add(New Descriptor_Dimmer_Output_Current("1. Dimmer Setup"))
            End If
        End If
        ' A fresh collection is built on every call, so nothing is cached between refreshes.
        Return pdc

    End Function

    Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' The descriptors cast the component to DALDARELDimReplyChan, so the owner must be this
        ' instance.
        Return Me
    End Function
#End Region
#Region "Descriptor_DALDARELDimReplyChan"
    ''' <summary>
    ''' Every descriptor follows the same pattern. It casts the component to DALDARELDimReplyChan and
    ''' forwards to one property. Reset is never offered and ShouldSerializeValue is always False,
    ''' so nothing is written out as designer code.
    ''' </summary>
    Class Descriptor_Out1
        Inherits PropertyDescriptor

        ''' <summary>
        ''' The display name and description come from My.Resources, so they follow the UI culture
        ''' at the time GetProperties builds the descriptor.
        ''' </summary>
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Out1, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Out1), New CategoryAttribute("")})
        End Sub


        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        ''' <summary>
        ''' Names the owning class, matching the cast in GetValue and SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property


        ''' <summary>
        ''' Reads through Out1, so the grid shows the stored address as it is.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Out1
        End Function


        ''' <summary>
        ''' An editable row. Edits reach the Out1 setter through SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Int32 matches Out1's type, so the grid parses edited text with the Int32 converter
        ''' before SetValue runs.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property


        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid value is converted to Int32 implicitly. Out of range values make the Out1
            ' setter throw, and that exception reaches the caller of SetValue.
            CType(component, DALDARELDimReplyChan).Out1 = value
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False

        End Function
    End Class
    ''' <summary>
    ''' Editable row for Out3. Because Out3 has no range check, any value the Int32 converter
    ''' accepts is stored.
    ''' </summary>
    Class Descriptor_Out3
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Out3, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Out3), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the raw word taken from offset 104 or the default 0.
            Return CType(component, DALDARELDimReplyChan).Out3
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
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' value is converted to Int32 implicitly when it is assigned.
            CType(component, DALDARELDimReplyChan).Out3 = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' The Mode row appears in both layouts. Editing it is what moves a channel between the analog
    ''' and switching rows.
    ''' </summary>
    Class Descriptor_Mode
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Mode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Mode), New CategoryAttribute("")})
        End Sub


        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the DimmerMode value unchanged.
            Return CType(component, DALDARELDimReplyChan).Mode
        End Function


        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' The DimmerMode enum type lets the grid offer the enum's members as a drop-down.
                Return GetType(DimmerMode)
            End Get
        End Property


        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub


        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The enum coming from the grid is narrowed with CByte. Values above 255 would raise
            ' an OverflowException.
            CType(component, DALDARELDimReplyChan).Mode = CByte(value)
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' German curve row, listed only when the language setting is German.
    ''' </summary>
    Class Descriptor_Curve
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Curve, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Curve), New CategoryAttribute("")})
        End Sub


        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the German field. The English row reads its partner, which holds the same
            ' number.
            Return CType(component, DALDARELDimReplyChan).Curve
        End Function


        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' DimmerCurve supplies the member names shown in the drop-down.
                Return GetType(DimmerCurve)
            End Get
        End Property


        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub


        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Both setters are called, so the pair matches even if either setter alone stops
            ' mirroring the other.
            CType(component, DALDARELDimReplyChan).Curve = CByte(value)
            CType(component, DALDARELDimReplyChan).Curve_en = CByte(value)
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Uses the same resource name and description as the German row. Only the enum type and the
    ''' field it reads differ.
    ''' </summary>
    Class Descriptor_Curve_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Curve, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Curve), New CategoryAttribute("")})
        End Sub


        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property


        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Curve_en
        End Function


        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' DimmerCurve_en supplies the English member names.
                Return GetType(DimmerCurve_en)
            End Get
        End Property


        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub


        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReplyChan).Curve = CByte(value)
            CType(component, DALDARELDimReplyChan).Curve_en = CByte(value)
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Shows and edits the percentage, not the DMX byte, because it goes through Swlvl1.
    ''' </summary>
    Class Descriptor_Swlvl1
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Swlvl1, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Swlvl1), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Swlvl1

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
            ' The Object is narrowed to Byte before Swlvl1 checks it. A value above 255 fails in
            ' the conversion, before the 1 to 100 range check runs.
            CType(component, DALDARELDimReplyChan).Swlvl1 = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Edits go through the Minlvl setter, so a value above 29 makes SetValue throw and leaves the
    ''' old level.
    ''' </summary>
    Class Descriptor_Minlvl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Minlvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Minlvl), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Minlvl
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
            CType(component, DALDARELDimReplyChan).Minlvl = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Edits go through the Maxlvl setter, so a value below 30 or above 100 is refused.
    ''' </summary>
    Class Descriptor_Maxlvl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Maxlvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Maxlvl), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Maxlvl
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
            CType(component, DALDARELDimReplyChan).Maxlvl = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Tin is exposed as text. The attached TimeStringConverter2 converts between the shown text
    ''' and the edited value.
    ''' </summary>
    Class Descriptor_Tin
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Tin, _
                       New Attribute() {CategoryAttribute.Data, _
                          New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                          New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Tin), _
                          New CategoryAttribute(""), _
                          New TypeConverterAttribute(GetType(TimeStringConverter2))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' Any exception while reading returns Nothing, which leaves the cell empty instead
                ' of breaking the grid.
                Return CType(component, DALDARELDimReplyChan).Tin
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
                ' String matches the Tin property type.
                Return GetType(String)
            End Get
        End Property


        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReplyChan).Tin = value
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False

        End Function
    End Class
    ''' <summary>
    ''' Fade-out counterpart of Descriptor_Tin, built with the same attributes and converter.
    ''' </summary>
    Class Descriptor_Tout
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Tout, _
                       New Attribute() {CategoryAttribute.Data, _
                           New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                           New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Tout), _
                           New CategoryAttribute(""), _
                           New TypeConverterAttribute(GetType(TimeStringConverter2))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property

        ''' <summary>
        ''' The same guarded read as Descriptor_Tin: a failure leaves an empty cell.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try

                Return CType(component, DALDARELDimReplyChan).Tout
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
            ' The text goes through the Tout setter's table, so unknown text stores code 0.
            CType(component, DALDARELDimReplyChan).Tout = value
        End Sub


        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False

        End Function
    End Class
    ''' <summary>
    ''' Edits the percentage through Backlvl, which rejects values above 100.
    ''' </summary>
    Class Descriptor_Backlvl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Backlvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Backlvl), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Backlvl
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
            CType(component, DALDARELDimReplyChan).Backlvl = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Edits the percentage through Manlvl, with the same 0..100 limit.
    ''' </summary>
    Class Descriptor_Manlvl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Manlvl, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Manlvl), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Manlvl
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
            CType(component, DALDARELDimReplyChan).Manlvl = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Editable row for the whole config byte, which shows bits 0..5 through the Bits getter.
    ''' </summary>
    Class Descriptor_Bits
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Bits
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
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte narrows the DimConfigBits value, so values above 255 raise OverflowException
            ' before the setter runs.
            CType(component, DALDARELDimReplyChan).Bits = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' German row for bit 4 of the config byte.
    ''' </summary>
    Class Descriptor_Bits16bit
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits16bit, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits16bit), New CategoryAttribute("")})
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
            ' Reads the German flag view. The English row reads the paired field, which holds the
            ' same number.
            Return CType(component, DALDARELDimReplyChan).Bits16bit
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
            ' CInt turns the grid enum into an integer, which is then converted implicitly to the
            ' property's enum type.
            CType(component, DALDARELDimReplyChan).Bits16bit = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English row for bit 4, with the same resource name as the German row.
    ''' </summary>
    Class Descriptor_Bits16bit_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Bits16bit, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Bits16bit), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).Bits16bit_en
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
            ' Goes through Bits16bit_en, which also writes the German field.
            CType(component, DALDARELDimReplyChan).Bits16bit_en = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' German row for bit 2 of the config byte.
    ''' </summary>
    Class Descriptor_BitsPriority
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsPriority), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsPriority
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
            ' The BitsPriority setter writes both priority fields.
            CType(component, DALDARELDimReplyChan).BitsPriority = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English row for bit 2, with the onoff enum.
    ''' </summary>
    Class Descriptor_BitsPriority_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsPriority), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsPriority_en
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
            ' Goes through BitsPriority_en, which writes both fields.
            CType(component, DALDARELDimReplyChan).BitsPriority_en = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' German row for bit 0 of the config byte.
    ''' </summary>
    Class Descriptor_BitsBaseload
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBaseload, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBaseload), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsBaseload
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
            ' The BitsBaseload setter writes both baseload fields.
            CType(component, DALDARELDimReplyChan).BitsBaseload = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English row for bit 0.
    ''' </summary>
    Class Descriptor_BitsBaseload_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBaseload, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBaseload), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsBaseload_en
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
            ' Goes through BitsBaseload_en, which writes both fields.
            CType(component, DALDARELDimReplyChan).BitsBaseload_en = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' German bypass row, typed with ausauto instead of anaus.
    ''' </summary>
    Class Descriptor_BitsBypass
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBypass, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBypass), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsBypass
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
            ' The BitsBypass setter writes both bypass fields.
            CType(component, DALDARELDimReplyChan).BitsBypass = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English bypass row, typed with offauto.
    ''' </summary>
    Class Descriptor_BitsBypass_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_BitsBypass, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_BitsBypass), New CategoryAttribute("")})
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
            Return CType(component, DALDARELDimReplyChan).BitsBypass_en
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
            ' Goes through BitsBypass_en, which writes both fields.
            CType(component, DALDARELDimReplyChan).BitsBypass_en = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Read-only row for Ioffset. SetValue is empty, so nothing is written even if it is called.
    ''' </summary>
    Class Descriptor_Ioffset
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Ioffset, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Ioffset), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Ioffset
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' True makes the grid show the value without allowing edits.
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
    ''' Read-only row for the relay byte.
    ''' </summary>
    Class Descriptor_Relaybits
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Relaybits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Relaybits), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReplyChan).Relaybits
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' The Relaybits enum type lets the grid show the value by its member names.
                Return GetType(Relaybits)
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
    ''' The editor attribute travels with the descriptor, so it applies to this row whatever the
    ''' property itself declares.
    ''' </summary>
    Class Descriptor_Pwmlvl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Lvl, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Lvl), _
                                        New CategoryAttribute(""), _
                                        New System.ComponentModel.EditorAttribute(GetType(VisualizedPWMConverter), _
                                                                                  GetType(System.Drawing.Design.UITypeEditor))})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the raw 16-bit PWM value from Pwmlvl.
            Return CType(component, DALDARELDimReplyChan).Pwmlvl
        End Function
        ''' <summary>
        ''' This row is read-only and SetValue does nothing, so grid edits never reach the Pwmlvl
        ''' setter.
        ''' </summary>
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
    ''' <summary>
    ''' Read-only row for Ti, the word at offset 122.
    ''' </summary>
    Class Descriptor_Ti
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Ti, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Ti), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the stored word unchanged.
            Return CType(component, DALDARELDimReplyChan).Ti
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
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Read-only row for To_, the word at offset 124.
    ''' </summary>
    Class Descriptor_To
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_To, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_To), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads through To_, since To cannot be used as a property name.
            Return CType(component, DALDARELDimReplyChan).To_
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
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Read-only message-bit row whose visible bits depend on the mask passed in.
    ''' </summary>
    Class Descriptor_Mbits
        Inherits PropertyDescriptor
        ''' <summary>
        ''' This mask decides which message bits this descriptor's row shows. It is fixed when
        ''' GetProperties creates the descriptor.
        ''' </summary>
        Private mybitmask As Byte

        Public Sub New(ByVal category As String, ByVal bitmask As Byte)
            MyBase.New(My.Resources.Strings.Name_Dim_Mbits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Mbits), New CategoryAttribute("")})
            ' The mask is stored once. GetProperties creates new descriptors on every call, so a
            ' mode change brings a new mask with the next refresh.
            mybitmask = bitmask
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Bits outside the mask read as clear. The underlying field keeps its full value.
            Return CType(CType(component, DALDARELDimReplyChan).Mbits And mybitmask, DimMessageBits)
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' DimMessageBits supplies the names for the bits that remain after masking.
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
    ''' English twin of Descriptor_Mbits, reading Mbits_en.
    ''' </summary>
    Class Descriptor_Mbits_en
        Inherits PropertyDescriptor
        Private mybitmask As Byte

        Public Sub New(ByVal category As String, ByVal bitmask As Byte)
            MyBase.New(My.Resources.Strings.Name_Dim_Mbits, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Mbits), New CategoryAttribute("")})
            mybitmask = bitmask
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' This applies the same masking as the German message-bit row, but to the English
            ' field.
            Return CType(CType(component, DALDARELDimReplyChan).Mbits_en And mybitmask, DimMessageBits_en)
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
    ''' Read-only German error row, listed in both layouts when the language is German.
    ''' </summary>
    Class Descriptor_Dimmer_Errs
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_errs, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_errs), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' This shows the already reduced value from the Dimmer_Errs getter, not the raw byte.
            Return CType(component, DALDARELDimReplyChan).Dimmer_Errs
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' DimErrors supplies the names for the reduced error value.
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
    ''' Read-only English error row.
    ''' </summary>
    Class Descriptor_Dimmer_Errs_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_errs, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_errs), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the reduced value from the English getter.
            Return CType(component, DALDARELDimReplyChan).Dimmer_Errs_en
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
    ''' Read-only temperature row, listed only when error bit 0 is clear.
    ''' </summary>
    Class Descriptor_Cube_Temp
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Cube_Temp, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Cube_Temp), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Each read parses the stored text again through Cube_Temp.
            Return CType(component, DALDARELDimReplyChan).Cube_Temp
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' Double matches what Cube_Temp returns after parsing.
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
    ''' Read-only current row, hidden together with the temperature row when error bit 0 is set.
    ''' </summary>
    Class Descriptor_Dimmer_Output_Current
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_Output_Current, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_Output_Current), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReplyChan)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' This returns the formatted text with its " A" suffix, which is why the property type
            ' is String.
            Return CType(component, DALDARELDimReplyChan).Dimmer_Output_Current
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

        ''' <summary>
        ''' Empty, which matches IsReadOnly returning True for this row.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region

End Class
End Namespace
