' Decodes a received status byte buffer into per-port snapshot objects. Each class's constructor
' takes the whole buffer plus a zero-based record index and copies fixed-offset values into
' private fields, which are exposed through read-only properties; the buffer is not read again
' after construction. DALDARELStatePort and DALDARELNetState use 84-byte records whose first byte
' sits at offset 18, while LSSDMXState uses 40-byte records starting at offset 22. All three read
' a header value at offset 14 that does not depend on the record index. Multi-byte values go
' through Mainform.MakeInt16 and Mainform.MakeInt32, so byte order and sign handling are whatever
' those helpers define.
Namespace Protocol

    ''' <summary>
    ''' Snapshot of one 84-byte port record; construct one instance per index to read several ports
    ''' from the same buffer.
    ''' </summary>
    Public Class DALDARELStatePort
        ''' <summary>
        ''' The 1501-byte array allocated here is replaced by the caller's array in the constructor,
        ''' so the instance holds a reference to that buffer, not a copy.
        ''' </summary>
        Private data(1500) As Byte
        ''' <summary>
        ''' Zero-based record index; every offset in the constructor is shifted by mypos * 84.
        ''' </summary>
        Private mypos As Int16

        ''' <summary>
        ''' Filled from the buffer header, so every record index in the same buffer yields the same
        ''' value.
        ''' </summary>
        Private oem As OEM

        ''' <summary>
        ''' Single-byte fields come straight from the buffer; the Integer-typed length fields hold
        ''' results of MakeInt16.
        ''' </summary>
        Private valDMXInMode As Byte
        Private valDMXInStartcode As Byte
        Private valDMXInProt_len As Integer
        Private valDMXInBreak_length As Integer
        Private valDMXInMAB_length As Integer
        Private valDMXInMBB_length As Integer
        Private valDMXInMBSL_length As Integer
        Private valDMXInBreak_mult As Byte
        Private valDMXInMAB_mult As Byte
        Private valDMXInMBB_mult As Byte
        Private valDMXInMBSL_mult As Byte
        Private valDMXInEthernet_Out As Integer
        Private valDMXInFPS As Byte
        Private valDMXOutMode As Byte
        Private valDMXOutReserve As Byte
        Private valDMXOutMerge_src As Integer
        ''' <summary>
        ''' The four-element arrays hold one entry per loop pass in the constructor (i = 0 to 3).
        ''' </summary>
        Private valEth_Protlen(3) As Integer
        Private valEth_Framerate(3) As Byte
        ''' <summary>
        ''' Four separate six-byte arrays, filled from consecutive six-byte runs of the record.
        ''' </summary>
        Private valEth_MAC0(5) As Byte
        Private valEth_MAC1(5) As Byte
        Private valEth_MAC2(5) As Byte
        Private valEth_MAC3(5) As Byte
        Private valEth_Pri(3) As Integer


        ''' <summary>
        ''' Each field is read from base offset + mypos * 84. For pos = 1 the mode byte is data(102)
        ''' and the first MAC1 byte is data(148). A buffer too short for the requested record makes
        ''' the direct indexing throw IndexOutOfRangeException, and the object is never built.
        ''' </summary>
        Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)
            ' Array assignment stores a reference, so later changes the caller makes to daten are
            ' visible through data but not through the already decoded fields.
            data = daten
            mypos = pos

            ' Offset 14 carries no mypos term; the MakeInt16 result is converted to OEM on
            ' assignment.
            oem = Mainform.MakeInt16(data, 14)
            ' Offset 18 is the first byte of record pos; offsets 18 to 33 form the DMX input
            ' block.
            valDMXInMode = data(18 + mypos * 84)
            valDMXInStartcode = data(19 + mypos * 84)
            valDMXInProt_len = Mainform.MakeInt16(data, 20 + mypos * 84)
            valDMXInBreak_length = Mainform.MakeInt16(data, 22 + mypos * 84)
            valDMXInMAB_length = Mainform.MakeInt16(data, 24 + mypos * 84)
            valDMXInMBB_length = Mainform.MakeInt16(data, 26 + mypos * 84)
            valDMXInMBSL_length = Mainform.MakeInt16(data, 28 + mypos * 84)
            ' The four multiplier bytes at offsets 30 to 33 follow the four two-byte lengths at 22
            ' to 29 in the same order: break, MAB, MBB, MBSL.
            valDMXInBreak_mult = data(30 + mypos * 84)
            valDMXInMAB_mult = data(31 + mypos * 84)
            valDMXInMBB_mult = data(32 + mypos * 84)
            valDMXInMBSL_mult = data(33 + mypos * 84)
            ' Offsets 34 and 35 of the record are skipped; the frame-rate byte is read from offset
            ' 36.
            valDMXInFPS = data(36 + mypos * 84)
            ' Offset 37 is skipped between the frame-rate byte and the output mode byte.
            valDMXOutMode = data(38 + mypos * 84)
            ' Offsets 42 to 45 are not read, so the Ethernet block begins at 46.
            valDMXOutMerge_src = Mainform.MakeInt16(data, 40 + mypos * 84)
            ' One pass per index i: Protlen at 46 + 2i (46, 48, 50, 52), Framerate at 54 + i (54
            ' to 57), Pri at 82 + 2i (82, 84, 86, 88).
            For i As Int16 = 0 To 3
                valEth_Protlen(i) = Mainform.MakeInt16(data, 46 + i * 2 + mypos * 84)
                valEth_Framerate(i) = data(54 + i + mypos * 84)
                ' Pri entries come after the four MAC runs (58 to 81), which is why this read
                ' jumps past them.
                valEth_Pri(i) = Mainform.MakeInt16(data, 82 + i * 2 + mypos * 84)
            Next
            ' MAC0 to MAC3 occupy consecutive six-byte runs at 58, 64, 70 and 76, so the four runs
            ' fill offsets 58 to 81 with no gap.
            For i As Int16 = 0 To 5
                valEth_MAC0(i) = data(58 + mypos * 84 + i)
                valEth_MAC1(i) = data(64 + mypos * 84 + i)
                valEth_MAC2(i) = data(70 + mypos * 84 + i)
                valEth_MAC3(i) = data(76 + mypos * 84 + i)
            Next
        End Sub

        ''' <summary>
        ''' Each property returns the value captured in the constructor; repeated reads give the
        ''' same result even if the buffer changes afterwards.
        ''' </summary>
        Public ReadOnly Property DMXInMode() As Byte
            Get
                Return valDMXInMode
            End Get
        End Property
        Public ReadOnly Property DMXInStartcode() As Byte
            Get
                Return valDMXInStartcode
            End Get
        End Property
        Public ReadOnly Property DMXInProt_len() As Integer
            Get
                Return valDMXInProt_len
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_length() As Integer
            Get
                Return valDMXInBreak_length
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_length() As Integer
            Get
                Return valDMXInMAB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_length() As Integer
            Get
                Return valDMXInMBB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_length() As Integer
            Get
                Return valDMXInMBSL_length
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_mult() As Byte
            Get
                Return valDMXInBreak_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_mult() As Byte
            Get
                Return valDMXInMAB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_mult() As Byte
            Get
                Return valDMXInMBB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_mult() As Byte
            Get
                Return valDMXInMBSL_mult
            End Get
        End Property
        Public ReadOnly Property DMXInFPS() As Byte
            Get
                Return valDMXInFPS
            End Get
        End Property
        Public ReadOnly Property DMXInEthernet_Out() As Integer
            Get
                Return valDMXInEthernet_Out
            End Get
        End Property
        Public ReadOnly Property DMXOutMode() As Byte
            Get
                Return valDMXOutMode
            End Get
        End Property
        Public ReadOnly Property DMXOutReserve() As Byte
            Get
                Return valDMXOutReserve
            End Get
        End Property
        Public ReadOnly Property DMXOutMerge_src() As Integer
            Get
                Return valDMXOutMerge_src
            End Get
        End Property

        'ethernet
        Public ReadOnly Property Eth_Protlen() As Integer()
            Get
                ' Returns the internal array itself, so a caller that writes an element changes
                ' what later reads of this property return.
                Return valEth_Protlen
            End Get
        End Property
        ''' <summary>
        ''' Same reference semantics as Eth_Protlen: element writes by a caller persist in this
        ''' instance.
        ''' </summary>
        Public ReadOnly Property Eth_Framerate() As Byte()
            Get
                Return valEth_Framerate
            End Get
        End Property
        ''' <summary>
        ''' Returns the live six-byte array; copy it before editing if the snapshot must stay
        ''' unchanged.
        ''' </summary>
        Public ReadOnly Property Eth_MAC0() As Byte()
            Get
                Return valEth_MAC0
            End Get
        End Property
        Public ReadOnly Property Eth_MAC1() As Byte()
            Get
                Return valEth_MAC1
            End Get
        End Property
        Public ReadOnly Property Eth_MAC2() As Byte()
            Get
                Return valEth_MAC2
            End Get
        End Property
        Public ReadOnly Property Eth_MAC3() As Byte()
            Get
                Return valEth_MAC3
            End Get
        End Property
        ''' <summary>
        ''' The four Pri values were read from offsets 82 to 89 of the record.
        ''' </summary>
        Public ReadOnly Property Eth_Pri() As Integer()
            Get
                Return valEth_Pri
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Snapshot of one 40-byte record in a different layout from the DALDAREL classes, with single
    ''' bytes first, then two-byte values, then four-byte values.
    ''' </summary>
    Public Class LSSDMXState
        ''' <summary>
        ''' Replaced by the caller's array in the constructor; the allocation here is discarded.
        ''' </summary>
        Private data(1500) As Byte
        Private mypos As Int16

        Private oem As OEM

        Private valDMXInMode As Byte
        Private valDMXOutMode As Byte
        Private valDMXInStartcode As Byte
        Private valDMXInFPS As Byte
        Private valDMXInBreak_length As Integer
        Private valDMXInMAB_length As Integer
        Private valDMXInMBB_length As Integer
        Private valDMXInMBSL_length As Integer
        Private valDMXInBreak_mult As Byte
        Private valDMXInMAB_mult As Byte
        Private valDMXInMBB_mult As Byte
        Private valDMXInMBSL_mult As Byte
        Private valDMXInProt_len As Integer
        Private valDMXInReserve As Integer
        Private valDMXOutMerge_src As Integer
        Private valDMXInEthernet_Out_Cnt As Integer
        Private valDMXInEthernet_Sync_Cnt As Integer
        Private valDMXInRx_Cnt As Integer
        Private valDMXOutTx_Cnt As Integer


        ''' <summary>
        ''' Record pos occupies offsets 22 + 40 * pos through 61 + 40 * pos, exactly one 40-byte
        ''' stride, so consecutive records do not overlap. For pos = 2 the input mode byte is
        ''' data(102) and the last value starts at data(138).
        ''' </summary>
        Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)
            data = daten
            mypos = pos

            ' Offset 14 is the same header position the DALDAREL classes use and is independent of
            ' pos.
            oem = Mainform.MakeInt16(data, 14)

            ' The four single-byte settings occupy offsets 22 to 25 back to back.
            valDMXInMode = data(22 + mypos * 40)
            valDMXOutMode = data(23 + mypos * 40)
            valDMXInStartcode = data(24 + mypos * 40)
            valDMXInFPS = data(25 + mypos * 40)
            ' Four two-byte lengths at 26, 28, 30 and 32, followed by their four multiplier bytes
            ' at 34 to 37 in the same order.
            valDMXInBreak_length = Mainform.MakeInt16(data, 26 + mypos * 40)
            valDMXInMAB_length = Mainform.MakeInt16(data, 28 + mypos * 40)
            valDMXInMBB_length = Mainform.MakeInt16(data, 30 + mypos * 40)
            valDMXInMBSL_length = Mainform.MakeInt16(data, 32 + mypos * 40)
            valDMXInBreak_mult = data(34 + mypos * 40)
            valDMXInMAB_mult = data(35 + mypos * 40)
            valDMXInMBB_mult = data(36 + mypos * 40)
            valDMXInMBSL_mult = data(37 + mypos * 40)
            ' Two more two-byte values at 38 and 40 complete the 16-bit section before the 32-bit
            ' values start at 42.
            valDMXInProt_len = Mainform.MakeInt16(data, 38 + mypos * 40)
            valDMXInReserve = Mainform.MakeInt16(data, 40 + mypos * 40)
            ' From here, values are spaced four bytes apart (42, 46, 50, 54, 58) and read with
            ' MakeInt32, unlike the 16-bit merge value in the DALDAREL layout.
            valDMXOutMerge_src = Mainform.MakeInt32(data, 42 + mypos * 40)
            ' The four values ending in Cnt, read from 46 onward, are stored as they appear in the
            ' buffer at construction time; the object does not refresh them.
            valDMXInEthernet_Out_Cnt = Mainform.MakeInt32(data, 46 + mypos * 40)
            valDMXInEthernet_Sync_Cnt = Mainform.MakeInt32(data, 50 + mypos * 40)
            valDMXInRx_Cnt = Mainform.MakeInt32(data, 54 + mypos * 40)
            ' The read at offset 58 is the last one in the record; the next record's first byte is
            ' at offset 62, that is, 22 + 40 * (pos + 1).
            valDMXOutTx_Cnt = Mainform.MakeInt32(data, 58 + mypos * 40)
        End Sub

        ''' <summary>
        ''' Properties only return fields set in the constructor, so an instance reflects the buffer
        ''' as it was when it was built.
        ''' </summary>
        Public ReadOnly Property DMXInMode() As Byte
            Get
                Return valDMXInMode
            End Get
        End Property
        Public ReadOnly Property DMXOutMode() As Byte
            Get
                Return valDMXOutMode
            End Get
        End Property
        Public ReadOnly Property DMXInStartcode() As Byte
            Get
                Return valDMXInStartcode
            End Get
        End Property
        Public ReadOnly Property DMXInFPS() As Byte
            Get
                Return valDMXInFPS
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_length() As Integer
            Get
                Return valDMXInBreak_length
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_length() As Integer
            Get
                Return valDMXInMAB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_length() As Integer
            Get
                Return valDMXInMBB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_length() As Integer
            Get
                Return valDMXInMBSL_length
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_mult() As Byte
            Get
                Return valDMXInBreak_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_mult() As Byte
            Get
                Return valDMXInMAB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_mult() As Byte
            Get
                Return valDMXInMBB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_mult() As Byte
            Get
                Return valDMXInMBSL_mult
            End Get
        End Property
        Public ReadOnly Property DMXInProt_len() As Integer
            Get
                Return valDMXInProt_len
            End Get
        End Property
        Public ReadOnly Property DMXInReserve() As Integer
            Get
                Return valDMXInReserve
            End Get
        End Property
        Public ReadOnly Property DMXOutMerge_src() As Integer
            Get
                Return valDMXOutMerge_src
            End Get
        End Property
        ''' <summary>
        ''' The count properties return the stored Int32 values unchanged; any wraparound handling
        ''' belongs to the caller.
        ''' </summary>
        Public ReadOnly Property DMXInEthernet_Out_Cnt() As Integer
            Get
                Return valDMXInEthernet_Out_Cnt
            End Get
        End Property
        Public ReadOnly Property DMXInEthernet_Sync_Cnt() As Integer
            Get
                Return valDMXInEthernet_Sync_Cnt
            End Get
        End Property
        Public ReadOnly Property DMXInRx_Cnt() As Integer
            Get
                Return valDMXInRx_Cnt
            End Get
        End Property
        Public ReadOnly Property DMXOutTx_Cnt() As Integer
            Get
                Return valDMXOutTx_Cnt
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reads the same 84-byte per-port layout as DALDARELStatePort, with the same offsets and array
    ''' sizes.
    ''' </summary>
    Public Class DALDARELNetState
        ''' <summary>
        ''' The caller's buffer replaces this 1501-byte allocation in the constructor.
        ''' </summary>
        Private data(1500) As Byte
        Private mypos As Int16

        Private oem As OEM

        Private valDMXInMode As Byte
        Private valDMXInStartcode As Byte
        Private valDMXInProt_len As Integer
        Private valDMXInBreak_length As Integer
        Private valDMXInMAB_length As Integer
        Private valDMXInMBB_length As Integer
        Private valDMXInMBSL_length As Integer
        Private valDMXInBreak_mult As Byte
        Private valDMXInMAB_mult As Byte
        Private valDMXInMBB_mult As Byte
        Private valDMXInMBSL_mult As Byte
        Private valDMXInEthernet_Out As Integer
        Private valDMXInFPS As Byte
        Private valDMXOutMode As Byte
        Private valDMXOutReserve As Byte
        Private valDMXOutMerge_src As Integer
        Private valEth_Protlen(3) As Integer
        Private valEth_Framerate(3) As Byte
        Private valEth_MAC0(5) As Byte
        Private valEth_MAC1(5) As Byte
        Private valEth_MAC2(5) As Byte
        Private valEth_MAC3(5) As Byte
        Private valEth_Pri(3) As Integer


        ''' <summary>
        ''' This must stay in step with DALDARELStatePort's constructor: the offsets and the 84-byte
        ''' stride are identical. Record pos starts at 18 + 84 * pos, and the last read starts at 88
        ''' + 84 * pos.
        ''' </summary>
        Public Sub New(ByVal daten() As Byte, ByVal pos As Int16)
            ' Keeps a reference to the caller's array, not a copy.
            data = daten
            mypos = pos

            ' The header value at offset 14 is identical for every pos in a given buffer.
            oem = Mainform.MakeInt16(data, 14)
            ' For pos = 0 this reads data(18); for pos = 3 it reads data(270), that is, 18 + 252.
            valDMXInMode = data(18 + mypos * 84)
            valDMXInStartcode = data(19 + mypos * 84)
            valDMXInProt_len = Mainform.MakeInt16(data, 20 + mypos * 84)
            valDMXInBreak_length = Mainform.MakeInt16(data, 22 + mypos * 84)
            valDMXInMAB_length = Mainform.MakeInt16(data, 24 + mypos * 84)
            valDMXInMBB_length = Mainform.MakeInt16(data, 26 + mypos * 84)
            valDMXInMBSL_length = Mainform.MakeInt16(data, 28 + mypos * 84)
            valDMXInBreak_mult = data(30 + mypos * 84)
            valDMXInMAB_mult = data(31 + mypos * 84)
            valDMXInMBB_mult = data(32 + mypos * 84)
            valDMXInMBSL_mult = data(33 + mypos * 84)
            ' As in the port class, offsets 34, 35 and 37 of the record are not read.
            valDMXInFPS = data(36 + mypos * 84)
            valDMXOutMode = data(38 + mypos * 84)
            valDMXOutMerge_src = Mainform.MakeInt16(data, 40 + mypos * 84)
            ' Interleaves three reads per index: a two-byte value from 46 + 2i, a byte from 54 +
            ' i, and a two-byte value from 82 + 2i.
            For i As Int16 = 0 To 3
                valEth_Protlen(i) = Mainform.MakeInt16(data, 46 + i * 2 + mypos * 84)
                valEth_Framerate(i) = data(54 + i + mypos * 84)
                valEth_Pri(i) = Mainform.MakeInt16(data, 82 + i * 2 + mypos * 84)
            Next
            ' Copies four six-byte runs starting at 58, 64, 70 and 76 of the record into separate
            ' arrays.
            For i As Int16 = 0 To 5
                valEth_MAC0(i) = data(58 + mypos * 84 + i)
                valEth_MAC1(i) = data(64 + mypos * 84 + i)
                valEth_MAC2(i) = data(70 + mypos * 84 + i)
                valEth_MAC3(i) = data(76 + mypos * 84 + i)
            Next
        End Sub

        ''' <summary>
        ''' Read-only access to values captured at construction; there are no setters, so only a new
        ''' instance reflects new buffer contents.
        ''' </summary>
        Public ReadOnly Property DMXInMode() As Byte
            Get
                Return valDMXInMode
            End Get
        End Property
        Public ReadOnly Property DMXInStartcode() As Byte
            Get
                Return valDMXInStartcode
            End Get
        End Property
        Public ReadOnly Property DMXInProt_len() As Integer
            Get
                Return valDMXInProt_len
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_length() As Integer
            Get
                Return valDMXInBreak_length
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_length() As Integer
            Get
                Return valDMXInMAB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_length() As Integer
            Get
                Return valDMXInMBB_length
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_length() As Integer
            Get
                Return valDMXInMBSL_length
            End Get
        End Property
        Public ReadOnly Property DMXInBreak_mult() As Byte
            Get
                Return valDMXInBreak_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMAB_mult() As Byte
            Get
                Return valDMXInMAB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBB_mult() As Byte
            Get
                Return valDMXInMBB_mult
            End Get
        End Property
        Public ReadOnly Property DMXInMBSL_mult() As Byte
            Get
                Return valDMXInMBSL_mult
            End Get
        End Property
        Public ReadOnly Property DMXInFPS() As Byte
            Get
                Return valDMXInFPS
            End Get
        End Property
        Public ReadOnly Property DMXInEthernet_Out() As Integer
            Get
                Return valDMXInEthernet_Out
            End Get
        End Property
        Public ReadOnly Property DMXOutMode() As Byte
            Get
                Return valDMXOutMode
            End Get
        End Property
        Public ReadOnly Property DMXOutReserve() As Byte
            Get
                Return valDMXOutReserve
            End Get
        End Property
        Public ReadOnly Property DMXOutMerge_src() As Integer
            Get
                Return valDMXOutMerge_src
            End Get
        End Property

        'ethernet
        Public ReadOnly Property Eth_Protlen() As Integer()
            Get
                ' Returns the internal array reference, so element writes by a caller change this
                ' instance's state.
                Return valEth_Protlen
            End Get
        End Property
        Public ReadOnly Property Eth_Framerate() As Byte()
            Get
                Return valEth_Framerate
            End Get
        End Property
        Public ReadOnly Property Eth_MAC0() As Byte()
            Get
                Return valEth_MAC0
            End Get
        End Property
        Public ReadOnly Property Eth_MAC1() As Byte()
            Get
                Return valEth_MAC1
            End Get
        End Property
        Public ReadOnly Property Eth_MAC2() As Byte()
            Get
                Return valEth_MAC2
            End Get
        End Property
        Public ReadOnly Property Eth_MAC3() As Byte()
            Get
                Return valEth_MAC3
            End Get
        End Property
        Public ReadOnly Property Eth_Pri() As Integer()
            Get
                Return valEth_Pri
            End Get
        End Property
    End Class


End Namespace
