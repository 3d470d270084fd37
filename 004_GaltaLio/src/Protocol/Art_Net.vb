' Turns the port fields of an Art-Net poll reply into read-only text for a property grid.
' ArtPortProperty describes one of several ports: its constructor takes a port index and a
' direction flag and reads per-port bytes from fixed offsets of a raw packet. Art4PortProperty
' describes only the first port: it reads the direction from bit 64 or 128 of the port-type byte
' and builds a wider universe number from the switch values. Each class returns its own three
' nested PropertyDescriptor classes from GetProperties, so a grid shows Protocol, Status and
' Universe in place of the public fields. Each descriptor's GetValue calls back into the matching
' string property.
Imports System.ComponentModel

Namespace Protocol

    'Artnet Referenz: http://www.flyingcolor.com/download/ArtPollReply.pdf

    ''' <summary>
    ''' Properies for ArtPort-Information
    ''' </summary>
    <Serializable()> <System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
    Public Class ArtPortProperty
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Decoded per-port bytes; the Protocol, Status and Universe properties read them together
        ''' with valin.
        ''' </summary>
        Public valArtPort As ArtPort

        ''' <summary>
        ''' Holds both input and output status and universe, so the same packet bytes can be shown
        ''' for either direction; valin picks which pair the properties use.
        ''' </summary>
        <Serializable()> Public Structure ArtPort
            Dim Operation As Byte
            Dim Protocol As Byte
            Dim Status_in As Byte
            Dim Status_out As Byte
            Dim Universe_in As Byte
            Dim Universe_out As Byte
        End Structure

        ''' <summary>
        ''' Port index given to the constructor; it only shifts the packet offsets there.
        ''' </summary>
        Dim valport As Short
        ''' <summary>
        ''' True shows the port as receiving (Status_in, Universe_in); False shows it as sending
        ''' (Status_out, Universe_out).
        ''' </summary>
        Dim valin As Boolean

        ''' <summary>
        ''' Builds an empty port without packet data: protocol 0 shows as DMX512, and status 0 shows
        ''' the resource text for no receiving or no sending.
        ''' </summary>
        Sub New(ByVal port As Short, ByVal _in As Boolean)
            valport = port
            valin = _in

            valArtPort.Protocol = 0
            valArtPort.Status_in = 0
            valArtPort.Status_out = 0
            valArtPort.Universe_in = 0
            valArtPort.Universe_out = 0
        End Sub

        ''' <summary>
        ''' The data array needs at least 191 + port bytes, or the reads below throw
        ''' IndexOutOfRangeException. Each field sits in its own group of four bytes (174, 178, 182,
        ''' 186, 190), so ports 0 to 3 stay inside their own group. The same offsets with port 0
        ''' match the fields Art4PortProperty takes from an ArtReply: PortTypes, GoodInput,
        ''' GoodOutput, Swin and Swout.
        ''' </summary>
        Sub New(ByVal port As Short, ByVal _in As Boolean, ByVal data() As Byte)
            valport = port
            valin = _in

            ' Only the low five bits carry the protocol code; the direction bits 64 and 128 are
            ' masked off. For example, 69 And 31 = 5, which the Protocol property shows as
            ' Art-Net.
            valArtPort.Protocol = (data(174 + port) And 31)
            ' Status and universe bytes are copied unmasked; the Status property decodes the
            ' status bits.
            valArtPort.Status_in = data(178 + port)
            valArtPort.Status_out = data(182 + port)
            valArtPort.Universe_in = data(186 + port)
            valArtPort.Universe_out = data(190 + port)
        End Sub

        ''' <summary>
        ''' Builds the text from a receiving or sending prefix taken from the resources, followed by
        ''' the protocol name. Codes 0 to 5 have fixed names, and any other masked value (6 to 31)
        ''' gets the unknown-protocol resource text.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Protocol() As String
            Get
                Dim sret As String
                If valin Then
                    sret = My.Resources.Strings.Str_empfaengt_
                Else
                    sret = My.Resources.Strings.Str_sendet_
                End If

                ' Protocol was masked to five bits on load, so only codes 0 to 31 can reach this
                ' Select.
                Select Case valArtPort.Protocol
                    Case 0
                        Return sret & "DMX512"
                    Case 1
                        Return sret & "MIDI"
                    Case 2
                        Return sret & "Avab"
                    Case 3
                        Return sret & "Colortran CMX"
                    Case 4
                        Return sret & "ADB 62.5"
                    Case 5
                        Return sret & "Art-Net"
                    Case Else
                        Return sret & My.Resources.Strings.Str_unbekanntes_Protokoll
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Joins one label for each set status bit, high bit first, into a comma-separated string.
        ''' Input and output decode different bit sets: input ignores bits 2 and 1, and output
        ''' ignores bit 4. On the input side a status of 2 matches no test and is not zero, so the
        ''' result is an empty string.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Status() As String
            Get
                If valin Then
                    Dim sret As String = ""
                    ' Example: input status 132 (128 + 4) gives the data-received text followed by
                    ' the error text.
                    If (valArtPort.Status_in And 128) = 128 Then sret &= My.Resources.Strings.Str_Daten_empfangen_Komma_
                    If (valArtPort.Status_in And 64) = 64 Then sret &= My.Resources.Strings.Str_Testpakete_Komma_
                    If (valArtPort.Status_in And 32) = 32 Then sret &= "SIP´s, "
                    If (valArtPort.Status_in And 16) = 16 Then sret &= My.Resources.Strings.Str_Textpakete_Komma_
                    If (valArtPort.Status_in And 8) = 8 Then sret &= "Input disabled, "
                    If (valArtPort.Status_in And 4) = 4 Then sret &= My.Resources.Strings.Str_Fehler_erkannt
                    ' Runs after the bit tests, so an all-zero byte replaces the empty string with
                    ' the no-receiving text.
                    If valArtPort.Status_in = 0 Then sret = My.Resources.Strings.Str_kein_Empfang
                    Return sret
                Else
                    Dim sret As String = ""
                    If (valArtPort.Status_out And 128) = 128 Then sret &= My.Resources.Strings.Str_sende_Daten_Komma_
                    If (valArtPort.Status_out And 64) = 64 Then sret &= My.Resources.Strings.Str_Testpakete_Komma_
                    If (valArtPort.Status_out And 32) = 32 Then sret &= "SIP´s, "
                    If (valArtPort.Status_out And 16) = 16 Then sret &= My.Resources.Strings.Str_Textpakete_Komma_
                    If (valArtPort.Status_out And 8) = 8 Then sret &= My.Resources.Strings.Str_merged_Art_Net_Daten_Komma_
                    If (valArtPort.Status_out And 2) = 2 Then sret &= "LTP, "
                    ' Bit 0 always adds a final word: set gives "sACN", clear gives "Art-Net". So
                    ' 130 (128 + 2) gives the sending-data text, "LTP, " and "Art-Net", and a
                    ' status of 1 alone gives just "sACN".
                    If (valArtPort.Status_out And 1) = 1 Then sret &= "sACN" Else If (valArtPort.Status_out And 1) = 0 Then sret &= "Art-Net"
                    ' Status 0 first gets "Art-Net" from the line above; this assignment then
                    ' replaces the whole string with the no-sending text.
                    If valArtPort.Status_out = 0 Then sret = My.Resources.Strings.Str_kein_Senden
                    Return sret
                End If

            End Get
        End Property

        ''' <summary>
        ''' Shows the raw universe byte for the chosen direction as a decimal string, with no
        ''' sub-net or net part added.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Universe() As String
            Get
                If valin Then
                    Return valArtPort.Universe_in.ToString
                Else
                    Return valArtPort.Universe_out.ToString
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gives the grid a fixed short text for the collapsed row instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return " ..."
        End Function

#Region "ICustomTypeDescriptor"

        ''' <summary>
        ''' This and the other pass-through members below call TypeDescriptor with noCustomTypeDesc
        ''' True. That asks for the default reflection data and does not call back into this
        ''' ICustomTypeDescriptor, which avoids endless recursion.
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

        Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
            Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        ''' <summary>
        ''' Forwards to the attribute overload, which ignores the filter and always returns the same
        ''' three descriptors.
        ''' </summary>
        Public Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        ''' <summary>
        ''' Grid entry for Protocol: read-only, in the Data category, with its name and description
        ''' taken from the resources. RefreshProperties.All makes the grid requery every property
        ''' when this one changes.
        ''' </summary>
        Class Description_Protocol
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                ' The CategoryAttribute.Data cast is needed because the array literal takes its
                ' element type from System.Attribute.
                MyBase.New(My.Resources.Strings.Name_ArtPortProtocol, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortProtocol)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(ArtPortProperty)
                End Get
            End Property

            ''' <summary>
            ''' Assumes the grid passes an ArtPortProperty; the owner comes from GetPropertyOwner,
            ''' which returns Me. Any other object makes CType throw.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, ArtPortProperty).Protocol
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property

            ''' <summary>
            ''' IsReadOnly is True and CanResetValue is False, so the grid should not call
            ''' ResetValue or SetValue, and both do nothing.
            ''' </summary>
            Public Overrides Sub ResetValue(ByVal component As Object)
            End Sub

            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            End Sub

            ''' <summary>
            ''' Returning False keeps the designer from writing this computed value out.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Same pattern as Description_Protocol, but it shows the decoded Status text.
        ''' </summary>
        Class Description_Status
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ArtPortStatus, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortStatus)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(ArtPortProperty)
                End Get
            End Property

            ''' <summary>
            ''' Returns the decoded status string, so the grid always shows the current valin
            ''' direction of the component.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, ArtPortProperty).Status
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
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
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Same pattern, showing the Universe string for the chosen direction.
        ''' </summary>
        Class Description_Universe
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ArtPortUniverse, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortUniverse)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(ArtPortProperty)
                End Get
            End Property

            ''' <summary>
            ''' Universe is already a string, so the grid shows the decimal value as it is.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, ArtPortProperty).Universe
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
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
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Ignores attributes and builds a new collection on each call. The order added here is the
        ''' order of the three rows, and each row reads its value through GetValue on the owner.
        ''' </summary>
        Public Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Dim coll As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

            coll.Add(New Description_Protocol)
            coll.Add(New Description_Status)
            coll.Add(New Description_Universe)

            Return coll
        End Function

        ''' <summary>
        ''' Every descriptor belongs to this instance, so the grid passes Me as the component to
        ''' GetValue.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Properies for New Art-Net 4 Port-Information
    ''' </summary>
    <Serializable()> <System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
    Public Class Art4PortProperty
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Only Protocol, Status and Universe are set by the constructors; the properties format
        ''' them for display.
        ''' </summary>
        Public valArtPort As ArtPort

        ''' <summary>
        ''' A single status byte and one Integer universe, because the direction is decided on load
        ''' from the port-type bits and not kept for both sides.
        ''' </summary>
        <Serializable()> Public Structure ArtPort
            Dim Operation As Byte
            Dim Protocol As Byte
            Dim Status As Byte
            ''' <summary>
            ''' Integer, because the universe here can go past one byte once the sub-net and net
            ''' switches are added.
            ''' </summary>
            Dim Universe As Integer
        End Structure

        Dim valport As Short
        Dim valin As Boolean

        ''' <summary>
        ''' Reads only the first port of a raw reply, so data needs at least 191 bytes. Bit 64 of
        ''' byte 174 is tested before bit 128, so a port that has both bits set is treated as an
        ''' input.
        ''' </summary>
        Sub New(ByVal data() As Byte)
            ' The low five bits hold the protocol code, as in ArtPortProperty; the direction bits
            ' 64 and 128 are tested separately.
            valArtPort.Protocol = (data(174) And 31)
            If (data(174) And 64) = 64 Then
                valin = True
                valArtPort.Status = data(178)
                ' data(19), the sub-net switch, is shifted above the four low bits of the port
                ' switch; e.g. data(186)=3 and data(19)=2 give 3 + 32 = 35. No net part is added
                ' here, unlike the ArtReply constructor.
                valArtPort.Universe = data(186) + (data(19) << 4)
            ElseIf (data(174) And 128) = 128 Then
                ' Output port: it takes the output status at 182 and the output switch at 190,
                ' with the same sub-net shift as the input side.
                valin = False
                valArtPort.Status = data(182)
                valArtPort.Universe = data(190) + (data(19) << 4)
            Else

            End If
        End Sub

        ''' <summary>
        ''' Same decoding as the byte-array constructor, but from the parsed ArtReply fields, and
        ''' only for index 0 of each port array.
        ''' </summary>
        Sub New(ByVal art As ArtReply)
            ' Masking with 31 leaves the protocol code; bits 64 and 128 then decide the direction.
            valArtPort.Protocol = (art.PortTypes(0) And 31)
            If (art.PortTypes(0) And 64) = 64 Then
                valin = True
                valArtPort.Status = art.GoodInput(0)
                ' Sums the port switch, the sub-net shifted by 4 and the net masked to 7 bits and
                ' shifted by 8. Val converts the switch values to numbers first. Example: Swin 3,
                ' SubSwitch 2, NetSwitch 1 gives 3 + 32 + 256 = 291. Because of the And 127 mask,
                ' a net of 129 counts as 1. The largest possible sum, 255 + 4080 + 32512, still
                ' fits in Integer.
                valArtPort.Universe = CType(art.Swin(0), Long) + (CType(Val(art.SubSwitch), Long) << 4) + ((CType(Val(art.NetSwitch), Long) And 127) << 8)
            ElseIf (art.PortTypes(0) And 128) = 128 Then
                valin = False
                valArtPort.Status = art.GoodOutput(0)
                ' Mirror of the input case, using Swout, with the same sub-net and net shifts.
                valArtPort.Universe = CType(art.Swout(0), Long) + (CType(Val(art.SubSwitch), Long) << 4) + ((CType(Val(art.NetSwitch), Long) And 127) << 8)
            Else

            End If
        End Sub

        ''' <summary>
        ''' Same protocol text as ArtPortProperty: a direction prefix from the resources plus a name
        ''' for codes 0 to 5, and the unknown text for 6 to 31.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Protocol() As String
            Get
                Dim sret As String
                If valin Then
                    sret = My.Resources.Strings.Str_empfaengt_
                Else
                    sret = My.Resources.Strings.Str_sendet_
                End If

                Select Case valArtPort.Protocol
                    Case 0
                        Return sret & "DMX512"
                    Case 1
                        Return sret & "MIDI"
                    Case 2
                        Return sret & "Avab"
                    Case 3
                        Return sret & "Colortran CMX"
                    Case 4
                        Return sret & "ADB 62.5"
                    Case 5
                        Return sret & "Art-Net"
                    Case Else
                        Return sret & My.Resources.Strings.Str_unbekanntes_Protokoll
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Decodes the one stored status byte with the bit labels chosen by valin. On input, bits 2
        ''' and 1 are not tested, so a status of 2 gives an empty string.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Status() As String
            Get
                If valin Then
                    Dim sret As String = ""
                    If (valArtPort.Status And 128) = 128 Then sret &= My.Resources.Strings.Str_Daten_empfangen_Komma_
                    If (valArtPort.Status And 64) = 64 Then sret &= My.Resources.Strings.Str_Testpakete_Komma_
                    If (valArtPort.Status And 32) = 32 Then sret &= "SIP´s, "
                    If (valArtPort.Status And 16) = 16 Then sret &= My.Resources.Strings.Str_Textpakete_Komma_
                    If (valArtPort.Status And 8) = 8 Then sret &= "Input disabled, "
                    If (valArtPort.Status And 4) = 4 Then sret &= My.Resources.Strings.Str_Fehler_erkannt
                    ' Applied last, so an all-zero input status replaces whatever the bit tests
                    ' built.
                    If valArtPort.Status = 0 Then sret = My.Resources.Strings.Str_kein_Empfang
                    Return sret
                Else
                    Dim sret As String = ""
                    If (valArtPort.Status And 128) = 128 Then sret &= My.Resources.Strings.Str_sende_Daten_Komma_
                    If (valArtPort.Status And 64) = 64 Then sret &= My.Resources.Strings.Str_Testpakete_Komma_
                    If (valArtPort.Status And 32) = 32 Then sret &= "SIP´s, "
                    If (valArtPort.Status And 16) = 16 Then sret &= My.Resources.Strings.Str_Textpakete_Komma_
                    If (valArtPort.Status And 8) = 8 Then sret &= My.Resources.Strings.Str_merged_Art_Net_Daten_Komma_
                    If (valArtPort.Status And 2) = 2 Then sret &= "LTP, "
                    ' This If chain decides the ending. Status 0 or exactly 1 replaces the text
                    ' with the no-sending resource. Otherwise bit 0 adds "sACN" when set and
                    ' "Art-Net" when clear. For example, 129 gives the sending-data text and
                    ' "sACN", while 130 gives the sending-data text, "LTP, " and "Art-Net".
                    If valArtPort.Status = 0 Then
                        sret = My.Resources.Strings.Str_kein_Senden
                    ElseIf valArtPort.Status = 1 Then
                        sret = My.Resources.Strings.Str_kein_Senden
                    ElseIf (valArtPort.Status And 1) = 1 Then
                        sret &= "sACN"
                    ElseIf (valArtPort.Status And 1) = 0 Then
                        sret &= "Art-Net"
                    End If
                    Return sret
                End If

            End Get
        End Property

        ''' <summary>
        ''' One universe value serves both directions, since the constructor already chose between
        ''' the input and output switch.
        ''' </summary>
        <System.ComponentModel.DefaultValue(0)> Public ReadOnly Property Universe() As String
            Get
                If valin Then
                    Return valArtPort.Universe.ToString
                Else
                    Return valArtPort.Universe.ToString
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the grid's collapsed-row summary from all three properties. For example, an
        ''' Art-Net output on universe 291 shows as the sending prefix plus "Art-Net, Univ. 291
        ''' (...)", with the decoded status inside the parentheses.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Protocol & ", Univ. " & Universe & " (" & Status & ")"
        End Function

#Region "ICustomTypeDescriptor"

        ''' <summary>
        ''' As in ArtPortProperty, these pass-through members set noCustomTypeDesc True so they do
        ''' not loop back through this class's own descriptor methods.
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

        Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
            Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
        End Function

        Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        ''' <summary>
        ''' Forwards to the attribute overload, which returns the same three descriptors whatever
        ''' filter is passed.
        ''' </summary>
        Public Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        ''' <summary>
        ''' Nested descriptors match those of ArtPortProperty, but ComponentType and the GetValue
        ''' cast point to Art4PortProperty, so each class needs its own copies.
        ''' </summary>
        Class Description_Protocol
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ArtPortProtocol, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortProtocol)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(Art4PortProperty)
                End Get
            End Property

            ''' <summary>
            ''' Protocol text for the first port. The cast throws if the grid passes any object
            ''' other than an Art4PortProperty.
            ''' </summary>
            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return CType(component, Art4PortProperty).Protocol
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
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
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        Class Description_Status
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ArtPortStatus, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortStatus)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(Art4PortProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns the decoded status text, including the special no-sending text for
                ' status 0 or 1.
                Return CType(component, Art4PortProperty).Status
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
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
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        Class Description_Universe
            Inherits System.ComponentModel.PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_ArtPortUniverse, New System.Attribute() {CType(System.ComponentModel.CategoryAttribute.Data, System.Attribute), New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_ArtPortUniverse)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType() As System.Type
                Get
                    Return GetType(Art4PortProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Returns the combined port, sub-net and net universe as a decimal string.
                Return CType(component, Art4PortProperty).Universe
            End Function

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return True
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
            End Sub

            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Builds a new collection of the three read-only rows on each call and ignores the
        ''' attribute filter; the add order sets the row order.
        ''' </summary>
        Public Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            Dim coll As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

            coll.Add(New Description_Protocol)
            coll.Add(New Description_Status)
            coll.Add(New Description_Universe)

            Return coll
        End Function

        ''' <summary>
        ''' The grid uses this object as the component for every descriptor's GetValue.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

#End Region

    End Class


End Namespace
