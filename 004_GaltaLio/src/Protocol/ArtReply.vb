' Holds one node's reply record for a property grid. One constructor fills defaults from an OEM
' code and revision text; the other decodes a received byte array at fixed offsets into private
' fields. Read-only properties turn those fields into display strings, and the nested
' PropertyDescriptor classes, chosen per object in GetProperties, expose them to the grid; only
' Shortname, Longname and Standort can be edited. Editing them sets name flags on Mainform, which
' Send reads, packs with the names into a 107-byte UDP datagram for port 6454, and then clears.
' MakeXML, MakeCSV and GetXML write the displayed values to files or read a few of them back.
Imports GaltaLio.Helper

Namespace Protocol
''' <summary>
''' Implements ICustomTypeDescriptor so a grid sees the descriptor list built in GetProperties
''' instead of the public members found by reflection; which entries appear depends on status bits,
''' port counts and the revision text of each object.
''' </summary>
<Serializable()> _
Public Class ArtReply
    Implements System.ComponentModel.ICustomTypeDescriptor

    '### Variablen ###
    Dim data As Byte() = New Byte(1500) {}
    '##################################################################
    '##### unter dieser Zeile dürfen die Properties angelegt werdern #####

    ' Einlesen/Schreiben von OpCodes
    Public timestamp As Long

    ''' <summary>
    ''' Raw short name; the parsing constructor keeps all 18 decoded bytes, so trailing NUL
    ''' characters stay in it until the Shortname getter trims them.
    ''' </summary>
    Private valshortname As String
    ''' <summary>
    ''' Long-name text before the "#$" marker of the 64-byte name field; together with the location
    ''' it shares a budget of 61 characters that both setters enforce.
    ''' </summary>
    Private vallongname As String
    ''' <summary>
    ''' Text after the "#$" marker, or the Str_unbestimmt resource string when the name field holds
    ''' no marker.
    ''' </summary>
    Private valStandort As String
    ''' <summary>
    ''' First eight bytes of the received data as ASCII; only the parsing constructor sets it.
    ''' </summary>
    Private valID As String

    ''' <summary>
    ''' Set to &amp;H2100 by the default constructor and to the 16-bit value at offset 8 by the
    ''' parsing constructor.
    ''' </summary>
    Private valOpCode As UInt16

    ''' <summary>
    ''' Node address from bytes 10 to 13; the IP property formats it, and MakeXML and MakeCSV write
    ''' its dotted text.
    ''' </summary>
    Public BoxAddr As System.Net.IPAddress

    ''' <summary>
    ''' Read from bytes 14 and 15 in machine byte order; the Port property shows it in hex.
    ''' </summary>
    Private valport As UInt16

    ' Akt. Softwareversion
    Private valVersionInfoH, valVersionInfo As Byte
    ''' <summary>
    ''' Public because Send reads it from the node's ArtReply and copies it into byte 12 of the
    ''' outgoing datagram.
    ''' </summary>
    Public valNetSwitch As Byte
    ''' <summary>
    ''' Byte 19 of the reply; GetXML also writes the "Test" element into it.
    ''' </summary>
    Private valSubSwitch As Byte

    ''' <summary>
    ''' High and low OEM bytes kept as separate values; OEM_Value joins them for display, while
    ''' val_OEM keeps the combined code as an OEM enum.
    ''' </summary>
    Public valOemH, valOem As UInt16

    ''' <summary>
    ''' valUbeaVersion is byte 22; valStatus is byte 23 and feeds every Status1_* property through
    ''' bit masks.
    ''' </summary>
    Private valUbeaVersion, valStatus As Byte
    Private valStatus_Authority, valStatus_Indicatorstate, valStatus_Bootmode, valStatus_RDM, valStatus_UBEA As Byte
    ''' <summary>
    ''' Four input and four output port objects, filled from the data only when the reply does not
    ''' report exactly one port; the Ports_In_* and Ports_Out_* properties index them directly.
    ''' </summary>
    Private valPorts_In(), valPorts_Out() As ArtPortProperty
    ''' <summary>
    ''' Sixteen slots indexed by bind index minus one. The parsing constructor and AddPort fill them
    ''' for single-port replies, and GetProperties lists each slot that is not Nothing, but only
    ''' when NumPorts is not above 1.
    ''' </summary>
    Private valPorts(15) As Art4PortProperty

    ''' <summary>
    ''' Counts of port-type bytes with the input bit (64) or the output bit (128) set, computed by
    ''' All_Ins and All_Outs; GetProperties shows that many input or output descriptors.
    ''' </summary>
    Private valins, valouts As Int16

    ''' <summary>
    ''' 16-bit value from bytes 24 and 25; ESTAcode shows it in hex.
    ''' </summary>
    Private valEstaMan As UInt16

    ' Node-Bericht
    Private strNodeReport As String
    ''' <summary>
    ''' First character of the 64-byte report field, kept apart from the report text.
    ''' </summary>
    Public strStartZeichen As String
    ''' <summary>
    ''' Numeric code decoded from report characters 1 to 4 as two hex pairs; NodeReport hands it to
    ''' ArtReport to build the leading status text.
    ''' </summary>
    Private valxxxx As Integer

    ' Ports
    Private valNumPortsH, valNumPorts As Byte
    ''' <summary>
    ''' Four port-type bytes from offsets 174 to 177. Bits &amp;H40 and &amp;H80 are counted as
    ''' input and output, and the single-port code tests PortTypes(0) And &amp;HC0 to decide whether
    ''' a port exists.
    ''' </summary>
    Public PortTypes() As Byte

    ''' <summary>
    ''' Four-byte arrays copied from offsets 178, 182, 186 and 190 of the reply; both constructors
    ''' size them to four elements.
    ''' </summary>
    Public GoodInput(), GoodOutput(), Swin(), Swout() As Byte

    ' Einstellung der Switches
    Private SwVideo, SwMacro, SwRemote As Byte
    ' Geräteversion
    Private valRevision As String

    ' Style/Gerätekklasse
    Private valStyle As Byte

    ' MAC
    Public valMAC As Byte()

    ''' <summary>
    ''' Bind address from bytes 207 to 210; BindIP formats it with three-digit octets.
    ''' </summary>
    Public valBindIP As System.Net.IPAddress
    ''' <summary>
    ''' Byte 211 of the reply; minus one, it selects the valPorts slot for a single-port reply.
    ''' </summary>
    Private valBindindex As Byte

    ''' <summary>
    ''' Byte 212; bits 0 to 3 feed the four Status2_* properties.
    ''' </summary>
    Private valStatus2 As Byte

    ''' <summary>
    ''' Set from outside through LocalIP. Send compares it with each local interface address and
    ''' sends nothing when it is Nothing.
    ''' </summary>
    Private valLocalIP As System.Net.IPAddress
    ''' <summary>
    ''' OEM code as an enum, returned by the OEM property.
    ''' </summary>
    Private val_OEM As OEM
    ''' <summary>
    ''' Appended unchanged to the FirmwareVersion text.
    ''' </summary>
    Public build As String = String.Empty
    '############################################################################

    '##### Konstruktoren #####
    ' ArtReply mit Daten fuellen
    Sub New(ByVal oem As Integer, ByVal rev As String)

        ' Default values for a record not built from received data. The version pair 1 and 14
        ' makes FirmwareVersion read "1.14" followed by build.
        valOpCode = &H2100
        BoxAddr = New System.Net.IPAddress(0)
        valport = 6454
        valVersionInfoH = 1
        valVersionInfo = 14
        valNetSwitch = 0
        valSubSwitch = 0
        ' VBHLP32 splits the OEM integer; each extracted byte goes into its own field.
        valOemH = CUShort(VBHLP32.vbHiByte(oem))
        valOem = CUShort(VBHLP32.vbLoByte(oem))
        valUbeaVersion = 0
        valStatus = 0
        valEstaMan = &H4C53
        valshortname = ""
        vallongname = ""

        ' The split runs on the empty string just assigned, so it yields a single empty element
        ' and the location falls back to the Str_unbestimmt resource text.
        Dim longname As String() = vallongname.Split(New String() {"#$"}, StringSplitOptions.None)

        vallongname = longname(0).Trim()

        If longname.Length > 1 Then
            valStandort = longname(1)
        Else
            valStandort = My.Resources.Strings.Str_unbestimmt
        End If

        strNodeReport = ""
        valNumPortsH = 0
        valNumPorts = 0

        ' PortTypes holds four zero bytes, so this object reports neither inputs nor outputs; if
        ' it is passed to AddPort, the slot is cleared.
        ReDim PortTypes(3)

        ' Default port objects are built from index and direction alone, without reply data.
        ReDim valPorts_In(3)
        valPorts_In(0) = New ArtPortProperty(0, True)
        valPorts_In(1) = New ArtPortProperty(1, True)
        valPorts_In(2) = New ArtPortProperty(2, True)
        valPorts_In(3) = New ArtPortProperty(3, True)

        ReDim valPorts_Out(3)
        valPorts_Out(0) = New ArtPortProperty(0, False)
        valPorts_Out(1) = New ArtPortProperty(1, False)
        valPorts_Out(2) = New ArtPortProperty(2, False)
        valPorts_Out(3) = New ArtPortProperty(3, False)

        valins = 0
        valouts = 0

        ReDim GoodInput(3)
        ReDim GoodOutput(3)
        ReDim Swin(3)
        ReDim Swout(3)

        For i As Int16 = 0 To 3
            GoodInput(i) = 0
            GoodOutput(i) = 0
            Swin(i) = 0
            Swout(i) = 0
        Next

        SwVideo = 0
        SwMacro = 0
        SwRemote = 0

        valRevision = rev

        valStyle = 0

        ' A fixed six-byte MAC, so the MAC property, which needs exactly six bytes, can format it.
        ReDim valMAC(5)
        valMAC(0) = &H0
        valMAC(1) = &H50
        valMAC(2) = &HC2
        valMAC(3) = &H90
        valMAC(4) = &HC0
        valMAC(5) = &H0

        valBindIP = New System.Net.IPAddress(0)
        valBindindex = 0

        valStatus2 = 0

        ' val_OEM takes the whole integer, while valOemH and valOem hold only the bytes that
        ' VBHLP32 extracted.
        val_OEM = CType(oem, OEM)
    End Sub

    '##### Konstruktoren #####
    ' ArtReply aus Bytestream lesen, max. Markerlaenge ist 1500 Byte
    Sub New(ByVal data As Byte())

        ' Me.data keeps the caller's array. The parameter is then pointed at a zero-filled
        ' 1501-byte copy, so every read below uses the padded copy, and offsets past the received
        ' length read zero instead of throwing.
        Me.data = data

        Dim enc As Text.Encoding = System.Text.Encoding.ASCII

        ' Für Java/Kotlin/Vb.Net-Version
        Dim arrTempUdp As Byte() = New Byte(1500) {}
        ' The received array may hold at most 1501 bytes; a longer one makes Array.Copy throw
        ' before any field is set.
        Array.Copy(data, arrTempUdp, data.Length)
        ' From here on, data is the padded copy. The timestamp below comes from offset 1487, so a
        ' shorter reply leaves Mainform.MakeInt32 reading padding zeros there.
        data = arrTempUdp
        '################

        ' 12.12.18
        Me.timestamp = Mainform.MakeInt32(data, 1487)
        ' Ende

        Me.valID = enc.GetString(data, 0, 8)

        ' The opcode comes from bytes 8 and 9 through BitConverter, which uses the machine's byte
        ' order.
        Me.valOpCode = BitConverter.ToInt16(data, 8)

        Dim bipt As Byte() = New Byte(3) {}
        ' Bytes 10 to 13 become the address in array order, so bytes 10, 0, 0, 5 give 10.0.0.5.
        Array.Copy(data, 10, bipt, 0, 4)
        Me.BoxAddr = New System.Net.IPAddress(bipt)

        ' 17.05.13
        Dim pt As Byte() = New Byte(2) {}
        ' Only bytes 14 and 15 go into the three-byte buffer. On a little-endian machine ToInt16
        ' reads pt(0) as the low byte, so 14 = &H36 and 15 = &H19 give &H1936.
        pt(0) = data(14)
        pt(1) = data(15)
        Me.valport = BitConverter.ToInt16(pt, 0) '*

        Me.valVersionInfoH = data(16)
        Me.valVersionInfo = data(17)
        Me.valNetSwitch = data(18)
        Me.valSubSwitch = data(19)
        ' 17.04.13
        Me.valOemH = data(20)
        Me.valOem = data(21)

        Me.valUbeaVersion = data(22)

        ' Status1
        ' Bit 00 UBEA present, 00 not present, 01 present
        ' 01 Rom boot, 00 normal
        ' 10 not use, 00
        ' 11 not config, 00 configured
        ' 4-5 Indicator state
        ' 00 unknown, 01 127 low, 10 mute, 11 normal
        ' 6-7 programming authority
        ' 00 unknown, 01 front panel, 10 network, 11 network back to par
        Me.valStatus = data(23)

        ' The ESTA code is bytes 24 and 25, in machine byte order.
        Me.valEstaMan = BitConverter.ToInt16(data, 24)

        ' The short name is the 18 bytes 26 to 43; zero bytes stay in the string as NUL
        ' characters.
        Me.valshortname = enc.GetString(data, 26, 18)

        '############ longname/location einlesen #####################
        Dim longname As String() = enc.GetString(data, 44, 64).Split(New String() {"#$"}, StringSplitOptions.None)

        ' Text before the first "#$" is the long name, trimmed of whitespace; the second part is
        ' the location. Example: "Dimmer 3   #$Hall B" followed by zeros gives "Dimmer 3", and
        ' "Hall B" plus NULs that the Standort getter trims. Any third part is dropped.
        Me.vallongname = longname(0).Trim()

        If longname.Length > 1 Then
            Me.valStandort = longname(1)
        Else
            Me.valStandort = My.Resources.Strings.Str_unbestimmt
        End If

        ' The 65-element buffer receives the 64 report bytes 108 to 171, so index 64 is always
        ' zero and ends the text loop below.
        Dim btnreport As Byte() = New Byte(64) {}

        Array.Copy(data, 108, btnreport, 0, 64)

        Me.strNodeReport = ""

        '07.08.12

        Dim startret As Short = 0

        ' Test
        For i As Short = 0 To 64
            ' Keeps the position of the last &H5D byte; the text starts two bytes after it.
            ' Example: the last &H5D at index 6 gives startret 8. Without such a byte, startret
            ' stays 0 and the whole field is read as text.
            If btnreport(i) = &H5D Then
                startret = i + 2
            End If
        Next
        ' EndeTest

        Me.strStartZeichen = Chr(btnreport(0)).ToString()

        ' Collects characters up to the first zero byte. Index 64 is always zero, so the loop
        ' cannot run past the buffer, and a startret above 64 gives an empty text.
        For i = startret To 64
            If btnreport(i) <> 00 Then
                Me.strNodeReport += Chr(btnreport(i))
            Else
                Exit For
            End If
        Next
        ' Report-Code einlesen
        Dim rt As Byte() = New Byte(3) {}
        ' Report characters 1 to 4 form the code; character 0 is already kept in strStartZeichen.
        Array.Copy(btnreport, 1, rt, 0, 4)

        ' Each pair of characters is read as one hex byte: "0", "1", "2", "A" give &H01 * 256 +
        ' &H2A = 298.
        Me.valxxxx = Val("&H" + Chr(rt(0)) + Chr(rt(1))) * 256 + Val("&H" + Chr(rt(2)) + Chr(rt(3)))

        ' The port count is split into a high byte (172) and a low byte (173); NumPorts shows them
        ' as hex digits.
        Me.valNumPortsH = data(172)
        Me.valNumPorts = data(173)

        ReDim PortTypes(3)

        ' Port types 174 to 177, one byte per port.
        Array.Copy(data, 174, PortTypes, 0, 4)

        ReDim valPorts_In(3), valPorts_Out(3)

        ' A reply that does not report exactly one port fills the four input and four output
        ' objects from the data. A single-port reply instead fills one of the sixteen valPorts
        ' slots, chosen by the bind index at byte 211, and leaves the eight objects Nothing.
        If valNumPorts <> 1 Then

            valPorts_In(0) = New ArtPortProperty(0, True, data)
            valPorts_In(1) = New ArtPortProperty(1, True, data)
            valPorts_In(2) = New ArtPortProperty(2, True, data)
            valPorts_In(3) = New ArtPortProperty(3, True, data)

            valPorts_Out(0) = New ArtPortProperty(0, False, data)
            valPorts_Out(1) = New ArtPortProperty(1, False, data)
            valPorts_Out(2) = New ArtPortProperty(2, False, data)
            valPorts_Out(3) = New ArtPortProperty(3, False, data)
        Else
            ' Bind index 1 maps to slot 0; a bind index of 0 or above 16 is ignored and leaves
            ' valPorts untouched. Example: byte 211 = 3 gives slot 2.
            Dim portIndex As Integer = CInt(data(211)) - 1
            If portIndex >= 0 AndAlso portIndex < valPorts.Length Then
                ' When neither the input bit nor the output bit of the first port type is set, the
                ' slot is cleared, so GetProperties shows no port for it.
                If (PortTypes(0) And &HC0) = 0 Then
                    valPorts(portIndex) = Nothing
                Else
                    valPorts(portIndex) = New Art4PortProperty(data)
                End If
            End If
        End If

        ' Für Art3-Nodes, Farbe je nach Ausgangsart festlegen
        valins = All_Ins(data)
        ' Both counts come from the same type bytes 174 to 177, so a type byte of &HC0 counts once
        ' as an input and once as an output.
        valouts = All_Outs(data)

        ' ab 07.07.12

        ' Anzahl Ausgänge mit Art-Net

        ReDim GoodInput(3)

        ' GoodInput, GoodOutput, Swin and Swout each take four bytes, from offsets 178, 182, 186
        ' and 190 in that order.
        Array.Copy(data, 178, GoodInput, 0, 4)

        ReDim GoodOutput(3)

        Array.Copy(data, 182, GoodOutput, 0, 4)

        ReDim Swin(3)

        Array.Copy(data, 186, Swin, 0, 4)

        ReDim Swout(3)

        Array.Copy(data, 190, Swout, 0, 4)

        ' Video/Macro/Remote-Status

        Me.SwVideo = data(194)
        ' Bytes 194 to 196 hold the video, macro and remote settings, in that order.
        Me.SwMacro = data(195)
        Me.SwRemote = data(196)

        ' Revision (firmware revision, unsinghed 16bit)
        Dim revmain As Byte = data(197)
        ' The revision text is three characters from bytes 197 to 199.
        Dim [on] As Byte = data(198)
        Dim off As Byte = data(199)

        ' Zero bytes become spaces so Chr adds no NUL characters, and the Trim below removes them.
        ' Three zero bytes give an empty revision, which hides Descriptor_Revision in
        ' GetProperties.
        If revmain = 0 Then
            revmain = 32
        End If

        If [on] = 0 Then
            [on] = 32
        End If

        If off = 0 Then
            off = 32
        End If

        Me.valRevision = Chr(revmain) + Chr([on]) + Chr(off)

        Me.valRevision = Me.valRevision.Trim()

        ' Style/Gerätekklasse
        Me.valStyle = data(200)

        ' MAC

        ReDim valMAC(5)

        ' MAC from bytes 201 to 206.
        Array.Copy(data, 201, valMAC, 0, 6)

        ' Bindip

        Dim BindIPByte As Byte() = New Byte(3) {}
        ' Bind address from bytes 207 to 210.
        Array.Copy(data, 207, BindIPByte, 0, 4)
        Me.valBindIP = New System.Net.IPAddress(BindIPByte)


        ' Byte 211 is read a second time here; the single-port branch above already used it to
        ' pick the slot.
        Me.valBindindex = data(211)

        ' Status2 is byte 212. Its bit 3 also decides whether GetProperties shows NetSwitch.
        Me.valStatus2 = data(212)

        ' The OEM enum is built from bytes 20 and 21 through Mainform.MakeInt16.
        val_OEM = CType(Mainform.MakeInt16(data, 20), OEM)

    End Sub

#Region "Named-Args"

    ''' <summary>
    ''' Field layout for a poll request: eight ID bytes, a 16-bit opcode, two version bytes and two
    ''' single-byte fields.
    ''' </summary>
    Structure S_ArtPoll

        Dim ID As Byte()
        Dim OpCode As UInt16
        Dim VersionH As Byte
        Dim Version As Byte
        Dim TalkToMe As Byte
        Dim Pad As Byte

    End Structure

#End Region

    '*****************************************************************************
    '### Funktionen: Lese/Schreibe ArtNet-Ipconfig DALDAREL-XML-Datei
    '*****************************************************************************
    ' Lesen, Sub statt Function

    '### Funktion: xml-Datei lesen
    Public Structure Returnstructure
        ''' <summary>
        ''' Result of GetXML. oem receives the OEM attribute. type becomes "Art" once an element
        ''' named ArtReply... is found. xml_ok is True only when the root element was found and
        ''' paramAssign reported no error. datei is the chosen path, set even when parsing then
        ''' fails.
        ''' </summary>
        Public oem As Integer
        Public type As String
        Public xml_ok As Boolean
        Public datei As String
    End Structure

    ' XML-Datei schreiben
    Public Sub MakeXML(ByVal strxmlfile As String, ByVal snap As Boolean)

        ' Writes the displayed values as one element per field under GaltaLio/ArtReply_<name>.
        ' With snap set, the output goes to ~tmp in the start-up folder, and strxmlfile only
        ' supplies the element name.
        Dim datei As String = Nothing
        Dim geraet As String = Nothing
        Dim opt As StringSplitOptions = StringSplitOptions.None
        Dim trenner As String() = New String() {"\", ".", IO.Path.DirectorySeparatorChar}
        Dim teile As String() = strxmlfile.Split(trenner, opt)

        ' The element name is the first piece of the path split at "\", "." and the directory
        ' separator. Example: "node1.xml" gives "node1", while "C:\data\node1.xml" gives "C:",
        ' which ends with ":" and becomes "manually_created".
        geraet = teile(0)

        If geraet.EndsWith(":") Then
            geraet = "manually_created"
        End If

        ' Outside snap mode, the target file is deleted before writing. In snap mode, the fixed
        ' ~tmp path is written instead and strxmlfile is left alone.
        If Not snap Then
            If IO.File.Exists(strxmlfile) Then
                IO.File.Delete(strxmlfile)
            End If
            datei = strxmlfile
        Else
            datei = Application.StartupPath + "\~tmp"
        End If

        ' TW wraps the StreamWriter and is closed before the path goes to Beautify, so all output
        ' reaches the file first.
        Dim sw As New IO.StreamWriter(datei)
        Dim TW As New Xml.XmlTextWriter(sw)

        TW.WriteStartDocument()
        TW.WriteStartElement("GaltaLio")
        ' The root element carries Mainform.BUILD as its Version, and each field becomes one child
        ' of the ArtReply_<name> element.
        TW.WriteAttributeString("Version", Mainform.BUILD)
        TW.WriteStartElement("ArtReply_" + geraet)

        ' Write_XML_Entry writes one attribute named "string" with the display text; the MAC entry
        ' also gets its six raw bytes.
        Write_XML_Entry(TW, "BindIndex", "string", BindIndex)
        Write_XML_Entry(TW, "BindIP", "string", BindIP)
        ' Write_XML_Entry2Line writes the display text and the raw number side by side; for
        ' example, a port of 6454 is written as string "0x1936" and value 6454.
        Write_XML_Entry2Line(TW, "ESTAcode", "string", ESTAcode, "value", valEstaMan)
        Write_XML_Entry(TW, "FirmwareVersion", "string", FirmwareVersion)
        Write_XML_Entry(TW, "IP", "string", BoxAddr.ToString())
        Write_XML_Entry(TW, "Longname", "string", Longname)
        Write_XML_Entry(TW, "MAC", "string", MAC)
        Write_XML_Entry(TW, "NodeReport", "string", NodeReport)
        Write_XML_Entry2Line(TW, "NumPorts", "string", NumPorts, "value", valNumPorts)
        Write_XML_Entry(TW, "OEM", "string", Me.OEM)
        Write_XML_Entry2Line(TW, "Port", "string", Port, "value", valport)
        Write_XML_Entry(TW, "Shortname", "string", Shortname)
        Write_XML_Entry(TW, "Standort", "string", Standort)
        Write_XML_Entry2Line(TW, "SubSwitch", "string", SubSwitch, "value", valSubSwitch)
        Write_XML_Entry2Line(TW, "Status1_Authority", "string", Status1_Authority, "value", valStatus_Authority)
        Write_XML_Entry2Line(TW, "Status1_Indicatorstate", "string", Status1_Indicatorstate, "value", valStatus_Indicatorstate)
        Write_XML_Entry2Line(TW, "Status1_Bootmode", "string", Status1_Bootmode, "value", valStatus_Bootmode)
        Write_XML_Entry2Line(TW, "Status1_RDM", "string", Status1_RDM, "value", valStatus_RDM)
        Write_XML_Entry2Line(TW, "Status1_UBEA", "string", Status1_UBEA, "value", valStatus_UBEA)
        ' Each Status2 flag is masked and shifted down to 0 or 1: valStatus2 = &H0B gives 1, 1, 0,
        ' 1 for bits 0 to 3, in the order the four lines appear.
        Write_XML_Entry2Line(TW, "Status2_BrowserConfig", "string", Status2_BrowserConfig, "value", valStatus2 And 1)
        Write_XML_Entry2Line(TW, "Status2_DHCP_configured", "string", Status2_DHCP_configured, "value", (valStatus2 And 2) >> 1)
        Write_XML_Entry2Line(TW, "Status2_DHCP_capable", "string", Status2_DHCP_capable, "value", (valStatus2 And 4) >> 2)
        Write_XML_Entry2Line(TW, "Status2_ArtNet3_supported", "string", Status2_ArtNet3_supported, "value", (valStatus2 And 8) >> 3)
        Write_XML_Entry2Line(TW, "Type_of_Device", "string", Type_of_Device, "value", valStyle)

        ' The two WriteEndElement calls close the ArtReply_<name> element and then the root.
        TW.WriteEndElement()
        TW.WriteEndElement()
        TW.WriteEndDocument()
        TW.Close()

        CCoreHelper.Beautify(datei)

    End Sub

    ' CSV-Datei schreiben
    Public Sub MakeCSV(ByVal SWParam As String)

        ' Deleting first matters because Write_CSV_Entry appends; without it, a second export
        ' would land behind the first in the same file.
        If IO.File.Exists(SWParam) Then
            IO.File.Delete(SWParam)
        End If

        ' Each call opens, appends to and closes the file once, writing a line break before the
        ' entry. The file therefore starts with an empty line and then holds one "name;value" line
        ' per field.
        Write_CSV_Entry(SWParam, "BindIndex", BindIndex)
        Write_CSV_Entry(SWParam, "BindIP", BindIP)
        Write_CSV_Entry(SWParam, "ESTAcode", ESTAcode)
        Write_CSV_Entry(SWParam, "FirmwareVersion", FirmwareVersion)
        Write_CSV_Entry(SWParam, "IP", BoxAddr.ToString())
        Write_CSV_Entry(SWParam, "Longname", Longname)
        Write_CSV_Entry(SWParam, "MAC", MAC)
        Write_CSV_Entry(SWParam, "NodeReport", NodeReport)
        Write_CSV_Entry(SWParam, "NumPorts", NumPorts)
        Write_CSV_Entry(SWParam, "OEM", Me.OEM.ToString())
        Write_CSV_Entry(SWParam, "Port", Port.ToString())
        Write_CSV_Entry(SWParam, "Shortname", Shortname)
        Write_CSV_Entry(SWParam, "Standort", Standort)
        Write_CSV_Entry(SWParam, "SubSwitch", SubSwitch)
        Write_CSV_Entry(SWParam, "Status1_Authority", Status1_Authority)
        Write_CSV_Entry(SWParam, "Status1_Indicatorstate", Status1_Indicatorstate)
        Write_CSV_Entry(SWParam, "Status1_Bootmode", Status1_Bootmode)
        Write_CSV_Entry(SWParam, "Status1_RDM", Status1_RDM)
        Write_CSV_Entry(SWParam, "Status1_UBEA", Status1_UBEA)
        Write_CSV_Entry(SWParam, "Status2_BrowserConfig", Status2_BrowserConfig)
        Write_CSV_Entry(SWParam, "Status2_DHCP_configured", Status2_DHCP_configured)
        Write_CSV_Entry(SWParam, "Status2_DHCP_capable", Status2_DHCP_capable)
        Write_CSV_Entry(SWParam, "Status2_ArtNet3_supported", Status2_ArtNet3_supported)
        Write_CSV_Entry(SWParam, "Type_of_Device", Type_of_Device)

    End Sub

    ' XML-Datei lesen
    Public Function GetXML() As Returnstructure

        Dim dateiname As String = Nothing
        Dim ret As Returnstructure

        ' These defaults are returned as they stand when the dialog is cancelled: no path and
        ' xml_ok False.
        ret.oem = 0
        ret.type = ""
        ret.xml_ok = False
        ret.datei = ""

        Dim ofd As New OpenFileDialog()
        ofd.InitialDirectory = Mainform.akt_ofd_pfad
        ofd.Title = My.Resources.Strings.Name_OpenFileDialog
        ofd.Filter = "XML Files (*.xml)|*.xml"
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = True

        ' The centering timer starts before ShowDialog blocks, so it can tick while the modal
        ' dialog is open.
        Mainform.ofd_centering.Interval = 100
        Mainform.ofd_centering.Enabled = True

        Dim reader As Xml.XmlTextReader

        If ofd.ShowDialog() = DialogResult.OK Then
            ' Remembers the folder for the next dialog by removing characters from the end until
            ' the path ends with the separator; for example, "C:\cfg\node.xml" becomes "C:\cfg\".
            Mainform.akt_ofd_pfad = ofd.FileName
            Do
                Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove(Mainform.akt_ofd_pfad.Length - 1, 1)
            Loop Until Mainform.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)

            ' The file is opened only to read its full path from the stream and is closed at once;
            ' the reader below opens it again by name.
            Dim fs As IO.FileStream = CType(ofd.OpenFile(), IO.FileStream)
            dateiname = fs.Name.ToString()
            fs.Close()
            ret.datei = dateiname
        Else
            Return ret
        End If

        reader = New Xml.XmlTextReader(dateiname)
        ' Without a resolver, external references such as a DTD are not fetched.
        reader.XmlResolver = Nothing

        Try
            ' First pass: advance to the root element and stop there. If the root never appears,
            ' this loop consumes the whole document and the later passes read nothing.
            While reader.Read()
                Select Case reader.NodeType
                    Case Xml.XmlNodeType.Element
                        Select Case reader.Name
                            Case "GaltaLio"
                                ret.xml_ok = True
                                Exit While
                        End Select
                End Select
            End While

            ' Second pass: continue from the root to the first element whose name starts with
            ' "ArtReply", which marks the file type.
            While reader.Read()
                Select Case reader.NodeType
                    Case Xml.XmlNodeType.Element
                        If reader.Name.ToString().StartsWith("ArtReply") Then
                            ret.type = "Art"
                            Exit While
                        End If
                End Select
            End While

            ' Third pass over the remaining elements. For each listed name, the first attribute's
            ' value goes to paramAssign together with the matching target, and any error text it
            ' returns accumulates in Mainform.errStr.
            If ret.xml_ok Then
                Mainform.errStr = String.Empty

                While reader.Read()
                    Select Case reader.NodeType
                        Case Xml.XmlNodeType.Element
                            Select Case reader.Name
                                Case "Shortname"
                                    ' GetAttribute(0) takes whichever attribute comes first, which
                                    ' is the "string" attribute in files written by MakeXML. An
                                    ' element without attributes throws
                                    ' ArgumentOutOfRangeException, handled below.
                                    Mainform.errStr = CCoreHelper.paramAssign(Mainform.errStr, "ArtReply/GetXML, Shortname", Shortname, reader.GetAttribute(0).ToString())
                                Case "Standort"
                                    Mainform.errStr = CCoreHelper.paramAssign(Mainform.errStr, "ArtReply/GetXML, Standort", Standort, reader.GetAttribute(0).ToString())
                                Case "Longname"
                                    Mainform.errStr = CCoreHelper.paramAssign(Mainform.errStr, "ArtReply/GetXML, Longname", Longname, reader.GetAttribute(0).ToString())
                                Case "OEM"
                                    ' The OEM value goes into the result structure, not into this
                                    ' object.
                                    Mainform.errStr = CCoreHelper.paramAssign(Mainform.errStr, "ArtReply/GetXML, OEM", ret.oem, reader.GetAttribute(0).ToString())
                                Case "Test"
                                    ' The "Test" element targets valSubSwitch.
                                    Mainform.errStr = CCoreHelper.paramAssign(Mainform.errStr, "ArtReply/GetXML, Test", valSubSwitch, reader.GetAttribute(0).ToString())
                            End Select
                    End Select
                End While

                ' Any reported assignment error marks the whole file as invalid.
                If Mainform.errStr.Length > 0 Then
                    ret.xml_ok = False
                End If
            End If

        Catch ex As NullReferenceException

            ' Each handler shows a message for 2000 ms, logs the exception with its own code and
            ' returns xml_ok False; the Finally block still closes the reader.
            CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
            CCoreHelper.DebugPrint("NullReferenceException 0x3015C: " & ex.ToString())
            ret.xml_ok = False
            Return ret

        Catch ex As IndexOutOfRangeException

            CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
            CCoreHelper.DebugPrint("IndexOutOfRangeException 0x301E0: " & ex.ToString())
            ret.xml_ok = False
            Return ret

        Catch ex As ArgumentOutOfRangeException

            ' This is the exception GetAttribute(0) throws for an element without attributes, so
            ' the message names the missing attribute.
            CCoreHelper.Info(My.Resources.Strings.Str_Angefordertes_XML_Attribute_nicht_vorhanden & ". " & My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
            CCoreHelper.DebugPrint("ArgumentOutOfRangeException 0x301E1: " & ex.ToString())
            ret.xml_ok = False
            Return ret

        Catch ex As Exception

            CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
            CCoreHelper.DebugPrint("Exception 0x3015D: " & ex.ToString())
            ret.xml_ok = False
            Return ret

        Finally
            ' Runs on every exit, including the early returns in the handlers.
            reader.Close()
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Writes one element. Select Case True takes the first branch whose StartsWith test holds, so
    ''' a name beginning with "MAC" also gets the six raw byte attributes. The DMX branches read
    ''' Priority, Mergemode, Subnet, TimeOut and Universe from wert through late binding, so wert
    ''' must be an object that has those members.
    ''' </summary>
    Private Sub Write_XML_Entry(ByVal TW As Xml.XmlTextWriter, ByVal ElementString As String, ByVal attribtype As String, ByVal wert As Object)

        Dim test As Boolean = True

        Select Case test

            Case ElementString.StartsWith("DMX_Input")

                TW.WriteStartElement(ElementString)
                TW.WriteAttributeString("Priority", wert.Priority)
                TW.WriteAttributeString("Subnet", wert.Subnet) '(ByVal name As String, ByVal value As String)
                TW.WriteAttributeString("TimeOut", wert.TimeOut)
                TW.WriteAttributeString("Universe", wert.Universe)
                TW.WriteEndElement()

            Case ElementString.StartsWith("DMX_Output")

                TW.WriteStartElement(ElementString)
                TW.WriteAttributeString("Mergemode", wert.Mergemode)
                TW.WriteAttributeString("Subnet", wert.Subnet) '(ByVal name As String, ByVal value As String)
                TW.WriteAttributeString("TimeOut", wert.TimeOut)
                TW.WriteAttributeString("Universe", wert.Universe)
                TW.WriteEndElement()

            Case ElementString.StartsWith("MAC")

                TW.WriteStartElement(ElementString)
                TW.WriteAttributeString("string", wert)
                ' MAC0 to MAC5 hold the raw bytes as decimal text, from the implicit
                ' Byte-to-String conversion; &HC2 becomes "194".
                TW.WriteAttributeString("MAC0", Me.valMAC(0))
                TW.WriteAttributeString("MAC1", Me.valMAC(1))
                TW.WriteAttributeString("MAC2", Me.valMAC(2))
                TW.WriteAttributeString("MAC3", Me.valMAC(3))
                TW.WriteAttributeString("MAC4", Me.valMAC(4))
                TW.WriteAttributeString("MAC5", Me.valMAC(5))

                TW.WriteEndElement()

            Case Else

                'anlage und füellen (schreiben einer "Adresse" in die Datei
                TW.WriteStartElement(ElementString)
                ' Default branch: one element with one attribute, whose name is given by
                ' attribtype.
                TW.WriteAttributeString(attribtype, wert) '(ByVal name As String, ByVal value As String)
                TW.WriteEndElement()

        End Select

    End Sub

    ''' <summary>
    ''' Writes one element with two attributes. MakeXML passes the display text and the raw value,
    ''' and both convert to strings implicitly.
    ''' </summary>
    Private Sub Write_XML_Entry2Line(ByVal TW As Xml.XmlTextWriter, ByVal ElementString As String, ByVal attribtype1 As String, ByVal wert1 As Object, ByVal attribtype2 As String, ByVal wert2 As Object)

        TW.WriteStartElement(ElementString)
        TW.WriteAttributeString(attribtype1, wert1) '(ByVal name As String, ByVal value As String)
        TW.WriteAttributeString(attribtype2, wert2) '(ByVal name As String, ByVal value As String)
        TW.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Opens csvdatei in Append mode, creating it when missing, then writes CR LF followed by
    ''' "name;value" as ASCII, so characters outside ASCII become "?". The Using block disposes the
    ''' stream even if a write throws.
    ''' </summary>
    Private Sub Write_CSV_Entry(ByVal csvdatei As String, ByVal name As String, ByVal wert As String)

        Using Stream As IO.FileStream = IO.File.Open(csvdatei, IO.FileMode.Append)
            Dim br2 As Byte() = New Byte() {&HD, &HA}
            Stream.Write(br2, 0, br2.Length)

            Dim utf8 As New System.Text.ASCIIEncoding()
            Dim encodedString As Byte() = utf8.GetBytes(name + ";" + wert)
            Stream.Write(encodedString, 0, encodedString.Length)

            ''* und wieder schließen

            Stream.Close()

            encodedString = Nothing
            utf8 = Nothing
            br2 = Nothing

        End Using

    End Sub

    Function prepare_to_parse(ByVal ip As String) As String
        '##### Anpassung für Repeat-Nodes ####

        If ip Is Nothing Then
            Return "0.0.0.0"
        End If

        If ip.StartsWith("XML") Then
            Return "0.0.0.0"
        End If

        Dim bt As String() = ip.Split("."c)

        For n As Int16 = 0 To bt.Length - 1

            ' Two passes strip at most two zeros, which undoes the three-digit padding of the IP
            ' and BindIP properties. A part emptied completely, such as "00", is restored to "0".
            If bt(n).StartsWith("0") Then
                bt(n) = bt(n).Substring(1)
            End If
            If bt(n).StartsWith("0") Then
                bt(n) = bt(n).Substring(1)
            End If
            If bt(n) = "" Then
                bt(n) = "0"
            End If

        Next

        Return bt(0) + "." + bt(1) + "." + bt(2) + "." + bt(3)

    End Function

