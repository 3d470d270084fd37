' Holds the behaviour setting of four DMX outputs and shows them in a property grid as the text
' values "off", "hold" and "zero". One constructor starts with every output off, and the other
' reads the settings from a received byte buffer at fixed offsets. Four string properties
' translate between the stored Int32 codes and that text. Through ICustomTypeDescriptor,
' GetProperties gives the grid four nested PropertyDescriptor classes in place of the reflected
' properties. Each descriptor sends its GetValue and SetValue through the matching string
' property, so every grid edit passes through the same mapping.
Imports GaltaLio.Protocol.VTPropertyTypeConverter
Imports System.ComponentModel

Imports GaltaLio.Protocol
Namespace Protocol
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class DMX_OutputBehaviour
    Implements ICustomTypeDescriptor
    ''' <summary>
    ''' Taken from the constructor argument, or read with MakeInt16 at offset 14 of the buffer.
    ''' </summary>
    Dim oemId As OEM
    ''' <summary>
    ''' Set to 4 by the OEM constructor, or copied unchanged from byte 29 of the buffer.
    ''' </summary>
    Dim nwprot As Byte
    ''' <summary>
    ''' The buffer given to the byte constructor, held as the same array reference; it stays Nothing
    ''' when the OEM constructor is used.
    ''' </summary>
    Dim my_daten As Byte()

    ''' <summary>
    ''' Holds the four behaviour codes that the string properties read and write.
    ''' </summary>
    Public valDMX_OutputBehaviour As S_DMX_OutputBehaviour

    ''' <summary>
    ''' The val fields are what the getters read. The str fields only receive the last raw text
    ''' handed to each setter.
    ''' </summary>
    <Serializable()> Structure S_DMX_OutputBehaviour

        Dim valDMXOut1_Behaviour As Int32
        Dim valDMXOut2_Behaviour As Int32
        Dim valDMXOut3_Behaviour As Int32
        Dim valDMXOut4_Behaviour As Int32

        Dim strDMXOut1_Behaviour As String
        Dim strDMXOut2_Behaviour As String
        Dim strDMXOut3_Behaviour As String
        Dim strDMXOut4_Behaviour As String

    End Structure

    ''' <summary>
    ''' Builds a default instance in which all four outputs are off, both in DMXOut_Config and in
    ''' the code fields.
    ''' </summary>
    Public Sub New(ByVal _oem As Integer)
        Dim i As Int16 = 0
        ' With i running from 0 to 3, the loop fills all four slots of DMXOut_Config, whose upper
        ' bound is 3. The array field initializer runs before this body, so the array already
        ' exists here.
        Do While i <= 3
            DMXOut_Config(i) = behavior.off
            i = i + 1
        Loop

        oemId = _oem
        ' These codes are set apart from DMXOut_Config. The property getters look only at these
        ' fields.
        valDMX_OutputBehaviour.valDMXOut1_Behaviour = behavior.off
        valDMX_OutputBehaviour.valDMXOut2_Behaviour = behavior.off
        valDMX_OutputBehaviour.valDMXOut3_Behaviour = behavior.off
        valDMX_OutputBehaviour.valDMXOut4_Behaviour = behavior.off

        nwprot = 4
    End Sub

    ''' <summary>
    ''' Builds an instance from a received buffer. Each output's values sit in a 10-byte stride.
    ''' </summary>
    Public Sub New(ByVal data() As Byte)
        Dim i As Int16 = 0
        my_daten = data

        ' The config byte for output i is at 118 + i * 10; for example, output 3 (i = 2) reads
        ' byte 138. The buffer needs at least 149 bytes for this loop alone, or it throws
        ' IndexOutOfRangeException.
        Do While i <= 3
            ' direct DMXOut1_Behaviour indiz
            DMXOut_Config(i) = CType(my_daten(118 + i * 10), behavior)
            i = i + 1
        Loop

        oemId = Mainform.MakeInt16(data, 14)
        ' Each code is read with MakeInt16 six bytes after that output's config byte, so the
        ' offsets are 124, 134, 144 and 154. These codes, not the config bytes, decide what the
        ' grid shows.
        valDMX_OutputBehaviour.valDMXOut1_Behaviour = Mainform.MakeInt16(my_daten, 124)
        valDMX_OutputBehaviour.valDMXOut2_Behaviour = Mainform.MakeInt16(my_daten, 134)
        valDMX_OutputBehaviour.valDMXOut3_Behaviour = Mainform.MakeInt16(my_daten, 144)
        valDMX_OutputBehaviour.valDMXOut4_Behaviour = Mainform.MakeInt16(my_daten, 154)

        nwprot = data(29)
    End Sub

    <Browsable(True), _
     Category("1. Allgemeine Einstellungen"), _
     Description(""), _
     TypeConverter(GetType(BehaviourStringConverter))> _
    Property DMXOut1_Behaviour() As String
        Get
            ' Any code other than the three behavior members reads as "off", so the grid never
            ' shows a raw number.
            Select Case valDMX_OutputBehaviour.valDMXOut1_Behaviour
                Case behavior.off
                    Return "off"
                Case behavior.hold
                    Return "hold"
                Case behavior.zero
                    Return "zero"
                Case Else
                    Return "off"
            End Select
        End Get
        Set(ByVal value As String)
            ' The raw text is kept as given, even when it is not one of the three known values.
            valDMX_OutputBehaviour.strDMXOut1_Behaviour = value
            ' The setter writes the literal codes 0, 1 and 2, while the getter compares against
            ' the behavior members. A value survives a set-then-get round trip only while off,
            ' hold and zero keep those numbers.
            Select Case value
                Case "off"
                    valDMX_OutputBehaviour.valDMXOut1_Behaviour = 0
                Case "hold"
                    valDMX_OutputBehaviour.valDMXOut1_Behaviour = 1
                Case "zero"
                    valDMX_OutputBehaviour.valDMXOut1_Behaviour = 2
                Case Else
                    ' Any other text, including an empty value, stores behavior.off.
                    valDMX_OutputBehaviour.valDMXOut1_Behaviour = behavior.off
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as output 1, applied to the second code field.
    ''' </summary>
    <Browsable(True), _
     Category("1. Allgemeine Einstellungen"), _
     Description(""), _
     TypeConverter(GetType(BehaviourStringConverter))> _
    Property DMXOut2_Behaviour() As String
        Get
            Select Case valDMX_OutputBehaviour.valDMXOut2_Behaviour
                Case behavior.off
                    Return "off"
                Case behavior.hold
                    Return "hold"
                Case behavior.zero
                    Return "zero"
                Case Else
                    Return "off"
            End Select
        End Get
        Set(ByVal value As String)
            valDMX_OutputBehaviour.strDMXOut2_Behaviour = value
            Select Case value
                Case "off"
                    valDMX_OutputBehaviour.valDMXOut2_Behaviour = 0
                Case "hold"
                    valDMX_OutputBehaviour.valDMXOut2_Behaviour = 1
                Case "zero"
                    valDMX_OutputBehaviour.valDMXOut2_Behaviour = 2
                Case Else
                    valDMX_OutputBehaviour.valDMXOut2_Behaviour = behavior.off
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as output 1, applied to the third code field.
    ''' </summary>
    <Browsable(True), _
     Category("1. Allgemeine Einstellungen"), _
     Description(""), _
     TypeConverter(GetType(BehaviourStringConverter))> _
    Property DMXOut3_Behaviour() As String
        Get
            Select Case valDMX_OutputBehaviour.valDMXOut3_Behaviour
                Case behavior.off
                    Return "off"
                Case behavior.hold
                    Return "hold"
                Case behavior.zero
                    Return "zero"
                Case Else
                    Return "off"
            End Select
        End Get
        Set(ByVal value As String)
            valDMX_OutputBehaviour.strDMXOut3_Behaviour = value
            Select Case value
                Case "off"
                    valDMX_OutputBehaviour.valDMXOut3_Behaviour = 0
                Case "hold"
                    valDMX_OutputBehaviour.valDMXOut3_Behaviour = 1
                Case "zero"
                    valDMX_OutputBehaviour.valDMXOut3_Behaviour = 2
                Case Else
                    valDMX_OutputBehaviour.valDMXOut3_Behaviour = behavior.off
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as output 1, applied to the fourth code field.
    ''' </summary>
    <Browsable(True), _
     Category("1. Allgemeine Einstellungen"), _
     Description(""), _
     TypeConverter(GetType(BehaviourStringConverter))> _
    Property DMXOut4_Behaviour() As String
        Get
            Select Case valDMX_OutputBehaviour.valDMXOut4_Behaviour
                Case behavior.off
                    Return "off"
                Case behavior.hold
                    Return "hold"
                Case behavior.zero
                    Return "zero"
                Case Else
                    Return "off"
            End Select
        End Get
        Set(ByVal value As String)
            valDMX_OutputBehaviour.strDMXOut4_Behaviour = value
            Select Case value
                Case "off"
                    valDMX_OutputBehaviour.valDMXOut4_Behaviour = 0
                Case "hold"
                    valDMX_OutputBehaviour.valDMXOut4_Behaviour = 1
                Case "zero"
                    valDMX_OutputBehaviour.valDMXOut4_Behaviour = 2
                Case Else
                    valDMX_OutputBehaviour.valDMXOut4_Behaviour = behavior.off
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Joins the four texts with ", " through the getters, so unknown codes appear as off; for
    ''' example, codes 0, 1, 0, 2 give "off, hold, off, zero".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s1 As String = DMXOut1_Behaviour & ", "
        Dim s2 As String = DMXOut2_Behaviour & ", "
        Dim s3 As String = DMXOut3_Behaviour & ", "
        Dim s4 As String = DMXOut4_Behaviour
        Return s1 + s2 + s3 + s4
    End Function


