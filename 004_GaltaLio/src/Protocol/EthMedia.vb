' Turns raw code numbers into readable text, and holds a patch of 512 source entries that can be
' parsed from a received byte message, built from arrays, or saved to and loaded from a binary
' file. Style and EthMedia each keep one code from their constructor and decode it on every
' property read. DALDARELPatchReply keeps decoded fields in private members. The byte message is
' parsed once in its constructor, while MakeBin and LoadBin share their own packed file layout,
' whose entry bytes run in the opposite order from the message.
Namespace Protocol
Public Class Style
    Dim stylecode As Byte
    Public Sub New(ByVal st As Byte)
        stylecode = st
    End Sub

    ''' <summary>
    ''' The text is decoded from the stored byte on each read. Codes 0 to 6 map to text, and any
    ''' other value, such as 7, returns an empty string. Two of the texts begin with a space.
    ''' </summary>
    Public ReadOnly Property Getstyle() As String
        Get
            Select Case stylecode
                Case &H0
                    Return "Responder is a Node (DMX <-> Ethernet Device)"
                Case &H1
                    Return "Lighting console or similar"
                Case &H2
                    Return " Media Server such as Video-Map, Hippotizer, RadLight, Catalyst, Pandora's Box"
                Case &H3
                    Return "Data Routing device"
                Case &H4
                    Return "Data backup / real time player such as Four-Play"
                Case &H5
                    Return "Configuration tool such as DMX-Workshop"
                Case &H6
                    Return " Visualiser"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
End Class

