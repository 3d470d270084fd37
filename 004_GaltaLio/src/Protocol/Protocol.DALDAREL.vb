' Nested PropertyDescriptor classes each expose one member of DALDARELReply as a row in a property
' grid. For each row the grid reads PropertyType to pick an editor and converter, and calls
' GetValue with the DALDARELReply instance to show the value. On an edit it calls SetValue, which
' writes straight back into that instance; RefreshProperties.All then makes the grid read every
' row again. Several settings come as a pair: a base descriptor and an _en descriptor share a
' label and description but read different members of different types. The rows in the PSU Detail
' region are mostly display-only, and each constructor in this file takes the grid category as an
' argument.
Namespace Protocol
Partial Public Class DALDARELReply

    Partial Public Class Descriptor_JoinSettings_en : Inherits ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Returning False is what lets the grid open an editor for this row, and the edited value
        ''' then reaches SetValue below.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' The grid picks its editor and converter from this type. SetValue assigns the grid's
        ''' Object result without its own check, so this must stay the type that JoinSettings_en
        ''' holds on DALDARELReply.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' onoff is also the type of the _en rows for JoinDMX, TermPort6, TermPort7 and
                ' StaticFilter, so the grid picks the same editor and converter for all of them.
                Return GetType(onoff)
            End Get
        End Property

        ''' <summary>
        ''' ResetValue does nothing, so a reset request leaves JoinSettings_en as it was; SetValue
        ''' is the only member here that changes it.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        ''' <summary>
        ''' The component is cast to DALDARELReply first, so any other object throws InvalidCastException
        ''' before the assignment.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELReply).JoinSettings_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            ' False tells the grid the value never differs from a default, so the row is not drawn
            ' in bold and designer serialization skips it.
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Reads and writes the JoinDMX member of DALDARELReply as an anaus value. Its partner
    ''' Descriptor_JoinDMX_en uses the same label and description for JoinDMX_en.
    ''' </summary>
    Public Class Descriptor_JoinDMX : Inherits ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' category is the only argument. Name and description come from the resource strings, so
        ''' two instances built with different categories still report the same Name.
        ''' </summary>
        Sub New(category As String)
            ' The first argument becomes the descriptor's Name. With no DisplayNameAttribute it is
            ' also the shown label, so it follows the UI language of the resource strings.
            ' RefreshProperties.All makes the grid re-query every property and repaint after this
            ' value changes, so other rows show fresh DALDARELReply values after an edit. The category
            ' argument is what places the row in a grid group.
            MyBase.New(My.Resources.Strings.Name_JoinDMX, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_JoinDMX), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            ' False keeps the grid's Reset command off for this row, which matters because
            ' ResetValue below has an empty body.
            Return False
        End Function
        ''' <summary>
        ''' ComponentType ties the descriptor to DALDARELReply. GetValue and SetValue cast to the
        ''' same type, so all three must change together if the owning class changes.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        ''' <summary>
        ''' The cast has no guard, so a component that is not an DALDARELReply throws
        ''' InvalidCastException here.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).JoinDMX
        End Function
        ''' <summary>
        ''' False lets the grid edit the row, and the anaus value from the editor goes to SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' This is anaus here but onoff on the _en sibling. Each must match the DALDARELReply member it
        ''' reads, because GetValue hands that member back unconverted.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' No conversion is written here, so JoinDMX gets the Object exactly as the grid
            ' produced it from the anaus editor. The component cast runs first, so a wrong object
            ' throws before anything is assigned.
            CType(component, DALDARELReply).JoinDMX = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Same label, description and category handling as Descriptor_JoinDMX, but bound to JoinDMX_en
    ''' and typed onoff. The two rows differ only in the member they touch and the editor shown.
    ''' </summary>
    Public Class Descriptor_JoinDMX_en : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' Both JoinDMX descriptors pass Name_JoinDMX, so their Name values are equal and only
            ' the class and PropertyType tell them apart.
            MyBase.New(My.Resources.Strings.Name_JoinDMX, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_JoinDMX), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            ' No reset: the grid keeps Reset disabled for JoinDMX_en, matching the empty
            ' ResetValue.
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' A component that is not a DALDARELReply throws InvalidCastException here. Unlike the
            ' profile and off-time descriptors further down, there is no Try to turn that into
            ' Nothing.
            Return CType(component, DALDARELReply).JoinDMX_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' onoff must match JoinDMX_en on DALDARELReply, since SetValue assigns the grid's value
                ' straight across.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' JoinDMX_en receives the onoff value from the grid unchanged. JoinDMX is not touched,
            ' and RefreshProperties.All makes the grid read both rows again afterwards.
            CType(component, DALDARELReply).JoinDMX_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The shown number is one above the class suffix: TermPort6 is labelled "7" and TermPort7 is
    ''' labelled "8". Keep that offset when adding ports so labels and DALDARELReply members stay paired.
    ''' </summary>
    Public Class Descriptor_TermPort6 : Inherits ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Label and description are built by concatenation. If Name_TermPort resolves to some text
        ''' T, the Name is T, a space and 7, and the description is built from Description_TermPort
        ''' the same way. The number is a literal rather than a resource, so it stays the same in
        ''' every UI language.
        ''' </summary>
        Sub New(category As String)
            MyBase.New((My.Resources.Strings.Name_TermPort & " " & "7"), _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_TermPort & " " & "7"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads TermPort6 straight off the instance. The grid formats the result with the
            ' converter it chose from PropertyType.
            Return CType(component, DALDARELReply).TermPort6
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' anaus is the type of the base row for TermPort6, as it is for the JoinDMX and
                ' StaticFilter base rows; the _en partner below uses onoff.
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The cast is evaluated before the assignment, so a wrong component type throws and
            ' leaves TermPort6 on every instance untouched.
            CType(component, DALDARELReply).TermPort6 = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Shares the port-7 label with Descriptor_TermPort6 and differs only in reading TermPort6_en
    ''' as onoff.
    ''' </summary>
    Public Class Descriptor_TermPort6_en : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' The same "7" suffix as Descriptor_TermPort6 keeps the pair under one label. A new
            ' port's pair needs matching suffixes in both constructors, since nothing ties them
            ' together.
            MyBase.New((My.Resources.Strings.Name_TermPort & " " & "7"), _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_TermPort & " " & "7"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).TermPort6_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes TermPort6_en only. TermPort6 is left alone, and RefreshProperties.All makes
            ' the grid read both again after the edit.
            CType(component, DALDARELReply).TermPort6_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Base row for port 8: reads TermPort7 as anaus. Descriptor_TermPort7_en is its onoff partner.
    ''' </summary>
    Public Class Descriptor_TermPort7 : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' Worked example of the offset: this class binds TermPort7, so the literal is 8, and
            ' the Name becomes Name_TermPort, a space and 8.
            MyBase.New((My.Resources.Strings.Name_TermPort & " " & "8"), _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_TermPort & " " & "8"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).TermPort7
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The anaus value from the grid goes into TermPort7 with no range or type check
            ' written here.
            CType(component, DALDARELReply).TermPort7 = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Port-8 partner row: same label and description as Descriptor_TermPort7, bound to
    ''' TermPort7_en and typed onoff.
    ''' </summary>
    Public Class Descriptor_TermPort7_en : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New((My.Resources.Strings.Name_TermPort & " " & "8"), _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_TermPort & " " & "8"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).TermPort7_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Only TermPort7_en is assigned here; this descriptor never touches TermPort7.
            CType(component, DALDARELReply).TermPort7_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Base row for StaticFilter, typed anaus like the other base rows; the _en partner follows.
    ''' </summary>
    Public Class Descriptor_StaticFilter : Inherits ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' category picks the grid group. Both StaticFilter descriptors need the same category to
        ''' appear together, because their labels are identical.
        ''' </summary>
        Sub New(category As String)
            ' Label and description both come from resources with no suffix, so they follow the UI
            ' language of those strings.
            MyBase.New(My.Resources.Strings.Name_StaticFilter, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_StaticFilter), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).StaticFilter
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' StaticFilter takes the grid's anaus value as given. A wrong component throws before
            ' the assignment.
            CType(component, DALDARELReply).StaticFilter = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Partner of Descriptor_StaticFilter: the same label and description, but it reads
    ''' StaticFilter_en as onoff.
    ''' </summary>
    Public Class Descriptor_StaticFilter_en : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_StaticFilter, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_StaticFilter), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).StaticFilter_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' onoff again, as on every _en partner in this file except
                ' Descriptor_Filter_config_en, which has a type of its own.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELReply).StaticFilter_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#Region "PSU Detail"

    ''' <summary>
    ''' Display-only row for Input_Voltage1_PSU, shown as text.
    ''' </summary>
    Public Class Descriptor_Input_Voltage1_PSU : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' The label is Name_Input_Voltage1 but the description is
            ' Description_Secondary_Voltage. Descriptor_Input_Voltage2_PSU uses the same
            ' description text.
            MyBase.New(My.Resources.Strings.Name_Input_Voltage1, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Secondary_Voltage), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the member as stored. PropertyType is String, so the grid treats the result
            ' as text.
            Return CType(component, DALDARELReply).Input_Voltage1_PSU
        End Function
        ''' <summary>
        ''' True is what keeps this row display-only. SetValue does nothing, so turning this to
        ''' False would let edits appear to succeed without reaching DALDARELReply.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        ''' <summary>
        ''' SetValue is empty for this read-only row, so this descriptor never writes
        ''' Input_Voltage1_PSU.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub
        ''' <summary>
        ''' False leaves the read-only voltage row in normal font, because no default is reported to
        ''' compare against.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Same as Descriptor_Input_Voltage1_PSU but for Input_Voltage2_PSU, down to the shared
    ''' Description_Secondary_Voltage text.
    ''' </summary>
    Public Class Descriptor_Input_Voltage2_PSU : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_Input_Voltage2, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Secondary_Voltage), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads Input_Voltage2_PSU with no Try, so a wrong component type throws here.
            Return CType(component, DALDARELReply).Input_Voltage2_PSU
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(String)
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
    ''' Read-only row for PSU_Output_1, typed PSU_Output. The rows for PSU_Output_2 to PSU_Output_4
    ''' follow the same pattern.
    ''' </summary>
    Public Class Descriptor_PSU_Output_1 : Inherits ComponentModel.PropertyDescriptor
        Sub New(rev As String, category As String)
            ' Name and description are the fixed text "PSU Output 1", not resource strings, so
            ' unlike most rows in this file this label is the same in every UI language.
            MyBase.New("PSU Output 1", _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute("PSU Output 1"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        ''' <summary>
        ''' Read-only rows still report CanResetValue False, so the grid shows neither Reset nor an
        ''' editor for them.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The grid gets the PSU_Output object itself, and how it is shown depends on the
            ' converter that the grid finds for PSU_Output.
            Return CType(component, DALDARELReply).PSU_Output_1
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(PSU_Output)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        ''' <summary>
        ''' Empty SetValue together with IsReadOnly True: the row is shown but never written through
        ''' this descriptor.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_PSU_Output_2 : Inherits ComponentModel.PropertyDescriptor
        Sub New(rev As String, category As String)
            ' The 2 in this literal and the 2 in PSU_Output_2 below must agree. Both are typed out
            ' by hand, and nothing ties them together.
            MyBase.New("PSU Output 2", _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute("PSU Output 2"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).PSU_Output_2
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(PSU_Output)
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
    ''' Third PSU output row: the same read-only shape, bound to PSU_Output_3 with the literal label
    ''' "PSU Output 3".
    ''' </summary>
    Public Class Descriptor_PSU_Output_3 : Inherits ComponentModel.PropertyDescriptor
        Sub New(rev As String, category As String)
            MyBase.New("PSU Output 3", _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute("PSU Output 3"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).PSU_Output_3
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(PSU_Output)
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
    ''' Fourth PSU output row, bound to PSU_Output_4 with the literal label "PSU Output 4".
    ''' </summary>
    Public Class Descriptor_PSU_Output_4 : Inherits ComponentModel.PropertyDescriptor
        Sub New(rev As String, category As String)
            MyBase.New("PSU Output 4", _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute("PSU Output 4"), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).PSU_Output_4
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(PSU_Output)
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
    ''' Editable row for OverCurrent_OffTime_PSU, the only descriptor in the PSU Detail region whose
    ''' IsReadOnly is False.
    ''' </summary>
    Public Class Descriptor_OverCurrent_OffTime_PSU : Inherits ComponentModel.PropertyDescriptor
        ''' <summary>
        ''' Only category is taken; the label and description are the off-time resource strings.
        ''' </summary>
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_OverCurrent_OffTime_PSU, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_OverCurrent_OffTime_PSU), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The Try turns any failure in the cast or the member read into Nothing, so the grid
            ' shows an empty value instead of an exception. Example: an object that is not a
            ' DALDARELReply returns Nothing here, while SetValue below would still throw.
            Try
                Return CType(component, DALDARELReply).OverCurrent_OffTime_PSU
            Catch ex As Exception
                ' Nothing also stands for a failed read, so an empty row does not show whether the
                ' member itself was empty or the read failed.
                Return Nothing
            End Try
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' Off_Time drives the editor and converter. SetValue stores the grid's result in
                ' OverCurrent_OffTime_PSU with no conversion written.
                Return GetType(Off_Time)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' This write has no Try, so a bad component or value throws to the grid, unlike
            ' GetValue.
            CType(component, DALDARELReply).OverCurrent_OffTime_PSU = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region
