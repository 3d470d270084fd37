' Maps enum values to and from the text of their DescriptionAttribute, so a type-descriptor host
' can show and accept descriptions instead of member names. ConvertTo sends enum values and member
' names to the GetEnumDescription overloads. ConvertFrom sends text to GetEnumValue, and only if
' that returns a String does it try to read the text as hex. The enum type given to the
' constructor is kept in MyType and used for every lookup by name.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Globalization
Namespace Protocol
	Public Class EnumDescriptionConverter3
		Inherits EnumConverter
		''' <summary>
		''' Enum type given to the constructor, used when only a name or text is available, not an
		''' enum instance.
		''' </summary>
		Protected MyType As Type
		
		Public Sub New(type As Type)
			MyBase.New(type)
			MyType = type
		End Sub
		
		Public Overloads Shared Function GetEnumDescription(value As [Enum]) As String
			Dim info As FieldInfo = value.GetType().GetField(value.ToString())
			Dim au As DescriptionAttribute()
			Dim ObjectDescription As String
			
			' No field matches when ToString gives a flags list such as "Read, Write" or a plain
			' number for an undefined value, so each comma-separated part is looked up on its own.
			If info Is Nothing Then
				Dim Kindexte() As String = value.ToString().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
				Dim VAL As String = String.Empty
				Dim retv As DescriptionAttribute()
				For Each Vlixte As String In Kindexte
					info = value.GetType().GetField(Vlixte.Trim())
					If info Is Nothing
						VAL &= " " & Vlixte & ","
					Else
						retv = TryCast(info.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
						If retv.Length > 0
							VAL &= " " & retv(0).Description & ","
						Else
							VAL &= " " & Vlixte & ","
						End If
					End If
				Next
				' With descriptions "R" and "W", the parts build " R, W,", and trimming the
				' leading space and trailing comma gives "R, W".
				VAL = VAL.TrimStart(" "c)
				VAL = VAL.TrimEnd(","c)
				Return VAL
			Else
				' A single named member: its first description wins, otherwise the member name is
				' returned.
				au = TryCast(info.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
				If au.Length > 0 Then
					Return au(0).Description
				Else
					ObjectDescription = value.ToString()
					Return value.ToString()
				End If
			End If
		End Function 'GetEnumDescription
		''' <summary>
		''' Looks up a member by exact name; an unknown name or a member with no description comes
		''' back unchanged.
		''' </summary>
		Public Overloads Shared Function GetEnumDescription(value As Type, name As String) As String
			Dim info As FieldInfo = value.GetField(name)
			
			If info Is Nothing Then
				Return name
			End If
			Dim au As DescriptionAttribute() = TryCast(info.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
			
			If au.Length > 0 Then
				Return au(0).Description
			Else
				Return name
			End If
		End Function 'GetEnumDescription
		''' <summary>
		''' Returns the matching member value, an Integer for a comma list, or the original text
		''' when one part matches nothing. Callers check for a String result to spot that case.
		''' </summary>
		Public Shared Function GetEnumValue(value As Type, description As String) As Object
			Dim vret As Integer = 0
			Dim Kindexte() As String = description.ToString().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
			Dim FieldsInfoEnums() As FieldInfo = value.GetFields()
			Dim info As FieldInfo
			Dim r() As FieldInfo = FieldsInfoEnums
			Dim i As Integer
			Dim attributes As DescriptionAttribute()
			Try
				' A single part must match a member's trimmed description or its exact name, or
				' the ArgumentException sends control to the Catch.
				If Kindexte.Length = 1
					For i = 0 To r.Length - 1
						If r(i).IsLiteral Then
							info = r(i)
							Dim probe As Object = info.GetValue(description)
							attributes = TryCast(info.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
							If attributes.Length > 0
								If attributes(0).Description.Trim() = description.Trim()
									Return info.GetValue(info.Name)
								End If
							End If
							If info.Name = description
								Return info.GetValue(info.Name)
							End If
						End If
					Next
					'Termine avec une erreure
					Throw New ArgumentException(description)
				ElseIf Kindexte.Length > 1
					' Each part is ORed in from the first member whose description or name
					' matches. Parts that match nothing are skipped, so "Read, Bogus" gives just
					' Read's value.
					For Each Vlixte As String In Kindexte
						For i = 0 To r.Length - 1
							If r(i).IsLiteral Then
								info = r(i)
								Dim probe As Object = info.GetValue(description)
								attributes = TryCast(info.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
								If attributes.Length > 0
									If attributes(0).Description.Trim() = Vlixte.Trim()
										vret = vret Or CLng(info.GetValue(info.Name))
										Exit For
									End If
								End If
								If info.Name = Vlixte.Trim()
									vret = vret Or CLng(info.GetValue(info.Name))
									Exit For
								End If
							End If
						Next
					Next
				End If
				' Reached with 0 when the text holds only commas, since no part survives the
				' split.
				Return vret
			Catch ex As Exception
				' Any failure, including the no-match throw above, returns the input text instead
				' of a value.
				Return description
			End Try
		End Function 'GetEnumValue
		
		Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
			If destinationType Is GetType(String) Then
				If TypeOf value Is [Enum] Then
					Return GetEnumDescription(DirectCast(value, [Enum]))
				ElseIf TypeOf value Is String Then
					Return GetEnumDescription(MyType,DirectCast(value, String))
				End If
			End If
			' Only non-enum, non-string values going to String get past this line.
			If destinationType IsNot GetType(String) Then Return MyBase.ConvertTo(context, culture, value, destinationType)
			' A negative value gets 2^32 added, and only its low byte is then passed to Hexx. For
			' example, -1 becomes 4294967295, and And &HFF gives 255.
			If value < 0
				value = 4294967296 + CLng(value)
			End If
			' Pop as a Byte Val to force creation of 2 characters hex string. Otherwise, larger values will show more than 2 hex chars 
			Return "0x" & Hexx(CByte(CLng(value) And &HFF))
			
		End Function 'ConvertTo
		''' <summary>
		''' Description or name lookup comes first; hex parsing is only tried when that lookup
		''' fails.
		''' </summary>
		Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
			If TypeOf value Is String Then
				Dim retVal As Object = GetEnumValue(MyType, CStr(value))
				If Not TypeOf retVal Is String Then
					Return retVal
				End If
				' Convert back from HexString
				' Remove the 0x prefix
				If CStr(value).StartsWith("0x")
					' Only a lowercase "0x" prefix is stripped, so "0X1F" fails the parse below.
					value = CStr(value).Substring(2)
				End If
				' Only the first 8 hex digits are kept, so "0x123456789" is parsed as "12345678".
				If CStr(value).Length > 8
					value = CStr(value).Substring(0,8)
				End If
				
				' The hex text becomes a Long, so "0x1F" gives 31, which is returned as the
				' enum value.
				Dim tempVal As Long
				If Long.TryParse(CStr(value), NumberStyles.HexNumber, CultureInfo.InvariantCulture, tempVal) Then
					retVal = [Enum].ToObject(MyType, tempVal)
				End If
				' If the hex parse fails, this is still the unchanged text returned by
				' GetEnumValue.
				return  retVal
			
			ElseIf TypeOf value Is [Enum] Then
				' An enum given here comes back as its description text, not as a value.
				Return GetEnumDescription(DirectCast(value, [Enum]))
			End If
			Return MyBase.ConvertFrom(context, culture, value)
		End Function 'ConvertFrom
	End Class
End Namespace
