' Holds the configuration of one multi-port DMX device as a set of per-port objects. They are
' built either from a received packet or from an OEM code, a board revision and a protocol
' version, and the class moves that configuration between the network, XML files and a property
' grid. ProtVersion comes from byte 17 of a packet. It decides which port array exists (protocol
' 15, 16 or 17 layout), and MakeXML, GetXML, Send, Revision and GetProperties all branch on it.
' Write_XML_Entry writes each port's attributes in a fixed order that GetRMPort reads back by
' position. Send packs the ports into fixed-size blocks of one UDP packet sent to port 6454. The
' nested PropertyDescriptor classes expose whole ports or single port fields to the grid.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Text
Imports GaltaLio.Protocol

Namespace Protocol
<Serializable()> _
Public Class LSSMPRMReply
    Implements System.ComponentModel.ICustomTypeDescriptor
    ''' <summary>
    ''' Buffer of 1501 bytes (indices 0 to 1500). The first constructor leaves it as allocated. The
    ''' packet constructor replaces it with the caller's array, which may be shorter. InitUniverses
    ''' later hands this field to Universes.
    ''' </summary>
    Private data(1500) As Byte
    ''' <summary>
    ''' Set only by the packet constructor, from four bytes at offset 1487 read through
    ''' MainForm.MakeInt32. It stays 0 for objects built from an OEM code.
    ''' </summary>
    Public timestamp As Long
    ''' <summary>
    ''' Device address taken from bytes 1491 to 1494 of the buffer. The IP property shows it
    ''' zero-padded and parses edits back into it.
    ''' </summary>
    Private valIP As IPAddress
    ''' <summary>
    ''' Excluded from serialisation, so valMACBytes carries the same six bytes into the serialised
    ''' form. The MAC property reads only valMACBytes, which keeps it usable after deserialisation.
    ''' </summary>
    <NonSerialized()> Private valMAC As PhysicalAddress
    Private valMACBytes As Byte()
    ''' <summary>
    ''' Board revision as text. The first constructor stores the revision byte through implicit
    ''' conversion, so 51 becomes "51". MakeXML, Send, GetProperties and the Revision setter read it
    ''' back through Val and compare it with 4, 51, 52 and 54.
    ''' </summary>
    Private valRevision As String = ""
    ''' <summary>
    ''' Eight ASCII characters from offsets 0 to 7 of a received packet. It stays Nothing for
    ''' objects built by the first constructor.
    ''' </summary>
    Private valArtID As String
    ''' <summary>
    ''' Default opcode that only the first constructor keeps. The packet constructor overwrites it
    ''' with the 16-bit value at offset 8.
    ''' </summary>
    Private valOpCode As Int32 = &H4C59
    ''' <summary>
    ''' The defaults 1 and 14 survive only in the first constructor. The packet constructor reads
    ''' bytes 10 and 11 instead.
    ''' </summary>
    Private valFirmwareVerH As Byte = 1
    Private valFirmwareVer As Byte = 14
    ''' <summary>
    ''' Together with valOem this forms the OEM code, valOemHi * 256 + valOem. For example, 2 and 3
    ''' give 515. The OEM property, GetRMPort and the packet constructor's port conversions all
    ''' rebuild the code this way, so both bytes must stay in 0 to 255.
    ''' </summary>
    Public valOemHi As Integer
    Public valOem As Integer
    ''' <summary>
    ''' Local interface address the device is reached through. Unless MainForm.wine is set, Send
    ''' transmits only from the interface whose address equals this value. If the value is Nothing,
    ''' Send transmits nothing.
    ''' </summary>
    Private valLocalIP As IPAddress
    ''' <summary>
    ''' Network protocol selector. It is copied into every port object each time RMPort, RMPort_2,
    ''' RMPort_Prot17 or RMPort_Prot17_MG1 is read.
    ''' </summary>
    Public valNWProt As Byte
    ''' <summary>
    ''' Pushed into the ports together with valNWProt by the same four property getters.
    ''' </summary>
    Private valNWProt_Send As Byte
    ''' <summary>
    ''' Port objects in the protocol-15 layout, used for every version other than 16 and 17. For
    ''' protocol 16 the packet constructor also builds them by converting the protocol-16 ports, so
    ''' both arrays then describe the same sixteen ports.
    ''' </summary>
    Private valMPRMPort() As Protocol.LSSMPRMPort
    ''' <summary>
    ''' Sixteen protocol-16 port objects. For versions below 16 the packet constructor derives them
    ''' from valMPRMPort, and MakeXML writes both arrays for those versions.
    ''' </summary>
    Private valMPRMPort_2() As Protocol.LSSMPRMPort_2
    ''' <summary>
    ''' Sixteen protocol-17 port objects. Only the packet constructor creates them, when byte 17 is
    ''' &amp;H11.
    ''' </summary>
    Private valMPRMPort_Prot17() As Protocol.LSSMPRMPort_Prot17
    ''' <summary>
    ''' Ten port objects for board revision 51 under protocol 17. When Revision is 51, Send packs
    ''' these instead of valMPRMPort_Prot17.
    ''' </summary>
    Private valMPRMPort_Prot17_MG1() As Protocol.LSSMPRMPort_Prot17_MG1
    ''' <summary>
    ''' Built only by InitUniverses, and only when ProtVersion is 17. It stays Nothing otherwise.
    ''' </summary>
    Private InterneUniverseListe As Protocol.Universes
    ''' <summary>
    ''' Twelve patch slots filled from XML elements by GetPatchFromXML. The array is allocated on
    ''' first use.
    ''' </summary>
    Private valPatch() As PatchReplyStruct
    ''' <summary>
    ''' Protocol version of the device, taken from byte 17 of a received packet or from the
    ''' constructor argument. 17 selects the protocol-17 arrays, 16 the protocol-16 array, and any
    ''' other value the protocol-15 array.
    ''' </summary>
    Private valProtVersion As Byte
    Private valConfigbits As Byte
    ' Artnet Reply packet
    '*****************************************************************
    ' offset  name            type        value
    '*****************************************************************
    ' 0       id[8]           byte        "Art-Net"
    ' 8       opcode          int16       OpPollResponsePaket
    ' 10      proto ver H     byte        0
    ' 11      proto ver L     byte        14
    ' 12      net             byte
    ' 13      sub             byte
    ' 14      oem H           byte        7F
    ' 15      oem L           byte        99
    ' 16      ubea version    byte        n/a
    ' 17      status          byte        n/a
    ' 18      swin            byte(4)     0x00 / requested input universe for Port1
    ' 22      swout           byte(4)     0x00 / requested output universe for Port1
    ' 26      swmacro         byte        00 
    ' 27      swremote        byte        00 
    ' 28      spare           byte        00 
    ' 29      spare           byte        00 
    ' 30      spare           byte        00 
    ' 31      style           byte        00 
    ' 32      mac[6]          byte        4711... 
    ' 38      bindip[4]       byte        10.0.2.85 
    '*****************************************************************

    'Antwort vom MPRM auf ArtPollReply
    Public Sub New(ByVal _oem As Integer, ByVal boardrev As Byte, ByVal protver As Byte)
        ' Builds default ports without any packet. The OEM code is split into high and low byte
        ' through the VBHLP32 helpers, and the OEM property later recombines them as high * 256 +
        ' low.
        valOemHi = VBHLP32.vbHiByte(_oem)
        valOem = VBHLP32.vbLoByte(_oem)
        ' Assigns the field directly, bypassing the Revision property setter, so the revision is
        ' not pushed into any port here. The Byte-to-String conversion stores 51 as "51".
        valRevision = boardrev
        valProtVersion = protver
        ' The port array is chosen by board revision, not by protver: 51 gets the ten MG1 ports, 4
        ' gets protocol-16 ports, and any other revision gets protocol-15 ports.
        ' valMPRMPort_Prot17 is not created here. Code that picks that array from ProtVersion 17
        ' therefore needs an object built by the packet constructor.
        Select Case boardrev
            Case 51
                ' Ten slots are allocated and all of them are filled, so a loop over the whole
                ' array meets no Nothing entries.
                ReDim valMPRMPort_Prot17_MG1(9)
                For i As Int16 = 0 To 9
                    valMPRMPort_Prot17_MG1(i) = New LSSMPRMPort_Prot17_MG1(_oem, i, boardrev)
                Next
            ' For revision 4 under protocol 16, MakeXML writes only the first eight of these
            ' ports, and GetProperties shows eight.
            Case 4
                ReDim valMPRMPort_2(15)
                For i As Int16 = 0 To 15
                    valMPRMPort_2(i) = New LSSMPRMPort_2(_oem, i, boardrev)
                Next
            Case Else
                ' The protocol-15 port constructor takes the OEM code as the OEM enum. The
                ' protocol-16 and MG1 constructors above take it as a plain integer together with
                ' the revision.
                ReDim valMPRMPort(15)
                For i As Int16 = 0 To 15
                    valMPRMPort(i) = New LSSMPRMPort(CType(_oem, OEM), i)
                Next
        End Select
                ' The IP and MAC are read from this object's own data field, at the same offsets
                ' the packet constructor uses: four bytes from 1491 and six from 1495.
                Dim ipdata(3) As Byte
                ' Standard: IP 10.0.2.85
                Array.Copy(data, 1491, ipdata, 0, 4)
                valIP = New IPAddress(ipdata)
                Dim macdata(5) As Byte
                ' Standard: 47 11 08 15 11 02
                Array.Copy(data, 1495, macdata, 0, 6)
                valMAC = New PhysicalAddress(macdata)
                valMACBytes = valMAC.GetAddressBytes
    End Sub

    'ar_data erhalten vom MPRM (bzw. Fehlerhafter Request von der DALDAREL)
    Public Sub New(ByVal data() As Byte)
        ' Me.data keeps the caller's array unchanged. The parameter is then pointed at a
        ' zero-padded 1501-byte copy, so every fixed-offset read below, up to index 1500, succeeds
        ' even for a shorter packet. An input longer than 1501 bytes makes Array.Copy throw.
        ' InitUniverses later sees the unpadded array, not this copy.
        Me.data = data
        Dim ab As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim data_High(1500) As Byte
        Array.Copy(data, data_High, data.Length)
        data = data_High
        ' The timestamp at 1487, the IP at 1491 to 1494 and the MAC at 1495 to 1500 lie at the
        ' very end of the padded buffer. They read as zero whenever the received packet was
        ' shorter than those offsets.
        timestamp = MainForm.MakeInt32(data, 1487)
        valArtID = ab.GetString(data, 0, 8)
        ' The eight-byte ID is decoded as ASCII and keeps any trailing NUL character. The opcode
        ' is read as a 16-bit value through MainForm.MakeInt16.
        valOpCode = MainForm.MakeInt16(data, 8)
        valFirmwareVerH = data(10)
        valFirmwareVer = data(11)
        ' Bytes 14 and 15 hold the OEM high and low byte. Byte 17 holds the protocol version that
        ' selects the port layout below.
        valOemHi = data(14)
        valOem = data(15)
        valProtVersion = data(17)
        ' &H11 is 17 and &H10 is 16, the values that Send, MakeXML, Revision and GetProperties
        ' test in decimal.
        Select Case valProtVersion
            Case &H11
                ' Protocol 17 fills the sixteen general ports and the ten MG1 ports from the same
                ' packet and leaves the protocol-15 and protocol-16 arrays Nothing. Which of the
                ' two sets is used later depends on Revision.
                ReDim valMPRMPort_Prot17(15)
                For i As Int16 = 0 To 15
                    valMPRMPort_Prot17(i) = New LSSMPRMPort_Prot17(data, i)
                Next
                ' This constructor sizes the MG1 array at exactly 10 entries, as the other
                ' constructor does.
                ReDim valMPRMPort_Prot17_MG1(9)
                For i As Int16 = 0 To 9
                    valMPRMPort_Prot17_MG1(i) = New LSSMPRMPort_Prot17_MG1(data, i)
                Next
            Case &H10
                ' Protocol 16 first parses the protocol-16 ports from the packet and then derives
                ' protocol-15 ports from them. That gives MakeXML the second array it writes for
                ' this version. The derivation needs the complete source array, so the two loops
                ' cannot swap order.
                ReDim valMPRMPort_2(15)
                For i As Int16 = 0 To 15
                    valMPRMPort_2(i) = New LSSMPRMPort_2(data, i)
                Next
                ReDim valMPRMPort(15)
                For i As Int16 = 0 To 15
                    ' The OEM code is rebuilt from the two header bytes. For example, bytes &H01
                    ' and &H02 give 1 * 256 + 2 = 258.
                    valMPRMPort(i) = New LSSMPRMPort(valMPRMPort_2, i, CType(valOemHi * 256 + valOem, OEM))
                Next
            Case Else
                ' Any other version parses protocol-15 ports and derives protocol-16 ports from
                ' them, the reverse order of the &H10 case. Here too the derived array needs its
                ' source array complete first.
                ReDim valMPRMPort(15)
                For i As Int16 = 0 To 15
                    valMPRMPort(i) = New LSSMPRMPort(data, i)
                Next
                ReDim valMPRMPort_2(15)
                For i As Int16 = 0 To 15
                    valMPRMPort_2(i) = New LSSMPRMPort_2(valMPRMPort, i, CType(valOemHi * 256 + valOem, OEM))
                Next
        End Select
                Dim ipdata(3) As Byte
                ' Standard: IP 10.0.2.85
                Array.Copy(data, 1491, ipdata, 0, 4)
                valIP = New IPAddress(ipdata)
                Dim macdata(5) As Byte
                ' Standard: 47 11 08 15 11 02
                Array.Copy(data, 1495, macdata, 0, 6)
                valMAC = New PhysicalAddress(macdata)
                valMACBytes = valMAC.GetAddressBytes
    End Sub

    ''' <summary>
    ''' Writes the port configuration to an XML file whose content depends on ProtVersion and
    ''' Revision, then passes the file to Helper.CCoreHelper.Beautify. With snap True the output
    ''' goes to a file named ~tmp in the application folder and strxmlfile is not touched. Otherwise
    ''' strxmlfile is deleted first and written anew.
    ''' </summary>
    Public Sub MakeXML(ByVal strxmlfile As String, ByVal snap As Boolean)
        Dim pfad As String = Nothing, fname As String = Nothing
        Dim options As StringSplitOptions = StringSplitOptions.None
        Dim wegtrenner As String() = New String() {"\", ".", IO.Path.DirectorySeparatorChar}
        ' The path is split at backslashes, dots and the platform separator, and the first piece
        ' names the inner element. "config.xml" gives "config", so the element is
        ' MPRMReply_config. "C:\cfg\a.xml" gives "C:", which the next test replaces.
        Dim strtest As String() = strxmlfile.Split(wegtrenner, options)
        fname = strtest(0)
        ' A first piece ending in a colon is a drive letter, which would make a meaningless
        ' element name, so the fixed name manually_created is used instead.
        If fname.EndsWith(":") Then
            fname = "manually_created"
        End If
        ' Deleting first means the StreamWriter below starts an empty file rather than depending
        ' on its own overwrite behaviour.
        If Not snap Then
            If System.IO.File.Exists(strxmlfile) Then
                System.IO.File.Delete(strxmlfile)
            End If
            pfad = strxmlfile
        Else
            pfad = Application.StartupPath & "\" & "~tmp"
        End If
        ' This StreamWriter has no Using block of its own. It is closed through the
        ' XmlTextWriter's Close below, which also closes the underlying stream.
        Dim objSW As New System.IO.StreamWriter(pfad)
        Using textWriter As New System.Xml.XmlTextWriter(objSW)
            textWriter.WriteStartDocument()
            textWriter.WriteStartElement("GaltaLio")
            ' The root element GaltaLio carries MainForm.BUILD as its Version attribute. GetXML
            ' checks only the root's name, not this attribute.
            textWriter.WriteAttributeString("Version", MainForm.BUILD)
            textWriter.WriteStartElement("MPRMReply_" & fname)
            ' The OEM enum falls into Write_XML_Entry's Case Else branch. It becomes an element
            ' named OEM with one attribute, which GetXML reads back with Val as the returned oem.
            Write_XML_Entry(textWriter, "OEM", OEM)
            ' What is written per version: protocol 17 writes eight protocol-17 ports, plus two
            ' for revision 51 and five for revision 52. Protocol 16 writes eight protocol-16 ports
            ' for revision 4, and otherwise thirteen of each array plus twelve patches. Other
            ' versions write twelve ports of each array.
            Select Case valProtVersion
                Case &H11
                    ' Each call produces an element named RMPort_17_ followed by the port's Number
                    ' plus one. GetXML matches these names as RMPort_17_1 to RMPort_17_16.
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(0))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(1))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(2))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(3))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(4))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(5))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(6))
                    Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(7))

                    ' Revision 4 adds nothing here, and revisions other than 51 and 52 also stop
                    ' after the eighth port.
                    If Val(Me.Revision) = 4 Then
                    ElseIf Val(Revision) = 51 Then
                        ' Revision 51 writes entries 8 and 9 of valMPRMPort_Prot17, ten RMPort_17
                        ' elements in all.
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(8))
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(9))
                    ElseIf Val(Revision) = 52 Then
                        ' Revision 52 writes indices 8 to 12, thirteen ports in all. That matches
                        ' the thirteen descriptors GetProperties builds for this revision.
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(8))
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(9))
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(10))
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(11))
                        Write_XML_Entry(textWriter, "RMPort_17", valMPRMPort_Prot17(12))
                    Else
                    End If
                Case &H10
                    If Val(Revision) = 4 Then
                        ' Revision 4 under protocol 16 writes only the first eight protocol-16
                        ' ports, with no protocol-15 view and no patch slots.
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(0))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(1))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(2))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(3))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(4))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(5))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(6))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(7))
                    Else
                        ' These elements are named RMPort_2_1 to RMPort_2_13. GetXML applies them
                        ' only when ProtVersion is 16.
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(0))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(1))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(2))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(3))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(4))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(5))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(6))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(7))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(8))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(9))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(10))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(11))
                        Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(12))
                        ' The protocol-15 view of the same ports follows as RMPort_1 to RMPort_13.
                        ' GetXML ignores these unless ProtVersion is below 16, so on reload they
                        ' are informational.
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(0))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(1))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(2))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(3))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(4))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(5))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(6))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(7))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(8))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(9))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(10))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(11))
                        Write_XML_Entry(textWriter, "RMPort", valMPRMPort(12))
                        ' Each GetPatch call asks the device selected in MainForm.TreeView1 for
                        ' slot nr over the network and waits for its answer. Saving therefore
                        ' blocks for up to two waits per unanswered slot and needs a selected tree
                        ' node. A slot that never answers is written with target slot 0.
                        For nr As Int16 = 0 To 11
                            Write_XML_Entry(textWriter, "Patch", GetPatch(nr))
                        Next
                    End If
                Case Else
                    ' Other protocol versions write RMPort_1 to RMPort_12 and then RMPort_2_1 to
                    ' RMPort_2_12.
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(0))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(1))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(2))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(3))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(4))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(5))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(6))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(7))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(8))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(9))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(10))
                    Write_XML_Entry(textWriter, "RMPort", valMPRMPort(11))

                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(0))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(1))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(2))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(3))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(4))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(5))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(6))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(7))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(8))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(9))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(10))
                    Write_XML_Entry(textWriter, "RMPort_2", valMPRMPort_2(11))
            End Select


            ' The two WriteEndElement calls close the MPRMReply element and then the GaltaLio
            ' root. WriteEndDocument then closes anything still open.
            textWriter.WriteEndElement()
            textWriter.WriteEndElement()
            textWriter.WriteEndDocument()
            ' Close flushes and releases the file before Beautify receives the path. The Dispose
            ' at the end of the Using block then acts on a writer that is already closed.
            textWriter.Close()
            Call Helper.CCoreHelper.Beautify(pfad)
        End Using
    End Sub

    ''' <summary>
    ''' Loads a saved configuration into this object's existing port arrays and reports in a
    ''' Returnstructure what it found. With _datei Nothing it asks for a file through an
    ''' OpenFileDialog; otherwise it reads _datei directly. Only elements of the current
    ''' ProtVersion's family are applied, so this object must already have the protocol version the
    ''' file was written with.
    ''' </summary>
    Public Function GetXML(ByVal _datei As String) As Returnstructure
        Dim datei As String = Nothing
        Dim _returnstructure As New Returnstructure
        ' These start values mean no OEM, no type, not valid and no file. A cancelled dialog
        ' returns them unchanged.
        _returnstructure.oem = Nothing
        _returnstructure.type = ""
        _returnstructure.xml_ok = False
        _returnstructure.datei = ""
        Dim openfiledialog1 As New OpenFileDialog
        openfiledialog1.InitialDirectory = MainForm.akt_ofd_pfad
        openfiledialog1.Title = My.Resources.Strings.Name_OpenFileDialog
        openfiledialog1.Filter = "XML Files (*.xml)|*.xml"
        openfiledialog1.FilterIndex = 2
        openfiledialog1.RestoreDirectory = True

        MainForm.ofd_centering.Interval = 100
        MainForm.ofd_centering.Enabled = True

        If _datei Is Nothing Then
            If openfiledialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen path is kept as the next start folder. Characters are removed from
                ' the end until the text ends with a separator, so "C:\cfg\a.xml" becomes
                ' "C:\cfg\". A dialog FileName is a full path, so a separator is reached.
                MainForm.akt_ofd_pfad = openfiledialog1.FileName
                Do
                    MainForm.akt_ofd_pfad = MainForm.akt_ofd_pfad.Remove(MainForm.akt_ofd_pfad.Length - 1, 1)
                    If MainForm.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) Then
                        Exit Do
                    End If
                Loop
                ' The file is opened only to read its full path from FileStream.Name, and is
                ' closed at once. The XmlTextReader below opens it again by that path.
                Dim reader As System.IO.FileStream = CType(openfiledialog1.OpenFile(), System.IO.FileStream)
                datei = reader.Name.ToString
                reader.Close()
                _returnstructure.datei = datei
            Else
                Return _returnstructure
            End If
        Else
            datei = _datei
            _returnstructure.datei = datei
        End If

        ' A single forward-only reader serves all three loops. Each loop continues from where the
        ' previous one stopped, so the root must come before the MPRMReply element, which must
        ' come before the port elements.
        Dim reader1 As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(datei)
        Try
            ' Scans for the GaltaLio root. If it is missing, the reader reaches the end, the
            ' next loop reads nothing and the function returns with xml_ok False.
            While reader1.Read
                Select Case reader1.NodeType
                    Case Xml.XmlNodeType.Element
                        Select Case reader1.Name
                            Case "GaltaLio"
                                _returnstructure.xml_ok = True
                                Exit While
                            Case Else
                                Exit Select
                        End Select
                End Select
            End While
            ' Continues from the root and stops at the first element whose name starts with
            ' MPRMReply, setting type to RM. If none exists, the reader reaches the end of the
            ' file and the dispatch loop below reads nothing.
            While reader1.Read
                Select Case reader1.NodeType
                    Case Xml.XmlNodeType.Element
                        If reader1.Name.ToString.StartsWith("MPRMReply") Then
                            _returnstructure.type = "RM"
                            Exit While
                        End If
                End Select
            End While
            ' A file without the GaltaLio root returns here with xml_ok False, leaving every port
            ' untouched.
            If Not _returnstructure.xml_ok Then
                Return _returnstructure
            End If

            ' Dispatches on element names. Port elements are applied only when ProtVersion matches
            ' their family: RMPort_n below 16, RMPort_2_n at 16, RMPort_17_n at 17, and Patch_n at
            ' 16. Unknown elements and other families are skipped, so a file of another version
            ' changes nothing but the returned OEM.
            While reader1.Read
                Select Case reader1.NodeType
                    Case Xml.XmlNodeType.Element
                        Select Case reader1.Name
                            Case "OEM"
                                ' The first attribute of the OEM element goes only into the
                                ' returned structure. valOemHi and valOem are not changed, so the
                                ' OEM-dependent MG or RM choice in GetRMPort still follows this
                                ' object's own OEM.
                                _returnstructure.oem = Val(reader1.GetAttribute(0).ToString)

                            ' RMPort_n maps to port index n - 1. The Boolean False selects
                            ' GetRMPort's protocol-15 reader.
                            Case "RMPort_1"
                                If Me.ProtVersion < 16 Then
                                    ' The With block has no effect here, because reader1 is passed
                                    ' to GetRMPort explicitly. The same applies to every branch
                                    ' below.
                                    With reader1
                                        GetRMPort(0, reader1, False)
                                    End With
                                End If

                            ' In this family the element named RMPort_2 is the second protocol-15
                            ' port and goes to index 1. Protocol-16 elements carry a further
                            ' suffix, as in RMPort_2_1, so the two names never collide.
                            Case "RMPort_2"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(1, reader1, False)
                                    End With
                                End If

                            Case "RMPort_3"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(2, reader1, False)
                                    End With
                                End If

                            Case "RMPort_4"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(3, reader1, False)
                                    End With
                                End If

                            Case "RMPort_5"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(4, reader1, False)
                                    End With
                                End If

                            Case "RMPort_6"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(5, reader1, False)
                                    End With
                                End If

                            Case "RMPort_7"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(6, reader1, False)
                                    End With
                                End If

                            Case "RMPort_8"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(7, reader1, False)
                                    End With
                                End If

                            Case "RMPort_9"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(8, reader1, False)
                                    End With
                                End If

                            Case "RMPort_10"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(9, reader1, False)
                                    End With
                                End If

                            Case "RMPort_11"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(10, reader1, False)
                                    End With
                                End If

                            Case "RMPort_12"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(11, reader1, False)
                                    End With
                                End If

                            Case "RMPort_13"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(12, reader1, False)
                                    End With
                                End If

                            Case "RMPort_14"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(13, reader1, False)
                                    End With
                                End If

                            Case "RMPort_15"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(14, reader1, False)
                                    End With
                                End If


                            Case "RMPort_16"
                                If Me.ProtVersion < 16 Then
                                    With reader1
                                        GetRMPort(15, reader1, False)
                                    End With
                                End If

                            ' The Boolean True selects GetRMPort's protocol-16 reader. The index
                            ' is again the last suffix minus one.
                            Case "RMPort_2_1"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(0, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_2"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(1, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_3"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(2, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_4"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(3, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_5"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(4, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_6"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(5, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_7"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(6, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_8"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(7, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_9"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(8, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_10"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(9, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_11"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(10, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_12"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(11, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_13"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(12, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_14"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(13, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_15"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(14, reader1, True)
                                    End With
                                End If

                            Case "RMPort_2_16"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetRMPort(15, reader1, True)
                                    End With
                                End If

                                'Protokoll 17
                            Case "RMPort_17_1"
                                ' The Integer literal 17 selects GetRMPort's protocol-17 branch,
                                ' which tests the argument's type, not its value.
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(0, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_2"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(1, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_3"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(2, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_4"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(3, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_5"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(4, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_6"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(5, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_7"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(6, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_8"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(7, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_9"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(8, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_10"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(9, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_11"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(10, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_12"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(11, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_13"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(12, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_14"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(13, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_15"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(14, reader1, 17)
                                    End With
                                End If

                            Case "RMPort_17_16"
                                If Me.ProtVersion = 17 Then
                                    With reader1
                                        GetRMPort(15, reader1, 17)
                                    End With
                                End If


                            ' Patch elements are named by their stored target slot without adding
                            ' one, so Patch_0 is slot 0. Valid suffixes are 0 to 11, the range
                            ' GetPatchFromXML allocates.
                            Case "Patch_0"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(0, reader1)
                                    End With
                                End If

                            Case "Patch_1"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(1, reader1)
                                    End With
                                End If

                            Case "Patch_2"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(2, reader1)
                                    End With
                                End If

                            Case "Patch_3"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(3, reader1)
                                    End With
                                End If

                            Case "Patch_4"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(4, reader1)
                                    End With
                                End If

                            Case "Patch_5"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(5, reader1)
                                    End With
                                End If


                            Case "Patch_6"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(6, reader1)
                                    End With
                                End If

                            Case "Patch_7"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(7, reader1)
                                    End With
                                End If


                            Case "Patch_8"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(8, reader1)
                                    End With
                                End If


                            Case "Patch_9"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(9, reader1)
                                    End With
                                End If


                            Case "Patch_10"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(10, reader1)
                                    End With
                                End If


                            Case "Patch_11"
                                If Me.ProtVersion = 16 Then
                                    With reader1
                                        GetPatchFromXML(11, reader1)
                                    End With
                                End If

                            Case Else
                                Exit Select
                        End Select
                End Select
            End While
        Catch ex As System.NullReferenceException
            ' Both handlers log, show the same invalid-file message and return what was gathered
            ' so far. Ports already applied keep their new values, and xml_ok may already be True,
            ' so callers cannot treat xml_ok as proof of a complete load.
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x30158: " & ex.ToString)
            MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)
            Return _returnstructure
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x30159: " & ex.ToString)
            MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)
            Return _returnstructure
        Finally
            ' Runs on each of these exits, including the Returns inside the handlers, so the file
            ' handle is released even after a failed load.
            reader1.Close()
        End Try
        Return _returnstructure

    End Function

    ''' <summary>
    ''' Reads one Patch_n element by attribute position: DateTime, Projectname, Targetslot,
    ''' PatchEntry, the order Write_XML_Entry writes them. The twelve-slot array is created on first
    ''' use, so nr must be 0 to 11.
    ''' </summary>
    Public Sub GetPatchFromXML(ByVal nr As Int16, ByVal xr As Xml.XmlReader)
        If valPatch Is Nothing Then ReDim valPatch(11)
        ' A DateTime or Targetslot that cannot be converted throws out of this method into
        ' GetXML's handler. Only the Base64 decode is guarded here.
        valPatch(nr).datetime = CType(xr.GetAttribute(0).ToString, Long)
        valPatch(nr).projectname = xr.GetAttribute(1).ToString
        valPatch(nr).targetslot = xr.GetAttribute(2).ToString
        Try
            valPatch(nr).patch_entry = System.Convert.FromBase64String(xr.GetAttribute(3).ToString)
        Catch ex As System.NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException N32537: " & ex.ToString)
            ' ReDim with upper bound -1 leaves a zero-length array, so a bad PatchEntry still
            ' leaves an empty entry rather than Nothing.
            ReDim valPatch(nr).patch_entry(-1)
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception N31480: " & ex.ToString)
            ReDim valPatch(nr).patch_entry(-1)
        End Try
    End Sub

    ''' <summary>
    ''' Reads patch slot number slot from the device selected in MainForm.TreeView1 and packs it
    ''' into a PatchReplyStruct. The reply arrives in MainForm.AktPatchProt, which is cleared,
    ''' requested through Run_PatchRead and polled. One retry follows a timeout.
    ''' </summary>
    Public Function GetPatch(ByVal slot As Int16) As PatchReplyStruct
        ' These defaults are returned unchanged when no answer arrives: 1024 zero bytes, an empty
        ' project name, slot 0 and time 0.
        Dim patchreply As New PatchReplyStruct
        ReDim patchreply.patch_entry(1023)
        patchreply.projectname = String.Empty
        patchreply.targetslot = 0
        patchreply.datetime = 0
        Dim dest As String
        Dim projektname As String
        Dim destaddr As IPAddress
        ' The target comes from the tree selection, not from this object. The parent node's Tag,
        ' or the node's own when it has no parent, must be an ArtReply, and its first child's Tag
        ' a DALDARELReply. Without a selected node this throws.
        If MainForm.TreeView1.SelectedNode.Parent IsNot Nothing Then
            dest = CType(MainForm.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).IP.ToString
            projektname = CType(MainForm.TreeView1.SelectedNode.Parent.Tag, ArtReply).Shortname.ToString
            destaddr = CType(MainForm.TreeView1.SelectedNode.Parent.Tag, ArtReply).LocalIP
        Else
            dest = CType(MainForm.TreeView1.SelectedNode.Nodes(0).Tag, DALDARELReply).IP.ToString
            projektname = CType(MainForm.TreeView1.SelectedNode.Tag, ArtReply).Shortname.ToString
            destaddr = CType(MainForm.TreeView1.SelectedNode.Tag, ArtReply).LocalIP
        End If
        ' Clearing AktPatchProt before the request means a later non-Nothing value is a fresh
        ' answer, not a leftover from an earlier read.
        MainForm.AktPatchProt = Nothing
        MainForm.Run_PatchRead(dest, slot, destaddr)
        Dim start As Long = Helper.CCoreHelper.MyTimer
        ' Application.DoEvents keeps window messages processed while this method waits on the UI
        ' thread. The loop ends on an answer or once MyTimer has advanced by more than 1 from
        ' start.
        Do
            Application.DoEvents()
            If MainForm.AktPatchProt IsNot Nothing Then
                Exit Do
            End If
            If Helper.CCoreHelper.MyTimer > start + 1 Then
                Exit Do
            End If
        Loop
        ' A second request follows a first timeout, with a fresh start time. After that the method
        ' gives up and returns the defaults.
        If MainForm.AktPatchProt Is Nothing Then
            MainForm.Run_PatchRead(dest, slot, destaddr)
            start = Helper.CCoreHelper.MyTimer
            Do
                Application.DoEvents()
                If MainForm.AktPatchProt IsNot Nothing Then
                    Exit Do
                End If
                If Helper.CCoreHelper.MyTimer > start + 1 Then
                    Exit Do
                End If
            Loop
        End If
        ' From here on AktPatchProt is known to hold an answer, so its Entry array is read for all
        ' 512 positions.
        If MainForm.AktPatchProt Is Nothing Then
            Return patchreply
        End If
        patchreply.datetime = MainForm.AktPatchProt.Date_and_Time
        patchreply.projectname = MainForm.AktPatchProt.ProjectName
        patchreply.targetslot = MainForm.AktPatchProt.SlotNumber
        ' Each of the 512 entries becomes a 16-bit address. The low 4 bits of Src_Buffer go to
        ' bits 12 to 15, the low 10 bits of Src_Position to bits 0 to 9, and bits 10 and 11 stay
        ' 0. Buffer 3 and position 100 give &H3000 Or &H64 = &H3064. Entry j fills bytes 2j and 2j
        ' + 1.
        Dim adresse(511) As Integer
        Dim i As Integer = 0
        For j As Integer = 0 To 511
            Dim buffer As Integer = MainForm.AktPatchProt.Entry(j).Src_Buffer
            Dim platz As Integer = MainForm.AktPatchProt.Entry(j).Src_Position
            ' The masks drop higher bits. Buffer 19 (&H13) is packed as 3, and position 1030
            ' (&H406) as 6.
            buffer = (buffer And &HF) << 12
            platz = platz And &H3FF
            adresse(j) = buffer Or platz
            ' The vbLoByte result is stored first and the vbHiByte result second, and i advances
            ' by two per entry, so all 1024 bytes are filled in order.
            patchreply.patch_entry(i) = vbLoByte(adresse(j))
            i += 1
            patchreply.patch_entry(i) = vbHiByte(adresse(j))
            i += 1
        Next
        Return patchreply
    End Function
    ''' <summary>
    ''' Copies one port element's attributes into the existing port object at index nr, reading them
    ''' by position, not by name. The attribute order must therefore match Write_XML_Entry exactly.
    ''' The type of newprotversion picks the layout: Boolean True for protocol 16, Boolean False for
    ''' protocol 15, Integer for protocol 17. Any other type does nothing.
    ''' </summary>
    Public Sub GetRMPort(ByVal nr As Int16, ByVal xr As Xml.XmlReader, ByVal newprotversion As Object)
        ' Rebuilt from the header bytes on each call. It decides between the MG and RM variants of
        ' the merge mode and timing fields, the same choice Write_XML_Entry makes through the OEM
        ' property.
        Dim portoem As OEM = valOemHi * 256 + valOem
        If TypeOf newprotversion Is Boolean Then
            If newprotversion = True Then
                ' Protokoll 16
                valMPRMPort_2(nr).DMXConfig = CType(Val(xr.GetAttribute(0).ToString), DMX_Config)
                valMPRMPort_2(nr).DMXOutTimeout = Val(xr.GetAttribute(1).ToString)
                valMPRMPort_2(nr).DMXOutSubnet = Val(xr.GetAttribute(2).ToString)
                valMPRMPort_2(nr).DMXOutUniverse = Val(xr.GetAttribute(3).ToString)
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                    valMPRMPort_2(nr).DMXOutMergemodeMG = CType(Val(xr.GetAttribute(4).ToString), merge_Mode_MG2)
                Else
                    valMPRMPort_2(nr).DMXOutMergemodeRM = CType(Val(xr.GetAttribute(4).ToString), merge_Mode_RM)
                End If
                valMPRMPort_2(nr).DMXOutMode = CType(Val(xr.GetAttribute(5).ToString), off_hold_backup)
                valMPRMPort_2(nr).DMXOutStartcode = Val(xr.GetAttribute(6).ToString)
                valMPRMPort_2(nr).DMXOutProt_len = Val(xr.GetAttribute(7).ToString)
                ' A stored break length of 0 means the default 200, kept as the text "200 µs" for
                ' the master-gate OEM. Nonzero values are taken as given. MG fields hold text with
                ' a " µs" suffix, which Write_XML_Entry strips again through Val.
                If Val(xr.GetAttribute(8).ToString) = 0 Then
                    If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                        valMPRMPort_2(nr).DMXOutBreak_lengthMG = "200 µs"
                    Else
                        valMPRMPort_2(nr).DMXOutBreak_lengthRM.Value = 200
                    End If
                Else
                    If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                        valMPRMPort_2(nr).DMXOutBreak_lengthMG = xr.GetAttribute(8).ToString & " µs"
                    Else
                        valMPRMPort_2(nr).DMXOutBreak_lengthRM.Value = Val(xr.GetAttribute(8).ToString)
                    End If
                End If
                ' The same rule applies to the mark after break: 0 becomes 20, or "20 µs" for the
                ' master-gate OEM.
                If Val(xr.GetAttribute(9).ToString) = 0 Then
                    If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                        valMPRMPort_2(nr).DMXOutMAB_lengthMG = "20 µs"
                    Else
                        valMPRMPort_2(nr).DMXOutMAB_lengthRM.Value = 20
                    End If
                Else
                    If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                        valMPRMPort_2(nr).DMXOutMAB_lengthMG = xr.GetAttribute(9).ToString & " µs"
                    Else
                        valMPRMPort_2(nr).DMXOutMAB_lengthRM.Value = Val(xr.GetAttribute(9).ToString)
                    End If
                End If
                ' MBB and MBSL have no zero default. For the master-gate OEM the MBB text gets the
                ' unit suffix, while MBSL is stored as the bare attribute text.
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                    valMPRMPort_2(nr).DMXOutMBB_lengthMG = xr.GetAttribute(10).ToString & " µs"
                    valMPRMPort_2(nr).DMXOutMBSL_lengthMG = xr.GetAttribute(11).ToString
                Else
                    valMPRMPort_2(nr).DMXOutMBB_lengthRM.Value = Val(xr.GetAttribute(10).ToString)
                    valMPRMPort_2(nr).DMXOutMBSL_lengthRM.Value = Val(xr.GetAttribute(11).ToString)
                End If
                ' Attributes 12 to 15 are the four timing multipliers, and 16 to 20 the DMX input
                ' timeout, transmit subnet, line, priority and input mode.
                valMPRMPort_2(nr).Break_mult = Val(xr.GetAttribute(12).ToString)
                valMPRMPort_2(nr).MAB_mult = Val(xr.GetAttribute(13).ToString)
                valMPRMPort_2(nr).MBB_mult = Val(xr.GetAttribute(14).ToString)
                valMPRMPort_2(nr).MBSL_mult = Val(xr.GetAttribute(15).ToString)
                valMPRMPort_2(nr).DMXInTimeout = Val(xr.GetAttribute(16).ToString)
                valMPRMPort_2(nr).DMXInTX_Subnet = Val(xr.GetAttribute(17).ToString)
                valMPRMPort_2(nr).DMXInTX_Ethline = Val(xr.GetAttribute(18).ToString)
                valMPRMPort_2(nr).DMXInTX_Priority = Val(xr.GetAttribute(19).ToString)
                valMPRMPort_2(nr).DMXInMode = CType(Val(xr.GetAttribute(20).ToString), off_buffer_direct)
                '
                ' DALDAREL V5.1 Rev 3 verändert die Attribute 21 bis 23, so dass Import der xml-Datei nicht funktioniert
                ' Lösung: Try Catch sowie maximale Kompabilität durch neue Attribute 24..  
                Try
                    ' Attributes 21 to 23 are the RDM output, discovery and input switches. If any
                    ' of them cannot be read, either handler switches all three off and shows a
                    ' short pink notice naming the port. The rest of the port has already been
                    ' applied.
                    valMPRMPort_2(nr).RDMOut_Enable = Val(xr.GetAttribute(21).ToString)
                    valMPRMPort_2(nr).RDM_Discovery_Enable = Val(xr.GetAttribute(22).ToString)
                    valMPRMPort_2(nr).RDMIn_Enable = Val(xr.GetAttribute(23).ToString)
                Catch ex As System.NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x301D5: " & ex.ToString)
                    valMPRMPort_2(nr).RDMOut_Enable = onoff.off
                    valMPRMPort_2(nr).RDMIn_Enable = onoff.off
                    valMPRMPort_2(nr).RDM_Discovery_Enable = onoff.off
                    Call Helper.CCoreHelper.Info("Port " & nr.ToString & ": " & My.Resources.Strings.Str_Veraltete_Parameterdatei_einige_Parameter_fehlen, 500, Drawing.Color.Pink)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x301D6: " & ex.ToString)
                    valMPRMPort_2(nr).RDMOut_Enable = onoff.off
                    valMPRMPort_2(nr).RDMIn_Enable = onoff.off
                    valMPRMPort_2(nr).RDM_Discovery_Enable = onoff.off
                    Call Helper.CCoreHelper.Info("Port " & nr.ToString & ": " & My.Resources.Strings.Str_Veraltete_Parameterdatei_einige_Parameter_fehlen, 500, Drawing.Color.Pink)
                End Try
            Else
                ' Protokoll 15
                valMPRMPort(nr).Config = CType(Val(xr.GetAttribute(0).ToString), DMX_Config)
                valMPRMPort(nr).DMXTimeout = Val(xr.GetAttribute(1).ToString)
                valMPRMPort(nr).RX_Subnet = Val(xr.GetAttribute(2).ToString)
                valMPRMPort(nr).RX_Ethline = Val(xr.GetAttribute(3).ToString)
                valMPRMPort(nr).Mergemode = CType(Val(xr.GetAttribute(4).ToString), merge_Mode_RM)
                valMPRMPort(nr).TX_Subnet = Val(xr.GetAttribute(5).ToString)
                valMPRMPort(nr).TX_Ethline = Val(xr.GetAttribute(6).ToString)
                valMPRMPort(nr).TX_Priority = Val(xr.GetAttribute(7).ToString)
                valMPRMPort(nr).Startcode = Val(xr.GetAttribute(8).ToString)
                valMPRMPort(nr).Prot_len = Val(xr.GetAttribute(9).ToString)
                valMPRMPort(nr).Break_length.Value = Val(xr.GetAttribute(10).ToString)
                valMPRMPort(nr).MAB_length.Value = Val(xr.GetAttribute(11).ToString)
                valMPRMPort(nr).MBB_length.Value = Val(xr.GetAttribute(12).ToString)
                valMPRMPort(nr).MBSL_length.Value = Val(xr.GetAttribute(13).ToString)
                valMPRMPort(nr).Break_mult = Val(xr.GetAttribute(14).ToString)
                valMPRMPort(nr).MAB_mult = Val(xr.GetAttribute(15).ToString)
                valMPRMPort(nr).MBB_mult = Val(xr.GetAttribute(16).ToString)
                valMPRMPort(nr).MBSL_mult = Val(xr.GetAttribute(17).ToString)
                Try
                    ' Attributes 18 and 19 are the RDM switches. Files without them still load,
                    ' with both switches off and a notice.
                    valMPRMPort(nr).RDM_Enable = Val(xr.GetAttribute(18).ToString)
                    valMPRMPort(nr).RDM_Discovery_Enable = Val(xr.GetAttribute(19).ToString)
                Catch ex As System.NullReferenceException
                    Helper.CCoreHelper.DebugPrint("NullReferenceException 0x3015A: " & ex.ToString)
                    valMPRMPort(nr).RDM_Enable = onoff.off
                    valMPRMPort(nr).RDM_Discovery_Enable = onoff.off
                    Call Helper.CCoreHelper.Info("Port " & nr.ToString & ": " & My.Resources.Strings.Str_Veraltete_Parameterdatei_einige_Parameter_fehlen, 500, Drawing.Color.Pink)
                Catch ex As Exception
                    Helper.CCoreHelper.DebugPrint("Exception 0x3015B: " & ex.ToString)
                    valMPRMPort(nr).RDM_Enable = onoff.off
                    valMPRMPort(nr).RDM_Discovery_Enable = onoff.off
                    Call Helper.CCoreHelper.Info("Port " & nr.ToString & ": " & My.Resources.Strings.Str_Veraltete_Parameterdatei_einige_Parameter_fehlen, 500, Drawing.Color.Pink)
                End Try
            End If

        ElseIf TypeOf newprotversion Is Integer Then
            'Protokoll 17
            valMPRMPort_Prot17(nr).DMXConfig = CType(Val(xr.GetAttribute(0).ToString), DMX_Config)
            ' The protocol-17 layout has no local handler. A missing or malformed attribute among
            ' the 36 throws into GetXML's handler, which stops loading the remaining elements.
            valMPRMPort_Prot17(nr).DMXOutTimeout = Val(xr.GetAttribute(1).ToString)
            valMPRMPort_Prot17(nr).DMXOutMode = Val(xr.GetAttribute(2).ToString)
            valMPRMPort_Prot17(nr).DMXOutStartcode = Val(xr.GetAttribute(3).ToString)
            ' Break (attribute 4) and MAB (attribute 5) are stored only for OEMs other than the
            ' master-gate one, again with 0 meaning 200 and 20. For the master-gate OEM both are
            ' read and the port keeps its previous values.
            If Val(xr.GetAttribute(4).ToString) = 0 Then
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                Else
                    valMPRMPort_Prot17(nr).DMXOutBreak_lengthRM.Value = 200
                End If
            Else
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                Else
                    valMPRMPort_Prot17(nr).DMXOutBreak_lengthRM.Value = Val(xr.GetAttribute(4).ToString)
                End If
            End If
            If Val(xr.GetAttribute(5).ToString) = 0 Then
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                Else
                    valMPRMPort_Prot17(nr).DMXOutMAB_lengthRM.Value = 20
                End If
            Else
                If portoem.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                Else
                    valMPRMPort_Prot17(nr).DMXOutMAB_lengthRM.Value = Val(xr.GetAttribute(5).ToString)
                End If
            End If
            valMPRMPort_Prot17(nr).DMXOutMBB_lengthRM.Value = Val(xr.GetAttribute(6).ToString)
            valMPRMPort_Prot17(nr).DMXOutMBSL_lengthRM.Value = Val(xr.GetAttribute(7).ToString)
            valMPRMPort_Prot17(nr).Break_mult = Val(xr.GetAttribute(8).ToString)
            valMPRMPort_Prot17(nr).MAB_mult = Val(xr.GetAttribute(9).ToString)
            valMPRMPort_Prot17(nr).MBB_mult = Val(xr.GetAttribute(10).ToString)
            valMPRMPort_Prot17(nr).MBSL_mult = Val(xr.GetAttribute(11).ToString)
            valMPRMPort_Prot17(nr).DMXOutProt_len = Val(xr.GetAttribute(12).ToString)
            ' Attributes 13 to 27 hold the fifteen output universes, so attribute 13 + k feeds
            ' DMXOutUniverse(k). The merge value follows at 28, and the input timeout,
            ' network-transmit settings and RDM switches at 29 to 35.
            For UniverseCount As Int16 = 0 To 14
                valMPRMPort_Prot17(nr).DMXOutUniverse(UniverseCount) = Val(xr.GetAttribute(13 + UniverseCount).ToString)
            Next
            valMPRMPort_Prot17(nr).DMXOutMerge.DMXOutMerge = Val(xr.GetAttribute(28).ToString)
            valMPRMPort_Prot17(nr).DMXInTimeout = Val(xr.GetAttribute(29).ToString)
            valMPRMPort_Prot17(nr).NetTXUniverse = Val(xr.GetAttribute(30).ToString)
            valMPRMPort_Prot17(nr).NetTXPriority = Val(xr.GetAttribute(31).ToString)
            valMPRMPort_Prot17(nr).NetTXMode = Val(xr.GetAttribute(32).ToString)
            valMPRMPort_Prot17(nr).RDMOut_Enable = Val(xr.GetAttribute(33).ToString)
            valMPRMPort_Prot17(nr).RDM_Discovery_Enable = Val(xr.GetAttribute(34).ToString)
            valMPRMPort_Prot17(nr).RDMIn_Enable = Val(xr.GetAttribute(35).ToString)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Writes one value as an XML element, choosing the layout by the runtime type of wert. Select
    ''' Case True runs the first branch whose TypeOf test holds. Port elements are named
    ''' ElementString_ plus the port's Number + 1, patch elements by target slot, and any other
    ''' value becomes a single attribute named string. Attribute values reach WriteAttributeString
    ''' through implicit conversion to String.
    ''' </summary>
    Private Sub Write_XML_Entry(ByVal TW As Xml.XmlTextWriter, ByVal ElementString As String, ByVal wert As Object)

        Select Case True
            Case TypeOf wert Is LSSMPRMPort_Prot17
                ' This order is the positional contract for GetRMPort's protocol-17 branch.
                ' Attribute 0 is config; 1 to 3 are timeout, mode and start code; 4 to 7 the
                ' lengths; 8 to 11 the multipliers; 12 the protocol length; 13 to 27 the
                ' universes; 28 merge; and 29 to 35 the input, network and RDM settings.
                TW.WriteStartElement(ElementString & "_" & (CType(wert, LSSMPRMPort_Prot17).Number + 1).ToString)
                ' Enum values pass through CByte, so they are written as numbers, which GetRMPort
                ' converts back with Val.
                TW.WriteAttributeString("DMXConfig", CByte(CType(wert, LSSMPRMPort_Prot17).DMXConfig))
                TW.WriteAttributeString("DMXOutTimeout", CType(wert, LSSMPRMPort_Prot17).DMXOutTimeout)
                TW.WriteAttributeString("DMXOutMode", CByte(CType(wert, LSSMPRMPort_Prot17).DMXOutMode))
                TW.WriteAttributeString("DMXOutStartcode", CType(wert, LSSMPRMPort_Prot17).DMXOutStartcode)
                TW.WriteAttributeString("DMXOutBreak_lengthRM", CType(wert, LSSMPRMPort_Prot17).DMXOutBreak_lengthRM.Value)
                TW.WriteAttributeString("DMXOutMAB_lengthRM", CType(wert, LSSMPRMPort_Prot17).DMXOutMAB_lengthRM.Value)
                TW.WriteAttributeString("DMXOutMBB_lengthRM", CType(wert, LSSMPRMPort_Prot17).DMXOutMBB_lengthRM.Value)
                TW.WriteAttributeString("DMXOutMBSL_lengthRM", CType(wert, LSSMPRMPort_Prot17).DMXOutMBSL_lengthRM.Value)
                TW.WriteAttributeString("Break_mult", CByte(CType(wert, LSSMPRMPort_Prot17).Break_mult))
                TW.WriteAttributeString("MAB_mult", CByte(CType(wert, LSSMPRMPort_Prot17).MAB_mult))
                TW.WriteAttributeString("MBB_mult", CByte(CType(wert, LSSMPRMPort_Prot17).MBB_mult))
                TW.WriteAttributeString("MBSL_mult", CByte(CType(wert, LSSMPRMPort_Prot17).MBSL_mult))
                TW.WriteAttributeString("DMXOutProt_len", CType(wert, LSSMPRMPort_Prot17).DMXOutProt_len)
                For UniverseCount As Int16 = 0 To 14
                    TW.WriteAttributeString("DMXOutUniverse_" & UniverseCount.ToString, CType(wert, LSSMPRMPort_Prot17).DMXOutUniverse(UniverseCount))
                Next
                TW.WriteAttributeString("DMXOutMergemode", CType(wert, LSSMPRMPort_Prot17).DMXOutMerge.DMXOutMerge)
                TW.WriteAttributeString("DMXInTimeout", CType(wert, LSSMPRMPort_Prot17).DMXInTimeout)
                TW.WriteAttributeString("NetTXUniverse", CType(wert, LSSMPRMPort_Prot17).NetTXUniverse)
                TW.WriteAttributeString("NetTXPriority", CType(wert, LSSMPRMPort_Prot17).NetTXPriority)
                TW.WriteAttributeString("NetTXMode", CByte(CType(wert, LSSMPRMPort_Prot17).NetTXMode))
                TW.WriteAttributeString("RDMOut_Enable", CByte(CType(wert, LSSMPRMPort_Prot17).RDMOut_Enable))
                TW.WriteAttributeString("RDM_Discovery_Enable", CByte(CType(wert, LSSMPRMPort_Prot17).RDM_Discovery_Enable))
                TW.WriteAttributeString("RDMIn_Enable", CByte(CType(wert, LSSMPRMPort_Prot17).RDMIn_Enable))
                TW.WriteEndElement()

            Case TypeOf wert Is LSSMPRMPort_Prot17_MG1
                ' MG1 ports use their own, shorter layout, without timing lengths, multipliers or
                ' RDM switches.
                TW.WriteStartElement(ElementString & "_" & (CType(wert, LSSMPRMPort_Prot17_MG1).Number + 1).ToString)
                TW.WriteAttributeString("DMXConfigMG1", CByte(CType(wert, LSSMPRMPort_Prot17_MG1).DMXConfigMG1))
                TW.WriteAttributeString("DMXOutTimeout", CType(wert, LSSMPRMPort_Prot17_MG1).DMXOutTimeout)
                TW.WriteAttributeString("DMXOutMode", CByte(CType(wert, LSSMPRMPort_Prot17_MG1).DMXOutMode))
                TW.WriteAttributeString("DMXOutStartcode", CType(wert, LSSMPRMPort_Prot17_MG1).DMXOutStartcode)
                For UniverseCount As Int16 = 0 To 14
                    TW.WriteAttributeString("DMXOutUniverse_" & UniverseCount.ToString, CType(wert, LSSMPRMPort_Prot17_MG1).DMXOutUniverse(UniverseCount))
                Next
                ' The MG1 merge attribute is written only when the OEM is not
                ' OemDaldarelMasterGate, so the attribute count differs between OEMs.
                If Me.OEM.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                Else
                    ' Only this one attribute depends on the OEM. The following attributes shift
                    ' position between OEMs, so any positional reader would have to branch on the
                    ' OEM in the same way.
                    TW.WriteAttributeString("DMXOutMergemodeMG1", CType(wert, LSSMPRMPort_Prot17_MG1).DMXOutMergeMG1.DMXOutMergeMG1)
                End If
                TW.WriteAttributeString("DMXInTimeout", CType(wert, LSSMPRMPort_Prot17_MG1).DMXInTimeout)
                TW.WriteAttributeString("NetTXUniverse", CType(wert, LSSMPRMPort_Prot17_MG1).NetTXUniverse)
                TW.WriteAttributeString("NetTXPriority", CType(wert, LSSMPRMPort_Prot17_MG1).NetTXPriority)
                TW.WriteAttributeString("NetTXMode", CByte(CType(wert, LSSMPRMPort_Prot17_MG1).NetTXMode))
                TW.WriteEndElement()

            Case TypeOf wert Is LSSMPRMPort
                ' This branch reads wert through late binding, so it depends on Option Strict
                ' being off. Its order is the protocol-15 contract that GetRMPort reads by
                ' position.
                TW.WriteStartElement(ElementString & "_" & (wert.Number + 1).ToString)
                TW.WriteAttributeString("Config", CByte(wert.Config))
                TW.WriteAttributeString("DMXTimeout", CByte(wert.DMXTimeout))
                TW.WriteAttributeString("RX_Subnet", CInt(wert.RX_Subnet))
                TW.WriteAttributeString("RX_Ethline", CInt(wert.RX_Ethline))
                TW.WriteAttributeString("Mergemode", CInt(wert.Mergemode))
                TW.WriteAttributeString("TX_Subnet", CInt(wert.TX_Subnet))
                TW.WriteAttributeString("TX_Ethline", CInt(wert.TX_Ethline))
                TW.WriteAttributeString("TX_Priority", CInt(wert.TX_Priority))
                TW.WriteAttributeString("Startcode", CByte(wert.Startcode))
                TW.WriteAttributeString("Prot_len", CInt(wert.Prot_len))
                TW.WriteAttributeString("Break_length", CInt(wert.Break_length.Value))
                TW.WriteAttributeString("MAB_length", CInt(wert.MAB_length.Value))
                TW.WriteAttributeString("MBB_length", CInt(wert.MBB_length.Value))
                TW.WriteAttributeString("MBSL_length", CInt(wert.MBSL_length.Value))
                TW.WriteAttributeString("Break_mult", CByte(wert.Break_mult))
                TW.WriteAttributeString("MAB_mult", CByte(wert.MAB_mult))
                TW.WriteAttributeString("MBB_mult", CByte(wert.MBB_mult))
                TW.WriteAttributeString("MBSL_mult", CByte(wert.MBSL_mult))
                TW.WriteAttributeString("RDM_Enable", CByte(wert.RDM_Enable))
                TW.WriteAttributeString("RDM_Discovery_Enable", CByte(wert.RDM_Discovery_Enable))
                TW.WriteEndElement()

            Case TypeOf wert Is LSSMPRMPort_2

                ' This order matches GetRMPort's protocol-16 branch. Merge mode and the four
                ' timing fields switch between MG and RM variants on the OEM property. The MG
                ' timing texts lose their unit through Val, so "200 µs" is written as 200.
                TW.WriteStartElement(ElementString & "_" & (CType(wert, LSSMPRMPort_2).Number + 1).ToString)
                TW.WriteAttributeString("DMXConfig", CByte(CType(wert, LSSMPRMPort_2).DMXConfig))
                TW.WriteAttributeString("DMXOutTimeout", CType(wert, LSSMPRMPort_2).DMXOutTimeout)
                TW.WriteAttributeString("DMXOutSubnet", CType(wert, LSSMPRMPort_2).DMXOutSubnet)
                TW.WriteAttributeString("DMXOutUniverse", CType(wert, LSSMPRMPort_2).DMXOutUniverse)
                ' The OEM property recombines the header bytes on each call. The same OEM
                ' therefore picks the same variant here and in GetRMPort.
                If Me.OEM.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                    TW.WriteAttributeString("DMXOutMergemodeMG", CInt(CType(wert, LSSMPRMPort_2).DMXOutMergemodeMG))
                Else
                    TW.WriteAttributeString("DMXOutMergemodeRM", CInt(CType(wert, LSSMPRMPort_2).DMXOutMergemodeRM))
                End If
                TW.WriteAttributeString("DMXOutMode", CByte(CType(wert, LSSMPRMPort_2).DMXOutMode))
                TW.WriteAttributeString("DMXOutStartcode", CType(wert, LSSMPRMPort_2).DMXOutStartcode)
                TW.WriteAttributeString("DMXOutProt_len", CType(wert, LSSMPRMPort_2).DMXOutProt_len)
                If Me.OEM.Equals(Protocol.OEM.OemDaldarelMasterGate) Then
                    TW.WriteAttributeString("DMXOutBreak_lengthMG", CInt(Val(CType(wert, LSSMPRMPort_2).DMXOutBreak_lengthMG)))
                    TW.WriteAttributeString("DMXOutMAB_lengthMG", CInt(Val(CType(wert, LSSMPRMPort_2).DMXOutMAB_lengthMG)))
                    TW.WriteAttributeString("DMXOutMBB_lengthMG", CInt(Val(CType(wert, LSSMPRMPort_2).DMXOutMBB_lengthMG)))
                    TW.WriteAttributeString("DMXOutMBSL_lengthMG", CInt(Val(CType(wert, LSSMPRMPort_2).DMXOutMBSL_lengthMG)))
                Else
                    TW.WriteAttributeString("DMXOutBreak_lengthRM", CType(wert, LSSMPRMPort_2).DMXOutBreak_lengthRM.Value)
                    TW.WriteAttributeString("DMXOutMAB_lengthRM", CType(wert, LSSMPRMPort_2).DMXOutMAB_lengthRM.Value)
                    TW.WriteAttributeString("DMXOutMBB_lengthRM", CType(wert, LSSMPRMPort_2).DMXOutMBB_lengthRM.Value)
                    TW.WriteAttributeString("DMXOutMBSL_lengthRM", CType(wert, LSSMPRMPort_2).DMXOutMBSL_lengthRM.Value)

                End If
                TW.WriteAttributeString("Break_mult", CByte(CType(wert, LSSMPRMPort_2).Break_mult))
                TW.WriteAttributeString("MAB_mult", CByte(CType(wert, LSSMPRMPort_2).MAB_mult))
                TW.WriteAttributeString("MBB_mult", CByte(CType(wert, LSSMPRMPort_2).MBB_mult))
                TW.WriteAttributeString("MBSL_mult", CByte(CType(wert, LSSMPRMPort_2).MBSL_mult))
                TW.WriteAttributeString("DMXInTimeout", CType(wert, LSSMPRMPort_2).DMXInTimeout)
                TW.WriteAttributeString("DMXInTX_Subnet", CType(wert, LSSMPRMPort_2).DMXInTX_Subnet)
                TW.WriteAttributeString("DMXInTX_Ethline", CType(wert, LSSMPRMPort_2).DMXInTX_Ethline)
                TW.WriteAttributeString("DMXInTX_Priority", CType(wert, LSSMPRMPort_2).DMXInTX_Priority)
                TW.WriteAttributeString("DMXInMode", CByte(CType(wert, LSSMPRMPort_2).DMXInMode))
                TW.WriteAttributeString("RDMOut_Enable", CByte(CType(wert, LSSMPRMPort_2).RDMOut_Enable))
                TW.WriteAttributeString("RDM_Discovery_Enable", CByte(CType(wert, LSSMPRMPort_2).RDM_Discovery_Enable))
                TW.WriteAttributeString("RDMIn_Enable", CByte(CType(wert, LSSMPRMPort_2).RDMIn_Enable))
                TW.WriteEndElement()

            Case TypeOf wert Is Protocol.LSSMPRMReply.PatchReplyStruct
                ' The element name uses targetslot directly, so slot 5 becomes Patch_5. The
                ' default from an unanswered GetPatch becomes Patch_0, and several such slots
                ' produce repeated Patch_0 elements.
                TW.WriteStartElement(ElementString & "_" & CType(wert, PatchReplyStruct).targetslot.ToString)
                TW.WriteAttributeString("DateTime", CType(wert, PatchReplyStruct).datetime.ToString)
                ' NUL padding in the project name becomes spaces and is then trimmed, since XML
                ' attribute text cannot carry NUL characters.
                TW.WriteAttributeString("Projectname", CType(wert, PatchReplyStruct).projectname.Replace(vbNullChar, " ").Trim)
                TW.WriteAttributeString("Targetslot", CType(wert, PatchReplyStruct).targetslot)
                ' PatchEntry carries the packed bytes as Base64 (1024 bytes from GetPatch), which
                ' GetPatchFromXML decodes back.
                TW.WriteAttributeString("PatchEntry", System.Convert.ToBase64String(CType(wert, PatchReplyStruct).patch_entry))
                TW.WriteEndElement()
            Case Else
                ' The fallback writes CStr of wert. MakeXML uses it for the OEM value, whose
                ' attribute GetXML reads at position 0.
                TW.WriteStartElement(ElementString)
                TW.WriteAttributeString("string", CStr(wert))
                TW.WriteEndElement()
        End Select
    End Sub

    Public Function prepare_to_parse(ByVal ip As String) As String
        If ip Is Nothing Then
            Return "0.0.0.0"
        End If
        If ip.StartsWith("XML") Then
            Return "0.0.0.0"
        End If
        ' The input must have at least four dot-separated parts, because the result indexes parts
        ' 0 to 3. Any further parts are cleaned but dropped from the result.
        Dim IPBytes() As String = ip.Split(".")
        For i As Int16 = 0 To CShort(IPBytes.Length - 1)
            If IPBytes(i).StartsWith("0") Then
                IPBytes(i) = IPBytes(i).Substring(1)
            End If
            If IPBytes(i).StartsWith("0") Then
                IPBytes(i) = IPBytes(i).Substring(1)
            End If
            If IPBytes(i) = "" Then
                IPBytes(i) = "0"
            End If
        Next
        Return IPBytes(0) & "." & IPBytes(1) & "." & IPBytes(2) & "." & IPBytes(3)
    End Function

    ''' <summary>
    ''' Serialises the ports of the object in node.Tag into one UDP packet and sends it to port 6454
    ''' of the destination. The layout is chosen by this object's ProtVersion and Revision, while
    ''' the values come from the tag object, so both must describe the same device. Returns True
    ''' when packing and the send loop finish without an exception.
    ''' </summary>
    Public Function Send(ByVal node As TreeNode, ByVal dest As Object, ByVal report As Boolean, ByVal modus As Int16) As Boolean
        Dim sendData(1500) As Byte
        Dim datalen As Int32 = 0
        Dim destaddr As String = Nothing
        Dim destaddr1 As IPAddress
        Dim retval As Boolean = False
        Dim rm As LSSMPRMReply
        rm = TryCast(node.Tag, Protocol.LSSMPRMReply)
        ' Without a tag of this type the method leaves at once. It returns False, the default of
        ' its Boolean result, because Send is never assigned on this path.
        If rm Is Nothing Then
            Call Helper.CCoreHelper.DebugPrint("Error 0x301B3: no LSSMPRMData")
            Call Helper.CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Drawing.Color.LightPink)
            Exit Function
        End If

        ' Aufbau des Headers
        'Kopfdaten  Byteanzahl Bedeutung
        '   Art-Net     8         Null-Terminierte Kennung
        '   Opcode     2         Opcode
        '   V-Hi        2         Versionen der Struktur
        '   V-Low       2
        '   Bereich mit den Unterteilungen in DMX-Port und Herkunftsbereich
        '   Port        1         RM-Kopfdaten: Port 0..7 bzw. MG1: Fixwert 18
        '   Spare       1         8 fix
        '   OEM         2         Lichtsteuerung
        '   Protvers    1         Protokollversion der RM-Firmware in aufsteigender Folge
        '   Broadcast   1         
        '   Bereich DMX-Port
        '   Config      1         DMX_in/I-Prot-Out/Default-DMX-Out
        '   DMX Timeout 1         Timeout / Zeit, nach der bei Ausfall der DMX-Quelle Schwarz auf DMX-Port gelegt wird
        '   Subnet      2         Anfang der Subnetw./Byte
        '   Universe    2         Anfang der Universen/Byte 0=Universe 0, 1=Universe 1, 16=Universe 0 bzw. 0x0010=Universe 0 10=Universe 16
        '   Merge       2         Modus Merge-Einstellung beim Empfang von DMX-Daten (Wirksam erst nach einer RM-Neustart)
        '                         MG(1) und RM: 0  = HTP
        '                                       1  = LTP
        '                                       255= OFF (Default-Einstellung)
        '   Subnet      2         Subnetwort
        '   Universe    2         Anfang der Universen
        '   VPort-Config 1        Auswahl des Artnet-Ports auf dem RM/MG: 0  = Port A
        '                                                                 1  = Port B 
        '                                                                 255= Port "noIP-Port"  (Nur bei RM von Relevanz)
        '   Mode        1         Modus: Mode-Einstellung beim Empfang von DMX-Daten (Wirksam erst nach einem RM-Neustart)
        '                                1 : Port bei Timeout aktiv auf Backup
        '                                0 : Port bei Timeout auf Null schalten, setzen von Default-Daten (Wirksam erst nach einer RM-Neustart)
        '   Startcode   1         Startcode (00 Default) alle anderen: Nur-DMX
        '   Protokolllänge 2      Länge des ausgesendeten Protokolls (Default-Wert 1, Distributor 512)
        '   Breaklenght 1         Sendezeit des Startbits
        '   MAB         1         Sendezeit des Sendesymbols vom Startbit bis 1. Datenbit
        '   MBB         2         Sendezeit des Sendemtarkers von Ende Stopbit des vorangegangenen Bytes zum Beginn des Startbits
        '                                                             eines neuen Datenbytes
        '   MBSL        1         Sendezeit des Sendemarkers von Ende Stopbit des Datenbytes bis zum Beginn des darauffolgenden Startbits
        '                                                             eines neuen Datenbytes
        '   Zeitentsprechung    Normaler Dateneradius: 1, bis zu 255000 möglich 
        '   -> Breaklength-Wert aus dem Schemaauszug: z. B. 200*1=200us.
        '                                         mit Multiplikator 255 = 51ms. 
        '   Sendemodus  1         0x10 RDM DMX1 auf DMX16 (20 Seriell angeschlossen)
        '                         0x12 RDM Kommunikation mit Teilgeräten
        '                         0x14 RDM Statuskommunikatione (Alle Geräte)
        '                         0x24 DMX Ausgang mit vorherigem Entfernen eines Devices
        '                         0x20 DMX Ausgang enthält Minimalwerte (ASC) mit Entfernen Devicelogik, Reservierung von Adressen
        ' --------------------------------------


        'datalen wird durch die Funktion Send als Paketlänge festgesetzt
        Array.Copy(New Byte() {AscW("A"c), AscW("r"c), AscW("t"c), AscW("-"c), AscW("N"c), AscW("e"c), AscW("t"c), 0}, 0, sendData, 0, 8)
        ' The NUL-terminated ID fills bytes 0 to 7. This block fills 8 to 15: two fixed opcode
        ' bytes, then 0 and 14, two zero bytes, and the tag's OEM split at 14 (high) and 15 (low).
        ' Bytes 16 and 17 are set per protocol below, and port blocks start at 18.
        Array.Copy(New Byte() {&H5A, &H4C, 0, 14, 0, 0, vbHiByte(rm.OEM), vbLoByte(rm.OEM)}, 0, sendData, 8, 8)
        Select Case Me.ProtVersion

            Case 17
                ' Protocol 17 sets byte 16 to 0 and byte 17 to the tag's protocol version. Each
                ' port fills a 76-byte block at 18 + 76 * index, so port index 2 begins at byte
                ' 170.
                sendData.SetValue(Byte.Parse("0"), 16)
                sendData.SetValue(rm.ProtVersion, 17)
                ' Revision 51 packs the ten MG1 ports. The six block positions after them stay
                ' zero but are still sent, since datalen stays 1234.
                If Val(Me.Revision) = 51 Then
                    For offset As Int16 = 0 To 9
                        Dim config As Byte = 0
                        Dim confignowlan As Byte = 0
                        ' MG1 configs are translated into wire codes. physIN becomes 0 with the
                        ' input-flag byte set to 1, virtOUT becomes 2, and not_available and
                        ' physOUT take their DMX_Config values. An unlisted value leaves both
                        ' bytes at 0.
                        Select Case rm.RMPort_Prot17_MG1(offset).DMXConfigMG1
                            Case DMX_ConfigMG1.not_available
                                config = CType(DMX_Config.not_available, Byte)
                                confignowlan = 0
                            Case DMX_ConfigMG1.physIN
                                config = 0
                                confignowlan = 1
                            Case DMX_ConfigMG1.virtOUT
                                config = 2
                                confignowlan = 0
                            Case DMX_ConfigMG1.physOUT
                                config = CType(DMX_Config.physOUT, Byte)
                                confignowlan = 0
                        End Select
                        ' The switches go into the top bits of the config byte: RDM output into
                        ' bit 7 and discovery into bit 6. A switch value of 1 therefore adds &H80
                        ' or &H40 to the config code.
                        Dim rdmEnableout As Byte = CType(rm.RMPort_Prot17_MG1(offset).RDMOut_Enable << 7, Byte)
                        Dim rdmdiscovery As Byte = CType(rm.RMPort_Prot17_MG1(offset).RDM_Discovery_Enable << 6, Byte)
                        config = config Or rdmEnableout
                        config = config Or rdmdiscovery
                        ' Block offsets 0 to 3 are config, output timeout, output mode and start
                        ' code. Offsets 4 to 11 hold the four timing lengths, the vbHiByte result
                        ' before the vbLoByte result. Offsets 12 to 15 are the multipliers, and 16
                        ' and 17 the protocol length. Block bytes 18 and 19 are never written and
                        ' stay 0.
                        sendData.SetValue(config, 18 + 76 * offset)
                        sendData.SetValue(rm.RMPort_Prot17_MG1(offset).DMXOutTimeout, 19 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).DMXOutMode, Byte), 20 + 76 * offset)
                        sendData.SetValue(rm.RMPort_Prot17_MG1(offset).DMXOutStartcode, 21 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutBreak_lengthRM.Value), Byte), 22 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutBreak_lengthRM.Value), Byte), 23 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutMAB_lengthRM.Value), Byte), 24 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutMAB_lengthRM.Value), Byte), 25 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutMBB_lengthRM.Value), Byte), 26 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutMBB_lengthRM.Value), Byte), 27 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutMBSL_lengthRM.Value), Byte), 28 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutMBSL_lengthRM.Value), Byte), 29 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).Break_mult, Byte), 30 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).MAB_mult, Byte), 31 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).MBB_mult, Byte), 32 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).MBSL_mult, Byte), 33 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutProt_len), Byte), 34 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutProt_len), Byte), 35 + 76 * offset)
                        For i As Int16 = 0 To 14
                            ' The fifteen universes take two bytes each at block offsets 20 to 49,
                            ' that is absolute 38 + 2i + 76 * index. Block offsets 50 and 51 stay
                            ' 0.
                            sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).DMXOutUniverse(i)), Byte), 38 + i * 2 + 76 * offset)
                            sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).DMXOutUniverse(i)), Byte), 39 + i * 2 + 76 * offset)
                        Next
                        ' Merge configuration and patch flags take four bytes each at block
                        ' offsets 52 to 59, the byte_3 result first. Offsets 60 to 63 are explicit
                        ' zeros.
                        sendData.SetValue(CType(byte_3(rm.RMPort_Prot17_MG1(offset).DMXOutMergeMG1.DMXOutMergeMG1), Byte), 70 + 76 * offset)
                        sendData.SetValue(CType(byte_2(rm.RMPort_Prot17_MG1(offset).DMXOutMergeMG1.DMXOutMergeMG1), Byte), 71 + 76 * offset)
                        sendData.SetValue(CType(byte_1(rm.RMPort_Prot17_MG1(offset).DMXOutMergeMG1.DMXOutMergeMG1), Byte), 72 + 76 * offset)
                        sendData.SetValue(CType(byte_0(rm.RMPort_Prot17_MG1(offset).DMXOutMergeMG1.DMXOutMergeMG1), Byte), 73 + 76 * offset)
                        sendData.SetValue(CType(byte_3(rm.RMPort_Prot17_MG1(offset).DMXOutPatchFlags), Byte), 74 + 76 * offset)
                        sendData.SetValue(CType(byte_2(rm.RMPort_Prot17_MG1(offset).DMXOutPatchFlags), Byte), 75 + 76 * offset)
                        sendData.SetValue(CType(byte_1(rm.RMPort_Prot17_MG1(offset).DMXOutPatchFlags), Byte), 76 + 76 * offset)
                        sendData.SetValue(CType(byte_0(rm.RMPort_Prot17_MG1(offset).DMXOutPatchFlags), Byte), 77 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 78 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 79 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 80 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 81 + 76 * offset)
                        ' rdmEnableout is reused here for the RDM input switch. It goes into bit 7
                        ' of the input-config byte at block offset 64, combined with the flag from
                        ' the config translation.
                        rdmEnableout = CType(rm.RMPort_Prot17_MG1(offset).RDMIn_Enable << 7, Byte)
                        confignowlan = CByte(confignowlan Or rdmEnableout)
                        sendData.SetValue(confignowlan, 82 + 76 * offset)
                        ' Offsets 65 to 75 hold the input timeout, network-transmit mode, a zero
                        ' byte, universe and priority as high-low pairs, and four closing zeros.
                        ' That completes the 76-byte block.
                        sendData.SetValue(rm.RMPort_Prot17_MG1(offset).DMXInTimeout, 83 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17_MG1(offset).NetTXMode, Byte), 84 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 85 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).NetTXUniverse), Byte), 86 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).NetTXUniverse), Byte), 87 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17_MG1(offset).NetTXPriority), Byte), 88 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17_MG1(offset).NetTXPriority), Byte), 89 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 90 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 91 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 92 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 93 + 76 * offset)
                    Next
                Else
                    ' All other protocol-17 revisions pack sixteen general ports in the same block
                    ' layout. Here the config byte takes the DMX_Config value directly, and only
                    ' physIN sets the input flag.
                    For offset As Int16 = 0 To 15
                        Dim config As Byte = 0
                        Dim confignowlan As Byte = 0
                        Select Case rm.RMPort_Prot17(offset).DMXConfig
                            Case DMX_Config.not_available
                                config = CType(DMX_Config.not_available, Byte)
                                confignowlan = 0
                            Case DMX_Config.physIN
                                config = CType(DMX_Config.physIN, Byte)
                                confignowlan = 1
                            Case DMX_Config.physOUT
                                config = CType(DMX_Config.physOUT, Byte)
                                confignowlan = 0
                        End Select
                        Dim rdmEnableout As Byte = CType(rm.RMPort_Prot17(offset).RDMOut_Enable << 7, Byte)
                        Dim rdmdiscovery As Byte = CType(rm.RMPort_Prot17(offset).RDM_Discovery_Enable << 6, Byte)
                        config = config Or rdmEnableout
                        config = config Or rdmdiscovery
                        sendData.SetValue(config, 18 + 76 * offset)
                        sendData.SetValue(rm.RMPort_Prot17(offset).DMXOutTimeout, 19 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).DMXOutMode, Byte), 20 + 76 * offset)
                        sendData.SetValue(rm.RMPort_Prot17(offset).DMXOutStartcode, 21 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutBreak_lengthRM.Value), Byte), 22 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutBreak_lengthRM.Value), Byte), 23 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutMAB_lengthRM.Value), Byte), 24 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutMAB_lengthRM.Value), Byte), 25 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutMBB_lengthRM.Value), Byte), 26 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutMBB_lengthRM.Value), Byte), 27 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutMBSL_lengthRM.Value), Byte), 28 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutMBSL_lengthRM.Value), Byte), 29 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).Break_mult, Byte), 30 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).MAB_mult, Byte), 31 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).MBB_mult, Byte), 32 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).MBSL_mult, Byte), 33 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutProt_len), Byte), 34 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutProt_len), Byte), 35 + 76 * offset)

                        For i As Int16 = 0 To 14
                            sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).DMXOutUniverse(i)), Byte), 38 + i * 2 + 76 * offset)
                            sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).DMXOutUniverse(i)), Byte), 39 + i * 2 + 76 * offset)
                        Next
                        sendData.SetValue(CType(byte_3(rm.RMPort_Prot17(offset).DMXOutMerge.DMXOutMerge), Byte), 70 + 76 * offset)
                        sendData.SetValue(CType(byte_2(rm.RMPort_Prot17(offset).DMXOutMerge.DMXOutMerge), Byte), 71 + 76 * offset)
                        sendData.SetValue(CType(byte_1(rm.RMPort_Prot17(offset).DMXOutMerge.DMXOutMerge), Byte), 72 + 76 * offset)
                        sendData.SetValue(CType(byte_0(rm.RMPort_Prot17(offset).DMXOutMerge.DMXOutMerge), Byte), 73 + 76 * offset)
                        sendData.SetValue(CType(byte_3(rm.RMPort_Prot17(offset).DMXOutPatchFlags), Byte), 74 + 76 * offset)
                        sendData.SetValue(CType(byte_2(rm.RMPort_Prot17(offset).DMXOutPatchFlags), Byte), 75 + 76 * offset)
                        sendData.SetValue(CType(byte_1(rm.RMPort_Prot17(offset).DMXOutPatchFlags), Byte), 76 + 76 * offset)
                        sendData.SetValue(CType(byte_0(rm.RMPort_Prot17(offset).DMXOutPatchFlags), Byte), 77 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 78 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 79 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 80 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 81 + 76 * offset)
                        rdmEnableout = CType(rm.RMPort_Prot17(offset).RDMIn_Enable << 7, Byte)
                        confignowlan = CByte(confignowlan Or rdmEnableout)
                        sendData.SetValue(confignowlan, 82 + 76 * offset)
                        sendData.SetValue(rm.RMPort_Prot17(offset).DMXInTimeout, 83 + 76 * offset)
                        sendData.SetValue(CType(rm.RMPort_Prot17(offset).NetTXMode, Byte), 84 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 85 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).NetTXUniverse), Byte), 86 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).NetTXUniverse), Byte), 87 + 76 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_Prot17(offset).NetTXPriority), Byte), 88 + 76 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_Prot17(offset).NetTXPriority), Byte), 89 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 90 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 91 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 92 + 76 * offset)
                        sendData.SetValue(CType(0, Byte), 93 + 76 * offset)
                    Next
                End If
                ' 1234 = 18 header bytes + 16 blocks of 76 bytes. The value is the same for both
                ' branches.
                datalen = 1234

            ' Protocol 16 uses 40-byte blocks at 18 + 40 * index for sixteen ports, ending at byte
            ' 657, hence datalen 658.
            Case 16
                sendData.SetValue(Byte.Parse("0"), 16)
                sendData.SetValue(rm.ProtVersion, 17)
                For offset As Int16 = 0 To 15
                    Dim config As Byte = 0
                    Dim confignowlan As Byte = 0
                    ' The config switch reads the field valMPRMPort_2 directly. Every other value
                    ' goes through the RMPort_2 property, which pushes NWProt into all ports on
                    ' each access.
                    Select Case rm.valMPRMPort_2(offset).DMXConfig
                        Case DMX_Config.not_available
                            config = CType(DMX_Config.not_available, Byte)
                            confignowlan = 0
                        Case DMX_Config.physIN
                            config = CType(DMX_Config.physIN, Byte)
                            confignowlan = 1
                        Case DMX_Config.physOUT
                            config = CType(DMX_Config.physOUT, Byte)
                            confignowlan = 0
                    End Select
                    Dim rdmEnableout As Byte = CType(rm.RMPort_2(offset).RDMOut_Enable << 7, Byte)
                    Dim rdmdiscovery As Byte = CType(rm.RMPort_2(offset).RDM_Discovery_Enable << 6, Byte)
                    config = config Or rdmEnableout
                    config = config Or rdmdiscovery
                    sendData.SetValue(config, 18 + 40 * offset)
                    sendData.SetValue(rm.RMPort_2(offset).DMXOutTimeout, 19 + 40 * offset)
                    ' Block offsets 2 to 7 hold subnet, universe and merge mode as high-low pairs.
                    ' Merge mode is the MG variant for revision 4 and the RM variant otherwise, a
                    ' choice made on Revision here but on the OEM in Write_XML_Entry.
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutSubnet), Byte), 20 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutSubnet), Byte), 21 + 40 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutUniverse), Byte), 22 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutUniverse), Byte), 23 + 40 * offset)
                    If Val(Revision) = 4 Then
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutMergemodeMG), Byte), 24 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutMergemodeMG), Byte), 25 + 40 * offset)

                    Else
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutMergemodeRM), Byte), 24 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutMergemodeRM), Byte), 25 + 40 * offset)
                    End If
                    sendData.SetValue(CType(rm.RMPort_2(offset).DMXOutMode, Byte), 26 + 40 * offset)
                    sendData.SetValue(rm.RMPort_2(offset).DMXOutStartcode, 27 + 40 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutProt_len), Byte), 28 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutProt_len), Byte), 29 + 40 * offset)
                    ' For revision 4 the four timing values come from the val...MG members, and
                    ' each multiplier byte at offsets 20 to 23 is the fixed value 3. Other
                    ' revisions send the RM lengths and the stored multipliers.
                    If Val(Revision) = 4 Then
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).valDMXOutBreak_lengthMG), Byte), 30 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).valDMXOutBreak_lengthMG), Byte), 31 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).valDMXOutMAB_lengthMG), Byte), 32 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).valDMXOutMAB_lengthMG), Byte), 33 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).valDMXOutMBB_lengthMG), Byte), 34 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).valDMXOutMBB_lengthMG), Byte), 35 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).valDMXOutMBSL_lengthMG), Byte), 36 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).valDMXOutMBSL_lengthMG), Byte), 37 + 40 * offset)
                        sendData.SetValue(CType(3, Byte), 38 + 40 * offset)
                        sendData.SetValue(CType(3, Byte), 39 + 40 * offset)
                        sendData.SetValue(CType(3, Byte), 40 + 40 * offset)
                        sendData.SetValue(CType(3, Byte), 41 + 40 * offset)
                    Else
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutBreak_lengthRM.Value), Byte), 30 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutBreak_lengthRM.Value), Byte), 31 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutMAB_lengthRM.Value), Byte), 32 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutMAB_lengthRM.Value), Byte), 33 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutMBB_lengthRM.Value), Byte), 34 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutMBB_lengthRM.Value), Byte), 35 + 40 * offset)
                        sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXOutMBSL_lengthRM.Value), Byte), 36 + 40 * offset)
                        sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXOutMBSL_lengthRM.Value), Byte), 37 + 40 * offset)
                        sendData.SetValue(CType(rm.RMPort_2(offset).Break_mult, Byte), 38 + 40 * offset)
                        sendData.SetValue(CType(rm.RMPort_2(offset).MAB_mult, Byte), 39 + 40 * offset)
                        sendData.SetValue(CType(rm.RMPort_2(offset).MBB_mult, Byte), 40 + 40 * offset)
                        sendData.SetValue(CType(rm.RMPort_2(offset).MBSL_mult, Byte), 41 + 40 * offset)
                    End If
                    ' Offsets 24 to 27 are zero. Offset 28 is the input-config byte with the RDM
                    ' input switch in bit 7, 29 the input timeout, 30 to 35 transmit subnet, line
                    ' and priority as pairs, 36 the input mode, and 37 to 39 zeros.
                    sendData.SetValue(CType(0, Byte), 42 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 43 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 44 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 45 + 40 * offset)
                    rdmEnableout = CType(rm.RMPort_2(offset).RDMIn_Enable << 7, Byte)
                    confignowlan = CByte(confignowlan Or rdmEnableout)
                    sendData.SetValue(confignowlan, 46 + 40 * offset)
                    sendData.SetValue(rm.RMPort_2(offset).DMXInTimeout, 47 + 40 * offset)
                    'kein Subnetz!!! kein Universum mehr!!!!
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXInTX_Subnet), Byte), 48 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXInTX_Subnet), Byte), 49 + 40 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXInTX_Ethline), Byte), 50 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXInTX_Ethline), Byte), 51 + 40 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort_2(offset).DMXInTX_Priority), Byte), 52 + 40 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort_2(offset).DMXInTX_Priority), Byte), 53 + 40 * offset)
                    sendData.SetValue(CType(rm.RMPort_2(offset).DMXInMode, Byte), 54 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 55 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 56 + 40 * offset)
                    sendData.SetValue(CType(0, Byte), 57 + 40 * offset)
                Next
                datalen = 658

            Case Else
                ' Versions other than 16 and 17 send 0 in both byte 16 and byte 17, not the
                ' protocol number, and pack 30-byte blocks at 18 + 30 * index.
                sendData.SetValue(Byte.Parse("0"), 16)
                sendData.SetValue(Byte.Parse("0"), 17)
                For offset As Int16 = 0 To 15
                    Dim rdmEnableout As Byte = CType(rm.RMPort(offset).RDM_Enable << 7, Byte)
                    Dim rdmdiscovery As Byte = CType(rm.RMPort(offset).RDM_Discovery_Enable << 6, Byte)
                    ' The config enum and both RDM switches share block offset 0, in the same bit
                    ' positions as in the newer layouts.
                    Dim rdmenfields As Byte = CByte(rm.RMPort(offset).Config) Or rdmEnableout
                    rdmenfields = rdmenfields Or rdmdiscovery
                    sendData.SetValue(rdmenfields, 18 + 30 * offset)
                    sendData.SetValue(rm.RMPort(offset).DMXTimeout, 19 + 30 * offset)
                    ' Offsets 2 to 13 are receive subnet and line, merge mode, and transmit
                    ' subnet, line and priority, each as a high-low pair. Offset 14 is the mode,
                    ' 15 the start code, 16 and 17 the protocol length, 18 to 25 the four timing
                    ' lengths, and 26 to 29 their multipliers.
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).RX_Subnet), Byte), 20 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).RX_Subnet), Byte), 21 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).RX_Ethline), Byte), 22 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).RX_Ethline), Byte), 23 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(CInt(rm.RMPort(offset).Mergemode)), Byte), 24 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(CInt(rm.RMPort(offset).Mergemode)), Byte), 25 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).TX_Subnet), Byte), 26 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).TX_Subnet), Byte), 27 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(CInt(rm.RMPort(offset).TX_Ethline)), Byte), 28 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(CInt(rm.RMPort(offset).TX_Ethline)), Byte), 29 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).TX_Priority), Byte), 30 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).TX_Priority), Byte), 31 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).Mode, Byte), 32 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).Startcode, Byte), 33 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).Prot_len), Byte), 34 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).Prot_len), Byte), 35 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).Break_length.Value), Byte), 36 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).Break_length.Value), Byte), 37 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).MAB_length.Value), Byte), 38 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).MAB_length.Value), Byte), 39 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).MBB_length.Value), Byte), 40 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).MBB_length.Value), Byte), 41 + 30 * offset)
                    sendData.SetValue(CType(vbHiByte(rm.RMPort(offset).MBSL_length.Value), Byte), 42 + 30 * offset)
                    sendData.SetValue(CType(vbLoByte(rm.RMPort(offset).MBSL_length.Value), Byte), 43 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).Break_mult, Byte), 44 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).MAB_mult, Byte), 45 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).MBB_mult, Byte), 46 + 30 * offset)
                    sendData.SetValue(CType(rm.RMPort(offset).MBSL_mult, Byte), 47 + 30 * offset)
                    ' Set on every pass with the same value, 18 + 16 * 30 = 498.
                    datalen = 498
                Next
        End Select
        Try
            MainForm.updatestop = True
            ' aktuelle Standardschnittstelle holen
            If (TypeOf dest Is DALDARELReply) Then
                destaddr = prepare_to_parse(CType(dest, DALDARELReply).IP)
            Else
                If node.Parent IsNot Nothing Then
                    If Not node.Parent.Text.StartsWith("XML") Then
                        destaddr = prepare_to_parse(node.Parent.Text.Split(CChar(" "))(0))
                    End If
                Else
                    If Not node.Text.StartsWith("XML") Then
                        destaddr = prepare_to_parse(node.Text.Split(CChar(" "))(0))
                    End If
                End If
            End If
            ' If the endpoint cannot be built, the error is only logged and testrm stays Nothing.
            ' The send loop below still runs.
            Dim testrm As IPEndPoint = Nothing
            Try
                testrm = New IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(destaddr)), 6454)
            Catch ex As System.NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x301B4: " & ex.ToString)
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x301B5: " & ex.ToString)
            End Try
            ' Walks every local address in MainForm.alleaddr. A packet leaves an interface only
            ' when the destination lies in its subnet and, unless MainForm.wine is set, when its
            ' address also equals the tag's LocalIP. With wine set, every interface in the
            ' destination's subnet sends.
            For i As Int16 = 0 To CShort(MainForm.alleaddr.Length - 1)
                Dim clientend As IPEndPoint
                Dim ip As IPAddress
                Dim subnet As IPAddress
                Dim ipdest As IPAddress
                Dim deststrippedadd As IPAddress
                ip = System.Net.IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(i).ipaddr))
                subnet = System.Net.IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(i).subnetaddr))
                ipdest = System.Net.IPAddress.Parse(prepare_to_parse(destaddr))
                ' If the tag has no LocalIP, the first pass of the loop leaves the whole Try
                ' through Exit Try. No packet is sent, no sound plays, and the result stays False.
                deststrippedadd = CType(rm.LocalIP, IPAddress)
                If deststrippedadd Is Nothing Then
                    Exit Try
                End If
                If MainForm.wine Then
                    If MainForm.SameSubnet(ip, subnet, ipdest) Then
                        Using client As New UdpClient
                        ' ReuseAddress is set before Bind, so the socket can take local port 6454
                        ' on that interface even when another socket already holds it. The packet
                        ' then leaves from port 6454 of the chosen interface.
                        client.Client.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)
                        Dim outgoing As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(i).ipaddr)), 6454)
                        client.Client.Bind(outgoing)
                        ' Only the first datalen bytes of the 1501-byte buffer are sent, so the
                        ' length set per protocol above decides the packet size.
                        client.Send(sendData, datalen, testrm)
                        End Using
                    End If
                Else
                    If MainForm.SameSubnet(ip, subnet, ipdest) And deststrippedadd.Equals(ip) Then
                        Using client As New UdpClient
                        client.Client.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReuseAddress, True)
                        Dim outgoing As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(prepare_to_parse(MainForm.alleaddr(i).ipaddr)), 6454)
                        client.Client.Bind(outgoing)
                        client.Send(sendData, datalen, testrm)
                        End Using
                    End If
                End If
            Next
            ' Reached when the loop finishes without an exception, whether or not any interface
            ' matched. A True result therefore means only that no step threw.
            My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Asterisk)
            MainForm.TreeView1.SelectedNode.ToolTipText = "data requested"
            MainForm.PropertyGrid1.Refresh()
            retval = True
        Catch ex As System.NullReferenceException
            Helper.CCoreHelper.DebugPrint("NullReferenceException 0x301B6: " & ex.ToString)
            retval = False
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception 0x301B7: " & ex.ToString)
            retval = False
        End Try
        ' The report looks up the device reply in the first child of the selected node's parent,
        ' or, when that lookup throws, in the selected node's own first child. Remote control
        ' switched off is reported first, regardless of retval, then failure, then success.
        If report Then
            Try
                Dim laknotenanfrage As DALDARELReply = Nothing
                Try
                    laknotenanfrage = CType(MainForm.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply)
                Catch ex As Exception
                    laknotenanfrage = CType(MainForm.TreeView1.SelectedNode.Nodes(0).Tag, DALDARELReply)
                End Try
                If laknotenanfrage.ArtnetRemote_Control = anaus.off Then
                    Call Helper.CCoreHelper.Info(My.Resources.Strings.Str_Updatefehler_Remote_Steuerung_aus, 1500, Drawing.Color.LightPink)
                ElseIf Not retval Then
                    Call Helper.CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Drawing.Color.LightPink)
                Else
                    Call Helper.CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Drawing.Color.LightGreen)
                End If
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x301EA: " & ex.ToString)
                Helper.CCoreHelper.Info("Error 0x301EA, check debug file", 1500, Drawing.Color.LightPink)
            End Try
        End If
        rm = Nothing
        destaddr = Nothing
        Send = retval
    End Function
    ''' <summary>
    ''' Builds the universe list from the data field, for protocol 17 only; other versions leave it
    ''' Nothing. After the packet constructor that field holds the caller's original, unpadded
    ''' array.
    ''' </summary>
    Public Sub InitUniverses(ByVal nwprot As Byte)
        If ProtVersion = 17 Then
            InterneUniverseListe = New Protocol.Universes(data, nwprot)
        End If
    End Sub
    Public ReadOnly Property OEM() As OEM
        Get
            ' Recombines the header bytes. Bytes 18 and 52 give 18 * 256 + 52 = 4660. The Integer
            ' converts implicitly to the OEM enum, so codes the enum does not list still pass
            ' through.
            Return valOemHi * 256 + valOem
        End Get
    End Property
    Public Property Configbits() As Byte
        Get
            Return valConfigbits
        End Get
        Set(ByVal value As Byte)
            valConfigbits = value
        End Set
    End Property

    Public ReadOnly Property MAC() As String
        Get
            ' Each byte becomes two hex digits followed by a colon, giving 18 characters for six
            ' bytes. Remove(17, 1) then drops the last colon, as in 00:1A:2B:3C:4D:5E. Fewer than
            ' six bytes make Remove throw.
            Dim MACAddr As String = Nothing
            For Each singlebyte As Byte In valMACBytes
                MACAddr += singlebyte.ToString("X2") & ":"
            Next
            MACAddr = MACAddr.Remove(17, 1)
            Return MACAddr
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("1. Allgemeine Einstellungen"), _
System.ComponentModel.Description(""), _
System.ComponentModel.BrowsableAttribute(True)> _
 Public Property IP() As String
        Get
            Dim IPBytes() As Byte = valIP.GetAddressBytes
            Dim tempIP As String = ""
            For i As Int16 = 0 To 3
                If IPBytes(i) < 10 Then
                    tempIP += "0"
                End If
                If IPBytes(i) < 100 Then
                    tempIP += "0"
                End If
                tempIP += IPBytes(i).ToString
                If i <> 3 Then
                    tempIP += "."
                End If
            Next
            Return tempIP
        End Get
        Set(ByVal value As String)
            ' The zero stripping runs before the Try, so only IPAddress.Parse failures become the
            ' localised ArgumentOutOfRangeException that the property grid reports.
            Dim wert As String = prepare_to_parse(value)
            Try
                valIP = System.Net.IPAddress.Parse(wert)
            Catch ex As System.Exception
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_IP, value, My.Resources.Strings.Str_Keine_gueltige_Adresse)
            End Try
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Reports"), _
          System.ComponentModel.Description(""), _
          System.ComponentModel.BrowsableAttribute(True)> _
           Public Property Revision() As String
        Get
            Return valRevision
        End Get
        Set(ByVal value As String)
            ' A new revision is pushed into all sixteen ports of the array that matches
            ' valProtVersion, so that array must exist with sixteen entries. The MG1 array is not
            ' updated.
            valRevision = value
            Select Case valProtVersion
                Case 17
                    For i As Int16 = 0 To 15
                        valMPRMPort_Prot17(i).Revision = valRevision
                    Next
                Case 16
                    For i As Int16 = 0 To 15
                        valMPRMPort_2(i).Revision = valRevision
                    Next
                Case Else
                    For i As Int16 = 0 To 15
                        valMPRMPort(i).Revision = valRevision
                    Next
            End Select

        End Set
    End Property

    Public Property LocalIP() As IPAddress
        Get
            Return valLocalIP
        End Get
        Set(ByVal value As IPAddress)
            valLocalIP = value
        End Set
    End Property

    Public Property NWProt() As Byte
        Get
            Return valNWProt
        End Get
        Set(ByVal value As Byte)
            valNWProt = value
        End Set
    End Property

    Public Property NWProt_Send() As Byte
        Get
            Return valNWProt_Send
        End Get
        Set(ByVal value As Byte)
            valNWProt_Send = value
        End Set
    End Property

    Public Property ProtVersion() As Byte
        Get
            Return valProtVersion
        End Get
        Set(ByVal value As Byte)
            valProtVersion = value
        End Set
    End Property
    Public Property RMPort() As Protocol.LSSMPRMPort()
        Get
            ' Each read pushes the current NWProt and NWProt_Send into every port before
            ' returning. The descriptors and Send therefore always see the current network
            ' protocol. The returned array is the field itself, so changes made through it change
            ' this object.
            For c As Int16 = 0 To valMPRMPort.Length - 1

                valMPRMPort(c).NWProt = Me.NWProt
                valMPRMPort(c).NWProt_Send = Me.NWProt_Send
            Next
            Return valMPRMPort
        End Get
        Set(ByVal value As Protocol.LSSMPRMPort())
            valMPRMPort = value
        End Set
    End Property

    Public Property RMPort_2() As Protocol.LSSMPRMPort_2()
        Get
            ' The protocol-16 ports receive the same push on each read.
            For c As Int16 = 0 To valMPRMPort_2.Length - 1

                valMPRMPort_2(c).NWProt = Me.NWProt
                valMPRMPort_2(c).NWProt_Send = Me.NWProt_Send
            Next
            Return valMPRMPort_2
        End Get
        Set(ByVal value As Protocol.LSSMPRMPort_2())
            valMPRMPort_2 = value
        End Set
    End Property


    Public Property RMPort_Prot17() As Protocol.LSSMPRMPort_Prot17()
        Get
            ' The same push for protocol-17 ports. This array exists only when the packet
            ' constructor saw protocol 17; if it is Nothing, reading the property throws at the
            ' Length access.
            For c As Int16 = 0 To valMPRMPort_Prot17.Length - 1
                valMPRMPort_Prot17(c).NWProt = Me.NWProt
                valMPRMPort_Prot17(c).NWProt_Send = Me.NWProt_Send
            Next
            Return valMPRMPort_Prot17
        End Get
        Set(ByVal value As Protocol.LSSMPRMPort_Prot17())
            valMPRMPort_Prot17 = value
        End Set
    End Property

    Public Property RMPort_Prot17_MG1() As Protocol.LSSMPRMPort_Prot17_MG1()
        Get
            ' The MG1 ports receive the same push. Either constructor creates ten of them, but
            ' only for protocol 17 or revision 51.
            For c As Int16 = 0 To valMPRMPort_Prot17_MG1.Length - 1
                valMPRMPort_Prot17_MG1(c).NWProt = Me.NWProt
                valMPRMPort_Prot17_MG1(c).NWProt_Send = Me.NWProt_Send
            Next
            Return valMPRMPort_Prot17_MG1
        End Get
        Set(ByVal value As Protocol.LSSMPRMPort_Prot17_MG1())
            valMPRMPort_Prot17_MG1 = value
        End Set
    End Property

    '****************************** MyCustomTypeDescriptor  **********

    Public Function GetAttributes() As System.ComponentModel.AttributeCollection _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        ' Each ICustomTypeDescriptor member here defers to TypeDescriptor with noCustomTypeDesc
        ' True. That asks for the plain reflected data and so does not call back into this
        ' implementation.
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)

    End Function

    Public Function GetComponentName() As String _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' The parameterless overload delegates with Nothing. The other overload ignores the
        ' attribute filter anyway.
        Return GetProperties(Nothing)
    End Function

    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection _
     Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Builds the grid's top-level rows, one descriptor per visible port; no other property of
        ' this object appears in the grid. Names below port 10 carry a leading zero (DMX Port 01
        ' to DMX Port 09, then DMX Port 10), so a grid sorted by name keeps port order.
        Dim myCollection As New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        Select Case Me.ProtVersion
            Case 17
                ' Protocol 17 shows thirteen ports for revision 52, eight for revision 54, and the
                ' ten MG1 ports for revision 51. Any other revision under protocol 17 gives an
                ' empty grid.
                If Val(Revision) = 52 Then 'MG2
                    For i As Int16 = 0 To 12
                        If i < 9 Then
                            myCollection.Add(New Descriptor_RMPort_Prot17("DMX Port 0" & (i + 1).ToString, i))
                        Else
                            myCollection.Add(New Descriptor_RMPort_Prot17("DMX Port " & (i + 1).ToString, i))
                        End If
                    Next
                ElseIf Val(Revision) = 54 Then 'MG4
                    For i As Int16 = 0 To 7
                        ' With i at most 7 this test is always true, so all eight names carry the
                        ' leading zero.
                        If i < 9 Then
                            myCollection.Add(New Descriptor_RMPort_Prot17("DMX Port 0" & (i + 1).ToString, i))
                        Else
                            myCollection.Add(New Descriptor_RMPort_Prot17("DMX Port " & (i + 1).ToString, i))
                        End If
                    Next
                ElseIf Val(Revision) = 51 Then 'MG1
                    ' MG1 index 0 and 1 are labelled as inputs, and indices 2 to 9 as outputs 1 to
                    ' 8.
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX In1", 0))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX In2", 1))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out1", 2))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out2", 3))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out3", 4))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out4", 5))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out5", 6))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out6", 7))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out7", 8))
                    myCollection.Add(New Descriptor_RMPort_Prot17_MG1("DMX Out8", 9))
                End If

            Case 16
                ' Protocol 16 shows eight ports for revision 4 and thirteen otherwise. All other
                ' versions show thirteen protocol-15 ports.
                If Val(Revision) = 4 Then
                    For i As Int16 = 0 To 7
                        myCollection.Add(New Descriptor_RMPort_2("DMX Port 0" & (i + 1).ToString, i))
                    Next
                Else
                    For i As Int16 = 0 To 12
                        If i < 9 Then
                            myCollection.Add(New Descriptor_RMPort_2("DMX Port 0" & (i + 1).ToString, i))
                        Else
                            myCollection.Add(New Descriptor_RMPort_2("DMX Port " & (i + 1).ToString, i))
                        End If
                    Next
                End If

            Case Else
                For i As Int16 = 0 To 12
                    If i < 9 Then
                        myCollection.Add(New Descriptor_RMPort("DMX Port 0" & (i + 1).ToString, i))
                    Else
                        myCollection.Add(New Descriptor_RMPort("DMX Port " & (i + 1).ToString, i))
                    End If
                Next
        End Select

        Return myCollection
    End Function

    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) _
     As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' Every descriptor receives this object as the component and casts it back to
        ' LSSMPRMReply.
        Return Me
    End Function

    '****************  End Of MyCustomTypeSub Class ********************

    Public Class Descriptor_RMPort

        Inherits System.ComponentModel.PropertyDescriptor

        ''' <summary>
        ''' Port index into the array this descriptor reads, zero-based. GetProperties passes 0 to
        ''' 12.
        ''' </summary>
        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            ' Grid row for a whole protocol-15 port. The name becomes the row label. The
            ' attributes supply a category, a localised description and RefreshProperties.All,
            ' which makes the grid re-read every row after a change.
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("1. DMX Port")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
        Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        ''' <summary>
        ''' Reads through the RMPort property, so the port first receives the current NWProt values.
        ''' The port object itself becomes the row's value.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort(Me.Number)
        End Function

        ''' <summary>
        ''' The row is read-only at this level, and SetValue and ResetValue do nothing.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(LSSMPRMPort)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
        ''' <summary>
        ''' Returning False keeps the grid from marking the value as changed from a default.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' The same whole-port row as Descriptor_RMPort, but for the protocol-16 array through
    ''' RMPort_2. GetProperties uses it when ProtVersion is 16.
    ''' </summary>
    Public Class Descriptor_RMPort_2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("1. DMX Port")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
        Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_2(Me.Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(LSSMPRMPort_2)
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
    ''' Whole-port row for the protocol-17 array, used by GetProperties for revisions 52 and 54.
    ''' </summary>
    Public Class Descriptor_RMPort_Prot17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("1. DMX Port")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17)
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
    ''' Whole-port row for the ten MG1 ports, used by GetProperties for revision 51. Number runs
    ''' from 0 to 9.
    ''' </summary>
    Public Class Descriptor_RMPort_Prot17_MG1

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("1. DMX Port")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_Prot17_MG1(Me.Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(LSSMPRMPort_Prot17_MG1)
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

#Region "Mergemodedeskriptoren"

    ''' <summary>
    ''' Editable merge-mode row, in category Mergemodes, for the MG form of one protocol-16 port.
    ''' GetProperties does not create this class.
    ''' </summary>
    Public Class Descriptor_MG2Merge2


        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads DMXOutMergemodeMG of port Number through RMPort_2. SetValue writes the grid's
            ' value back after converting it to merge_Mode_MG2.
            Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutMergemodeMG
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_MG2)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutMergemodeMG = CType(value, merge_Mode_MG2)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The RM form of the same merge row, typed merge_Mode_RM and backed by DMXOutMergemodeRM of a
    ''' protocol-16 port.
    ''' </summary>
    Public Class Descriptor_RMMerge2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutMergemodeRM
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_RM)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutMergemodeRM = CType(value, merge_Mode_RM)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class



    ''' <summary>
    ''' Merge row for a protocol-17 port. Its value is an RMMergeConfig object, not an enum.
    ''' </summary>
    Public Class Descriptor_RMMerge2_Prot17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' SetValue replaces the port's whole DMXOutMerge with the object the grid supplies.
            Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutMerge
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
            CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutMerge = CType(value, RMMergeConfig)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Merge row for a protocol-15 port, backed by its Mergemode field.
    ''' </summary>
    Public Class Descriptor_RMMerge

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort(Me.Number).Mergemode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(merge_Mode_RM)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, LSSMPRMReply).RMPort(Me.Number).Mergemode = CType(value, merge_Mode_RM)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Read-only text row shown instead of a merge mode for protocol-16 ports. It returns the
    ''' port's German or English text depending on MainForm.Programmeinstellungen.Language, and
    ''' SetValue does nothing.
    ''' </summary>
    Public Class Descriptor_MG2_No_Mergemode2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoMergemode
            Else
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoMergemode_en
            End If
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

    ''' <summary>
    ''' Same body as Descriptor_MG2_No_Mergemode2, reading the same two texts from RMPort_2.
    ''' </summary>
    Public Class Descriptor_RM_No_Mergemode2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoMergemode
            Else
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoMergemode_en
            End If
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

    ''' <summary>
    ''' The text-row variant for protocol-17 ports, reading the texts through RMPort_Prot17.
    ''' </summary>
    Public Class Descriptor_RM_No_MergemodeProt17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).strNoMergemode
            Else
                Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).strNoMergemode_en
            End If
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


    ''' <summary>
    ''' The text-row variant for protocol-15 ports, reading the texts through RMPort.
    ''' </summary>
    Public Class Descriptor_RM_No_Mergemode

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute("Mergemodes")})

            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
         Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort(Me.Number).strNoMergemode
            Else
                Return CType(component, LSSMPRMReply).RMPort(Me.Number).strNoMergemode_en
            End If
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

#End Region

#Region "Desktoparme"


    ''' <summary>
    ''' Editable protocol-length row for a protocol-15 port, in the localised
    ''' Str_Sendeprotokoll_Laengen category.
    ''' </summary>
    Public Class Descriptor_RMProtlen

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort(Me.Number).Prot_len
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
            ' Values outside 0 to 512 are rejected with an ArgumentOutOfRangeException, which the
            ' grid reports, and the port stays unchanged; 0 and 512 themselves pass. The
            ' comparison is late bound on Object.
            If value < 0 Or value > 512 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            End If
            CType(component, LSSMPRMReply).RMPort(Me.Number).Prot_len = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The same length row for protocol-16 ports, backed by DMXOutProt_len, with the same 0 to 512
    ''' check.
    ''' </summary>
    Public Class Descriptor_RMProtlen_2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutProt_len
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
            If value < 0 Or value > 512 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            End If
            CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutProt_len = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The same length row for protocol-17 ports, with the same 0 to 512 check.
    ''' </summary>
    Public Class Descriptor_RMProtlen_Prot17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutProt_len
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
            If value < 0 Or value > 512 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_RM_Prot_len, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            End If
            CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutProt_len = CInt(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region

#Region "Timeouts Out"

    ''' <summary>
    ''' Input-timeout row for a protocol-15 port. It shares the DMXTimeout field with
    ''' Descriptor_DMX_TimeoutOut and only presents it as RM_Timeouts_In.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutIn
        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort(Me.Number).DMXTimeout, RM_Timeouts_In)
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
            ' Input timeouts accept 1 to 10. Unlike the output rows, 0 is refused. The value is
            ' stored through CByte.
            If value < 1 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            End If
            CType(component, LSSMPRMReply).RMPort(Me.Number).DMXTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Input-timeout row for protocol-16 ports, backed by DMXInTimeout, with the same 1 to 10
    ''' range.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutIn2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXInTimeout, RM_Timeouts_In)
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
            If value < 1 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            End If
            CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXInTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Input-timeout row for protocol-17 ports, with the same 1 to 10 range.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutInProt17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXInTimeout, RM_Timeouts_In)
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
            If value < 1 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
            End If
            CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXInTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output-timeout row over the same protocol-15 DMXTimeout field, presented as RM_Timeouts_Out.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutOut

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort(Me.Number).DMXTimeout, RM_Timeouts_Out)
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
            ' Output timeouts accept 0 to 10, one more value than the input rows.
            If value < 0 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            End If
            CType(component, LSSMPRMReply).RMPort(Me.Number).DMXTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output-timeout row for protocol-16 ports, backed by DMXOutTimeout, with the range 0 to 10.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutOut2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutTimeout, RM_Timeouts_Out)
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
            If value < 0 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            End If
            CType(component, LSSMPRMReply).RMPort_2(Me.Number).DMXOutTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output-timeout row for protocol-17 ports, with the range 0 to 10.
    ''' </summary>
    Public Class Descriptor_DMX_TimeoutOutProt17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Description_DMXTimeout)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(LSSMPRMReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutTimeout, RM_Timeouts_Out)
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
            If value < 0 Or value > 10 Then
                Throw New System.ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..10")
            End If
            CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).DMXOutTimeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region

#Region "Deskriptoren keine Mergemode/Keine Protlen"

    ''' <summary>
    ''' Read-only text row shown instead of a protocol length for protocol-15 ports. It returns
    ''' strNoParameter for German and strNoMergemode_en for any other language.
    ''' </summary>
    Public Class Descriptor_No_RMProtlen

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort(Me.Number).strNoParameter
            Else
                Return CType(component, LSSMPRMReply).RMPort(Me.Number).strNoMergemode_en
            End If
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

    ''' <summary>
    ''' The same text row for protocol-16 ports, reading through RMPort_2.
    ''' </summary>
    Public Class Descriptor_No_RMProtlen_2

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoParameter
            Else
                Return CType(component, LSSMPRMReply).RMPort_2(Me.Number).strNoMergemode_en
            End If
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

    ''' <summary>
    ''' The same text row for protocol-17 ports, reading through RMPort_Prot17.
    ''' </summary>
    Public Class Descriptor_No_RMProtlen_Prot17

        Inherits System.ComponentModel.PropertyDescriptor

        Private valnumber As Short

        Private nrstring As String
        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New System.Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRM_DMXOutput), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Sendeprotokoll_Laengen)})
            valnumber = nr
        End Sub
        <System.ComponentModel.BrowsableAttribute(False)> _
          Public ReadOnly Property Number() As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            If MainForm.Programmeinstellungen.Language = Lang_enum.deutsch Then
                Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).strNoParameter
            Else
                Return CType(component, LSSMPRMReply).RMPort_Prot17(Me.Number).strNoMergemode_en
            End If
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

#End Region
    ''' <summary>
    ''' One patch slot as GetPatch builds it and Write_XML_Entry stores it. targetslot names the XML
    ''' element, and the other fields become its attributes.
    ''' </summary>
    Public Structure PatchReplyStruct
        Dim datetime As Int64
        Dim projectname As String
        Dim targetslot As Byte
        ''' <summary>
        ''' Packed addresses, two bytes per entry: 1024 bytes from GetPatch, or a zero-length array
        ''' when GetPatchFromXML could not decode the Base64 text.
        ''' </summary>
        Dim patch_entry() As Byte
    End Structure

    ''' <summary>
    ''' Result of GetXML. oem is 0 unless the file had an OEM element, type is "RM" once an
    ''' MPRMReply element was found, xml_ok means the GaltaLio root was found, and datei is the
    ''' chosen path or "" when the dialog was cancelled.
    ''' </summary>
    Public Structure Returnstructure
        Dim oem As Integer
        Dim type As String
        Dim xml_ok As Boolean
        Dim datei As String
    End Structure
End Class
End Namespace
