' Lets a property grid edit a merge bit mask through a drop-down list of four checkable sources.
' MG1MergeConfig holds the mask, read from a byte buffer at a per-entry offset, and is bound to
' MG1MergeTypeEditor. When the grid opens the value, EditValue builds an MG1MergeEditor around the
' config. SetValue ticks the boxes from the mask, the drop-down runs until it closes, and
' GetValue's mask is written back into the config. The mapping of list index to bit (0→1, 1→2,
' 2→8192, 3→16384) must stay the same in SetValue, GetValue and ToString.
Imports System.ComponentModel
Public Class MG1MergeEditor
    Protected MG1MC As MG1MergeConfig
    ''' <summary>
    ''' Working copies taken from the config at construction; only DMXOutMergeMG1 is read later, and
    ''' changing them leaves the config untouched.
    ''' </summary>
    Dim DMXOutMergeMG1 As Int32
    Dim DMXConfigMG1 As Int32

    Public Sub New(ByVal mg1merge_config As MG1MergeConfig)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        MG1MC = mg1merge_config
        DMXOutMergeMG1 = MG1MC.DMXOutMergeMG1
        DMXConfigMG1 = MG1MC.DMXConfigMG1

    End Sub
    Public Sub SetValue()
        Me.CheckedListBox1.Visible = True
        ' The list is rebuilt on every call, so the order of these four items defines the
        ' index-to-bit mapping that GetValue relies on.
        Me.CheckedListBox1.Items.Clear()
        Me.CheckedListBox1.Items.Add("DMX-In1")
        Me.CheckedListBox1.Items.Add("DMX-In2")
        Me.CheckedListBox1.Items.Add("Profibus")
        Me.CheckedListBox1.Items.Add("SLX")
        ' Clears bit 15 so the copy holds at most the low 15 bits; e.g. 0x8003 becomes 3, which
        ' ticks In1 and In2.
        DMXOutMergeMG1 = DMXOutMergeMG1 And 32767
        If (DMXOutMergeMG1 And 1) Then Me.CheckedListBox1.SetItemChecked(0, True)
        If (DMXOutMergeMG1 And 2) Then Me.CheckedListBox1.SetItemChecked(1, True)
        If (DMXOutMergeMG1 And 8192) Then Me.CheckedListBox1.SetItemChecked(2, True)
        If (DMXOutMergeMG1 And 16384) Then Me.CheckedListBox1.SetItemChecked(3, True)

    End Sub
    ''' <summary>
    ''' Rebuilds a mask from only the four boxes, starting from zero; e.g. In2 and SLX ticked give 2
    ''' Or 16384 = 16386. Any other bits of the earlier mask are not carried over.
    ''' </summary>
    Public Function GetValue() As Int32
        Dim ergebnis As Int32
        Dim index As Int32 = 0
        If Me.CheckedListBox1.GetItemChecked(0) = True Then ergebnis = ergebnis Or 1
        If Me.CheckedListBox1.GetItemChecked(1) = True Then ergebnis = ergebnis Or 2
        If Me.CheckedListBox1.GetItemChecked(2) = True Then ergebnis = ergebnis Or 8192
        If Me.CheckedListBox1.GetItemChecked(3) = True Then ergebnis = ergebnis Or 16384
        Return ergebnis

    End Function
End Class
Public Class MG1MergeTypeEditor
    Inherits System.Drawing.Design.UITypeEditor
    Private MG1ME As MG1MergeEditor

    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
    End Function
    Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' The drop-down host comes from the grid's service provider; DropDownControl below blocks
        ' until the drop-down closes.
        Dim edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        Dim mg1merge_config As MG1MergeConfig = CType(value, MG1MergeConfig)
        ' The editor is cleared after each edit, so a fresh one is built around the config passed
        ' in this time.
        If MG1ME Is Nothing Then
            MG1ME = New MG1MergeEditor(mg1merge_config)
        End If
        MG1ME.SetValue()
        edSvc.DropDownControl(MG1ME)
        ' The mask is replaced as a whole and the same config object is returned, so the grid
        ' keeps the edited instance.
        mg1merge_config.DMXOutMergeMG1 = MG1ME.GetValue()
        MG1ME = Nothing
        Return mg1merge_config
    End Function

End Class
''' <summary>
''' Serializable and bound to MG1MergeTypeEditor, so the grid shows ToString's summary and opens the
''' check-list drop-down.
''' </summary>
<Serializable()> _
<Editor(GetType(MG1MergeTypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class MG1MergeConfig
    Private valDMXOutMergeMG1 As Int32
    Private valDMXConfigMG1 As Int32
    ''' <summary>
    ''' Reads the merge mask from the entry at 70 + pos * 76 and keeps its low 16 bits; e.g. pos = 2
    ''' reads at 222. For each i from 0 to 9, bit i of the config mask is set when the low two bits
    ''' of the byte at 82 + i * 76 equal 1; e.g. a byte 0x05 at offset 310 sets bit 3 (value 8).
    ''' </summary>
    Public Sub New(ByVal data As Byte(), ByVal pos As Short)
        valDMXOutMergeMG1 = Mainform.MakeInt32(data, 70 + pos * 76) And 65535
        Dim testbit As Byte
        For i As Integer = 0 To 9
            testbit = data(82 + i * 76)
            testbit = testbit And 3
            If testbit = 1 Then valDMXConfigMG1 = valDMXConfigMG1 Or Math.Pow(2, i)

        Next
    End Sub
    Public Overrides Function ToString() As String
        ' Pads the 15-bit mask to 16 binary digits and reverses them so that index n is bit n;
        ' e.g. 16387 gives "In1, In2, SLX, ". An empty mask gives an empty string, and a non-empty
        ' result keeps its trailing comma and space.
        Dim efds As Int32 = valDMXOutMergeMG1 And 32767
        Dim rsult As String = Convert.ToString(efds, 2)
        If rsult.Length < 16 Then rsult = rsult.PadLeft(16, "0")
        Dim chars As Char() = rsult.ToCharArray
        Array.Reverse(chars)
        Dim erg As String = String.Empty
        If chars(0).Equals("1"c) Then erg = erg + "In1, "
        If chars(1).Equals("1"c) Then erg = erg + "In2, "
        If chars(13).Equals("1"c) Then erg = erg + "PB, "
        If chars(14).Equals("1"c) Then erg = erg + "SLX, "
        Return erg
    End Function
    Public Property DMXOutMergeMG1() As Int32
        Get
            Return valDMXOutMergeMG1
        End Get
        Set(ByVal value As Int32)
            valDMXOutMergeMG1 = value
        End Set
    End Property
    Public Property DMXConfigMG1() As Int32
        Get
            Return valDMXConfigMG1
        End Get
        Set(ByVal value As Int32)
            valDMXConfigMG1 = value
        End Set
    End Property
End Class
