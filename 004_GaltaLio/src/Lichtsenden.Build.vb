Imports System.Net.NetworkInformation

Partial Public Class Lichtsenden

    ''' <summary>
    ''' Builds the light-send panel on the main form: 32 level faders (one page of channels, the
    ''' page picked by HScrollBar1), the master fader, the effect and start buttons, protocol choice
    ''' and universe fields, the timers and the character glyphs for the scroll text; then starts
    ''' the stream (Lichtsenden_Load). stepsize is the fade step and the fader wheel step.
    ''' </summary>
    Public Sub New(ByVal stepsize As Integer)
        Mainform.messagelock += 1S
        _aufab_schrittweite = Math.Max(1, stepsize)
        ReDim kreis(511)
        ReDim doublekreis(511)
        ReDim Muster(511)
        ReDim CID(15)
        ReDim textfeld(15, 2047 + 64)
        MAC = LocalMac()
        starttime = Now.Ticks \ TimeSpan.TicksPerSecond
        masterscroll = 1
        components = New System.ComponentModel.Container

        pn = New Panel With {.Name = "Lichtsenden", .Size = New Size(884, 430), .Location = New Point(10, 50), .BackColor = SystemColors.Control, .BorderStyle = BorderStyle.Fixed3D}
        pn_kopf = New Panel With {.Size = New Size(884, 24), .Location = New Point(0, 0)}
        AddHandler pn_kopf.Paint, AddressOf pn_paint_kopf
        AddHandler pn.KeyDown, AddressOf pn_keydown
        pn.Controls.Add(pn_kopf)

        VScrollBar1 = New MyScroll2(stepsize)
        VScrollBar2 = New MyScroll2(stepsize)
        VScrollBar3 = New MyScroll2(stepsize)
        VScrollBar4 = New MyScroll2(stepsize)
        VScrollBar5 = New MyScroll2(stepsize)
        VScrollBar6 = New MyScroll2(stepsize)
        VScrollBar7 = New MyScroll2(stepsize)
        VScrollBar8 = New MyScroll2(stepsize)
        VScrollBar9 = New MyScroll2(stepsize)
        VScrollBar10 = New MyScroll2(stepsize)
        VScrollBar11 = New MyScroll2(stepsize)
        VScrollBar12 = New MyScroll2(stepsize)
        VScrollBar13 = New MyScroll2(stepsize)
        VScrollBar14 = New MyScroll2(stepsize)
        VScrollBar15 = New MyScroll2(stepsize)
        VScrollBar16 = New MyScroll2(stepsize)
        VScrollBar17 = New MyScroll2(stepsize)
        VScrollBar18 = New MyScroll2(stepsize)
        VScrollBar19 = New MyScroll2(stepsize)
        VScrollBar20 = New MyScroll2(stepsize)
        VScrollBar21 = New MyScroll2(stepsize)
        VScrollBar22 = New MyScroll2(stepsize)
        VScrollBar23 = New MyScroll2(stepsize)
        VScrollBar24 = New MyScroll2(stepsize)
        VScrollBar25 = New MyScroll2(stepsize)
        VScrollBar26 = New MyScroll2(stepsize)
        VScrollBar27 = New MyScroll2(stepsize)
        VScrollBar28 = New MyScroll2(stepsize)
        VScrollBar29 = New MyScroll2(stepsize)
        VScrollBar30 = New MyScroll2(stepsize)
        VScrollBar31 = New MyScroll2(stepsize)
        VScrollBar32 = New MyScroll2(stepsize)
        LB_Kreis_0 = New Label
        LB_Kreis_1 = New Label
        LB_Kreis_2 = New Label
        LB_Kreis_3 = New Label
        LB_Kreis_4 = New Label
        LB_Kreis_5 = New Label
        LB_Kreis_6 = New Label
        LB_Kreis_7 = New Label
        LB_Kreis_8 = New Label
        LB_Kreis_9 = New Label
        LB_Kreis_10 = New Label
        LB_Kreis_11 = New Label
        LB_Kreis_12 = New Label
        LB_Kreis_13 = New Label
        LB_Kreis_14 = New Label
        LB_Kreis_15 = New Label
        LB_Kreis_16 = New Label
        LB_Kreis_17 = New Label
        LB_Kreis_18 = New Label
        LB_Kreis_19 = New Label
        LB_Kreis_20 = New Label
        LB_Kreis_21 = New Label
        LB_Kreis_22 = New Label
        LB_Kreis_23 = New Label
        LB_Kreis_24 = New Label
        LB_Kreis_25 = New Label
        LB_Kreis_26 = New Label
        LB_Kreis_27 = New Label
        LB_Kreis_28 = New Label
        LB_Kreis_29 = New Label
        LB_Kreis_30 = New Label
        LB_Kreis_31 = New Label
        Place(VScrollBar1, LB_Kreis_0, 0)
        Place(VScrollBar2, LB_Kreis_1, 1)
        Place(VScrollBar3, LB_Kreis_2, 2)
        Place(VScrollBar4, LB_Kreis_3, 3)
        Place(VScrollBar5, LB_Kreis_4, 4)
        Place(VScrollBar6, LB_Kreis_5, 5)
        Place(VScrollBar7, LB_Kreis_6, 6)
        Place(VScrollBar8, LB_Kreis_7, 7)
        Place(VScrollBar9, LB_Kreis_8, 8)
        Place(VScrollBar10, LB_Kreis_9, 9)
        Place(VScrollBar11, LB_Kreis_10, 10)
        Place(VScrollBar12, LB_Kreis_11, 11)
        Place(VScrollBar13, LB_Kreis_12, 12)
        Place(VScrollBar14, LB_Kreis_13, 13)
        Place(VScrollBar15, LB_Kreis_14, 14)
        Place(VScrollBar16, LB_Kreis_15, 15)
        Place(VScrollBar17, LB_Kreis_16, 16)
        Place(VScrollBar18, LB_Kreis_17, 17)
        Place(VScrollBar19, LB_Kreis_18, 18)
        Place(VScrollBar20, LB_Kreis_19, 19)
        Place(VScrollBar21, LB_Kreis_20, 20)
        Place(VScrollBar22, LB_Kreis_21, 21)
        Place(VScrollBar23, LB_Kreis_22, 22)
        Place(VScrollBar24, LB_Kreis_23, 23)
        Place(VScrollBar25, LB_Kreis_24, 24)
        Place(VScrollBar26, LB_Kreis_25, 25)
        Place(VScrollBar27, LB_Kreis_26, 26)
        Place(VScrollBar28, LB_Kreis_27, 27)
        Place(VScrollBar29, LB_Kreis_28, 28)
        Place(VScrollBar30, LB_Kreis_29, 29)
        Place(VScrollBar31, LB_Kreis_30, 30)
        Place(VScrollBar32, LB_Kreis_31, 31)

        MasterScrollBar = New MyScroll2(stepsize) With {.Location = New Point(846, 34)}
        MasterScrollBar.Value = 255
        pn.Controls.Add(MasterScrollBar)
        Lb_Summe = NewLabel(My.Resources.Strings.Str_Summe, 834, 240, 44)

        HScrollBar1 = New MyHScroll2(1, 0, "Control") With {.Location = New Point(10, 262), .Size = New Size(472, 26)}
        pn.Controls.Add(HScrollBar1)
        HScrollBar1.visibility = True
        Lb_Bereich = NewLabel(My.Resources.Strings.Str_Bereich, 490, 266, 100)

        Btn_allean = NewButton(My.Resources.Strings.Str_alle_an, 0)
        Btn_alleaus = NewButton(My.Resources.Strings.Str_alle_aus, 1)
        Btn_aufundab = NewButton(My.Resources.Strings.Str_auf_und_ab, 2)
        Btn_16bitaufab = NewButton("16 bit", 3)
        Btn_Treppe = NewButton(My.Resources.Strings.Str_Treppe, 4)
        Btn_Linien = NewButton(My.Resources.Strings.Str_Linien, 5)
        Btn_Laola = NewButton(My.Resources.Strings.Str_Laola, 6)
        Btn_Heartbeat = NewButton("Heartbeat", 7)
        Btn_Schrift = NewButton("Text", 8)
        Lb_Statisch = NewLabel(My.Resources.Strings.Str_Statisch, 10, 296, 180)
        Lb_Dynamisch = NewLabel(My.Resources.Strings.Str_Dynamisch, 210, 296, 180)

        RadioButton1 = New RadioButton With {.Text = "Art-Net (2.x)", .Location = New Point(10, 360), .AutoSize = True}
        RadioButton2 = New RadioButton With {.Text = "Art-Net (10.x)", .Location = New Point(130, 360), .AutoSize = True}
        RadioButton3 = New RadioButton With {.Text = "sACN", .Location = New Point(250, 360), .AutoSize = True}
        pn.Controls.AddRange(New Control() {RadioButton1, RadioButton2, RadioButton3})
        Lb_Universe = NewLabel("Universe", 330, 362, 60)
        Lb_Universe.BringToFront()
        TB_Universe_Art = NewTextBox(Mainform.senden_univ_art, 390)
        TB_Universe_ACN = NewTextBox(Mainform.senden_univ_acn, 390)
        Lb_Subnet = NewLabel("Subnet", 450, 362, 50)
        TB_Subnet_Art = NewTextBox(Mainform.senden_subn_art, 500)
        Lb_NetSwitch = NewLabel("Net", 560, 362, 30)
        TB_NetSwitch_Art = NewTextBox(Mainform.senden_netswitch_art, 590)
        Lb_Priority = NewLabel(My.Resources.Strings.Str_Priority, 450, 362, 50)
        TB_Priority_ACN = NewTextBox(Mainform.senden_prio_acn, 500)
        Lb_abs = NewLabel("", 660, 362, 40)
        Lb_abs2 = NewLabel("", 700, 362, 40)
        Lb_Prozent = NewLabel("", 740, 362, 30)
        Lb_Prozent2 = NewLabel("", 770, 362, 30)

        Btn_Start = New Button With {.Text = "Start", .Location = New Point(680, 390), .Size = New Size(90, 28)}
        Button_1 = New Button With {.Text = "OK", .Location = New Point(780, 390), .Size = New Size(90, 28)}
        pn.Controls.Add(Btn_Start)
        pn.Controls.Add(Button_1)

        Timer1 = New Timer(components) With {.Interval = 10000}
        Timer2 = New Timer(components) With {.Interval = 500}
        Timer3 = New Timer(components) With {.Interval = 1000}
        Wheeltimer = New Timer(components) With {.Interval = 1000, .Enabled = True}
        jetzt = New Timer(components) With {.Interval = 100, .Enabled = True}

        AddHandler Btn_allean.Click, AddressOf Btn_allean_Click
        AddHandler Btn_alleaus.Click, AddressOf Btn_alleaus_Click
        AddHandler Btn_aufundab.Click, AddressOf Btn_aufundab_Click
        AddHandler Btn_16bitaufab.Click, AddressOf Btn_16bitaufab_Click
        AddHandler Btn_Treppe.Click, AddressOf Btn_Treppe_Click
        AddHandler Btn_Linien.Click, AddressOf Btn_Linien_Click
        AddHandler Btn_Laola.Click, AddressOf Btn_Laola_Click
        AddHandler Btn_Heartbeat.Click, AddressOf Btn_Heartbeat_Click
        AddHandler Btn_Schrift.Click, AddressOf Btn_Schrift_Click
        AddHandler Btn_Start.Click, AddressOf Btn_Start_Click
        AddHandler RadioButton1.CheckedChanged, AddressOf RadioButton1_click
        AddHandler RadioButton2.CheckedChanged, AddressOf RadioButton2_click
        AddHandler RadioButton3.CheckedChanged, AddressOf RadioButton3_click
        AddHandler TB_Universe_ACN.Leave, AddressOf TB_Universe_ACN_Leave
        AddHandler TB_Subnet_Art.Leave, AddressOf TB_Subnet_Art_Leave
        AddHandler TB_NetSwitch_Art.Leave, AddressOf TB_NetSwitch_Art_Leave
        AddHandler TB_Priority_ACN.Leave, AddressOf TB_Prio_ACN_Leave
        AddHandler TB_Universe_ACN.KeyDown, AddressOf TB_Universe_ACN_keydown
        AddHandler TB_Universe_Art.KeyDown, AddressOf TB_Universe_Art_keydown
        AddHandler TB_Subnet_Art.KeyDown, AddressOf TB_Subnet_Art_keydown
        AddHandler TB_NetSwitch_Art.KeyDown, AddressOf TB_NetSwitch_Art_keydown
        AddHandler TB_Priority_ACN.KeyDown, AddressOf TB_Prio_ACN_keydown
        AddHandler TB_Universe_Art.MouseDown, AddressOf TB_Universe_Art_MouseDown
        AddHandler TB_Priority_ACN.MouseDown, AddressOf TB_Priority_ACN_MouseDown
        AddHandler TB_Subnet_Art.MouseDown, AddressOf TB_Subnet_Art_MouseDown
        AddHandler TB_NetSwitch_Art.MouseDown, AddressOf TB_netSwitch_Art_MouseDown
        AddHandler TB_Universe_Art.MouseWheel, AddressOf TB_Universe_Art_MouseWheel
        AddHandler TB_Universe_ACN.MouseWheel, AddressOf TB_Universe_ACN_MouseWheel
        AddHandler TB_Subnet_Art.MouseWheel, AddressOf TB_Subnet_Art_MouseWheel
        AddHandler TB_NetSwitch_Art.MouseWheel, AddressOf TB_NetSwitch_Art_MouseWheel
        AddHandler TB_Priority_ACN.MouseWheel, AddressOf TB_Priority_ACN_MouseWheel
        AddHandler Timer1.Tick, AddressOf Timer1_Tick
        AddHandler Timer2.Tick, AddressOf Timer2_Tick
        AddHandler Timer3.Tick, AddressOf Timer3_Tick
        AddHandler Wheeltimer.Tick, AddressOf wheeltimer_lo_tick
        AddHandler jetzt.Tick, AddressOf OnTimedEvent
        AddHandler MasterScrollBar.ValueChanged, AddressOf MasterScrollBar_Scroll
        AddHandler HScrollBar1.ValueChanged, AddressOf HScrollBar1_Scroll
        AddHandler VScrollBar1.ValueChanged, AddressOf VScrollBar1_Scroll
        AddHandler VScrollBar2.ValueChanged, AddressOf VScrollBar2_Scroll
        AddHandler VScrollBar3.ValueChanged, AddressOf VScrollBar3_Scroll
        AddHandler VScrollBar4.ValueChanged, AddressOf VScrollBar4_Scroll
        AddHandler VScrollBar5.ValueChanged, AddressOf VScrollBar5_Scroll
        AddHandler VScrollBar6.ValueChanged, AddressOf VScrollBar6_Scroll
        AddHandler VScrollBar7.ValueChanged, AddressOf VScrollBar7_Scroll
        AddHandler VScrollBar8.ValueChanged, AddressOf VScrollBar8_Scroll
        AddHandler VScrollBar9.ValueChanged, AddressOf VScrollBar9_Scroll
        AddHandler VScrollBar10.ValueChanged, AddressOf VScrollBar10_Scroll
        AddHandler VScrollBar11.ValueChanged, AddressOf VScrollBar11_Scroll
        AddHandler VScrollBar12.ValueChanged, AddressOf VScrollBar12_Scroll
        AddHandler VScrollBar13.ValueChanged, AddressOf VScrollBar13_Scroll
        AddHandler VScrollBar14.ValueChanged, AddressOf VScrollBar14_Scroll
        AddHandler VScrollBar15.ValueChanged, AddressOf VScrollBar15_Scroll
        AddHandler VScrollBar16.ValueChanged, AddressOf VScrollBar16_Scroll
        AddHandler VScrollBar17.ValueChanged, AddressOf VScrollBar17_Scroll
        AddHandler VScrollBar18.ValueChanged, AddressOf VScrollBar18_Scroll
        AddHandler VScrollBar19.ValueChanged, AddressOf VScrollBar19_Scroll
        AddHandler VScrollBar20.ValueChanged, AddressOf VScrollBar20_Scroll
        AddHandler VScrollBar21.ValueChanged, AddressOf VScrollBar21_Scroll
        AddHandler VScrollBar22.ValueChanged, AddressOf VScrollBar22_Scroll
        AddHandler VScrollBar23.ValueChanged, AddressOf VScrollBar23_Scroll
        AddHandler VScrollBar24.ValueChanged, AddressOf VScrollBar24_Scroll
        AddHandler VScrollBar25.ValueChanged, AddressOf VScrollBar25_Scroll
        AddHandler VScrollBar26.ValueChanged, AddressOf VScrollBar26_Scroll
        AddHandler VScrollBar27.ValueChanged, AddressOf VScrollBar27_Scroll
        AddHandler VScrollBar28.ValueChanged, AddressOf VScrollBar28_Scroll
        AddHandler VScrollBar29.ValueChanged, AddressOf VScrollBar29_Scroll
        AddHandler VScrollBar30.ValueChanged, AddressOf VScrollBar30_Scroll
        AddHandler VScrollBar31.ValueChanged, AddressOf VScrollBar31_Scroll
        AddHandler VScrollBar32.ValueChanged, AddressOf VScrollBar32_Scroll

        BuildGlyphs()
        Mainform.Controls.Add(pn)
        pn.BringToFront()
        _running = True
        Lichtsenden_Load()
    End Sub

    Private Sub Place(ByVal fader As MyScroll2, ByVal lb As Label, ByVal i As Integer)
        fader.Location = New Point(10 + i * 26, 34)
        lb.Location = New Point(6 + i * 26, 238)
        lb.Size = New Size(28, 16)
        lb.TextAlign = ContentAlignment.MiddleCenter
        lb.Font = MyFont("Microsoft Sans Serif", 7, FontStyle.Regular)
        pn.Controls.Add(fader)
        pn.Controls.Add(lb)
    End Sub

    Private Function NewLabel(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As Label
        Dim lb As New Label With {.Text = text, .Location = New Point(x, y), .Size = New Size(width, 18)}
        pn.Controls.Add(lb)
        Return lb
    End Function

    Private Function NewButton(ByVal text As String, ByVal nr As Integer) As Button
        Dim b As New Button With {.Text = text, .Location = New Point(10 + nr * 96, 318), .Size = New Size(92, 28), .UseVisualStyleBackColor = True}
        pn.Controls.Add(b)
        Return b
    End Function

    Private Function NewTextBox(ByVal text As String, ByVal x As Integer) As TextBox
        Dim tb As New TextBox With {.Text = text, .Location = New Point(x, 360), .Size = New Size(54, 20)}
        pn.Controls.Add(tb)
        Return tb
    End Function

    ''' <summary>
    ''' A UDP socket on the sACN port 5568 of all local addresses (this window sends on it,
    ''' Lichtempfangen receives on it). Outside Windows it is opened shared (ReuseAddress): there
    ''' the system refuses any other socket on 5568 of this machine beside it, where Windows lets
    ''' a socket on one address stand beside it.
    ''' </summary>
    Friend Shared Function Open_sACN() As Net.Sockets.UdpClient
        Dim u As New Net.Sockets.UdpClient()
        If Not Environment.OSVersion.ToString.StartsWith("Microsoft") Then u.Client.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, True)
        u.Client.Bind(New Net.IPEndPoint(Net.IPAddress.Any, 5568))
        Return u
    End Function

    ''' <summary>
    ''' The first Ethernet adapter's hardware address (six zero bytes if there is none); part of the
    ''' sACN CID.
    ''' </summary>
    Private Shared Function LocalMac() As Byte()
        Dim mac(5) As Byte
        Try
            For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                Dim b() As Byte = nic.GetPhysicalAddress().GetAddressBytes()
                If b.Length = 6 Then Return b
            Next
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception Lichtsenden.LocalMac: " & ex.ToString)
        End Try
        Return mac
    End Function

    ''' <summary>
    ''' Draws the glyphs of the scroll text: rows of 16 (Key_) or 8 (Key8_) and the width add_char
    ''' uses; 255 where the character is drawn, 0 elsewhere.
    ''' </summary>
    Private Sub BuildGlyphs()
        Key_a = Glyph("a", 16, 9)
        Key_b = Glyph("b", 16, 9)
        Key_c = Glyph("c", 16, 8)
        Key_d = Glyph("d", 16, 9)
        Key_e = Glyph("e", 16, 8)
        Key_f = Glyph("f", 16, 5)
        Key_g = Glyph("g", 16, 9)
        Key_h = Glyph("h", 16, 7)
        Key_i = Glyph("i", 16, 3)
        Key_j = Glyph("j", 16, 3)
        Key_k = Glyph("k", 16, 8)
        Key_l = Glyph("l", 16, 3)
        Key_m = Glyph("m", 16, 12)
        Key_n = Glyph("n", 16, 8)
        Key_o = Glyph("o", 16, 8)
        Key_p = Glyph("p", 16, 9)
        Key_q = Glyph("q", 16, 9)
        Key_r = Glyph("r", 16, 5)
        Key_s = Glyph("s", 16, 8)
        Key_t = Glyph("t", 16, 6)
        Key_u = Glyph("u", 16, 8)
        Key_v = Glyph("v", 16, 8)
        Key_w = Glyph("w", 16, 12)
        Key_x = Glyph("x", 16, 9)
        Key_y = Glyph("y", 16, 9)
        Key_z = Glyph("z", 16, 8)
        Key_gA = Glyph("A", 16, 10)
        Key_gB = Glyph("B", 16, 10)
        Key_gC = Glyph("C", 16, 10)
        Key_gD = Glyph("D", 16, 11)
        Key_gE = Glyph("E", 16, 10)
        Key_gF = Glyph("F", 16, 9)
        Key_gG = Glyph("G", 16, 11)
        Key_gH = Glyph("H", 16, 10)
        Key_gI = Glyph("I", 16, 3)
        Key_gJ = Glyph("J", 16, 7)
        Key_gK = Glyph("K", 16, 10)
        Key_gL = Glyph("L", 16, 9)
        Key_gM = Glyph("M", 16, 12)
        Key_gN = Glyph("N", 16, 10)
        Key_gO = Glyph("O", 16, 11)
        Key_gP = Glyph("P", 16, 10)
        Key_gQ = Glyph("Q", 16, 11)
        Key_gR = Glyph("R", 16, 10)
        Key_gS = Glyph("S", 16, 10)
        Key_gT = Glyph("T", 16, 10)
        Key_gU = Glyph("U", 16, 10)
        Key_gV = Glyph("V", 16, 10)
        Key_gW = Glyph("W", 16, 16)
        Key_gX = Glyph("X", 16, 12)
        Key_gY = Glyph("Y", 16, 10)
        Key_gZ = Glyph("Z", 16, 10)
        Key_0 = Glyph("0", 16, 8)
        Key_1 = Glyph("1", 16, 6)
        Key_2 = Glyph("2", 16, 8)
        Key_3 = Glyph("3", 16, 8)
        Key_4 = Glyph("4", 16, 9)
        Key_5 = Glyph("5", 16, 8)
        Key_6 = Glyph("6", 16, 8)
        Key_7 = Glyph("7", 16, 8)
        Key_8 = Glyph("8", 16, 8)
        Key_9 = Glyph("9", 16, 8)
        Key_at = Glyph("@", 16, 16)
        Key_esszett = Glyph("ß", 16, 8)
        Key_grad = Glyph("°", 16, 5)
        Key_groesser = Glyph(">", 16, 8)
        Key_klammerauf = Glyph("(", 16, 5)
        Key_klammerzu = Glyph(")", 16, 5)
        Key_kleiner = Glyph("<", 16, 8)
        Key_plus = Glyph("+", 16, 8)
        Key_und = Glyph("&", 16, 9)
        Key_Leer = Glyph(" ", 16, 6)
        Key_back = Glyph("\", 16, 6)
        Key_stern = Glyph("*", 16, 8)
        Key_doppelkreuz = Glyph("#", 16, 12)
        Key_frage = Glyph("?", 16, 8)
        Key_ausrufe = Glyph("!", 16, 4)
        Key_punkt = Glyph(".", 16, 3)
        Key_komma = Glyph(",", 16, 3)
        Key_doppel = Glyph(":", 16, 3)
        Key_semikolon = Glyph(";", 16, 3)
        Key_slash = Glyph("/", 16, 6)
        Key_My = Glyph("µ", 16, 8)
        Key_Euro = Glyph("€", 16, 10)
        Key_gleich = Glyph("=", 16, 6)
        Key_Binde = Glyph("-", 16, 6)
        Key_sorry = Glyph("☹", 16, 14)
        Key_smile = Glyph("☺", 16, 14)
        Key_schaedel = Glyph("☠", 16, 10)
        Key_bomb = Glyph("✹", 16, 16)
        Key8_gA = Glyph("A", 8, 7)
        Key8_gB = Glyph("B", 8, 6)
        Key8_gC = Glyph("C", 8, 6)
        Key8_gD = Glyph("D", 8, 6)
        Key8_gE = Glyph("E", 8, 6)
        Key8_gF = Glyph("F", 8, 6)
        Key8_gG = Glyph("G", 8, 7)
        Key8_gH = Glyph("H", 8, 7)
        Key8_gI = Glyph("I", 8, 5)
        Key8_gJ = Glyph("J", 8, 6)
        Key8_gK = Glyph("K", 8, 7)
        Key8_gL = Glyph("L", 8, 6)
        Key8_gM = Glyph("M", 8, 7)
        Key8_gN = Glyph("N", 8, 8)
        Key8_gO = Glyph("O", 8, 7)
        Key8_gP = Glyph("P", 8, 6)
        Key8_gQ = Glyph("Q", 8, 7)
        Key8_gR = Glyph("R", 8, 7)
        Key8_gS = Glyph("S", 8, 6)
        Key8_gT = Glyph("T", 8, 7)
        Key8_gU = Glyph("U", 8, 7)
        Key8_gV = Glyph("V", 8, 8)
        Key8_gW = Glyph("W", 8, 7)
        Key8_gX = Glyph("X", 8, 7)
        Key8_gY = Glyph("Y", 8, 7)
        Key8_gZ = Glyph("Z", 8, 5)
        Key8_g0 = Glyph("0", 8, 6)
        Key8_g1 = Glyph("1", 8, 5)
        Key8_g2 = Glyph("2", 8, 5)
        Key8_g3 = Glyph("3", 8, 5)
        Key8_g4 = Glyph("4", 8, 6)
        Key8_g5 = Glyph("5", 8, 6)
        Key8_g6 = Glyph("6", 8, 5)
        Key8_g7 = Glyph("7", 8, 6)
        Key8_g8 = Glyph("8", 8, 6)
        Key8_g9 = Glyph("9", 8, 6)
        Key8_back = Glyph("\", 8, 5)
        Key8_und = Glyph("&", 8, 5)
        Key8_plus = Glyph("+", 8, 7)
        Key8_at = Glyph("@", 8, 5)
        Key8_groesser = Glyph(">", 8, 6)
        Key8_kleiner = Glyph("<", 8, 6)
        Key8_esszett = Glyph("s", 8, 6)
        Key8_grad = Glyph("°", 8, 4)
        Key8_klammerauf = Glyph("(", 8, 2)
        Key8_klammerzu = Glyph(")", 8, 2)
        Key8_stern = Glyph("*", 8, 5)
        Key8_doppelkreuz = Glyph("#", 8, 6)
        Key8_frage = Glyph("?", 8, 5)
        Key8_ausrufe = Glyph("!", 8, 2)
        Key8_punkt = Glyph(".", 8, 2)
        Key8_komma = Glyph(",", 8, 2)
        Key8_doppel = Glyph(":", 8, 2)
        Key8_semikolon = Glyph(";", 8, 2)
        Key8_slash = Glyph("/", 8, 5)
        Key8_Euro = Glyph("€", 8, 7)
        Key8_gleich = Glyph("=", 8, 6)
        Key8_Binde = Glyph("-", 8, 6)
        Key8_Leer = Glyph(" ", 8, 6)
    End Sub

    Private Shared Function Glyph(ByVal ch As String, ByVal rows As Integer, ByVal width As Integer) As Byte(,)
        Dim g(rows - 1, Math.Max(0, width - 1)) As Byte
        Using bmp As New Bitmap(Math.Max(1, width), rows)
            Using gr As Graphics = Graphics.FromImage(bmp)
                gr.Clear(Color.White)
                gr.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
                Using f As New Font(FontFamily.GenericSansSerif, rows * 0.62F, FontStyle.Bold, GraphicsUnit.Pixel)
                    gr.DrawString(ch, f, Brushes.Black, -1, -1)
                End Using
            End Using
            For y As Integer = 0 To rows - 1
                For x As Integer = 0 To width - 1
                    If bmp.GetPixel(x, y).GetBrightness < 0.5 Then g(y, x) = 255
                Next
            Next
        End Using
        Return g
    End Function

End Class
