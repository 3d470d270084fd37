' Presents four DMX output ports as editable entries in a property grid, each showing a dim
' behaviour of "off", "hold" or "backup". The object is filled either with fixed defaults or by
' reading a received byte buffer at fixed offsets. The per-port config bytes in DMXOut_ConfigDim
' decide which ports GetProperties exposes and whether a getter returns "(n/a)". The nested PortN
' descriptors are what the grid actually sees, and they read and write through the
' DMXOutN_Behaviour_Dim properties, which convert between text and the integer codes 0, 1 and 2
' kept in valPDim_OutputBehaviour.
Imports System.ComponentModel

Namespace Protocol
<Serializable()>
<TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class PDim_OutputBehaviour
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Holds the numeric behaviour code for each port (0 off, 1 hold, 2 backup) and the last text
    ''' written by each setter; the getters read only the numeric codes.
    ''' </summary>
    Public valPDim_OutputBehaviour As S_PDim_OutputBehaviour
    ''' <summary>
    ''' Set to 4 by the default constructor and copied from data(29) by the parsing constructor.
    ''' </summary>
    Dim nwprot As Byte
    ''' <summary>
    ''' Keeps a reference to the array passed to the parsing constructor; assigning an array does
    ''' not copy it.
    ''' </summary>
    Dim my_daten As Byte()
    ''' <summary>
    ''' Filled from the Integer argument or from the value at offset 14, converted to OEM.
    ''' </summary>
    Dim oemKind As OEM
    ''' <summary>
    ''' One config byte per port, index 0 to 3 for Port1 to Port4; 0 hides that port in
    ''' GetProperties and makes its getter return "(n/a)", and any nonzero value shows it.
    ''' </summary>
    Public DMXOut_ConfigDim(3) As Byte

    ''' <summary>
    ''' Defaults make ports 1 to 3 visible and port 4 hidden, with port 3 starting as backup and the
    ''' others as off.
    ''' </summary>
    Sub New(ByVal pos As Integer, _oem As Integer) 'Konstruktor um klasse lokal mit defaults zu füllen.
        DMXOut_ConfigDim(0) = 1
        DMXOut_ConfigDim(1) = 1
        DMXOut_ConfigDim(2) = 2
        DMXOut_ConfigDim(3) = 0
        oemKind = _oem

        valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = 0
        valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = 0
        valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = 2
        valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = 0
        nwprot = 4

    End Sub

    ''' <summary>
    ''' Reads four port blocks spaced 10 bytes apart: the config byte at 118 + j*10 and the
    ''' behaviour at 124 + j*10. For j = 2 that is the config byte at 138 and the behaviour at 144.
    ''' The buffer must reach at least index 148 for the loop, plus whatever Mainform.MakeInt16
    ''' reads at 154.
    ''' </summary>
    Sub New(ByVal data() As Byte)

        my_daten = data
        Dim MsgArr(3) As Byte
        For j As Short = 0 To 3
            ' j is a Short, so 118 + j*10 yields indexes 118, 128, 138 and 148.
            MsgArr(j) = my_daten(118 + j * 10)
            DMXOut_ConfigDim(j) = my_daten(118 + j * 10)
        Next
        oemKind = Mainform.MakeInt16(data, 14)

        ' Each behaviour value sits 6 bytes after its port's config byte, keeping the same 10-byte
        ' stride.
        valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = Mainform.MakeInt16(my_daten, 124)
        valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = Mainform.MakeInt16(my_daten, 134)
        valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = Mainform.MakeInt16(my_daten, 144)
        valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = Mainform.MakeInt16(my_daten, 154)
        nwprot = data(29)
    End Sub


    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <TypeConverter(GetType(BehaviourDimStringConverter))> _
    Public Property DMXOut1_Behaviour_Dim() As String
        Get

            ' A config byte of 0 wins over the stored code, so a hidden port reads "(n/a)"
            ' whatever its value.
            If DMXOut_ConfigDim(0) = 0 Then
                Return "(n/a)"
            Else
                Select Case (valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim)
                    Case 0
                        Return "off"
                    Case 1
                        Return "hold"
                    Case 2
                        Return "backup"
                End Select
            End If
            ' Reached when the code is not 0, 1 or 2.
            Return "off"

        End Get
        Set(ByVal value As String) 'off , hold, backup
            ' The text is kept exactly as given, even when the Select below does not recognise it
            ' and falls back to 0.
            valPDim_OutputBehaviour.strDMXOut1_Behaviour_Dim = value

            Select Case value
                Case "off"
                    valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = 0
                Case "hold"
                    valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = 1
                Case "backup"
                    valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = 2
                Case Else
                    valPDim_OutputBehaviour.valDMXOut1_Behaviour_Dim = 0
            End Select
        End Set
    End Property

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <TypeConverter(GetType(BehaviourDimStringConverter))> _
    Public Property DMXOut2_Behaviour_Dim() As String
        Get

            If DMXOut_ConfigDim(1) = 0 Then
                Return "(n/a)"
            Else
                Select Case (valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim)
                    Case 0
                        Return "off"
                    Case 1
                        Return "hold"
                    Case 2
                        Return "backup"
                End Select
            End If
            Return "off"
        End Get
        Set(ByVal value As String) 'off , hold, backup
            valPDim_OutputBehaviour.strDMXOut2_Behaviour_Dim = value

            Select Case value
                Case "off"
                    valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = 0
                Case "hold"
                    valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = 1
                Case "backup"
                    valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = 2
                Case Else
                    valPDim_OutputBehaviour.valDMXOut2_Behaviour_Dim = 0
            End Select
        End Set
    End Property

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <TypeConverter(GetType(BehaviourDimStringConverter))> _
    Public Property DMXOut3_Behaviour_Dim() As String
        Get

            If DMXOut_ConfigDim(2) = 0 Then
                Return "(n/a)"
            Else
                Select Case (valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim)
                    Case 0
                        Return "off"
                    Case 1
                        Return "hold"
                    Case 2
                        Return "backup"
                End Select
            End If
            Return "off"
        End Get
        Set(ByVal value As String) 'off , hold, backup
            valPDim_OutputBehaviour.strDMXOut3_Behaviour_Dim = value

            Select Case value
                Case "off"
                    valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = 0
                Case "hold"
                    valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = 1
                Case "backup"
                    valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = 2
                Case Else
                    valPDim_OutputBehaviour.valDMXOut3_Behaviour_Dim = 0
            End Select
        End Set
    End Property

    <System.ComponentModel.Description("")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("1. Allgemeine Einstellungen")> _
    <TypeConverter(GetType(BehaviourDimStringConverter))> _
    Public Property DMXOut4_Behaviour_Dim() As String
        Get

            If DMXOut_ConfigDim(3) = 0 Then
                Return "(n/a)"
            Else
                Select Case (valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim)
                    Case 0
                        Return "off"
                    Case 1
                        Return "hold"
                    Case 2
                        Return "backup"
                End Select
            End If
            Return "off"
        End Get
        Set(ByVal value As String) 'off , hold, backup
            valPDim_OutputBehaviour.strDMXOut4_Behaviour_Dim = value
            Select Case value
                Case "off"
                    valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = 0
                Case "hold"
                    valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = 1
                Case "backup"
                    valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = 2
                Case Else
                    valPDim_OutputBehaviour.valDMXOut4_Behaviour_Dim = 0
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Calls all four getters, so hidden ports still appear as "(n/a)". With the defaults this
    ''' gives "off, off, backup, (n/a)", which is the summary text a grid can show for the collapsed
    ''' object.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return (DMXOut1_Behaviour_Dim & ", " & DMXOut2_Behaviour_Dim & ", " & DMXOut3_Behaviour_Dim & ", " & DMXOut4_Behaviour_Dim)
    End Function

