' Stand-in for the lighting gateways that the Visual Basic program of part 004 finds and configures
' over UDP port 6454 (Art-Net style packets). Five gateways, one per reply family the program
' parses, each on its own loopback address: an Art-Net node (ArtPollReply only), a MasterGate
' (+ 0x4C52), a PowerDim (+ 0x4C57), a MasterPort RM (+ 0x4C59) and a RailController (+ 0x4C55).
' Every reply is built from the gateway's state, which the packets it is sent change.
'
' mono GatewayStandIn.exe [--base 127.0.0.2] [--log] [--no-stdin]
' Runs until killed or until stdin closes (--no-stdin: until killed). Lines read from stdin:
'   show                       prints each gateway's state
'   dmx <n> <universe> <v1> .. gateway n (1-5) sends these levels as ArtDMX to its pollers
'   quit
Module Program
    Public Const ArtPort As Integer = 6454
    Public ReadOnly Gateways As New List(Of Gateway)
    Public ReadOnly Gate As New Object
    Public LogOn As Boolean
    Public Broadcast As IPAddress

    Function Main(args As String()) As Integer
        Dim baseIp As IPAddress = IPAddress.Parse("127.0.0.2")
        Dim useStdin As Boolean = True
        For i As Integer = 0 To args.Length - 1
            Select Case args(i)
                Case "--base" : i += 1 : baseIp = IPAddress.Parse(args(i))
                Case "--log" : LogOn = True
                Case "--no-stdin" : useStdin = False
                Case Else
                    Console.Error.WriteLine("usage: mono GatewayStandIn.exe [--base 127.0.0.2] [--log] [--no-stdin]")
                    Return 2
            End Select
        Next
        Dim b As Byte() = baseIp.GetAddressBytes()
        If b(0) <> 127 OrElse b(3) > 250 Then
            Console.Error.WriteLine("--base must be a loopback address 127.x.y.z with z <= 250")
            Return 2
        End If
        Broadcast = New IPAddress(New Byte() {127, 255, 255, 255})

        For n As Integer = 0 To 4
            Dim ip As Byte() = CType(b.Clone(), Byte())
            ip(3) = CByte(b(3) + n)
            Gateways.Add(New Gateway(CType(n, Family), New IPAddress(ip)))
        Next
        For Each g As Gateway In Gateways
            g.Sock = Open(g.Ip)
            Dim gw As Gateway = g
            Start(Sub() Listen(gw.Sock, gw))
        Next
        ' A socket bound to one address gets no broadcasts; these take those to 127.255.255.255 and
        ' to the base address's /24 (for a program set to subnet 255.255.255.0).
        For Each a As IPAddress In {Broadcast, New IPAddress(New Byte() {127, b(1), b(2), 255})}
            Dim bc As UdpClient = Open(a)
            Start(Sub() Listen(bc, Nothing))
        Next
        Start(AddressOf SendInputs)
        Console.WriteLine("gateway stand-in: " & String.Join(", ", Gateways.Select(Function(g) g.Ip.ToString() & " " & g.ShortText)))

        If Not useStdin Then
            Thread.Sleep(Timeout.Infinite)
        End If
        Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing OrElse line.Trim() = "quit" Then Exit Do
            Try
                Command(line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
        Loop
        Return 0
    End Function

    Private Function Open(ip As IPAddress) As UdpClient
        Dim u As New UdpClient()
        u.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        u.EnableBroadcast = True
        u.Client.Bind(New IPEndPoint(ip, ArtPort))
        Return u
    End Function

    Private Sub Start(work As ThreadStart)
        Dim t As New Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>Receives on one socket; target Nothing hands each packet to every gateway.</summary>
    Private Sub Listen(u As UdpClient, target As Gateway)
        Do
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim data As Byte()
            Try
                data = u.Receive(from)
            Catch ex As SocketException
                If ex.SocketErrorCode = SocketError.ConnectionReset Then Continue Do
                Return
            End Try
            If data.Length < 10 OrElse Encoding.ASCII.GetString(data, 0, 8) <> "Art-Net" & ChrW(0) Then Continue Do
            If Gateways.Any(Function(g) g.Ip.Equals(from.Address)) Then Continue Do
            ' Like a device on the wire, answer a request a moment later: the program polls and
            ' asks from short-lived sockets bound to its own listening address and port, and on
            ' Linux the last bound of them takes the unicast replies that arrive before it is closed.
            If data(9) <> &H50 Then Thread.Sleep(30)
            SyncLock Gate
                Try
                    If target IsNot Nothing Then
                        target.Handle(data, from.Address)
                    Else
                        For Each g As Gateway In Gateways
                            g.Handle(data, from.Address)
                        Next
                    End If
                Catch ex As Exception
                    Console.WriteLine("error handling packet from " & from.ToString() & ": " & ex.ToString())
                End Try
            End SyncLock
        Loop
    End Sub

    ''' <summary>Once a second each gateway with input levels sends them as ArtDMX to its pollers.</summary>
    Private Sub SendInputs()
        Do
            Thread.Sleep(1000)
            SyncLock Gate
                For Each g As Gateway In Gateways
                    g.SendInput()
                Next
            End SyncLock
        Loop
    End Sub

    Private Sub Command(w As String())
        If w.Length = 0 Then Return
        SyncLock Gate
            Select Case w(0)
                Case "show"
                    For Each g As Gateway In Gateways
                        Console.WriteLine(g.Describe())
                    Next
                Case "dmx"
                    Dim g As Gateway = Gateways(CInt(w(1)) - 1)
                    Dim lv(511) As Byte
                    For i As Integer = 3 To Math.Min(w.Length, 515) - 1
                        lv(i - 3) = CByte(w(i))
                    Next
                    g.InputUniverse = CInt(w(2))
                    g.InputLevels = lv
                    g.SendInput()
                Case Else
                    Console.WriteLine("commands: show | dmx <n> <universe> <v1> <v2> ... | quit")
            End Select
        End SyncLock
    End Sub

    Public Sub Log(ip As IPAddress, text As String)
        If LogOn Then Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " " & ip.ToString() & " " & text)
    End Sub
End Module
