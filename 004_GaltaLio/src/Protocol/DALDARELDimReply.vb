' Holds the settings and measurements of one dimmer unit, filled either with board-revision
' defaults or by decoding a reply packet of up to 1501 bytes, and writes them out as an XML
' settings file. The packet constructor reads fixed byte offsets into the val fields and passes
' the same buffer to the per-channel and option-relay reply classes, which decode their own parts.
' Revision 23 boards use the WM channel array and the WM current sum, while other revisions use
' the dimmer, relay and option-relay arrays. MakeXML makes the same split from its rev argument.
' The class implements ICustomTypeDescriptor for property-grid display.
Imports GaltaLio.Helper

Namespace Protocol
<Serializable()> _
Partial Public Class DALDARELDimReply
	Implements ComponentModel.ICustomTypeDescriptor 'pour affichage dans propertygrid

	''' <summary>
	''' The upper bound 1500 gives 1501 bytes, indexes 0 to 1500, which ends exactly at the last MAC
	''' byte read at offset 1500. The packet constructor stores the caller's array here as passed,
	''' not its padded copy.
	''' </summary>
	Private data(1500) As Byte
	''' <summary>
	''' Taken from the four bytes at offset 1487 of a packet, and left at zero by the default
	''' constructor.
	''' </summary>
	Public timestamp As Long

	'ce que ça contient:
	Private valIP As System.Net.IPAddress
	''' <summary>
	''' A PhysicalAddress is not serialized, so after deserialization only valMACBytes still carries
	''' the MAC bytes.
	''' </summary>
	<NonSerialized()> _
	Private valMAC As Net.NetworkInformation.PhysicalAddress
	Private valMACBytes() As Byte
	Private valRevision As String = ""
	Private valArtID As String
	Private valOpCode As Int32
	Private valFirmwareVerH As Byte
	Private valFirmwareVer As Byte   'Firmware Version 1.14

	''' <summary>
	''' Bytes 14 and 15 of a packet, or the two helper results derived from the OEM argument in the
	''' default constructor.
	''' </summary>
	Public valOemHi As Int32
	Public valOem As Int32

	''' <summary>
	''' The three dimmer-type fields are three enum views of the same 16-bit word at packet offset
	''' 16.
	''' </summary>
	Private valDimmer_Type_alt As DimmerType_alt
	Private valDimmer_Type_neu As DimmerType_neu
	Private valDimmer_Type_shuttle As DimmerType_shuttle

	Private valPhase_Conn1 As Phase_conn
	Private valPhase_Conn2 As Phase_conn
	Private valPhase_Conn3 As Phase_conn
	Private valDimmer_Type_Res As Byte


	Private valNonDim1_exist As Boolean
	Private valNonDim2_exist As Boolean
	Private valNonDim3_exist As Boolean

	Private valNom_Line_Voltage1 As Int32
	Private valNom_Line_Voltage2 As Int32
	Private valNom_Line_Voltage3 As Int32
	Private valLine_Max_Current1 As Byte
	Private valLine_Max_Current2 As Byte
	Private valLine_Max_Current3 As Byte
	Private valSum_Max_Current As Byte

	''' <summary>
	''' Kept as Int32 because it can exceed a byte. The packet constructor derives it as byte 35
	''' plus 57, so it ranges from 57 to 312.
	''' </summary>
	Private valSum_Max_CurrentWM As Int32

	Private valLine_Volt_Cal1 As Int32
	Private valLine_Volt_Cal2 As Int32
	Private valLine_Volt_Cal3 As Int32
	Private valErr_Mask As Byte
	Private valErr_Inv As Byte
	Private valChannel_Max_Current As Byte
	Private valCurrent_Offset_Calibration As anaus
	Private valCurrent_Offset_Calibration_en As onoff
	Private valSyncTime As Int32  'Vollwellen Erkennung
	Private valJitterTime As Int32 'Vollwellen Erkennung
	Private valBypassTime As Int32 'braucht für Bypass Verzögerung
	Private valBypassLevel As Int32

	Private valLine_Voltage1 As Int32  'Reihenfolge muss sein
	Private valLine_Voltage2 As Int32
	Private valLine_Voltage3 As Int32
	Private valLine_Freq1 As Int32
	Private valLine_Freq2 As Int32
	Private valLine_Freq3 As Int32
	Private valInput_Current1 As Int32
	Private valInput_Current2 As Int32
	Private valInput_Current3 As Int32
	Private valInput_Current4 As Int32

	Private valjoinbits As Byte 'read-only!

	Private valDimmer() As DALDARELDimReplyChan
	Private valRelay() As DALDARELRelReplyChan
	Private valDimmerWM() As DALDARELDimReplyChanWM
	Private valOptRel() As DALDARELDimReplyRel
	Private valPin As Int32
	Private valLocalIP As System.Net.IPAddress

	''' <summary>
	''' Builds a default configuration for a board revision. The revision selects line currents and
	''' which channel arrays get objects. Line voltage and frequency measurements start at zero, and
	''' IP and MAC start as all-zero addresses.
	''' </summary>
	Public Sub New(ByVal _oem As OEM, ByVal boardrev As Integer)

		valRevision = CStr(boardrev)
		valFirmwareVerH = 1
		valFirmwareVer = 14
		valOemHi = vbHiByte(_oem)
		valOem = vbLoByte(_oem)
		valDimmer_Type_neu = DimmerType_neu._a15  'neutr

		valPhase_Conn1 = Phase_conn.off
		valPhase_Conn2 = Phase_conn.off
		valPhase_Conn3 = Phase_conn.off
		valNom_Line_Voltage1 = 230
		valNom_Line_Voltage2 = 230
		valNom_Line_Voltage3 = 230


		' Revision 23 gets 104 per line and a WM sum of 312 with no non-dim outputs. Every other
		' revision gets 63 per line and a sum of 189 with all three non-dim outputs present.
		Select Case boardrev
			Case 23 'schlanker DALDAREL
				valLine_Max_Current1 = 104
				valLine_Max_Current2 = 104
				valLine_Max_Current3 = 104
				valSum_Max_CurrentWM = 312
				valNonDim1_exist = False
				valNonDim2_exist = False
				valNonDim3_exist = False
			Case 21, 22
				valLine_Max_Current1 = 63
				valLine_Max_Current2 = 63
				valLine_Max_Current3 = 63
				valSum_Max_Current = 189
				valNonDim1_exist = True
				valNonDim2_exist = True
				valNonDim3_exist = True
			Case Else
				valLine_Max_Current1 = 63
				valLine_Max_Current2 = 63
				valLine_Max_Current3 = 63
				valSum_Max_Current = 189
				valNonDim1_exist = True
				valNonDim2_exist = True
				valNonDim3_exist = True
		End Select

		valLine_Volt_Cal1 = &H307
		valLine_Volt_Cal2 = &H307
		valLine_Volt_Cal3 = &H307
		valErr_Mask = &HCF
		valErr_Inv = 0
		valChannel_Max_Current = &H1A
		valCurrent_Offset_Calibration = 0
		valCurrent_Offset_Calibration_en = 0
		valSyncTime = 65
		valJitterTime = 100
		valBypassTime = 100
		valBypassLevel = &H300

		valLine_Voltage1 = 0  'Reihenfolge muss sein
		valLine_Voltage2 = 0
		valLine_Voltage3 = 0
		valLine_Freq1 = 0
		valLine_Freq2 = 0
		valLine_Freq3 = 0
		valInput_Current1 = 0
		valInput_Current2 = 0
		valInput_Current3 = 0
		valInput_Current4 = 0

		' ReDim takes upper bounds, so each channel array has 25 slots (0 to 24) and valOptRel has
		' 4 slots, of which only indexes 0 to 2 are filled below.
		ReDim valDimmer(24)
		ReDim valRelay(24)
		ReDim valDimmerWM(24)
		ReDim valOptRel(3)

		' Only the arrays that match the revision get objects, and the rest keep Nothing entries.
		' Revision 23 fills only valDimmerWM, revisions 21 and 22 fill valDimmer and valRelay, and
		' any other revision fills valDimmer alone. Code reading these arrays must therefore
		' follow the same revision split.
		For g As Short = 0 To 24 'initialisieren
			Select Case boardrev
				Case 23 'schlanker DALDAREL
					valDimmerWM(g) = New DALDARELDimReplyChanWM(_oem, g)
				Case 21, 22
					valDimmer(g) = New DALDARELDimReplyChan(_oem, g)
					valRelay(g) = New DALDARELRelReplyChan(_oem, g)
				Case Else 'gibt es nicht
					valDimmer(g) = New DALDARELDimReplyChan(_oem, g)
			End Select
		Next

		' Option relays exist for every revision except 23, which matches MakeXML writing
		' OptionRelaySetup only in its pre-23 branch.
		If Not (boardrev = 23) Then
			For g As Short = 0 To 2
				valOptRel(g) = New DALDARELDimReplyRel(_oem, g)
			Next
		End If

		valIP = New System.Net.IPAddress(New Byte() {0, 0, 0, 0})
		valMAC = New Net.NetworkInformation.PhysicalAddress(New Byte() {0, 0, 0, 0, 0, 0})
		valMACBytes = valMAC.GetAddressBytes


	End Sub

	''' <summary>
	''' Decodes a reply packet. The data array must not be longer than 1501 bytes, or Array.Copy
	''' throws. A shorter packet is zero-padded, so any field beyond its end reads as zero.
	''' </summary>
	Public Sub New(ByVal data() As Byte)

		Me.data = data
		Dim enc As System.Text.Encoding = System.Text.Encoding.ASCII
		Dim buffer(1500) As Byte
		Array.Copy(data, buffer, data.Length)
		data = buffer

		timestamp = Mainform.MakeInt32(data, 1487)
		valArtID = enc.GetString(data, 0, 8)
		valOpCode = Mainform.MakeInt16(data, 8)
		valFirmwareVerH = data(10)
		valFirmwareVer = data(11)
		valOemHi = data(14)
		valOem = data(15)

		' The old and shuttle types keep only the low 12 bits, so a word of &H1234 gives &H234,
		' while the new type keeps all 16 bits.
		valDimmer_Type_alt = CType(Mainform.MakeInt16(data, 16) And 4095, DimmerType_alt)
		valDimmer_Type_neu = CType(Mainform.MakeInt16(data, 16) And 65535, DimmerType_neu)
		valDimmer_Type_shuttle = CType(Mainform.MakeInt16(data, 16) And 4095, DimmerType_shuttle)

		valPhase_Conn1 = CType(Mainform.MakeInt16(data, 18), Phase_conn)
		valPhase_Conn2 = CType(Mainform.MakeInt16(data, 20), Phase_conn)
		valPhase_Conn3 = CType(Mainform.MakeInt16(data, 22), Phase_conn)

		' Each non-dim flag is one bit of the OR of all three phase words: bit 12 for output 1,
		' bit 13 for output 2 and bit 14 for output 3. For example, Phase_Conn2 = &H1001 sets bit
		' 12 and so makes valNonDim1_exist True, whichever phase carries the bit.
		valNonDim1_exist = (((CInt(valPhase_Conn1) Or CInt(valPhase_Conn2) Or CInt(valPhase_Conn3)) And 4096) >> 12) <> 0
		valNonDim2_exist = (((CInt(valPhase_Conn1) Or CInt(valPhase_Conn2) Or CInt(valPhase_Conn3)) And 8192) >> 13) <> 0
		valNonDim3_exist = (((CInt(valPhase_Conn1) Or CInt(valPhase_Conn2) Or CInt(valPhase_Conn3)) And 16384) >> 14) <> 0

		valNom_Line_Voltage1 = Mainform.MakeInt16(data, 26)
		valNom_Line_Voltage2 = Mainform.MakeInt16(data, 28)
		valNom_Line_Voltage3 = Mainform.MakeInt16(data, 30)
		valLine_Max_Current1 = data(32)
		valLine_Max_Current2 = data(33)
		valLine_Max_Current3 = data(34)
		valSum_Max_Current = data(35)
		' Byte 35 feeds both sums. A byte of 255 gives the WM sum 312, the same value the default
		' constructor sets for revision 23.
		valSum_Max_CurrentWM = CInt(data(35)) + 57

		valLine_Volt_Cal1 = Mainform.MakeInt16(data, 36)
		valLine_Volt_Cal2 = Mainform.MakeInt16(data, 38)
		valLine_Volt_Cal3 = Mainform.MakeInt16(data, 40)
		valErr_Mask = data(42)
		valErr_Inv = data(43)
		valChannel_Max_Current = data(44)
		' Byte 45 is read into both the anaus and the onoff field.
		valCurrent_Offset_Calibration = CType(data(45), anaus)
		valCurrent_Offset_Calibration_en = CType(data(45), onoff)
		' The raw word is subtracted from 875 and divided by 5, and CInt rounds the result. A raw
		' value of 550 gives (875 - 550) / 5 = 65, the default sync time.
		valSyncTime = CInt((875 - Mainform.MakeInt16(data, 46)) / 5)
		' A raw value of 500 gives 500 / 5 = 100, the default jitter time.
		valJitterTime = CInt(Mainform.MakeInt16(data, 48) / 5)
		valBypassTime = Mainform.MakeInt16(data, 50)
		valBypassLevel = Mainform.MakeInt16(data, 52)

		valLine_Voltage1 = Mainform.MakeInt16(data, 60)  'Reihenfolge muss sein
		valLine_Voltage2 = Mainform.MakeInt16(data, 62)
		valLine_Voltage3 = Mainform.MakeInt16(data, 64)
		valLine_Freq1 = Mainform.MakeInt16(data, 66)
		valLine_Freq2 = Mainform.MakeInt16(data, 68)
		valLine_Freq3 = Mainform.MakeInt16(data, 70)
		valInput_Current1 = Mainform.MakeInt16(data, 72)
		valInput_Current2 = Mainform.MakeInt16(data, 74)
		valInput_Current3 = Mainform.MakeInt16(data, 76)
		valInput_Current4 = Mainform.MakeInt16(data, 78)

		ReDim valDimmer(24)
		ReDim valRelay(24)
		ReDim valDimmerWM(24)
		ReDim valOptRel(3)

		Dim ipBytes(), macBytes() As Byte

		' Unlike the default constructor, this fills every channel array for all 25 channels,
		' whatever the board revision. Each channel object decodes its own part of the shared
		' buffer.
		For chan As Short = 0 To 24
			valDimmer(chan) = New DALDARELDimReplyChan(data, chan)
			valRelay(chan) = New DALDARELRelReplyChan(data, chan)
			valDimmerWM(chan) = New DALDARELDimReplyChanWM(data, chan)
		Next

		For rel As Short = 0 To 2
			valOptRel(rel) = New DALDARELDimReplyRel(data, rel)
		Next

		ipBytes = New Byte(3) {}
		' The IP occupies bytes 1491 to 1494 and the MAC bytes 1495 to 1500, directly after the
		' four timestamp bytes at 1487.
		Array.Copy(data, 1491, ipBytes, 0, 4)
		valIP = New System.Net.IPAddress(ipBytes)
		macBytes = New Byte(5) {}
		Array.Copy(data, 1495, macBytes, 0, 6)
		valMAC = New Net.NetworkInformation.PhysicalAddress(macBytes)
		valMACBytes = valMAC.GetAddressBytes

	End Sub

	''' <summary>
	''' Writes the settings as a GaltaLio root element with a Version attribute, containing one
	''' DimReply_&lt;shortname&gt; element. The rev argument, not valRevision, chooses between the
	''' revision-23 layout and the older layout. Only channels 0 to 23 are written.
	''' </summary>
	Public Sub MakeXML(ByVal strxmlfile As String, ByVal snap As Boolean, ByVal rev As String)

		Dim fn As String = Nothing, shortname As String = Nothing
		Dim xmlWriter As Xml.XmlTextWriter
		Dim sWrite As System.IO.StreamWriter

		Dim separators() As String = {"\", ".", IO.Path.DirectorySeparatorChar}
		' The short name is the first piece of the path after splitting at backslashes, dots and
		' the platform separator. For "setup.xml" it is "setup". For "C:\dir\setup.xml" it is
		' "C:", which the colon test turns into "manually_created".
		Dim parts() As String = strxmlfile.Split(separators, StringSplitOptions.None)
		shortname = parts(0)
		If shortname.EndsWith(":") Then
			shortname = "manually_created"
		End If
		' A snapshot goes to "~tmp" in the startup folder and leaves strxmlfile untouched.
		' Otherwise any existing target file is deleted before the StreamWriter creates it again.
		If Not snap Then
			If IO.File.Exists(strxmlfile) Then
				IO.File.Delete(strxmlfile)
			End If
			fn = strxmlfile
		Else
			fn = Application.StartupPath & "\~tmp"
		End If
		sWrite = New System.IO.StreamWriter(fn)

		xmlWriter = New Xml.XmlTextWriter(sWrite)
		Using (xmlWriter)
			xmlWriter.WriteStartDocument()
			xmlWriter.WriteStartElement("GaltaLio")
			xmlWriter.WriteAttributeString("Version", Mainform.BUILD)
			xmlWriter.WriteStartElement("DimReply_" & shortname)


			Write_XML_Entry(xmlWriter, "OEM", "string", Me.OEM)
			Write_XML_Entry(xmlWriter, "Phase_Conn1", "value", CInt(valPhase_Conn1))
			Write_XML_Entry(xmlWriter, "Phase_Conn2", "value", CInt(valPhase_Conn2))
			Write_XML_Entry(xmlWriter, "Phase_Conn3", "value", CInt(valPhase_Conn3))
			Write_XML_Entry(xmlWriter, "Nom_Line_Voltage1", "value", valNom_Line_Voltage1)
			Write_XML_Entry(xmlWriter, "Nom_Line_Voltage2", "value", valNom_Line_Voltage2)
			Write_XML_Entry(xmlWriter, "Nom_Line_Voltage3", "value", valNom_Line_Voltage3)
			Write_XML_Entry(xmlWriter, "Line_Max_Current1", "value", valLine_Max_Current1)
			Write_XML_Entry(xmlWriter, "Line_Max_Current2", "value", valLine_Max_Current2)
			Write_XML_Entry(xmlWriter, "Line_Max_Current3", "value", valLine_Max_Current3)

			' Val returns 0 for text that does not start with a number, so such a rev falls into
			' the pre-23 branch here and in the channel section below.
			If Val(rev) >= 23 Then
				Write_XML_Entry(xmlWriter, "Sum_Max_CurrentWM", "value", valSum_Max_CurrentWM)
			Else
				Write_XML_Entry(xmlWriter, "Sum_Max_Current", "value", valSum_Max_Current)
			End If
			Write_XML_Entry(xmlWriter, "Line_Volt_Cal1", "value", valLine_Volt_Cal1)
			Write_XML_Entry(xmlWriter, "Line_Volt_Cal2", "value", valLine_Volt_Cal2)
			Write_XML_Entry(xmlWriter, "Line_Volt_Cal3", "value", valLine_Volt_Cal3)
			Write_XML_Entry(xmlWriter, "Err_Mask", "value", valErr_Mask)
			Write_XML_Entry(xmlWriter, "Err_Inv", "value", valErr_Inv)
			Write_XML_Entry(xmlWriter, "Channel_Max_Current", "value", valChannel_Max_Current)
			Write_XML_Entry(xmlWriter, "Current_Offset_Calibration", "value", valCurrent_Offset_Calibration)
			Write_XML_Entry(xmlWriter, "SyncTime", "value", valSyncTime)
			Write_XML_Entry(xmlWriter, "JitterTime", "value", valJitterTime)
			Write_XML_Entry(xmlWriter, "BypassTime", "value", valBypassTime)
			Write_XML_Entry(xmlWriter, "BypassLevel", "value", valBypassLevel)

			Write_XML_Entry(xmlWriter, "Line_Voltage1", "value", valLine_Voltage1) 'Reihenfolge muss sein
			Write_XML_Entry(xmlWriter, "Line_Voltage2", "value", valLine_Voltage2)
			Write_XML_Entry(xmlWriter, "Line_Voltage3", "value", valLine_Voltage3)
			Write_XML_Entry(xmlWriter, "Line_Freq1", "value", valLine_Freq1)
			Write_XML_Entry(xmlWriter, "Line_Freq2", "value", valLine_Freq2)
			Write_XML_Entry(xmlWriter, "Line_Freq3", "value", valLine_Freq3)
			Write_XML_Entry(xmlWriter, "Input_Current1", "value", valInput_Current1)
			Write_XML_Entry(xmlWriter, "Input_Current2", "value", valInput_Current2)
			Write_XML_Entry(xmlWriter, "Input_Current3", "value", valInput_Current3)
			Write_XML_Entry(xmlWriter, "Input_Current4", "value", valInput_Current4)


			' Revision 23 and later write the new dimmer type and only the WM channel setups.
			' Earlier revisions write the old type, pair each dimmer channel with its relay, and
			' then add the three option relays.
			If Val(rev) >= 23 Then
				Write_XML_Entry(xmlWriter, "Dimmer_Type", "value", CInt(valDimmer_Type_neu))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(0))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(1))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(2))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(3))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(4))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(5))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(6))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(7))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(8))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(9))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(10))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(11))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(12))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(13))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(14))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(15))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(16))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(17))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(18))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(19))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(20))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(21))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(22))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmerWM(23))

			Else
				Write_XML_Entry(xmlWriter, "Dimmer_Type", "value", CInt(valDimmer_Type_alt))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(0), valRelay(0))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(1), valRelay(1))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(2), valRelay(2))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(3), valRelay(3))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(4), valRelay(4))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(5), valRelay(5))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(6), valRelay(6))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(7), valRelay(7))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(8), valRelay(8))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(9), valRelay(9))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(10), valRelay(10))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(11), valRelay(11))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(12), valRelay(12))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(13), valRelay(13))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(14), valRelay(14))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(15), valRelay(15))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(16), valRelay(16))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(17), valRelay(17))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(18), valRelay(18))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(19), valRelay(19))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(20), valRelay(20))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(21), valRelay(21))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(22), valRelay(22))
				Write_XML_Entry(xmlWriter, "DimmerSetup", , valDimmer(23), valRelay(23))
				Write_XML_Entry(xmlWriter, "OptionRelaySetup", , valOptRel(0))
				Write_XML_Entry(xmlWriter, "OptionRelaySetup", , valOptRel(1))
				Write_XML_Entry(xmlWriter, "OptionRelaySetup", , valOptRel(2))
			End If


			' These two calls close DimReply_<shortname> and then GaltaLio, in that order.
			xmlWriter.WriteEndElement()
			xmlWriter.WriteEndElement()
			xmlWriter.WriteEndDocument()
			' The writer is closed inside the Using block, so the file named by fn is complete on
			' disk before Beautify processes it.
			xmlWriter.Close()
			CCoreHelper.Beautify(fn)
		End Using
	End Sub

End Class
End Namespace
