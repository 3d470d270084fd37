' Holds the transfer settings for one parameter set so a property grid can edit them, and parses
' received DMX packets. Uebernahme implements ICustomTypeDescriptor, so GetProperties returns its
' own PropertyDescriptor subclasses instead of reflected properties. Each descriptor reads and
' writes through a public property of the component. Those setters enforce value ranges, restore
' the previous value and throw ArgumentOutOfRangeException on bad input. RefreshProperties.All on
' every descriptor makes the grid reload all entries after an edit, so the parameter set name and
' the read-only state of the start and spacing fields follow other changes. ArtDMX copies the
' header fields and 512 channel bytes out of a buffer laid out as an Art-Net ArtDmx packet.
Imports System.Text


Namespace Protocol
''' <summary>
''' Editable settings for two output groups, DMX1 (Str_Fixtures category) and DMX2 (Str_Zusatzkreise
''' category), plus the selected parameter set, whose DMX2 count and name come from the LSSRCReply
''' given at construction.
''' </summary>
Public Class Uebernahme
    Implements System.ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' Kept within 0..9 by Paramset_Nr, and that range selects one of SlavePrnSet_1 to
    ''' SlavePrnSet_10.
    ''' </summary>
    Dim valParamset_nr As Short
    Dim valParamset_name As String
    ''' <summary>
    ''' Holds the same buffer selection as valDMX1_Out_en under a second enum type; the setters of
    ''' DMX1_Out and DMX1_Out_en each write both fields.
    ''' </summary>
    Dim valDMX1_Out As Patch_Buf
    Dim valDMX1_Out_en As Patch_Buf_en
    Dim valDMX1_Start As Integer
    Dim valDMX1_Abstand As Integer
    Dim valDMX2_Out As Patch_Buf
    Dim valDMX2_Out_en As Patch_Buf_en
    Dim valDMX2_Start As Integer
    Dim valDMX2_Abstand As Integer
    Dim valDMX2_Len As Integer
    Dim valTelescope_number As Integer
    Dim valTelescope_diag As Integer
    ''' <summary>
    ''' Taken from the selected parameter set; DMX2_Len accepts at most this value minus 5.
    ''' </summary>
    Dim valDMX2_Count As Integer
    ''' <summary>
    ''' The Start and Abstand descriptors read this flag from the instance in Mainform.RCParameter,
    ''' not from the component being edited.
    ''' </summary>
    Dim valfixrw As Boolean = False         'RW für Startadresse und Abstand für DMX1
    Dim valzusatzrw As Boolean = False      'RW für Startadresse und Abstand für DMX2
    Dim valOnlyDataExchange As Boolean = True
    ''' <summary>
    ''' Kept so that a later change of Paramset_Nr can reload the DMX2 count and name from the same
    ''' reply.
    ''' </summary>
    Private reply As LSSRCReply
    ''' <summary>
    ''' Sets the defaults and reads parameter set 0 from lssrcreply. The reply is dereferenced here,
    ''' so passing Nothing throws a NullReferenceException.
    ''' </summary>
    Sub New(ByVal lssrcreply As LSSRCReply)
        reply = lssrcreply
        valParamset_nr = 0                                 'Nummer des Parametersets
        valDMX1_Out = Patch_Buf.Buffer1                    'ausgewählter Buffer (Default = Buffer1)
        valDMX1_Out_en = Patch_Buf_en.Buffer1
        valDMX1_Start = 1                                  'Startadresse (Default = 1)
        valDMX1_Abstand = 0                                'Kanalabstand (Default = 0)
        valDMX2_Out = Patch_Buf.Buffer2                    'ausgewählter Buffer (Default = Buffer2)
        valDMX2_Out_en = Patch_Buf_en.Buffer2
        valDMX2_Start = 1                                  'Startadresse (Default = 1)
        valDMX2_Len = 0                                    'Länge = Anzahl der anzusteuernden Slaves (Default = 0)
        ' valParamset_nr was set to 0 just above, so construction loads count and name from
        ' SlavePrnSet_1; the same mapping is repeated in the Paramset_Nr setter.
        Select Case valParamset_nr
            Case 0
                valDMX2_Count = lssrcreply.SlavePrnSet_1.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_1.SlaveName    'Parametersetname
            Case 1
                valDMX2_Count = lssrcreply.SlavePrnSet_2.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_2.SlaveName    'Parametersetname
            Case 2
                valDMX2_Count = lssrcreply.SlavePrnSet_3.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_3.SlaveName    'Parametersetname
            Case 3
                valDMX2_Count = lssrcreply.SlavePrnSet_4.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_4.SlaveName    'Parametersetname
            Case 4
                valDMX2_Count = lssrcreply.SlavePrnSet_5.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_5.SlaveName    'Parametersetname
            Case 5
                valDMX2_Count = lssrcreply.SlavePrnSet_6.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_6.SlaveName    'Parametersetname
            Case 6
                valDMX2_Count = lssrcreply.SlavePrnSet_7.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_7.SlaveName    'Parametersetname
            Case 7
                valDMX2_Count = lssrcreply.SlavePrnSet_8.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_8.SlaveName    'Parametersetname
            Case 8
                valDMX2_Count = lssrcreply.SlavePrnSet_9.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_9.SlaveName    'Parametersetname
            Case 9
                valDMX2_Count = lssrcreply.SlavePrnSet_10.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                valParamset_name = lssrcreply.SlavePrnSet_10.SlaveName    'Parametersetname
        End Select
    End Sub

    ''' <summary>
    ''' Grid entry for the DMX1 buffer as a Patch_Buf, used when the program language is German. It
    ''' shares its display name with Descriptor_DMX1_Out_en, and both end up writing the same two
    ''' fields.
    ''' </summary>
    Public Class Descriptor_DMX1_Out
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' The display name comes from resources. RefreshProperties.All tells the grid to
            ' re-query every property after this one changes.
            MyBase.New(My.Resources.Strings.Str_DMX_Puffer, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Fixtures)})
        End Sub

        ''' <summary>
        ''' Together with the empty ResetValue and the False from ShouldSerializeValue, this means
        ''' the grid offers no reset and never marks the value as changed from a default.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        ''' <summary>
        ''' The component is always this Uebernahme, because GetPropertyOwner returns Me; any other
        ''' object would make the cast throw InvalidCastException.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX1_Out
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Patch_Buf)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid passes an Object, and it converts implicitly to Patch_Buf. The DMX1_Out
            ' setter then mirrors the value into the _en field.
            CType(component, Uebernahme).DMX1_Out = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English-language variant of the DMX1 buffer entry. It is typed as Patch_Buf_en but reads and
    ''' writes the same selection as Descriptor_DMX1_Out.
    ''' </summary>
    Public Class Descriptor_DMX1_Out_en
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_DMX_Puffer, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Fixtures)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX1_Out_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Patch_Buf_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX1_Out_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry for the DMX1 start address. It can be edited only while FixRW is True on
    ''' Mainform.RCParameter.
    ''' </summary>
    Public Class Descriptor_DMX1_Start
        Inherits System.ComponentModel.PropertyDescriptor
        Dim ueber As Uebernahme
        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_DMX_Startadresse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Fixtures)})
            ' Captured once per descriptor. GetProperties creates new descriptors on every call,
            ' so a replaced Mainform.RCParameter is picked up the next time the grid asks for
            ' properties. If RCParameter is Nothing, IsReadOnly throws.
            ueber = Mainform.RCParameter
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX1_Start
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' Inverts the flag: FixRW False makes the field read-only, and True makes it
                ' editable.
                If ueber.FixRW = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' A value outside 1..512 makes the DMX1_Start setter throw after it restores the old
            ' value, and the exception propagates out of SetValue.
            CType(component, Uebernahme).DMX1_Start = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' German-language entry for the DMX2 buffer. It is tagged Str_Zusatzkreise and writes both
    ''' DMX2 buffer fields through DMX2_Out.
    ''' </summary>
    Public Class Descriptor_DMX2_Out
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_DMX_Puffer, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Zusatzkreise)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX2_Out
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Patch_Buf)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX2_Out = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' English-language counterpart of Descriptor_DMX2_Out. It is typed as Patch_Buf_en and backed
    ''' by the same selection.
    ''' </summary>
    Public Class Descriptor_DMX2_Out_en
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_DMX_Puffer, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Zusatzkreise)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX2_Out_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Patch_Buf_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX2_Out_en = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry for the DMX2 start address. Its editability follows ZusatzRW on
    ''' Mainform.RCParameter, the same way the DMX1 entry follows FixRW.
    ''' </summary>
    Public Class Descriptor_DMX2_Start
        Inherits System.ComponentModel.PropertyDescriptor
        Dim ueber As Uebernahme
        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_DMX_Startadresse, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Zusatzkreise)})
            ueber = Mainform.RCParameter
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX2_Start
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' ZusatzRW False makes the field read-only.
                If ueber.ZusatzRW = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX2_Start = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry for the number of DMX2 slaves. It is always editable, but its allowed range
    ''' depends on the selected parameter set.
    ''' </summary>
    Public Class Descriptor_DMX2_Len
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_Anzahl, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Zusatzkreise)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX2_Len
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Values above the current valDMX2_Count minus 5 make the setter throw, so the
            ' accepted input changes whenever Paramset_Nr changes.
            CType(component, Uebernahme).DMX2_Len = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry for the DMX1 channel spacing. It is locked by FixRW exactly like the DMX1 start
    ''' address.
    ''' </summary>
    Public Class Descriptor_DMX1_Abstand
        Inherits System.ComponentModel.PropertyDescriptor
        Dim ueber As Uebernahme
        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_Abstand, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Fixtures)})
            ueber = Mainform.RCParameter
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX1_Abstand
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If ueber.FixRW = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX1_Abstand = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry for the DMX2 channel spacing. It is locked by ZusatzRW like the DMX2 start
    ''' address.
    ''' </summary>
    Public Class Descriptor_DMX2_Abstand
        Inherits System.ComponentModel.PropertyDescriptor
        Dim ueber As Uebernahme
        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_Abstand, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute(""), New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Zusatzkreise)})
            ueber = Mainform.RCParameter
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).DMX2_Abstand
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If ueber.ZusatzRW = True Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).DMX2_Abstand = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX1_Out() As Patch_Buf
        Get
            Return valDMX1_Out
        End Get
        Set(ByVal value As Patch_Buf)
            ' Writing either buffer property sets both fields, so the German and English
            ' descriptors show the same selection. The cross-type assignment converts by
            ' underlying numeric value.
            valDMX1_Out = value
            valDMX1_Out_en = value
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX1_Out_en() As Patch_Buf_en
        Get
            Return valDMX1_Out_en
        End Get
        Set(ByVal value As Patch_Buf_en)
            ' Mirror of the DMX1_Out setter for the Patch_Buf_en type.
            valDMX1_Out = value
            valDMX1_Out_en = value
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX1_Start() As Integer
        Get
            Return valDMX1_Start
        End Get
        Set(ByVal value As Integer)
            ' The pattern is to save the old value, assign, check, and on failure restore and
            ' throw. For example, 0 or 513 leaves the start address unchanged and raises an error
            ' whose message lists 1..512.
            Dim lValue As Short = valDMX1_Start
            valDMX1_Start = value
            If valDMX1_Start < 1 Or valDMX1_Start > 512 Then
                valDMX1_Start = lValue
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_DMX_Start, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..512")
            End If
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX2_Out() As Patch_Buf
        Get
            Return valDMX2_Out
        End Get
        Set(ByVal value As Patch_Buf)
            ' Keeps the two DMX2 buffer fields in step, as DMX1_Out does for DMX1.
            valDMX2_Out = value
            valDMX2_Out_en = value
        End Set
    End Property
    ''' <summary>
    ''' Typed counterpart used by Descriptor_DMX2_Out_en; its setter also writes both fields.
    ''' </summary>
    Public Property DMX2_Out_en() As Patch_Buf_en
        Get
            Return valDMX2_Out_en
        End Get
        Set(ByVal value As Patch_Buf_en)
            valDMX2_Out = value
            valDMX2_Out_en = value
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX2_Start() As Integer
        Get
            Return valDMX2_Start
        End Get
        Set(ByVal value As Integer)
            ' Same check as DMX1_Start. The DMX2 start address must lie in 1..512, and a rejected
            ' value leaves the previous one in place.
            Dim lValue As Short = valDMX2_Start
            valDMX2_Start = value
            If valDMX2_Start < 1 Or valDMX2_Start > 512 Then
                valDMX2_Start = lValue
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_DMX_Start, value, My.Resources.Strings.Str_Erlaubte_Werte & "1..512")
            End If
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX2_Len() As Integer
        Get
            Return valDMX2_Len
        End Get
        Set(ByVal value As Integer)
            ' The upper bound depends on the selected parameter set. With valDMX2_Count = 20 the
            ' accepted range is 0..15 and 16 throws. With a count below 5 the bound is negative,
            ' so every value, including 0, is rejected.
            Dim lValue As Short = valDMX2_Len
            valDMX2_Len = value
            If valDMX2_Len < 0 Or valDMX2_Len > valDMX2_Count - 5 Then
                valDMX2_Len = lValue
                ' The message is built from the current bound, so it shows, for example, "0..15"
                ' for a count of 20.
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Str_Anzahl, value, My.Resources.Strings.Str_Erlaubte_Werte & "0.." & (valDMX2_Count - 5).ToString)
            End If
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX1_Abstand() As Integer
        Get
            Return valDMX1_Abstand
        End Get
        Set(ByVal value As Integer)
            ' Unlike the start address, a spacing of 0 is accepted. The range is 0..512, with
            ' restore-and-throw on anything else.
            Dim lValue As Short = valDMX1_Abstand
            valDMX1_Abstand = value
            If valDMX1_Abstand < 0 Or valDMX1_Abstand > 512 Then
                valDMX1_Abstand = lValue
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Str_Abstand, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            End If
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property DMX2_Abstand() As Integer
        Get
            Return valDMX2_Abstand
        End Get
        Set(ByVal value As Integer)
            ' Same 0..512 rule for the DMX2 spacing.
            Dim lValue As Short = valDMX2_Abstand
            valDMX2_Abstand = value
            If valDMX2_Abstand < 0 Or valDMX2_Abstand > 512 Then
                valDMX2_Abstand = lValue
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Str_Abstand, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..512")
            End If
        End Set
    End Property

    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(True)> _
    Public Property Paramset_Nr() As Integer
        Get
            Return valParamset_nr
        End Get
        Set(ByVal value As Integer)
            ' Validated before the Select, so a rejected number throws before count and name are
            ' touched and they keep describing the previous set.
            Dim lValue As Short = valParamset_nr
            valParamset_nr = value
            If valParamset_nr < 0 Or valParamset_nr > 9 Then
                valParamset_nr = lValue
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Str_Parameterset_Nummer, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..9")
            End If
            ' Maps number n to SlavePrnSet_(n+1). For example, 3 loads DMX2_Count and SlaveName
            ' from SlavePrnSet_4. This is what the grid shows in the refreshed Paramset_Name
            ' entry.
            Select Case valParamset_nr
                Case 0
                    valDMX2_Count = reply.SlavePrnSet_1.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_1.SlaveName    'Parametersetname
                Case 1
                    valDMX2_Count = reply.SlavePrnSet_2.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_2.SlaveName    'Parametersetname
                Case 2
                    valDMX2_Count = reply.SlavePrnSet_3.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_3.SlaveName    'Parametersetname
                Case 3
                    valDMX2_Count = reply.SlavePrnSet_4.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_4.SlaveName    'Parametersetname
                Case 4
                    valDMX2_Count = reply.SlavePrnSet_5.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_5.SlaveName    'Parametersetname
                Case 5
                    valDMX2_Count = reply.SlavePrnSet_6.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_6.SlaveName    'Parametersetname
                Case 6
                    valDMX2_Count = reply.SlavePrnSet_7.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_7.SlaveName    'Parametersetname
                Case 7
                    valDMX2_Count = reply.SlavePrnSet_8.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_8.SlaveName    'Parametersetname
                Case 8
                    valDMX2_Count = reply.SlavePrnSet_9.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_9.SlaveName    'Parametersetname
                Case 9
                    valDMX2_Count = reply.SlavePrnSet_10.DMX2_Count      '--Lichtstimmungen pro Parameterset (Default = 0 / Max = 245)
                    valParamset_name = reply.SlavePrnSet_10.SlaveName    'Parametersetname
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Read-only. It changes only when the constructor or the Paramset_Nr setter loads a new name.
    ''' </summary>
    <System.ComponentModel.Description(""), _
      System.ComponentModel.Category(""), _
      System.ComponentModel.Browsable(True)> _
     Public ReadOnly Property Paramset_Name() As String
        Get
            Return valParamset_name
        End Get
    End Property
    ''' <summary>
    ''' Grid entry for the parameter set number. It has no group category, and RefreshProperties.All
    ''' makes the grid re-read the name after it changes.
    ''' </summary>
    Public Class Descriptor_Paramset_Nr
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_Parameterset_Nummer, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).Paramset_Nr
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Uebernahme).Paramset_Nr = value
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Grid entry showing the parameter set name. IsReadOnly is True and SetValue does nothing, so
    ''' the name can only follow Paramset_Nr.
    ''' </summary>
    Public Class Descriptor_Paramset_Name
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Str_Parameterset_Name, New Attribute() {System.ComponentModel.CategoryAttribute.Data, New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New System.ComponentModel.DescriptionAttribute("")})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(Uebernahme)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Uebernahme).Paramset_Name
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
    ''' Passing True as noCustomTypeDesc makes TypeDescriptor use reflected metadata rather than
    ''' call back into this ICustomTypeDescriptor, which would otherwise recurse. The other standard
    ''' members below use the same pattern.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Forwards to the filtered overload with Nothing, which ignores the filter anyway.
    ''' </summary>
    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return Me.GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Builds a fresh collection of nine descriptors on each call and ignores the attributes
    ''' argument. The property grid therefore sees only these entries, not the reflected public
    ''' properties such as FixRW.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pds As System.ComponentModel.PropertyDescriptorCollection = New System.ComponentModel.PropertyDescriptorCollection(Nothing)
        pds.Add(New Descriptor_Paramset_Nr)
        pds.Add(New Descriptor_Paramset_Name)
        ' Only one of each buffer descriptor pair is added, chosen by the program language, so the
        ' grid shows a single buffer entry per DMX group.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            pds.Add(New Descriptor_DMX1_Out)
            pds.Add(New Descriptor_DMX2_Out)
        Else
            pds.Add(New Descriptor_DMX1_Out_en)
            pds.Add(New Descriptor_DMX2_Out_en)
        End If
        pds.Add(New Descriptor_DMX1_Start)
        pds.Add(New Descriptor_DMX1_Abstand)
        pds.Add(New Descriptor_DMX2_Start)
        pds.Add(New Descriptor_DMX2_Abstand)
        pds.Add(New Descriptor_DMX2_Len)
        Return pds
    End Function

    ''' <summary>
    ''' Every descriptor therefore receives this instance as its component in GetValue and SetValue.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' Unlocks DMX1_Start and DMX1_Abstand in the grid when True. Descriptors read it on
    ''' Mainform.RCParameter each time the grid asks for IsReadOnly.
    ''' </summary>
    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(False)> _
    Public Property FixRW() As Boolean
        Get
            Return valfixrw
        End Get
        Set(ByVal value As Boolean)
            valfixrw = value
        End Set
    End Property
    ''' <summary>
    ''' Unlocks DMX2_Start and DMX2_Abstand in the same way.
    ''' </summary>
    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(False)> _
    Public Property ZusatzRW() As Boolean
        Get
            Return valzusatzrw
        End Get
        Set(ByVal value As Boolean)
            valzusatzrw = value
        End Set
    End Property
    ''' <summary>
    ''' Plain flag, True by default. It is not among the descriptors returned by GetProperties, so
    ''' the grid does not show it.
    ''' </summary>
    <System.ComponentModel.Description(""), _
     System.ComponentModel.Category(""), _
     System.ComponentModel.Browsable(False)> _
    Public Property OnlyDataExchange() As Boolean
        Get
            Return valOnlyDataExchange
        End Get
        Set(ByVal value As Boolean)
            valOnlyDataExchange = value
        End Set
    End Property
