' Holds the settings of one DMX input port (config, RDM switch, subnet, universe, timeout,
' priority and on/off status) and exposes them to a property grid. An instance is filled in one of
' two ways: with defaults for a port number and OEM code, or by parsing a received byte buffer at
' a per-port offset. Through ICustomTypeDescriptor, GetProperties decides which nested
' PropertyDescriptor classes to show. That choice depends on Config, the OEM code, Status, the
' protocol byte nwprot_send and the board version. Each descriptor reads and writes the shared
' valDMXInProp structure through the public properties and checks protocol-specific ranges on
' write.
Imports System.ComponentModel

Namespace Protocol

    ''' <summary>
    ''' Implementing ICustomTypeDescriptor lets a property grid show the descriptor list built in
    ''' GetProperties instead of the reflected public properties. The nested structure is marked
    ''' Serializable as well, so the field holding it can be serialized with the class.
    ''' </summary>
    <Serializable()> _
    <TypeConverter(GetType(VTPropertyTypeConverter))> _
    Public Class DMXInProperty
        Implements ICustomTypeDescriptor
        'Enthält alle benötigten Ip-Daten. Wird zur kommunikation benötigt.
        <Serializable()> _
        Public Structure S_DALDAREL_DMXin
            ''' <summary>
            ''' Filled from bit 0 of the port's config byte, so a buffer only ever yields 0 or 1.
            ''' The value 1 is the only one that makes RDM eligible in GetProperties.
            ''' </summary>
            Dim Config As Integer
            ''' <summary>
            ''' Taken from bit 7 of the same config byte as Config. For example, a byte of 129 gives
            ''' Config 1 and RDM_Enable 1.
            ''' </summary>
            Dim RDM_Enable As onoff
            ''' <summary>
            ''' Also used as the GMA session number by Descriptor_ETH_Session_GMA. The descriptors
            ''' limit it to 0..15, 0..9 or 0..31 depending on the protocol.
            ''' </summary>
            Dim Subnet As Byte
            ''' <summary>
            ''' Zero is treated as off throughout. The constructors set Status 0 for it, most
            ''' universe and subnet descriptors return Nothing for it, and ToString prints OFF for
            ''' anything below 1.
            ''' </summary>
            Dim Universe As Integer
            ''' <summary>
            ''' Written either from a 16-bit buffer value or through Descriptor_ETH_Timeout, which
            ''' only accepts 1..10.
            ''' </summary>
            Dim TimeOut As RM_Timeouts_In
            ''' <summary>
            ''' Defaults to 100. Edits are limited to 0..200 or 0..1, depending on which priority
            ''' descriptor is shown.
            ''' </summary>
            Dim Priority As Integer
            ''' <summary>
            ''' 1 means on and 0 means off; the Status property shows any other value as the error
            ''' text. Status is kept in step with Universe by both constructors, the Universe setter
            ''' and the Status setter.
            ''' </summary>
            Dim Status As Integer
        End Structure

        ''' <summary>
        ''' Public and shared by all properties and nested descriptors. The descriptors reach it
        ''' only through the class properties, which also update Status alongside Universe.
        ''' </summary>
        Public valDMXInProp As S_DALDAREL_DMXin
        ''' <summary>
        ''' In GetProperties this value chooses which subnet, universe and priority descriptors
        ''' appear. In ToString it chooses the label format, and in the Universe setter it decides
        ''' whether Universe 0 counts as on. Values outside 0..6 get no protocol fields, and
        ''' ToString returns an empty string for them unless the universe is off.
        ''' </summary>
        Private nwprot_send As Byte 'Merker fuer über Netzwerk zu versendende Nachricht.

        ''' <summary>
        ''' Either passed in or read from buffer bytes 14 and 15. GetProperties compares it with
        ''' fixed codes to choose the status descriptor and to decide on RDM.
        ''' </summary>
        Private oem As Integer
#Region "Konstruktor"
        ''' <summary>
        ''' Builds defaults for one port without a buffer. Only OEM 1141 with port 3 gets Config 1;
        ''' every other port or OEM starts at Config 0. Universe is port + 1, so port 0 gives
        ''' universe 1 with Status on, and only a port of -1 would start switched off.
        ''' </summary>
        Public Sub New(ByVal port As Int16, ByVal _oem As Integer) 'Konstruktor fuer generisches PR   
            ' For OEM 1141, a port outside 0..3 matches no case and keeps the structure default of
            ' 0.
            Select Case _oem
                Case 1141
                    Select Case port
                        Case 0
                            valDMXInProp.Config = 0 '2 not ready on ET1-2
                        Case 1
                            valDMXInProp.Config = 0
                        Case 2
                            valDMXInProp.Config = 0
                        Case 3
                            valDMXInProp.Config = 1
                    End Select
                Case Else
                    valDMXInProp.Config = 0 '2 not ready on ET1-2
            End Select
            valDMXInProp.RDM_Enable = onoff.off
            valDMXInProp.Subnet = 0
            valDMXInProp.Universe = port + 1
            If valDMXInProp.Universe = 0 Then
                valDMXInProp.Status = 0
            Else
                valDMXInProp.Status = 1
            End If
            valDMXInProp.TimeOut = RM_Timeouts_In.a_2
            valDMXInProp.Priority = 100

            ' Value 4 selects the sACN branch of GetProperties. A newly defaulted port therefore
            ' offers the 1..65279 universe and the 0..200 priority, and ToString prints the plain
            ' "Universe: n" form.
            nwprot_send = 4

            oem = _oem
            ' With an empty version string, Val(Board_Version) is 0. That keeps every
            ' version-gated RDM check false, so this constructor never makes RDM visible.
            valBoard_Version = ""
        End Sub

        ''' <summary>
        ''' Parses one port's record from a device reply. Each port occupies a 10-byte slot starting
        ''' at offset 38: config byte at 38 + 10*port, subnet at +1, 16-bit universe at +2, timeout
        ''' at +6 and priority at +8. For port 2 those are bytes 58, 59, 60, 64 and 66. Protocol,
        ''' OEM and board version come from fixed positions shared by all ports, so the buffer must
        ''' hold at least 331 bytes.
        ''' </summary>
        Public Sub New(ByVal port As Int16, ByVal data() As Byte) 'Konstruktor
            valDMXInProp.Config = data(38 + (port * 10)) And 1
            ' Masks bit 7 and shifts it down, so the enum receives 0 or 1.
            valDMXInProp.RDM_Enable = (data(38 + (port * 10)) And 128) >> 7

            valDMXInProp.Subnet = data(39 + (port * 10))
            valDMXInProp.Universe = Mainform.MakeInt16(data, CShort(40 + (port * 10)))
            ' Status is not read from the buffer; it is derived here from whether the reported
            ' universe is 0.
            If valDMXInProp.Universe = 0 Then
                valDMXInProp.Status = 0 ' off
            Else
                valDMXInProp.Status = 1 ' on
            End If
            ' The 16-bit value is cast straight to the enum. The 1..10 limit applies only to edits
            ' made through Descriptor_ETH_Timeout.
            valDMXInProp.TimeOut = CType(Mainform.MakeInt16(data, CShort(44 + (port * 10))), RM_Timeouts_In)
            valDMXInProp.Priority = Mainform.MakeInt16(data, CShort(46 + (port * 10)))
            ' Byte 30 is the protocol selector, shared by every port of the device.
            nwprot_send = data(30)
            ' The OEM code is big-endian in bytes 14 and 15. For example, bytes 4 and 117 give
            ' 4*256 + 117 = 1141.
            oem = (data(14) * 256) + data(15)
            ' Three bytes become a three-character string. GetProperties later reads its leading
            ' number with Val, so "021" counts as 21.
            valBoard_Version = Chr(data(328)) + Chr(data(329)) + Chr(data(330))
        End Sub
#End Region
        ''' <summary>
        ''' German label for the numeric config; 0 and 1 have their own texts and anything else
        ''' falls to the "Andere" text. Shown by Descriptor_ETH_Config when the program language is
        ''' German.
        ''' </summary>
        <DefaultValue(0)>
        Public ReadOnly Property Config() As String
            Get
                Select Case valDMXInProp.Config
                    Case 0
                        Return "Nicht verfuegbar"
                    Case 1
                        Return "Physikalischer In-Port"
                    Case Else
                        Return "Andere"
                End Select
            End Get

        End Property
        ''' <summary>
        ''' English counterpart of Config with the same mapping, read by Descriptor_ETH_Config_en.
        ''' </summary>
        <DefaultValue(0)>
        Public ReadOnly Property Config_en() As String
            Get
                Select Case valDMXInProp.Config

                    Case 0
                        Return "Not available"
                    Case 1
                        Return "Physical In-Port"
                    Case Else
                        Return "Other"
                End Select
            End Get

        End Property

        ''' <summary>
        ''' Raw numeric config, for callers that need the number rather than a label.
        ''' </summary>
        <DefaultValue(0)>
        Public ReadOnly Property ValConfig() As Integer
            Get
                Return valDMXInProp.Config
            End Get
        End Property

        ''' <summary>
        ''' Read and written by Descriptor_RDM_Enable. GetProperties adds that descriptor only for
        ''' Config 1 on qualifying OEM and board-version combinations.
        ''' </summary>
        Public Property RDM_enable() As onoff
            Get
                Return valDMXInProp.RDM_Enable
            End Get
            Set(ByVal Value As onoff)
                valDMXInProp.RDM_Enable = Value
            End Set
        End Property

        ''' <summary>
        ''' No range check here. The 0..200 or 0..1 limit is enforced by whichever priority
        ''' descriptor calls this setter.
        ''' </summary>
        <DefaultValue(0)>
        Public Property Priority() As Integer
            Get
                Return valDMXInProp.Priority
            End Get
            Set(ByVal Value As Integer)
                valDMXInProp.Priority = Value
            End Set
        End Property

        ''' <summary>
        ''' Descriptors apply their own narrower limits before calling this setter. As a Byte, the
        ''' field itself can only hold 0..255.
        ''' </summary>
        <DefaultValue(0)>
        Public Property Subnet() As Byte

            Get
                Return valDMXInProp.Subnet
            End Get
            Set(ByVal Value As Byte)
                If Value < 0 Or Value > 255 Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, Value, My.Resources.Strings.Str_Erlaubte_Werte & "0..255")
                Else
                    valDMXInProp.Subnet = Value
                End If
            End Set

        End Property

        ''' <summary>
        ''' Setting the universe also recomputes Status. When nwprot_send is 0, any value from 0 up
        ''' counts as on; for other protocols only values above 0 do. For example, Universe 0 gives
        ''' Status 1 with nwprot_send 0 but Status 0 with nwprot_send 4, and a negative value is off
        ''' in both cases.
        ''' </summary>
        <DefaultValue(0)>
        Public Property Universe() As Integer
            Get
                Return valDMXInProp.Universe
            End Get
            Set(ByVal Value As Integer)
                valDMXInProp.Universe = Value

                If valDMXInProp.Universe >= 0 And nwprot_send = 0 Then
                    valDMXInProp.Status = 1
                ElseIf valDMXInProp.Universe > 0 And nwprot_send <> 0 Then
                    valDMXInProp.Status = 1
                Else
                    valDMXInProp.Status = 0
                End If

            End Set

        End Property

        ''' <summary>
        ''' Plain pass-through; Descriptor_ETH_Timeout performs the 1..10 check before calling it.
        ''' </summary>
        <DefaultValue(0)>
        Public Property Timeout() As RM_Timeouts_In
            Get
                Return valDMXInProp.TimeOut
            End Get
            Set(ByVal Value As RM_Timeouts_In)
                valDMXInProp.TimeOut = Value
            End Set
        End Property

        ''' <summary>
        ''' Converts Status to and from the localized on/off resource texts and moves Universe along
        ''' with it.
        ''' </summary>
        <Description(""), Category(""), TypeConverter(GetType(OnOffStringConverter)), Browsable(True)>
        Public Property Status() As String
            Get
                ' Any stored value other than 0 or 1 is shown as the error text.
                Select Case valDMXInProp.Status
                    Case 1 ' on
                        Return My.Resources.Strings.Value_ON
                    Case 0 ' off
                        Return My.Resources.Strings.Value_OFF
                    Case Else
                        Return My.Resources.Strings.Value_Error

                End Select
            End Get
            Set(ByVal Value As String)

                ' Matches the exact resource texts. Switching on forces universe 1 and switching
                ' off forces universe 0, so the universe fields come back with a valid value after
                ' the grid refresh. Any other text sets Status off but leaves Universe unchanged,
                ' so the two can disagree until Universe is next set.
                Select Case Value

                    Case My.Resources.Strings.Value_ON
                        valDMXInProp.Status = 1
                        valDMXInProp.Universe = 1
                    Case My.Resources.Strings.Value_OFF
                        valDMXInProp.Status = 0
                        valDMXInProp.Universe = 0

                    Case Else
                        valDMXInProp.Status = 0
                End Select

            End Set

        End Property
        ''' <summary>
        ''' Set only by the constructors: filled from the buffer, or empty for the port-only
        ''' constructor.
        ''' </summary>
        Private valBoard_Version As String
        Public ReadOnly Property Board_Version() As String
            Get
                Return valBoard_Version
            End Get
        End Property
        ''' <summary>
        ''' Builds the one-line summary shown for this port. For nwprot_send 0 the universe is shown
        ''' zero-based (stored value minus 1); other protocols show it as stored. Examples:
        ''' nwprot_send 0, Subnet 2, Universe 3 gives "Universe: 2 - 2"; nwprot_send 3 with Universe
        ''' 7 gives "XDMX: 7"; nwprot_send 4 with Universe 7 gives "Universe: 7"; nwprot_send 9 with
        ''' Universe 5 gives an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String

            Dim _Universe As String

            If nwprot_send = 0 Then
                _Universe = (valDMXInProp.Universe - 1).ToString
            Else
                _Universe = valDMXInProp.Universe.ToString
            End If
            ' Runs after the protocol-specific text is chosen, so a stored universe below 1 prints
            ' OFF for every protocol.
            If (valDMXInProp.Universe - 1) < 0 Then
                _Universe = "OFF"
            End If

            If _Universe = "OFF" Then
                ToString = _Universe
            ElseIf nwprot_send = 0 Or nwprot_send = 1 Or nwprot_send = 2 Or nwprot_send = 5 Or nwprot_send = 6 Then '  AVAB+DMX/AVAB over DMX or shownet
                ToString = "Universe: " + valDMXInProp.Subnet.ToString + " - " + _Universe
            ElseIf nwprot_send = 3 Then
                ToString = "XDMX: " + _Universe

            ElseIf nwprot_send = 4 Then
                ToString = "Universe: " + _Universe

            Else
                ToString = ""

            End If

        End Function


#Region "Anzeige"
        ''' <summary>
        ''' These ICustomTypeDescriptor members, apart from GetProperties and GetPropertyOwner,
        ''' defer to TypeDescriptor with noCustomTypeDesc set to True. That returns the default
        ''' reflected information and avoids calling back into this class.
        ''' </summary>
        Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements ICustomTypeDescriptor.GetAttributes

            Return TypeDescriptor.GetAttributes(Me, True)

        End Function

        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName

            Return TypeDescriptor.GetClassName(Me, True)

        End Function

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName

            Return TypeDescriptor.GetComponentName(Me, True)

        End Function

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter

            ' Because of the True flag, the converter is resolved from the class's TypeConverter
            ' attribute rather than through this interface.
            Return TypeDescriptor.GetConverter(Me, True)

        End Function

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent

            Return TypeDescriptor.GetDefaultEvent(Me, True)

        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty

            Return TypeDescriptor.GetDefaultProperty(Me, True)

        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor

            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)

        End Function

        Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents

            Return TypeDescriptor.GetEvents(Me, True)

        End Function

        Public Function GetEvents(ByVal attributes As Attribute()) As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents

            Return TypeDescriptor.GetEvents(Me, attributes, True)

        End Function

        ''' <summary>
        ''' Delegates with Nothing; the overload below does not filter by the attributes it
        ''' receives.
        ''' </summary>
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties

            Return GetProperties(Nothing)

        End Function

        ''' <summary>
        ''' Rebuilds the visible field list from the current state on every call. Every descriptor
        ''' carries RefreshProperties.All, so the grid queries again after any edit. Changing Status
        ''' therefore immediately adds or removes the subnet, universe and priority fields.
        ''' </summary>
        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim props As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
            ' The config label follows the program language setting. Both descriptors use the same
            ' resource name but return German or English text.
            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                props.Add(New Descriptor_ETH_Config())
            Else
                props.Add(New Descriptor_ETH_Config_en())
            End If
            ' Status and protocol fields appear for a port whose Config is not 0, and for OEM 1138
            ' they appear even when Config is 0.
            If valDMXInProp.Config <> 0 Or oem = 1138 Then
                If oem = 1139 Then 'RC
                    props.Add(New Descriptor_ETH_Status_RC())
                Else
                    props.Add(New Descriptor_ETH_Status())
                End If
                ' With Status off, only the config, status and timeout fields remain, plus RDM
                ' when eligible.
                If valDMXInProp.Status <> 0 Then
                    ' Each protocol gets its own descriptor classes so the allowed ranges can
                    ' differ. Case 0 shows a zero-based universe 0..15 and subnet 0..15; case 1
                    ' allows universe 1..12 and case 2 allows 1..32. Case 3 allows 1..36 with no
                    ' subnet, case 4 allows 1..65279, and cases 5 and 6 use session 0..31,
                    ' universe 1..256 and priority 0..1. Values above 6 add nothing.
                    Select Case nwprot_send
                        Case 0 'AvabOverDMX 
                            props.Add(New Descriptor_ETH_Subnet())
                            props.Add(New Descriptor_ETH_Universe())
                        Case 1 ' AVAB Over IPX 
                            props.Add(New Descriptor_ETH_Subnet_AVAB())
                            props.Add(New Descriptor_ETH_Universe_AVABIPX())
                            props.Add(New Descriptor_ETH_Priority())
                        Case 2 ' AVAB Over UDP 
                            props.Add(New Descriptor_ETH_Subnet_AVAB())
                            props.Add(New Descriptor_ETH_Universe_AVABUDP())
                            props.Add(New Descriptor_ETH_Priority())


                        Case 3 ' Shownet
                            props.Add(New Descriptor_ETH_Universe_Shownet())
                            props.Add(New Descriptor_ETH_Priority())


                        Case 4 ' sACN
                            props.Add(New Descriptor_ETH_Universe_sACN())
                            props.Add(New Descriptor_ETH_Priority())

                        Case 5 ' GMA
                            props.Add(New Descriptor_ETH_Session_GMA())
                            props.Add(New Descriptor_ETH_Universe_GMA())
                            props.Add(New Descriptor_ETH_Priority_GMA())

                        Case 6 ' GMA
                            props.Add(New Descriptor_ETH_Session_GMA())
                            props.Add(New Descriptor_ETH_Universe_GMA())
                            props.Add(New Descriptor_ETH_Priority_GMA())

                    End Select
                End If
            End If

            ' Timeout is shown in every state, even for unconfigured or switched-off ports.
            props.Add(New Descriptor_ETH_Timeout())
            ' RDM is offered only for Config 1 and only when the OEM code and board version meet
            ' fixed thresholds. OEM 3904 needs no version check. For the other codes, Val reads
            ' the leading number of the version string, so "013" passes the threshold of 13.
            If valDMXInProp.Config = 1 Then
                If oem = 3904 Or (oem = 2129 And Val(Board_Version) >= 13) Or (oem = 2130 And Val(Board_Version) >= 13) Or (oem = 1141 And Val(Board_Version) >= 21) _
                    Or (oem = 1138 And Val(Board_Version) >= 2) Then
                    props.Add(New Descriptor_RDM_Enable())
                End If

            End If

            Return props

        End Function

        ''' <summary>
        ''' Every descriptor works on this same instance, so the grid passes it back as the
        ''' component in GetValue and SetValue.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

