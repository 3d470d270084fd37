' Decodes three counters from a raw byte buffer (a running time in seconds and two start counts,
' read at offsets 360, 364 and 368 through Mainform.MakeInt32) and shows them read-only in a
' property browser. Implementing ICustomTypeDescriptor lets GetProperties hand TypeDescriptor
' three nested PropertyDescriptor classes in place of the reflected properties. Each descriptor
' gets this instance through GetPropertyOwner and reads it through the public read-only
' properties. Running time is shown as a formatted string, and the two start counts as Int64.
Imports System.ComponentModel
Imports System.Text

Namespace Protocol
<TypeConverter(GetType(VTPropertyTypeConverter))> _
<Serializable()> _
    Public Class CountersInfo
        Implements ICustomTypeDescriptor

        ''' <summary>
        ''' Holds the decoded values that every property getter and descriptor reads; it is public,
        ''' so code that assigns it directly changes what is shown without touching the buffer.
        ''' </summary>
        Public valCountersInfo As DALDAREL_CountersInfo
        ''' <summary>
        ''' The array is 1501 bytes long and starts zero-filled; the parameterless constructor
        ''' decodes from it in that state.
        ''' </summary>
        Private data(0 To 1500) As Byte

        ''' <summary>
        ''' Running time is set directly to zero, while both start counts are decoded from the still
        ''' untouched buffer.
        ''' </summary>
        Sub New()
            valCountersInfo.valRunning_Time = TimeSpan.FromSeconds(0)
            valCountersInfo.valPowerOn_Starts = Mainform.MakeInt32(data, 364)
            valCountersInfo.valFailed_Starts = Mainform.MakeInt32(data, 368)
        End Sub

        ''' <summary>
        ''' Keeps the caller's array by reference rather than copying it, and decodes every counter
        ''' once here, so later changes to the array do not reach the counters; offsets 360 to 368
        ''' must lie inside daten.
        ''' </summary>
        Sub New(daten() As Byte)
            data = daten
            Dim Encoder As Encoding = Encoding.ASCII

            ' The 32-bit value at offset 360 is read as a count of seconds.
            valCountersInfo.valRunning_Time = TimeSpan.FromSeconds(Mainform.MakeInt32(data, 360))
            valCountersInfo.valPowerOn_Starts = Mainform.MakeInt32(data, 364)
            valCountersInfo.valFailed_Starts = Mainform.MakeInt32(data, 368)
        End Sub


        <Description("")> _
        <Category("4. Allgemeine Anzeigen")> _
        <Browsable(True)> _
        Public ReadOnly Property Running_Time As System.TimeSpan
            Get
                Return valCountersInfo.valRunning_Time
            End Get
        End Property

        <Description("")> _
        <Category("4. Allgemeine Anzeigen")> _
        <Browsable(True)> _
        Public ReadOnly Property PowerON_Starts As Int64
            Get
                Return valCountersInfo.valPowerOn_Starts
            End Get
        End Property

        <Description("")> _
        <Category("4. Allgemeine Anzeigen")> _
        <Browsable(True)> _
        Public ReadOnly Property Failed_Starts As Int64
            Get
                Return valCountersInfo.valFailed_Starts
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Nothing
        End Function


        ''' <summary>
        ''' Each forwarding call passes True for noCustomTypeDesc, so TypeDescriptor uses the
        ''' default reflection-based answer instead of calling back into this instance and
        ''' recursing.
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

        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            ' Forwards with no attribute filter; the overload below ignores its filter anyway, so
            ' both overloads return the same set.
            Return GetProperties(Nothing)
        End Function

        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            ' A new collection with new descriptor instances is built on every call, in the order
            ' power-on starts, failed starts, running time.
            Dim col As New PropertyDescriptorCollection(Nothing)

            col.Add(New Descriptor_PowerON_Starts)
            col.Add(New Descriptor_Failed_Starts)
            col.Add(New Descriptor_Running_Time)

            Return col
        End Function
        ''' <summary>
        ''' Returning this instance for any descriptor makes it the component that each descriptor's
        ''' GetValue receives.
        ''' </summary>
        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function


        ''' <summary>
        ''' Presents Running_Time as a string, with its display name, description and category taken
        ''' from resource strings.
        ''' </summary>
        Public Class Descriptor_Running_Time
            Inherits PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Running_Time, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(My.Resources.Strings.Description_Running_Time), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType As System.Type
                Get
                    Return GetType(CountersInfo)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' TimeSpan.ToString gives "[d.]hh:mm:ss", so the day count picks the format: 3725
                ' s gives "01:02:05" unchanged, and 90000 s gives "1.01:00:00", whose part after
                ' the dot, "01:00:00", is joined to "1" and Str_Tag.
                Select Case DirectCast(component, CountersInfo).Running_Time.Days
                    Case 0
                        Return DirectCast(component, CountersInfo).Running_Time.ToString

                    Case 1
                        ' Index 1 of the split is the time of day; because the span comes from
                        ' whole seconds there is no fractional part and no second dot.
                        Return DirectCast(component, CountersInfo).Running_Time.Days.ToString & My.Resources.Strings.Str_Tag & DirectCast(component, CountersInfo).Running_Time.ToString.Split(New Char() {"."c})(1)
                    ' Day counts above one use the plural resource Str_Tage; 180000 s becomes "2"
                    ' followed by Str_Tage and "02:00:00".
                    Case Else
                        Return DirectCast(component, CountersInfo).Running_Time.Days.ToString & My.Resources.Strings.Str_Tage & DirectCast(component, CountersInfo).Running_Time.ToString.Split(New Char() {"."c})(1)
                End Select

            End Function

            ''' <summary>
            ''' Together with the empty SetValue and ResetValue, this keeps the browser from editing
            ''' the value.
            ''' </summary>
            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return True
                End Get
            End Property

            ''' <summary>
            ''' Reports String because GetValue returns formatted text, not the TimeSpan itself.
            ''' </summary>
            Public Overrides ReadOnly Property PropertyType As System.Type
                Get
                    Return GetType(String)
                End Get
            End Property

            Public Overrides Sub ResetValue(ByVal component As Object)

            End Sub

            Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            End Sub

            ''' <summary>
            ''' Returning False tells designers there is nothing to persist for this value.
            ''' </summary>
            Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Presents PowerON_Starts as a read-only Int64 under resource-based name, description and
        ''' category.
        ''' </summary>
        Public Class Descriptor_PowerON_Starts
            Inherits PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_PowerOn_Starts, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(My.Resources.Strings.Description_PowerOn_Starts), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType As System.Type
                Get
                    Return GetType(CountersInfo)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' The boxed Int64 holds a value decoded from 32 bits and then widened.
                Return DirectCast(component, CountersInfo).PowerON_Starts
            End Function

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As System.Type
                Get
                    Return GetType(Int64)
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
        ''' Presents Failed_Starts in the same way as the power-on descriptor, read from offset 368.
        ''' </summary>
        Public Class Descriptor_Failed_Starts
            Inherits PropertyDescriptor
            Public Sub New()
                MyBase.New(My.Resources.Strings.Name_Failed_Starts, New Attribute() {CategoryAttribute.Data, New DescriptionAttribute(My.Resources.Strings.Description_Failed_Starts), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})
            End Sub

            Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
                Return False
            End Function

            Public Overrides ReadOnly Property ComponentType As System.Type
                Get
                    Return GetType(CountersInfo)
                End Get
            End Property

            Public Overrides Function GetValue(ByVal component As Object) As Object
                ' Reads through the public property of whichever CountersInfo is passed in; a
                ' component of any other type makes DirectCast throw.
                Return DirectCast(component, CountersInfo).Failed_Starts
            End Function

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As System.Type
                Get
                    Return GetType(Int64)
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
        ''' Stores the decoded counters; the start counts are Int64 fields, but they only ever
        ''' receive 32-bit decodes from the constructors.
        ''' </summary>
        <Serializable()> _
        Public Structure DALDAREL_CountersInfo
            Public valPowerOn_Starts As Int64
            Public valFailed_Starts As Int64
            ''' <summary>
            ''' Filled by TimeSpan.FromSeconds, so it never has a fractional-second part.
            ''' </summary>
            Public valRunning_Time As TimeSpan
        End Structure
    End Class
End Namespace
