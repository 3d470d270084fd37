Imports System.ComponentModel
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace Protocol

''' <summary>
''' Reply of the rail controller (OEM 0x473), opcode 0x4C55; the program sends it back with opcode
''' 0x4C56 in the same layout. Header as in the other DALDAREL packets (firmware 10-11, OEM
''' 14-15); Profibus bus parameters from 20 (master address, baud rate code, TSL, min/max TSDR,
''' TQUI, TSET, TTR (32 bit), GAP, HSA, max retry, BP flag, min slave interval, poll timeout,
''' data control time, watchdog time; 16-bit values high byte first); ten parameter sets of 100
''' bytes from 48 (see SlaveParameterSet); light settings from 1048 (slave count, yoke start and
''' axis, DMX channel count at 1052, DMX start, axis mask, buffer and trigger channels); patch
''' entries of 12 bytes from 1060 (see Lichtrangierung). The receiver appends the sender address
''' at 1491 and its MAC at 1495.
''' </summary>
<Serializable()> _
Public Class LSSRCReply

    Public Const LConCount As Integer = 35

    Private data(1500) As Byte
    Public timestamp As Long
    Private valIP As IPAddress = New IPAddress(0)   ' Mono's IPAddress.Any is not serializable (device list)
    Private valMAC(5) As Byte
    Private valFirmwareVerH As Byte
    Private valFirmwareVer As Byte
    Private valRevision As String = ""
    Public valOemHi As Integer
    Public valoem As Integer
    <NonSerialized()> Private valLocalIP As IPAddress
    Private valSlavePrnSet(9) As SlaveParameterSet
    Private valLCon(LConCount - 1) As Lichtrangierung
    Private valMaster_Address As Byte
    Private valBaudrate As Baud_rate
    Private valTSL As Integer
    Private valMin_Tsdr As Integer
    Private valMax_Tsdr As Integer
    Private valTqui As Byte
    Private valTset As Byte
    Private valTTR As Long
    Private valGap As Byte
    Private valHsa As Byte
    Private valMax_Retry As Byte
    Private valBP_Flag As Byte
    Private valMin_Slave_Int As Integer
    Private valPoll_Timeout As Integer
    Private valData_Control_Time As Integer
    Private valWD_Time As Integer
    Private valSlave_Count As Byte
    Private valYoke_Start As Byte
    Private valYoke_Axis As Byte
    Private valDMX_Chan As Byte
    Private valDMX_Start As Integer
    Private valAchsen_Maske As Achsen_Config
    Private valMA_Buffer As Patch_Buf
    Private valMA_Trigchan_Send As Byte
    Private valMA_Trigchan_Receive As Byte

    ''' <summary>
    ''' An offline reply with default settings (parameter file). protver is kept for the same call
    ''' form as LSSMPRMReply.
    ''' </summary>
    Public Sub New(ByVal _oem As Integer, ByVal boardrev As Byte, ByVal protver As Byte)
        valOemHi = VBHLP32.vbHiByte(_oem)
        valoem = VBHLP32.vbLoByte(_oem)
        valRevision = boardrev.ToString
        valMaster_Address = 1
        valBaudrate = Baud_rate.w_1500k
        valTSL = 300
        valMin_Tsdr = 11
        valMax_Tsdr = 150
        valTqui = 0
        valTset = 1
        valTTR = 10000
        valGap = 10
        valHsa = 126
        valMax_Retry = 1
        valBP_Flag = 0
        valMin_Slave_Int = 1
        valPoll_Timeout = 10
        valData_Control_Time = 120
        valWD_Time = 100
        valSlave_Count = 30
        valYoke_Start = 0
        valYoke_Axis = 0
        valDMX_Chan = 5
        valDMX_Start = 1
        valAchsen_Maske = Achsen_Config.none
        valMA_Buffer = Patch_Buf.Buffer1
        valMA_Trigchan_Send = 0
        valMA_Trigchan_Receive = 0
        For i As Int16 = 0 To 9
            valSlavePrnSet(i) = New SlaveParameterSet(i)
        Next
        For i As Int16 = 0 To LConCount - 1
            valLCon(i) = New Lichtrangierung(i)
        Next
    End Sub

    Public Sub New(ByVal daten() As Byte)
        Array.Copy(daten, data, Math.Min(daten.Length, data.Length))
        timestamp = Mainform.MakeInt32(data, 1487)
        valFirmwareVerH = data(10)
        valFirmwareVer = data(11)
        valOemHi = data(14)
        valoem = data(15)
        Dim ip(3) As Byte
        Array.Copy(data, 1491, ip, 0, 4)
        valIP = New IPAddress(ip)
        Array.Copy(data, 1495, valMAC, 0, 6)
        valMaster_Address = data(20)
        valBaudrate = CType(data(21), Baud_rate)
        valTSL = Mainform.MakeInt16(data, 22)
        valMin_Tsdr = Mainform.MakeInt16(data, 24)
        valMax_Tsdr = Mainform.MakeInt16(data, 26)
        valTqui = data(28)
        valTset = data(29)
        valTTR = Mainform.MakeInt32(data, 30)
        valGap = data(34)
        valHsa = data(35)
        valMax_Retry = data(36)
        valBP_Flag = data(37)
        valMin_Slave_Int = Mainform.MakeInt16(data, 38)
        valPoll_Timeout = Mainform.MakeInt16(data, 40)
        valData_Control_Time = Mainform.MakeInt16(data, 42)
        valWD_Time = Mainform.MakeInt16(data, 44)
        valSlave_Count = data(1048)
        valYoke_Start = data(1049)
        valYoke_Axis = data(1050)
        valDMX_Chan = data(1052)
        valDMX_Start = Mainform.MakeInt16(data, 1053)
        valAchsen_Maske = CType(Mainform.MakeInt16(data, 1055), Achsen_Config)
        valMA_Buffer = CType(data(1057), Patch_Buf)
        valMA_Trigchan_Send = data(1058)
        valMA_Trigchan_Receive = data(1059)
        For i As Int16 = 0 To 9
            valSlavePrnSet(i) = New SlaveParameterSet(i, data)
        Next
        For i As Int16 = 0 To LConCount - 1
            valLCon(i) = New Lichtrangierung(i, data)
        Next
    End Sub

    ''' <summary>
    ''' Writes the settings into a packet body in the reply layout (offsets 16 to 1482).
    ''' </summary>
    Private Sub FillBody(ByVal p() As Byte)
        Dim en As Encoding = Encoding.ASCII
        p(20) = CByte(valMaster_Address)
        p(21) = CByte(valBaudrate)
        p(22) = VBHLP32.vbHiByte(valTSL) : p(23) = VBHLP32.vbLoByte(valTSL)
        p(24) = VBHLP32.vbHiByte(valMin_Tsdr) : p(25) = VBHLP32.vbLoByte(valMin_Tsdr)
        p(26) = VBHLP32.vbHiByte(valMax_Tsdr) : p(27) = VBHLP32.vbLoByte(valMax_Tsdr)
        p(28) = CByte(valTqui)
        p(29) = CByte(valTset)
        p(30) = VBHLP32.byte_3(valTTR) : p(31) = VBHLP32.byte_2(valTTR) : p(32) = VBHLP32.byte_1(valTTR) : p(33) = VBHLP32.byte_0(valTTR)
        p(34) = CByte(valGap)
        p(35) = CByte(valHsa)
        p(36) = CByte(valMax_Retry)
        p(37) = CByte(valBP_Flag)
        p(38) = VBHLP32.vbHiByte(valMin_Slave_Int) : p(39) = VBHLP32.vbLoByte(valMin_Slave_Int)
        p(40) = VBHLP32.vbHiByte(valPoll_Timeout) : p(41) = VBHLP32.vbLoByte(valPoll_Timeout)
        p(42) = VBHLP32.vbHiByte(valData_Control_Time) : p(43) = VBHLP32.vbLoByte(valData_Control_Time)
        p(44) = VBHLP32.vbHiByte(valWD_Time) : p(45) = VBHLP32.vbLoByte(valWD_Time)
        p(1048) = CByte(valSlave_Count)
        p(1049) = CByte(valYoke_Start)
        p(1050) = CByte(valYoke_Axis)
        p(1052) = CByte(valDMX_Chan)
        p(1053) = VBHLP32.vbHiByte(valDMX_Start) : p(1054) = VBHLP32.vbLoByte(valDMX_Start)
        p(1055) = VBHLP32.vbHiByte(valAchsen_Maske) : p(1056) = VBHLP32.vbLoByte(valAchsen_Maske)
        p(1057) = CByte(valMA_Buffer)
        p(1058) = CByte(valMA_Trigchan_Send)
        p(1059) = CByte(valMA_Trigchan_Receive)
        For i As Integer = 0 To 9
            Dim sps As SlaveParameterSet = valSlavePrnSet(i)
            Dim name() As Byte = en.GetBytes(If(sps.SlaveName, ""))
            Array.Clear(p, 48 + i * 100, 31)
            Array.Copy(name, 0, p, 48 + i * 100, Math.Min(31, name.Length))
            p(79 + i * 100) = sps.DMX2_Count
            If sps.Param_Bytes IsNot Nothing Then Array.Copy(sps.Param_Bytes, 0, p, 80 + i * 100, Math.Min(68, sps.Param_Bytes.Length))
        Next
        For i As Integer = 0 To LConCount - 1
            Dim lc As Lichtrangierung = valLCon(i)
            Dim o As Integer = 1060 + i * 12
            p(o) = lc.Param_set
            p(o + 1) = CByte(lc.DMX1_Out)
            p(o + 2) = VBHLP32.vbHiByte(lc.DMX1_Start) : p(o + 3) = VBHLP32.vbLoByte(lc.DMX1_Start)
            p(o + 4) = CByte(lc.DMX2_Out)
            p(o + 5) = VBHLP32.vbHiByte(lc.DMX2_Start) : p(o + 6) = VBHLP32.vbLoByte(lc.DMX2_Start)
            p(o + 7) = lc.DMX2_Len
            p(o + 8) = VBHLP32.vbHiByte(lc.Telescope_Number) : p(o + 9) = VBHLP32.vbLoByte(lc.Telescope_Number)
            p(o + 10) = CByte(lc.Telescope_Diag)
            p(o + 11) = lc.IO_Type
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return "..."
    End Function

    ''' <summary>
    ''' Address with each octet padded to three digits, the form used as tree key.
    ''' </summary>
    Public Property IP() As String
        Get
            Dim b() As Byte = valIP.GetAddressBytes
            Return b(0).ToString("000") & "." & b(1).ToString("000") & "." & b(2).ToString("000") & "." & b(3).ToString("000")
        End Get
        Set(ByVal value As String)
            valIP = IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(value))
        End Set
    End Property

    <Browsable(False)>
    Public Property LocalIP() As IPAddress
        Get
            Return valLocalIP
        End Get
        Set(ByVal value As IPAddress)
            valLocalIP = value
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property OEM() As Integer
        Get
            Return valOemHi * 256 + valoem
        End Get
    End Property

    Public ReadOnly Property Revision() As String
        Get
            Return valRevision
        End Get
    End Property

    Public ReadOnly Property Firmware() As String
        Get
            Return valFirmwareVerH.ToString & "." & valFirmwareVer.ToString
        End Get
    End Property

    ''' <summary>
    ''' The patch entries (one per slave, LConCount entries).
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property LCon() As Lichtrangierung()
        Get
            Return valLCon
        End Get
    End Property

    Public Property SlavePrnSet_1() As SlaveParameterSet
        Get
            Return valSlavePrnSet(0)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(0) = value
        End Set
    End Property

    Public Property SlavePrnSet_2() As SlaveParameterSet
        Get
            Return valSlavePrnSet(1)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(1) = value
        End Set
    End Property

    Public Property SlavePrnSet_3() As SlaveParameterSet
        Get
            Return valSlavePrnSet(2)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(2) = value
        End Set
    End Property

    Public Property SlavePrnSet_4() As SlaveParameterSet
        Get
            Return valSlavePrnSet(3)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(3) = value
        End Set
    End Property

    Public Property SlavePrnSet_5() As SlaveParameterSet
        Get
            Return valSlavePrnSet(4)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(4) = value
        End Set
    End Property

    Public Property SlavePrnSet_6() As SlaveParameterSet
        Get
            Return valSlavePrnSet(5)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(5) = value
        End Set
    End Property

    Public Property SlavePrnSet_7() As SlaveParameterSet
        Get
            Return valSlavePrnSet(6)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(6) = value
        End Set
    End Property

    Public Property SlavePrnSet_8() As SlaveParameterSet
        Get
            Return valSlavePrnSet(7)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(7) = value
        End Set
    End Property

    Public Property SlavePrnSet_9() As SlaveParameterSet
        Get
            Return valSlavePrnSet(8)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(8) = value
        End Set
    End Property

    Public Property SlavePrnSet_10() As SlaveParameterSet
        Get
            Return valSlavePrnSet(9)
        End Get
        Set(ByVal value As SlaveParameterSet)
            valSlavePrnSet(9) = value
        End Set
    End Property

    Public Property Master_Address() As Byte
        Get
            Return valMaster_Address
        End Get
        Set(ByVal value As Byte)
            valMaster_Address = value
        End Set
    End Property

    Public Property Baudrate() As Baud_rate
        Get
            Return valBaudrate
        End Get
        Set(ByVal value As Baud_rate)
            valBaudrate = value
        End Set
    End Property

    Public Property TSL() As Integer
        Get
            Return valTSL
        End Get
        Set(ByVal value As Integer)
            valTSL = value
        End Set
    End Property

    Public Property Min_Tsdr() As Integer
        Get
            Return valMin_Tsdr
        End Get
        Set(ByVal value As Integer)
            valMin_Tsdr = value
        End Set
    End Property

    Public Property Max_Tsdr() As Integer
        Get
            Return valMax_Tsdr
        End Get
        Set(ByVal value As Integer)
            valMax_Tsdr = value
        End Set
    End Property

    Public Property Tqui() As Byte
        Get
            Return valTqui
        End Get
        Set(ByVal value As Byte)
            valTqui = value
        End Set
    End Property

    Public Property Tset() As Byte
        Get
            Return valTset
        End Get
        Set(ByVal value As Byte)
            valTset = value
        End Set
    End Property

    Public Property TTR() As Long
        Get
            Return valTTR
        End Get
        Set(ByVal value As Long)
            valTTR = value
        End Set
    End Property

    Public Property Gap() As Byte
        Get
            Return valGap
        End Get
        Set(ByVal value As Byte)
            valGap = value
        End Set
    End Property

    Public Property Hsa() As Byte
        Get
            Return valHsa
        End Get
        Set(ByVal value As Byte)
            valHsa = value
        End Set
    End Property

    Public Property Max_Retry() As Byte
        Get
            Return valMax_Retry
        End Get
        Set(ByVal value As Byte)
            valMax_Retry = value
        End Set
    End Property

    Public Property BP_Flag() As Byte
        Get
            Return valBP_Flag
        End Get
        Set(ByVal value As Byte)
            valBP_Flag = value
        End Set
    End Property

    Public Property Min_Slave_Int() As Integer
        Get
            Return valMin_Slave_Int
        End Get
        Set(ByVal value As Integer)
            valMin_Slave_Int = value
        End Set
    End Property

    Public Property Poll_Timeout() As Integer
        Get
            Return valPoll_Timeout
        End Get
        Set(ByVal value As Integer)
            valPoll_Timeout = value
        End Set
    End Property

    Public Property Data_Control_Time() As Integer
        Get
            Return valData_Control_Time
        End Get
        Set(ByVal value As Integer)
            valData_Control_Time = value
        End Set
    End Property

    Public Property WD_Time() As Integer
        Get
            Return valWD_Time
        End Get
        Set(ByVal value As Integer)
            valWD_Time = value
        End Set
    End Property

    Public Property Slave_Count() As Byte
        Get
            Return valSlave_Count
        End Get
        Set(ByVal value As Byte)
            valSlave_Count = value
        End Set
    End Property

    Public Property Yoke_Start() As Byte
        Get
            Return valYoke_Start
        End Get
        Set(ByVal value As Byte)
            valYoke_Start = value
        End Set
    End Property

    Public Property Yoke_Axis() As Byte
        Get
            Return valYoke_Axis
        End Get
        Set(ByVal value As Byte)
            valYoke_Axis = value
        End Set
    End Property

    Public Property DMX_Chan() As Byte
        Get
            Return valDMX_Chan
        End Get
        Set(ByVal value As Byte)
            valDMX_Chan = value
        End Set
    End Property

    Public Property DMX_Start() As Integer
        Get
            Return valDMX_Start
        End Get
        Set(ByVal value As Integer)
            valDMX_Start = value
        End Set
    End Property

    Public Property Achsen_Maske() As Achsen_Config
        Get
            Return valAchsen_Maske
        End Get
        Set(ByVal value As Achsen_Config)
            valAchsen_Maske = value
        End Set
    End Property

    Public Property MA_Buffer() As Patch_Buf
        Get
            Return valMA_Buffer
        End Get
        Set(ByVal value As Patch_Buf)
            valMA_Buffer = value
        End Set
    End Property

    Public Property MA_Trigchan_Send() As Byte
        Get
            Return valMA_Trigchan_Send
        End Get
        Set(ByVal value As Byte)
            valMA_Trigchan_Send = value
        End Set
    End Property

    Public Property MA_Trigchan_Receive() As Byte
        Get
            Return valMA_Trigchan_Receive
        End Get
        Set(ByVal value As Byte)
            valMA_Trigchan_Receive = value
        End Set
    End Property

    Public Property Axis_Mask() As Achsen_Config_en
        Get
            Return CType(valAchsen_Maske, Achsen_Config_en)
        End Get
        Set(ByVal value As Achsen_Config_en)
            valAchsen_Maske = CType(value, Achsen_Config)
        End Set
    End Property

#Region "XML"
    ''' <summary>
    ''' Writes the settings to strxmlfile (snap: to ~tmp in the start folder) under
    ''' GaltaLio/RCReply_name, name being the file name up to the first "\" or ".".
    ''' </summary>
    Public Sub MakeXML(ByVal strxmlfile As String, ByVal snap As Boolean)
        Dim fname As String = strxmlfile.Split(New String() {"\", ".", IO.Path.DirectorySeparatorChar}, StringSplitOptions.None)(0)
        If fname.EndsWith(":") Then fname = "manually_created"
        Dim pfad As String = strxmlfile
        If snap Then pfad = IO.Path.Combine(Application.StartupPath, "~tmp")
        Dim body(1500) As Byte
        FillBody(body)
        Using tw As New Xml.XmlTextWriter(pfad, Encoding.UTF8)
            If Mainform.Programmeinstellungen IsNot Nothing AndAlso Mainform.Programmeinstellungen.XMLIndentModus Then tw.Formatting = Xml.Formatting.Indented
            tw.WriteStartDocument()
            tw.WriteStartElement("GaltaLio")
            tw.WriteAttributeString("Version", Mainform.BUILD)
            tw.WriteStartElement("RCReply_" & fname)
            tw.WriteStartElement("OEM")
            tw.WriteAttributeString("Value", OEM.ToString)
            tw.WriteEndElement()
            tw.WriteStartElement("Data")
            tw.WriteAttributeString("Value", Convert.ToBase64String(body, 16, 1483 - 16))
            tw.WriteEndElement()
            tw.WriteEndElement()
            tw.WriteEndElement()
            tw.WriteEndDocument()
        End Using
    End Sub

    ''' <summary>
    ''' Reads a file written by MakeXML (asking for one when _datei is Nothing) into this reply.
    ''' type is "RC" once an RCReply element was found.
    ''' </summary>
    Public Function GetXML(ByVal _datei As String) As Returnstructure
        Dim result As New Returnstructure
        result.type = ""
        result.datei = ""
        Dim datei As String = _datei
        If datei Is Nothing Then
            Using ofd As New OpenFileDialog
                ofd.InitialDirectory = Mainform.akt_ofd_pfad
                ofd.Title = My.Resources.Strings.Name_OpenFileDialog
                ofd.Filter = "XML Files (*.xml)|*.xml"
                ofd.RestoreDirectory = True
                If ofd.ShowDialog() <> DialogResult.OK Then Return result
                datei = ofd.FileName
            End Using
        End If
        result.datei = datei
        Try
            Dim root As Boolean = False
            Using xr As New Xml.XmlTextReader(datei)
                While xr.Read
                    If xr.NodeType <> Xml.XmlNodeType.Element Then Continue While
                    Select Case True
                        Case xr.Name = "GaltaLio"
                            root = True
                        Case xr.Name.StartsWith("RCReply")
                            result.type = "RC"
                        Case xr.Name = "OEM"
                            result.oem = CInt(Val(xr.GetAttribute("Value")))
                        Case xr.Name = "Data"
                            Dim body(1500) As Byte
                            Dim b() As Byte = Convert.FromBase64String(xr.GetAttribute("Value"))
                            Array.Copy(b, 0, body, 16, Math.Min(b.Length, 1483 - 16))
                            Array.Copy(body, 16, data, 16, 1483 - 16)
                            Dim reread As New LSSRCReply(data)
                            CopyFrom(reread)
                    End Select
                End While
            End Using
            result.xml_ok = root
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception LSSRCReply.GetXML: " & ex.ToString)
            result.xml_ok = False
        End Try
        Return result
    End Function

    Private Sub CopyFrom(ByVal r As LSSRCReply)
        valMaster_Address = r.valMaster_Address
        valBaudrate = r.valBaudrate
        valTSL = r.valTSL
        valMin_Tsdr = r.valMin_Tsdr
        valMax_Tsdr = r.valMax_Tsdr
        valTqui = r.valTqui
        valTset = r.valTset
        valTTR = r.valTTR
        valGap = r.valGap
        valHsa = r.valHsa
        valMax_Retry = r.valMax_Retry
        valBP_Flag = r.valBP_Flag
        valMin_Slave_Int = r.valMin_Slave_Int
        valPoll_Timeout = r.valPoll_Timeout
        valData_Control_Time = r.valData_Control_Time
        valWD_Time = r.valWD_Time
        valSlave_Count = r.valSlave_Count
        valYoke_Start = r.valYoke_Start
        valYoke_Axis = r.valYoke_Axis
        valDMX_Chan = r.valDMX_Chan
        valDMX_Start = r.valDMX_Start
        valAchsen_Maske = r.valAchsen_Maske
        valMA_Buffer = r.valMA_Buffer
        valMA_Trigchan_Send = r.valMA_Trigchan_Send
        valMA_Trigchan_Receive = r.valMA_Trigchan_Receive
        valSlavePrnSet = r.valSlavePrnSet
        valLCon = r.valLCon
    End Sub
#End Region

    ''' <summary>
    ''' Sends the settings (opcode 0x4C56) to the device the node stands for, from each local
    ''' address in the device's subnet. report shows the result to the user.
    ''' </summary>
    Public Function Send(ByVal node As TreeNode, ByVal dest As Object, ByVal report As Boolean, ByVal modus As Int16) As Boolean
        Dim sendData(1482) As Byte
        Dim retval As Boolean = False
        Array.Copy(New Byte() {AscW("A"c), AscW("r"c), AscW("t"c), AscW("-"c), AscW("N"c), AscW("e"c), AscW("t"c), 0}, 0, sendData, 0, 8)
        Array.Copy(New Byte() {&H56, &H4C, 0, 14, 0, 0, CByte(valOemHi), CByte(valoem)}, 0, sendData, 8, 8)
        FillBody(sendData)
        Dim destaddr As String = Nothing
        Try
            Mainform.updatestop = True
            If TypeOf dest Is DALDARELReply Then
                destaddr = Helper.CCoreHelper.prepare_to_parse(CType(dest, DALDARELReply).IP)
            ElseIf node.Parent IsNot Nothing Then
                If Not node.Parent.Text.StartsWith("XML") Then destaddr = Helper.CCoreHelper.prepare_to_parse(node.Parent.Text.Split(" "c)(0))
            ElseIf Not node.Text.StartsWith("XML") Then
                destaddr = Helper.CCoreHelper.prepare_to_parse(node.Text.Split(" "c)(0))
            End If
            If destaddr Is Nothing Then Exit Try
            Dim target As New IPEndPoint(IPAddress.Parse(destaddr), 6454)
            For i As Int16 = 0 To CShort(Mainform.alleaddr.Length - 1)
                Dim ip As IPAddress = IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).ipaddr))
                Dim subnet As IPAddress = IPAddress.Parse(Helper.CCoreHelper.prepare_to_parse(Mainform.alleaddr(i).subnetaddr))
                If Not Mainform.SameSubnet(ip, subnet, target.Address) Then Continue For
                If Not Mainform.wine AndAlso valLocalIP IsNot Nothing AndAlso Not valLocalIP.Equals(ip) Then Continue For
                Using client As New UdpClient
                    client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                    client.Client.Bind(New IPEndPoint(ip, 6454))
                    client.Send(sendData, sendData.Length, target)
                End Using
                retval = True
            Next
            Mainform.TreeView1.SelectedNode.ToolTipText = "data requested"
            Mainform.PropertyGrid1.Refresh()
        Catch ex As Exception
            Helper.CCoreHelper.DebugPrint("Exception LSSRCReply.Send: " & ex.ToString)
            retval = False
        End Try
        If report Then
            If retval Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Update_fertig, 1000, Drawing.Color.LightGreen)
            Else
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, 1000, Drawing.Color.LightPink)
            End If
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Result of GetXML: oem from the file, type "RC" when an RCReply element was found, xml_ok
    ''' when the GaltaLio root was read, datei the file ("" when the dialog was cancelled).
    ''' </summary>
    Public Structure Returnstructure
        Public oem As Integer
        Public type As String
        Public xml_ok As Boolean
        Public datei As String
    End Structure

#Region "Property Descriptoren"

    Public Class Descriptor_Master_Address
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Master_Address", My.Resources.Strings.Name_Master_Address, My.Resources.Strings.Description_Master_Address, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Baudrate
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Baudrate", My.Resources.Strings.Name_Baudrate, My.Resources.Strings.Description_Baudrate, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_TSL
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "TSL", My.Resources.Strings.Name_TSL, My.Resources.Strings.Description_TSL, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Min_Tsdr
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Min_Tsdr", My.Resources.Strings.Name_Min_Tsdr, My.Resources.Strings.Description_Min_Tsdr, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Max_Tsdr
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Max_Tsdr", My.Resources.Strings.Name_Max_Tsdr, My.Resources.Strings.Description_Max_Tsdr, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Tqui
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Tqui", My.Resources.Strings.Name_Tqui, My.Resources.Strings.Description_Tqui, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Tset
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Tset", My.Resources.Strings.Name_Tset, My.Resources.Strings.Description_Tset, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_TTR
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "TTR", My.Resources.Strings.Name_TTR, My.Resources.Strings.Description_TTR, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Gap
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Gap", My.Resources.Strings.Name_Gap, My.Resources.Strings.Description_Gap, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Hsa
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Hsa", My.Resources.Strings.Name_Hsa, My.Resources.Strings.Description_Hsa, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Max_Retry
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Max_Retry", My.Resources.Strings.Name_Max_Retry, My.Resources.Strings.Description_Max_Retry, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_BP_Flag
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "BP_Flag", My.Resources.Strings.Name_BP_Flag, My.Resources.Strings.Description_BP_Flag, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Min_Slave_Int
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Min_Slave_Int", My.Resources.Strings.Name_Min_Slave_Int, My.Resources.Strings.Description_Min_Slave_Int, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Poll_Timeout
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Poll_Timeout", My.Resources.Strings.Name_Poll_Timeout, My.Resources.Strings.Description_Poll_Timeout, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Data_Control_Time
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Data_Control_Time", My.Resources.Strings.Name_Data_Control_Time, My.Resources.Strings.Description_Data_Control_Time, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_WD_Time
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "WD_Time", My.Resources.Strings.Name_WD_Time, My.Resources.Strings.Description_WD_Time, "Profibus")
        End Sub
    End Class

    Public Class Descriptor_Slave_Count
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Slave_Count", My.Resources.Strings.Name_Slave_Count, My.Resources.Strings.Description_Slave_Count, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_Yoke_Start
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Yoke_Start", My.Resources.Strings.Name_Yoke_Start, My.Resources.Strings.Description_Yoke_Start, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_Yoke_Axis
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Yoke_Axis", My.Resources.Strings.Name_Yoke_Axis, My.Resources.Strings.Description_Yoke_Axis, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_DMX_Chan
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "DMX_Chan", My.Resources.Strings.Name_DMX_Chan, My.Resources.Strings.Description_DMX_Chan, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_DMX_Start
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "DMX_Start", My.Resources.Strings.Name_DMX_Start, My.Resources.Strings.Description_DMX_Start, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_Achsen_Maske
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Achsen_Maske", "Achsen Maske", "Achsen Maske", My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_MA_Buffer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "MA_Buffer", My.Resources.Strings.Name_MA_Buffer, My.Resources.Strings.Description_MA_Buffer, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_MA_Trigchan_Send
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "MA_Trigchan_Send", My.Resources.Strings.Name_MA_Trigchan_Send, My.Resources.Strings.Description_MA_Trigchan_Send, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_MA_Trigchan_Receive
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "MA_Trigchan_Receive", My.Resources.Strings.Name_MA_Trigchan_Receive, My.Resources.Strings.Description_MA_Trigchan_Receive, My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_Axis_Mask
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "Axis_Mask", "Axis mask", "Axis mask", My.Resources.Strings.Str_Licht_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_1
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_1", My.Resources.Strings.Name_SlavePrnSet_0, My.Resources.Strings.Description_SlavePrnSet_0, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_2
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_2", My.Resources.Strings.Name_SlavePrnSet_1, My.Resources.Strings.Description_SlavePrnSet_1, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_3
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_3", My.Resources.Strings.Name_SlavePrnSet_2, My.Resources.Strings.Description_SlavePrnSet_2, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_4
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_4", My.Resources.Strings.Name_SlavePrnSet_3, My.Resources.Strings.Description_SlavePrnSet_3, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_5
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_5", My.Resources.Strings.Name_SlavePrnSet_4, My.Resources.Strings.Description_SlavePrnSet_4, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_6
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_6", My.Resources.Strings.Name_SlavePrnSet_5, My.Resources.Strings.Description_SlavePrnSet_5, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_7
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_7", My.Resources.Strings.Name_SlavePrnSet_6, My.Resources.Strings.Description_SlavePrnSet_6, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_8
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_8", My.Resources.Strings.Name_SlavePrnSet_7, My.Resources.Strings.Description_SlavePrnSet_7, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_9
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_9", My.Resources.Strings.Name_SlavePrnSet_8, My.Resources.Strings.Description_SlavePrnSet_8, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    Public Class Descriptor_SlavePrnSet_10
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(LSSRCReply), "SlavePrnSet_10", My.Resources.Strings.Name_SlavePrnSet_9, My.Resources.Strings.Description_SlavePrnSet_9, My.Resources.Strings.Str_Parameter_Tabname)
        End Sub
    End Class

    ''' <summary>
    ''' Row for one patch entry: nr is the 1-based slave number ("01"..), telescope the text
    ''' appended for a telescope slave.
    ''' </summary>
    Public Class Descriptor_Lichtconfig
        Inherits PropertyDescriptor

        Private ReadOnly index As Integer

        Public Sub New(ByVal nr As String, ByVal telescope As String)
            MyBase.New(My.Resources.Strings.Name_Lichtconfig & " " & nr & " " & telescope, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Lichtconfig), New CategoryAttribute(My.Resources.Strings.Str_Rangierung_Tabname)})
            index = CInt(Val(nr)) - 1
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(LSSRCReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, LSSRCReply).LCon(index)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Lichtrangierung)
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

End Class

End Namespace