#Region "Eigene Klasse"
        ''' <summary>
        ''' Read-only descriptor that shows the German config label. SetValue and ResetValue do
        ''' nothing, and ShouldSerializeValue returning False keeps the grid from showing the value
        ''' as changed.
        ''' </summary>
        Public Class Descriptor_ETH_Config
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Config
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
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Set the Value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class
        ''' <summary>
        ''' Same as Descriptor_ETH_Config but reads Config_en; used when the language setting is not
        ''' German.
        ''' </summary>
        Public Class Descriptor_ETH_Config_en
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Config, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Config)})

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Config_en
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
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Set the Value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Editable RDM switch. The value from the grid is cast to onoff and written through
        ''' RDM_enable without further checks.
        ''' </summary>
        Public Class Descriptor_RDM_Enable
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_RDM_Enable, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_RDM_Enable)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).RDM_enable
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(onoff)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                CType(component, DMXInProperty).RDM_enable = CType(value, onoff) ' Set the Value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Subnet field for nwprot_send 0. GetValue returns Nothing while Universe is 0 or below,
        ''' so the grid shows an empty cell for a port that is off.
        ''' </summary>
        Public Class Descriptor_ETH_Subnet
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXSubnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Subnet
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                ' The value arrives as Object, so this comparison is late-bound. Input outside
                ' 0..15 throws before anything is stored, and the previous subnet is kept.
                If (value < 0) Or (value > 15) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
                Else
                    CType(component, DMXInProperty).Subnet = CInt(value) ' Set the Value

                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class


        ''' <summary>
        ''' Subnet field for nwprot_send 1 and 2. It is identical to Descriptor_ETH_Subnet except
        ''' that SetValue only accepts 0..9.
        ''' </summary>
        Public Class Descriptor_ETH_Subnet_AVAB
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXSubnet, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Subnet)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Subnet
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 0) Or (value > 9) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
                Else
                    CType(component, DMXInProperty).Subnet = CInt(value) ' Set the Value

                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class


        ''' <summary>
        ''' Session field for nwprot_send 5 and 6, stored in the Subnet slot. Unlike the other
        ''' subnet descriptors, GetValue returns the value even when the universe is 0.
        ''' </summary>
        Public Class Descriptor_ETH_Session_GMA
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXSession, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Session)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Subnet
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                ' Accepts 0..31. For example, 32 throws and the stored Subnet stays as it was.
                If (value < 0) Or (value > 31) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXSubnet, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..31")
                Else
                    CType(component, DMXInProperty).Subnet = CInt(value) ' Set the Value

                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 0, shown zero-based. GetValue subtracts 1 and SetValue
        ''' adds 1, so entering 0 stores 1 and entering 15 stores 16. Since the lowest stored value
        ''' is 1, a write through this descriptor always leaves Status on.
        ''' </summary>
        Public Class Descriptor_ETH_Universe
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Universe)})

            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Universe - 1
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 0) Or (value > 15) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value + 1) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 2, stored and shown unchanged and limited to 1..32.
        ''' </summary>
        Public Class Descriptor_ETH_Universe_AVABUDP
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Universe
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 1) Or (value > 32) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "1..32")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 1, limited to 1..12; otherwise the same as the UDP
        ''' variant.
        ''' </summary>
        Public Class Descriptor_ETH_Universe_AVABIPX
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Universe)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Universe
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 1) Or (value > 12) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte + "1..12")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 3. Its display name and description are the literal
        ''' "XDMX" rather than resource strings, matching the "XDMX:" label in ToString. Accepts
        ''' 1..36.
        ''' </summary>
        Public Class Descriptor_ETH_Universe_Shownet
            Inherits PropertyDescriptor

            Public Sub New()

                MyBase.New("XDMX", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute("XDMX")})

            End Sub


            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Universe
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 1) Or (value > 36) Then
                    Throw New ArgumentOutOfRangeException("XDMX", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..36")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 4, the protocol set by the port-only constructor. Accepts
        ''' 1..65279.
        ''' </summary>
        Public Class Descriptor_ETH_Universe_sACN
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Universe)})

            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                If (CType(component, DMXInProperty)).Universe > 0 Then
                    Return (CType(component, DMXInProperty)).Universe
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 1) Or (value > 65279) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..65279")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value) ' Set the Value

                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Universe field for nwprot_send 5 and 6, accepting 1..256. GetValue returns the stored
        ''' value even when it is 0.
        ''' </summary>
        Public Class Descriptor_ETH_Universe_GMA
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXUniverse, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Universe)})

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Universe
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 1) Or (value > 256) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXUniverse, value, My.Resources.Strings.Str_Erlaubte_Werte & " 1..256")
                Else
                    CType(component, DMXInProperty).Universe = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Priority field for nwprot_send 1 to 4, limited to 0..200. The default of 100 from the
        ''' port-only constructor lies inside this range.
        ''' </summary>
        Public Class Descriptor_ETH_Priority
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Priority)})

            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Priority
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 0) Or (value > 200) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..200")
                Else
                    CType(component, DMXInProperty).Priority = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Priority field for nwprot_send 5 and 6, limited to 0 or 1. A stored value outside that
        ''' range, for example one read from a buffer, is shown unchanged until it is edited.
        ''' </summary>
        Public Class Descriptor_ETH_Priority_GMA
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_TXPriority, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Priority)})
            End Sub


            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Priority
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(Integer)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                If (value < 0) Or (value > 1) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_TXPriority, value, My.Resources.Strings.Str_Erlaubte_Werte & " 0..1")
                Else
                    CType(component, DMXInProperty).Priority = CInt(value) ' Set the Value
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Timeout field, which GetProperties adds in every state.
        ''' </summary>
        Public Class Descriptor_ETH_Timeout
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Timeout, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Timeout)})
            End Sub
            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' The type test returns Nothing for a component of another type instead of letting
                ' CType throw a cast error.
                If TypeOf component Is DMXInProperty Then
                    Return (CType(component, DMXInProperty)).Timeout
                Else
                    Return Nothing
                End If
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(RM_Timeouts_In)
                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
                ' Checks that the underlying number is within 1..10, then stores it through CByte
                ' as the enum.
                If (value < 1) Or (value > 10) Then
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Timeout, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..10")
                Else
                    CType(component, DMXInProperty).Timeout = CType(CByte(value), RM_Timeouts_In)
                End If
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class

        ''' <summary>
        ''' On/off status field for every OEM other than 1139. Writes go through the Status
        ''' property, so switching on sets Universe 1 and switching off sets Universe 0.
        ''' RefreshProperties.All then makes the grid rebuild the field list.
        ''' </summary>
        Public Class Descriptor_ETH_Status
            Inherits PropertyDescriptor


            Public Sub New()
                MyBase.New("TX " + My.Resources.Strings.Name_Modus, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute("TX " + My.Resources.Strings.Description_Status),
                                             New RefreshPropertiesAttribute(RefreshProperties.All), New TypeConverterAttribute(GetType(OnOffStringConverter))})

            End Sub


            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                Return (CType(component, DMXInProperty)).Status

            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(String)

                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                CType(component, DMXInProperty).Status = CStr(value) ' Set the Value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class


        ''' <summary>
        ''' Status field for OEM 1139. It uses a different name and description resource but behaves
        ''' the same as Descriptor_ETH_Status.
        ''' </summary>
        Public Class Descriptor_ETH_Status_RC
            Inherits PropertyDescriptor

            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Status, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(My.Resources.Strings.Description_Status_RC),
                                                                      New RefreshPropertiesAttribute(RefreshProperties.All), New TypeConverterAttribute(GetType(OnOffStringConverter))})

            End Sub


            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function
            Public Overloads Overrides ReadOnly Property ComponentType() As Type
                Get
                    Return GetType(DMXInProperty)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object

                Return (CType(component, DMXInProperty)).Status
            End Function
            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    Return False
                End Get
            End Property
            Public Overrides ReadOnly Property PropertyType() As System.Type
                Get
                    Return GetType(String)

                End Get
            End Property
            Public Overrides Sub ResetValue(ByVal component As Object)
                ' Reset Value
            End Sub
            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

                CType(component, DMXInProperty).Status = CStr(value) ' Set the Value
            End Sub
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function

        End Class
#End Region
#End Region

    End Class

End Namespace
