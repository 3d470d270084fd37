Imports System.Drawing.Design
Imports System.ComponentModel.Design

''' <summary>
''' Drop-down content listing the nonzero DMX out universes of one port; unticked entries are kept,
''' ticked ones are dropped when the drop-down closes.
''' </summary>
Public Class RemoveEditor

  Inherits System.Windows.Forms.UserControl

  'Reference to contained Type
  Protected RC As RemoveConfig
  Private port As Int16 = 0
  Dim setbuf As Integer

  Dim trimmed_portunivlist(1) As Integer

  'This  should point to the same data as in the RMConfig task reply (contains the info we want to change/read)
  Dim mprm_reply As Protocol.LSSMPRMReply

  Dim port_prot17 As Protocol.LSSMPRMPort_Prot17 = Nothing
  Dim port_prot17_MG1 As Protocol.LSSMPRMPort_Prot17_MG1 = Nothing
  'http://stackoverflow.com/questions/7106099/c-winform-propertygrid-dropdown-usercontrol

  ''' <summary>
  ''' Constructor 
  ''' </summary>
  ''' <param name="remove_config"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal remove_config As RemoveConfig)

    ' This call is required by the designer.
    InitializeComponent()
    ' Set the reference
    RC = remove_config

  End Sub

  ''' <summary>
  ''' A Revision that Val parses to exactly 51 selects the MG1 port layout; any other value,
  ''' including text Val reads as 0, uses the Prot17 layout.
  ''' </summary>
  Public Sub SetValue(ByVal port As Int16, ByVal mprmreply As Protocol.LSSMPRMReply)


    Me.port = port
    ' The port index is zero-based, so port 0 is shown as Port 1.
    Label1.Text = "RX Universes entfernen " & vbCrLf & "für Port " & (Me.port + 1).ToString

    Me.mprm_reply = mprmreply

    Dim val1 As Double = Val(Me.mprm_reply.Revision)
    If val1 = 51 Then


      port_prot17_MG1 = mprmreply.RMPort_Prot17_MG1(port)

      ' Counting first lets the array be sized exactly; with no nonzero universes ReDim(-1) gives
      ' an empty array and the list ends up empty.
      setbuf = 0
      For c2 As Int16 = 0 To port_prot17_MG1.DMXOutUniverse.Length - 1
        If port_prot17_MG1.DMXOutUniverse(c2) > 0 Then setbuf += 1
      Next

      Dim j As Int16 = 0
      ReDim trimmed_portunivlist(setbuf - 1)
      ' Zeros are skipped and order kept, e.g. {4, 0, 9, 0} becomes {4, 9}.
      For i As Int16 = 0 To port_prot17_MG1.DMXOutUniverse.Length - 1
        If port_prot17_MG1.DMXOutUniverse(i) > 0 Then
          trimmed_portunivlist(j) = port_prot17_MG1.DMXOutUniverse(i)
          j += 1
        End If
      Next

      Me.port = port
      CheckedListBox1.Visible = True
      CheckedListBox1.Items.Clear()
      For i = 0 To setbuf - 1
        CheckedListBox1.Items.Add(trimmed_portunivlist(i))
      Next


    Else


      port_prot17 = mprmreply.RMPort_Prot17(port)

      setbuf = 0
      For c2 As Int16 = 0 To port_prot17.DMXOutUniverse.Length - 1
        If port_prot17.DMXOutUniverse(c2) > 0 Then setbuf += 1
      Next

      Dim j As Int16 = 0
      ReDim trimmed_portunivlist(setbuf - 1)
      For i As Int16 = 0 To port_prot17.DMXOutUniverse.Length - 1
        If port_prot17.DMXOutUniverse(i) > 0 Then
          trimmed_portunivlist(j) = port_prot17.DMXOutUniverse(i)
          j += 1
        End If
      Next

      Me.port = port
      CheckedListBox1.Visible = True
      CheckedListBox1.Items.Clear()
      For i = 0 To setbuf - 1
        CheckedListBox1.Items.Add(trimmed_portunivlist(i))
      Next
    End If


  End Sub

  ''' <summary>
  ''' Must run after SetValue, which sets mprm_reply and the port. The result always has 16 entries:
  ''' unticked items in list order, then zeros. With list 4, 9, 12 and 9 ticked it returns {4, 12,
  ''' 0, ...}.
  ''' </summary>
  Public Function GetValue() As Integer()


    ' These locals shadow the fields of the same name; only Me.mprm_reply refers to the field.
    Dim mprm_reply As Protocol.LSSMPRMReply = Nothing
    Dim port_prot17 As Protocol.LSSMPRMPort_Prot17 = Nothing
    Dim port_prot17_MG1 As Protocol.LSSMPRMPort_Prot17_MG1 = Nothing

    Dim new_univert_array(15) As Integer
    Dim counter As Integer = 0

    Dim val1 As Double = Val(Me.mprm_reply.Revision)
    If val1 = 51 Then


      For Each univ As Object In CheckedListBox1.Items
        If CheckedListBox1.GetItemCheckState(CheckedListBox1.Items.IndexOf(univ)) = CheckState.Unchecked Then

          new_univert_array(counter) = CType(univ, Integer)
          counter += 1
        End If
      Next


      'Reference for changing given value
      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
        ' The reply lives in the Tag of the second child of the selected node's parent, or of the
        ' selected node itself when it has no parent.
        mprm_reply = Mainform.TreeView1.SelectedNode.Parent.Nodes(1).Tag
        port_prot17_MG1 = mprm_reply.RMPort_Prot17_MG1(Me.port)
        port_prot17_MG1.DMXOutUniverse = new_univert_array
      Else
        mprm_reply = Mainform.TreeView1.SelectedNode.Nodes(1).Tag
        port_prot17_MG1 = mprm_reply.RMPort_Prot17_MG1(Me.port)
        port_prot17_MG1.DMXOutUniverse = new_univert_array
      End If
      'Update PropertyGrid
      Mainform.PropertyGrid1.SelectedObject = mprm_reply
      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
        Mainform.TreeView1.SelectedNode.Parent.Nodes(1).Tag = mprm_reply
      Else
        Mainform.TreeView1.SelectedNode.Nodes(1).Tag = mprm_reply
      End If

      ' RC is the config this editor was constructed with; EditValue also assigns the returned
      ' array to the config it is editing.
      RC.Univ_List = new_univert_array
      Return new_univert_array

    Else

      For Each univ As Object In CheckedListBox1.Items
        If CheckedListBox1.GetItemCheckState(CheckedListBox1.Items.IndexOf(univ)) = CheckState.Unchecked Then
          new_univert_array(counter) = CType(univ, Integer)
          counter += 1
        End If
      Next


      'Reference for changing given value
      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
        mprm_reply = Mainform.TreeView1.SelectedNode.Parent.Nodes(1).Tag
        port_prot17 = mprm_reply.RMPort_Prot17(Me.port)
        port_prot17.DMXOutUniverse = new_univert_array
      Else
        mprm_reply = Mainform.TreeView1.SelectedNode.Nodes(1).Tag
        port_prot17 = mprm_reply.RMPort_Prot17(Me.port)
        port_prot17.DMXOutUniverse = new_univert_array
      End If
      'Update PropertyGrid
      Mainform.PropertyGrid1.SelectedObject = mprm_reply
      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
        Mainform.TreeView1.SelectedNode.Parent.Nodes(1).Tag = mprm_reply
      Else
        Mainform.TreeView1.SelectedNode.Nodes(1).Tag = mprm_reply
      End If

      RC.Univ_List = new_univert_array
      Return new_univert_array

    End If


  End Function


End Class


''' <summary>
''' Shows RemoveEditor as a resizable drop-down under a RemoveConfig grid entry.
''' </summary>
Public Class RemoveTypeEditor
  Inherits UITypeEditor

  Private RE As RemoveEditor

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

  ''' <summary>
  ''' A RemoveEditor is built from the config being edited and dropped once its drop-down closes.
  ''' A missing or mistyped reply Tag is logged and Nothing is returned without opening the
  ''' drop-down.
  ''' </summary>
  Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

    'Get editor service
    Dim objWindowsFormsEditorService As System.Windows.Forms.Design.IWindowsFormsEditorService = provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService))

    'Get object reference to the object we are trying to change
    Dim oRC As RemoveConfig = value

    'Instance of editor UI
    If RE Is Nothing Then
      RE = New RemoveEditor(oRC)
    End If

    'Get the task reply holding the port data
    Dim val1 As Protocol.LSSMPRMReply

    Try

      If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then

        val1 = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(1).Tag, Protocol.LSSMPRMReply)

      Else

        val1 = CType(Mainform.TreeView1.SelectedNode.Nodes(1).Tag, Protocol.LSSMPRMReply)
      End If

    Catch ex As Exception
      Helper.CCoreHelper.DebugPrint("Exception 0x1639580428: " & ex.ToString)
      Return Nothing
    End Try


    Dim port As Int16 = oRC.Port

    RE.SetValue(port, val1)
    ' DropDownControl blocks until the drop-down closes, so GetValue reads the final tick states.
    objWindowsFormsEditorService.DropDownControl(RE)

    'Call return method, pass new value
    oRC.Univ_List = RE.GetValue()
    ' Dropping the editor makes the next edit build a new one for its own config, so that
    ' GetValue writes no other port's config.
    RE = Nothing
    Return oRC

  End Function
End Class

''' <summary>
''' Grid value for one port: mergelist holds the port's nonzero merge universes, univlist collects
''' universes to remove.
''' </summary>
<Serializable()> _
<ComponentModel.Editor(GetType(RemoveTypeEditor), GetType(Drawing.Design.UITypeEditor))> _
Public Class RemoveConfig

  Dim pos As Int16 = 0
  Public univlist(32) As Integer
  Public mergelist(14) As Integer
  Dim data(1500) As Byte
  Dim univ As Integer = 0


  ''' <summary>
  ''' Constructor for RemoveConfig object
  ''' </summary>
  ''' <param name="data">The current RMConfig task reply data. </param>
  ''' <param name="pos">The position of current port by which we start reading values. A length of 76 Bytes in the data array represents one port configuration</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal data() As Byte, ByVal pos As Int16)

    Me.pos = pos
    Me.data = data

    ' Each port record is 76 bytes and the 15 universe values are 16-bit fields from offset 38.
    ' For pos 2 they are read at 190, 192, up to 218. Zeros are skipped and nonzero values packed
    ' to the front of mergelist.
    Dim count As Int16 = 0
    'Read universe values
    For i As Int16 = 0 To 14
      univ = MainForm.MakeInt16(data, (38 + (i * 2)) + (pos * 76))
      If univ <> 0 Then
        mergelist(count) = univ
        count += 1
      End If

    Next


  End Sub

  ''' <summary>
  ''' Changing the property grid display name
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function ToString() As String
    ' The grid shows "..." instead of the type name; the values are edited in the drop-down.
    Return "..."
  End Function

  ''' <summary>
  ''' Property holding the port number
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Port() As Int16
    Get
      Return pos
    End Get
    Set(ByVal Value As Int16)
      pos = Value
    End Set
  End Property


  ''' <summary>
  ''' Property holding sortable array of max merge universes
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Univ_List() As Integer()
    Get
      Return univlist
    End Get
    Set(ByVal Value As Integer())
      univlist = Value
    End Set
  End Property

  ''' <summary>
  ''' Property holding the universe to remove.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Value() As Integer
    Get
      Return univ
    End Get
    Set(ByVal Value As Integer)
      univ = Value

      'Adding universe to the list of sortable array
      If univ <> 0 Then

        ' Only slots 1 to 32 are used; slot 0 is never read or written here. A universe already
        ' present is not added twice, zero is ignored, and nothing is added when all 32 slots are
        ' taken.
        Dim check1 As Boolean = False
        For i As Int16 = 1 To 32
          If univlist(i) = univ Then
            check1 = True
            Exit For

          End If
        Next


        If check1 = False Then
          For i As Int16 = 1 To 32
            If univlist(i) = 0 Then
              univlist(i) = univ
              check1 = False
              Exit For
            End If
          Next
        End If
      End If
    End Set
  End Property

End Class