''' <summary>
''' Keeps an integer whose low three bits describe a network link. Getvalue returns it unchanged and
''' Getstatus spells out the bits.
''' </summary>
<Serializable()> _
Public Class EthMedia

    Dim statcode As Integer
    Private _oem As OEM  'Von der Hardware abhängig'
    Public Sub New(ByVal xxxx As Integer, ByVal oemval As OEM)
        statcode = xxxx
        _oem = oemval
    End Sub
    ''' <summary>
    ''' Tests bits 0, 1 and 2 in turn and appends one word for each, whether set or clear, so the
    ''' result always has three parts and ends in a comma and space. Example: 5 (binary 101) gives
    ''' "Link, HalfDuplex , 100MBit, ". Higher bits are ignored.
    ''' </summary>
    Public ReadOnly Property Getstatus() As String
        Get
            Dim einx As String = ""
            If (statcode And 1) = 1 Then
                einx = einx + "Link, "
            Else
                einx = einx + "NoLink, "
            End If
            If (statcode And 2) >> 1 = 1 Then
                einx = einx + "FullDuplex, "
            Else
                einx = einx + "HalfDuplex , "
            End If
            If (statcode And 4) >> 2 = 1 Then
                einx = einx + "100MBit, "
            Else
                einx = einx + "10MBit, "
            End If
            Return einx
        End Get
    End Property
    Public ReadOnly Property Getvalue() As Integer
        Get
            Return statcode
        End Get
    End Property

End Class

''' <summary>
''' One patch of 512 entries, each naming a source buffer (4 bits) and a source position (10 bits, 0
''' to 1023).
''' </summary>
Public Class DALDARELPatchReply
    ''' <summary>
    ''' 1501 bytes, all zero unless the message constructor replaces them. The OEM property reads
    ''' from this array.
    ''' </summary>
    Private data(1500) As Byte
    Public timestamp As Long                ' ApplicaqtionEntry when data received (not part of the protocol)
    Dim valIP As System.Net.IPAddress            ' local IP of the device sending the IP
    Dim valMAC As System.Net.NetworkInformation.PhysicalAddress
    Dim valMACBytes() As Byte
    Dim valRevision As String = ""
    Dim valArtID As String
    Dim valOpCode As Integer
    Dim valFirmwareVerH As Byte
    Dim valFirmwareVer As Byte

    Public valOemHi As Integer          ' 0xff
    Public valOem As Integer            ' 0xff

    Dim valTargetDeviceType As Integer  ' Connected HW
    Dim valDate_Time As Long            ' Date/Time of the Configuration write
    Dim strProjectName As String       ' Project name for patch
    Dim valSlotNumber As Byte
    Dim valLocalIP As System.Net.IPAddress       ' IP of the device representing the Holder/Container/Platform
    ''' <summary>
    ''' ReDim sizes this to 513 elements, of which only indexes 0 to 511 are filled or saved.
    ''' </summary>
    Dim valEntry() As PatchEntry

    Structure PatchEntry
        Public Src_Buffer As Byte
        Public Src_Position As Integer
    End Structure

    Public Sub New()
        ' do nothing
    End Sub

    Public Sub New(ByVal data() As Byte)
        '+
        ' $Date: 2008-05-07 14:38:48 +0200 (Mi, 07 Mai 2008) $
        ' Unclassified
        ' 
        '-

        Me.data = data
        Dim e As System.Text.Encoding = System.Text.Encoding.ASCII          ' for the conversion of ASCII-chars to byte

        ' Messages shorter than 1501 bytes read as zeros from here on, and longer ones are cut
        ' off. Me.data also keeps this padded array.
        Dim bdata(1500) As Byte
        Array.Copy(data, bdata, Math.Min(data.Length, bdata.Length))
        data = bdata
        Me.data = data

        ' Taken from offset 1487 of the padded array rather than from the clock.
        timestamp = Mainform.MakeInt32(data, 1487)       'ArtnetParser.LastMessageTicks
        valOemHi = data(14)                     ' use to support legacy console delivering multicast-dmx
        valOem = data(15)

        valTargetDeviceType = Mainform.MakeInt16(data, 18)
        valDate_Time = Mainform.MakeInt32(data, 20)
        ' Bytes 24 to 55 hold the name, and Trim drops surrounding whitespace.
        strProjectName = e.GetString(data, 24, 32).Trim()
        valSlotNumber = data(56)

        ReDim valEntry(512)
        For n = 0 To 511
            ' Entries start at byte 64, two bytes each. The first byte carries the buffer in its
            ' high nibble and position bits 8 and 9 in its low bits, and the second carries the
            ' low eight position bits. Example: bytes 0x31, 0x05 give buffer 3 and position
            ' 1*256+5 = 261. Bits 2 and 3 of the first byte are dropped.
            valEntry(n).Src_Buffer = (data(64 + 2 * n) And &HF0) >> 4
            valEntry(n).Src_Position = data(65 + 2 * n) + ((data(64 + 2 * n) And &H3) * 256)
        Next

    End Sub

    ''' <summary>
    ''' SPorts and SChannels must each hold at least 512 values. Each pair becomes one entry as
    ''' given, without masking to 4 and 10 bits, and the data array is left unfilled.
    ''' </summary>
    Public Sub New(ByVal oem As OEM, ByVal pname As String, ByVal slot_number As Int16, ByVal SPorts() As Byte, ByVal SChannels() As Int32)
        '+
        ' $Date: 2008-05-07 14:38:48 +0200 (Mi, 07 Mai 2008) $
        ' Unclassified
        ' 
        '-
        ' set the values

        valOemHi = vbHiByte(oem)       ' use to support legacy console delivering multicast-dmx
        valOem = vbLoByte(oem)

        ' The OEM value also serves as the target device type.
        valTargetDeviceType = oem
        ' Counts seconds since the start of 1970 up to the local time Now, so the count is not
        ' shifted to UTC.
        valDate_Time = DateDiff("s", New Date(1970, 1, 1, 0, 0, 0), Now) ' 1970 = January 1, 1970 is start
        strProjectName = pname
        ' An over-long name keeps its end, so a 40-character name loses its first 8 characters.
        If strProjectName.Length > 32 Then
            strProjectName = strProjectName.Substring(strProjectName.Length - 32, 32) 'leave the last 32 Chars
        End If
        valSlotNumber = slot_number

        'set Entries
        ReDim valEntry(512)
        For n = 0 To 511
            valEntry(n).Src_Buffer = SPorts(n)
            valEntry(n).Src_Position = SChannels(n)
        Next
    End Sub
    ''' <summary>
    ''' Writes a 1070-byte file: a 2-byte type, a 4-byte date, 32 name bytes, a slot byte, 7 zero
    ''' bytes, then 512 two-byte entries. Each entry puts the position's low byte first, the reverse
    ''' of the order the message constructor reads.
    ''' </summary>
    Public Sub MakeBin(ByVal strbinfile As String)
        '+
        ' $Date: 2008-05-07 14:38:48 +0200 (Mi, 07 Mai 2008) $
        ' Unclassified
        ' 
        '-
        ' alternative Routine to save the patch in a binary file
        Dim binstream As New System.IO.FileStream(strbinfile, IO.FileMode.Create)

        Dim b As New System.IO.BinaryWriter(binstream)
        Try
        b.Write(CType(valTargetDeviceType, UInt16))
        b.Write(CInt(valDate_Time))
        For n = 1 To 32
            ' Mid$ returns an empty string past the end of the name, so short names are padded
            ' with spaces to 32 bytes.
            If Mid$(strProjectName, n, 1) <> "" Then
                b.Write(CType(Asc(Mid$(strProjectName, n, 1)), Byte))
            Else
                b.Write(CType(32, Byte)) 'Space'
            End If

        Next

        b.Write(valSlotNumber)
        For n = 1 To 7
            b.Write(CType(0, Byte))
        Next

        For n = 0 To 511
            b.Write(CType(valEntry(n).Src_Position And &HFF, Byte))
            ' The second byte holds the buffer shifted into the high nibble plus position bits 8
            ' and 9. For example, buffer 3 and position 261 are written as 0x05, then 0x31.
            b.Write(CType(((valEntry(n).Src_Buffer << 4) + ((valEntry(n).Src_Position And &H300) >> 8)), Byte))
        Next
        Finally
        ' Closing the writer also closes the file stream, even when a write throws.
        b.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the layout MakeBin writes, in the same order. The name keeps its padding spaces
    ''' because, unlike in the message constructor, nothing trims it.
    ''' </summary>
    Public Sub LoadBin(ByVal strbinfile As String)
        '+
        ' $Date: 2008-05-07 14:38:48 +0200 (Mi, 07 Mai 2008) $
        ' Unclassified
        ' 
        '-
        ' Load Patch from Binary file
        Dim dummy As Int16
        Dim patch_short As Int16
        ' A missing file throws FileNotFoundException, and a short file throws EndOfStreamException.
        Dim binstream As New System.IO.FileStream(strbinfile, IO.FileMode.Open)
        Dim b As New System.IO.BinaryReader(binstream)
        Try
        valTargetDeviceType = b.ReadInt16
        valDate_Time = b.ReadInt32

        Dim bytestring(32) As Byte
        For n = 0 To 31
            bytestring(n) = b.ReadByte
        Next
        Dim e As System.Text.Encoding = System.Text.Encoding.ASCII
        strProjectName = e.GetString(bytestring, 0, 32)

        valSlotNumber = b.ReadByte
        For n = 1 To 7
            dummy = b.ReadByte
        Next

        ReDim valEntry(512)
        For n = 0 To 511
            ' ReadInt16 is little-endian, so the second stored byte lands in the high half. For
            ' example, 0x05, 0x31 is read as 0x3105, giving buffer 3 and position 0x105 = 261.
            ' Masking with &H3FF keeps 10 bits, so bits 10 and 11 are ignored.
            patch_short = b.ReadInt16
            valEntry(n).Src_Buffer = (patch_short And &HF000) >> 12                         'liegt im High-Nibbel
            valEntry(n).Src_Position = (patch_short And &H3FF)
        Next

        Finally
        b.Close()
        binstream.Close()
        End Try
    End Sub
    Public ReadOnly Property OEM() As OEM
        Get
            ' Reads message bytes 14 and 15 on each call rather than valOemHi and valOem. After
            ' the array constructor or LoadBin, it therefore reflects the unfilled data array.
            Return Mainform.MakeInt16(data, 14)
        End Get
    End Property

    Public Property TargetDeviceType() As OEM
        Get
            Return valTargetDeviceType
        End Get
        Set(ByVal value As OEM)
            valTargetDeviceType = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the array itself, so changes made by the caller change this patch.
    ''' </summary>
    Public Property Entry() As PatchEntry()
        Get
            Return valEntry
        End Get
        Set(ByVal value As PatchEntry())
            valEntry = value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return strProjectName
        End Get
        Set(ByVal value As String)
            strProjectName = value
        End Set
    End Property

    Public Property SlotNumber() As Byte
        Get
            Return valSlotNumber
        End Get
        Set(ByVal value As Byte)
            valSlotNumber = value
        End Set
    End Property
    Public Property Date_and_Time() As Long
        Get
            Return valDate_Time
        End Get
        Set(ByVal value As Long)
            valDate_Time = value
        End Set
    End Property
    Public Property LocalIP() As System.Net.IPAddress
        Get
            Return valLocalIP
        End Get
        Set(ByVal value As System.Net.IPAddress)
            valLocalIP = value
        End Set
    End Property
End Class

End Namespace
