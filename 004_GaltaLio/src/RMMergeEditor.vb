''' <summary>
''' Drop-down listing DMX inputs 1 to 13 as "DMX-In&lt;n&gt;"; ticks select which inputs merge into
''' the output.
''' </summary>
Public Class RMMergeEditor

  Inherits System.Windows.Forms.UserControl


  'Reference to contained Type
  Protected RMC As RMMergeConfig
  Private DMXOutMerge As Integer
  Private DMXConfig As Integer

  'http://stackoverflow.com/questions/7106099/c-winform-propertygrid-dropdown-usercontrol

  ''' <summary>
  ''' Constructor 
  ''' </summary>
  ''' <param name="rmmerge_config"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal rmmerge_config As RMMergeConfig)

    ' This call is required by the designer.
    InitializeComponent()
    ' Set the reference
    RMC = rmmerge_config
    ' Values are copied once here, so the type editor builds a new instance per edit to pick up
    ' current data.
    DMXOutMerge = RMC.DMXOutMerge
    DMXConfig = RMC.DMXConfig

  End Sub

  ''' <summary>
  ''' Setting the value for the dropdown.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub SetValue()


    'MyConfigBlock.DMXOutMerge And not carrying out bit = 0 will start merging.
    'MyConfigBlock.DMXConfig Set bit = 1 Start Tx, clear bit = 0 Merge

    CheckedListBox1.Visible = True
    CheckedListBox1.Items.Clear()
    For i As Int32 = 1 To 13

      'If we are looking at bit 1 for i=1, then...
      Dim DMXConfigInt As Int32 = DMXConfig
      ' Only inputs whose DMXConfig bit is set are listed; DMXConfig = 5 lists DMX-In1 and
      ' DMX-In3.
      Dim isPmerging As Int32 = DMXConfigInt And 2 ^ (i - 1)

      If isPmerging = 2 ^ (i - 1) Then
        CheckedListBox1.Items.Add("DMX-In" & i.ToString)
      End If

    Next


    'Calculating the corresponding checkbox.
    DMXOutMerge = DMXOutMerge And &H1FFF

    ' DMXOutMerge has just been cut to its low 13 bits. Splitting on the lowercase n relies on the
    ' item text containing exactly one, so "DMX-In3" yields "3" and bit 2.
    For i As Int32 = 0 To CheckedListBox1.Items.Count - 1

      'for string texts lIke DMX-In1 etc, we take the particular numbers from it here
      Dim what = CheckedListBox1.Items(i)
      Dim dmx = what.ToString.Split("n"c)
      Dim z = dmx(1)
      Dim y As Int32 = Val(z)
      Dim index0 As Int32 = y - 1 'Change 0

      'Take the current DMXOutMerge value and bitwise and it with a mask; 2^(the bit number)
      Dim test = DMXOutMerge And 2 ^ (index0)
      'Check if the mask remains the same value as before
      If test = (2 ^ index0) Then
        'They are the same, that means that this checkbox should be checked
        CheckedListBox1.SetItemChecked(i, True)
      End If
    Next

  End Sub

  ''' <summary>
  ''' Rebuilt only from listed items: ticked inputs set their bit, and bits of unlisted inputs come
  ''' back 0. Ticking DMX-In1 and DMX-In4 returns 9.
  ''' </summary>
  Public Function GetValue() As Integer
    Dim merge0 As Integer = 0

    For Each i As Object In CheckedListBox1.Items
      If Not CheckedListBox1.GetItemCheckState(CheckedListBox1.Items.IndexOf(i)) = CheckState.Unchecked Then
        'If currently carrying out merge on this port.
        Dim what = i.ToString
        Dim dmx = what.ToString.Split("n"c)
        Dim z = dmx(1)
        Dim y As Int32 = Val(z)

        Dim index0 As Int32 = y - 1 'change to protocol 0
        'Change the current merge array value to include the recently checked bit.
        merge0 = merge0 Or 2 ^ (index0)
      End If
    Next
    Return merge0
  End Function


End Class


