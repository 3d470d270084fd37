' Parses one fixed-layout status packet of up to 1501 bytes into read-only values, all inside the
' constructor: header fields (ID string, opcode, firmware, OEM, port, protocol version), sixteen
' per-port state objects, the pull byte, SLX and SL menu, key, dimmer and pot values, a timestamp
' and a MAC address. The protocol version byte at offset 17 decides which port arrays are filled:
' version 17 fills the Prot17 arrays, and any other value fills DMX_State. After construction only
' the OEM property reads the raw bytes again. Revision is the only settable property and is not
' taken from the packet.
Namespace Protocol

Public Class DALDARELState


    ''' <summary>
    ''' The constructor always replaces this with the caller's array, so the initial 1501-byte
    ''' allocation is never read.
    ''' </summary>
    Private data(1500) As Byte

    ''' <summary>
    ''' A 32-bit read from bytes 1487-1490 of the resized buffer, widened to Long; unlike the other
    ''' parsed values it is a public, writable field.
    ''' </summary>
    Public timestamp As Long


    ''' <summary>
    ''' Every offset is fixed. A packet shorter than 1501 bytes is zero-padded, so its missing
    ''' fields parse as zero instead of throwing, and bytes past index 1500 are ignored.
    ''' </summary>
    Public Sub New(ByVal data() As Byte)

        ' Keeps the caller's array as given. The ReDim below resizes only the parameter, so OEM
        ' later reads this unresized array.
        Me.data = data

        Dim enc As System.Text.Encoding = System.Text.Encoding.ASCII

        ' Creates a new array with indices 0-1500 holding the packet's bytes, zero-filled past its
        ' end. Index 1500 is the last MAC byte, so every read below stays in range.
        ReDim Preserve data(1500)


        '11   uint32   globale Stimmer des lssstates - Artnetpaketes
        timestamp = Mainform.MakeInt32(data, 1487)

        '8    char [8]	10      Jegliche char [] Datentyp sind als ASCII 0 - Terminiert und max. 0x20 breit . 


        '       - sollte  'Art-Net'
        valArtID = enc.GetString(data, 0, 8)
        ' 2 Big Endian  Bei OpCode ist das MSB als erstes zu lesen (ala Motorolla)" 
        valOpCode = Mainform.MakeInt16(data, 8)

        ' vorher MakeInt, nur char) auf Protokollrev in Artnet umgestellt, Kanalwerte gering! 
        valFirmwareVerH = data(10)
        valFirmwareVer = data(11)

        ' siehe Artnet V3D
        valOemHi = data(14)
        valOem = data(15)

        'nur Prot 17
        valPort = Mainform.MakeInt16(data, 18)

        valProtver = data(17)

        ' For version 17, each of the 16 ports gets a DALDARELNetState, and it gets an LSSDMXState
        ' only when the port word is zero; DMX_State then stays all Nothing. Any other version
        ' fills only DMX_State and leaves both Prot17 arrays holding Nothing.
        If valProtver = 17 Then
            For i As Int16 = 0 To 15
                If valPort = 0 Then
                    ' Each port object receives the whole resized buffer and the index i (0-15),
                    ' not a slice of the buffer.
                    valDmxStateProt17(i) = New LSSDMXState(data, i)
                End If
                valNetStateProt17(i) = New DALDARELNetState(data, i)
            Next
        Else
            For i As Int16 = 0 To 15
                valDmxState(i) = New DALDARELStatePort(data, i)
            Next

        End If

        'Pull Byte
        valPB_State = CType(CByte(Mainform.MakeInt16(data, 1362)), PB_State)

        'Nicht mehr aktuell Ansteuerung:
        valPB_Ansp = CInt(Mainform.MakeInt32(data, 1364))

        'slx aus DaldarelSave
        valSLX_Menucfg_Outbuf = data(1368)
        ' The seven menu config bytes sit at consecutive offsets 1368-1374, one byte each.
        valSLX_Menucfg_Savemode = data(1369)
        valSLX_Menucfg_Savebuf = data(1370)
        valSLX_Menucfg_Time_in = data(1371)
        valSLX_Menucfg_Time_out = data(1372)
        valSLX_Menucfg_Dimtime_in = data(1373)
        valSLX_Menucfg_Dimtime_out = data(1374)

        valSLX_Skeys = data(1375)
        ' Keys and the two dimmer values are 4-byte words at 1376, 1380 and 1384, narrowed with
        ' CInt from the MakeInt32 result.
        valSLX_Keys = CInt(Mainform.MakeInt32(data, 1376))

        valSLX_Dim_In = CInt(Mainform.MakeInt32(data, 1380))
        valSLX_Dim_Out = CInt(Mainform.MakeInt32(data, 1384))
        valSLX_Potctrl = data(1388)
        ' Each of the five bytes 1389-1393 is appended as a space followed by its Hexx text, so
        ' the result always begins with a space.
        Dim tmp As String = String.Empty
        For i As Int16 = 0 To 4
            tmp &= " " & Hexx(data(1389 + i))
        Next

        valSLX_Potival5 = tmp


        ' The SL block starts with two single bytes at 1394-1395, followed by eight 4-byte pot
        ' words from 1396 through 1427 (1396 + 8 × 4 = 1428).
        valSL_Last_Cue = data(1394)
        valSL_Flags = data(1395)

        '32 Millisekunden fehlen
        valSL_Poti1 = Mainform.MakeInt32(data, 1396)
        valSL_Poti2 = Mainform.MakeInt32(data, 1400)
        valSL_Poti3 = Mainform.MakeInt32(data, 1404)

        valSL_Poti4 = Mainform.MakeInt32(data, 1408)
        valSL_Poti5 = Mainform.MakeInt32(data, 1412)
        valSL_Poti6 = Mainform.MakeInt32(data, 1416)

        valSL_Poti7 = Mainform.MakeInt32(data, 1420)
        valSL_Poti8 = Mainform.MakeInt32(data, 1424)

        ' Summe and Status follow the pots at 1428-1429, and Usedreg then takes bytes 1430-1433.
        valSL_Summe = data(1428)
        valSL_Status = data(1429)
        valSL_Usedreg = Mainform.MakeInt32(data, 1430)

        ' The six MAC bytes at 1495-1500 end exactly at the buffer's last index. GetAddressBytes
        ' hands them back as the array that MAC formats.
        Dim MACArr(5) As Byte
        Array.Copy(data, 1495, MACArr, 0, 6)
        valMAC = New System.Net.NetworkInformation.PhysicalAddress(MACArr)
        valMACBytes = valMAC.GetAddressBytes()

    End Sub

    'Nur bei Prot 15!
    Public ReadOnly Property OEM() As OEM
        Get
            ' Combines bytes 14 and 15 of the array stored by the constructor, the same bytes that
            ' valOemHi and valOem hold separately. It reads them anew on every call.
            Return CType(Mainform.MakeInt16(data, 14), OEM)
        End Get
    End Property

    Private valMAC As System.Net.NetworkInformation.PhysicalAddress

    Private valMACBytes() As Byte

    ''' <summary>
    ''' Each byte becomes two hex digits plus a colon, giving 6 × 3 = 18 characters; Remove(17, 1)
    ''' then drops the trailing colon, for example 00:1A:2B:3C:4D:5E. Starting buf from Nothing
    ''' works because &amp;= treats it as an empty string.
    ''' </summary>
    Public ReadOnly Property MAC() As String
        Get
            Dim buf As String = Nothing
            For Each b As Byte In valMACBytes
                buf &= b.ToString("X2") + ":"
            Next
            Return buf.Remove(17, 1)

        End Get
    End Property

    Private valRevision As String = ""

    ''' <summary>
    ''' Never filled from the packet and empty until a caller sets it. These attributes show it
    ''' under Reports in a PropertyGrid.
    ''' </summary>
    <System.ComponentModel.Description("")> _
     <System.ComponentModel.Category("Reports")> _
     <System.ComponentModel.Browsable(True)> _
    Public Property Revision() As String
        Get
            Return valRevision
        End Get
        Set(ByVal value As String)
            valRevision = value
        End Set
    End Property

    ''' <summary>
    ''' The 8 ASCII bytes at offsets 0-7 as decoded, with any zero terminator kept as a character,
    ''' so comparisons must allow for it.
    ''' </summary>
    Private valArtID As String

    Private valOpCode As Int32

    Private valFirmwareVerH As Byte

    Private valFirmwareVer As Byte

    ''' <summary>
    ''' Offsets 14 and 15 are stored separately here, while OEM combines the same two bytes.
    ''' </summary>
    Private valOemHi As Int32

    Private valOem As Int32

    'Prot17
    Private valPort As Int32

    ''' <summary>
    ''' Filled only when Protver is not 17.
    ''' </summary>
    Private valDmxState(15) As DALDARELStatePort

    ''' <summary>
    ''' Filled only for version 17 with a port word of zero.
    ''' </summary>
    Private valDmxStateProt17(15) As LSSDMXState

    ''' <summary>
    ''' Filled for every port when Protver is 17.
    ''' </summary>
    Private valNetStateProt17(15) As DALDARELNetState

    Private valPB_State As PB_State

    Private valPB_Ansp As Int32

    'SLX ARTNET
    Private valSLX_Menucfg_Outbuf As Byte

    Private valSLX_Menucfg_Savemode As Byte

    Private valSLX_Menucfg_Savebuf As Byte

    Private valSLX_Menucfg_Time_in As Byte

    Private valSLX_Menucfg_Time_out As Byte

    Private valSLX_Menucfg_Dimtime_in As Byte

    Private valSLX_Menucfg_Dimtime_out As Byte

    Private valSLX_Skeys As Byte

    ''' <summary>
    ''' Stored as Int32 but exposed as Long by SLX_Keys.
    ''' </summary>
    Private valSLX_Keys As Int32

    Private valSLX_Dim_In As Int32

    Private valSLX_Dim_Out As Int32

    Private valSLX_Potctrl As Byte

    ''' <summary>
    ''' Holds the space-separated Hexx text of five bytes, not a number.
    ''' </summary>
    Private valSLX_Potival5 As String

    Private valSL_Last_Cue As Byte

    Private valSL_Flags As Byte

    Private valSL_Poti1 As Long

    Private valSL_Poti2 As Long

    Private valSL_Poti3 As Long

    Private valSL_Poti4 As Long

    Private valSL_Poti5 As Long

    Private valSL_Poti6 As Long

    Private valSL_Poti7 As Long

    Private valSL_Poti8 As Long

    Private valSL_Summe As Byte

    Private valSL_Status As Byte

    Private valSL_Usedreg As Long

    ''' <summary>
    ''' Taken from offset 17; it selects the parsing branch in the constructor.
    ''' </summary>
    Private valProtver As Byte


    Public ReadOnly Property Protver() As Byte
        Get
            Return valProtver
        End Get
    End Property


    ''' <summary>
    ''' Entries are Nothing unless Protver is 17 and the port word was zero.
    ''' </summary>
    Public ReadOnly Property DMX_State_Prot17() As LSSDMXState()
        Get
            Return valDmxStateProt17
        End Get

    End Property

    ''' <summary>
    ''' Every entry is Nothing when Protver is 17.
    ''' </summary>
    Public ReadOnly Property DMX_State() As DALDARELStatePort()
        Get
            Return valDmxState
        End Get

    End Property


    ''' <summary>
    ''' DMX_State_0 through DMX_State_15 each return one entry of valDmxState, so each of them is
    ''' Nothing for a version 17 packet.
    ''' </summary>
    Public ReadOnly Property DMX_State_0() As DALDARELStatePort
        Get
            Return valDmxState(0)
        End Get

    End Property

    Public ReadOnly Property DMX_State_1() As DALDARELStatePort
        Get
            Return valDmxState(1)
        End Get

    End Property

    Public ReadOnly Property DMX_State_2() As DALDARELStatePort
        Get
            Return valDmxState(2)
        End Get

    End Property

    Public ReadOnly Property DMX_State_3() As DALDARELStatePort
        Get
            Return valDmxState(3)
        End Get

    End Property

    Public ReadOnly Property DMX_State_4() As DALDARELStatePort
        Get
            Return valDmxState(4)
        End Get

    End Property

    Public ReadOnly Property DMX_State_5() As DALDARELStatePort
        Get
            Return valDmxState(5)
        End Get

    End Property

    Public ReadOnly Property DMX_State_6() As DALDARELStatePort
        Get
            Return valDmxState(6)
        End Get

    End Property

    Public ReadOnly Property DMX_State_7() As DALDARELStatePort
        Get
            Return valDmxState(7)
        End Get

    End Property

    Public ReadOnly Property DMX_State_8() As DALDARELStatePort
        Get
            Return valDmxState(8)
        End Get

    End Property

    Public ReadOnly Property DMX_State_9() As DALDARELStatePort
        Get
            Return valDmxState(9)
        End Get

    End Property

    Public ReadOnly Property DMX_State_10() As DALDARELStatePort
        Get
            Return valDmxState(10)
        End Get

    End Property


    Public ReadOnly Property DMX_State_11() As DALDARELStatePort
        Get
            Return valDmxState(11)
        End Get

    End Property


    Public ReadOnly Property DMX_State_12() As DALDARELStatePort
        Get
            Return valDmxState(12)
        End Get

    End Property

    Public ReadOnly Property DMX_State_13() As DALDARELStatePort
        Get
            Return valDmxState(13)
        End Get

    End Property


    Public ReadOnly Property DMX_State_14() As DALDARELStatePort
        Get
            Return valDmxState(14)
        End Get

    End Property


    Public ReadOnly Property DMX_State_15() As DALDARELStatePort
        Get
            Return valDmxState(15)
        End Get

    End Property


    ''' <summary>
    ''' Returns the enum parsed from bytes 1362-1363 as an Integer; the constructor's CByte needs
    ''' that word to be within 0-255.
    ''' </summary>
    Public ReadOnly Property PB_State() As Integer
        Get
            Return valPB_State
        End Get

    End Property


    ''' <summary>
    ''' Widens the Int32 read from bytes 1364-1367.
    ''' </summary>
    Public ReadOnly Property PB_Ansp() As Long
        Get
            Return valPB_Ansp
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Outbuf() As Byte
        Get
            Return valSLX_Menucfg_Outbuf
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Savemode() As Byte
        Get
            Return valSLX_Menucfg_Savemode
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Savebuf() As Byte
        Get
            Return valSLX_Menucfg_Savebuf
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Time_in() As Byte
        Get
            Return valSLX_Menucfg_Time_in
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Time_out() As Byte
        Get
            Return valSLX_Menucfg_Time_out
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Dimtime_in() As Byte
        Get
            Return valSLX_Menucfg_Dimtime_in
        End Get

    End Property


    Public ReadOnly Property SLX_Menucfg_Dimtime_out() As Byte
        Get
            Return valSLX_Menucfg_Dimtime_out
        End Get

    End Property

    Public ReadOnly Property SLX_Skeys() As Byte
        Get
            Return valSLX_Skeys
        End Get

    End Property


    Public ReadOnly Property SLX_Keys() As Long
        Get
            Return valSLX_Keys
        End Get

    End Property


    ''' <summary>
    ''' Taken from bytes 1380-1383; SLX_Dim_Out uses the next four bytes, 1384-1387.
    ''' </summary>
    Public ReadOnly Property SLX_Dim_In() As Long
        Get
            Return valSLX_Dim_In
        End Get

    End Property


    Public ReadOnly Property SLX_Dim_Out() As Long
        Get
            Return valSLX_Dim_Out
        End Get

    End Property


    Public ReadOnly Property SLX_Potctrl() As Byte
        Get
            Return valSLX_Potctrl
        End Get

    End Property


    ''' <summary>
    ''' Five hex fields from bytes 1389-1393, each preceded by a space.
    ''' </summary>
    Public ReadOnly Property SLX_Potival5() As String
        Get
            Return valSLX_Potival5
        End Get

    End Property


    Public ReadOnly Property SL_Last_Cue() As Byte
        Get
            Return valSL_Last_Cue
        End Get

    End Property


    Public ReadOnly Property SL_Flags() As Byte
        Get
            Return valSL_Flags
        End Get

    End Property

    ''' <summary>
    ''' Pot values are 32-bit reads widened to Long. SL_Poti1 comes from offset 1396, and each later
    ''' pot is 4 bytes further on, ending with SL_Poti8 at 1424.
    ''' </summary>
    Public ReadOnly Property SL_Poti1() As Long
        Get
            Return valSL_Poti1
        End Get

    End Property


    Public ReadOnly Property SL_Poti2() As Long
        Get
            Return valSL_Poti2
        End Get

    End Property


    Public ReadOnly Property SL_Poti3() As Long
        Get
            Return valSL_Poti3
        End Get

    End Property


    Public ReadOnly Property SL_Poti4() As Long
        Get
            Return valSL_Poti4
        End Get

    End Property


    Public ReadOnly Property SL_Poti5() As Long
        Get
            Return valSL_Poti5
        End Get

    End Property


    Public ReadOnly Property SL_Poti6() As Long
        Get
            Return valSL_Poti6
        End Get

    End Property


    Public ReadOnly Property SL_Poti7() As Long
        Get
            Return valSL_Poti7
        End Get

    End Property


    Public ReadOnly Property SL_Poti8() As Long
        Get
            Return valSL_Poti8
        End Get

    End Property


    Public ReadOnly Property SL_Summe() As Byte
        Get
            Return valSL_Summe
        End Get

    End Property


    Public ReadOnly Property SL_Status() As Byte
        Get
            Return valSL_Status
        End Get

    End Property


    ''' <summary>
    ''' Read from bytes 1430-1433, the last field before the timestamp.
    ''' </summary>
    Public ReadOnly Property SL_Usedreg() As Long
        Get
            Return valSL_Usedreg
        End Get

    End Property


End Class

End Namespace