#Region "Behaviours"
    ''' <summary>
    ''' Per-output behaviour from the config bytes, indices 0 to 3. Only the constructors write it,
    ''' and the properties in this class never read it.
    ''' </summary>
    Public DMXOut_Config(3) As behavior
#End Region

#Region "Eigenschaften und Klassen"
    ''' <summary>
    ''' Passing True tells TypeDescriptor to ignore this class's own ICustomTypeDescriptor
    ''' implementation, which keeps these delegating members from calling back into themselves. The
    ''' same applies to every member in this region that passes True.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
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

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function


    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Delegates with no filter, so both overloads return the same four descriptors.
    ''' </summary>
    Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' The attribute filter is ignored, and new descriptor instances are built on every call. The
    ''' grid therefore sees only these four entries, under the descriptor names, and not the
    ''' reflected DMXOutN_Behaviour properties with their Category attributes.
    ''' </summary>
    Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim col As New PropertyDescriptorCollection(Nothing)

        col.Add(New Descriptor_DMXOut1_Behaviour)
        col.Add(New Descriptor_DMXOut2_Behaviour)
        col.Add(New Descriptor_DMXOut3_Behaviour)
        col.Add(New Descriptor_DMXOut4_Behaviour)

        Return col
    End Function
#End Region

    ''' <summary>
    ''' Returning this instance makes the grid pass it as the component to each descriptor, which
    ''' the DirectCast calls in GetValue and SetValue depend on.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Grid entry for output 1, reading and writing through the DMXOut1_Behaviour property.
    ''' </summary>
    Class Descriptor_DMXOut1_Behaviour
        Inherits PropertyDescriptor


        Public Sub New()
            ' "DMX Output1" is the name shown in the grid. RefreshProperties.All makes the grid
            ' query all properties again after each edit, and the TypeConverterAttribute attaches
            ' BehaviourStringConverter to this entry.
            MyBase.New("DMX Output1", New Attribute() {CategoryAttribute.Data, _
                                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                New DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), _
                                                New TypeConverterAttribute(GetType(BehaviourStringConverter))})
        End Sub

        ''' <summary>
        ''' Together with the empty ResetValue, this means the entry offers no reset to a default.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMX_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' DirectCast throws InvalidCastException if the component is not a
            ' DMX_OutputBehaviour.
            Return DirectCast(component, DMX_OutputBehaviour).DMXOut1_Behaviour
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType([String])
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The value is converted with CStr and goes through the property setter, so anything
            ' other than "off", "hold" or "zero" ends up as off.
            DirectCast(component, DMX_OutputBehaviour).DMXOut1_Behaviour = CStr(value)
        End Sub

        ''' <summary>
        ''' Reports that the value needs no serializing, whatever the output's setting.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid entry for output 2, built like the output 1 descriptor but bound to DMXOut2_Behaviour.
    ''' </summary>
    Class Descriptor_DMXOut2_Behaviour
        Inherits PropertyDescriptor


        Public Sub New()
            MyBase.New("DMX Output2", New Attribute() {CategoryAttribute.Data, _
                                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                New DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), _
                                                New TypeConverterAttribute(GetType(BehaviourStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMX_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DMX_OutputBehaviour).DMXOut2_Behaviour
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType([String])
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, DMX_OutputBehaviour).DMXOut2_Behaviour = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid entry for output 3, built like the output 1 descriptor but bound to DMXOut3_Behaviour.
    ''' </summary>
    Class Descriptor_DMXOut3_Behaviour
        Inherits PropertyDescriptor


        Public Sub New()
            MyBase.New("DMX Output3", New Attribute() {CategoryAttribute.Data, _
                                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                New DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), _
                                                New TypeConverterAttribute(GetType(BehaviourStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMX_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DMX_OutputBehaviour).DMXOut3_Behaviour
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType([String])
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, DMX_OutputBehaviour).DMXOut3_Behaviour = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid entry for output 4, built like the output 1 descriptor but bound to DMXOut4_Behaviour.
    ''' </summary>
    Class Descriptor_DMXOut4_Behaviour
        Inherits PropertyDescriptor


        Public Sub New()
            MyBase.New("DMX Output4", New Attribute() {CategoryAttribute.Data, _
                                                New RefreshPropertiesAttribute(RefreshProperties.All), _
                                                New DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), _
                                                New TypeConverterAttribute(GetType(BehaviourStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DMX_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DMX_OutputBehaviour).DMXOut4_Behaviour
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType([String])
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' This setter is the only path by which a grid edit to output 4 reaches the stored
            ' code.
            DirectCast(component, DMX_OutputBehaviour).DMXOut4_Behaviour = CStr(value)
        End Sub

        ''' <summary>
        ''' As with the other three descriptors, the grid treats this value as not needing
        ''' serialization.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
End Class
End Namespace
