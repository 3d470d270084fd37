Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' Holds one port's settings in the valBuffers structure and shows them in a property grid. Either
''' constructor fills the structure, one from per-model defaults and the other from reply bytes.
''' Through ICustomTypeDescriptor, GetProperties hands the grid a list of nested descriptor objects
''' chosen from the protocol codes, the TX mode, the merge word and the reply model. Each descriptor
''' reads and writes through this class's public properties, and most of them check ranges on input.
''' ToString condenses the same state into one summary line.
''' </summary>
<Serializable()> <TypeConverter(GetType(VTPropertyTypeConverter))> Public Class BufferProperty
    Implements ICustomTypeDescriptor

#Region "Global"
    ''' <summary>
    ''' This is a public field, not a property, so statements like valBuffers.TXSubnet = x change
    ''' this instance's structure in place. Through a property the member would be a temporary copy
    ''' of the value type, and VB rejects assignment to it.
    ''' </summary>
    Public valBuffers As S_DALDAREL_Buffer
    ''' <summary>
    ''' This is the receive protocol code. 0 is formatted as Art-Net, where universes are stored one
    ''' above the shown number. Instances whose model matches no case in the defaults constructor
    ''' keep 0 here.
    ''' </summary>
    Private nwprot As Byte
    ''' <summary>
    ''' This is the send protocol code. It is kept apart from nwprot so RX and TX can use different
    ''' protocols.
    ''' </summary>
    Private nwprot_send As Byte

    ''' <summary>
    ''' These are set only by the reply constructor. They stay 0 and Nothing for instances built
    ''' from defaults.
    ''' </summary>
    Private my_pos As Integer
    ''' <summary>
    ''' Holds a reference to the caller's array, not a copy. In this class only the reply
    ''' constructor reads from it, so the values in valBuffers do not follow later changes to the
    ''' array.
    ''' </summary>
    Private my_daten As Byte()
    ''' <summary>
    ''' Set from the _oem argument in the defaults constructor, or from the reply bytes at offset 14
    ''' in the other constructor. Only the defaults constructor branches on it.
    ''' </summary>
    Private my_oem As OEM
    ''' <summary>
    ''' The model in this reply, not my_oem, decides which merge and RDM fields GetProperties lists.
    ''' </summary>
    Private my_reply As DALDARELReply

    ''' <summary>
    ''' Sets defaults per model for a port without reply data. Models not listed keep nwprot 0 and
    ''' an all-zero buffer, so the port shows RX and TX off.
    ''' </summary>
    Public Sub New(port As Short, _oem As Integer, reply As DALDARELReply)
        ' Converting the Integer to OEM does no range check. A code with no named member is kept
        ' as a plain number and simply matches no Case below.
        Me.my_oem = CType(_oem, OEM)
        ' GetProperties reads my_reply.OEM every time the grid asks for rows. This reply object
        ' therefore has to be set even though the defaults path takes no bytes from it.
        my_reply = reply
        ' Only the two Daldarel branches use the port number, to pick the starting universe. The
        ' MasterPort branch gives every port the same values.
        Select Case Me.my_oem
            ' This model only gets protocol 4. The buffer stays all zero, so merge mode 0 hides
            ' the RX fields and TX stays off.
            Case OEM.OemMasterPort
                ' With send code 4, switching TX on later lists the sACN TX universe row and the
                ' general priority row.
                nwprot = 4
                nwprot_send = 4
            Case OEM.OemDaldarelMasterGate
                ' Code 0 selects the Art-Net rows in both directions. RX gets the subnet row and
                ' the universe row that hides the stored offset, and TX gets the TX subnet and TX
                ' universe rows with the same offset.
                nwprot = 0
                nwprot_send = 0
                Me.valBuffers.TXSubnet = 0
                Me.valBuffers.TXUniverse = 0
                ' Config 0 is shown as the not-available text in both languages.
                Me.valBuffers.Config = 0
                ' The RDM rows are listed only when the reply's model is MasterPortRM, so these
                ' two values stay out of view for a MasterGate reply.
                Me.valBuffers.RDM_Enable = onoff.off
                Me.valBuffers.RDM_Discovery_Enable = onoff.off
                Me.valBuffers.RXSubnet = 0
                ' Art-Net stores universes one above the displayed number. Port 0 is stored as 1
                ' and shown as universe 0, and port 3 is stored as 4 and shown as 3.
                Me.valBuffers.RXUniverse = port + 1
                ' Merge_1_4 makes GetProperties list the RX rows and makes ToString print Eth4max.
                ' Port 0 traced: nwprot 0, RXSubnet 0, stored universe 1 and TXUniverse 0 give
                ' "RX: Universe: 0 - 0, Eth4max, TX: OFF".
                Me.valBuffers.Mergemode = merge_Mode.Merge_1_4
                ' Merge_RC is not assigned in this branch and keeps 0. The MasterGate merge row
                ' and ToString read Merge_MG, and any later edit through one of the three merge
                ' setters writes the same number into all three fields.
                Me.valBuffers.Merge_MG = merge_Mode_MG.Merge_1_4
                ' Both priorities start at 100. A TX priority row appears only after TX is
                ' switched on, and only for send codes other than 0.
                Me.valBuffers.RXPriority = 100
                Me.valBuffers.TXPriority = 100
                ' TXUniverse was set to 0 just above, so this always ends with TX mode off. The
                ' check keeps the rule that TX is on only with a nonzero universe.
                If Me.valBuffers.TXUniverse = 0 Then
                    Me.valBuffers.valTXMode = onoff.off
                Else
                    Me.valBuffers.valTXMode = onoff._on
                End If
            ' RailController ports use code 4 in both directions, so their RX universe is printed
            ' and edited as stored, with no Art-Net offset.
            Case OEM.OemDaldarelRailController
                nwprot = 4
                nwprot_send = 4
                Me.valBuffers.TXSubnet = 0
                Me.valBuffers.TXUniverse = 0
                ' TX priority starts at 0 here, unlike the 100 used for RX and for the MasterGate
                ' ports.
                Me.valBuffers.TXPriority = 0
                Me.valBuffers.RXSubnet = 0
                ' Only ports 0 to 3 receive, on universes 1 to 4, with merging on. Higher ports
                ' start with merge off and universe 0, which ToString shows as RX: OFF.
                Select Case port
                    ' Example: port 2 stores universe 3. Code 4 has no offset, so ToString prints
                    ' "RX: Universe: 3, Eth4max, TX: OFF", and the sACN RX row shows 3.
                    Case 0, 1, 2, 3
                        Me.valBuffers.RXUniverse = port + 1
                        Me.valBuffers.Mergemode = merge_Mode.Merge_1_4
                        Me.valBuffers.Merge_MG = merge_Mode_MG.Merge_1_4
                        Me.valBuffers.Merge_RC = merge_Mode_RC.Merge_1_4
                    Case Else
                        ' Negative port numbers also land here, because port is a signed Short and
                        ' only 0 to 3 are listed.
                        Me.valBuffers.RXUniverse = 0
                        Me.valBuffers.Mergemode = merge_Mode.off
                        Me.valBuffers.Merge_MG = merge_Mode_MG.off
                        Me.valBuffers.Merge_RC = merge_Mode_RC.off
                End Select
                ' Config 2 falls into the Case Else branch of Config, so these ports are shown as
                ' virtual.
                Me.valBuffers.Config = 2
                Me.valBuffers.RDM_Enable = onoff.off
                Me.valBuffers.RDM_Discovery_Enable = onoff.off
                Me.valBuffers.RXPriority = 100

                If Me.valBuffers.TXUniverse = 0 Then
                    Me.valBuffers.valTXMode = onoff.off
                Else
                    Me.valBuffers.valTXMode = onoff._on
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the port from a device reply. pos is where this port's TX block starts inside data,
    ''' and its RX block lies 80 bytes further on. TX subnet is at pos+1, TX universe at pos+2 and
    ''' TX priority at pos+8. Flags are at 80+pos, RX subnet at +1, RX universe at +2, the merge
    ''' word at +4 and RX priority at +8. data must reach every one of these offsets and index 30.
    ''' </summary>
    Public Sub New(pos As Integer, data As Byte(), reply As DALDARELReply)
        my_pos = pos
        my_daten = data
        my_reply = reply


        ' The model code is read at fixed offset 14, independent of pos, so every port built from
        ' the same reply gets the same model.
        Me.my_oem = CType(Mainform.MakeInt16(data, 14), OEM)
        ' The subnet is a single byte, copied without a range check. The grid rows enforce 0..15,
        ' 0..9 or 0..31 only when the user edits the value.
        Me.valBuffers.TXSubnet = data(pos + 1)
        ' TXUniverse is an Integer and keeps whatever Mainform.MakeInt16 returns. This value then
        ' decides the TX mode a few steps further down.
        Me.valBuffers.TXUniverse = Mainform.MakeInt16(my_daten, my_pos + 2)

        ' Only the two low bits carry the port type. Config and Config_en map 0, 1 and anything
        ' else to their three texts.
        Me.valBuffers.Config = CByte(data(80 + pos) And &H3)
        ' Bit 7 of the same byte is the RDM switch, shifted down to 0 or 1 before the cast.
        Me.valBuffers.RDM_Enable = CType((data(80 + pos) And &H80) >> 7, onoff)
        Me.valBuffers.RDM_Discovery_Enable = CType((data(80 + pos) And &H70) >> 6, onoff)
        Me.valBuffers.RXSubnet = data(80 + pos + 1)
        ' A stored RX universe of 0 makes ToString print RX: OFF even while the merge word is
        ' nonzero.
        Me.valBuffers.RXUniverse = Mainform.MakeInt16(my_daten, 80 + my_pos + 2)

        ' One merge word feeds all three model-specific enum views. The setters below keep them
        ' equal, so whichever view a model uses reads the same number.
        Me.valBuffers.Mergemode = CType(Mainform.MakeInt16(my_daten, 80 + my_pos + 4), merge_Mode)

        Me.valBuffers.Merge_MG = CType(Mainform.MakeInt16(my_daten, 80 + my_pos + 4), merge_Mode_MG)

        Me.valBuffers.Merge_RC = CType(Mainform.MakeInt16(my_daten, 80 + my_pos + 4), merge_Mode_RC)

        Me.valBuffers.RXPriority = Mainform.MakeInt16(my_daten, 80 + my_pos + 8)
        Me.valBuffers.TXPriority = Mainform.MakeInt16(my_daten, my_pos + 8)

        ' A TX universe of 0 means the port does not send, so TX mode is derived from the universe
        ' rather than read from its own byte.
        If Me.valBuffers.TXUniverse = 0 Then
            Me.valBuffers.valTXMode = onoff.off
        Else
            Me.valBuffers.valTXMode = onoff._on
        End If

        ' These two bytes hold the receive and send protocol codes for the port. They decide which
        ' fields GetProperties lists and how ToString formats universes.
        nwprot = data(29)
        ' Offsets 29 and 30 are fixed rather than relative to pos. Every port built from one reply
        ' therefore shares the same receive and send protocol codes, and so the same row layout in
        ' the grid.
        nwprot_send = data(30)
    End Sub

