' Exposes the fields of DALDARELDimReply to a property grid through hand-written
' PropertyDescriptor subclasses nested in the class, which is the kind of object
' ICustomTypeDescriptor.GetProperties hands out. Each descriptor casts the component to
' DALDARELDimReply in GetValue and SetValue, then reads or writes one member, or one indexed entry
' of DimmerReply, RelayReply, DimmerReplyWM or OptionRelay. Editable descriptors take a myserv
' flag at construction that decides IsReadOnly, and some of them also check it in SetValue. The
' measurement and reply descriptors report read-only unconditionally. The descriptors return False
' from CanResetValue and ShouldSerializeValue, so the grid offers no reset and designers persist
' no value.
Imports System.ComponentModel

Namespace Protocol
Partial Public Class DALDARELDimReply
    Implements ICustomTypeDescriptor

    Partial Class Descriptor_Err_Inv
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Returning False keeps the grid's Reset command disabled for this row, which matches the
        ''' empty ResetValue below.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' GetValue and SetValue cast component to DALDARELDimReply, so any other object raises
        ''' InvalidCastException.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        ''' <summary>
        ''' Err_Inv is shown as text: the byte is formatted by StringModule.Hexx and prefixed with
        ''' "0x". SetValue parses the same form back by taking what follows the first x.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return "0x" & StringModule.Hexx(CType(component, DALDARELDimReply).Err_Inv)
        End Function

        ''' <summary>
        ''' Editability follows the myserv flag. When it is False the grid offers no editor, and
        ''' SetValue below also ignores writes, so a change to one of these should be mirrored in
        ''' the other.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        ''' <summary>
        ''' The type is String rather than Byte because the grid edits the hex text that GetValue
        ''' produces. Conversion back to a byte happens in SetValue, not through a type converter.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        ''' <summary>
        ''' Left empty: with CanResetValue returning False there is no default to restore.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ''' <summary>
        ''' Parses text of the form "0x" plus hex digits into the Err_Inv byte, and only when myserv
        ''' is True. The part after the first x is read with Val on "&amp;H" plus the digits and is
        ''' range-checked before any write. For example, "0x1A" gives 26 and stores 26, while
        ''' "0x1FF" gives 511 and is rejected.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv Then
                ' The current byte is saved first so that every rejection path can put Err_Inv
                ' back to it before throwing. The component is therefore left as it was before the
                ' call.
                Dim save As Byte = CType(component, DALDARELDimReply).Err_Inv
                ' First range check. Mid starts right after the first x. When the text has no x,
                ' InStr returns 0 and Mid starts at character 1, so the whole text is read as hex
                ' at this point.
                If Val("&H" + Mid(value, InStr(value, "x") + 1)) > 255 Then
                    CType(component, DALDARELDimReply).Err_Inv = save
                    ' The exception carries the property's display name as parameter name and the
                    ' rejected text as actual value. Its message is the resource text followed by
                    ' the allowed range 0x00..0xFF.
                    Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Inv, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                End If
                Try
                    ' Second check, on the token after the first x as split out by Split. Text
                    ' without an x has no element 1, so the index raises an exception and control
                    ' moves to the Catch block; a failing CByte conversion ends up there as well.
                    If CByte(Val("&H" + value.Split(CChar("x"))(1))) < 0 Or CByte(Val("&H" + value.Split(CChar("x"))(1))) > 255 Then
                        CType(component, DALDARELDimReply).Err_Inv = save
                        Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Inv, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                    End If
                    CType(component, DALDARELDimReply).Err_Inv = CByte(Val("&H" + value.Split(CChar("x"))(1)))
                Catch ex As Exception
                    ' In the Catch block, text without an x is rejected at once, and OrElse stops
                    ' before the Split index is evaluated again. For example, "12" passes the
                    ' first check as hex 18 but ends here with ArgumentOutOfRangeException.
                    If InStr(value, "x") = 0 OrElse Val("&H" + value.Split(CChar("x"))(1)) < 0 OrElse Val("&H" + value.Split(CChar("x"))(1)) > 255 Then
                        CType(component, DALDARELDimReply).Err_Inv = save
                        Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_Dim_Err_Inv, value, My.Resources.Strings.Str_Erlaubte_Werte & "0x00..0xFF")
                    End If
                    ' Reached only when an x is present and the hex part lies within 0..255. This
                    ' fallback converts the whole text with Val rather than the part after the x.
                    CType(component, DALDARELDimReply).Err_Inv = CByte(Val(value))
                End Try
            End If
        End Sub

        ''' <summary>
        ''' False means designers never write this value out, so the grid never shows it in bold as
        ''' a changed value.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Editable descriptor for Channel_Max_Current. The grid shows it as text, and the text is
    ''' converted to a byte on write.
    ''' </summary>
    Class Descriptor_Channel_Max_Current
        Inherits PropertyDescriptor
        ''' <summary>
        ''' Set once in the constructor. It drives IsReadOnly and gates SetValue, so an instance
        ''' built with serv False can never change the component.
        ''' </summary>
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            ' RefreshProperties.All makes the grid re-query every row after this value changes.
            ' The caller's category comes after CategoryAttribute.Data in the array, and
            ' attributes with the same TypeId are reduced to the later one, so the caller's
            ' category groups the row.
            MyBase.New(My.Resources.Strings.Name_Dim_Channel_Max_Current, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Channel_Max_Current), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        ''' <summary>
        ''' Returns the member unconverted; the declared String type only guides how the grid edits
        ''' it.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Channel_Max_Current
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv = True Then
                ' CByte converts the edited text. "12" becomes 12, text above 255 such as "300"
                ' raises OverflowException, and non-numeric text raises InvalidCastException, so
                ' nothing is written in those two cases.
                CType(component, DALDARELDimReply).Channel_Max_Current = CByte(value)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Editable descriptor whose PropertyType is anaus. The grid therefore uses whatever converter
    ''' and editor that type declares instead of free text.
    ''' </summary>
    Class Descriptor_Current_Offset_Calibration
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            ' Built like the other editable descriptors: fixed name and description resources,
            ' refresh of all rows, and the caller's category.
            MyBase.New(My.Resources.Strings.Name_Dim_Current_Offset_Calibration, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Current_Offset_Calibration), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the anaus value stored on the component for the grid to format.
            Return CType(component, DALDARELDimReply).Current_Offset_Calibration
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Declaring anaus here decides which converter the grid asks for the list of
                ' choices and for parsing typed input.
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv = True Then
                ' The value handed back must be an anaus or convertible to it. Otherwise CType
                ' raises InvalidCastException before the assignment, leaving the member unchanged.
                CType(component, DALDARELDimReply).Current_Offset_Calibration = CType(value, anaus)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Shares its name and description resources with Descriptor_Current_Offset_Calibration. The
    ''' two rows differ in the member they read, Current_Offset_Calibration_en, and in their type,
    ''' onoff, rather than in their label.
    ''' </summary>
    Class Descriptor_Current_Offset_Calibration_en
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_Dim_Current_Offset_Calibration, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Current_Offset_Calibration), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the onoff member directly; the grid formats it through that type's converter.
            Return CType(component, DALDARELDimReply).Current_Offset_Calibration_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            If myserv = True Then
                ' Writes only when myserv is True, and the CType to onoff fails with
                ' InvalidCastException for an incompatible value.
                CType(component, DALDARELDimReply).Current_Offset_Calibration_en = CType(value, onoff)
            End If
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Int32 descriptor for SyncTime. IsReadOnly follows myserv, but SetValue below does not check
    ''' it. The flag therefore only decides whether the grid offers editing, and a direct call to
    ''' SetValue changes SyncTime even when myserv is False.
    ''' </summary>
    Class Descriptor_SyncTime
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            ' Category, refresh behaviour and myserv handling match the other editable descriptors
            ' in this class.
            MyBase.New(My.Resources.Strings.Name_SyncTime, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_SyncTime), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).SyncTime
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' For an Int32 PropertyType the grid normally supplies an Int32 already. Any other
            ' input goes through VB conversion and fails with InvalidCastException or
            ' OverflowException before the write.
            CType(component, DALDARELDimReply).SyncTime = CType(value, Int32)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern as Descriptor_SyncTime, applied to JitterTime: myserv affects IsReadOnly only.
    ''' </summary>
    Class Descriptor_JitterTime
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_JitterTime, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_JitterTime), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).JitterTime
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unconditional write; myserv is not consulted here.
            CType(component, DALDARELDimReply).JitterTime = CType(value, Int32)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern as Descriptor_SyncTime, applied to BypassTime.
    ''' </summary>
    Class Descriptor_BypassTime
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_BypassTime, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_BypassTime), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).BypassTime
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unconditional write, as in the other Int32 timing descriptors.
            CType(component, DALDARELDimReply).BypassTime = CType(value, Int32)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same pattern as Descriptor_SyncTime, applied to BypassLevel, again typed Int32.
    ''' </summary>
    Class Descriptor_BypassLevel
        Inherits PropertyDescriptor
        Dim myserv As Boolean

        Public Sub New(ByVal category As String, ByVal serv As Boolean)
            MyBase.New(My.Resources.Strings.Name_BypassLevel, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_BypassLevel), New CategoryAttribute(category)})
            myserv = serv
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).BypassLevel
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If myserv = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Int32)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unconditional write; a value that cannot be converted to Int32 throws before the
            ' member changes.
            CType(component, DALDARELDimReply).BypassLevel = CType(value, Int32)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Line_Voltage1
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Read-only measurement descriptor. IsReadOnly is always True and SetValue and ResetValue
        ''' do nothing, so the shown value changes only when the DALDARELDimReply itself is updated. The
        ''' "L1" suffix appended to the shared resource name gives each phase its own property name.
        ''' </summary>
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Voltage & "L1", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L1"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Line_Voltage1
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L2 counterpart of Descriptor_Line_Voltage1; only the suffix and the member read
    ''' differ.
    ''' </summary>
    Class Descriptor_Line_Voltage2
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Voltage & "L2", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L2"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns Line_Voltage2 as stored; nothing can be written back through this
            ' descriptor.
            Return CType(component, DALDARELDimReply).Line_Voltage2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L3 counterpart of Descriptor_Line_Voltage1.
    ''' </summary>
    Class Descriptor_Line_Voltage3
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Voltage & "L3", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L3"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Line_Voltage3
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Read-only line frequency for phase L1. The row name is the shared Name_Dim_Line_Freq
    ''' resource plus an "L1" suffix, so the three frequency rows get distinct names.
    ''' </summary>
    Class Descriptor_Line_Freq1
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Freq & "L1", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L1"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Read directly from the component; the empty SetValue and fixed IsReadOnly keep the
            ' grid from editing it.
            Return CType(component, DALDARELDimReply).Line_Freq1
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L2 counterpart of Descriptor_Line_Freq1.
    ''' </summary>
    Class Descriptor_Line_Freq2
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Freq & "L2", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L2"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Line_Freq2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L3 counterpart of Descriptor_Line_Freq1.
    ''' </summary>
    Class Descriptor_Line_Freq3
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Line_Freq & "L3", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Line_Voltage & "L3"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Line_Freq3
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Read-only input current for phase L1, named with the shared Name_Dim_Input_Current resource
    ''' plus "L1".
    ''' </summary>
    Class Descriptor_Input_Current1
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Input_Current & "L1", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Input_Current & "L1"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns Input_Current1 unchanged; refreshing the grid is what brings a newer reading
            ' into view.
            Return CType(component, DALDARELDimReply).Input_Current1
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L2 counterpart of Descriptor_Input_Current1.
    ''' </summary>
    Class Descriptor_Input_Current2
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Input_Current & "L2", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Input_Current & "L2"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Input_Current2
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Phase L3 counterpart of Descriptor_Input_Current1.
    ''' </summary>
    Class Descriptor_Input_Current3
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Input_Current & "L3", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Input_Current & "L3"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Input_Current3
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Labels Input_Current4 with the "L1+L2+L3" suffix. The value is read as stored and is not
    ''' computed here from the three phase currents.
    ''' </summary>
    Class Descriptor_Input_Current4
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Dim_Input_Current & "L1+L2+L3", New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_Input_Current & "L1+L2+L3"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, DALDARELDimReply).Input_Current4
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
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
    ''' Read-only row for one entry of DimmerReply. The index given at construction selects the
    ''' entry, so several instances with different nr values can list several channels, each under
    ''' its own name.
    ''' </summary>
    Class Descriptor_DimmerReply
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Index into DimmerReply, copied unchanged from nr. No range check is made here; GetValue
        ''' passes it straight to DimmerReply.
        ''' </summary>
        Dim valnumber As Short
        Dim nrstring As String

        Public Sub New(ByVal name As String, ByVal nr As Short)
            ' The category is fixed as "1. Dimmer Setup" rather than passed in. Its leading number
            ' sorts it ahead of "2. Option Relay Setup" when the grid orders categories
            ' alphabetically.
            MyBase.New(name, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_DimmerReply), New CategoryAttribute("1. Dimmer Setup")})
            valnumber = nr
        End Sub

        ''' <summary>
        ''' Browsable(False) applies to this property of the descriptor object itself, not to the
        ''' grid row that the descriptor produces.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Number As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The reply channel is returned as DALDARELDimReplyChan and is never written through this
            ' descriptor, because SetValue is empty and IsReadOnly is always True.
            Return CType(component, DALDARELDimReply).DimmerReply(Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Declaring DALDARELDimReplyChan lets the grid use whatever converter and editor
                ' that type provides for the channel value.
                Return GetType(DALDARELDimReplyChan)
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
    ''' Same layout as Descriptor_DimmerReply, but GetValue indexes RelayReply. It reuses the dimmer
    ''' reply description resource and the "1. Dimmer Setup" category.
    ''' </summary>
    Class Descriptor_RelayReply
        Inherits PropertyDescriptor
        Dim valnumber As Short
        Dim nrstring As String

        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_DimmerReply), New CategoryAttribute("1. Dimmer Setup")})
            valnumber = nr
        End Sub

        <Browsable(False)>
        Public ReadOnly Property Number As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the RelayReply entry at Number. The reported type is DALDARELDimReplyChan,
            ' as for the dimmer replies.
            Return CType(component, DALDARELDimReply).RelayReply(Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DALDARELDimReplyChan)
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
    ''' Same layout as Descriptor_DimmerReply, except that GetValue reads DimmerReplyWM at the given
    ''' index.
    ''' </summary>
    Class Descriptor_DimmerReplyWM
        Inherits PropertyDescriptor

        Dim valnumber As Short
        Dim nrstring As String

        Public Sub New(ByVal name As String, ByVal nr As Short)
            MyBase.New(name, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_DimmerReply), New CategoryAttribute("1. Dimmer Setup")})
            valnumber = nr
        End Sub

        <Browsable(False)>
        Public ReadOnly Property Number As Short
            Get
                Return valnumber
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Number is passed unchanged as the index, so the numbering matches whatever the
            ' caller supplied as nr.
            Return CType(component, DALDARELDimReply).DimmerReplyWM(Number)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DALDARELDimReplyChan)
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

    Partial Class Descriptor_OptionRelay
        Inherits PropertyDescriptor

        Dim valnumber As Short
        Dim nrstring As String

        ''' <summary>
        ''' Takes the relay number as text. The text appears in the display name, and through
        ''' Val(nr) - 1 it becomes the zero-based index, so "1" maps to 0 and "4" to 3. Text with no
        ''' leading digits gives Val 0 and therefore index -1.
        ''' </summary>
        Public Sub New(ByVal nr As String)
            ' The fixed "2. Option Relay Setup" category places these rows after the "1. Dimmer
            ' Setup" group in an alphabetically sorted grid.
            MyBase.New("Optional NonDim Relay " & nr, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Dim_OptionRelay), New CategoryAttribute("2. Option Relay Setup")})
            valnumber = CShort(Val(nr) - 1)
        End Sub

        ''' <summary>
        ''' Zero-based index, one less than the number shown in the display name.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Number As Short
            Get
                Return valnumber
            End Get
        End Property

        ''' <summary>
        ''' No reset is offered, as for the other descriptors in this class.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELDimReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the OptionRelay entry at the zero-based Number computed in the constructor.
            Return CType(component, DALDARELDimReply).OptionRelay(Number)
        End Function
    End Class

End Class
End Namespace
