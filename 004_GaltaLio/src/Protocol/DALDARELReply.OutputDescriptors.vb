' Describes the members of a DALDARELReply to a property grid through hand-written
' PropertyDescriptor classes nested in the partial class that implements ICustomTypeDescriptor,
' with one descriptor per displayed row. Every constructor here builds its display name and
' description from the localized string resources and places the row under the Routing category.
' The GetValue methods cast the component handed to them and return one member of the reply:
' DMX_Input_N, DMX_Output_N or Buffer_N. Each "_Puffer" descriptor reads the same member as its
' plain counterpart, but its name ends in " (*)" and its description has Str_Puffer appended, so
' both rows show one object under two labels. Where ResetValue, SetValue and ShouldSerializeValue
' are overridden here, they leave the component untouched and report nothing to serialize.
Imports System.ComponentModel


Namespace Protocol
Partial Public Class DALDARELReply
    Implements System.ComponentModel.ICustomTypeDescriptor


#Region "Descriptors"
    ''' <summary>
    ''' Row for DMX_Input_4 under the Eth Out 4 name with " (*)" appended. The suffix gives it a
    ''' Name that differs from a plain Name_EthOut4 row, and PropertyDescriptorCollection.Find and
    ''' the grid key rows by that Name.
    ''' </summary>
    Class Descriptor_Eth_Out_4_Puffer
        Inherits PropertyDescriptor
        ''' <summary>
        ''' Takes no arguments, so the reply can create it with a bare New when it builds its
        ''' property list; all identity comes from the resource strings below.
        ''' </summary>
        Sub New()
            ' The grid reads these attributes. RefreshProperties.All makes it re-query every
            ' property of the reply after this row changes. The Str_Routing CategoryAttribute
            ' groups the row under that heading, and CategoryAttribute.Data is passed alongside
            ' it. The description is Description_EthOut4 followed directly by Str_Puffer with no
            ' separator, so any spacing between them must come from the resource text.
            MyBase.New(My.Resources.Strings.Name_EthOut4 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut4 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        ''' <summary>
        ''' False turns off the grid's Reset command for this row. This matches the empty ResetValue
        ''' further down.
        ''' </summary>
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        ''' <summary>
        ''' GetValue only works on DALDARELReply instances. Any other component falls into the catch in
        ''' GetValue.
        ''' </summary>
        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns the object held in DMX_Input_4, the same member that the other Eth Out 4
        ''' descriptor reads. The grid then expands that object using the converter found for
        ''' PropertyType.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' The local variable has the same name as its type. From here on, DALDARELReply
                ' means the cast instance, not the class. DirectCast throws InvalidCastException
                ' for any other runtime type, and the Catch below turns that into Nothing.
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' With a Nothing component the cast succeeds and yields Nothing. The member access
                ' here then throws NullReferenceException, which also ends in the Catch.
                Return DALDARELReply.DMX_Input_4


            Catch ex As Exception
                ' The Catch takes every Exception, including one thrown by the DMX_Input_4 getter
                ' itself. Any failure shows up in the grid as an empty value rather than an error.
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' The grid uses this flag to decide whether the row's text is shown as editable. False
        ''' presents the row as editable.
        ''' </summary>
        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid looks up the TypeConverter and editor for the row from this type, not
                ' from the runtime value. DMXOutProperty is used by every Eth Out and DMX Out
                ' descriptor here, even though the Eth Out rows read DMX_Input members.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' False tells the grid and designer serialization that the value is at its default. The
        ''' row is therefore never drawn in bold as changed, and it is not written out.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#Region "Eth Out5"
    ''' <summary>
    ''' Plain row for DMX_Input_5. Descriptor_Eth_Out_5_Puffer reads the same member, so the two
    ''' rows always show the same object.
    ''' </summary>
    Class Descriptor_Eth_Out_5
        Inherits PropertyDescriptor
        Sub New()
            ' The name and description come straight from the resources with no suffix. This is
            ' what separates this descriptor's Name from the " (*)" name of its Puffer twin.
            MyBase.New(My.Resources.Strings.Name_EthOut5, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut5), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        ''' <summary>
        ''' Reset is unavailable for this row. Keep this in step with the empty ResetValue.
        ''' </summary>
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' A wrong-typed component fails at the DirectCast above, a Nothing component fails
                ' here, and both end in the Catch.
                Return DALDARELReply.DMX_Input_5


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The value's editing behaviour in the grid comes from DMXOutProperty's converter,
                ' so rows typed this way expand alike.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' Always False, so this row is never persisted and never shown in bold as modified.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Second row over DMX_Input_5, labelled with " (*)". Its name and description differ from
    ''' Descriptor_Eth_Out_5, but its GetValue target is the same.
    ''' </summary>
    Class Descriptor_Eth_Out_5_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' If Name_EthOut5 were "Out 5", this row's Name would be "Out 5 (*)". The description
            ' is Description_EthOut5 joined to Str_Puffer with nothing in between.
            MyBase.New(My.Resources.Strings.Name_EthOut5 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut5 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' This is the same member that Descriptor_Eth_Out_5 returns. Changing one of the
                ' two GetValue targets without the other makes the rows show different objects.
                Return DALDARELReply.DMX_Input_5


            Catch ex As Exception
                ' Any exception from the cast, from a Nothing component or from the getter yields
                ' Nothing here.
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Uses the same PropertyType as the plain Eth Out 5 row, so both rows are edited
                ' through the same converter.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' Nothing from this row is serialized, and the grid never marks it as changed.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
#Region "Eth Out6"
    ''' <summary>
    ''' Plain row for DMX_Input_6. Its Puffer twin below reads the same member.
    ''' </summary>
    Class Descriptor_Eth_Out_6
        Inherits PropertyDescriptor
        Sub New()
            ' The Routing category attribute comes last in the array, after CategoryAttribute.Data
            ' and the refresh and description attributes.
            MyBase.New(My.Resources.Strings.Name_EthOut6, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut6), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns DMX_Input_6 from the cast reply. The failure cases are handled by the
                ' Catch.
                Return DALDARELReply.DMX_Input_6


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' DMXOutProperty again, so the grid treats this row like the other Eth Out and DMX
                ' Out rows.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' " (*)" row over DMX_Input_6, the same object that Descriptor_Eth_Out_6 shows.
    ''' </summary>
    Class Descriptor_Eth_Out_6_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' The suffix " (*)" is appended to the resource name, and Str_Puffer to the resource
            ' description. Both must stay distinct from the plain row's strings for lookup by Name
            ' to tell the two apart.
            MyBase.New(My.Resources.Strings.Name_EthOut6 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut6 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Reads the reply's DMX_Input_6, the same member as Descriptor_Eth_Out_6, so an edit made
        ''' through either row is visible in both.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' DirectCast accepts only a DALDARELReply or Nothing. Anything else throws at this
                ' line.
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                Return DALDARELReply.DMX_Input_6


            Catch ex As Exception
                ' The grid receives Nothing whenever the cast or the DMX_Input_6 access fails.
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The converter and editor for this row come from DMXOutProperty, not from
                ' whatever DMX_Input_6 holds at runtime.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' Returning False keeps the row out of designer output and out of the grid's bold
        ''' "modified" styling.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
#Region "Eth Out7"
    ''' <summary>
    ''' Plain row for DMX_Input_7, paired with Descriptor_Eth_Out_7_Puffer, which reads the same
    ''' member.
    ''' </summary>
    Class Descriptor_Eth_Out_7
        Inherits PropertyDescriptor
        Sub New()
            ' RefreshProperties.All makes the grid reload every row of the reply, not just this
            ' one, whenever this value changes.
            MyBase.New(My.Resources.Strings.Name_EthOut7, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut7), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        ''' <summary>
        ''' No reset is offered for this row.
        ''' </summary>
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Member access on the cast instance. A Nothing component throws here and is
                ' caught below.
                Return DALDARELReply.DMX_Input_7


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The Eth Out 7 rows use the same property type as all the other output rows.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' " (*)" row over DMX_Input_7, labelled with the Puffer name and description.
    ''' </summary>
    Class Descriptor_Eth_Out_7_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' The name gains " (*)" and the description gains Str_Puffer. These are the only
            ' differences from the plain Eth Out 7 constructor.
            MyBase.New(My.Resources.Strings.Name_EthOut7 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut7 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Same target as Descriptor_Eth_Out_7, so both rows always display one object.
                Return DALDARELReply.DMX_Input_7


            Catch ex As Exception
                ' The broad Catch makes every failure look like an empty value in the grid.
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' DMXOutProperty selects the converter used to expand this row.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' The value is never written by designer serialization and is never drawn as changed.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
#Region "Eth Out8"
    ''' <summary>
    ''' Plain row for DMX_Input_8, the last Eth Out member exposed here.
    ''' </summary>
    Class Descriptor_Eth_Out_8
        Inherits PropertyDescriptor
        Sub New()
            ' Uses the plain Name_EthOut8 resource, which keeps this Name distinct from the " (*)"
            ' variant's.
            MyBase.New(My.Resources.Strings.Name_EthOut8, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut8), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Reads DMX_Input_8 from the cast reply. Casting or null failures fall into the
                ' Catch.
                Return DALDARELReply.DMX_Input_8


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Typed as DMXOutProperty, like every other Eth Out and DMX Out descriptor in this
                ' block.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' " (*)" row over DMX_Input_8, mirroring Descriptor_Eth_Out_8.
    ''' </summary>
    Class Descriptor_Eth_Out_8_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' The Puffer name and description are derived from the Eth Out 8 resources by
            ' suffixing " (*)" and Str_Puffer respectively.
            MyBase.New(My.Resources.Strings.Name_EthOut8 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_EthOut8 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Both Eth Out 8 rows return this member.
                Return DALDARELReply.DMX_Input_8


            Catch ex As Exception
                ' Nothing is returned on any exception, so the grid shows the row as empty rather
                ' than failing.
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' False for all components, so the row is never persisted.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
    ''' <summary>
    ''' Row for Buffer_1. It is typed as BufferProperty rather than DMXOutProperty, so the grid
    ''' picks a different converter for the buffer rows.
    ''' </summary>
    Class Descriptor_Buffer_1
        Inherits PropertyDescriptor
        Sub New()
            ' The number is written into both strings by hand. The name is Name_Buffer & " 1", and
            ' the description is Description_Buffer, a space and "1". If Name_Buffer were
            ' "Buffer", the row would read "Buffer 1". The digit must match the Buffer_N member
            ' returned in GetValue.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 1", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "1"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        ''' <summary>
        ''' No reset for buffer rows either.
        ''' </summary>
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns the reply's Buffer_1. Casting or null failures go to the Catch.
                Return DALDARELReply.Buffer_1


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid looks up the converter and editor for every Buffer_N row from
                ' BufferProperty.
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        ''' <summary>
        ''' The buffer value is never serialized and never shown as modified.
        ''' </summary>
        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_2. It has the same shape as Descriptor_Buffer_1 and differs only in the digit
    ''' and the member it reads.
    ''' </summary>
    Class Descriptor_Buffer_2
        Inherits PropertyDescriptor
        Sub New()
            ' " 2" in the name and "2" in the description must match Buffer_2 below.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 2", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "2"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Reads Buffer_2. Any exception yields Nothing.
                Return DALDARELReply.Buffer_2


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Same BufferProperty type as the other buffer rows.
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_3.
    ''' </summary>
    Class Descriptor_Buffer_3
        Inherits PropertyDescriptor
        Sub New()
            ' The name ends in " 3" and the description ends in a space and "3", in step with
            ' Buffer_3 below.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 3", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "3"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Reads Buffer_3 from the cast reply.
                Return DALDARELReply.Buffer_3


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' BufferProperty determines how the grid expands this row.
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_4.
    ''' </summary>
    Class Descriptor_Buffer_4
        Inherits PropertyDescriptor
        Sub New()
            ' The digit 4 appears in both the name and the description and must agree with
            ' Buffer_4.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 4", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "4"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns Buffer_4. A wrong type or a Nothing component gives Nothing.
                Return DALDARELReply.Buffer_4


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_5.
    ''' </summary>
    Class Descriptor_Buffer_5
        Inherits PropertyDescriptor
        Sub New()
            ' Name_Buffer & " 5" keeps this row's Name unique among the eight buffer descriptors.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 5", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "5"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Reads Buffer_5.
                Return DALDARELReply.Buffer_5


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_6.
    ''' </summary>
    Class Descriptor_Buffer_6
        Inherits PropertyDescriptor
        Sub New()
            ' The digit 6 in the name and description matches Buffer_6 below.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 6", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "6"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns Buffer_6, or Nothing through the Catch.
                Return DALDARELReply.Buffer_6


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_7.
    ''' </summary>
    Class Descriptor_Buffer_7
        Inherits PropertyDescriptor
        Sub New()
            ' Name_Buffer & " 7" keeps this row's Name unique among the buffer descriptors. The
            ' description carries the same digit.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 7", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "7"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Reads Buffer_7.
                Return DALDARELReply.Buffer_7


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Row for Buffer_8, the highest-numbered buffer exposed here.
    ''' </summary>
    Class Descriptor_Buffer_8
        Inherits PropertyDescriptor
        Sub New()
            ' The name ends in " 8" and the description ends in a space and "8", matching
            ' Buffer_8.
            MyBase.New(My.Resources.Strings.Name_Buffer & " 8", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_Buffer & " " & "8"), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns Buffer_8. Failures yield Nothing.
                Return DALDARELReply.Buffer_8


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(BufferProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#Region "DMX Out 1"
    ''' <summary>
    ''' Plain row for DMX_Output_1. It reads a DMX_Output member, not the DMX_Input members read by
    ''' the Eth Out rows.
    ''' </summary>
    Class Descriptor_DMX_Out_1
        Inherits PropertyDescriptor
        Sub New()
            ' Built from the Name_DMXout1 and Description_DMXout1 resources with no suffix, under
            ' the same Routing category as the rows above.
            MyBase.New(My.Resources.Strings.Name_DMXout1, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_DMXout1), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns DMX_Output_1. Descriptor_DMX_Out_1_Puffer returns the same member.
                Return DALDARELReply.DMX_Output_1


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' DMXOutProperty, the same property type used for the Eth Out rows.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' " (*)" row over DMX_Output_1, sharing its value with Descriptor_DMX_Out_1.
    ''' </summary>
    Class Descriptor_DMX_Out_1_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' Appends " (*)" to the name and Str_Puffer to the description. This is the only
            ' difference from the plain DMX Out 1 constructor.
            MyBase.New(My.Resources.Strings.Name_DMXout1 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_DMXout1 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Same member as the plain DMX Out 1 row, so the two rows always agree.
                Return DALDARELReply.DMX_Output_1


            Catch ex As Exception
                ' The grid sees Nothing whenever the cast or the member access throws.
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region
#Region "DMX Out 2"
    ''' <summary>
    ''' Plain row for DMX_Output_2.
    ''' </summary>
    Class Descriptor_DMX_Out_2
        Inherits PropertyDescriptor
        Sub New()
            ' Uses the unsuffixed DMX Out 2 resources, which distinguishes this Name from the "
            ' (*)" variant's.
            MyBase.New(My.Resources.Strings.Name_DMXout2, _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_DMXout2), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function


        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property


        ''' <summary>
        ''' Returns Nothing for a Nothing or non-DALDARELReply component instead of throwing.
        ''' </summary>
        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Dim DALDARELReply As DALDARELReply = DirectCast(component, DALDARELReply)

                ' Returns DMX_Output_2 from the cast reply. A Nothing component fails here and is
                ' caught.
                Return DALDARELReply.DMX_Output_2


            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property


        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Typed as DMXOutProperty, so the grid expands it like the other output rows.
                Return GetType(DMXOutProperty)
            End Get
        End Property


        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub


        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Partial Class Descriptor_DMX_Out_2_Puffer
        Inherits PropertyDescriptor
        Sub New()
            ' Builds the " (*)" DMX Out 2 row: Name_DMXout2 with " (*)" appended, and
            ' Description_DMXout2 directly followed by Str_Puffer, with the same Data, refresh-all
            ' and Routing attributes as the other rows.
            MyBase.New(My.Resources.Strings.Name_DMXout2 & " (*)", _
                       New Attribute() {CategoryAttribute.Data, _
                                        New RefreshPropertiesAttribute(RefreshProperties.All), _
                                        New DescriptionAttribute(My.Resources.Strings.Description_DMXout2 & My.Resources.Strings.Str_Puffer), _
                                        New CategoryAttribute(My.Resources.Strings.Str_Routing)})
        End Sub
    End Class
#End Region


#End Region


End Class
End Namespace
