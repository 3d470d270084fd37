' Fills a CheckedListBox with the public static fields of an enum property type, checks those
' named in the current value, and turns the checked entries back into an integer. SetData must run
' first, because it stores the enum type that GetValue reads. Fields with bits outside the mask
' are left out, and so are fields named "none" or "off". The list is visible only when the enum
' carries FlagsAttribute.
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Partial Public Class MergeEnumEditor

	''' <summary>
	''' Placeholder type until SetData stores the edited property's type.
	''' </summary>
	Private m_type As Type = System.Type.Missing.GetType
	Private m_editorService As IWindowsFormsEditorService = Nothing
	Private m_bNoFire As Boolean = False
	Private m_bFlag As Boolean = False

	Sub New()

		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()


	End Sub

	Private Class MergeEnumItemData
		Private m_name As String
		Property name() As String
			Get
				Return m_name
			End Get
			Set(ByVal Value As String)
				m_name = Value
			End Set
		End Property

		Sub New()
		End Sub

		Sub New(ByVal name As String)
			m_name = name
		End Sub

		Public Overrides Function ToString() As String
			Return m_name
		End Function
	End Class

	Public Sub SetData(ByVal context As ITypeDescriptorContext, ByVal editorService As IWindowsFormsEditorService, ByVal value As Object, ByVal mask As Byte)

		m_editorService = editorService
		m_type = context.PropertyDescriptor.PropertyType
		' Only attributes declared directly on the enum count, because inherit is False.
		If context.PropertyDescriptor.PropertyType.GetCustomAttributes(GetType(FlagsAttribute), False).Length > 0 Then m_bFlag = True
		Me.CheckedListBox1.Visible = m_bFlag

		'enumの型とそれが持つフィールドを取得
		Me.CheckedListBox1.Items.Clear()
		With Me.CheckedListBox1
			Dim fis As FieldInfo() = m_type.GetFields(BindingFlags.Static Or BindingFlags.Public)
			Dim cv As TypeConverter = TypeDescriptor.GetConverter(m_type)

			m_bNoFire = True

			' Format "G" joins the names of combined flags with commas, so "Read, Write" splits
			' into "Read" and " Write", and the space is trimmed below.
			Dim current_value As String = System.Enum.Format(m_type, value, "G")
			Dim delim As Char(), vals As String()
			ReDim delim(0)
			delim(0) = ","c

			vals = current_value.ToString.Split(delim, StringSplitOptions.RemoveEmptyEntries)

			For Each fi As FieldInfo In fis
				Dim field_value = CByte(fi.GetValue(""))
				' A field is kept only if all its bits lie inside the mask: with mask 3, value 2
				' gives 2 And 3 = 2 and is kept, while value 6 gives 2 and is skipped.
				Dim masked_value = field_value And mask
				If field_value = masked_value Then
				Else
					Continue For
				End If
				Dim ischecked As Boolean = False
				For Each current_item In vals
					Dim cmp_val = current_item.Trim
					If String.Compare(fi.Name, cmp_val, True) = 0 Then
						' The name match ignores case, but only exactly lowercase "none" or "off"
						' stays unchecked.
						If cmp_val = "none" Or cmp_val = "off" Then
							ischecked = False
						Else
							ischecked = True
						End If
					End If
				Next
				Dim name As String = fi.Name

				Dim idas() As DescriptionAttribute
				idas = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

				' The visible text is the trimmed Description when there is one, else the field
				' name, and GetValue matches on this same text.
				If idas.Length > 0 Then
					If Not name.Equals("none") And Not name.Equals("off") Then
						.Items.Add(idas(0).Description.Trim, ischecked)
					End If
				Else
					If Not name.Equals("none") And Not name.Equals("off") Then
						.Items.Add(name, ischecked)
					End If
				End If
			Next

			' This selects the first listed item, if any. The mask or the none/off rule may have
			' filtered out every field.
			If .Items.Count > 0 Then .SetSelected(0, True)
		End With
	End Sub

	''' <summary>
	''' Returns 0 when nothing is checked, and the inner loop starts at index 1, so the first field
	''' from GetFields is never matched.
	''' </summary>
	Public Function GetValue() As Integer
		'チェックされているラジオボタンのテキスト（≒FieldInfo.Name）から
		'ビット表現のintを返す
		GetValue = 0

		Dim fis As FieldInfo() = m_type.GetFields()

		Dim current_item As Object
		For Each current_item In CheckedListBox1.CheckedItems
			Dim flag As String = CType(current_item, String)
			'コントロールのテキストと一致するフィールドについて
			'その値をOR演算
			For i As Integer = 1 To fis.Length - 1
				Dim fi As FieldInfo = fis(i)

				Dim idas() As DescriptionAttribute
				idas = CType(fi.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
				' The Description is tried before the name, and Exit For keeps only the first
				' matching field for each checked entry.
				If idas.Length > 0 AndAlso idas(0).Description.Trim = flag.Trim Then
					GetValue = GetValue Or CInt(fi.GetValue(fi.Name))
					Exit For
				End If
				If fi.Name = flag Then
					GetValue = GetValue Or CInt(fi.GetValue(fi.Name))
					Exit For
				End If
			Next
		Next

	End Function

End Class