#Region "PortDetail"
    ''' <summary>
    ''' First of the PortDetail rows: binds MPRMProfile, with the same fall-back-to-Nothing GetValue
    ''' as the off-time row.
    ''' </summary>
    Public Class Descriptor_MPRMProfile : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_MPRMProfile, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRMProfile), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' As in the off-time row, a failed cast or read returns Nothing rather than throwing.
            Try
                Return CType(component, DALDARELReply).MPRMProfile
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(MPRMProfile)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid's MPRMProfile value is assigned directly. Without a Try, a wrong component
            ' throws here even though GetValue would have returned Nothing.
            CType(component, DALDARELReply).MPRMProfile = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Reads MG2Profile but takes its label and description from the MPRMProfile strings, as
    ''' Descriptor_MG1Profile does. Changing those resource strings changes all three rows.
    ''' </summary>
    Public Class Descriptor_MG2Profile : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_MPRMProfile, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRMProfile), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Return CType(component, DALDARELReply).MG2Profile
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(MG2Profile)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' MG2Profile takes the grid value as given; the Try in GetValue does not cover this
            ' write.
            CType(component, DALDARELReply).MG2Profile = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same shape as Descriptor_MG2Profile, bound to MG1Profile and typed MG1Profile.
    ''' </summary>
    Public Class Descriptor_MG1Profile : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_MPRMProfile, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_MPRMProfile), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Return CType(component, DALDARELReply).MG1Profile
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(MG1Profile)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' MG1Profile takes the grid value as given; only the read path has the Try.
            CType(component, DALDARELReply).MG1Profile = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Editable Byte row for Remote_Timeout. Its write path converts explicitly with CByte rather
    ''' than assigning the Object.
    ''' </summary>
    Public Class Descriptor_Remote_Timeout : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_Remote_Timeout, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Remote_Timeout), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        ''' <summary>
        ''' No reset for the timeout, so the only way to change Remote_Timeout through the grid is
        ''' SetValue with a value that passes CByte.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The value is returned as stored. PropertyType Byte makes the grid parse the typed
            ' text into a Byte before SetValue is called.
            Return CType(component, DALDARELReply).Remote_Timeout
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' Byte limits grid input to 0 through 255. Text such as 300 fails in the grid's
                ' Byte converter and never reaches SetValue.
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte converts the Object to Byte: a Byte passes through, the string "12" becomes
            ' 12, 2.5 rounds to the even value 2, Nothing becomes 0, and a value above 255 or
            ' below 0 raises OverflowException before Remote_Timeout changes.
            CType(component, DALDARELReply).Remote_Timeout = CByte(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Remote_IP is edited as free text with a String type, so the grid accepts any characters for
    ''' it.
    ''' </summary>
    Public Class Descriptor_Remote_IP : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_Remote_IP, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Remote_IP), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).Remote_IP
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        ''' <summary>
        ''' CStr(Nothing) gives Nothing, so a Nothing from the grid is stored as Nothing in
        ''' Remote_IP rather than as empty text.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CStr turns the grid's Object into text before it is stored on DALDARELReply.
            CType(component, DALDARELReply).Remote_IP = CStr(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Slow_DMX is shown and edited as text, handled the same way as Remote_IP.
    ''' </summary>
    Public Class Descriptor_Slow_DMX : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_Slow_DMX, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Slow_DMX), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).Slow_DMX
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' String makes the grid offer a plain text box, and that text goes through CStr in
                ' SetValue.
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELReply).Slow_DMX = CStr(value)
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Filter_config uses a type of its own name as PropertyType, and so does its partner
    ''' Filter_config_en, instead of the anaus and onoff pair the other settings use.
    ''' </summary>
    Public Class Descriptor_Filter_config : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            MyBase.New(My.Resources.Strings.Name_Filter_config, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Filter_config), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).Filter_config
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                Return GetType(Filter_config)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Filter_config receives the value as the grid returns it from the Filter_config
            ' editor.
            CType(component, DALDARELReply).Filter_config = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    Public Class Descriptor_Filter_config_en : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' Shares Name_Filter_config with Descriptor_Filter_config and
            ' Descriptor_FilterEna_MG2; the last one appends " Ports" to both of its strings.
            MyBase.New(My.Resources.Strings.Name_Filter_config, _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_Filter_config), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELReply).Filter_config_en
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' Filter_config_en is the one _en partner not typed onoff, so its editor differs
                ' from the other _en rows.
                Return GetType(Filter_config_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, DALDARELReply).Filter_config_en = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Row for FilterEna_MG2, labelled from the Filter_config strings with " Ports" appended.
    ''' </summary>
    Public Class Descriptor_FilterEna_MG2 : Inherits ComponentModel.PropertyDescriptor
        Sub New(category As String)
            ' Example: if Name_Filter_config resolves to text F, the Name is F, a space and Ports,
            ' so this row's label differs from the plain Filter_config rows.
            MyBase.New((My.Resources.Strings.Name_Filter_config & " " & "Ports"), _
                       New Attribute() {ComponentModel.CategoryAttribute.Data, _
                                        New ComponentModel.RefreshPropertiesAttribute(ComponentModel.RefreshProperties.All), _
                                        New ComponentModel.DescriptionAttribute((My.Resources.Strings.Description_Filter_config & " " & "Ports")), _
                                        New System.ComponentModel.CategoryAttribute(category)})
        End Sub
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property
        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns FilterEna_MG2 with no Try, so a wrong component type throws here.
            Return CType(component, DALDARELReply).FilterEna_MG2
        End Function
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property PropertyType As System.Type
            Get
                ' The FilterEna_MG2 type drives the grid editor here, and SetValue hands its value
                ' to DALDARELReply without a check.
                Return GetType(FilterEna_MG2)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' FilterEna_MG2 is replaced by the grid's value, and RefreshProperties.All then makes
            ' the grid read every row again, including the Filter_config rows.
            CType(component, DALDARELReply).FilterEna_MG2 = value
        End Sub
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region

End Class
End Namespace