End Class



''' <summary>
''' Holds the fields of one ArtDmx packet, parsed once in the constructor from fixed byte offsets.
''' </summary>
Public Class ArtDMX
    Private valID As String
    Private valOpCode As UInt16
    Private valVersionInfoH As Byte
    Private valVersionInfo As Byte
    Private valSequence As Byte
    Private valPhysical As Byte
    Private valUniv_hi As Byte
    Private valNetSwitch As Byte
    Private valSubn As Byte
    Private valUniv As Byte
    Private valLen As Integer
    ''' <summary>
    ''' Declared with upper bound 512, so the array holds 513 bytes. The constructor fills indices
    ''' 0..511 and index 512 stays 0.
    ''' </summary>
    Private valdmx(512) As Byte

    ''' <summary>
    ''' The input is padded into a 1501-byte zeroed buffer first, so packets shorter than the 530
    ''' bytes read below still parse and missing bytes read as 0. Input longer than 1501 bytes makes
    ''' Array.Copy throw an ArgumentException.
    ''' </summary>
    Public Sub New(ByVal data As Byte())
        Dim myEncoder As Encoding = Encoding.ASCII
        Dim newdata(1500) As Byte
        Array.Copy(data, newdata, data.Length)
        data = newdata
        ' Bytes 0..7 are read as ASCII text without checking their content.
        valID = myEncoder.GetString(data, 0, 8)
        ' Bytes 8..9 are read by BitConverter in the machine's byte order, which puts the low byte
        ' first on little-endian hardware.
        valOpCode = BitConverter.ToInt16(data, 8)
        valVersionInfoH = data(10)
        valVersionInfo = data(11)
        valSequence = data(12)
        valPhysical = data(13)
        ' Byte 14 is kept whole and also split into nibbles. For example, 0x35 gives Subnet 3 and
        ' Universe 5.
        valUniv_hi = data(14)
        valSubn = ((data(14) And &HF0) >> 4)
        valUniv = (data(14) And &HF)
        ' Only the low 7 bits of byte 15 are kept. For example, 0x81 gives NetSwitch 1.
        valNetSwitch = data(15) And &H7F
        ' The length is big-endian, high byte first. For example, bytes 0x02 and 0x00 give 512.
        valLen = data(16) * 256 + data(17)
        ' Always copies 512 channel bytes starting at offset 18, independent of valLen. Channels
        ' past the end of a short packet come from the zero padding.
        For i As Int16 = 0 To 512 - 1
            valdmx(i) = data(18 + i)
        Next
    End Sub
    ''' <summary>
    ''' Returns the internal array itself, so a caller's changes to its elements change this object.
    ''' The setter replaces the reference without checking its length.
    ''' </summary>
    Property DMX() As Byte()
        Get
            Return valdmx
        End Get
        Set(ByVal value As Byte())
            valdmx = value
        End Set
    End Property
    ''' <summary>
    ''' Changing Universe or Subnet does not update valUniv_hi, which keeps the combined byte read
    ''' in the constructor.
    ''' </summary>
    Property Universe() As Byte
        Get
            Return valUniv
        End Get
        Set(ByVal value As Byte)
            valUniv = value
        End Set
    End Property
    Property Subnet() As Byte
        Get
            Return valSubn
        End Get
        Set(ByVal value As Byte)
            valSubn = value
        End Set
    End Property
    Property NetSwitch() As Byte
        Get
            Return valNetSwitch
        End Get
        Set(ByVal value As Byte)
            valNetSwitch = value
        End Set
    End Property


End Class

End Namespace
