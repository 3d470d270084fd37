' Holds the settings of one DMX port and presents them in a property grid whose rows change with
' the port's state. A port is filled in one of three ways: with defaults chosen by its position,
' from a raw byte block in which each port occupies 30 bytes, or from one element of an
' LSSMPRMPort_2 array. GetProperties, through ICustomTypeDescriptor, builds the visible rows from
' Config, the receive and send protocol codes, the merge flags and the TX mode, using the nested
' PropertyDescriptor classes. Each descriptor range-checks the input and writes through the outer
' properties. Some of those properties also adjust linked fields: TX_Mode sets TX_Ethline, and
' Mergemode sets RX_Ethline.
Imports System.ComponentModel

Namespace Protocol
<Serializable()> _
<TypeConverter(GetType(VTPropertyTypeConverter))> Public Class LSSMPRMPort
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Break_length and GetProperties parse this text with Val, so only its leading number matters.
    ''' A revision reading as 4 widens the allowed break range, and one reading as 51 empties the
    ''' grid.
    ''' </summary>
    Dim valRevision As String 'Geräterevision (Parameter "Revision" von DALDAREL oder Digiswitch)
    ''' <summary>
    ''' Starts equal to pos but can be changed later through Number. Changing it does not move the
    ''' byte block or array element the constructor used, because only mypos fixes that.
    ''' </summary>
    Dim valnumber As Short  'Port-Nummer
    ''' <summary>
    ''' The 1501-byte array created here is replaced in the byte-array constructor by the caller's
    ''' array. That array is held by reference, not copied.
    ''' </summary>
    Dim data(1500) As Byte  'rohdaten beim laden
    ''' <summary>
    ''' Position used for every offset in the byte layout, where 18 + mypos * 30 is the start of
    ''' this port's block. It is also the index into the LSSMPRMPort_2 array in the third
    ''' constructor.
    ''' </summary>
    Dim mypos As Short 'reale Port-Nummer

    '************************************************************************************************
    '*Neu für Pack 33
    Dim valOem As OEM
    Public strNoMergemode As String = "Kein MergeMode verfuegbar"
    Public strNoMergemode_en As String = "no MergeMode available"
    Public strNoParameter As String = "Parameter nicht verfuegbar"
    Public strNoParameter_en As String = "Parameter not available"
    '************************************************************************************************
    '* für alle 3 Pakete
    Dim valNWprot As Byte 'akt. Netzwerkprotokoll
    ''' <summary>
    ''' Send protocol code, used the same way for the TX rows and independent of valNWprot, so a
    ''' port can receive with one code and send with another. It also stays 0 until NWProt_Send is
    ''' set.
    ''' </summary>
    Dim valNWprot_send As Byte 'akt. Netzwerkprotokoll
    '************************************************************************************************
    '*Routing: 3 Properties:
    '*Config: Keine Konfiguration (Port aus)/ DMX In/ DMX Out
    '*RDM Enable (bei DMX In und DMX out) Bool
    '*RDM Discovery Enable (bei DMX In und DMX out) Bool
    Dim valConfig As DMX_Config
    Dim valConfig_en As DMX_Config_en
    ''' <summary>
    ''' Stored as onoff. In the byte layout both switches come from the port's first byte: bit 7 for
    ''' RDM_Enable and bit 6 for discovery. The discovery row is offered only for physOUT ports
    ''' while RDM_Enable is _on.
    ''' </summary>
    Dim valRDM_Enable As onoff
    Dim valRDM_Discovery_Enable As onoff

    '*Pack 35
    Dim valDMXTimeout As Byte '(Für beide nur 1 Parameter)
    ''' <summary>
    ''' Receive address. RX_Ethline 0 means no network universe, and the subnet rows for codes 0, 1
    ''' and 2 then show nothing. How a non-zero value is displayed depends on the receive code; the
    ''' code 0 row shows it minus one.
    ''' </summary>
    Dim valRX_Subnet As Integer
    Dim valRX_Ethline As Integer
    ''' <summary>
    ''' Merge flags. The Eth0, Eth1 and Eth2 bits decide whether RX address rows are shown. Setting
    ''' the flags through Mergemode keeps RX_Ethline in line with those bits.
    ''' </summary>
    Dim valRX_Mergemode As merge_Mode_RM


    ''' <summary>
    ''' Send address, mode and priority. TX_Ethline 0 means sending is off. The byte and
    ''' LSSMPRMPort_2 constructors derive valTX_Mode from it (0 when it is 0, otherwise 1).
    ''' GetProperties tests valTX_Mode, not TX_Ethline, to show the TX detail rows.
    ''' </summary>
    Dim valTX_Subnet As Integer
    Dim valTX_Ethline As Integer
    Dim valTX_Mode As Integer
    Dim valTX_Priority As Integer

    '*DMX:
    '*DMX Mode
    '*Startcode
    '*Protokollänge


    Dim valMode As Byte
    Dim valStartcode As Byte
    Dim valProt_len As Integer

    ''' <summary>
    ''' Timing values as TimeUnitConfig objects. These are public fields, so code can replace them
    ''' directly without passing the range checks in the Break_length, MAB_length, MBB_length and
    ''' MBSL_length setters.
    ''' </summary>
    Public valBreak_length As TimeUnitConfig
    Public valMAB_length As TimeUnitConfig
    Public valMBB_length As TimeUnitConfig
    Public valMBSL_length As TimeUnitConfig
    ''' <summary>
    ''' Multiplier bytes kept next to the timings. In the LSSMPRMPort_2 constructor each is also
    ''' handed to the matching TimeUnitConfig. In the byte constructor they are read separately from
    ''' offsets 44..47 of the port block.
    ''' </summary>
    Dim valBreak_mult As Byte
    Dim valMAB_mult As Byte
    Dim valMBB_mult As Byte
    Dim valMBSL_mult As Byte

    ''' <summary>
    ''' Builds a port with defaults from its position alone. Positions 0..11 become physOUT with
    ''' timeout 1, position 12 becomes physIN with timeout 2, and any other position, negative ones
    ''' included, is not_available with timeout 0. Example: New(oem, 12) gives a physIN port whose
    ''' grid shows the role, RDM, input timeout and TX mode rows. TX_Ethline starts at 0 and
    ''' valTX_Mode keeps its default 0, so TX_Mode reads as off and no send rows appear.
    ''' </summary>
    Public Sub New(ByVal _oem As OEM, ByVal pos As Short) 'Wird nur auf DALDAREL angewendet, da der Digiswitch keine unconfigured-Ports kennt
        mypos = pos
        valnumber = pos
        Select Case pos
            Case 0 To 11
                valConfig = DMX_Config.physOUT
                valConfig_en = DMX_Config_en.physOUT
                valDMXTimeout = 1
            Case 12
                valConfig = DMX_Config.physIN
                valConfig_en = DMX_Config_en.physIN
                valDMXTimeout = 2
            Case Else
                valConfig = DMX_Config.not_available
                valConfig_en = DMX_Config_en.not_available
                valDMXTimeout = 0
        End Select
        valRDM_Enable = onoff.off
        valRDM_Discovery_Enable = onoff.off

        valRX_Subnet = 0
        valRX_Ethline = 0
        valRX_Mergemode = merge_Mode_RM.P13

        valTX_Subnet = 0
        valTX_Ethline = 0
        ' 100 lies inside the 0..200 range the priority descriptor accepts.
        valTX_Priority = 100 ' changed based on requirement of 1322
        valStartcode = 0
        valProt_len = 512

        ' Each timing object is built from the OEM value and its parameter type. The multipliers
        ' then start at 0.
        valBreak_length = New TimeUnitConfig(_oem, ParameterTypus.Break)
        valMAB_length = New TimeUnitConfig(_oem, ParameterTypus.MAB)
        valMBB_length = New TimeUnitConfig(_oem, ParameterTypus.MBB)
        valMBSL_length = New TimeUnitConfig(_oem, ParameterTypus.MBSL)
        valBreak_mult = 0
        valMAB_mult = 0
        valMBB_mult = 0
        valMBSL_mult = 0

    End Sub

    ''' <summary>
    ''' Loads the port from a raw block. Offset 14 is shared by all ports; every other field lies at
    ''' a fixed place inside a 30-byte block starting at 18 + pos * 30. Example for pos 2: the block
    ''' is bytes 78..107, the role byte is 78, the timeout 79, and two-byte fields start at 80, 82,
    ''' 84, 86, 88, 90 and 94. Mode is at 92, start code at 93 and the multipliers at 104..107. The
    ''' array must reach at least offset 47 + pos * 30, so 407 for pos 12.
    ''' </summary>
    Public Sub New(ByVal daten() As Byte, ByVal pos As Short)
        data = daten
        mypos = pos
        valnumber = pos

        'Pack 33

        '************************************************************************************************
        '*Neu für Pack 33
        valOem = Mainform.MakeInt16(data, 14)

        '************************************************************************************************
        '* für alle 3 Pakete
        valConfig = data(18 + mypos * 30) And &H7
        ' The same masked low three bits, a value 0..7, also fill the English field, so both
        ' fields start equal. Example: a first byte of &HC5 gives role 5 here, and the next two
        ' lines take 1 from bit 7 for RDM_Enable and 1 from bit 6 for discovery.
        valConfig_en = data(18 + mypos * 30) And &H7

        ' Masking and then shifting right moves the single bit to position 0, so each flag becomes
        ' 0 or 1 before it is stored as onoff.
        valRDM_Enable = (data(18 + mypos * 30) And &H80) >> 7
        valRDM_Discovery_Enable = (data(18 + mypos * 30) And &H40) >> 6
        valDMXTimeout = data(19 + mypos * 30)

        ' The two-byte fields sit at even offsets 20..30 within the block, each decoded with
        ' Mainform.MakeInt16.
        valRX_Subnet = Mainform.MakeInt16(data, 20 + mypos * 30)
        valRX_Ethline = Mainform.MakeInt16(data, 22 + mypos * 30)
        valRX_Mergemode = Mainform.MakeInt16(data, 24 + mypos * 30)

        valTX_Subnet = Mainform.MakeInt16(data, 26 + mypos * 30)
        valTX_Ethline = Mainform.MakeInt16(data, 28 + mypos * 30)
        ' TX_Mode has no byte of its own. It is rebuilt from the send universe, so a port loaded
        ' with TX_Ethline 0 reads as off and shows no send rows.
        If valTX_Ethline = 0 Then
            valTX_Mode = 0
        Else
            valTX_Mode = 1
        End If

        valTX_Priority = Mainform.MakeInt16(data, 30 + mypos * 30)
        ' Mode at 32, start code at 33 and protocol length at 34 are written straight to the
        ' fields. The Startcode and Prot_len setters are not used, so their checks do not run on
        ' loaded values.
        valMode = data(32 + mypos * 30)
        valStartcode = data(33 + mypos * 30)
        valProt_len = Mainform.MakeInt16(data, 34 + mypos * 30)

        ' TimeUnitConfig reads its own part of the block from data and mypos. The four multiplier
        ' bytes at 44..47 are then read here as separate values.
        valBreak_length = New TimeUnitConfig(data, mypos, ParameterTypus.Break)
        valMAB_length = New TimeUnitConfig(data, mypos, ParameterTypus.MAB)
        valMBB_length = New TimeUnitConfig(data, mypos, ParameterTypus.MBB)
        valMBSL_length = New TimeUnitConfig(data, mypos, ParameterTypus.MBSL)
        valBreak_mult = data(44 + mypos * 30)
        valMAB_mult = data(45 + mypos * 30)
        valMBB_mult = data(46 + mypos * 30)
        valMBSL_mult = data(47 + mypos * 30)

        '************************************************************************************************

    End Sub

    ''' <summary>
    ''' Converts prot2(pos), an LSSMPRMPort_2 entry, into this layout. The role comes from the input
    ''' and output settings as a pair. Input 1 gives physIN whatever the output is. With input 0,
    ''' outputs 0, 1 and 2 give not_available, physOUT and virtOUT. Any other pair gives
    ''' not_available. Example: input 1 with output 2 yields physIN. The receive side is taken from
    ''' the DMXOut fields and the send side from the DMXInTX fields. Startcode is not assigned and
    ''' stays 0. prot2 must contain an element at pos.
    ''' </summary>
    Public Sub New(ByVal prot2() As LSSMPRMPort_2, ByVal pos As Short, ByVal _oem As OEM)
        mypos = pos
        valnumber = pos
        valOem = _oem
        '****************************************
        'Neuer Code
        If prot2(mypos).valDMXInConfig = 0 And prot2(mypos).valDMXOutConfig = 0 Then
            valConfig = DMX_Config.not_available
            valConfig_en = DMX_Config_en.not_available
        ElseIf prot2(mypos).valDMXInConfig = 0 And prot2(mypos).valDMXOutConfig = 1 Then
            valConfig = DMX_Config.physOUT
            valConfig_en = DMX_Config_en.physOUT
        ElseIf prot2(mypos).valDMXInConfig = 0 And prot2(mypos).valDMXOutConfig = 2 Then
            valConfig = DMX_Config.virtOUT
            valConfig_en = DMX_Config_en.virtOUT
        ElseIf prot2(mypos).valDMXInConfig = 1 And prot2(mypos).valDMXOutConfig = 0 Then
            valConfig = DMX_Config.physIN
            valConfig_en = DMX_Config_en.physIN
        ElseIf prot2(mypos).valDMXInConfig = 1 And prot2(mypos).valDMXOutConfig = 1 Then
            valConfig = DMX_Config.physIN
            valConfig_en = DMX_Config_en.physIN
        ElseIf prot2(mypos).valDMXInConfig = 1 And prot2(mypos).valDMXOutConfig = 2 Then
            valConfig = DMX_Config.physIN
            valConfig_en = DMX_Config_en.physIN
        Else
            valConfig = DMX_Config.not_available
            valConfig_en = DMX_Config_en.not_available
        End If
        '****************************************
        valRDM_Enable = prot2(mypos).RDMOut_Enable
        valRDM_Discovery_Enable = prot2(mypos).RDM_Discovery_Enable
        valDMXTimeout = prot2(mypos).DMXOutTimeout

        valRX_Subnet = prot2(mypos).DMXOutSubnet
        valRX_Ethline = prot2(mypos).DMXOutUniverse
        valRX_Mergemode = prot2(mypos).DMXOutMergemodeRM

        valTX_Subnet = prot2(mypos).DMXInTX_Subnet
        valTX_Ethline = prot2(mypos).DMXInTX_Ethline
        ' Derived as in the byte constructor: a send universe of 0 means sending is off.
        If valTX_Ethline = 0 Then
            valTX_Mode = 0
        Else
            valTX_Mode = 1
        End If

        valTX_Priority = prot2(mypos).DMXInTX_Priority
        ' Converted ports always get mode 0, whatever the source holds.
        valMode = 0
        valProt_len = prot2(mypos).DMXOutProt_len

        ' Each timing object is built from the source's value and its multiplier. The multiplier
        ' is also copied to the matching _mult field below, so the two agree after conversion.
        valBreak_length = New TimeUnitConfig(prot2(mypos).DMXOutBreak_lengthRM.Value, prot2(mypos).Break_mult)
        valMAB_length = New TimeUnitConfig(prot2(mypos).DMXOutMAB_lengthRM.Value, prot2(mypos).MAB_mult)
        valMBB_length = New TimeUnitConfig(prot2(mypos).DMXOutMBB_lengthRM.Value, prot2(mypos).MBB_mult)
        valMBSL_length = New TimeUnitConfig(prot2(mypos).DMXOutMBSL_lengthRM.Value, prot2(mypos).MBSL_mult)
        valBreak_mult = prot2(mypos).Break_mult
        valMAB_mult = prot2(mypos).MAB_mult
        valMBB_mult = prot2(mypos).MBB_mult
        valMBSL_mult = prot2(mypos).MBSL_mult

    End Sub

    ''' <summary>
    ''' Setting it changes the Break_length range and can empty the grid (a value reading as 51) the
    ''' next time GetProperties runs.
    ''' </summary>
    Public Property Revision() As String
        Set(ByVal value As String)
            valRevision = value
        End Set

        Get
            Return valRevision
        End Get

    End Property


    ''' <summary>
    ''' A new code takes effect on the next GetProperties call. RX_Subnet and RX_Ethline are not
    ''' converted between protocols, so a stored value that fits one code can lie outside another
    ''' code's accepted range.
    ''' </summary>
    Property NWProt() As Byte
        Set(ByVal value As Byte)
            valNWprot = value
        End Set

        Get
            Return valNWprot
        End Get

    End Property

    ''' <summary>
    ''' Send-side counterpart: TX_Subnet and TX_Ethline keep their values when the code changes, and
    ''' priority rows appear only for codes 1 to 4.
    ''' </summary>
    Property NWProt_Send() As Byte
        Set(ByVal value As Byte)
            valNWprot_send = value
        End Set

        Get
            Return valNWprot_send
        End Get

    End Property

    ''' <summary>
    ''' Changes only the reported number. Offsets and the LSSMPRMPort_2 index were fixed by mypos at
    ''' construction.
    ''' </summary>
    Public Property Number() As Integer
        Set(ByVal value As Integer)
            valnumber = value
        End Set

        Get
            Return valnumber
        End Get

    End Property

    ''' <summary>
    ''' No check here; the grid descriptor converts its value with CInt before assigning. Turning it
    ''' on makes the discovery row appear on the next refresh of a physOUT port.
    ''' </summary>
    Public Property RDM_Enable() As onoff
        Set(ByVal value As onoff)
            valRDM_Enable = value
        End Set

        Get
            Return valRDM_Enable
        End Get

    End Property

    ''' <summary>
    ''' No check here. The value matters only while RDM_Enable is on, since only then is its row
    ''' shown.
    ''' </summary>
    Public Property RDM_Discovery_Enable() As onoff
        Set(ByVal value As onoff)
            valRDM_Discovery_Enable = value
        End Set

        Get
            Return valRDM_Discovery_Enable
        End Get

    End Property


    ''' <summary>
    ''' The setter changes only this field. GetProperties chooses its branch from this field in both
    ''' languages, while the English role row reads and edits Config_en instead.
    ''' </summary>
    <DefaultValue(DMX_Config.not_available)> _
    Property Config() As DMX_Config
        Set(ByVal value As DMX_Config)
            valConfig = value
        End Set

        Get
            Return valConfig
        End Get

    End Property

    ''' <summary>
    ''' Read by ToString in English and by the English role row; setting it leaves Config and the
    ''' choice of grid branch unchanged.
    ''' </summary>
    <DefaultValue(DMX_Config_en.not_available)> _
    Property Config_en() As DMX_Config_en
        Set(ByVal value As DMX_Config_en)
            valConfig_en = value
        End Set

        Get
            Return valConfig_en
        End Get

    End Property

    ''' <summary>
    ''' No check here. The input and output timeout descriptors apply their own ranges, 1..10 and
    ''' 0..10, before calling it.
    ''' </summary>
    Public Property DMXTimeout() As Byte
        Set(ByVal value As Byte)
            valDMXTimeout = value
        End Set

        Get
            Return valDMXTimeout
        End Get

    End Property

    ''' <summary>
    ''' Keeps RX_Ethline consistent with the merge flags before storing them. If none of Eth0, Eth1
    ''' or Eth2 is set, RX_Ethline is cleared to 0. If at least one is set and RX_Ethline is still
    ''' 0, it becomes 1, so the code 0 universe row shows 0 and the subnet rows stop returning
    ''' Nothing. A non-zero RX_Ethline is left as it is when a flag is set.
    ''' </summary>
    Public Property Mergemode() As merge_Mode_RM
        Set(ByVal value As merge_Mode_RM)
            ' The three flags are ORed into one mask, so the result is zero only when all three
            ' bits are clear in the new value.
            If (value And (merge_Mode_RM.Eth0 Or merge_Mode_RM.Eth1 Or merge_Mode_RM.Eth2)) = 0 Then
                RX_Ethline = 0 'Nicht zulässig
            ElseIf RX_Ethline = 0 Then
                RX_Ethline = 1
            End If
            valRX_Mergemode = value
        End Set

        Get
            Return valRX_Mergemode
        End Get

    End Property

    ''' <summary>
    ''' Stores without checks. The send subnet descriptors limit it to 0..15, 0..9 or 0..31
    ''' depending on the send code.
    ''' </summary>
    <DefaultValue(0)> _
    Property TX_Subnet() As Integer
        Set(ByVal value As Integer)
            valTX_Subnet = value
        End Set

        Get
            Return valTX_Subnet
        End Get

    End Property

    ''' <summary>
    ''' Exposed as a string but stored as an Integer. The setter converts with CInt, so a
    ''' non-numeric string throws InvalidCastException and a fractional one is rounded; negative
    ''' numbers are stored as 0. Example: "-3" stores 0 and "7" stores 7. This setter does not touch
    ''' valTX_Mode, so setting the universe to 0 here leaves the send rows visible until TX_Mode is
    ''' set off.
    ''' </summary>
    <DefaultValue(0)> _
    Public Property TX_Ethline() As String
        Set(ByVal value As String)
            If CInt(value) >= 0 Then
                valTX_Ethline = value
            Else
                valTX_Ethline = 0
            End If
        End Set

        Get
            ' Returns decimal text, which is what the send universe descriptors hand to the grid.
            Return CStr(valTX_Ethline)
        End Get

    End Property

    ''' <summary>
    ''' On/off view of sending, converted for the grid by OnOffStringConverter. Value_ON sets the
    ''' mode and puts TX_Ethline at 1. Value_OFF clears both. Any other string clears only the mode
    ''' and keeps the universe. The getter maps 1 and 0 back to the same resource strings and any
    ''' other number to Value_Error. Matching is against the localized resource texts, so a value
    ''' must equal the current text exactly to count as on or off.
    ''' </summary>
    <Description("")> <Category("")> <Browsable(True)> <TypeConverter(GetType(OnOffStringConverter))> _
    Public Property TX_Mode() As String
        Set(ByVal value As String)
            Select Case value
                Case My.Resources.Strings.Value_ON
                    valTX_Mode = 1
                    valTX_Ethline = 1
                Case My.Resources.Strings.Value_OFF
                    valTX_Mode = 0
                    valTX_Ethline = 0
                Case Else
                    valTX_Mode = 0
            End Select
        End Set

        Get

            Select Case valTX_Mode
                Case 1
                    Return My.Resources.Strings.Value_ON
                Case 0
                    Return My.Resources.Strings.Value_OFF
                Case Else
                    Return My.Resources.Strings.Value_Error
            End Select

        End Get

    End Property
    ''' <summary>
    ''' No check here. The priority descriptor limits it to 0..200, and that row is offered only for
    ''' send codes 1 to 4.
    ''' </summary>
    <DefaultValue(0)> _
    Public Property TX_Priority() As Integer
        Set(ByVal value As Integer)
            valTX_Priority = value
        End Set

        Get
            Return valTX_Priority
        End Get

    End Property
    ''' <summary>
    ''' Exposed as Byte over an Integer field. The receive subnet descriptors convert with CByte
    ''' after their own, narrower checks: 0..15, 0..9 or 0..31.
    ''' </summary>
    <DefaultValue(0)> _
    Public Property RX_Subnet() As Byte
        Set(ByVal value As Byte)
            If value < 0 Or value > &HFF Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
            valRX_Subnet = value
        End Set

        Get
            Return valRX_Subnet
        End Get

    End Property

    ''' <summary>
    ''' Stored as given. The universe descriptors apply their ranges, and Mergemode may overwrite
    ''' the value with 0 or 1 when the flags change.
    ''' </summary>
    <DefaultValue(0)> _
    Public Property RX_Ethline() As Integer
        Set(ByVal value As Integer)
            valRX_Ethline = value
        End Set

        Get
            Return valRX_Ethline
        End Get

    End Property

    ''' <summary>
    ''' No range check. Mode is exposed only through Descriptor_Mode, which adds no check either.
    ''' </summary>
    Public Property Mode() As Byte
        Set(ByVal value As Byte)
            valMode = value
        End Set

        Get
            Return valMode
        End Get

    End Property

    ''' <summary>
    ''' A value coming from the grid is converted to Byte when it is assigned, so inputs above 255
    ''' raise an overflow during that conversion.
    ''' </summary>
    Public Property Startcode() As Byte
        Set(ByVal value As Byte)
            If value < 0 Or value > 255 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Startcode, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
            valStartcode = value
        End Set

        Get
            Return valStartcode
        End Get

    End Property

    ''' <summary>
    ''' Lengths outside 0..512 raise ArgumentOutOfRangeException, and the stored length stays as it
    ''' was.
    ''' </summary>
    Public Property Prot_len() As Integer
        Set(ByVal value As Integer)
            If value < 0 Or value > 512 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            valProt_len = value
        End Set

        Get
            Return valProt_len
        End Get

    End Property

    ''' <summary>
    ''' The allowed range of the Value inside the TimeUnitConfig depends on the revision. When
    ''' Revision reads as 4 it is 9..4228; otherwise it is 0..999. Example: Value 1000 is accepted
    ''' for revision 4 but throws for any other. Only Value is checked, and the new object then
    ''' replaces the old one by reference.
    ''' </summary>
    Public Property Break_length() As TimeUnitConfig
        Set(ByVal value As TimeUnitConfig)
            If Val(Revision()) = 4 Then
                If value.Value < 9 Or value.Value > 4228 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "90..42280")
            Else
                If value.Value < 0 Or value.Value > &H3E7 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Break_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")

            End If
            valBreak_length = value
        End Set

        Get
            Return valBreak_length
        End Get

    End Property

    ''' <summary>
    ''' Limit of 0..999 (&amp;H3E7) for every revision. MBB_length and MBSL_length below apply the
    ''' same rule to their own objects.
    ''' </summary>
    Public Property MAB_length() As TimeUnitConfig
        Set(ByVal value As TimeUnitConfig)
            If value.Value < 0 Or value.Value > &H3E7 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MAB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            valMAB_length = value
        End Set

        Get
            Return valMAB_length
        End Get

    End Property

    Public Property MBB_length() As TimeUnitConfig
        Set(ByVal value As TimeUnitConfig)
            If value.Value < 0 Or value.Value > &H3E7 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBB_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            valMBB_length = value
        End Set

        Get
            Return valMBB_length
        End Get

    End Property

    Public Property MBSL_length() As TimeUnitConfig
        Set(ByVal value As TimeUnitConfig)
            If value.Value < 0 Or value.Value > &H3E7 Then Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_MBSL_length, value.Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..999")
            valMBSL_length = value
        End Set

        Get
            Return valMBSL_length
        End Get

    End Property

    ''' <summary>
    ''' Integer view over a Byte field, so a value outside 0..255 raises an overflow when stored.
    ''' The three multiplier properties below behave the same way.
    ''' </summary>
    Public Property Break_mult() As Integer
        Set(ByVal value As Integer)
            valBreak_mult = value
        End Set

        Get
            Return valBreak_mult
        End Get

    End Property

    Public Property MAB_mult() As Integer
        Set(ByVal value As Integer)
            valMAB_mult = value
        End Set

        Get
            Return valMAB_mult
        End Get

    End Property

    Public Property MBB_mult() As Integer
        Set(ByVal value As Integer)
            valMBB_mult = value
        End Set

        Get
            Return valMBB_mult
        End Get

    End Property

    Public Property MBSL_mult() As Integer
        Set(ByVal value As Integer)
            valMBSL_mult = value
        End Set

        Get
            Return valMBSL_mult
        End Get

    End Property


    ''' <summary>
    ''' Text for the port's role in the current program language. German reads valConfig and English
    ''' reads valConfig_en, so the two languages can show different roles if only one field was
    ''' changed. A value matching none of the cases returns an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            Select Case valConfig

                Case DMX_Config.not_available
                    Return "nicht verfuegbar"

                Case DMX_Config.physIN
                    Return "Physikalischer IN"

                Case 2
                    Return "Virtueller IN"

                Case DMX_Config.physOUT
                    Return "Physikalischer OUT"

                Case DMX_Config.virtOUT
                    Return "Virtueller OUT"

                Case Else
                    Return ""
            End Select
        Else
            Select Case valConfig_en

                Case DMX_Config_en.not_available
                    Return "not available"

                Case DMX_Config_en.physIN
                    Return "physical IN"

                Case 2
                    Return "virtual IN"

                Case DMX_Config_en.physOUT
                    Return "physical OUT"

                Case DMX_Config_en.virtOUT
                    Return "virtual OUT"
                Case Else
                    Return ""
            End Select
        End If

    End Function

    ''' <summary>
    ''' These members answer through TypeDescriptor with noCustomTypeDesc set to True. That makes
    ''' TypeDescriptor use the class's reflected metadata instead of calling back into this
    ''' ICustomTypeDescriptor, which would recurse.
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

    ''' <summary>
    ''' Resolves to the converter named in the class's TypeConverter attribute, using the same
    ''' non-recursive lookup.
    ''' </summary>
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

    Overloads Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Overloads Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Both overloads give the same rows, because the filter array passed to the second one is
    ''' never read.
    ''' </summary>
    Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Builds the grid rows fresh on every call from the current state. Every descriptor carries
    ''' RefreshProperties.All, so editing any row makes the grid ask again, and changes to role, TX
    ''' mode, merge flags or RDM_Enable reshape the list at once. The rows depend on Revision,
    ''' Config, the language setting, valTX_Mode, the two protocol codes, the Eth merge bits and
    ''' RDM_Enable. A Config matching none of the four cases returns an empty collection.
    ''' </summary>
    Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pdc As New PropertyDescriptorCollection(Nothing)
        ' A revision reading as 51 gets no rows at all, before Config is looked at.
        If Val(Revision()) = 51 Then
            Return pdc
        End If
        ' The branch is chosen from Config in both languages. Only the role row differs by
        ' language; the English one shows and edits Config_en.
        Select Case Config()
            ' An unavailable port shows only its role row, which is enough to give it a role.
            Case DMX_Config.not_available
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    pdc.Add(New Descriptor_DMX_Config)
                Else
                    pdc.Add(New Descriptor_DMX_Config_en)
                End If
            ' An input shows its role, RDM_Enable, the input timeout and the TX mode switch. It
            ' never shows receive addressing, start code, length or timing rows.
            Case DMX_Config.physIN
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    pdc.Add(New Descriptor_DMX_Config)
                Else
                    pdc.Add(New Descriptor_DMX_Config_en)
                End If
                pdc.Add(New Descriptor_RDM_Enable)

                pdc.Add(New Descriptor_DMX_TimeoutIn)
                pdc.Add(New Descriptor_TX_Mode)
                ' valTX_Mode is an Integer used as a condition, so any non-zero value shows the
                ' send rows. The send code picks them. 0 gives subnet and zero-based universe. 1
                ' and 2 give the shared subnet row, their own universe row and priority. 3 and 4
                ' give a universe row and priority. 5 and 6 give session and universe without
                ' priority. Any other code adds nothing after TX mode.
                If valTX_Mode Then
                    Select Case valNWprot_send
                        Case 0 'Artnet

                            pdc.Add(New Descriptor_DMX_TX_Subnet_Art)
                            pdc.Add(New Descriptor_DMX_TX_Universe_Art)

                        Case 1 'IP 96 AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABIPX)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 2 'IP AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABUDP)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 4 'sACN
                            pdc.Add(New Descriptor_DMX_TX_Universe_sACN)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 3 'Shownet "XDMX" 
                            pdc.Add(New Descriptor_DMX_TX_Universe_Shownet)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 5 'GMA
                            ' GMA 1 and GMA 2 cannot be differentiated until the receiving DALDAREL is connected, so we will display both boxes under GMA
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)

                        Case 6 'GMA3
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)

                    End Select
                End If

            ' A physical output shows the most rows, in this order: role, output timeout, receive
            ' address when enabled, merge flags, TX mode with its send rows, start code, length,
            ' the four timings, RDM_Enable and, only while RDM_Enable is _on, discovery.
            Case DMX_Config.physOUT
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    pdc.Add(New Descriptor_DMX_Config)
                Else
                    pdc.Add(New Descriptor_DMX_Config_en)
                End If
                pdc.Add(New Descriptor_DMX_TimeoutOut)

                ' Receive address rows appear only if the merge flags have at least one of Eth0,
                ' Eth1 or Eth2 set. Each term masks one bit and compares it with the flag itself.
                ' Example: flags with only Eth1 set pass through the second term.
                If (Mergemode() And merge_Mode_RM.Eth0) = merge_Mode_RM.Eth0 Or (Mergemode() And merge_Mode_RM.Eth1) = merge_Mode_RM.Eth1 Or (Mergemode() And merge_Mode_RM.Eth2) = merge_Mode_RM.Eth2 Then
                    ' The receive code picks the rows. 0 gives subnet plus zero-based universe. 1
                    ' and 2 give the shared subnet row plus their own universe row. 3 and 4 give a
                    ' universe row only. 5 and 6 give session and universe. Other codes add no
                    ' address rows.
                    Select Case valNWprot
                        Case 0
                            pdc.Add(New Descriptor_RX_Subnet) 'im Pack 1 wird nur Subnet und Universe P/U angezeigt (wie bei Intensity), in Pack 2 und 3 wird Subnet, Universe und Netzwerk P/S/Eth ausgegeben

                            pdc.Add(New Descriptor_RX_Universe)
                        Case 1 'IP 96 AVAB
                            pdc.Add(New Descriptor_RX_Subnet_AVAB)
                            pdc.Add(New Descriptor_RX_Universe_AVABIPX)

                        Case 2 'IP AVAB
                            pdc.Add(New Descriptor_RX_Subnet_AVAB)
                            pdc.Add(New Descriptor_RX_Universe_AVABUDP)

                        Case 3 'Shownet "XDMX" -> Keine Subnetdefinition
                            pdc.Add(New Descriptor_RX_Universe_Shownet)
                        Case 4 'sACN -> Keine Subnetdefinition
                            pdc.Add(New Descriptor_RX_Universe_sACN)

                        Case 5 ' GMA2
                            ' "Subnet" is renamed to "Session" for consistency.
                            pdc.Add(New Descriptor_RX_Session_GMA)
                            pdc.Add(New Descriptor_RX_Universe_GMA)

                        Case 6 ' GMA3
                            pdc.Add(New Descriptor_RX_Session_GMA)
                            pdc.Add(New Descriptor_RX_Universe_GMA)
                    End Select

                End If
                ' Merge flags and TX mode are added in both output roles whether or not the
                ' address rows were, so the Eth bits can always be switched back on from the grid.
                pdc.Add(New Descriptor_RX_Mergemode_RM)
                pdc.Add(New Descriptor_TX_Mode)
                If valTX_Mode Then
                    Select Case valNWprot_send
                        Case 0 'Artnet
                            pdc.Add(New Descriptor_DMX_TX_Subnet_Art)
                            pdc.Add(New Descriptor_DMX_TX_Universe_Art)

                        Case 1 'IP 96 AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABIPX)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 2 'IP AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABUDP)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 4 'sACN
                            pdc.Add(New Descriptor_DMX_TX_Universe_sACN)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 3 'Shownet, "XDMX" 
                            pdc.Add(New Descriptor_DMX_TX_Universe_Shownet)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 5 'GMA1+2
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)

                        Case 6 'GMA3
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)
                    End Select

                End If

                ' Start code, length and timing rows exist only for physical outputs. Each
                ' constructor takes a category string but does not read it.
                pdc.Add(New Descriptor_Startcode("1. DMX Port"))
                pdc.Add(New Descriptor_Prot_len("1. DMX Port"))

                pdc.Add(New Descriptor_Break_length("1. DMX Port"))
                pdc.Add(New Descriptor_MAB_length("1. DMX Port"))
                pdc.Add(New Descriptor_MBB_length("1. DMX Port"))
                pdc.Add(New Descriptor_MBSL_length("1. DMX Port"))

                pdc.Add(New Descriptor_RDM_Enable)
                ' Discovery depends on RDM being on. Because the RDM_Enable row refreshes the
                ' grid, switching it adds or removes this row.
                If valRDM_Enable = onoff._on Then
                    pdc.Add(New Descriptor_RDM_Discovery_Enable)
                End If

            ' A virtual output repeats the physOUT rows up to the send rows. It has no start code,
            ' length, timing or RDM rows.
            Case DMX_Config.virtOUT
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    pdc.Add(New Descriptor_DMX_Config)
                Else
                    pdc.Add(New Descriptor_DMX_Config_en)
                End If

                pdc.Add(New Descriptor_DMX_TimeoutOut)

                ' Same receive test and per-code choice as for physOUT.
                If (Mergemode() And merge_Mode_RM.Eth0) = merge_Mode_RM.Eth0 Or (Mergemode() And merge_Mode_RM.Eth1) = merge_Mode_RM.Eth1 Or (Mergemode() And merge_Mode_RM.Eth2) = merge_Mode_RM.Eth2 Then
                    Select Case valNWprot
                        Case 0 '-- im Pack 1 wird nur Subnet und Universe P/U angezeigt (wie bei Intensity), in Pack 2 und 3 wird Subnet, Universe und Netzwerk P/S/Eth ausgegeben
                            pdc.Add(New Descriptor_RX_Subnet)
                            pdc.Add(New Descriptor_RX_Universe)
                        Case 1 'IP 96 AVAB
                            pdc.Add(New Descriptor_RX_Subnet_AVAB)
                            pdc.Add(New Descriptor_RX_Universe_AVABIPX)
                        Case 2 'IP AVAB
                            pdc.Add(New Descriptor_RX_Subnet_AVAB)
                            pdc.Add(New Descriptor_RX_Universe_AVABUDP)
                        Case 3 'Shownet "XDMX" -> Keine Subnetdefinition
                            pdc.Add(New Descriptor_RX_Universe_Shownet)
                        Case 4 'sACN -> Keine Subnetdefinition
                            pdc.Add(New Descriptor_RX_Universe_sACN)
                        Case 5
                            ' "Subnet" is renamed to "Session" for consistency.
                            pdc.Add(New Descriptor_RX_Session_GMA)
                            pdc.Add(New Descriptor_RX_Universe_GMA)
                        Case 6 'GMA3
                            pdc.Add(New Descriptor_RX_Session_GMA)
                            pdc.Add(New Descriptor_RX_Universe_GMA)
                    End Select

                End If
                pdc.Add(New Descriptor_RX_Mergemode_RM)
                pdc.Add(New Descriptor_TX_Mode)
                If valTX_Mode Then
                    Select Case valNWprot_send
                        Case 0 'Artnet
                            pdc.Add(New Descriptor_DMX_TX_Subnet_Art)
                            pdc.Add(New Descriptor_DMX_TX_Universe_Art)

                        Case 1 'IP 96 AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABIPX)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 2 'IP AVAB
                            pdc.Add(New Descriptor_DMX_TX_Subnet_AVAB)
                            pdc.Add(New Descriptor_DMX_TX_Universe_AVABUDP)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 4 'sACN
                            pdc.Add(New Descriptor_DMX_TX_Universe_sACN)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 3 'Shownet "XDMX" 
                            pdc.Add(New Descriptor_DMX_TX_Universe_Shownet)
                            pdc.Add(New Descriptor_DMX_TX_Priority)
                        Case 5
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)
                        Case 6 'GMA3
                            pdc.Add(New Descriptor_DMX_TX_Session_GMA)
                            pdc.Add(New Descriptor_DMX_TX_Universe_GMA)
                    End Select

                End If
       End Select

        ' A new collection is built per call, so a returned collection does not follow later state
        ' changes.
        Return pdc
    End Function

    ''' <summary>
    ''' Every descriptor is owned by the port itself, so the grid passes this instance as the
    ''' component to GetValue and SetValue.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Grid row for the role as a DMX_Config. Reset is unsupported, and ShouldSerializeValue
    ''' returning False means the value is never treated as changed from its default. SetValue
    ''' converts through CByte into Config. RefreshProperties.All makes a role change rebuild the
    ''' whole list.
    ''' </summary>
    Public Class Descriptor_DMX_Config
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Config
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DMX_Config)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).Config = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English counterpart with the same display name and description. It reads and writes
    ''' Config_en and leaves Config as it was.
    ''' </summary>
    Public Class Descriptor_DMX_Config_en
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Config_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DMX_Config_en)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).Config_en = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Row for RDM_Enable typed as onoff. SetValue converts the grid value with CInt and relies on
    ''' implicit conversion to the enum when assigning.
    ''' </summary>
    Public Class Descriptor_RDM_Enable
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).RDM_Enable
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).RDM_Enable = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Discovery row. Unlike the RDM_Enable row it converts with CType straight to onoff. It is
    ''' shown only for physOUT ports with RDM_Enable on.
    ''' </summary>
    Public Class Descriptor_RDM_Discovery_Enable
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).RDM_Discovery_Enable
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).RDM_Discovery_Enable = CType(value, onoff)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Timeout row for inputs. GetValue shows the byte as an RM_Timeouts_In member and returns
    ''' Nothing for any component that is not an LSSMPRMPort.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutIn
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_DMXTimeout, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMXTimeout)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If TypeOf component Is LSSMPRMPort Then
                Return CType(CType(component, LSSMPRMPort).DMXTimeout, RM_Timeouts_In)
            Else
                Return Nothing
            End If

        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(RM_Timeouts_In)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Values below 1 or above 10 (&HA) are rejected, and an accepted value is stored
            ' through CByte. Example: 0 throws here, though the output row accepts it.
            If (value < 1) Or (value > &HA) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            Else
                CType(component, LSSMPRMPort).DMXTimeout = CByte(value)
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output version. The byte is shown as an RM_Timeouts_Out member, and GetValue casts without a
    ''' type test.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutOut
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_DMXTimeout, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMXTimeout)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMPort).DMXTimeout, RM_Timeouts_Out)
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(RM_Timeouts_Out)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Accepts 0..10, so 0 is valid here but not for inputs.
            If (value < 0) Or (value > &HA) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            Else
                CType(component, LSSMPRMPort).DMXTimeout = CByte(value)
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Subnet row for receive code 0. GetValue returns Nothing while RX_Ethline is 0, so the row
    ''' stays blank until a universe is set. SetValue accepts 0..15 (&amp;HF) and stores through
    ''' CByte.
    ''' </summary>
    Public Class Descriptor_RX_Subnet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Subnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Subnet)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Subnet
            Else
                Return Nothing
            End If
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            Else
                CType(component, LSSMPRMPort).RX_Subnet = CByte(value)
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Shared subnet row for receive codes 1 and 2. It has the same blank rule as the code 0 row
    ''' but accepts only 0..9.
    ''' </summary>
    Public Class Descriptor_RX_Subnet_AVAB
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Subnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Subnet)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Subnet
            Else
                Return Nothing
            End If
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &H9) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            Else
                CType(component, LSSMPRMPort).RX_Subnet = CByte(value)
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Session row for receive codes 5 and 6. It stores into RX_Subnet, accepts 0..31 (&amp;H1F)
    ''' and shows the value even while RX_Ethline is 0.
    ''' </summary>
    Public Class Descriptor_RX_Session_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Session, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Session)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).RX_Subnet
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &H1F) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            Else
                CType(component, LSSMPRMPort).RX_Subnet = CByte(value)
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Zero-based universe row for receive code 0 over the one-based RX_Ethline. Setting 0..15
    ''' stores value + 1, so 5 becomes 6. Reading subtracts 1 from a non-zero field. A field of 0,
    ''' meaning no universe, and a field of 1 both display as 0.
    ''' </summary>
    Public Class Descriptor_RX_Universe
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Ethline - 1
            Else
                Return CType(component, LSSMPRMPort).RX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get

                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value + 1
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Universe row for receive code 2, shown and stored without offset; both GetValue branches
    ''' return the same field. SetValue accepts 1..32.
    ''' </summary>
    Public Class Descriptor_RX_Universe_AVABUDP
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Ethline
            Else
                Return CType(component, LSSMPRMPort).RX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get

                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > 32) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..32")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Receive code 1 counterpart, shown and stored without offset, accepting 1..12.
    ''' </summary>
    Public Class Descriptor_RX_Universe_AVABIPX
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Ethline
            Else
                Return CType(component, LSSMPRMPort).RX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get

                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > 12) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..12")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Receive code 3 row, using a literal name and description instead of resource strings. It
    ''' accepts 1..36 (&amp;H24) and stores the value as is.
    ''' </summary>
    Public Class Descriptor_RX_Universe_Shownet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New("RX XDMX", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("RX XDMX")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Ethline
            Else
                Return CType(component, LSSMPRMPort).RX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get

                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > &H24) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..36")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Receive code 4 row. SetValue accepts 0..65279 (&amp;HFEBF) and stores the value unchanged.
    ''' </summary>
    Public Class Descriptor_RX_Universe_sACN
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).RX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).RX_Ethline
            Else
                Return CType(component, LSSMPRMPort).RX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get

                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HFEBF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Universe row for receive codes 5 and 6. It accepts 1..256 (&amp;H100) without offset and
    ''' always shows the field.
    ''' </summary>
    Public Class Descriptor_RX_Universe_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).RX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > &H100) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            Else
                CType(component, LSSMPRMPort).RX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Merge flags row. SetValue goes through Mergemode, so choosing flags also sets or clears
    ''' RX_Ethline, and the refresh then adds or removes the receive address rows.
    ''' </summary>
    Public Class Descriptor_RX_Mergemode_RM
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Mergemode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Mergemode)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Mergemode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(merge_Mode_RM)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).Mergemode = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Send subnet for send code 0, accepting 0..15. TX_Subnet has no check of its own, so this is
    ''' the only range applied on this path.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Subnet_Art
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Subnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Subnet)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Subnet
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            Else
                CType(component, LSSMPRMPort).TX_Subnet = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Send subnet shared by send codes 1 and 2, accepting 0..9.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Subnet_AVAB
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Subnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Subnet)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Subnet
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &H9) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            Else
                CType(component, LSSMPRMPort).TX_Subnet = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Send session for codes 5 and 6, stored in TX_Subnet, accepting 0..31.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Session_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Session, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Session)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Subnet
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &H1F) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSession, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            Else
                CType(component, LSSMPRMPort).TX_Subnet = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Send universe for code 1, accepting 0..12. The Object value reaches the string-typed
    ''' TX_Ethline, so it is turned into text and then parsed back by CInt. Storing 0 does not
    ''' switch TX_Mode off.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_AVABIPX
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > 12) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..12")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Send code 2 version, accepting 0..32 (&amp;H20) without offset.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_AVABUDP
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &H20) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Send code 4 version, accepting 0..65279 without offset.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_sACN
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HFEBF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Send code 3 version with a literal name, accepting 1..36.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_Shownet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New("TX XDMX", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("TX XDMX")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > &H24) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..36")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Zero-based send universe for code 0, matching the receive code 0 row. An entered 0..15 is
    ''' stored plus one, so 3 becomes "4". GetValue compares and subtracts on the string property,
    ''' which Visual Basic converts to a number for those operations.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_Art
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            If CType(component, LSSMPRMPort).TX_Ethline > 0 Then
                Return CType(component, LSSMPRMPort).TX_Ethline - 1
            Else
                Return CType(component, LSSMPRMPort).TX_Ethline
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HF) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..15")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value + 1
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Send universe for codes 5 and 6, accepting 1..256 without offset.
    ''' </summary>
    Public Class Descriptor_DMX_TX_Universe_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Universe, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Universe)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Ethline
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 1) Or (value > &H100) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            Else
                CType(component, LSSMPRMPort).TX_Ethline = value

            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Priority row, offered for send codes 1 to 4 and limited to 0..200 (&amp;HC8).
    ''' </summary>
    Public Class Descriptor_DMX_TX_Priority
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TX_Priority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_TX_Priority)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Priority
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If (value < 0) Or (value > &HC8) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..200")
            Else
                CType(component, LSSMPRMPort).TX_Priority = value
            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' TX switch row typed as String. OnOffStringConverter supplies the choices, and SetValue hands
    ''' the string to TX_Mode, which also sets TX_Ethline. With RefreshProperties.All the send rows
    ''' then appear or disappear.
    ''' </summary>
    Public Class Descriptor_TX_Mode
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Modus, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(My.Resources.Strings.Description_Modus), New RefreshPropertiesAttribute(RefreshProperties.All), New TypeConverterAttribute(GetType(OnOffStringConverter))})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False

        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).TX_Mode

        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).TX_Mode = value

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The category argument is not read; the attribute list holds CategoryAttribute.Data and an
    ''' empty CategoryAttribute. SetValue assigns to the Byte Mode property with no range check of
    ''' its own.
    ''' </summary>
    Public Class Descriptor_Mode
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Mode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Mode), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Mode
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).Mode = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Start code row. Values go to Startcode, whose Byte type limits them to 0..255. The
    ''' constructor argument is not read, as in Descriptor_Mode.
    ''' </summary>
    Public Class Descriptor_Startcode
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Startcode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Startcode), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Startcode
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMPort).Startcode = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Length row. Range enforcement is left to the Prot_len setter, which accepts 0..512.
    ''' </summary>
    Public Class Descriptor_Prot_len
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Prot_len, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Prot_len), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Prot_len
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, LSSMPRMPort).Prot_len = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Timing row whose value is a TimeUnitConfig. SetValue passes the object to Break_length,
    ''' which checks its Value against the revision-dependent range.
    ''' </summary>
    Public Class Descriptor_Break_length
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_Break_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_Break_length), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).Break_length
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(TimeUnitConfig)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, LSSMPRMPort).Break_length = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern for MAB_length, checked against 0..999.
    ''' </summary>
    Public Class Descriptor_MAB_length
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MAB_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_MAB_length), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).MAB_length
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(TimeUnitConfig)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, LSSMPRMPort).MAB_length = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern for MBB_length, checked against 0..999.
    ''' </summary>
    Public Class Descriptor_MBB_length
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBB_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_MBB_length), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).MBB_length
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(TimeUnitConfig)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, LSSMPRMPort).MBB_length = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern for MBSL_length, checked against 0..999.
    ''' </summary>
    Public Class Descriptor_MBSL_length
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_RM_MBSL_length, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RM_MBSL_length), New CategoryAttribute("")})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMPort).MBSL_length
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(TimeUnitConfig)
            End Get
        End Property

        ' Reset value is not supported.
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            CType(component, LSSMPRMPort).MBSL_length = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Class
End Namespace
