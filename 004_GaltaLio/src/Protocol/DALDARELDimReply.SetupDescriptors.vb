' Exposes the members of a DALDARELDimReply to a property grid by means of nested
' PropertyDescriptor classes. Each descriptor class covers one member: dimmer types, phase
' connections, nominal voltage, maximum currents, voltage calibrations and the error mask. The
' grid gets the owning object from GetPropertyOwner and passes it as the component to every
' GetValue and SetValue call. Each descriptor casts that component back to DALDARELDimReply and
' reads or writes exactly one member. A descriptor is built once with a category string and, for
' most of them, a serv flag. The serv flag is fixed in the constructor and later decides whether
' the grid may edit the value. The error mask descriptor shows its byte as hex text and parses
' edited text back into the byte.
Imports GaltaLio.MiscStuff
Namespace Protocol
Partial Public Class DALDARELDimReply
    Implements System.ComponentModel.ICustomTypeDescriptor


    ''' <summary>
    ''' DALDARELDimReply describes itself to the property grid through the nested descriptors below.
    ''' Every descriptor therefore receives this object as its component and casts it back to
    ''' DALDARELDimReply.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
#Region "Property Descriptoren"
    ''' <summary>
    ''' Shows Dimmer_Type_alt as a grid entry. When serv is True the entry is editable. When serv is
    ''' False it is shown read-only, and any write that still arrives is dropped.
    ''' </summary>
    Public Class Descriptor_Dimmer_Type_alt
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Set only in the constructor. True makes IsReadOnly return False and lets SetValue store
        ''' the value. False makes the entry read-only and turns SetValue into a no-op.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            ' The resource name becomes the descriptor's Name and the grid label. The attribute
            ' array carries two CategoryAttribute instances. A descriptor keeps one attribute per
            ' attribute type and later entries replace earlier ones, so the passed category wins
            ' over Data. RefreshProperties.All makes the grid query every property again after
            ' this value changes.
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_Type, _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_Type), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        ''' <summary>
        ''' Returning False, together with the empty ResetValue, means the grid offers no Reset
        ''' command for this entry.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' Ties the descriptor to DALDARELDimReply. This matches the cast in GetValue and SetValue,
        ''' which accept only that type.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' The component must be an DALDARELDimReply. Any other object makes this cast throw
            ' InvalidCastException.
            Return CType(component, DALDARELDimReply).Dimmer_Type_alt

        End Function
        ''' <summary>
        ''' Mirrors myserv. With serv = False the grid shows the value greyed out and does not open
        ''' an editor.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        ''' <summary>
        ''' The grid picks its type converter and editor from this type. An edited value therefore
        ''' reaches SetValue as a DimmerType_alt.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerType_alt)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' With myserv False the assignment is skipped silently. No exception is raised, so the
        ''' caller cannot tell the write was ignored.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv Then
                CType(component, DALDARELDimReply).Dimmer_Type_alt = CType(value, DimmerType_alt)

            End If
        End Sub
        ''' <summary>
        ''' Returning False makes the grid draw the value in normal weight, as if it were a default.
        ''' Designers also have nothing to persist for this entry.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Same pattern as the _alt descriptor, but bound to Dimmer_Type_neu and the DimmerType_neu
    ''' type. Its name and description come from the same resources as _alt, so the grid label looks
    ''' the same for both.
    ''' </summary>
    Public Class Descriptor_Dimmer_Type_neu
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Fixed at construction. It drives both IsReadOnly and the guard in SetValue, exactly as
        ''' in the _alt descriptor.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_Type, _
                        New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                         New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                         New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_Type), _
                                         New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        ''' <summary>
        ''' A component that is not a DALDARELDimReply makes the cast throw before the member is
        ''' read. A Nothing component fails when the member is accessed.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DALDARELDimReply).Dimmer_Type_neu

        End Function
        ''' <summary>
        ''' A False myserv makes the entry read-only in the grid.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerType_neu)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' The member is written only when myserv is True. Otherwise the value passed in is
        ''' discarded without notice.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv Then
                CType(component, DALDARELDimReply).Dimmer_Type_neu = CType(value, DimmerType_neu)

            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Third variant of the dimmer type entry, bound to Dimmer_Type_shuttle. It uses the same name,
    ''' description, refresh and category attributes as _alt and _neu.
    ''' </summary>
    Public Class Descriptor_Dimmer_Type_shuttle
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Captured once. It controls both editability in the grid and whether SetValue writes
        ''' anything.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Dimmer_Type, _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Dimmer_Type), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Dimmer_Type_shuttle straight from the cast component. No conversion happens on
            ' the way out.
            Return CType(component, DALDARELDimReply).Dimmer_Type_shuttle

        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(DimmerType_shuttle)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' The value is converted to DimmerType_shuttle only inside the myserv branch. A read-only
        ''' descriptor therefore never converts or stores anything.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv Then
                CType(component, DALDARELDimReply).Dimmer_Type_shuttle = CType(value, DimmerType_shuttle)

            End If
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Shows Phase_Conn1. The label is the Name_Phase_Conn resource with "L1" appended directly,
    ''' with no separator added here. The description is built the same way.
    ''' </summary>
    Public Class Descriptor_Phase_Conn1
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Only IsReadOnly reads this flag in this class. SetValue below does not look at it.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Phase_Conn & "L1", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Phase_Conn & "L1"), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        ''' <summary>
        ''' Returns the Phase_conn value of the first connection from the cast component.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DALDARELDimReply).Phase_Conn1
        End Function
        ''' <summary>
        ''' True unless the descriptor was built with serv = True. This only decides whether the
        ''' grid offers editing.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Phase_conn)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Unlike the dimmer type descriptors, this SetValue writes whatever value it receives,
        ''' whatever myserv holds. Whether a write happens therefore depends on the caller honouring
        ''' IsReadOnly.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Phase_Conn1 = CType(value, Phase_conn)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Second phase connection entry. It is identical to Phase_Conn1 except for the "L2" suffix and
    ''' the Phase_Conn2 member.
    ''' </summary>
    Public Class Descriptor_Phase_Conn2
        Inherits System.ComponentModel.PropertyDescriptor
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Phase_Conn & "L2", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Phase_Conn & "L2"), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Phase_Conn2 from the cast component.
            Return CType(component, DALDARELDimReply).Phase_Conn2
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Read-only unless serv was True at construction.
                If myserv Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Phase_conn)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Stores the value converted to Phase_conn without checking myserv, as Phase_Conn1 does.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Phase_Conn2 = CType(value, Phase_conn)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Third phase connection entry, with the "L3" suffix and the Phase_Conn3 member. Otherwise it
    ''' has the same behaviour as the L1 and L2 descriptors.
    ''' </summary>
    Public Class Descriptor_Phase_Conn3
        Inherits System.ComponentModel.PropertyDescriptor
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Phase_Conn & "L3", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Phase_Conn & "L3"), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Phase_Conn3 from the cast component.
            Return CType(component, DALDARELDimReply).Phase_Conn3
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Phase_conn)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Writes Phase_Conn3 with no myserv check. The conversion to Phase_conn throws if the
        ''' value cannot be converted, and then the member is left untouched.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Phase_Conn3 = CType(value, Phase_conn)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Nominal line voltage entry with " (V)" appended to the label and description. It takes no
    ''' serv flag and is always editable.
    ''' </summary>
    Public Class Descriptor_Nom_Line_Voltage1
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Nom_Line_Voltage & " (V)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Nom_Line_Voltage & " (V)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            Return CType(component, DALDARELDimReply).Nom_Line_Voltage1
        End Function
        ''' <summary>
        ''' Fixed False. This entry is editable whatever mode the other descriptors were built in.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' The grid edits the value as an Integer. Text typed in is converted to Int32 before
        ''' SetValue runs.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' CType from Object to Int32 uses the Visual Basic runtime conversion. A boxed number or a
        ''' numeric string is accepted. Non-numeric text or a value outside the Int32 range throws,
        ''' and the member keeps its previous value.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Nom_Line_Voltage1 = CType(value, Int32)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' First-line maximum current as a Byte. The label ends in " L1 (A)", but the description only
    ''' appends " 1 (A)". Always editable, since no serv flag is taken.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current1
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L1 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 1 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current1. PropertyType below declares a Byte value.
            Return CType(component, DALDARELDimReply).Line_Max_Current1
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Byte restricts the entry to 0 through 255, whole amperes as the "(A)" label suggests.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' The conversion to Byte rounds fractional input and rejects out-of-range input. For
        ''' example, 12 stores 12. 300 raises OverflowException before the member is touched.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current1 = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Has the same label and description as Descriptor_Line_Max_Current1 but reads and writes
    ''' Line_Max_Current1WM. In the grid the two cannot be told apart by name.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current1WM
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L1 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 1 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current1WM rather than Line_Max_Current1.
            Return CType(component, DALDARELDimReply).Line_Max_Current1WM
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Converts to Byte as the non-WM variant does. Values above 255 throw before the
        ''' assignment.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current1WM = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Second-line maximum current as a Byte. The label ends in " L2 (A)" and the description in "
    ''' 2 (A)". Always editable.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current2
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L2 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 2 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current2 from the cast component.
            Return CType(component, DALDARELDimReply).Line_Max_Current2
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Stores the Byte-converted value. The conversion throws for anything outside 0 to 255,
        ''' and the member then keeps its old value.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current2 = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' WM counterpart of the L2 current. It has the same label and description but is bound to
    ''' Line_Max_Current2WM.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current2WM
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L2 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 2 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current2WM from the cast component.
            Return CType(component, DALDARELDimReply).Line_Max_Current2WM
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Writes Line_Max_Current2WM after a Byte conversion. The range is 0 to 255, as for the
        ''' other per-line currents.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current2WM = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Third-line maximum current as a Byte. The label ends in " L3 (A)" and the description in " 3
    ''' (A)". Always editable.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current3
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L3 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 3 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current3 from the cast component.
            Return CType(component, DALDARELDimReply).Line_Max_Current3
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Byte conversion and assignment. Invalid input throws before the member changes.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current3 = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' WM counterpart of the L3 current. It has the same label and description but is bound to
    ''' Line_Max_Current3WM.
    ''' </summary>
    Public Class Descriptor_Line_Max_Current3WM
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " L3 (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " 3 (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Max_Current3WM from the cast component.
            Return CType(component, DALDARELDimReply).Line_Max_Current3WM
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Max_Current3WM = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Summed maximum current as a Byte. It reuses the per-line resource strings with only " (A)"
    ''' appended, so its label carries no line suffix.
    ''' </summary>
    Public Class Descriptor_Sum_Max_Current
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Sum_Max_Current from the cast component.
            Return CType(component, DALDARELDimReply).Sum_Max_Current
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' As a Byte this entry tops out at 255. The WM variant below uses Integer instead.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Byte)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Converts to Byte before storing. An input such as 400 raises OverflowException and
        ''' leaves Sum_Max_Current as it was.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Sum_Max_Current = CType(value, Byte)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Has the same label as Descriptor_Sum_Max_Current but is bound to Sum_Max_CurrentWM and typed
    ''' Integer. Values above 255 are therefore accepted here.
    ''' </summary>
    Public Class Descriptor_Sum_Max_CurrentWM
        Inherits System.ComponentModel.PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Max_Current & " (A)", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Max_Current & " (A)"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Sum_Max_CurrentWM from the cast component.
            Return CType(component, DALDARELDimReply).Sum_Max_CurrentWM
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Integer rather than Byte. The grid accepts any Int32 value, for example 400, which the
        ''' Byte variant rejects.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        ''' <summary>
        ''' Converts to Int32. Only non-numeric text or values outside the Int32 range throw here.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Sum_Max_CurrentWM = CType(value, Int32)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' First-line voltage calibration as an Integer. The label gets " L1". Editability in the grid
    ''' follows the serv flag.
    ''' </summary>
    Public Class Descriptor_Line_Volt_Cal1
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Read only by IsReadOnly in this class. SetValue does not check it.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L1", _
                        New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                         New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                         New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Volt_Cal & " L1"), _
                                         New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Volt_Cal1 from the cast component.
            Return CType(component, DALDARELDimReply).Line_Volt_Cal1
        End Function
        ''' <summary>
        ''' Read-only in the grid unless serv was True when the descriptor was built.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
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
        ''' <summary>
        ''' Writes Line_Volt_Cal1 after an Int32 conversion and does not consult myserv. A write
        ''' that bypasses the grid's read-only check is still stored.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Volt_Cal1 = CType(value, Int32)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Second-line voltage calibration. It matches the L1 descriptor except for the " L2" suffix
    ''' and the Line_Volt_Cal2 member.
    ''' </summary>
    Public Class Descriptor_Line_Volt_Cal2
        Inherits System.ComponentModel.PropertyDescriptor
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L2", _
                        New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                         New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                         New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Volt_Cal & " L2"), _
                                         New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Volt_Cal2 from the cast component.
            Return CType(component, DALDARELDimReply).Line_Volt_Cal2
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' serv = True makes the entry editable. Otherwise it is shown read-only.
                If myserv Then Return False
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
        ''' <summary>
        ''' Stores the Int32-converted value into Line_Volt_Cal2. There is no myserv guard.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Volt_Cal2 = CType(value, Int32)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Third-line voltage calibration. It matches the L1 descriptor except for the " L3" suffix and
    ''' the Line_Volt_Cal3 member.
    ''' </summary>
    Public Class Descriptor_Line_Volt_Cal3
        Inherits System.ComponentModel.PropertyDescriptor
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Volt_Cal & " L3", _
                       New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                        New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                        New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Volt_Cal & " L3"), _
                                        New System.ComponentModel.CategoryAttribute(category)})

            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Reads Line_Volt_Cal3 from the cast component.
            Return CType(component, DALDARELDimReply).Line_Volt_Cal3
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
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
        ''' <summary>
        ''' Writes Line_Volt_Cal3 after converting to Int32. Conversion failures throw before the
        ''' assignment.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELDimReply).Line_Volt_Cal3 = CType(value, Int32)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Shows the Err_Mask byte as hex text prefixed with "0x". Edited text is parsed back into a
    ''' byte. Editing is allowed only when serv was True.
    ''' </summary>
    Public Class Descriptor_Err_Mask
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Gates both IsReadOnly and SetValue, which returns at once when this is False.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Err_Mask, _
                        New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                                         New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                         New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Err_Mask), _
                                         New System.ComponentModel.CategoryAttribute(category)})
            myserv = serv
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object

            ' Builds the display text by putting "0x" in front of the Hexx result for Err_Mask.
            ' SetValue accepts text in this form as well as bare hex digits.
            Return "0x" & Hexx(CType(component, DALDARELDimReply).Err_Mask)
        End Function
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv Then Return False
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Declared as String, so the grid edits free text and SetValue receives a String rather
        ''' than a number.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A descriptor built with serv = False ignores writes without raising an error.
            If myserv = False Then Exit Sub
            ' Remembers the current mask so each failing branch can write it back before throwing.
            Dim oldcap As Byte = CType(component, DALDARELDimReply).Err_Mask
            ' Checks the whole text as hex. For "100" Val gives 256, so the edit is rejected here.
            ' For "0x1F" parsing stops at the x and yields 0. Such input passes, and the range
            ' test inside Try does the real check.
            If Val("&H" + value) > 255 Then
                ' Writes back the unchanged mask. The Err_Mask setter therefore runs once with the
                ' old value before the exception leaves.
                CType(component, DALDARELDimReply).Err_Mask = oldcap
                ' The exception names the property and the rejected text, and its message lists
                ' the permitted range 0x00 to 0xFF. The grid can show this to the user.
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Mask, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
            End If
            Try
                ' Split on 'x' or 'X' keeps the text after the first x. For "0x1F" that is "1F", which
                ' Val("&H1F") turns into 31. Input without an x has no element 1, so the lookup
                ' throws and control moves to the Catch branch.
                If Val("&H" + value.Split("x"c, "X"c)(1)) < 0 Or Val("&H" + value.Split("x"c, "X"c)(1)) > 255 Then
                    ' Restores the previous mask before rejecting the text. For example, "0x100"
                    ' passes the first check but gives 256 here.
                    CType(component, DALDARELDimReply).Err_Mask = oldcap
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Mask, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                End If
                ' Stores the parsed byte. For "0x1F" that is 31.
                CType(component, DALDARELDimReply).Err_Mask = CByte(Val("&H" + value.Split("x"c, "X"c)(1)))
            Catch ex As IndexOutOfRangeException
                ' Reached for text without an x. Values above 255 were already rejected by the
                ' check before Try.
                If CByte(Val("&H" + value)) < 0 Or CByte(Val("&H" + value)) > 255 Then
                    CType(component, DALDARELDimReply).Err_Mask = oldcap
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Mask, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                End If
                ' Stores the bare hex text as a byte. For example, "FF" becomes 255 and "1F"
                ' becomes 31.
                CType(component, DALDARELDimReply).Err_Mask = CByte(Val("&H" + value))
            End Try
        End Sub
        ''' <summary>
        ''' False keeps the mask drawn in normal weight and out of designer serialization, like
        ''' every other entry here.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Partial Public Class Descriptor_Err_Inv
        Inherits System.ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Set once in the constructor from the serv argument, as in the other serv-aware
        ''' descriptors.
        ''' </summary>
        Private myserv As Boolean
        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            ' Builds the entry from the Err_Inv resources. The passed category replaces Data, and
            ' RefreshProperties.All makes the grid re-query every property after an edit.
            MyBase.New(My.Resources.Strings.Name_Dim_Err_Inv, _
             New Attribute() {System.ComponentModel.CategoryAttribute.Data, _
                              New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                              New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Dim_Err_Inv), _
                              New System.ComponentModel.CategoryAttribute(category)})
            myserv = serv
        End Sub
    End Class
#End Region
End Class
End Namespace
