' Provides two property-grid tabs for Profibus settings, and each one accepts a single reply type.
' Both read the device type from the late-bound oem member of the selected tree node's Tag.
' ProfibusTab adds station and DP buffer mode descriptors to a DALDARELReply for types 1138 and
' 1139. ProfibusTabRC adds a longer list of bus-timing descriptors to an LSSRCReply, but only for
' type 1139. Components of other types get their converter's properties or the default ones, and
' each call returns a new collection.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Protocol
''' <summary>
''' Tab for the station Profibus settings of an DALDARELReply. Other components show their converter's
''' properties or the default ones.
''' </summary>
Public Class ProfibusTab
    Inherits PropertyTab

    Public Overloads Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' Passes a null context when the grid asks without one.
        Return GetProperties(Nothing, component, attributes)
    End Function
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' Groups as (TypeOf component Is DALDARELReply) = False, so any non-reply component
        ' returns here before the tree is read.
        If TypeOf component Is DALDARELReply = False Then
            Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)
            If Not tc Is Nothing AndAlso tc.GetPropertiesSupported(context) Then
                Return tc.GetProperties(context, component, attributes)
            Else
                Return TypeDescriptor.GetProperties(component, attributes)
            End If
        End If

        Dim saveprops As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
        Dim typ As String
        ' No selection, or a Tag without oem, throws; the Catch then clears typ, so no descriptor
        ' is added.
        Try
            typ = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            typ = Nothing
        End Try

        ' Or does not short-circuit, so both comparisons run. Any type other than 1138 or 1139
        ' leaves the collection empty.
        If typ = 1138 Or typ = 1139 Then
            saveprops.Add(New DALDARELReply.Descriptor_This_Station("Profibus"))
            saveprops.Add(New DALDARELReply.Descriptor_DP_Buffer_Mode("Profibus"))
        End If
        Return saveprops
    End Function
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_Profibus_Tabname

        End Get

    End Property
    Public Overrides ReadOnly Property Bitmap() As Bitmap

        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Profibus_Tab)

        End Get
    End Property

End Class


''' <summary>
''' RC variant of the Profibus tab for LSSRCReply components. It has its own caption but shares the
''' ProfibusTab bitmap.
''' </summary>
Public Class ProfibusTabRC
    Inherits PropertyTab

    Public Overloads Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' Same filter as ProfibusTab, but it accepts LSSRCReply instead.
        If TypeOf component Is LSSRCReply = False Then
            Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)
            If Not tc Is Nothing AndAlso tc.GetPropertiesSupported(context) Then
                Return tc.GetProperties(context, component, attributes)
            Else
                Return TypeDescriptor.GetProperties(component, attributes)
            End If
        End If

        Dim saveprops As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
        Dim typ As String
        Try
            typ = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            typ = Nothing
        End Try

        ' Only 1139 adds descriptors. Type 1138, the listed 2128 to 2131 and 1141 cases, and any
        ' other value all return the empty collection.
        Select Case typ
            Case 1138

            Case 1139
                ' These descriptors take no category argument, unlike the DALDARELReply
                ' descriptors in ProfibusTab.
                saveprops.Add(New LSSRCReply.Descriptor_Master_Address)
                saveprops.Add(New LSSRCReply.Descriptor_Baudrate)
                saveprops.Add(New LSSRCReply.Descriptor_TSL)
                saveprops.Add(New LSSRCReply.Descriptor_Min_Tsdr)
                saveprops.Add(New LSSRCReply.Descriptor_Max_Tsdr)
                saveprops.Add(New LSSRCReply.Descriptor_Tqui)
                saveprops.Add(New LSSRCReply.Descriptor_Tset)
                saveprops.Add(New LSSRCReply.Descriptor_TTR)
                saveprops.Add(New LSSRCReply.Descriptor_Gap)
                saveprops.Add(New LSSRCReply.Descriptor_Hsa)
                saveprops.Add(New LSSRCReply.Descriptor_Max_Retry)
                saveprops.Add(New LSSRCReply.Descriptor_BP_Flag)
                saveprops.Add(New LSSRCReply.Descriptor_Min_Slave_Int)
                saveprops.Add(New LSSRCReply.Descriptor_Poll_Timeout)
                saveprops.Add(New LSSRCReply.Descriptor_Data_Control_Time)
                saveprops.Add(New LSSRCReply.Descriptor_WD_Time)

            Case 2128
            Case 2129
            Case 2130
            Case 2131
            Case 1141
        End Select

        Return saveprops
    End Function
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_ProfibusRC_Tabname

        End Get

    End Property
    Public Overrides ReadOnly Property Bitmap() As Bitmap

        Get
            ' Reuses the ProfibusTab bitmap resource rather than a separate one.
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Profibus_Tab)

        End Get
    End Property
End Class
End Namespace
