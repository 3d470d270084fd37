Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports GaltaLio.Protocol

''' <summary>
''' Grid editors for the value classes whose edit panels (PasswordEditor, TimeUnitEditor, 2, 3,
''' RCParameterEditor) draw themselves onto the main form: the editor opens the panel and keeps
''' the messages running until the panel reports ready, then hands the changed object back.
''' </summary>
Public MustInherit Class PanelUIEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' Runs the message loop until the panel is closed or the program goes down.
    ''' </summary>
    Friend Shared Sub WaitReady(ByVal ready As Func(Of Boolean))
        While Not ready() AndAlso Not Mainform.going_down
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Class

Public Class PasswordUIEditor
    Inherits PanelUIEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ed As New PasswordEditor(CType(value, PasswordConfig))
        ed.paint(New String() {My.Resources.Strings.Str_Altes_Passwort, My.Resources.Strings.Str_Neues_Passwort, My.Resources.Strings.Str_Neues_Passwort_wiederholen})
        WaitReady(AddressOf ed.ready)
        Return value
    End Function
End Class

Public Class TimeUnitUIEditor
    Inherits PanelUIEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ed As New TimeUnitEditor(CType(value, TimeUnitConfig))
        ed.paint(New String() {})
        WaitReady(AddressOf ed.ready)
        Return value
    End Function
End Class

Public Class TimeUnitUIEditor2
    Inherits PanelUIEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ed As New TimeUnitEditor2(CType(value, TimeUnitConfig2))
        ed.paint(New String() {})
        WaitReady(AddressOf ed.ready)
        Return value
    End Function
End Class

Public Class TimeUnitUIEditor3
    Inherits PanelUIEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ed As New TimeUnitEditor3(CType(value, TimeUnitConfig3))
        ed.paint(New String() {})
        WaitReady(AddressOf ed.ready)
        Return value
    End Function
End Class

Public Class RCParameterUIEditor
    Inherits PanelUIEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ed As New RCParameterEditor(CType(value, RCParameterConfig))
        Dim descr As String = String.Empty
        If context IsNot Nothing AndAlso context.PropertyDescriptor IsNot Nothing Then descr = context.PropertyDescriptor.Description
        ed.paint(descr)
        WaitReady(AddressOf ed.ready)
        Return value
    End Function
End Class

''' <summary>
''' Drop-down list editor for enums, shown through EnumEditor; a Flags enum gets check boxes.
''' </summary>
Public Class EnumTypeEditor
    Inherits UITypeEditor

    Private ed As EnumEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edSvc Is Nothing OrElse context Is Nothing OrElse context.PropertyDescriptor Is Nothing Then Return value
        If ed Is Nothing Then ed = New EnumEditor()
        ed.SetData(context, edSvc, value)
        edSvc.DropDownControl(ed)
        Return [Enum].ToObject(context.PropertyDescriptor.PropertyType, ed.GetValue())
    End Function
End Class

''' <summary>
''' Drop-down editor for merge enums, listing only the members inside the port mask that the
''' property last stored in Mainform.mask.
''' </summary>
Public Class MergeEnumTypeEditor
    Inherits UITypeEditor

    Private ed As MergeEnumEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edSvc Is Nothing OrElse context Is Nothing OrElse context.PropertyDescriptor Is Nothing Then Return value
        If ed Is Nothing Then ed = New MergeEnumEditor()
        ed.SetData(context, edSvc, value, CByte(Mainform.mask And &HFF))
        edSvc.DropDownControl(ed)
        Return [Enum].ToObject(context.PropertyDescriptor.PropertyType, ed.GetValue())
    End Function
End Class

''' <summary>
''' File name editor for Fileinput and Fileinput2: an open-file dialog for XML files whose choice
''' is stored in the value's File.
''' </summary>
Public Class FilteredFileNameEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Using ofd As New OpenFileDialog
            ofd.Title = My.Resources.Strings.Name_OpenFileDialog
            ofd.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
            ofd.FileName = CStr(value.File)
            ofd.CheckFileExists = False
            If ofd.ShowDialog() = DialogResult.OK Then value.File = ofd.FileName
        End Using
        Return value
    End Function
End Class

''' <summary>
''' Grid value for adding one RX universe to a port; the counterpart of RemoveConfig. The grid
''' takes a typed number (AddConfigConverter), and Value files it into univlist once.
''' </summary>
<Serializable()> _
<TypeConverter(GetType(AddConfigConverter))> _
Public Class AddConfig

    Dim pos As Int16 = 0
    Public univlist(32) As Integer
    Dim univ As Integer = 0

    Public Sub New(ByVal data() As Byte, ByVal pos As Int16)
        Me.pos = pos
    End Sub

    Public Overrides Function ToString() As String
        Return "..."
    End Function

    Public Property Port() As Int16
        Get
            Return pos
        End Get
        Set(ByVal Value As Int16)
            pos = Value
        End Set
    End Property

    Public Property Univ_List() As Integer()
        Get
            Return univlist
        End Get
        Set(ByVal Value As Integer())
            univlist = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds a nonzero universe to slots 1 to 32 unless it is there already or the list is full.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return univ
        End Get
        Set(ByVal Value As Integer)
            univ = Value
            If univ = 0 OrElse Array.IndexOf(univlist, univ, 1) > 0 Then Exit Property
            Dim free As Integer = Array.IndexOf(univlist, 0, 1)
            If free > 0 Then univlist(free) = univ
        End Set
    End Property
End Class

''' <summary>
''' Lets the grid accept a typed universe number for an AddConfig row.
''' </summary>
Public Class AddConfigConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then Return CInt(Val(value))
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
End Class