#End Region

#Region "Ausgabe"

    ''' <summary>
    ''' Shows valTXMode as text for the TX mode row. The getter and setter use the same resource
    ''' strings, so text the grid shows maps back to the same enum value.
    ''' </summary>
    <Description("")> <Category("")>
    <Browsable(True)> <TypeConverter(GetType(OnOffStringConverter))> Public Property TXMode As String
        Get
            Select Case valBuffers.valTXMode
                Case onoff._on
                    Return My.Resources.Strings.Value_ON

                Case onoff.off
                    Return My.Resources.Strings.Value_OFF

                ' Values other than on and off show the error text instead of throwing.
                Case Else
                    Return My.Resources.Strings.Value_Error

            End Select
        End Get
        Set(value As String)
            ' Any text matching neither resource string, an empty one included, switches TX off.
            Select Case value
                Case My.Resources.Strings.Value_ON
                    valBuffers.valTXMode = onoff._on

                Case My.Resources.Strings.Value_OFF
                    valBuffers.valTXMode = onoff.off

                Case Else
                    valBuffers.valTXMode = onoff.off

            End Select
        End Set
    End Property

    ''' <summary>
    ''' The three merge setters write the same number into all three fields, so changing the mode
    ''' through any model's enum updates the other two.
    ''' </summary>
    Public Property Mergemode As merge_Mode
        Get
            Return valBuffers.Mergemode
        End Get
        Set(value As merge_Mode)

            If ((value And merge_Mode.First_only) = merge_Mode.First_only) Or _
                ((value And merge_Mode.Merge_1_4) = merge_Mode.Merge_1_4) Or _
                ((value And merge_Mode.Merge_1_4b) = merge_Mode.Merge_1_4b) Then
            Else
            End If
            ' Converting between the three enum types keeps the underlying number, even a number
            ' with no named member in one of them. All three fields therefore hold the same value
            ' afterwards.
            valBuffers.Mergemode = value
            valBuffers.Merge_MG = CType(value, merge_Mode_MG)
            valBuffers.Merge_RC = CType(value, merge_Mode_RC)
        End Set
    End Property

    ''' <summary>
    ''' Reached from the MasterGate merge row. Unlike Merge_RC, choosing off here leaves RXUniverse
    ''' untouched, so the old universe comes back into view when a merge mode is chosen again.
    ''' </summary>
    Public Property Merge_MG As merge_Mode_MG
        Get
            Return valBuffers.Merge_MG
        End Get
        Set(value As merge_Mode_MG)

            If ((value And merge_Mode_MG.First_only) = merge_Mode_MG.First_only) Or _
                ((value And merge_Mode_MG.Merge_1_4) = merge_Mode_MG.Merge_1_4) Or _
                ((value And merge_Mode_MG.Merge_1_4b) = merge_Mode_MG.Merge_1_4b) Then
            Else
            End If
            ' Same three-way write as in Mergemode, starting here from the MG enum.
            valBuffers.Mergemode = CType(value, merge_Mode)
            valBuffers.Merge_MG = value
            valBuffers.Merge_RC = CType(value, merge_Mode_RC)
        End Set
    End Property

    ''' <summary>
    ''' Reached from the RailController merge row. Of the three merge setters, this is the only one
    ''' that also writes RXUniverse.
    ''' </summary>
    <Description("DMX_Out_1_merg")> <Category("DMX Out1")>
    <Browsable(True)> Public Property Merge_RC As merge_Mode_RC
        Get
            Return valBuffers.Merge_RC
        End Get
        Set(value As merge_Mode_RC)

            If ((value And merge_Mode_RC.First_only) = merge_Mode_RC.First_only) Or _
                ((value And merge_Mode_RC.Merge_1_4) = merge_Mode_RC.Merge_1_4) Then
            Else
            End If


            valBuffers.Mergemode = CType(value, merge_Mode)
            valBuffers.Merge_MG = CType(value, merge_Mode_MG)
            valBuffers.Merge_RC = value


            ' Turning merge off through this setter also clears the RX universe. ToString then
            ' reports RX: OFF, and the old universe is not kept for a later re-enable.
            If value = merge_Mode_RC.off Then valBuffers.RXUniverse = 0
        End Set
    End Property

    ''' <summary>
    ''' This is the read-only German text. Config_en must keep the same mapping of values.
    ''' </summary>
    <DefaultValue(0)> Public ReadOnly Property Config As String
        Get
            ' Values 2 and 3 both fall into Case Else. The reply constructor keeps only two bits,
            ' so no value above 3 comes from a reply.
            Select Case valBuffers.Config
                Case 0
                    Return "nicht verfuegbar"
                Case 1
                    Return "Physikalischer Out-Port"
                Case Else
                    Return "Virtuell"
            End Select

        End Get
    End Property

    ''' <summary>
    ''' This is the English counterpart of Config, and GetProperties picks one of the two by program
    ''' language.
    ''' </summary>
    <DefaultValue(0)> Public ReadOnly Property Config_en As String
        Get
            Select Case valBuffers.Config
                Case 0
                    Return "not available"
                Case 1
                    Return "Physical Out-Port"
                Case Else
                    Return "Virtual"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Byte-backed. The TX subnet and TX session rows convert their input with CByte(CInt(value))
    ''' after their range checks, so the grid never hands this setter a value above 31.
    ''' </summary>
    <DefaultValue(0)> Public Property TXSubnet As Byte
        Get
            Return Me.valBuffers.TXSubnet
        End Get
        Set(value As Byte)
            Me.valBuffers.TXSubnet = value
        End Set
    End Property

    ''' <summary>
    ''' Also holds the GMA session number, because the RX session row writes into this property.
    ''' </summary>
    <DefaultValue(0)> Public Property RXSubnet As Byte
        Get
            Return Me.valBuffers.RXSubnet
        End Get
        Set(value As Byte)
            Me.valBuffers.RXSubnet = value
        End Set
    End Property

    ''' <summary>
    ''' Negative input is stored as 0, meaning off, instead of being rejected. Protocol ranges are
    ''' checked in the descriptors, not here.
    ''' </summary>
    <DefaultValue(0)> Public Property RXUniverse As Integer
        Get
            Return Me.valBuffers.RXUniverse
        End Get
        Set(value As Integer)
            ' 0 itself is accepted and kept. ToString then prints RX: OFF, while the RX rows stay
            ' listed as long as the merge word allows them.
            If value >= 0 Then
                Me.valBuffers.RXUniverse = value
            Else
                Me.valBuffers.RXUniverse = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as RXUniverse: negatives become 0, which turns TX off.
    ''' </summary>
    <DefaultValue(0)> Public Property TXUniverse As Integer
        Get
            Return Me.valBuffers.TXUniverse
        End Get
        Set(value As Integer)
            ' Every TX universe row passes only inputs that store at least 1, so edits through the
            ' grid never bring this back to 0. Switching the TX mode row off hides the TX rows but
            ' keeps the number, and ToString still prints it.
            If value >= 0 Then
                Me.valBuffers.TXUniverse = value
            Else
                Me.valBuffers.TXUniverse = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposed as onoff. The reply constructor derives it from bit 7 of the flags byte.
    ''' </summary>
    Public Property RDM_enable As onoff
        Get
            Return Me.valBuffers.RDM_Enable
        End Get
        Set(value As onoff)
            Me.valBuffers.RDM_Enable = value
        End Set
    End Property

    ''' <summary>
    ''' GetProperties lists this only for the MasterPortRM model and only while RDM_enable is on.
    ''' </summary>
    Public Property RDM_Discovery As onoff
        Get
            Return Me.valBuffers.RDM_Discovery_Enable
        End Get
        Set(value As onoff)
            Me.valBuffers.RDM_Discovery_Enable = value
        End Set
    End Property

    ''' <summary>
    ''' No range check here. The priority rows limit edits to 0..200, or to 0..1 for the GMA send
    ''' codes.
    ''' </summary>
    Public Property TXPriority As Integer
        Get
            Return valBuffers.TXPriority
        End Get
        Set(value As Integer)
            Me.valBuffers.TXPriority = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the enum directly and skips the string mapping of TXMode. GetProperties tests the
    ''' same field, so the TX rows follow whichever of the two setters was used.
    ''' </summary>
    Public Property TXModus As onoff
        Get
            Return Me.valBuffers.valTXMode
        End Get
        Set(value As onoff)
            Me.valBuffers.valTXMode = value
        End Set
    End Property

#End Region

#Region "CustomTypeDescription"
#Region "Anzeige"
    ''' <summary>
    ''' Builds the one-line summary of RX, inputs and TX. Example: nwprot 0, RXSubnet 2, RXUniverse
    ''' 5, Merge_MG Merge_1_4, nwprot_send 4 and TXUniverse 7 give "RX: Universe: 2 - 4, Eth4max,
    ''' TX: Universe: 7".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim nachrichtRX As String = ""

        ' RX counts as off when merging is off or when the stored universe is below 1.
        If valBuffers.Merge_MG = merge_Mode_MG.off Or valBuffers.RXUniverse - 1 < 0 Then
            nachrichtRX = "RX: OFF"
        Else

            ' Art-Net values are shown one lower than stored, matching
            ' Descriptor_Buffer_RXUniverse_Art.
            If nwprot = 0 And valBuffers.RXUniverse - 1 >= 0 Then
                'artnet
                nachrichtRX = "RX: Universe: " + valBuffers.RXSubnet.ToString + " - " + (valBuffers.RXUniverse - 1).ToString
            ElseIf nwprot = 1 Or nwprot = 2 Or nwprot = 5 Or nwprot = 6 Then
                ' For codes 5 and 6 the first number is the session, because the session rows
                ' store into RXSubnet. Code 1 with RXSubnet 2 and stored universe 5 prints "RX:
                ' Universe: 2 - 5", with no offset.
                nachrichtRX = "RX: Universe: " + valBuffers.RXSubnet.ToString + " - " + valBuffers.RXUniverse.ToString
            ElseIf nwprot = 3 Or nwprot = 4 Then
                ' Code 4 example: a stored 300 prints "RX: Universe: 300".
                nachrichtRX = "RX: Universe: " + valBuffers.RXUniverse.ToString
            Else
                ' Unknown protocol codes report RX: OFF even with a universe stored.
                nachrichtRX = "RX: OFF"
            End If
        End If

        Dim nachrichtIN As String = ""

        ' Each label is one exact combination of flags. Off and any combination not listed add
        ' nothing. If two labels evaluate to the same number, only the first is ever taken.
        Select Case valBuffers.Merge_MG
            Case merge_Mode_MG.Merge_1_4
                nachrichtIN = ", Eth4max"
            Case merge_Mode_MG.First_only
                nachrichtIN = ", Eth1"
            Case merge_Mode_MG.DMX1
                nachrichtIN = ", In1"
            Case merge_Mode_MG.DMX2
                nachrichtIN = ", In2"
            Case merge_Mode_MG.Profibus
                nachrichtIN = ", PB"

            ' Eth1 paired with exactly one local input.
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX1
                nachrichtIN = ", Eth1+In1"
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX2
                nachrichtIN = ", Eth1+In2"
            Case merge_Mode_MG.First_only Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth1+PB"

            ' Eth4max paired with exactly one local input.
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX1
                nachrichtIN = ", Eth4max+In1"
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX2
                nachrichtIN = ", Eth4max+In2"
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth4max+PB"

            ' Local inputs without an Ethernet mode. GetProperties hides the RX rows only for a
            ' value equal to one single local source, so a combination that evaluates to a
            ' different number keeps the RX rows listed.
            Case merge_Mode_MG.DMX1 Or merge_Mode_MG.DMX2
                nachrichtIN = ", In1,2"
            Case merge_Mode_MG.DMX1 Or merge_Mode_MG.Profibus
                nachrichtIN = ", In1+PB"
            Case merge_Mode_MG.DMX2 Or merge_Mode_MG.Profibus
                nachrichtIN = ", In2+PB"


            ' Eth1 with two of the three local inputs.
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX1 Or merge_Mode_MG.DMX2
                nachrichtIN = ", Eth1+In1,2"
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX1 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth1+In1+PB"
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX2 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth1+In2+PB"


            ' Eth4max with two of the three local inputs.
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX1 Or merge_Mode_MG.DMX2
                nachrichtIN = ", Eth4max+In1,2"
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX1 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth4max+In1+PB"
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX2 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth4max+In2+PB"


            ' One Ethernet mode together with all three local inputs.
            Case merge_Mode_MG.First_only Or merge_Mode_MG.DMX1 Or merge_Mode_MG.DMX2 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth1+In1,2+PB"
            Case merge_Mode_MG.Merge_1_4 Or merge_Mode_MG.DMX1 Or merge_Mode_MG.DMX2 Or merge_Mode_MG.Profibus
                nachrichtIN = ", Eth4max+In1,2+PB"
            ' With the middle part empty, the summary goes straight from the RX part to the TX
            ' part. For example, RX off and TX universe 0 give "RX: OFF, TX: OFF".
            Case Else
                nachrichtIN = ""
        End Select


        Dim nachrichtTX As String = ""

        ' A TX universe below 1 reads as TX off, whatever valTXMode says.
        If valBuffers.TXUniverse - 1 < 0 Then
            nachrichtTX = ", TX: OFF"
        Else

            ' Art-Net shows the stored number minus one, as on the RX side. Code 3 is labelled
            ' XDMX to match Descriptor_Buffer_TXUniverse_Shownet.
            If nwprot_send = 0 Then
                'artnet
                nachrichtTX = nachrichtTX + ", TX: Universe: " + valBuffers.TXSubnet.ToString + " - " + (valBuffers.TXUniverse - 1).ToString
            ElseIf nwprot_send = 1 Or nwprot_send = 2 Or nwprot_send = 5 Or nwprot_send = 6 Then
                ' For codes 5 and 6 the first slot holds the TX session, because the TX session
                ' row writes TXSubnet. Code 2 with TXSubnet 3 and universe 20 prints ", TX:
                ' Universe: 3 - 20".
                nachrichtTX = nachrichtTX + ", TX: Universe: " + valBuffers.TXSubnet.ToString + " - " + valBuffers.TXUniverse.ToString
            ElseIf nwprot_send = 3 Then
                ' Example: code 3 with stored 12 prints ", TX: XDMX: 12".
                nachrichtTX = nachrichtTX + ", TX: XDMX: " + valBuffers.TXUniverse.ToString
            ElseIf nwprot_send = 4 Then
                ' Example: code 4 with stored 256 prints ", TX: Universe: 256", with no subnet.
                nachrichtTX = nachrichtTX + ", TX: Universe: " + valBuffers.TXUniverse.ToString

            Else
                ' Unknown send codes report TX off.
                nachrichtTX = ", TX: OFF"

            End If
        End If

        ' The IN and TX parts each begin with a comma and a space, so the pieces join without
        ' extra separators. The RX part never does, so the text always starts with "RX:".
        Return nachrichtRX + nachrichtIN + nachrichtTX

    End Function

#End Region
#Region "ICustomTypeDescriptor"
    ''' <summary>
    ''' Passing True skips this class's own custom descriptor, so these calls do not loop back into
    ''' the methods of this interface.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        ' With True, the converter comes from the class's own TypeConverter attribute,
        ' VTPropertyTypeConverter, and not from a call back into this descriptor.
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        ' The default property is found on the reflected type, not in the filtered list that
        ' GetProperties builds.
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        ' Editors are looked up from attributes in the same way, bypassing this descriptor. The
        ' descriptor rows below declare no EditorAttribute of their own.
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        ' Events are looked up on the reflected type. This class declares no events, so the grid's
        ' event view stays empty.
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' Returns the same set as the filtered overload, because that overload does not look at
        ' the attributes.
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Lists only the fields that fit the current state, and the attribute filter is ignored. Every
    ''' descriptor carries RefreshProperties.All, so the grid calls this again after each edit and
    ''' fields appear or vanish. For example, switching TX mode on adds the TX fields of
    ''' nwprot_send.
    ''' </summary>
    Public Function GetProperties(attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' Built from Nothing, the collection starts empty and is not read-only, so the Add calls
        ' below are allowed. Each call returns a new collection with new descriptor objects, so no
        ' row state carries over between refreshes.
        Dim props As New PropertyDescriptorCollection(Nothing)

        ' Reads the language from the main form's default instance on every call. Any value other
        ' than deutsch picks the English config text.
        If My.Forms.Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            props.Add(New Descriptor_Buffer_Config())
        Else
            props.Add(New Descriptor_Buffer_Config_en())
        End If

        ' Listed in every state, so TX can always be switched back on from the grid.
        props.Add(New Descriptor_Buffer_TXMode())

        ' TX fields are listed only while valTXMode is nonzero. Their kind and count depend on the
        ' send protocol code.
        If valBuffers.valTXMode <> 0 Then
            ' Send codes outside 0 to 6 list no TX rows, even with TX on. For example, code 2
            ' lists three rows: the AVAB subnet, the UDP universe and the priority.
            Select Case nwprot_send
                Case 0
                    ' Art-Net gets a subnet and a universe row but no priority row.
                    props.Add(New Descriptor_Buffer_TXSubnet())
                    props.Add(New Descriptor_Buffer_TXUniverse())
                Case 1
                    props.Add(New Descriptor_Buffer_TXSubnet_AVAB())
                    props.Add(New Descriptor_Buffer_TXUniverse_AVABIPX())
                    props.Add(New Descriptor_Buffer_TXPriority())
                Case 2
                    props.Add(New Descriptor_Buffer_TXSubnet_AVAB())
                    props.Add(New Descriptor_Buffer_TXUniverse_AVABUDP())
                    props.Add(New Descriptor_Buffer_TXPriority())
                Case 3
                    props.Add(New Descriptor_Buffer_TXUniverse_Shownet())
                    props.Add(New Descriptor_Buffer_TXPriority())
                Case 4
                    props.Add(New Descriptor_Buffer_TXUniverse_sACN())
                    props.Add(New Descriptor_Buffer_TXPriority())
                Case 5
                    ' Codes 5 and 6 share one set of GMA rows. Their session row stores into
                    ' TXSubnet, and their priority row allows only 0 or 1.
                    props.Add(New Descriptor_Buffer_TXSession_GMA())
                    props.Add(New Descriptor_Buffer_TXUniverse_GMA())
                    props.Add(New Descriptor_Buffer_TXPriority_GMA())
                Case 6
                    props.Add(New Descriptor_Buffer_TXSession_GMA())
                    props.Add(New Descriptor_Buffer_TXUniverse_GMA())
                    props.Add(New Descriptor_Buffer_TXPriority_GMA())
            End Select
        End If

        ' The merge row depends on the model in the reply object, not on my_oem. Only the
        ' MasterGate and RailController models get one.
        If my_reply.OEM = OEM.OemDaldarelMasterGate Then props.Add(New Descriptor_Buffer_MergeMode_MG())
        ' A reply model that matches neither gets no merge row, so the grid cannot change the
        ' merge word of its ports, and the RX rows depend only on the value loaded.
        If my_reply.OEM = OEM.OemDaldarelRailController Then props.Add(New Descriptor_Buffer_MergeMode_RC())

        ' RX fields are hidden while the merge word is 0. They are also hidden while Merge_MG is
        ' exactly one local source (DMX1, DMX2 or Profibus) on its own. Combinations that include
        ' an Ethernet mode still list them.
        If valBuffers.Mergemode <> 0 And Not (valBuffers.Merge_MG = merge_Mode_MG.DMX1) And Not (valBuffers.Merge_MG = merge_Mode_MG.DMX2) And Not (valBuffers.Merge_MG = merge_Mode_MG.Profibus) Then
            ' Receive codes outside 0 to 6 add no RX rows, even while merging is on. The row sets
            ' mirror the TX side, but without any priority row.
            Select Case nwprot
                Case 0
                    ' Art-Net gets the plain subnet row and the universe row that hides the
                    ' one-higher storage.
                    props.Add(New Descriptor_Buffer_RXSubnet())
                    props.Add(New Descriptor_Buffer_RXUniverse_Art())
                Case 1
                    props.Add(New Descriptor_Buffer_RXSubnet_AVAB())
                    props.Add(New Descriptor_Buffer_RXUniverse_AVABIPX())
                Case 2
                    props.Add(New Descriptor_Buffer_RXSubnet_AVAB())
                    props.Add(New Descriptor_Buffer_RXUniverse_AVABUDP())
                ' Codes 3 and 4 have no subnet field, so only the universe is listed, labelled
                ' XDMX for code 3.
                Case 4
                    props.Add(New Descriptor_Buffer_RXUniverse_sACN())
                Case 3
                    props.Add(New Descriptor_Buffer_RXUniverse_Shownet())
                Case 5
                    ' The session row edits RXSubnet, and ToString prints it in the subnet slot.
                    props.Add(New Descriptor_Buffer_RXSession_GMA())
                    props.Add(New Descriptor_Buffer_RXUniverse_GMA())
                Case 6
                    props.Add(New Descriptor_Buffer_RXSession_GMA())
                    props.Add(New Descriptor_Buffer_RXUniverse_GMA())
            End Select
        End If

        ' RDM switches appear only for this model. Discovery is offered only while RDM is on.
        If my_reply.OEM = OEM.OemMasterPortRM Then
            props.Add(New Descriptor_RDM_Enable())
            ' RefreshProperties.All on the RDM row makes the grid call this method again after
            ' each change. The discovery row therefore appears or disappears as soon as RDM is
            ' switched.
            If valBuffers.RDM_Enable = onoff._on Then props.Add(New Descriptor_RDM_Discovery_Enable())
        End If

        Return props
    End Function

    ''' <summary>
    ''' Returning this instance makes the grid pass it as the component to each descriptor's
    ''' GetValue and SetValue, which cast it to BufferProperty.
    ''' </summary>
    Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
#End Region
#Region "Descriptor"
#Region "Buffer - DALDAREL"
#Region "TX"

    ''' <summary>
    ''' Each descriptor below maps one grid row to a BufferProperty member. CanResetValue and
    ''' ShouldSerializeValue return False, so Reset stays disabled and no value is marked as changed
    ''' from a default.
    ''' </summary>
    Public Class Descriptor_Buffer_TXMode
        Inherits PropertyDescriptor

        Public Sub New()
            ' RefreshProperties.All makes the grid rebuild the list after a change, so the TX
            ' fields follow the mode.
            MyBase.New("TX " & My.Resources.Strings.Name_Modus,
                       New Attribute() {CategoryAttribute.Data,
                                        New DescriptionAttribute("TX " & My.Resources.Strings.Description_Modus),
                                        New RefreshPropertiesAttribute(RefreshProperties.All),
                                        New TypeConverterAttribute(GetType(OnOffStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        ''' <summary>
        ''' Returns the resource text, not the onoff value, to match the String PropertyType below.
        ''' </summary>
        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).TXMode
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' This String type works with the OnOffStringConverter attribute on this row, so the cell
        ''' offers the on and off texts.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        ''' <summary>
        ''' Goes through the TXMode setter, so text matching neither the on nor the off resource
        ''' string switches TX off.
        ''' </summary>
        Public Overrides Sub SetValue(component As Object, value As Object)
            DirectCast(component, BufferProperty).TXMode = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Art-Net TX subnet row, listed for send code 0.
    ''' </summary>
    Public Class Descriptor_Buffer_TXSubnet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXSubnet, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' While no TX universe is stored, the cell is left empty instead of showing a subnet.
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXSubnet
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' The grid converts typed text to the Integer PropertyType before this call.
            ' Out-of-range input throws, the grid shows the message and the stored value is kept.
            ' The Art-Net subnet allows 0..15.
            If (value < 0) Or (value > 15) Then
                ' The exception message carries the row name, the rejected value and the allowed
                ' range, so the grid's error box names the range.
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            Else
                ' After the range check CByte cannot overflow. CInt first turns the boxed Object
                ' into a plain Integer.
                DirectCast(component, BufferProperty).TXSubnet = CByte(CInt(value))
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB TX subnet row, shared by send codes 1 and 2.
    ''' </summary>
    Public Class Descriptor_Buffer_TXSubnet_AVAB
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXSubnet, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' As in the Art-Net row, the cell is left empty while no TX universe is stored.
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXSubnet
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' AVAB subnets allow 0..9 only.
            If (value < 0) Or (value > 9) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            Else
                ' The range check keeps the value within 0..9, so the Byte conversion cannot fail.
                DirectCast(component, BufferProperty).TXSubnet = CByte(CInt(value))
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' TX session row for GMA send codes 5 and 6. The session number is stored in the TXSubnet
    ''' field, and the allowed range is wider than any subnet row's.
    ''' </summary>
    Public Class Descriptor_Buffer_TXSession_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXSession, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Session)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' Unlike the subnet rows, the session is shown even while the TX universe is 0.
            Return DirectCast(component, BufferProperty).TXSubnet
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' Session numbers allow 0..31.
            If (value < 0) Or (value > 31) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSession, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            Else
                DirectCast(component, BufferProperty).TXSubnet = CByte(CInt(value))
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Art-Net TX universe row for send code 0. Shown numbers 0..15 map to stored 1..16.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' The stored value minus one is shown. A stored 0 means off and leaves the cell empty.
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXUniverse - 1
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' value arrives as an Object, so these comparisons and the addition below are resolved
            ' at run time on the boxed number.
            If (value < 0) Or (value > 15) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            Else
                ' The value is stored one higher: entering 3 stores 4. Entering 0 stores 1, which
                ' keeps TX on.
                DirectCast(component, BufferProperty).TXUniverse = value + 1
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB UDP TX universe row for send code 2. Shown and stored numbers are the same.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse_AVABUDP
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXUniverse
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' AVAB UDP universes 1..32 are stored as entered. 0 cannot be entered here.
            If (value < 1) Or (value > 32) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..32")
            Else
                ' Stored as entered, so entering 32 stores 32 and ToString prints it after the
                ' subnet.
                DirectCast(component, BufferProperty).TXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB IPX TX universe row for send code 1, with a range of 1..12.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse_AVABIPX
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXUniverse
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' AVAB IPX universes allow 1..12, stored as entered.
            If (value < 1) Or (value > 12) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..12")
            Else
                ' Stored as entered, with no offset, unlike the Art-Net row.
                DirectCast(component, BufferProperty).TXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' XDMX TX row for send code 3. Its name and description are fixed text, the same in both
    ''' languages.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse_Shownet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New("XDMX", New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute("XDMX")})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXUniverse
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' XDMX numbers allow 1..36, stored as entered.
            If (value < 1) Or (value > 36) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..36")
            Else
                ' Entering 36 stores 36, and ToString prints ", TX: XDMX: 36".
                DirectCast(component, BufferProperty).TXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' sACN TX universe row for send code 4.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse_sACN
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            If DirectCast(component, BufferProperty).TXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).TXUniverse
            Else
                Return Nothing
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' sACN universes allow 1..65279, stored as entered.
            If (value < 1) Or (value > 65279) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
            Else
                ' Stored as entered. Entering 1 stores 1 and ToString prints ", TX: Universe: 1".
                DirectCast(component, BufferProperty).TXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' GMA TX universe row, shared by send codes 5 and 6.
    ''' </summary>
    Public Class Descriptor_Buffer_TXUniverse_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' Unlike the other TX universe rows, a stored 0 is shown as 0 rather than an empty
            ' cell.
            Return DirectCast(component, BufferProperty).TXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' GMA universes allow 1..256.
            If (value < 1) Or (value > 256) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            Else
                ' Stored as entered. Entering 256 stores 256, and ToString prints it after the
                ' session number.
                DirectCast(component, BufferProperty).TXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' General priority row, listed for send codes 1 to 4.
    ''' </summary>
    Public Class Descriptor_Buffer_TXPriority
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXPriority, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Priority)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).TXPriority
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' Priority allows 0..200.
            If (value < 0) Or (value > 200) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..200")
            Else
                ' TXPriority is an Integer, so the boxed value is converted on assignment after
                ' the range check.
                DirectCast(component, BufferProperty).TXPriority = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' GMA priority row for send codes 5 and 6. It edits the same TXPriority field as the general
    ''' row, but with a range of only 0..1.
    ''' </summary>
    Public Class Descriptor_Buffer_TXPriority_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_TXPriority, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Priority)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).TXPriority
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' GMA priority allows only 0 or 1.
            If (value < 0) Or (value > 1) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..1")
            Else
                DirectCast(component, BufferProperty).TXPriority = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
    ''' <summary>
    ''' This is the read-only German config text. SetValue does nothing because IsReadOnly is True.
    ''' </summary>
    Public Class Descriptor_Buffer_Config
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' Returns the German text from Config. The descriptor holds no state of its own.
            Return DirectCast(component, BufferProperty).Config
        End Function

        ''' <summary>
        ''' Read-only, so the grid shows the text without offering an edit. The empty SetValue below
        ''' is never needed for input.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English twin of the row above, with the same display name and description. GetProperties
    ''' adds only one of the two, chosen by program language.
    ''' </summary>
    Public Class Descriptor_Buffer_Config_en
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Config)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).Config_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' RDM switch row, listed only for the MasterPortRM reply model.
    ''' </summary>
    Public Class Descriptor_RDM_Enable
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RDM_enable
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' PropertyType onoff lets the grid offer the enum names as a drop-down.
            DirectCast(component, BufferProperty).RDM_enable = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' RDM discovery row. GetProperties lists it only while RDM is on.
    ''' </summary>
    Public Class Descriptor_RDM_Discovery_Enable
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RDM_Discovery_Enable, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_RDM_Discovery_Enable)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RDM_Discovery
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            DirectCast(component, BufferProperty).RDM_Discovery = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Art-Net RX subnet row for receive code 0.
    ''' </summary>
    Public Class Descriptor_Buffer_RXSubnet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXSubnet, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXSubnet
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' The range is 0..15. PropertyType Byte means the grid has already refused values
            ' outside 0..255.
            If (value < 0) Or (value > 15) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..15")
            Else
                ' Converts the boxed value to Byte after the range check, so the stored subnet
                ' stays within 0..15.
                DirectCast(component, BufferProperty).RXSubnet = CType(value, Byte)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB RX subnet row, shared by receive codes 1 and 2.
    ''' </summary>
    Public Class Descriptor_Buffer_RXSubnet_AVAB
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXSubnet, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXSubnet
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' AVAB receive subnets allow 0..9.
            If (value < 0) Or (value > 9) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte + "0..9")
            Else
                DirectCast(component, BufferProperty).RXSubnet = CType(value, Byte)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' GMA RX session row for receive codes 5 and 6. Its value is stored in RXSubnet.
    ''' </summary>
    Public Class Descriptor_Buffer_RXSession_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXSession, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Session)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXSubnet
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' Receive sessions allow 0..31.
            If (value < 0) Or (value > 31) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXSession, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
            Else
                DirectCast(component, BufferProperty).RXSubnet = CType(value, Byte)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB IPX RX universe row for receive code 1. The value is shown and stored as is.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_AVABIPX
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' Unlike the TX row for this protocol, 0 is accepted as well as 1..12.
            If (value < 0) Or (value > 12) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..12")
            Else
                ' Entering 0 stores 0, which ToString reports as RX: OFF while this row stays
                ' listed.
                DirectCast(component, BufferProperty).RXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' AVAB UDP RX universe row for receive code 2.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_AVABUDP
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' AVAB UDP receive universes allow 0..32.
            If (value < 0) Or (value > 32) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..32")
            Else
                ' Stored as entered. Entering 32 stores 32, and ToString prints it after the
                ' subnet.
                DirectCast(component, BufferProperty).RXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' sACN RX universe row for receive code 4.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_sACN
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' sACN receive universes allow 0..65279.
            If (value < 0) Or (value > 65279) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..65279")
            Else
                ' Entering 0 stores 0 and the summary switches to RX: OFF. Entering 65279 stores
                ' 65279 and prints "RX: Universe: 65279".
                DirectCast(component, BufferProperty).RXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' XDMX RX row for receive code 3. The label is fixed text, the same in both languages.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_Shownet
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New("XDMX", New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute("XDMX")})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' XDMX receive numbers allow 1..36.
            If (value < 1) Or (value > 36) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..36")
            Else
                DirectCast(component, BufferProperty).RXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Art-Net RX universe row for receive code 0. Shown numbers 0..15 map to stored 1..16.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_Art
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' The stored value minus one is shown. A stored 0 is shown unchanged, so stored 0 and
            ' stored 1 both read as 0.
            If DirectCast(component, BufferProperty).RXUniverse > 0 Then
                Return DirectCast(component, BufferProperty).RXUniverse - 1
            Else
                Return DirectCast(component, BufferProperty).RXUniverse
            End If
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' The range applies to the shown number, so stored values from this row stay within
            ' 1..16 and never read as RX off.
            If (value < 0) Or (value > 15) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..15")
            Else
                ' The value is stored one higher: entering 15 stores 16.
                DirectCast(component, BufferProperty).RXUniverse = value + 1
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' GMA RX universe row, shared by receive codes 5 and 6. The value is stored as entered.
    ''' </summary>
    Public Class Descriptor_Buffer_RXUniverse_GMA
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_RXUniverse, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).RXUniverse
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' GMA receive universes allow 1..256.
            If (value < 1) Or (value > 256) Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_RXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
            Else
                DirectCast(component, BufferProperty).RXUniverse = value
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Merge row listed only when the reply model is MasterGate. Its merge_Mode_MG type lets the
    ''' grid list that enum's members.
    ''' </summary>
    Public Class Descriptor_Buffer_MergeMode_MG
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge_MG)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).Merge_MG
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(merge_Mode_MG)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' This goes through Merge_MG, which updates all three merge fields.
            ' RefreshProperties.All then re-lists the RX fields.
            DirectCast(component, BufferProperty).Merge_MG = CType(value, merge_Mode_MG)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Merge row for the RailController reply model, typed merge_Mode_RC.
    ''' </summary>
    Public Class Descriptor_Buffer_MergeMode_RC
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Eth_Merge_allg, New Attribute() {CategoryAttribute.Data,
                                                                  New RefreshPropertiesAttribute(RefreshProperties.All),
                                                                  New DescriptionAttribute(My.Resources.Strings.Description_Eth_Merge_allg)})
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Return DirectCast(component, BufferProperty).Merge_RC
        End Function

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(merge_Mode_RC)
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
        End Sub

        Public Overrides Sub SetValue(component As Object, value As Object)
            ' This goes through Merge_RC, so choosing off also clears RXUniverse.
            DirectCast(component, BufferProperty).Merge_RC = CType(value, merge_Mode_RC)
        End Sub

        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region
#End Region
    ''' <summary>
    ''' Raw port settings filled by both constructors. A universe of 0 means off, and under Art-Net
    ''' a universe is stored one above the shown number.
    ''' </summary>
    <Serializable()> Public Structure S_DALDAREL_Buffer
        ''' <summary>
        ''' This is derived from TXUniverse when loaded, not read from the reply.
        ''' </summary>
        Public valTXMode As onoff
        ''' <summary>
        ''' Only the two low bits of the reply byte are kept, so the value is 0..3.
        ''' </summary>
        Public Config As Byte
        ''' <summary>
        ''' Filled from bit 7 of the flags byte by the reply constructor.
        ''' </summary>
        Public RDM_Enable As onoff
        Public RDM_Discovery_Enable As onoff
        ''' <summary>
        ''' For GMA receive codes this holds the session number, and for AVAB codes the grid keeps
        ''' it within 0..9.
        ''' </summary>
        Public RXSubnet As Byte
        ''' <summary>
        ''' Under Art-Net this holds the shown number plus one, and under the other codes the shown
        ''' number itself. 0 reads as RX off in ToString.
        ''' </summary>
        Public RXUniverse As Integer
        ''' <summary>
        ''' For GMA send codes this holds the TX session number.
        ''' </summary>
        Public TXSubnet As Byte
        ''' <summary>
        ''' 0 means TX off in ToString and leaves most TX universe cells empty.
        ''' </summary>
        Public TXUniverse As Integer
        ''' <summary>
        ''' These three hold the same number under three enum types, and each model's property reads
        ''' its own.
        ''' </summary>
        Public Mergemode As merge_Mode
        ''' <summary>
        ''' ToString and the RX row filter in GetProperties read this view of the merge word.
        ''' </summary>
        Public Merge_MG As merge_Mode_MG
        ''' <summary>
        ''' Read by the RailController merge row.
        ''' </summary>
        Public Merge_RC As merge_Mode_RC
        ''' <summary>
        ''' Read from offset 8 of the RX block, or set to 100 by the defaults constructor.
        ''' </summary>
        Public RXPriority As Integer
        ''' <summary>
        ''' Read from offset 8 of the TX block. The defaults constructor sets 100 or 0, depending on
        ''' the model.
        ''' </summary>
        Public TXPriority As Integer
        Public strTimeout As String
    End Structure

#End Region


End Class
End Namespace
