' Stand-in for one lighting gateway of part 004 (see Program.vb): its state, what it does with the
' packets it is sent, and its replies in the byte layouts that the program's parse code reads
' (ArtReply.vb, DALDARELReply.Parse.vb, DALDARELDimReply.vb, LSSMPRMReply.vb, DALDARELState.vb,
' EthMedia.vb, ArtDiagData.vb). Settings arrive in the layouts of the program's Send methods and
' are stored into the reply blob of their family at the offsets the parse code reads them from.
Public Enum Family
    Art = 0         ' ArtPollReply only
    DalDarel = 1    ' + 0x4C52
    Dimmer = 2      ' + 0x4C52, 0x4C57
    Mprm = 3        ' + 0x4C52, 0x4C59
    Rc = 4          ' + 0x4C52, 0x4C55
End Enum

Public Class Gateway
    ' OEM, revision (also the firmware family the NodeReport names), short name, location
    Private Shared ReadOnly Kinds As Object()() = {
        New Object() {&HFF, "1", "Art-Net Node", "Lab"},
        New Object() {&H472, "1", "MasterGate", "Hall A"},
        New Object() {&H475, "22", "PowerDim", "Hall A"},
        New Object() {&HF40, "2", "MasterPort RM", "Hall B"},
        New Object() {&H473, "3", "RailController", "Hall B"}}

    Private Class Universe
        Public Levels(511) As Byte, Length As Integer, Seen As DateTime, Count As Integer, Rate As Integer, Window As DateTime
    End Class

    Public ReadOnly Kind As Family
    Public ReadOnly Ip As IPAddress
    Public Sock As UdpClient
    Public InputUniverse As Integer, InputLevels As Byte()
    Private ReadOnly Oem As Integer, Revision As String, Mac As Byte()
    Private ShortName(17) As Byte, LongName(63) As Byte
    Private Status As Byte, NetSw As Byte, SubSw As Byte, SwIn(3) As Byte, SwOut(3) As Byte
    Private VerH As Byte = 1, VerL As Byte, Build As Integer, Ubea As Byte
    Private SwVersion As String, SwDate As New DateTime(2024, 6, 1, 12, 0, 0)
    Private Dal As Byte(), Fam As Byte()
    Private ReadOnly Patches As New Dictionary(Of Byte, Byte())
    Private ReadOnly DmxOut As New Dictionary(Of Integer, Universe)
    Private ReadOnly Pollers As New Dictionary(Of IPAddress, DateTime)
    Private InputSeq As Byte, InputSent As DateTime
    Private PollCount As Integer, Starts As Integer = 1
    Private BootTime As DateTime = DateTime.Now, ResetUntil As DateTime
    Private ClockOffset As TimeSpan = New DateTime(2000, 1, 1) - DateTime.Now   ' the clock runs from 2000-01-01 until a time sync
    Private LastMessage As String = ""
    Private ReadOnly Events As New List(Of String)
    Private FwBuf As MemoryStream, FwType As Integer, FwBlock As Integer, FwWords As Integer
    Private FwImage As Byte(), UbeaImage As Byte()

    Sub New(kind As Family, ip As IPAddress)
        Me.Kind = kind
        Me.Ip = ip
        Oem = Kinds(kind)(0)
        Revision = Kinds(kind)(1)
        ' The third address byte too: stand-ins on other 127.0.n nets of this machine, which the
        ' program also finds, must not share MACs (the program matches state replies by MAC).
        Mac = New Byte() {2, &H4C, &H53, ip.GetAddressBytes()(2), CByte(kind), ip.GetAddressBytes()(3)}
        VerL = CByte(10 + kind)
        Build = 300 + kind
        SwVersion = "V" & VerH & "." & VerL
        FactoryDefaults()
    End Sub

    Public ReadOnly Property ShortText As String
        Get
            Return Text(ShortName)
        End Get
    End Property

    ''' <summary>The settings a factory reset restores; address, MAC and firmware stay.</summary>
    Private Sub FactoryDefaults()
        ShortName = New Byte(17) {}
        Str(ShortName, 0, Kinds(Kind)(2), 18)
        LongName = NameField(Kinds(Kind)(2) & " " & (Kind + 1), Kinds(Kind)(3))
        Status = &HE0   ' indicator normal, network authority
        NetSw = 0 : SubSw = 0
        For i As Integer = 0 To 3
            SwIn(i) = CByte(i) : SwOut(i) = CByte(i)
        Next
        Dal = DalDefaults()
        Fam = FamDefaults()
        Patches.Clear()
    End Sub

    Public Sub Handle(d As Byte(), from As IPAddress)
        If DateTime.Now < ResetUntil Then Return   ' restarting: silent
        Select Case d(8) Or (CInt(d(9)) << 8)
            Case &H2000
                Poll(d, from)
            Case &H2100
                If d.Length >= 172 Then
                    LastMessage = Encoding.ASCII.GetString(d, 108, 64).TrimEnd(ChrW(0), " "c)
                    Note("message from " & from.ToString() & ": " & LastMessage)
                End If
            Case &H6000
                Address(d, from)
            Case &H4C53
                If Kind <> Family.Art AndAlso d.Length >= 908 Then
                    StoreDal(d)
                    Send(DalReply(), from)
                End If
            Case &H4C58
                If Kind = Family.Dimmer AndAlso d.Length >= 564 Then
                    StoreDim(d)
                    Send(DimReply(), from)
                End If
            Case &H4C5A, &H4C56
                Dim mine As Boolean = If(d(8) = &H5A, Kind = Family.Mprm, Kind = Family.Rc)
                If mine AndAlso d.Length > 18 Then
                    StoreMirror(d)
                    Send(Mirror(), from)
                End If
            Case &H4C5C
                If Kind <> Family.Art AndAlso d.Length >= 1088 Then Patch(d, from)
            Case &H9800
                If d.Length >= 23 Then TimeSync(d)
            Case &HF200
                Firmware(d, from)
            Case &H5000
                If d.Length >= 18 Then Dmx(d)
        End Select
    End Sub

    Private Sub Poll(d As Byte(), from As IPAddress)
        Pollers(from) = DateTime.Now
        PollCount += 1
        Send(PollReply(), from)
        Dim flags As Byte = If(d.Length > 12, d(12), CByte(0))
        ' TalkToMe bit 0 asks for the extended replies, bit 2 for diagnostics (bit 3: unicast)
        If (flags And 1) <> 0 AndAlso Kind <> Family.Art Then
            Send(DalReply(), from)
            If Kind = Family.Dimmer Then Send(DimReply(), from)
            If Kind = Family.Mprm OrElse Kind = Family.Rc Then Send(Mirror(), from)
            Send(StateReply(), from)
        End If
        If (flags And 4) <> 0 Then Send(DiagData(), If((flags And 8) <> 0, from, Program.Broadcast))
    End Sub

    ''' <summary>ArtAddress: names and switches (bit 7 set = program), byte 106 the command.</summary>
    Private Sub Address(d As Byte(), from As IPAddress)
        If d.Length < 107 Then Return
        If d(14) <> 0 Then Array.Copy(d, 14, ShortName, 0, 18) : Note("short name " & Text(ShortName))
        If d(32) <> 0 Then Array.Copy(d, 32, LongName, 0, 64) : Note("long name " & Text(LongName))
        If (d(12) And &H80) <> 0 Then NetSw = CByte(d(12) And &H7F)
        If (d(104) And &H80) <> 0 Then SubSw = CByte(d(104) And &HF)
        For i As Integer = 0 To 3
            If (d(96 + i) And &H80) <> 0 Then SwIn(i) = CByte(d(96 + i) And &HF)
            If (d(100 + i) And &H80) <> 0 Then SwOut(i) = CByte(d(100 + i) And &HF)
        Next
        Select Case d(106)
            Case 2 : Indicator(&HC0, "identify off")
            Case 3 : Indicator(&H80, "mute")
            Case 4 : Indicator(&H40, "identify on")
            Case &HA : FactoryDefaults() : Note("factory defaults")
            Case &HC : Restart() : Return
        End Select
        Send(PollReply(), from)
    End Sub

    Private Sub Indicator(bits As Byte, what As String)
        Status = CByte((Status And &H3F) Or bits)
        Note(what)
    End Sub

    ''' <summary>A reset: silent for two seconds, then back with a new start count and uptime.</summary>
    Private Sub Restart()
        ResetUntil = DateTime.Now.AddSeconds(2)
        BootTime = ResetUntil
        Starts += 1
        PollCount = 0
        Status = CByte((Status And &H3F) Or &HC0)
        FwBuf = Nothing
        Note("reset")
    End Sub

    ' 0x4C53 (DALDARELReply.Send): bytes 12, 20..235 lie where 0x4C52 has them, 236..243 go to
    ' contrast and PSU bytes, 288..907 lie 498 bytes further on. The IP at 16 stays this address.
    Private Sub StoreDal(d As Byte())
        Dal(12) = d(12)
        Array.Copy(d, 20, Dal, 20, 216)
        Dal(658) = d(236) : Dal(661) = d(239) : Dal(672) = d(242) : Dal(673) = d(243)
        Array.Copy(d, 288, Dal, 786, 620)
        Dim asked As New IPAddress(d.Skip(16).Take(4).ToArray())
        If Not asked.Equals(Ip) Then Note("address " & asked.ToString() & " not taken: a stand-in keeps its own")
        Note("settings 0x4C53 stored")
    End Sub

    ' 0x4C58 (DALDARELDimReply.Send): header 16..53 at the same offsets, channel n's 20-byte
    ' record at 60+20n goes to the 40-byte block at 100+40n, option relay r (540+8r) to the
    ' 12-byte record at 1100+12r.
    Private Sub StoreDim(d As Byte())
        Array.Copy(d, 16, Fam, 16, 38)
        For n As Integer = 0 To 23
            Array.Copy(d, 60 + 20 * n, Fam, 100 + 40 * n, 4)
            Array.Copy(d, 66 + 20 * n, Fam, 106 + 40 * n, 11)
        Next
        For r As Integer = 0 To 2
            Array.Copy(d, 540 + 8 * r, Fam, 1100 + 12 * r, 8)
        Next
        Note("settings 0x4C58 stored")
    End Sub

    ' 0x4C5A (LSSMPRMReply.Send) and 0x4C56 lay their bytes from 16 on as the reply reads them.
    Private Sub StoreMirror(d As Byte())
        Dim f(d.Length - 1) As Byte
        Array.Copy(Fam, f, 16)
        Array.Copy(d, 16, f, 16, d.Length - 16)
        Fam = f
        Note("settings 0x" & Hex(d(8) Or (CInt(d(9)) << 8)) & " stored")
    End Sub

    Private Sub Patch(d As Byte(), from As IPAddress)
        Dim slot As Byte = d(56)
        If d(16) = 1 Then
            Patches(slot) = d.Take(1088).ToArray()
            Note("patch " & slot & " written")
            Return
        End If
        Dim p(1087) As Byte
        If Patches.ContainsKey(slot) Then
            Array.Copy(Patches(slot), 20, p, 20, 1068)
        Else
            Str(p, 24, New String(" "c, 32), 32)
            For n As Integer = 0 To 511   ' one to one
                p(64 + 2 * n) = CByte((n + 1) >> 8) : p(65 + 2 * n) = CByte((n + 1) And &HFF)
            Next
        End If
        Head(p, &H4C5B) : p(11) = 14 : Put16(p, 14, Oem) : Put16(p, 18, Oem) : p(56) = slot
        Send(p, from)
    End Sub

    Private Sub TimeSync(d As Byte())
        Dim t As New DateTime(1900 + ((CInt(d(20)) << 8) Or d(21)), d(19) + 1, d(18), d(17), d(16), d(15))
        ClockOffset = t - DateTime.Now
        Note("time set to " & t.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

    ''' <summary>0xF200: type 0/1/2 firmware first/next/last, 3/4/5 the same for UBEA; block id
    ''' at 15, length in 16-bit words at 16..19, 1024 data bytes from 40. Acknowledged with 0xF300:
    ''' 0 block good, 1 all good, 255 refused (wrong length, order or transfer).</summary>
    Private Sub Firmware(d As Byte(), from As IPAddress)
        Dim ack As Byte = 255
        If d.Length <> 1064 OrElse d(14) > 5 Then
            Note("firmware block refused: " & d.Length & " bytes")
        Else
            Dim typ As Integer = d(14), blk As Integer = d(15), kind As Integer = If(d(14) < 3, 0, 3)
            Dim words As Integer = (CInt(d(16)) << 24) Or (CInt(d(17)) << 16) Or (CInt(d(18)) << 8) Or d(19)
            If typ = kind Then
                If blk = 0 Then
                    FwBuf = New MemoryStream() : FwType = kind : FwWords = words : FwBlock = 0
                    FwBuf.Write(d, 40, 1024)
                    ack = 0
                Else
                    Note("firmware block refused: first block " & blk)
                End If
            ElseIf FwBuf Is Nothing OrElse FwType <> kind OrElse FwWords <> words Then
                Note("firmware block refused: no matching transfer")
            ElseIf blk = FwBlock AndAlso typ = kind + 1 Then
                ack = 0   ' the same block again: acknowledged, kept once
            ElseIf blk <> ((FwBlock + 1) And 255) Then
                Note("firmware block refused: block " & blk & " after " & FwBlock)
            Else
                FwBuf.Write(d, 40, 1024)
                FwBlock = blk
                ack = 0
                If typ = kind + 2 Then
                    If FwBuf.Length >= FwWords * 2L Then
                        Install(FwBuf.ToArray().Take(FwWords * 2).ToArray(), kind)
                        ack = 1
                    Else
                        Note("firmware refused: " & FwBuf.Length & " bytes, " & FwWords & " words announced")
                        ack = 255
                    End If
                    FwBuf = Nothing
                End If
            End If
        End If
        If ack = 255 Then FwBuf = Nothing   ' a refused block ends the transfer
        Dim p(35) As Byte
        Head(p, &HF300) : p(11) = 14 : p(14) = ack
        Send(p, from)
    End Sub

    ''' <summary>The version is read where the program reads it: the four characters that end
    ''' one before the "#" marker in bytes 4..33, e.g. "1.20 #1".</summary>
    Private Sub Install(img As Byte(), kind As Integer)
        Dim ver As String = ""
        For i As Integer = 5 To Math.Min(33, img.Length - 1)
            If img(i) = 35 Then ver = Encoding.ASCII.GetString(img, i - 5, 4)
        Next
        Dim parts As String() = ver.Split("."c)
        Dim h, l As Integer
        Dim ok As Boolean = parts.Length = 2 AndAlso Integer.TryParse(parts(0), h) AndAlso Integer.TryParse(parts(1), l) AndAlso h < 256 AndAlso l < 256
        If kind = 0 Then
            FwImage = img
            SwDate = DeviceNow()
            If ok Then VerH = CByte(h) : VerL = CByte(l) : SwVersion = "V" & ver
        Else
            UbeaImage = img
            If ok Then Ubea = CByte(l)
        End If
        Note(If(kind = 0, "firmware ", "UBEA ") & img.Length & " bytes installed" & If(ok, ", version " & ver, ""))
    End Sub

    Private Sub Dmx(d As Byte())
        Dim addr As Integer = d(14) Or ((d(15) And &H7F) << 8)
        Dim u As Universe = Nothing
        If Not DmxOut.TryGetValue(addr, u) Then
            u = New Universe()
            DmxOut(addr) = u
            Note("ArtDMX on universe " & addr)
        End If
        u.Length = Math.Min((CInt(d(16)) << 8) Or d(17), Math.Min(512, d.Length - 18))
        Array.Clear(u.Levels, 0, 512)
        Array.Copy(d, 18, u.Levels, 0, u.Length)
        u.Seen = DateTime.Now
        If (u.Seen - u.Window).TotalSeconds >= 1 Then
            u.Rate = u.Count : u.Count = 0 : u.Window = u.Seen
        End If
        u.Count += 1
    End Sub

    ''' <summary>Sends the input levels set from stdin as ArtDMX to whoever polled in the last minute.</summary>
    Public Sub SendInput()
        If InputLevels Is Nothing Then Return
        Dim p(529) As Byte
        InputSeq = CByte(InputSeq Mod 255 + 1)
        Head(p, &H5000) : p(11) = 14 : p(12) = InputSeq
        p(14) = CByte(InputUniverse And &HFF) : p(15) = CByte((InputUniverse >> 8) And &H7F) : Put16(p, 16, 512)
        InputLevels.CopyTo(p, 18)
        For Each kv As KeyValuePair(Of IPAddress, DateTime) In Pollers.ToList()
            If Recent(kv.Value, 60) Then Send(p, kv.Key)
        Next
        InputSent = DateTime.Now
    End Sub

    ' ---------------------------------------------------------------- replies

    Private Function PollReply() As Byte()
        Dim p(238) As Byte
        Head(p, &H2100)
        Ip.GetAddressBytes().CopyTo(p, 10)
        p(14) = &H36 : p(15) = &H19 : p(16) = VerH : p(17) = VerL : p(18) = NetSw : p(19) = SubSw
        Put16(p, 20, Oem) : p(22) = Ubea : p(23) = Status : p(24) = &H53 : p(25) = &H4C
        ShortName.CopyTo(p, 26)
        LongName.CopyTo(p, 44)
        ' "#code [count] cmos:firmware family": FirmwareGUI splits the text after "] " at ":"
        Str(p, 108, String.Format("#0001 [{0:0000}] 0:{1}", PollCount Mod 10000, Revision), 64)
        p(173) = 4
        For i As Integer = 0 To 3
            p(174 + i) = &HC0
            If Recent(InputSent, 3) AndAlso InputUniverse = PortAddr(SwIn(i)) Then p(178 + i) = &H80
            Dim u As Universe = Nothing
            If DmxOut.TryGetValue(PortAddr(SwOut(i)), u) AndAlso Recent(u.Seen, 3) Then p(182 + i) = &H80
            p(186 + i) = SwIn(i) : p(190 + i) = SwOut(i)
        Next
        Str(p, 197, Revision, 3)
        Mac.CopyTo(p, 201)
        Ip.GetAddressBytes().CopyTo(p, 207)
        p(211) = 1 : p(212) = 8
        Return p
    End Function

    Private Function DalReply() As Byte()
        Dim p As Byte() = CType(Dal.Clone(), Byte())
        Head(p, &H4C52) : Put16(p, 10, Build) : Put16(p, 14, Oem)
        Ip.GetAddressBytes().CopyTo(p, 16)
        Mac.CopyTo(p, 236)
        Str(p, 328, Revision, 3)
        p(322) = &H24 : p(323) = 6 : p(324) = 1 : Str(p, 338, "12:00:00", 8)
        Put32(p, 360, CInt(Uptime().TotalSeconds)) : Put32(p, 364, Starts)
        Put32(p, 377, 1048576) : Put32(p, 381, 4194304)   ' RAM and flash size (firmware debug)
        Str(p, 482, SwVersion, 24) : Str(p, 506, SwDate.ToString("yyyy-MM-dd HH:mm:ss"), 24)
        Dim size As Integer = If(FwImage Is Nothing, 196608, FwImage.Length)
        Put32(p, 554, size) : Put32(p, 558, size + 65536) : Put32(p, 562, 4194304 - size - 65536)
        Return p
    End Function

    ''' <summary>Settings as stored; each channel's current (block +32, tenths of an ampere) and the
    ''' phase sums follow the levels last received on output port 1's universe.</summary>
    Private Function DimReply() As Byte()
        Dim p As Byte() = CType(Fam.Clone(), Byte())
        Head(p, &H4C57) : Put16(p, 10, Build) : Put16(p, 14, Oem)
        Dim u As Universe = Nothing
        DmxOut.TryGetValue(PortAddr(SwOut(0)), u)
        Dim phase(2) As Integer
        For n As Integer = 0 To 24
            Dim b As Integer = 100 + 40 * n
            Dim a As Integer = (CInt(p(b)) << 8) Or p(b + 1)
            Dim level As Integer = If(u IsNot Nothing AndAlso a >= 1 AndAlso a <= 512, u.Levels(a - 1), 0)
            Dim tenths As Integer = level * p(44) * 10 \ 255
            Put16(p, b + 32, tenths)
            phase(n Mod 3) += tenths
        Next
        For i As Integer = 0 To 2
            Put16(p, 60 + 2 * i, 230) : Put16(p, 66 + 2 * i, 50) : Put16(p, 72 + 2 * i, phase(i))
        Next
        Return p
    End Function

    Private Function Mirror() As Byte()
        Dim p As Byte() = CType(Fam.Clone(), Byte())
        Head(p, If(Kind = Family.Mprm, &H4C59, &H4C55)) : Put16(p, 10, Build) : Put16(p, 14, Oem)
        Return p
    End Function

    ''' <summary>0x4C54 in the 84-byte port layout: per output port the length and rate of the
    ''' ArtDMX it receives; the SLX bytes from the stored settings.</summary>
    Private Function StateReply() As Byte()
        Dim p(1433) As Byte
        Head(p, &H4C54) : Put16(p, 10, Build) : Put16(p, 14, Oem)
        For i As Integer = 0 To 3
            Dim u As Universe = Nothing
            If DmxOut.TryGetValue(PortAddr(SwOut(i)), u) AndAlso Recent(u.Seen, 3) Then
                Put16(p, 46 + 84 * i, u.Length)
                p(54 + 84 * i) = CByte(Math.Min(255, u.Rate))
            End If
        Next
        p(1368) = Dal(217) : p(1369) = Dal(218) : p(1370) = Dal(219)
        Array.Copy(Dal, 223, p, 1371, 4)
        Return p
    End Function

    Private Function DiagData() As Byte()
        Dim t As String = String.Format("{0}: up {1:hh\:mm\:ss}, clock {2:yyyy-MM-dd HH:mm:ss}, starts {3}, polls {4}; {5}",
            Text(ShortName), Uptime(), DeviceNow(), Starts, PollCount, String.Join("; ", Events))
        If t.Length > 511 Then t = t.Substring(0, 511)
        Dim p(18 + t.Length) As Byte
        Head(p, &H2300) : p(11) = 14 : p(13) = &H10 : Put16(p, 16, t.Length + 1)
        Str(p, 18, t, t.Length)
        Return p
    End Function

    ' ---------------------------------------------------------------- defaults

    Private Function DalDefaults() As Byte()
        Dim p(1405) As Byte
        p(20) = 255                                     ' subnet 255.0.0.0
        p(31) = 40 : Put16(p, 32, 3) : Put16(p, 34, 200) : Put16(p, 36, 20)
        For i As Integer = 0 To 7                       ' ports on universes 1..8 (0 is off)
            Put16(p, 40 + 10 * i, i + 1) : Put16(p, 46 + 10 * i, 100)
            p(118 + 10 * i) = 1 : Put16(p, 120 + 10 * i, i + 1)
        Next
        p(198) = &H11 : p(199) = 60 : p(200) = 30 : p(201) = 10
        Put16(p, 230, 9)                                ' linear LED curve, Art-Net remote control on
        Put16(p, 232, 1)                                ' Ethernet auto negotiation
        p(658) = 50 : p(672) = 70 : p(673) = 85
        Put16(p, 790, 512) : Put16(p, 792, 512) : Put16(p, 798, 514) : Put16(p, 800, 3)
        Return p
    End Function

    Private Function FamDefaults() As Byte()
        Select Case Kind
            Case Family.Dimmer
                Dim p(1135) As Byte
                For i As Integer = 0 To 2
                    Put16(p, 26 + 2 * i, 230) : p(32 + i) = 16
                Next
                p(35) = 48 : p(44) = 10 : Put16(p, 46, 550) : Put16(p, 48, 500)
                For n As Integer = 0 To 24                  ' channel n on DMX address n+1
                    Dim b As Integer = 100 + 40 * n
                    Put16(p, b, n + 1) : p(b + 8) = 128 : p(b + 11) = 255 : p(b + 18) = 46 : p(b + 30) = 25
                Next
                Return p
            Case Family.Mprm
                Dim p(497) As Byte                          ' protocol 1: 16 ports of 30 bytes
                p(17) = 1
                For n As Integer = 0 To 15
                    Dim b As Integer = 18 + 30 * n
                    p(b) = 1 : p(b + 1) = 3 : Put16(p, b + 4, n + 1) : Put16(p, b + 6, 255)
                    Put16(p, b + 12, 100) : Put16(p, b + 16, 512) : Put16(p, b + 18, 200) : Put16(p, b + 20, 20)
                Next
                Return p
            Case Family.Rc
                Dim p(1047) As Byte                         ' 10 slave parameter sets of 100 bytes from 48
                Array.Copy(Convert.FromBase64String("ACvAAAAAAAAAAAAAAAAAAAAKiJYCAAqkAAAAB2EmURIkAAgHEAAAAAAAAgAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA"), 0, p, 80, 68)
                p(79) = 5
                For n As Integer = 0 To 9
                    Str(p, 48 + 100 * n, If(n = 0, "DALDAREL-TC ID= 0AA4 DMX=5", "Not available"), 31)
                Next
                Return p
        End Select
        Return New Byte(15) {}
    End Function

    ' ---------------------------------------------------------------- helpers

    Private Sub Send(p As Byte(), dest As IPAddress)
        If Not IPAddress.IsLoopback(dest) Then Return   ' never leaves this machine
        Try
            Sock.Send(p, p.Length, New IPEndPoint(dest, Program.ArtPort))
        Catch ex As SocketException
            Program.Log(Ip, "send to " & dest.ToString() & " failed: " & ex.Message)
        End Try
    End Sub

    Private Sub Note(what As String)
        Events.Add(DeviceNow().ToString("HH:mm:ss") & " " & what)
        If Events.Count > 8 Then Events.RemoveAt(0)
        Program.Log(Ip, what)
    End Sub

    Public Function Describe() As String
        Return String.Format("{0} {1} OEM 0x{2:X} rev {3} fw {4}.{5:00} build {6} status 0x{7:X2} polls {8} clock {9:yyyy-MM-dd HH:mm:ss} long ""{10}"" message ""{11}"" patches {12} universes {13} polled {14}",
            Ip, Text(ShortName), Oem, Revision, VerH, VerL, Build, Status, PollCount, DeviceNow(), Text(LongName), LastMessage,
            Patches.Count, String.Join(",", DmxOut.Keys), String.Join(",", Pollers.Select(Function(kv) kv.Key.ToString() & "@" & kv.Value.ToString("HH:mm:ss.fff"))))
    End Function

    Private Function DeviceNow() As DateTime
        Return DateTime.Now + ClockOffset
    End Function

    Private Function Uptime() As TimeSpan
        Dim t As TimeSpan = DateTime.Now - BootTime
        Return If(t < TimeSpan.Zero, TimeSpan.Zero, t)
    End Function

    Private Function PortAddr(sw As Byte) As Integer
        Return (CInt(NetSw) << 8) Or (CInt(SubSw) << 4) Or (sw And &HF)
    End Function

    Private Shared Function Recent(t As DateTime, seconds As Integer) As Boolean
        Return (DateTime.Now - t).TotalSeconds < seconds
    End Function

    ''' <summary>Long name field as the program writes it: name, spaces, "#$location" ending at 62.</summary>
    Private Shared Function NameField(name As String, location As String) As Byte()
        Dim f(63) As Byte
        Str(f, 0, name.PadRight(61 - location.Length) & "#$" & location, 63)
        Return f
    End Function

    Private Shared Sub Head(p As Byte(), op As Integer)
        Encoding.ASCII.GetBytes("Art-Net").CopyTo(p, 0)
        p(7) = 0 : p(8) = CByte(op And &HFF) : p(9) = CByte(op >> 8)
    End Sub

    Private Shared Sub Put16(p As Byte(), at As Integer, v As Integer)
        p(at) = CByte((v >> 8) And &HFF) : p(at + 1) = CByte(v And &HFF)
    End Sub

    Private Shared Sub Put32(p As Byte(), at As Integer, v As Integer)
        Put16(p, at, v >> 16) : Put16(p, at + 2, v And &HFFFF)
    End Sub

    Private Shared Sub Str(p As Byte(), at As Integer, s As String, max As Integer)
        Dim b As Byte() = Encoding.ASCII.GetBytes(s)
        Array.Copy(b, 0, p, at, Math.Min(b.Length, max))
    End Sub

    Private Shared Function Text(b As Byte()) As String
        Return Encoding.ASCII.GetString(b).Replace(ChrW(0), "").Trim()
    End Function
End Class