Public Class RMMergeTypeEditor
  Inherits System.Drawing.Design.UITypeEditor

  Private RME As RMMergeEditor

  'Define to paint value
  Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
    Return False
  End Function

  'We're going to display the list
  Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
    Return Drawing.Design.UITypeEditorEditStyle.DropDown
  End Function

  'Make dropdown resizable
  Public Overrides ReadOnly Property IsDropDownResizable() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

    'Get editor service
    Dim objWindowsFormsEditorService As System.Windows.Forms.Design.IWindowsFormsEditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))


    'Get object reference to the object we are trying to change
    Dim oRMM As RMMergeConfig = value

    'Instance of editor UI
    If RME Is Nothing Then
      RME = New RMMergeEditor(oRMM)
    End If

    RME.SetValue()
    objWindowsFormsEditorService.DropDownControl(RME)

    'Call return method, pass new value
    oRMM.DMXOutMerge = RME.GetValue()
    ' Dropping the editor forces a fresh one next time, since the constructor copies the config
    ' values.
    RME = Nothing
    Return oRMM

  End Function

End Class

''' <summary>
''' Class holding info
''' </summary>
''' <remarks></remarks>
<Serializable()> _
<ComponentModel.Editor(GetType(RMMergeTypeEditor), GetType(Drawing.Design.UITypeEditor))> _
Public Class RMMergeConfig

  Private valDMXOutMerge As Integer
  Private valDMXConfig As Integer

  ''' <summary>
  ''' Constructor for RMMergeConfig object
  ''' </summary>
  ''' <param name="data">The current RMConfig task reply data. </param>
  ''' <param name="pos">The position of current port by which we start reading values. A length of 76 Bytes in the data array represents one port configuration</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal data() As Byte, ByVal pos As Int16)


    ' Each port record is 76 bytes; DMXOutMerge is the field at offset 70 of this port, keeping
    ' the low 16 bits.
    valDMXOutMerge = MainForm.MakeInt32(data, 70 + (pos * 76)) And &HFFFF


    ' DMXConfig takes one bit per port from all 16 records, whatever pos is, so data must reach
    ' index 1158 (18 + 15 * 76). A port whose byte at offset 18 has low two bits equal to 2 sets
    ' its bit, e.g. 0x06 sets it, 0x03 does not.
    For m As Int32 = 0 To 15
      Dim xDMXConfig As Byte = data(18 + (m * 76))
      xDMXConfig = xDMXConfig And 3
      'Correct, xDMXConfig should be 2 when the corresponding DMXOutMerge bit should be set
      If xDMXConfig = 2 Then valDMXConfig = valDMXConfig Or (2 ^ m)
    Next


  End Sub


  ''' <summary>
  ''' Changing the property grid display name
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ToString() As String

    'MyConfigBlock.DMXOutMerge And not carrying out bit = 0 will start merging.
    'MyConfigBlock.DMXConfig Set bit = 1 Start Tx, clear bit = 0 Merge
    'P1 = 1, P2 = 0, P3 = 0, P4 = 1, P5 = 1, P6 = 0 etc... for P1 to P13.
    'Then MyConfigblock.DMXConfig should equal 2 for the corresponding ports.

    Dim DMXOutMerge0 As Int32 = valDMXOutMerge
    DMXOutMerge0 = DMXOutMerge0 And &H1FFF
    ' Padding to 13 digits and reversing puts bit i-1 at index i-1; 9 (binary 1001) gives "P1, P4,
    ' " with the trailing separator, and 0 gives an empty string.
    Dim DMXOutMerge__ As String = Convert.ToString(DMXOutMerge0, 2)
    If DMXOutMerge__.Length < 13 Then DMXOutMerge__ = DMXOutMerge__.PadLeft(13, "0"c)
    Dim DMXOutMerge_charr() As Char = DMXOutMerge__.ToCharArray
    Array.Reverse(DMXOutMerge_charr)
    Dim merge As String = String.Empty

    For i As Int16 = 1 To 13
      If DMXOutMerge_charr(i - 1).Equals("1"c) Then
        merge &= "P" & i.ToString & ", "
      End If
    Next

    'merge accumulated
    Return merge

  End Function


  Public Property DMXOutMerge As Integer
    Get
      Return valDMXOutMerge
    End Get
    Set(ByVal value As Integer)
      valDMXOutMerge = value
    End Set
  End Property

  Public Property DMXConfig As Integer
    Get
      Return valDMXConfig
    End Get
    Set(ByVal value As Integer)
      valDMXConfig = value
    End Set
  End Property

End Class