#Region "private methods"

    ''' <summary>
    ''' Stores the port described by another reply in this object's slot for that reply's bind
    ''' index, so one object can hold the ports of several single-port replies. A bind index of 0 or
    ''' above 16 is ignored. A first port type with neither &amp;H40 nor &amp;H80 set clears the
    ''' slot instead, which is the same rule as the single-port branch of the parsing constructor.
    ''' </summary>
    Public Sub AddPort(art As ArtReply)
        Dim portIndex As Integer = CInt(art.valBindindex) - 1
        If portIndex < 0 OrElse portIndex >= valPorts.Length Then
            Return
        End If
        If (art.PortTypes(0) And &HC0) = 0 Then
            valPorts(portIndex) = Nothing
        Else
            valPorts(portIndex) = New Art4PortProperty(art)
        End If
    End Sub
#End Region

    ' Parameter in Nodes laden
    Function Send(ByVal node As System.Windows.Forms.TreeNode, ByVal dest As Object, ByVal report As Boolean, ByVal modus As Int16) As Boolean

        ' Outgoing buffer; only its first 107 bytes are sent, and any byte not set stays zero.
        Dim data As Byte() = New Byte(1500) {}

        Dim ret As Boolean
        Dim quelle As String

        ' Apart from the Standort test further down, which reads this object, every value sent
        ' comes from the ArtReply stored in the node's Tag.
        Dim artr As ArtReply = TryCast(node.Tag, ArtReply)

        ' Without an ArtReply in the Tag, nothing is sent and the flags are left as they are.
        If artr Is Nothing Then
            CCoreHelper.DebugPrint("Error 0x301A8: no Artdata")
            CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
            Return False
        End If

        ' 1 ArtNET-ID feststellen und zuweisen
        Array.Copy(New Byte() {65, 114, 116, &H2D, &H4E, 101, 116, 00}, 0, data, 0, 8)

        ' 2 ArtIP4-OpCode feststellen und zuweisen
        Array.Copy(New Byte() {00, &H60, 00, 14, artr.valNetSwitch, 00}, 0, data, 8, 6)

        ' 3 Shortname zuweisen
        ' Shortname in Bytes übertragen
        Dim shortname As Byte() = System.Text.Encoding.ASCII.GetBytes(artr.Shortname)
        ' The short name goes to offset 14 onward with no length check; the buffer's zeros follow
        ' it.
        Dim index As Int16 = 0

        'Shortname in data() umspeichern
        For index = 0 To shortname.Length - 1
            data(14 + index) = shortname(index)
        Next

        '4 Longname zuweisen
        ' Hier zuerst prüfen ob longname sich geändert hat
        ' ggf Data aus standort und zuvor eingelesenem longname auslesen
        ' Textstring mit maximal 64 Zeichen, zuerst Text dann Standort
        ' 63 Zeichen +"\u{0000}" = 64 Zeichen
        ' Längen versuchen darzustellen
        ' längen angeben #$

        ' Hier geht es um das setzen des Namens auf dem FSK

        Dim longname As Byte() = System.Text.Encoding.ASCII.GetBytes(artr.Longname)
        ' 64-byte image of the long-name field: the long name first. Unless the location test
        ' below matches, it is followed by spaces, then "#$" plus the location right-aligned to
        ' end at index 62, and a zero at 63.
        Dim longnamestrip As Byte() = New Byte(63) {}

        Dim standortbytes As Byte()

        ' Long-name bytes start at index 0; the Longname setter keeps the text at 61 characters or
        ' fewer, so it fits.
        For index = 0 To longname.Length - 1
            longnamestrip(index) = longname(index)
        Next

        ' When this object's Standort equals "unbestimmt" or "undetected", the long name is sent
        ' alone, followed by the zeros the array was created with.
        Select Case Standort

            Case "unbestimmt", "undetected"

            Case Else

                ' Otherwise, the gap after the long name is filled with spaces up to the end of
                ' the field.
                For index = longname.Length To longnamestrip.Length - 1
                    longnamestrip(index) = &H20
                Next
                standortbytes = System.Text.Encoding.ASCII.GetBytes("#$" + artr.Standort)
                ' Right-aligns "#$" plus the location so its last byte lands at index 62. Example:
                ' location "Hall" gives the six bytes "#$Hall" at indexes 57 to 62, taken from
                ' standortbytes(0) to (5). The setters keep long name plus location within 61
                ' characters, so the two parts do not overlap.
                For index = 63 - standortbytes.Length To 62
                    longnamestrip(index) = standortbytes(index + standortbytes.Length - 63)
                Next

                ' Byte 63 stays zero as the field terminator.
                longnamestrip(63) = &H0

        End Select

        ' Longname in data() umspeichern
        For index = 0 To 63
            ' The long-name field occupies offsets 32 to 95 of the datagram.
            data(32 + index) = longnamestrip(index)
        Next

        ' andere Nodereports löschen
        For index = 96 To 103
            ' Offsets 96 to 103 stay zero.
            data(index) = &H0
        Next

        ' Code des Urhebers
        data(104) = &H20
        ' Offsets 104 to 106 are the last three bytes sent, since the datagram is 107 bytes long.
        data(105) = &H0
        data(106) = &H0

        ' Command und Outputindex wollen wir nicht ändern und bleiben auf der Voreinstellung, außer bei Repeatnodes
        ' nur verändern wenn es sich um Repeatnodes handelt

        ' nur schreiben wenn sich im Feld was geändert hat

        If Not Mainform.shortnamedflag Then
            ' Unless the Shortname setter has set its flag, the first short-name byte is zeroed,
            ' so the field begins with a zero byte.
            data(14) = 0
        End If

        If Not Mainform.longnamedflag Then
            ' The same rule applies to the long-name field, whose flag both the Longname and
            ' Standort setters set.
            data(32) = 0
        End If

        ' Both flags are cleared before sending, whatever the outcome, so the next Send carries
        ' names only if they are edited again.
        Mainform.longnamedflag = False
        Mainform.shortnamedflag = False

        Try

            ' Lösung, wir bauen auf die DALDAREL-Reply auf, da die alle möglichen Paramter enthält.
            ' Dabei nutzen wir die Nodeadresse
            Dim empf As System.Net.IPEndPoint


            ' Set before sending and not reset in this method.
            Mainform.updatestop = True

            ' The destination text comes from a DALDARELReply's IP when one is passed. Otherwise
            ' it is the first space-separated word of the parent node's text, or of the node's own
            ' text when the node has no parent.
            If TypeOf dest Is DALDARELReply Then
                quelle = prepare_to_parse(CType(dest, DALDARELReply).IP)
            Else
                If node.Parent IsNot Nothing Then
                    quelle = prepare_to_parse(node.Parent.Text.Split(" "c)(0))
                Else
                    quelle = prepare_to_parse(node.Text.Split(" "c)(0))
                End If

            End If

            ' Hier erfolgt auch ein Funktionsaufruf zur Umformung der Adressierung
            ' Prüfen ob z.B. dest und eig. IP zusammenpassen.

            empf = Nothing

            Try
                ' prepare_to_parse runs a second time on text it already normalized, which leaves
                ' the text unchanged. A parse failure is only logged and leaves empf Nothing.
                empf = New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(quelle)), 6454)

            Catch ex As NullReferenceException

                CCoreHelper.DebugPrint("NullReferenceException 0x301A4: " & ex.ToString())

            Catch ex As Exception

                CCoreHelper.DebugPrint("Exception 0x301A5: " & ex.ToString())

            End Try

            ' Alle erlaubten Adressen durchgehen
            For i As Int16 = 0 To Mainform.alleaddr.Length - 1

                ' Each entry in Mainform.alleaddr is a candidate local interface, checked with its
                ' own address and subnet mask against the destination.
                Dim myip As System.Net.IPAddress = System.Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i).ipaddr))
                Dim mysubnet As System.Net.IPAddress = System.Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i).subnetaddr))
                Dim destip As System.Net.IPAddress = System.Net.IPAddress.Parse(prepare_to_parse(quelle))
                Dim destip_org As System.Net.IPAddress = artr.LocalIP

                ' A reply with no LocalIP ends the whole Try block here, so nothing is sent, no
                ' tooltip or sound follows, and ret keeps its default False.
                If destip_org Is Nothing Then
                    Exit Try
                End If

                ' When Mainform.wine is set, every local interface in the destination's subnet
                ' sends; otherwise the interface must also equal the reply's LocalIP.
                If Mainform.wine Then
                    ' wine

                    If Mainform.SameSubnet(myip, mysubnet, destip) Then

                        Using Sender As New System.Net.Sockets.UdpClient

                        ' ReuseAddress lets this socket bind to the local address and port 6454
                        ' even when another socket already uses that port.
                        Sender.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                        Dim ep As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i).ipaddr)), 6454)

                        ' Binding to the interface address fixes the datagram's source address and
                        ' port; the Using block closes the socket after each send.
                        Sender.Client.Bind(ep)
                        Sender.Send(data, 107, empf)
                        End Using
                    End If
                Else
                    If Mainform.SameSubnet(myip, mysubnet, destip) And destip_org.Equals(myip) Then

                        Using Sender As New System.Net.Sockets.UdpClient

                        Sender.Client.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReuseAddress, True)
                        Dim ep As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(i).ipaddr)), 6454)

                        Sender.Client.Bind(ep)

                        ' Sends the first 107 bytes of data to empf from this interface.
                        Sender.Send(data, 107, empf)
                        End Using
                    End If

                End If
            Next
            ' The tooltip goes to the tree's currently selected node, not necessarily to the node
            ' passed in.
            Mainform.TreeView1.SelectedNode.ToolTipText = "data requested"
            ' With modus 0, the method waits through a 1000 ms wait bar; any other value continues
            ' at once.
            If modus = 0 Then
                CCoreHelper.waitbar(1000)
            Else
            End If

            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Asterisk)
            Mainform.PropertyGrid1.Refresh()

            ' True once the loop finishes, also when no address matched and nothing was sent.
            ret = True

        Catch ex As NullReferenceException

            ' Exceptions on the send path are logged and make the result False.
            CCoreHelper.DebugPrint("NullReferenceException 0x301A6: " + ex.ToString)
            ret = False

        Catch ex As Exception

            CCoreHelper.DebugPrint("Exception 0x301A7: " + ex.ToString())

            ret = False

        End Try

        ' Optimieren nur fuer Deutsch/Englisch ok
        If report Then
            Try

                ' The first child of the selected node is read as an DALDARELReply. A missing child or
                ' another Tag type ends in the Catch below, which shows an error instead of the
                ' result.
                If CType(Mainform.TreeView1.SelectedNode.Nodes(0).Tag, DALDARELReply).ArtnetRemote_Control = anaus.off Then
                    ' A switched-off remote control takes precedence over the send result, so its
                    ' message appears even after a successful send.
                    CCoreHelper.Info(My.Resources.Strings.Str_Updatefehler_Remote_Steuerung_aus, 1500, Color.LightPink)
                ElseIf Not ret Then
                    CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Color.LightPink)
                Else
                    CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Color.LightGreen)
                End If

            Catch ex As Exception

                CCoreHelper.DebugPrint("Exception 0x301EB: " + ex.ToString())
                CCoreHelper.Info("Error 0x301EB, check debug file", 1500, Color.LightPink)

            End Try
        End If

        artr = Nothing
        quelle = Nothing

        Return ret

    End Function

    ''' <summary>
    ''' The getter drops NUL characters left from the fixed-width field. The setter caps the text,
    ''' sets Mainform.longnamedflag for Send, and shortens the location through the Standort setter
    ''' to the room left. Example: a 50-character name leaves 11, so "Main stage left" becomes "Main
    ''' stage "; a 61-character name leaves 0 and empties the location.
    ''' </summary>
    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public Property Longname As String
        Get
            Return vallongname.Trim(ChrW(0))
        End Get
        Set(ByVal Value As String)
            ' 61 is the combined budget: name, plus "#$", plus location must fit in 63 bytes, with
            ' byte 63 kept zero by Send.
            If Value.Length > 61 Then Value = Value.Substring(0, 61)
            vallongname = Value
            Mainform.longnamedflag = True

            ' Prüfen ob nur Longname geändert wurde, dann Grenze beachten diese ist 63 Zeichen, da kein Nullterminiert
            ' Also nur bis 62 Zeichen, dabei auch die Reportangaben abziehen.
            Dim resttextlaenge As Integer = 61 - vallongname.Length

            ' Assigning through the Standort property repeats the cut with the same formula and
            ' sets the flag again.
            If Standort.Length > resttextlaenge Then
                ' Text kürzen
                Standort = Standort.Substring(0, resttextlaenge)

            End If

        End Set
    End Property

    ''' <summary>
    ''' The setter measures the room against the long name without trailing NULs and cuts the
    ''' location to fit; a long name "Dimmer 3" (8 characters) leaves 53. Every assignment sets
    ''' Mainform.longnamedflag, because the location travels inside the long-name field.
    ''' </summary>
    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public Property Standort As String
        Get
            Return Me.valStandort.Trim(ChrW(0))
        End Get
        Set(ByVal Value As String)

            ' hier die Abfrage zur Begrenzung auf 63 Zeichen für Longname und Standort
            vallongname = vallongname.TrimEnd(ChrW(0))
            Dim resttextlaenge As Integer = 61 - vallongname.Length

            If Value.Length > resttextlaenge Then
                ' Text kürzen
                valStandort = Value.Substring(0, resttextlaenge)
            Else
                valStandort = Value
            End If

            ' Longnamedflag setzen
            Mainform.longnamedflag = True

        End Set
    End Property

    ''' <summary>
    ''' The setter stores the text unchanged and sets Mainform.shortnamedflag so Send transmits it;
    ''' the getter drops NUL characters from the 18-byte field.
    ''' </summary>
    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public Property Shortname As String
        Get
            Return Me.valshortname.Trim(ChrW(0))
        End Get
        Set(ByVal Value As String)
            Me.valshortname = Value
            Mainform.shortnamedflag = True
        End Set
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property IP As String
        Get
            Dim bt As Byte() = Me.BoxAddr.GetAddressBytes()
            Dim ipanzeige As String = ""

            For i As Int16 = 0 To 3
                ' Below 10 both tests add a zero, below 100 only the second one does.
                If bt(i) < 10 Then ipanzeige += "0"
                If bt(i) < 100 Then ipanzeige += "0"
                ipanzeige += bt(i).ToString
                If i <> 3 Then ipanzeige += "."
            Next
            Return ipanzeige
        End Get
    End Property

    ''' <summary>
    ''' Each byte becomes two hex digits followed by ":". Six bytes give 18 characters, and removing
    ''' index 17 drops the final colon, as in "00:1A:2B:3C:4D:5E". Exactly six bytes are needed,
    ''' which both constructors ensure.
    ''' </summary>
    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property MAC As String
        Get
            Dim text As String = Nothing

            For Each item As Byte In Me.valMAC
                text = text & item.ToString("X2") & ":"
            Next

            Return text.Remove(17, 1)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Ports"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Port As String
        Get
            ' Hex without padding: 6454 gives "0x1936".
            Return "0x" + Hex(Me.valport)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property FirmwareVersion As String
        Get
            ' A minor version below 10 gets a leading zero: 1 and 5 give "1.05", 1 and 14 give
            ' "1.14"; build is appended as it is.
            Dim page As String = ""
            If Me.valVersionInfo < 10 Then
                page = "0"
            End If

            Return Me.valVersionInfoH.ToString + "." + page + Me.valVersionInfo.ToString + Me.build
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Status"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property SubSwitch As String
        Get
            Return Me.valSubSwitch.ToString
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Status"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property NetSwitch As String
        Get
            Return Me.valNetSwitch.ToString
        End Get
    End Property

    ''' <summary>
    ''' Has no Browsable attributes; the grid reaches it through Descriptor_Art_OEM.
    ''' </summary>
    Public ReadOnly Property OEM As OEM
        Get
            Return Me.val_OEM
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property OEM_Value As String
        Get
            ' Joins, after "0x", the texts Hexx returns for the high and the low OEM byte.
            Return "0x" + Hexx(Me.valOemH) + Hexx(Me.valOem)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status1_Authority As String
        Get
            ' Masks bits 4 and 5. &H00, &H10 and &H20 map to resource texts, while &H30 matches
            ' none and returns the empty string. Example: status &H25 masks to &H20.
            Dim Status_Authority As String = ""
            If (Me.valStatus And &H30) = 0 Then Status_Authority = My.Resources.Strings.Str_unbekannt
            If (Me.valStatus And &H30) = &H10 Then Status_Authority = My.Resources.Strings.Str_Frontpanel
            If (Me.valStatus And &H30) = &H20 Then Status_Authority = My.Resources.Strings.Str_Netzwerk_Berechtigung
            Return Status_Authority
        End Get

    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status1_Indicatorstate As String
        Get
            Dim Status_Indicatorstate As String = ""
            ' Masks bits 6 and 7, and all four values are mapped; &HC4 masks to &HC0.
            If (Me.valStatus And &HC0) = 0 Then Status_Indicatorstate = My.Resources.Strings.Str_unbekannt
            If (Me.valStatus And &HC0) = &H40 Then Status_Indicatorstate = My.Resources.Strings.Str_lokal
            If (Me.valStatus And &HC0) = &H80 Then Status_Indicatorstate = My.Resources.Strings.Str_stumm
            If (Me.valStatus And &HC0) = &HC0 Then Status_Indicatorstate = My.Resources.Strings.Str_normal
            Return Status_Indicatorstate
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status1_RDM As String
        Get
            Dim Status_RDM As String = ""
            ' Bit 1 (value 2) of Status1.
            If (Me.valStatus And 2) = 2 Then Status_RDM = My.Resources.Strings.Str_Ja Else Status_RDM = My.Resources.Strings.Str_Nein
            Return Status_RDM
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status1_Bootmode As String
        Get
            Dim Status_Bootmode As String = ""
            ' Bit 2 (value 4) selects "ROM"; a clear bit gives "Flash".
            If (Me.valStatus And 4) = 4 Then Status_Bootmode = "ROM" Else Status_Bootmode = "Flash"
            Return Status_Bootmode
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status1_UBEA As String
        Get
            Dim Status_UBEA As String = ""
            ' Bit 0 of Status1.
            If (Me.valStatus And 1) = 1 Then Status_UBEA = My.Resources.Strings.Str_Ja Else Status_UBEA = My.Resources.Strings.Str_Nein
            Return Status_UBEA
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status2_BrowserConfig As String
        Get
            Dim Status_40 As String = ""
            ' Bit 0 of Status2.
            If (Me.valStatus2 And 1) = 1 Then Status_40 = My.Resources.Strings.Str_Ja Else Status_40 = My.Resources.Strings.Str_Nein
            Return Status_40
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status2_DHCP_configured As String
        Get
            Dim Status_41 As String = ""
            ' Bit 1 chooses between the DHCP text and the manual text instead of yes or no.
            If (Me.valStatus2 And 2) >> 1 = 1 Then Status_41 = My.Resources.Strings.Str_DHCP Else Status_41 = My.Resources.Strings.Str_manually
            Return Status_41
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status2_DHCP_capable As String
        Get
            Dim Status_42 As String = ""
            ' Bit 2 of Status2.
            If (Me.valStatus2 And 4) >> 2 = 1 Then Status_42 = My.Resources.Strings.Str_Ja Else Status_42 = My.Resources.Strings.Str_Nein
            Return Status_42
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Status2_ArtNet3_supported As String
        Get
            Dim Status_43 As String = ""
            ' Bit 3; the same bit decides whether GetProperties lists NetSwitch.
            If (Me.valStatus2 And 8) >> 3 = 1 Then Status_43 = My.Resources.Strings.Str_Ja Else Status_43 = My.Resources.Strings.Str_Nein

            Return Status_43
        End Get
    End Property

    '### Ports ###
    Public ReadOnly Property Ports_In_0 As ArtPortProperty
        Get
            ' The Ports_In and Ports_Out properties index the four-element arrays that both
            ' constructors create; after a single-port reply they return Nothing.
            Return Me.valPorts_In(0)
        End Get
    End Property

    Public ReadOnly Property Ports_In_1 As ArtPortProperty
        Get
            Return Me.valPorts_In(1)
        End Get
    End Property

    Public ReadOnly Property Ports_In_2 As ArtPortProperty
        Get
            Return Me.valPorts_In(2)
        End Get
    End Property

    Public ReadOnly Property Ports_In_3 As ArtPortProperty
        Get
            Return Me.valPorts_In(3)
        End Get
    End Property

    Public ReadOnly Property Ports_Out_0 As ArtPortProperty
        Get
            Return Me.valPorts_Out(0)
        End Get
    End Property

    Public ReadOnly Property Ports_Out_1 As ArtPortProperty
        Get
            Return Me.valPorts_Out(1)
        End Get
    End Property

    Public ReadOnly Property Ports_Out_2 As ArtPortProperty
        Get
            Return Me.valPorts_Out(2)
        End Get
    End Property

    Public ReadOnly Property Ports_Out_3 As ArtPortProperty
        Get
            Return Me.valPorts_Out(3)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property ESTAcode As String
        Get
            ' Hex without padding after "0x".
            Return "0x" + Hex(Me.valEstaMan)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Namen und Adressen"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Type_of_Device As String
        Get
            ' The style byte goes to Style, and its Getstyle text is returned.
            Dim stylecode As New Style(Me.valStyle)
            Return stylecode.Getstyle
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Reports"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property Revision As String
        Get
            Return Me.valRevision
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Reports"), System.ComponentModel.Browsable(True)> _
    Public Property NodeReport As String
        Get
            ' Returns ArtReport's text for the numeric code followed by the report text; the
            ' setter replaces only the text part.
            Dim statusreport As New ArtReport(Me.valxxxx)
            Return statusreport.Getstatus + Me.strNodeReport
        End Get
        Set(ByVal Value As String)
            Me.strNodeReport = Value
        End Set
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Ports"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property NumPorts As String
        Get
            ' Each byte is converted to hex without padding and the two are joined: 0 and 4 give
            ' "04", 1 and 0 give "10". GetProperties reads the result as a number.
            Return Hex(Me.valNumPortsH) + Hex(Me.valNumPorts)
        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category(""), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property BindIP As String
        Get

            ' Same three-digit padding per octet as the IP property.
            Dim bt As Byte() = Me.valBindIP.GetAddressBytes()
            '12.01.14
            Dim ipanzeige As String = ""

            For i As Int16 = 0 To 3
                If bt(i) < 10 Then ipanzeige += "0"
                If bt(i) < 100 Then ipanzeige += "0"
                ipanzeige += bt(i).ToString
                If i <> 3 Then ipanzeige += "."
            Next
            Return ipanzeige

        End Get
    End Property

    <System.ComponentModel.Description(""), System.ComponentModel.Category("Status"), System.ComponentModel.Browsable(True)> _
    Public ReadOnly Property BindIndex As String
        Get
            Return Me.valBindindex.ToString
        End Get
    End Property

    ''' <summary>
    ''' Set from outside. Send requires it to be non-Nothing and, unless Mainform.wine is set, equal
    ''' to the address of the sending interface.
    ''' </summary>
    Public Property LocalIP As System.Net.IPAddress
        Get
            Return Me.valLocalIP
        End Get
        Set(value As System.Net.IPAddress)
            Me.valLocalIP = value
        End Set
    End Property

    ''' <summary>
    ''' Counts the bytes 174 to 177 that have bit 6 (64) set. Example: type bytes &amp;H80,
    ''' &amp;HC0, &amp;H40, &amp;H00 give 2 inputs, and All_Outs gives 2 as well. The array must
    ''' reach index 177, which the padded copy does.
    ''' </summary>
    Public Function All_Ins(ByVal data As Byte()) As Int16
        Dim count As Int16 = 0

        For index = 174 To 177
            If (data(index) And 64) = 64 Then count += 1
        Next

        Return count
    End Function

    ''' <summary>
    ''' Counts the same four bytes for bit 7 (128).
    ''' </summary>
    Public Function All_Outs(ByVal data As Byte()) As Int16
        Dim count As Int16 = 0

        For index = 174 To 177
            If (data(index) And 128) = 128 Then count += 1
        Next

        Return count
    End Function

    ''' <summary>
    ''' The ICustomTypeDescriptor members other than GetProperties and GetPropertyOwner delegate to
    ''' TypeDescriptor with noCustomTypeDesc True, which returns the default metadata and keeps
    ''' TypeDescriptor from calling back into this object.
    ''' </summary>
    Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Both overloads return the same list; the attribute filter is not applied.
        Return Me.GetProperties(Nothing)
    End Function

    Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

        ' Starts empty and adds one descriptor per displayed value; each descriptor's constructor
        ' supplies its name, category and description.
        Dim pdcCollection As System.ComponentModel.PropertyDescriptorCollection = New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        'Gebe die Infos in die Tabelle ein, die wir einlesen.

        ' ICustomTypeDescriptor-Beschreibung an pdcCollection anhaengen...
        'Im ersten Parameter steht ein Text, der als Beschreibung (description) angezeigt wird. Im 2. steht der Parameter in der Tabelle
        pdcCollection.Add(New Descriptor_ArtLongname())
        pdcCollection.Add(New Descriptor_ArtShortname())
        pdcCollection.Add(New Descriptor_Standort())
        pdcCollection.Add(New Descriptor_ArtIP())
        pdcCollection.Add(New Descriptor_ArtMAC())
        pdcCollection.Add(New Descriptor_ArtPort())

        ' NetSwitch appears only when Status2 bit 3 is set.
        If (Me.valStatus2 And 8) >> 3 = 1 Then pdcCollection.Add(New Descriptor_ArtNetSwitch())

        pdcCollection.Add(New Descriptor_ArtFirmwareVersion())
        pdcCollection.Add(New Descriptor_ArtSubSwitch())
        pdcCollection.Add(New Descriptor_Art_OEM())
        pdcCollection.Add(New Descriptor_ArtStatus1_Authority())
        pdcCollection.Add(New Descriptor_ArtStatus1_Indicatorstate())
        pdcCollection.Add(New Descriptor_ArtStatus1_Bootmode())
        pdcCollection.Add(New Descriptor_ArtStatus1_RDM())
        pdcCollection.Add(New Descriptor_ArtStatus1_UBEA())
        pdcCollection.Add(New Descriptor_ArtStatus2_ArtNet3_supported())
        pdcCollection.Add(New Descriptor_ArtStatus2_BrowserConfig())
        pdcCollection.Add(New Descriptor_ArtStatus2_DHCP_capable())
        pdcCollection.Add(New Descriptor_ArtStatus2_DHCP_configured())
        pdcCollection.Add(New Descriptor_ArtESTAcode())
        pdcCollection.Add(New Descriptor_ArtType_of_Device())
        pdcCollection.Add(New Descriptor_ArtNodeReport())

        ' The NumPorts text, read as a number, chooses the layout. Above 1, the eight fixed port
        ' slots are shown by count; otherwise, the filled slots of the sixteen-entry valPorts
        ' array are shown. Example: "04" gives 4 and uses the counts.
        If CDbl(Me.NumPorts) > 1 Then
            pdcCollection.Add(New Descriptor_ArtNumPorts())

            'Wieviel Ports, die Eingang sind, sind vorhanden??
            Select Case valins
                ' Shows the first valins input slots. The count says how many but not which, so
                ' with inputs on ports 2 and 3 the grid shows slots 0 and 1.
                Case 1
                    pdcCollection.Add(New Descriptor_Ports_In_0())
                Case 2
                    pdcCollection.Add(New Descriptor_Ports_In_0())
                    pdcCollection.Add(New Descriptor_Ports_In_1())
                Case 3
                    pdcCollection.Add(New Descriptor_Ports_In_0())
                    pdcCollection.Add(New Descriptor_Ports_In_1())
                    pdcCollection.Add(New Descriptor_Ports_In_2())
                Case 4
                    pdcCollection.Add(New Descriptor_Ports_In_0())
                    pdcCollection.Add(New Descriptor_Ports_In_1())
                    pdcCollection.Add(New Descriptor_Ports_In_2())
                    pdcCollection.Add(New Descriptor_Ports_In_3())
            End Select

            'Wieviel Ports, die Ausgang sind, sind vorhanden??
            Select Case valouts
                Case 1
                    pdcCollection.Add(New Descriptor_Ports_Out_0())
                Case 2
                    pdcCollection.Add(New Descriptor_Ports_Out_0())
                    pdcCollection.Add(New Descriptor_Ports_Out_1())
                Case 3
                    pdcCollection.Add(New Descriptor_Ports_Out_0())
                    pdcCollection.Add(New Descriptor_Ports_Out_1())
                    pdcCollection.Add(New Descriptor_Ports_Out_2())
                Case 4
                    pdcCollection.Add(New Descriptor_Ports_Out_0())
                    pdcCollection.Add(New Descriptor_Ports_Out_1())
                    pdcCollection.Add(New Descriptor_Ports_Out_2())
                    pdcCollection.Add(New Descriptor_Ports_Out_3())
            End Select
        Else
            ' Slot i appears as "Port i+1", matching the bind index it came from.
            For i As Int16 = 0 To 15

                If Me.valPorts(i) IsNot Nothing Then
                    pdcCollection.Add(New Descriptor_Ports(i + 1))
                End If

            Next
        End If

        ' Revision is listed only when its text is non-empty after trimming NULs.
        If Me.Revision.Trim(ChrW(0)).Length > 0 Then pdcCollection.Add(New Descriptor_Revision())

        ' Collection zurueckgeben...
        Return pdcCollection

    End Function

    Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' Every descriptor reads and writes this object.
        Return Me
    End Function

    ' Descriptor fuer ArtIP
    Public Class Descriptor_ArtIP

        Inherits System.ComponentModel.PropertyDescriptor

        ''' <summary>
        ''' Display name and description come from resources. RefreshProperties.All makes the grid
        ''' re-read all values after any edit, which is how a location shortened by the Longname
        ''' setter shows at once.
        ''' </summary>
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_IP, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_IP), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        ''' <summary>
        ''' Reset is disabled for this entry, as for every descriptor here.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns the IPAddress object itself, not the padded text of the IP property.
            Return CType(component, ArtReply).BoxAddr

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Read-only, so the empty SetValue is never reached through editing.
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
            ' False keeps the grid from showing the value in bold as modified.
            Return False
        End Function

    End Class

    ' Descriptor fuer der MAC Adresse
    Public Class Descriptor_ArtMAC

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_MAC, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MAC), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' MAC text with colons, as built by the MAC property.
            Return CType(component, ArtReply).MAC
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

    ' Descriptor fuer den Port
    Public Class Descriptor_ArtPort

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Port, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Port), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Port as "0x" hex text.
            Return CType(component, ArtReply).Port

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

    ' Descriptor fuer die Firmware
    Public Class Descriptor_ArtFirmwareVersion

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_FirmwareVersion, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_FirmwareVersion), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Firmware text including the build suffix.
            Return CType(component, ArtReply).FirmwareVersion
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

    ' Descriptor fuer den SubSwitch
    Public Class Descriptor_ArtSubSwitch

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_SubSwitch, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SubSwitch), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' SubSwitch as decimal text.
            Return CType(component, ArtReply).SubSwitch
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

    ' Descriptor fuer den NetSwitch
    Public Class Descriptor_ArtNetSwitch

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Added only when Status2 bit 3 is set.
            MyBase.New(My.Resources.Strings.Name_NetSwitch, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_NetSwitch), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' NetSwitch as decimal text.
            Return CType(component, ArtReply).NetSwitch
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

    ' Descriptor fuer den OEM
    Public Class Descriptor_Art_OEM

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_ArtOEM, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtOEM), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the OEM enum, so the grid shows its name when the value is defined and its
            ' number otherwise.
            Return CType(component, ArtReply).OEM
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

    ' ### ArtStates ###
    'Descriptor fuer den Arstate1

    Public Class Descriptor_ArtStatus1_Authority

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status1_Authority, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status1_Authority), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Each Status1 and Status2 descriptor returns the matching text property of ArtReply,
            ' so the bit decoding lives in ArtReply only.
            Return CType(component, ArtReply).Status1_Authority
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

    Public Class Descriptor_ArtStatus1_Indicatorstate

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status1_Indicatorstate, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status1_Indicatorstate), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status1_Indicatorstate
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

    Public Class Descriptor_ArtStatus1_Bootmode

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status1_Bootmode, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status1_Bootmode), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status1_Bootmode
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

    Public Class Descriptor_ArtStatus1_RDM

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status1_RDM, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status1_RDM), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status1_RDM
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

    Public Class Descriptor_ArtStatus1_UBEA

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status1_UBEA, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status1_UBEA), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status1_UBEA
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

    ' Descriptor fuer ArtStatus2
    Public Class Descriptor_ArtStatus2_BrowserConfig

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status2_BrowserConfig, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status2_BrowserConfig), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status2_BrowserConfig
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

    ' Descriptor fuer ArtStatus2
    Public Class Descriptor_ArtStatus2_DHCP_configured

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status2_DHCP_configured, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status2_DHCP_configured), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status2_DHCP_configured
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

    ' Descriptor fuer ArtStatus2
    Public Class Descriptor_ArtStatus2_DHCP_capable

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status2_DHCP_capable, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status2_DHCP_capable), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status2_DHCP_capable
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

    ' Descriptor fuer ArtStatus2
    Public Class Descriptor_ArtStatus2_ArtNet3_supported

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Status2_ArtNet3_supported, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Status2_ArtNet3_supported), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Status2_ArtNet3_supported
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

    ' Descriptor fuer die Ports
    Public Class Descriptor_Ports

        Inherits System.ComponentModel.PropertyDescriptor

        ''' <summary>
        ''' bindex is the 1-based bind index: the display name becomes "Port 3" for 3, and GetValue
        ''' reads slot bindex - 1.
        ''' </summary>
        Public Sub New(ByVal bindex As Integer)
            MyBase.New("Port " & bindex.ToString(), New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute("Device Ports"), New System.ComponentModel.CategoryAttribute("Device Port")})
            Me.bindindex = bindex
        End Sub

        Private bindindex As Integer = 0

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads valPorts directly, returning the Art4PortProperty stored for that bind index.
            Return CType(component, ArtReply).valPorts(Me.bindindex - 1)

        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_In_0

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Category "Inputs" groups the four input descriptors; each returns its fixed slot of
            ' valPorts_In.
            MyBase.New(My.Resources.Strings.Name_Ports_In_0, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_In_0), New System.ComponentModel.CategoryAttribute("Inputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_In_0
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_In_1

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_In_1, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_In_1), New System.ComponentModel.CategoryAttribute("Inputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_In_1
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_In_2

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_In_2, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_In_2), New System.ComponentModel.CategoryAttribute("Inputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_In_2
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_In_3

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_In_3, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_In_3), New System.ComponentModel.CategoryAttribute("Inputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_In_3
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_Out_0

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Category "Outputs" groups the four output descriptors; each returns its fixed slot
            ' of valPorts_Out.
            MyBase.New(My.Resources.Strings.Name_Ports_Out_0, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_Out_0), New System.ComponentModel.CategoryAttribute("Outputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_Out_0
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_Out_1

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_Out_1, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_Out_1), New System.ComponentModel.CategoryAttribute("Outputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_Out_1
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_Out_2

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_Out_2, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_Out_2), New System.ComponentModel.CategoryAttribute("Outputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_Out_2
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_Ports_Out_3

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Ports_Out_3, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Ports_Out_3), New System.ComponentModel.CategoryAttribute("Outputs")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).Ports_Out_3
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(ArtPortProperty)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    Public Class Descriptor_ArtESTAcode

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_ESTAcode, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ESTAcode), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).ESTAcode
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

    Public Class Descriptor_ArtType_of_Device

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Type_of_Device, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Type_of_Device), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Type_of_Device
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

    Public Class Descriptor_ArtNodeReport

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Read-only in the grid, although ArtReply.NodeReport has a setter.
            MyBase.New(My.Resources.Strings.Name_NodeReport, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_NodeReport), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, ArtReply).NodeReport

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

    Public Class Descriptor_ArtNumPorts

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Added only when NumPorts is above 1.
            MyBase.New(My.Resources.Strings.Name_NumPorts, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_NumPorts), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).NumPorts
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

    ' Descriptor fuer Shortname, ArtIP4Property, 
    Public Class Descriptor_ArtShortname

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' One of the three editable descriptors, together with Longname and Standort.
            MyBase.New(My.Resources.Strings.Name_Shortname, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Shortname), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Shortname
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' False lets the grid edit the short name.
                Return False
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Assigning through the property sets Mainform.shortnamedflag, so the next Send
            ' transmits the new name.
            CType(component, ArtReply).Shortname = CStr(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ' Descriptor fuer Longname
    Public Class Descriptor_ArtLongname

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Longname, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Longname), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Longname
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Goes through the Longname setter, which caps the text and may shorten the location.
            CType(component, ArtReply).Longname = CStr(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ' Descriptor fuer Standort
    Public Class Descriptor_Standort

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Standort, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Standort), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        ' Erlaubt keine Reset-Vorgaenge
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ' Typ der Elternklasse abfragen...
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        ' Get-Anweisung...
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, ArtReply).Standort
        End Function

        ' Die Eigenschaft an sich schreibgeschuetzt ?
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ' Schaut, welchen Value-Type es hat
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ' Setzen des Zahlenwertes
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Goes through the Standort setter, which cuts the text to the room left by the long
            ' name.
            CType(component, ArtReply).Standort = CStr(value)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    Public Class Descriptor_Revision

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Added only when the revision text is non-empty.
            MyBase.New(My.Resources.Strings.Name_Revision, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Revision), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Three-character revision text with spaces trimmed.
            Return CType(component, ArtReply).Revision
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

    Public Class Descriptor_BindIP

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_BindIP, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_BindIP), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Bind address text with three-digit octets.
            Return CType(component, ArtReply).BindIP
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

    Public Class Descriptor_BindIndex

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_BindIndex, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_BindIndex), New System.ComponentModel.CategoryAttribute("Art-Net")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(ArtReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Bind index as decimal text.
            Return CType(component, ArtReply).BindIndex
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
