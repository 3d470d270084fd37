' Converts enum values to and from the text of their DescriptionAttribute, for use wherever a
' TypeConverter is consulted. Each class keeps the enum type it was built for in MyType. Its
' ConvertTo and ConvertFrom overrides call shared helpers: GetEnumDescription turns a value or
' member name into text, and GetEnumValue turns text back into a value. GetEnumValue handles
' comma-separated flag combinations by matching each part. EnumDescriptionConverter2 repeats the
' same lookups, but when text matches no member it reads the text as a hexadecimal number, and it
' writes other values as 0x-prefixed hex.
Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Globalization

Namespace Protocol

    ''' <summary>
    ''' Maps enum members to their description text in both directions, and throws when a single
    ''' name matches nothing.
    ''' </summary>
    Public Class EnumDescriptionConverter
        Inherits EnumConverter

        ''' <summary>
        ''' Set once in the constructor. The string-based lookups use it because they receive no
        ''' enum value to take the type from.
        ''' </summary>
        Protected MyType As Type

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
            MyType = type
        End Sub

        ''' <summary>
        ''' Returns the description of a single member, or, for a flag combination, the descriptions
        ''' of its parts joined by commas. A member without a description appears under its own
        ''' name.
        ''' </summary>
        Public Shared Function GetEnumDescription(ByVal value As [Enum]) As String
            Dim fieldInfo As FieldInfo = value.GetType().GetField(value.ToString())

            Dim attributes As DescriptionAttribute()

            Dim description As String

            ' A flag combination's ToString is a list such as A, B that matches no field, so each
            ' part is looked up on its own. With A described as Alpha and B as Beta, the text
            ' builds as " Alpha, Beta," and is trimmed to "Alpha, Beta". A value that ToString
            ' renders as a bare number comes back as that number.
            If fieldInfo Is Nothing Then
                Dim parts As String() =
                        value.ToString().Split(New Char(0) {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim description2 As String = String.Empty

                For Each enumstr As String In parts
                    Dim subfieldInfo As FieldInfo
                    Dim subattributes As DescriptionAttribute()

                    subfieldInfo = value.GetType().GetField(enumstr.Trim())
                    If subfieldInfo Is Nothing Then
                        description2 += " " + enumstr + ","
                        Continue For
                    End If

                    subattributes = DirectCast(subfieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False),
                                        DescriptionAttribute())

                    If subattributes.Length > 0 Then
                        description2 += " " + subattributes(0).Description + ","
                    Else
                        description2 += " " + enumstr + ","
                    End If
                Next

                description2 = description2.TrimStart(" ")
                description2 = description2.TrimEnd(",")
                Return description2
            Else
                attributes = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
                If attributes.Length > 0 Then
                    Return attributes(0).Description
                Else
                    description = value.ToString()
                    Return value.ToString()
                End If
            End If
        End Function

        ''' <summary>
        ''' Looks up a member by name. An unknown name, or a name without a description, is returned
        ''' unchanged.
        ''' </summary>
        Public Shared Function GetEnumDescription(ByVal value As Type, ByVal name As String) As String
            Dim fieldInfo As FieldInfo = value.GetField(name)

            If fieldInfo Is Nothing Then
                Return name
            End If

            Dim attributes As DescriptionAttribute() = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attributes.Length > 0 Then
                Return attributes(0).Description
            Else
                Return name
            End If
        End Function

        ''' <summary>
        ''' Turns description text or member names back into a value. A single part must match a
        ''' literal field by trimmed description or by exact name, or ArgumentException is thrown.
        ''' With several parts, each is matched on its own and the values are ORed together, and
        ''' unmatched parts are ignored.
        ''' </summary>
        Public Shared Function GetEnumValue(ByVal value As Type, ByVal description As String) As Object
            Dim retvalue As Integer = 0
            Dim parts As String() =
               description.ToString().Split(New Char(0) {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim fields As FieldInfo() = value.GetFields()
            ' Empty text splits into no parts and skips both branches, so the result is 0.
            If parts.Length = 1 Then
                For index As Integer = 0 To fields.Length - 1
                    Dim fi As FieldInfo = fields(index)

                    ' IsLiteral keeps only the enum's named constants and skips the instance field
                    ' that holds an enum's underlying value.
                    If Not fi.IsLiteral Then
                        Continue For
                    End If


                    Dim tmp As Object = fi.GetValue(description)

                    Dim attributes As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                    If attributes.Length > 0 AndAlso attributes(0).Description.Trim = description.Trim Then
                        ' GetValue on a constant field ignores its argument and returns the member
                        ' as a boxed enum value.
                        Return fi.GetValue(fi.Name)
                    End If
                    If fi.Name = description Then
                        Return fi.GetValue(fi.Name)
                    End If
                Next
                Throw New ArgumentException(description)
            ElseIf parts.Length > 1 Then
                For Each strpart As String In parts
                    For index As Integer = 0 To fields.Length - 1
                        Dim fi As FieldInfo = fields(index)

                        If Not fi.IsLiteral Then
                            Continue For
                        End If


                        Dim tmp As Object = fi.GetValue(description)

                        Dim attributes As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                        If attributes.Length > 0 AndAlso attributes(0).Description.Trim = strpart.Trim Then
                            ' The result is an Integer built by OR, so "Alpha, Beta" with A = 1
                            ' and B = 2 gives 3. It is returned as an Integer rather than as the
                            ' enum type.
                            retvalue = retvalue Or CInt(fi.GetValue(fi.Name))
                            Exit For
                        End If
                        If fi.Name = strpart.Trim Then
                            retvalue = retvalue Or CInt(fi.GetValue(fi.Name))
                            Exit For
                        End If
                    Next
                Next
            End If
            Return retvalue
        End Function

        ''' <summary>
        ''' For String targets, an enum value goes through the value overload, and a string is
        ''' treated as a member name. EnumConverter handles every other case.
        ''' </summary>
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As [Object], ByVal destinationType As Type) As [Object]
            If destinationType Is GetType(String) Then
                If TypeOf value Is [Enum] Then
                    Return EnumDescriptionConverter.GetEnumDescription(CType(value, [Enum]))
                Else
                    If TypeOf value Is String Then
                        Return EnumDescriptionConverter.GetEnumDescription(MyType, CStr(value))
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        ''' <summary>
        ''' Strings are parsed through GetEnumValue. An enum value passed here becomes its
        ''' description string rather than a value.
        ''' </summary>
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As [Object]) As [Object]
            If TypeOf value Is String Then
                Return (EnumDescriptionConverter.GetEnumValue(MyType, CStr(value)))
            Else
                If TypeOf value Is [Enum] Then
                    Return (EnumDescriptionConverter.GetEnumDescription(CType(value, [Enum])))
                Else
                    Return (MyBase.ConvertFrom(context, culture, value))
                End If
            End If
        End Function

    End Class

    ''' <summary>
    ''' Same description mapping as EnumDescriptionConverter, plus a hexadecimal text form for
    ''' values that no description or member name covers.
    ''' </summary>
    Public Class EnumDescriptionConverter2
        Inherits EnumConverter

        Protected MyType As Type

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
            MyType = type
        End Sub

        Public Shared Function GetEnumDescription(ByVal value As [Enum]) As String
            Dim fieldInfo As FieldInfo = value.GetType().GetField(value.ToString())

            Dim attributes As DescriptionAttribute()

            Dim description As String

            If fieldInfo Is Nothing Then
                Dim parts As String() =
                        value.ToString().Split(New Char(0) {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim description2 As String = String.Empty

                For Each enumstr As String In parts
                    Dim subfieldInfo As FieldInfo
                    Dim subattributes As DescriptionAttribute()

                    subfieldInfo = value.GetType().GetField(enumstr.Trim())
                    If subfieldInfo Is Nothing Then
                        description2 += " " + enumstr + ","
                        Continue For
                    End If

                    subattributes = DirectCast(subfieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False),
                                        DescriptionAttribute())

                    If subattributes.Length > 0 Then
                        description2 += " " + subattributes(0).Description + ","
                    Else
                        description2 += " " + enumstr + ","
                    End If
                Next

                description2 = description2.TrimStart(" ")
                description2 = description2.TrimEnd(",")
                Return description2
            Else
                attributes = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
                If attributes.Length > 0 Then
                    Return attributes(0).Description
                Else
                    description = value.ToString()
                    Return value.ToString()
                End If
            End If
        End Function

        Public Shared Function GetEnumDescription(ByVal value As Type, ByVal name As String) As String
            Dim fieldInfo As FieldInfo = value.GetField(name)

            If fieldInfo Is Nothing Then
                Return name
            End If

            Dim attributes As DescriptionAttribute() = DirectCast(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attributes.Length > 0 Then
                Return attributes(0).Description
            Else
                Return name
            End If
        End Function

        ''' <summary>
        ''' Any failure, including the ArgumentException for an unmatched single part, returns the
        ''' input text itself. ConvertFrom treats a String result as the sign that no member
        ''' matched.
        ''' </summary>
        Public Shared Function GetEnumValue(ByVal value As Type, ByVal description As String) As Object
            Dim retvalue As Integer = 0
            Dim parts As String() =
               description.ToString().Split(New Char(0) {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim fields As FieldInfo() = value.GetFields()
            Try
                If parts.Length = 1 Then
                    For index As Integer = 0 To fields.Length - 1
                        Dim fi As FieldInfo = fields(index)

                        If Not fi.IsLiteral Then
                            Continue For
                        End If


                        Dim tmp As Object = fi.GetValue(description)

                        Dim attributes As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                        If attributes.Length > 0 AndAlso attributes(0).Description.Trim = description.Trim Then
                            Return fi.GetValue(fi.Name)
                        End If
                        If fi.Name = description Then
                            Return fi.GetValue(fi.Name)
                        End If
                    Next
                    Throw New ArgumentException(description)
                ElseIf parts.Length > 1 Then
                    For Each strpart As String In parts
                        For index As Integer = 0 To fields.Length - 1
                            Dim fi As FieldInfo = fields(index)

                            If Not fi.IsLiteral Then
                                Continue For
                            End If


                            Dim tmp As Object = fi.GetValue(description)

                            Dim attributes As DescriptionAttribute() = DirectCast(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                            If attributes.Length > 0 AndAlso attributes(0).Description.Trim = strpart.Trim Then
                                retvalue = retvalue Or CLng(fi.GetValue(fi.Name))
                                Exit For
                            End If
                            If fi.Name = strpart.Trim Then
                                retvalue = retvalue Or CLng(fi.GetValue(fi.Name))
                                Exit For
                            End If
                        Next
                    Next
                End If
                Return retvalue
            Catch ex As Exception
                Return description
            End Try

        End Function

        ''' <summary>
        ''' Enum values and member names become description text, as in EnumDescriptionConverter.
        ''' Any other value going to a string is written as 0x-prefixed hex.
        ''' </summary>
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As [Object], ByVal destinationType As Type) As [Object]
            If destinationType Is GetType(String) Then
                If TypeOf value Is [Enum] Then
                    Return EnumDescriptionConverter2.GetEnumDescription(CType(value, [Enum]))
                Else
                    If TypeOf value Is String Then
                        Return EnumDescriptionConverter2.GetEnumDescription(MyType, CStr(value))
                    End If
                End If
            End If
            ' EnumConverter handles non-string targets.
            If destinationType IsNot GetType(String) Then Return MyBase.ConvertTo(context, culture, value, destinationType)
            ' This is reached when the target is String and the value is neither an enum nor a
            ' string. Negative values are taken as unsigned 32-bit, so -1 becomes 4294967295.
            If (value < 0) Then value = 4294967296L + CLng(value)
            Return "0x" + StringModule.Hexxxxxxxx(value)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As [Object]) As [Object]
            If TypeOf value Is String Then
                ' A result that is not a String means the text matched a description or a member
                ' name.
                Dim retVal As Object = EnumDescriptionConverter2.GetEnumValue(MyType, CStr(value))
                If Not TypeOf retVal Is String Then Return retVal
                ' Only a lowercase 0x prefix is stripped, and at most the first eight hex digits
                ' are kept, so 0x12345678AB is read as 12345678.
                If (CStr(value).StartsWith("0x")) Then value = CStr(value).Substring(2)
                If (CStr(value).Length > 8) Then value = CStr(value).Substring(0, 8)

                ' The parsed number becomes a value of the enum type. For example, "0x1A" becomes
                ' 26.
                Dim hexnumber As Long = "&H" + value
                Return ([Enum].ToObject(MyType, hexnumber))
            Else
                ' An enum value is turned into its description string, as in
                ' EnumDescriptionConverter.
                If TypeOf value Is [Enum] Then
                    Return (EnumDescriptionConverter2.GetEnumDescription(CType(value, [Enum])))
                Else
                    Return (MyBase.ConvertFrom(context, culture, value))
                End If
            End If
        End Function

    End Class

End Namespace
