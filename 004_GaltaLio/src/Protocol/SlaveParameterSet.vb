' Holds one slave parameter set (a name, a DMX2 count and a parameter byte block) and shows it in
' a property grid through its own property descriptors. An instance gets fixed values chosen by
' port number, or reads them from a 100-byte record per port inside a larger data block. The grid
' lists only the name, the count and the parameter file, and only the file can be edited there.
' Setting the file runs Read_Parambytes_from_XML, which turns the XML into the byte block. On
' success the setter copies the result into this set, then updates and clamps every slave entry of
' the selected tree node's LSSRCReply that uses this set.
Namespace Protocol
    ''' <summary>
    ''' Implementing ICustomTypeDescriptor lets the class decide which properties a property grid
    ''' lists; GetProperties below makes that choice.
    ''' </summary>
    <Serializable()> _
    <System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
    Public Class SlaveParameterSet
        Implements System.ComponentModel.ICustomTypeDescriptor

        ''' <summary>
        ''' Grid descriptor for SlaveName. It is read-only in the grid, so the name changes only
        ''' through a loaded parameter file. RefreshProperties.All makes the grid re-read every
        ''' property after a change, so a name set by a file load shows at once.
        ''' </summary>
        Public Class Description_Slave_Name
            Inherits System.ComponentModel.PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_SlavePrmSet_SlaveName, New Attribute() { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SlavePrmSet_SlaveName)})
            End Sub
            ''' <summary>
            ''' Returning False here and in ShouldSerializeValue means the grid offers no reset and
            ''' never shows the value as changed from a default.
            ''' </summary>
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(SlaveParameterSet)
                End Get
            End Property
            ''' <summary>
            ''' component is the object GetPropertyOwner returns, which is this SlaveParameterSet; a
            ''' component of any other type throws InvalidCastException.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return DirectCast(component, SlaveParameterSet).SlaveName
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
                DirectCast(component, SlaveParameterSet).SlaveName = CType(value, String)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Grid descriptor for DMX2_Count, read-only like the name; its value comes from the
        ''' DMXChan element of a loaded parameter file.
        ''' </summary>
        Public Class Description_DMX2_Count
            Inherits System.ComponentModel.PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_SlavePrmSet_DMX2_Count, New Attribute() { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SlavePrmSet_DMX2_Count)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(SlaveParameterSet)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return DirectCast(component, SlaveParameterSet).DMX2_Count
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Int32)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                DirectCast(component, SlaveParameterSet).DMX2_Count = CType(value, Byte)
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class
        ''' <summary>
        ''' Grid descriptor for the parameter file, the only one of the three that can be edited.
        ''' Its setter does the real work: it loads the file into this set and passes the new count
        ''' on to the slaves that use the set.
        ''' </summary>
        Public Class Description_Param_datei
            Inherits System.ComponentModel.PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_SlavePrmSet_Param_datei, New Attribute() { _
                    System.ComponentModel.CategoryAttribute.Data, _
                    New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                    New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_SlavePrmSet_Param_datei)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(SlaveParameterSet)
                End Get
            End Property
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return DirectCast(component, SlaveParameterSet).Param_Datei
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Fileinput2)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' The path is stored first, so it stays set even when the file turns out to be
                ' unusable and only the error message appears.
                DirectCast(component, SlaveParameterSet).valSPS.valParam_datei.File = CType(value, String)
                ' If the file cannot be opened, File.Open throws out of this setter, and only the
                ' stored path has changed.
                Dim tmpSPS As S_SlavePrmSet = Read_Parambytes_from_XML(DirectCast(component, SlaveParameterSet).valSPS.valParam_datei.File)
                ' Nothing here covers both a parse exception and a file without a ProfibusSlave
                ' element after GaltaLio. Return Nothing on a structure yields its default,
                ' whose byte array is Nothing.
                If Not tmpSPS.valParam_Bytes Is Nothing Then
                    'alle Daten aus der Datei auch direkt übernehmen
                    DirectCast(component, SlaveParameterSet).valSPS.valParam_Bytes = tmpSPS.valParam_Bytes
                    DirectCast(component, SlaveParameterSet).valSPS.Slave_Name = tmpSPS.Slave_Name
                    DirectCast(component, SlaveParameterSet).valSPS.valDMX2_Count = tmpSPS.valDMX2_Count

                    'anpassen der Feldbusparameternummer der Slaves
                    With DirectCast(Mainform.TreeView1.SelectedNode.Tag, Protocol.LSSRCReply)

                        ' The tree's selected node must carry an LSSRCReply in its Tag; otherwise
                        ' the cast or the empty selection throws. Every slave entry whose
                        ' Param_set equals this set's number gets the new count.
                        For i As Int16 = 0 To .Slave_Count - 1
                            If DirectCast(component, SlaveParameterSet).valnumber = .LCon(i).Param_set Then
                                .LCon(i).DMX2_Count = DirectCast(component, SlaveParameterSet).valSPS.valDMX2_Count
                            End If
                        Next i


                        'Prüfen ob DMX2_Count und Chan über die Länge hinaus geht. Dann: Chan auf DMX2_Count, wenn dann immer noch größer "angepasst: Länge=0"
                        Dim tmp As Int16 = 0
                        ' A second pass over the same entries keeps each window inside the count.
                        ' Example: count 5, channel 7, length 3 gives channel 5 and length 0.
                        ' Count 5, channel 2, length 4 gives length 3. Each cut length adds one to
                        ' tmp.
                        For i As Int16 = 1 To .Slave_Count
                            If DirectCast(component, SlaveParameterSet).valnumber = .LCon(i - 1).Param_set Then
                                If .LCon(i - 1).DMX_Chan > .LCon(i - 1).DMX2_Count Then
                                    .LCon(i - 1).DMX_Chan = DirectCast(component, SlaveParameterSet).valSPS.valDMX2_Count
                                End If
                                If .LCon(i - 1).DMX2_Len > (.LCon(i - 1).DMX2_Count - .LCon(i - 1).DMX_Chan) Then
                                    .LCon(i - 1).DMX2_Len = .LCon(i - 1).DMX2_Count - .LCon(i - 1).DMX_Chan
                                    tmp += 1
                                End If
                            End If
                        Next i

                        ' Only cut lengths trigger the message. Visual styles are turned off on
                        ' the button because a styled button ignores BackColor, so the red would
                        ' not show.
                        If tmp > 0 Then
                            Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Zusatzkreise_reduziert, "", False, MsgBoxStyle.OkOnly)
                            Mainform.Button_set.UseVisualStyleBackColor = False
                            Mainform.Button_set.BackColor = Color.DarkRed
                        End If
                    End With
                Else
                    ' The user gets this same message for a parse error and for a file that is not
                    ' accepted as a ProfibusSlave file.
                    Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Fehler_in_der_Parameterdatei, My.Resources.Strings.Str_Achtung, False, MsgBoxStyle.OkOnly)
                End If

            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
            ''' <summary>
            ''' Builds the 68 parameter bytes from a parameter XML file. An exception during parsing
            ''' returns the message in Slave_Name and Nothing as bytes. A file whose first element
            ''' after GaltaLio is not a ProfibusSlave element returns Nothing.
            ''' </summary>
            Public Function Read_Parambytes_from_XML(ByVal file As String) As S_SlavePrmSet

                ' datei is used only to check that the file opens and to get its Name for the
                ' reader; it is closed before the XML is read.
                Dim datei As System.IO.FileStream
                Dim datei_name As String = Nothing
                Dim selectedSlave As String = Nothing
                Dim returnSPS As New S_SlavePrmSet
                Dim bytes(67) As Byte
                Dim GaltaLio As Boolean = False

                ' SPS collects the parsed values; a field whose element is missing keeps zero or
                ' Nothing.
                Dim SPS As New SPS
                For i As Int16 = 0 To 67 ' empty the data
                    bytes(i) = 0
                Next

                ' The file is opened for reading only and must already exist. Name gives the full path for
                ' the reader. This call is outside the Try, so a path that cannot be opened throws
                ' to the caller.
                datei = System.IO.File.Open(file, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                datei_name = datei.Name.ToString
                datei.Close()

                Dim reader As New System.Xml.XmlTextReader(datei_name)
                ' The reader opens the path itself. With XmlResolver set to Nothing, external DTDs
                ' and entities are not fetched.
                reader.XmlResolver = Nothing
                Try
                    ' Skips everything up to the first GaltaLio element. If there is none, the
                    ' reader reaches the end and the next loop finds nothing.
                    While reader.Read()
                        Select Case reader.NodeType
                            Case System.Xml.XmlNodeType.Element
                                Select Case reader.Name
                                    Case "GaltaLio"
                                        GaltaLio = False
                                        Exit While
                                End Select

                        End Select
                    End While

                    ' Only the element directly after GaltaLio is checked. Anything other than a
                    ' name starting with ProfibusSlave rejects the file.
                    While reader.Read()
                        Select Case reader.NodeType
                            Case System.Xml.XmlNodeType.Element
                                ' StartsWith accepts any element name that begins with
                                ' ProfibusSlave, including names with a suffix.
                                If reader.Name.ToString.StartsWith("ProfibusSlave") Then

                                    GaltaLio = True
                                    Exit While
                                Else
                                    GaltaLio = False
                                    Exit While

                                End If
                        End Select
                    End While

                    ' From here the whole rest of the document is scanned, not just the
                    ' ProfibusSlave element, so a repeated element name overwrites the earlier
                    ' value. Each value is the element's first attribute. An element without
                    ' attributes throws, and the Catch handles it.
                    If GaltaLio Then
                        While reader.Read
                            ' Read nur Elements
                            Select Case reader.NodeType
                                Case System.Xml.XmlNodeType.Element
                                    Select Case reader.Name

                                        Case "Name"
                                            SPS.strName = reader.GetAttribute(0).ToString
                                            ' Cut to 31 characters, the same width as the name
                                            ' field that the second constructor reads.
                                            If SPS.strName.Length > 31 Then SPS.strName = SPS.strName.Substring(0, 31)

                                        Case "DMXChan"
                                            ' Val reads leading digits and stops at the first
                                            ' other character, so "12abc" gives 12 and an empty
                                            ' value gives 0. A value above 255 makes the Byte
                                            ' conversion throw OverflowException, which the Catch
                                            ' below handles.
                                            SPS.DMXChan = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "DataLength"
                                            SPS.Data.DataLength = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "Flags"
                                            ' Replacing 0x with &H lets Val read C-style hex:
                                            ' "0x1F" becomes "&H1F", which is 31. Fields read
                                            ' without this step turn "0x1F" into 0.
                                            SPS.Data.Flags = CType(Val(reader.GetAttribute(0).ToString.Replace("0x", "&H")), Byte)

                                        Case "SlaveType"
                                            SPS.Data.SlaveType = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "Reserved"
                                            Dim ReservedStr As String() = reader.GetAttribute(0).ToString.Split(","c)
                                            ' The array gets one entry per comma-separated item,
                                            ' so "1,2,,4" gives four bytes, with 0 for the empty
                                            ' item.
                                            ReDim SPS.Data.Reserved(ReservedStr.Length - 1)
                                            For i As Int16 = 0 To ReservedStr.Length - 1
                                                SPS.Data.Reserved(i) = CType(Val(ReservedStr(i)), Byte)
                                            Next i

                                        Case "ParamLength"
                                            SPS.Data.Param.ParamLength = CType(Val(reader.GetAttribute(0).ToString), Int32)


                                        Case "StationStatus"
                                            SPS.Data.Param.StationStatus = CType(Val(reader.GetAttribute(0).ToString.Replace("0x", "&H")), Byte)

                                        Case "Watchdog1"
                                            SPS.Data.Param.Watchdog1 = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "Watchdog2"
                                            SPS.Data.Param.Watchdog2 = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "MinTsdr"
                                            SPS.Data.Param.MinTsdr = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "IdentNumber"
                                            SPS.Data.Param.IdentNumber = CType(Val(reader.GetAttribute(0).ToString.Replace("0x", "&H")), Int32)

                                        Case "GroupIdent"
                                            SPS.Data.Param.GroupIdent = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "UserPrmData"
                                            Dim UserPrmDataStr As String() = reader.GetAttribute(0).ToString.Split(","c)
                                            ReDim SPS.Data.Param.UserPrmData(UserPrmDataStr.Length - 1)
                                            For i As Int16 = 0 To UserPrmDataStr.Length - 1
                                                SPS.Data.Param.UserPrmData(i) = CType(Val(UserPrmDataStr(i)), Byte)
                                            Next i

                                        Case "ConfigLength"
                                            SPS.Data.Config.ConfigLength = CType(Val(reader.GetAttribute(0).ToString), Int32)

                                        Case "ConfigData"
                                            Dim ConfigDataStr As String() = reader.GetAttribute(0).ToString.Split(","c)
                                            ReDim SPS.Data.Config.ConfigData(ConfigDataStr.Length - 1)
                                            For i As Int16 = 0 To ConfigDataStr.Length - 1
                                                ' Among the list elements only ConfigData accepts 0x
                                                ' hex, item by item.
                                                SPS.Data.Config.ConfigData(i) = CType(Val(ConfigDataStr(i).Replace("0x", "&H")), Byte)
                                            Next i

                                        Case "AATLength"
                                            SPS.Data.AAT.AATLength = CType(Val(reader.GetAttribute(0).ToString), Int32)

                                        Case "NumberInputs"
                                            SPS.Data.AAT.NumberInputs = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "NumberOutputs"
                                            SPS.Data.AAT.NumberOutputs = CType(Val(reader.GetAttribute(0).ToString), Byte)

                                        Case "OffsetInputs"
                                            SPS.Data.AAT.OffsetInputs = CType(Val(reader.GetAttribute(0).ToString), Int32)

                                        Case "OffsetOutputs"
                                            SPS.Data.AAT.OffsetOutputs = CType(Val(reader.GetAttribute(0).ToString), Int32)

                                        Case "SlaveUserDataLength"
                                            SPS.Data.SlaveUserData.SlaveUserDataLength = CType(Val(reader.GetAttribute(0).ToString), Int32)

                                        Case "SlaveUserDataData"
                                            Dim SlaveUserDataDataStr As String() = reader.GetAttribute(0).ToString.Split(","c)
                                            ReDim SPS.Data.SlaveUserData.SlaveUserDataData(SlaveUserDataDataStr.Length - 1)
                                            For i As Int16 = 0 To SlaveUserDataDataStr.Length - 1
                                                SPS.Data.SlaveUserData.SlaveUserDataData(i) = CType(Val(SlaveUserDataDataStr(i)), Byte)
                                            Next i

                                    End Select

                            End Select


                        End While

                        ' Convertiere File Data in Param Bytes:
                        Dim savi As Int16 = 0
                        Dim savy As Int16 = 0

                        ' Layout of the block: 0–1 DataLength, 2 Flags, 3 SlaveType, 4–15
                        ' reserved, 16–17 ParamLength, 18–24 the fixed Param fields. After these
                        ' come the variable UserPrmData, ConfigLength with its data, the AAT
                        ' fields, and SlaveUserData. Two-byte values go through VBHLP32.vbHiByte
                        ' first, then vbLoByte.
                        returnSPS.Slave_Name = SPS.strName
                        returnSPS.valDMX2_Count = SPS.DMXChan
                        ReDim returnSPS.valParam_Bytes(67)
                        returnSPS.valParam_Bytes(0) = VBHLP32.vbHiByte(SPS.Data.DataLength)
                        returnSPS.valParam_Bytes(1) = VBHLP32.vbLoByte(SPS.Data.DataLength)
                        returnSPS.valParam_Bytes(2) = SPS.Data.Flags
                        returnSPS.valParam_Bytes(3) = SPS.Data.SlaveType
                        ' Needs at least 12 Reserved entries. Fewer entries, or no Reserved
                        ' element at all, throws and ends in the Catch.
                        For i As Int16 = 4 To 15 ' reserved
                            returnSPS.valParam_Bytes(i) = SPS.Data.Reserved(i - 4)
                        Next
                        returnSPS.valParam_Bytes(16) = VBHLP32.vbHiByte(SPS.Data.Param.ParamLength)
                        returnSPS.valParam_Bytes(17) = VBHLP32.vbLoByte(SPS.Data.Param.ParamLength)
                        returnSPS.valParam_Bytes(18) = SPS.Data.Param.StationStatus
                        returnSPS.valParam_Bytes(19) = SPS.Data.Param.Watchdog1
                        returnSPS.valParam_Bytes(20) = SPS.Data.Param.Watchdog2
                        returnSPS.valParam_Bytes(21) = SPS.Data.Param.MinTsdr
                        returnSPS.valParam_Bytes(22) = VBHLP32.vbHiByte(SPS.Data.Param.IdentNumber)
                        returnSPS.valParam_Bytes(23) = VBHLP32.vbLoByte(SPS.Data.Param.IdentNumber)
                        returnSPS.valParam_Bytes(24) = SPS.Data.Param.GroupIdent
                        savi = 25

                        savy = savi
                        ' ParamLength counts the fixed bytes too, so ParamLength - 9 user bytes
                        ' are copied. Example: ParamLength 12 copies UserPrmData(0..2) to 25..27
                        ' and leaves savi at 28. A ParamLength of 9 or less copies nothing.
                        For i As Int16 = savy To savy + SPS.Data.Param.ParamLength - 10 ' UserPrmData. ParamLength -7byte_offset -9bytes_allways
                            returnSPS.valParam_Bytes(i) = SPS.Data.Param.UserPrmData(i - savy)
                            savi += 1
                        Next

                        ' savi always holds the next free index, so each length is written where
                        ' the previous section ended.
                        returnSPS.valParam_Bytes(savi) = VBHLP32.vbHiByte(SPS.Data.Config.ConfigLength)
                        returnSPS.valParam_Bytes(savi + 1) = VBHLP32.vbLoByte(SPS.Data.Config.ConfigLength)
                        savi += 2

                        savy = savi
                        ' ConfigLength - 2 data bytes are copied. Continuing the example,
                        ' ConfigLength 3 at savi 30 copies one byte to index 30 and leaves savi at
                        ' 31.
                        For i As Int16 = savy To savy + SPS.Data.Config.ConfigLength - 3 ' ConfigData. ParamLength -2byte_offset -1bytes_allways
                            returnSPS.valParam_Bytes(i) = SPS.Data.Config.ConfigData(i - savy)
                            savi += 1
                        Next

                        ' In the example AATLength goes to 31–32 and the four AAT fields to 33–38,
                        ' leaving savi at 39.
                        returnSPS.valParam_Bytes(savi) = VBHLP32.vbHiByte(SPS.Data.AAT.AATLength)
                        returnSPS.valParam_Bytes(savi + 1) = VBHLP32.vbLoByte(SPS.Data.AAT.AATLength)
                        savi += 2
                        returnSPS.valParam_Bytes(savi) = SPS.Data.AAT.NumberInputs
                        returnSPS.valParam_Bytes(savi + 1) = SPS.Data.AAT.NumberOutputs
                        returnSPS.valParam_Bytes(savi + 2) = VBHLP32.vbHiByte(SPS.Data.AAT.OffsetInputs)
                        returnSPS.valParam_Bytes(savi + 3) = VBHLP32.vbLoByte(SPS.Data.AAT.OffsetInputs)
                        returnSPS.valParam_Bytes(savi + 4) = VBHLP32.vbHiByte(SPS.Data.AAT.OffsetOutputs)
                        returnSPS.valParam_Bytes(savi + 5) = VBHLP32.vbLoByte(SPS.Data.AAT.OffsetOutputs)
                        savi += 6

                        returnSPS.valParam_Bytes(savi) = VBHLP32.vbHiByte(SPS.Data.SlaveUserData.SlaveUserDataLength)
                        returnSPS.valParam_Bytes(savi + 1) = VBHLP32.vbLoByte(SPS.Data.SlaveUserData.SlaveUserDataLength)
                        savi += 2

                        savy = savi
                        ' Same rule as ConfigData: SlaveUserDataLength - 2 bytes are copied. An
                        ' index past 67, or a data list shorter than its length, throws and
                        ' becomes the error result below.
                        For i As Int16 = savy To savy + SPS.Data.SlaveUserData.SlaveUserDataLength - 3 ' SlaveUserData. ParamLength -2byte_offset -1bytes_allways
                            returnSPS.valParam_Bytes(i) = SPS.Data.SlaveUserData.SlaveUserDataData(i - savy)
                            savi += 1
                        Next

                    End If


                Catch ex As Exception
                    ' On any exception the message goes into Slave_Name and the bytes become
                    ' Nothing, which is how the caller detects failure. Finally still closes the
                    ' reader after this Return.
                    returnSPS.Slave_Name = ex.Message.ToString
                    returnSPS.valParam_Bytes = Nothing
                    Return returnSPS
                Finally
                    reader.Close()
                    datei.Close()
                End Try


                ' GaltaLio is True only when the element right after the first GaltaLio element
                ' was a ProfibusSlave one.
                If GaltaLio Then
                    Return returnSPS
                Else
                    Return Nothing
                End If

            End Function
        End Class

        ''' <summary>
        ''' Structure fields declared with Dim are public, and the descriptors write them directly
        ''' through valSPS.
        ''' </summary>
        <Serializable()> _
        Public Structure S_SlavePrmSet
            Dim Slave_Name As String
            Dim valDMX2_Count As Byte
            ''' <summary>
            ''' Nothing after a failed file parse, and for ports outside 0 to 9 in the first
            ''' constructor.
            ''' </summary>
            Dim valParam_Bytes() As Byte
            Dim valParam_datei As Fileinput2
        End Structure


        ''' <summary>
        ''' valSPS holds all data shown in the grid. valnumber is the set number compared with each
        ''' slave's Param_set.
        ''' </summary>
        Dim valSPS As S_SlavePrmSet
        Dim valnumber As Int16

        ''' <summary>
        ''' Port 0 gets a default entry and ports 1 to 9 a placeholder entry. Any other port leaves
        ''' Slave_Name and valParam_Bytes as Nothing.
        ''' </summary>
        Public Sub New(ByVal port As Int16)
            Dim en As System.Text.Encoding = System.Text.Encoding.ASCII

            Select Case port

                Case 0
                    ' Default Values:
                    valSPS.Slave_Name = "DALDAREL-TC ID= 0AA4 DMX=5 (Default)"
                    valSPS.valDMX2_Count = 5
                    ' DALDAREL-TC ID= 0AA4 Bytes:
                    valSPS.valParam_Bytes = System.Convert.FromBase64String("ACvAAAAAAAAAAAAAAAAAAAAKiJYCAAqkAAAAB2EmURIkAAgHEAAAAAAAAgAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA")

                Case 1 To 9
                    valSPS.Slave_Name = "Not available"
                    valSPS.valDMX2_Count = 0
                    valSPS.valParam_Bytes = System.Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA")
            End Select


            valnumber = port
            valSPS.valParam_datei = New Fileinput2
        End Sub

        ''' <summary>
        ''' Reads the set for port from a block with 100 bytes per port: name at 48, count at 79,
        ''' parameter bytes from 80. Example: port 2 reads the name from 248–278, the count from 279
        ''' and the bytes from 280–347. NULs at either end of the 31-byte name are trimmed. data
        ''' must hold at least 148 + port * 100 bytes, or the reads throw.
        ''' </summary>
        Public Sub New(ByVal port As Int16, ByVal data() As Byte)
            Dim en As System.Text.Encoding = System.Text.Encoding.ASCII

            ' Name in ASCII:
            valSPS.Slave_Name = en.GetString(data, 48 + port * 100, 31).Trim(Chr(0))
            ' DMX_Count in byte:
            valSPS.valDMX2_Count = data(79 + port * 100)
            ' 68 Data-Bytes DALDAREL/TC
            Dim SavArray(68) As Byte
            ' The 68 bytes are copied, so this set does not share the caller's array.
            Array.Copy(data, 80 + port * 100, SavArray, 0, 68)
            valSPS.valParam_Bytes = SavArray
            valnumber = port
            valSPS.valParam_datei = New Fileinput2
        End Sub

        ''' <summary>
        ''' Stored as Int16, so a value outside -32768 to 32767 throws OverflowException.
        ''' </summary>
        Public Property Number() As Integer
            Get
                Return valnumber
            End Get
            Set(ByVal Value As Integer)
                valnumber = CType(Value, Int16)
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
        Public Property SlaveName() As String
            Get
                Return valSPS.Slave_Name
            End Get
            Set(ByVal Value As String)
                valSPS.Slave_Name = Value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(0)> _
        Public Property DMX2_Count() As Byte
            Get
                Return valSPS.valDMX2_Count
            End Get
            Set(ByVal value As Byte)
                valSPS.valDMX2_Count = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored array itself, not a copy, so changes the caller makes to it change
        ''' this set.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> _
        Public Property Param_Bytes() As Byte()
            Get
                Return valSPS.valParam_Bytes
            End Get
            Set(ByVal value() As Byte)
                valSPS.valParam_Bytes = value
            End Set
        End Property

        Public Property Param_Datei() As Fileinput2
            Get
                Return valSPS.valParam_datei
            End Get
            Set(ByVal value As Fileinput2)
                valSPS.valParam_datei = value
            End Set
        End Property

        ''' <summary>
        ''' Slave_Name is Nothing for a port outside 0 to 9 in the first constructor; the Catch then
        ''' returns the exception message instead of failing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Try
                Return valSPS.Slave_Name.ToString
            Catch ex As Exception
                Return ex.Message.ToString
            End Try
        End Function

        ''' <summary>
        ''' This member and the ones that follow, except GetProperties and GetPropertyOwner, pass to
        ''' TypeDescriptor with noCustomTypeDesc True. This returns the default type information
        ''' without calling back into this class.
        ''' </summary>
        Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
            Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
        End Function
        Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
            Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
        End Function
        Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
            Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
        End Function
        Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
            Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
        End Function
        Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
            Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
        End Function
        Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
            Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
        End Function
        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
            Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function
        Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
        End Function
        Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
        End Function
        Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function
        ''' <summary>
        ''' The attributes filter is ignored. The grid always gets the same three descriptors, so
        ''' Number and Param_Bytes never appear there.
        ''' </summary>
        Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Dim properties As System.ComponentModel.PropertyDescriptorCollection = New System.ComponentModel.PropertyDescriptorCollection(Nothing)

            properties.Add(New SlaveParameterSet.Description_Slave_Name())
            properties.Add(New SlaveParameterSet.Description_DMX2_Count())
            properties.Add(New SlaveParameterSet.Description_Param_datei())

            Return properties
        End Function
        ''' <summary>
        ''' Returning Me makes each descriptor receive this instance as its component.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function


#Region "Slave_Parameter files"


        ''' <summary>
        ''' The structures below mirror the XML elements read by Read_Parambytes_from_XML; that
        ''' method fills them and then flattens them into the byte block.
        ''' </summary>
        <Serializable()> _
        Public Structure Param
            Dim ParamLength As Int32
            Dim StationStatus As Byte
            Dim Watchdog1 As Byte
            Dim Watchdog2 As Byte
            Dim MinTsdr As Byte
            Dim IdentNumber As Int32
            Dim GroupIdent As Byte
            Dim UserPrmData() As Byte
        End Structure

        <Serializable()> _
        Public Structure SlaveUserData
            Dim SlaveUserDataLength As Int32
            Dim SlaveUserDataData() As Byte
        End Structure

        <Serializable()> _
        Public Structure AAT
            Dim AATLength As Int32
            Dim NumberInputs As Byte
            Dim NumberOutputs As Byte
            Dim OffsetInputs As Int32
            Dim OffsetOutputs As Int32
        End Structure

        <Serializable()> _
        Public Structure Config
            Dim ConfigLength As Int32
            Dim ConfigData() As Byte
        End Structure

        ''' <summary>
        ''' Data groups the sections in the order they are written to the byte block, after
        ''' DataLength, Flags and SlaveType.
        ''' </summary>
        <Serializable()> _
        Public Structure Data
            Dim DataLength As Byte
            Dim Flags As Byte
            Dim SlaveType As Byte
            Dim Reserved() As Byte
            Dim Param As Param
            Dim Config As Config
            Dim AAT As AAT
            Dim SlaveUserData As SlaveUserData
        End Structure

        ''' <summary>
        ''' Top level of a parsed file: strName and DMXChan become Slave_Name and valDMX2_Count, and
        ''' Data becomes the parameter bytes.
        ''' </summary>
        <Serializable()> _
        Public Structure SPS
            Dim strName As String
            Dim DMXChan As Byte
            Dim Data As Data
        End Structure

#End Region
    End Class
End Namespace
