' Lets a user edit an enum-typed property through a checked list. SetData must run first: it takes
' the property's type from the descriptor context, fills CheckedListBox1 with the enum's members
' and checks those present in the current value. GetValue then turns the checked entries back into
' a bit mask by ORing the matching fields' values. The list is shown only when the enum carries
' FlagsAttribute, and members named exactly none or off are left out.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Reflection

Public Class EnumEditor

    ''' <summary>
    ''' A placeholder until SetData stores the edited property's type here; GetValue reflects over
    ''' whatever this holds.
    ''' </summary>
    Private m_type As Type = Type.Missing.GetType()                          '// the underlying enum type
    Private m_editorService As IWindowsFormsEditorService = Nothing
    Private m_bNoFire As Boolean = False
    Private m_bFlag As Boolean = False

    Private Class EnumItemData
        Private m_name As String
        Public Property name() As String
            Get
                Return m_name
            End Get
            Set(ByVal Value As String)
                m_name = Value
            End Set
        End Property

        Public Sub New()

        End Sub

        Public Sub New(ByVal name As String)

            m_name = name
        End Sub

        Public Overrides Function ToString() As String
            Return m_name
        End Function


    End Class

    Public Sub SetData(ByVal context As ITypeDescriptorContext, ByVal editorService As IWindowsFormsEditorService, ByVal value As Object)

        m_editorService = editorService

        m_type = context.PropertyDescriptor.PropertyType

        If (context.PropertyDescriptor.PropertyType.GetCustomAttributes(GetType(FlagsAttribute), False).Length > 0) Then
            m_bFlag = True
        End If

        CheckedListBox1.Visible = m_bFlag

        CheckedListBox1.Items.Clear()

        With CheckedListBox1
            Dim fields As FieldInfo() = m_type.GetFields(BindingFlags.Static Or BindingFlags.[Public])
            Dim converter As TypeConverter = TypeDescriptor.GetConverter(m_type)

            m_bNoFire = True

            ' Format with "G" gives member names, comma-separated for combined flags; e.g. Read Or
            ' Write gives "Read, Write", which splits into "Read" and " Write" before trimming.
            Dim enumVal As String = [Enum].Format(m_type, value, "G")

            Dim vals As String() = enumVal.ToString().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

            For Each field As FieldInfo In fields
                Dim b As Boolean = False
                For Each val As String In vals
                    Dim val2 As String = val.Trim()

                    ' A field is checked when any formatted name matches it, ignoring case; a
                    ' match on none or off leaves it unchecked.
                    If [String].Compare(field.Name, val2, True) = 0 Then
                        If val2 = "none" Or val2 = "off" Then
                            b = False
                        Else
                            b = True
                        End If

                    End If
                Next
                Dim fn As String = field.Name
                ' The trimmed text of the first DescriptionAttribute becomes the entry text in
                ' place of the field name, and GetValue matches entries against that same trimmed
                ' text.
                Dim d As DescriptionAttribute() = DirectCast(field.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())

                If (d.Length > 0) Then
                    If (fn.Equals("none") = False And fn.Equals("off") = False) Then
                        .Items.Add(d(0).Description.Trim(), b)
                    End If
                Else
                    If (fn.Equals("none") = False And fn.Equals("off") = False) Then
                        .Items.Add(fn, b)
                    End If
                End If

            Next

            .SetSelected(0, True)
        End With

    End Sub

    Public Function GetValue() As Long
        Dim mask As Long = CType(0, Long)
        Dim types As FieldInfo() = m_type.GetFields()

        For Each item As Object In CheckedListBox1.CheckedItems
            Dim itemName As String = DirectCast(item, String)
            ' The scan starts at index 1, so the first field GetFields returns is never matched. A
            ' field matches by its trimmed description or else by its exact name, and only the
            ' first match per entry is ORed in.
            For fi As Integer = 1 To types.Length - 1
                Dim field As FieldInfo = types(fi)
                Dim attr As DescriptionAttribute() = DirectCast(field.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
                If attr.Length > 0 AndAlso attr(0).Description.Trim() = itemName.Trim() Then

                    ' The argument is ignored for static fields, so this reads the member's value;
                    ' e.g. checked entries worth 1 and 4 give a mask of 5.
                    Dim val As Object = field.GetValue(field.Name)
                    mask = mask Or CLng(field.GetValue(field.Name))

                    Exit For
                End If
                If field.Name = itemName Then
                    mask = mask Or CType(field.GetValue(field.Name), Long)
                    Exit For
                End If
            Next
        Next
        Return mask
    End Function

End Class