#Region "ICustomTypeDescriptor"


    ''' <summary>
    ''' Passing True makes TypeDescriptor use reflection metadata instead of calling back into this
    ''' class's ICustomTypeDescriptor members, which would otherwise recurse; the other pass-through
    ''' members below rely on the same flag.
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

    ''' <summary>
    ''' With the True flag this resolves the TypeConverter attribute on the class,
    ''' VTPropertyTypeConverter.
    ''' </summary>
    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        ' Both overloads produce the same port-filtered collection.
        Return GetProperties(Nothing)
    End Function


    ''' <summary>
    ''' Builds a new collection on every call, based only on the config bytes, in Port1 to Port4
    ''' order; the attributes argument is not consulted. With the defaults (1, 1, 2, 0) the result
    ''' is Port1, Port2 and Port3.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim Newcoll As New PropertyDescriptorCollection(Nothing)
        If DMXOut_ConfigDim(0) > 0 Then
            Newcoll.Add(New Descriptor_DMXOut1_Behaviour_Dim)
        End If
        If DMXOut_ConfigDim(1) > 0 Then
            Newcoll.Add(New Descriptor_DMXOut2_Behaviour_Dim)
        End If
        If DMXOut_ConfigDim(2) > 0 Then
            Newcoll.Add(New Descriptor_DMXOut3_Behaviour_Dim)
        End If
        If DMXOut_ConfigDim(3) > 0 Then
            Newcoll.Add(New Descriptor_DMXOut4_Behaviour_Dim)
        End If

        Return Newcoll
    End Function

    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        ' Returns Me so that descriptor GetValue and SetValue calls receive this instance as the
        ' component.
        Return Me
    End Function


    ''' <summary>
    ''' Exposes port 1 to the grid under the name "Port1", in the Data category, with a description
    ''' from the resources and BehaviourDimStringConverter as its converter. RefreshProperties.All
    ''' makes the grid query the properties again after an edit, so changes in the config bytes take
    ''' effect then.
    ''' </summary>
    Public Class Descriptor_DMXOut1_Behaviour_Dim
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New()
            MyBase.New("Port1", New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), New System.ComponentModel.TypeConverterAttribute(GetType(BehaviourDimStringConverter))})
        End Sub
        ''' <summary>
        ''' No reset is offered, and ResetValue below does nothing.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As System.Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(PDim_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As System.Object) As System.Object
            ' CType throws InvalidCastException if the component is not a PDim_OutputBehaviour.
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            Return PI.DMXOut1_Behaviour_Dim
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As System.Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As System.Object, ByVal value As System.Object)
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            ' The value goes through the property setter, so unrecognised text is stored as code
            ' 0.
            PI.DMXOut1_Behaviour_Dim = CType(value, System.String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As System.Object) As Boolean
            ' Returning False tells the grid the value is never to be persisted, so it is not
            ' drawn in bold as a changed value.
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same as the Port1 descriptor, but named "Port2" and bound to DMXOut2_Behaviour_Dim.
    ''' </summary>
    Public Class Descriptor_DMXOut2_Behaviour_Dim
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New()
            MyBase.New("Port2", New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), New System.ComponentModel.TypeConverterAttribute(GetType(BehaviourDimStringConverter))})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As System.Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(PDim_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As System.Object) As System.Object
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            Return PI.DMXOut2_Behaviour_Dim
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As System.Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As System.Object, ByVal value As System.Object)
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            PI.DMXOut2_Behaviour_Dim = CType(value, System.String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As System.Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same as the Port1 descriptor, but named "Port3" and bound to DMXOut3_Behaviour_Dim.
    ''' </summary>
    Public Class Descriptor_DMXOut3_Behaviour_Dim
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New()
            MyBase.New("Port3", New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), New System.ComponentModel.TypeConverterAttribute(GetType(BehaviourDimStringConverter))})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As System.Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(PDim_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As System.Object) As System.Object
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            Return PI.DMXOut3_Behaviour_Dim
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As System.Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As System.Object, ByVal value As System.Object)
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            PI.DMXOut3_Behaviour_Dim = CType(value, System.String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As System.Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same as the Port1 descriptor, but named "Port4" and bound to DMXOut4_Behaviour_Dim.
    ''' </summary>
    Public Class Descriptor_DMXOut4_Behaviour_Dim
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New()
            MyBase.New("Port4", New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_DMX_Output_behavior_embedded), New System.ComponentModel.TypeConverterAttribute(GetType(BehaviourDimStringConverter))})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As System.Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(PDim_OutputBehaviour)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As System.Object) As System.Object
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            Return PI.DMXOut4_Behaviour_Dim
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(System.String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As System.Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As System.Object, ByVal value As System.Object)
            Dim PI As PDim_OutputBehaviour = CType(component, PDim_OutputBehaviour)
            PI.DMXOut4_Behaviour_Dim = CType(value, System.String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As System.Object) As Boolean
            Return False
        End Function
    End Class

#End Region

    ''' <summary>
    ''' The val fields hold the codes the getters decode. The str fields are written only by the
    ''' setters, so both constructors leave them Nothing.
    ''' </summary>
    <Serializable()>
    Public Structure S_PDim_OutputBehaviour
        Dim valDMXOut1_Behaviour_Dim As Integer
        Dim valDMXOut2_Behaviour_Dim As Integer
        Dim valDMXOut3_Behaviour_Dim As Integer
        Dim valDMXOut4_Behaviour_Dim As Integer
        Dim strDMXOut1_Behaviour_Dim As String
        Dim strDMXOut2_Behaviour_Dim As String
        Dim strDMXOut3_Behaviour_Dim As String
        Dim strDMXOut4_Behaviour_Dim As String

    End Structure

End Class
End Namespace
