Imports System.Windows.Forms
Imports System.Security.Permissions
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports GaltaLio.Helper.CCoreHelper

''// <summary>
''// Collection of methods used to serialize and deserialize a TreeView's
''// contents to and from a binary file.
''// </summary>
Public Class TreeViewDataAccess
    Public Sub New()
    End Sub

    ''// <summary>
    ''// Loads the data to the target TreeView, deserializing the information
    ''// from a file.
    ''// </summary>
    ''// <param name="treeView">The TreeView to populate</param>
    ''// <param name="path">The file to read from</param> 
    Public Shared Sub LoadTreeViewData(treeView As TreeView, path As String)

        ' Let's use a FileStream to open our file (for reading)
        Dim ioStream As New FileStream(path, FileMode.Open, FileAccess.Read)
        Dim bself As New StreamReader(CType(ioStream, Stream))

        ' Create a BinaryFormatter and use it to deserialize the data
        ' into a new TreeViewData object.
        Dim formatter As New BinaryFormatter()
        formatter.Binder = New DeviceListBinder()
        ioStream.Position = 0

        Dim data As New TreeViewData()

        Try
            ' If the data is loaded successfully,
            ' populate the target TreeView with it.
            Dim dataobj = formatter.Deserialize(CType(ioStream, Stream))
            If dataobj Is Nothing Then
                Dim dataxy As New TreeViewData
                dataobj = CType(dataxy, TreeViewData)
            End If
            data = CType(dataobj, TreeViewData)
            data.PopulateTree(treeView)
        Catch e As SerializationException
            Info(My.Resources.Strings.Str_Dateifehler_keine_Geraeteliste, 1500, Color.Pink)
        Catch en As NullReferenceException
            Info("Dateifehler", 1500, Color.Pink)
        Finally
            ioStream.Close()
        End Try


    End Sub


    ''// <summary>
    ''// Save the data found in the target TreeView to a file by serializing it.
    ''// </summary>
    ''// <param name="treeView">The TreeView to save</param>
    ''// <param name="path">The file to write to</param> 

    Public Shared Sub SaveTreeViewData(treeView As TreeView, path As String)

        ' Create a BinaryFormatter
        Dim formatter As New BinaryFormatter()

        Dim ioStream As New FileStream(path, FileMode.Create)

        Try
            ' Serialize the data to permanent storage
            formatter.Serialize(CType(ioStream, Stream), New TreeViewData(treeView))
        Catch n As NullReferenceException
            DebugPrint("Serialisierungsfehler:")
            DebugPrint(n.ToString)
        Finally
            ioStream.Close()
        End Try

    End Sub


    ''// <summary>
    ''// Lets a device-list file name only the types the program writes into it: its own
    ''// serializable types, the framework values their fields hold, and arrays of these.
    ''// Any other type refuses the file with a SerializationException.
    ''// </summary>
    Private NotInheritable Class DeviceListBinder
        Inherits SerializationBinder

        Private Shared ReadOnly Framework As Type() = {GetType(String), GetType(Boolean), GetType(Byte), GetType(SByte), GetType(Int16), GetType(UInt16), GetType(Int32), GetType(UInt32), GetType(Int64), GetType(TimeSpan), GetType(Net.IPAddress), GetType(Net.Sockets.AddressFamily)}

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim found As Type = Nothing
            For Each a As Reflection.Assembly In {GetType(TreeViewDataAccess).Assembly, GetType(Object).Assembly, GetType(Net.IPAddress).Assembly}
                If a.GetName().Name = New Reflection.AssemblyName(assemblyName).Name Then found = a.GetType(typeName)
            Next
            Dim element As Type = found
            Do While element IsNot Nothing AndAlso element.IsArray
                element = element.GetElementType()
            Loop
            If element Is Nothing OrElse Not (Framework.Contains(element) OrElse (element.Assembly Is GetType(TreeViewDataAccess).Assembly AndAlso element.IsSerializable)) Then
                Throw New SerializationException("Type not in a device list: " & typeName)
            End If
            Return found
        End Function
    End Class

    ''// <summary>
    ''// The serializable object that holds TreeView data.
    ''// </summary>
    ''// <remarks>Note how all the actual data is stored in a separate class.
    ''// This is because the TreeView class has no default constructor, thus
    ''// can't be serialized unless it has a surrogate. Serialization of
    ''// TreeNodeData's raw data is cleaner.</remarks>
    <Serializable()> _
    Public Structure TreeViewData
        Public Nodes As TreeNodeData()
        Public Sub New(treeview As TreeView)

            If treeview.Nodes.Count = 0 Then
                Return
            End If

            ReDim Me.Nodes(treeview.Nodes.Count - 1)

            For i As Integer = 0 To treeview.Nodes.Count - 1
                Me.Nodes(i) = New TreeNodeData(treeview.Nodes(i))
            Next
        End Sub
        Public Sub PopulateTree(treeview As TreeView)
            If Me.Nodes Is Nothing OrElse _
               Me.Nodes.Length = 0 Then
                Return
            End If

            treeview.BeginUpdate()
            For i As Integer = 0 To (Me.Nodes.Length) - 1
                treeview.Nodes.Add(Me.Nodes(i).ToTreeNode())
            Next
            treeview.EndUpdate()
        End Sub
    End Structure
    ''// <summary>
    ''// The serializable object that holds TreeNode data.
    ''// </summary>
    ''// <remarks>Note the use of a recursive definition, where
    ''// each TreeNode has an array of TreeNodeData that represents
    ''// its subtree (child nodes). The Tag property is stored if
    ''// and only if it is a serializable object, and if the object's
    ''// type is stored in a serializable class. Therefore, we need
    ''// to filter for it.</remarks>
    <Serializable()> _
    Public Structure TreeNodeData
        Public Text As String
        Public ImageIndex As Integer
        Public SelectedImageIndex As Integer
        Public [Checked] As Boolean
        Public Expanded As Boolean
        Public Tag As Object
        Public Nodes As TreeNodeData()
        Public Sub New(node As TreeNode)

            ' Set the indicative properties on the new object
            Me.Text = node.Text
            Me.ImageIndex = node.ImageIndex
            Me.SelectedImageIndex = node.SelectedImageIndex
            Me.Checked = node.Checked
            Me.Expanded = node.IsExpanded

            ' Store the Tag if and only if it is serializable.
            If node.Tag IsNot Nothing AndAlso _
                node.Tag.GetType().IsSerializable Then
                Me.Tag = node.Tag
            End If

            ' Continue recursively for all descending nodes
            If node.Nodes.Count = 0 Then
                Return
            End If

            ReDim Me.Nodes(node.Nodes.Count - 1)

            For i As Integer = 0 To (node.Nodes.Count) - 1
                Me.Nodes(i) = New TreeNodeData(node.Nodes(i))
            Next

        End Sub
        Public Function ToTreeNode() As TreeNode
            Dim node As New TreeNode(Text, ImageIndex, SelectedImageIndex)
            node.Checked = [Checked]
            node.ForeColor = Color.DarkRed
            node.Tag = Tag
            Try
                node.Name = Text.Substring(0, Math.Min(15, Text.Length))
            Catch en As NullReferenceException
            Catch ex1 As ArgumentOutOfRangeException
            Catch ex As Exception
            End Try


            If Expanded Then
                node.Expand()
            End If

            If Me.Nodes Is Nothing OrElse _
                Me.Nodes.Length = 0 Then
                Return node
            End If

            For i As Integer = 0 To ((Me.Nodes.Length) - 1)
                node.Nodes.Add(Me.Nodes(i).ToTreeNode())
            Next

            Return node
        End Function
    End Structure
End Class
