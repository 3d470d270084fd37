' Provides a property-grid tab with scene-memory settings for a DALDARELReply or one of four info
' types from the protocol namespace. The context-aware GetProperties reads the selected tree
' node's Tag at run time. It picks SLKey-specific or general mode descriptors from the
' Component_Info3 text of the Tag's Hardware member, and German or English variants from the
' program language. Every descriptor gets the same scene-memory category string from the
' resources. Other components get their converter's properties or the default ones.
Imports System.Windows.Forms.Design
Imports System.ComponentModel

Namespace Protocol
Public Class SLXTab
    Inherits PropertyTab

    Public Overloads Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' Passes a null context when the grid asks without one.
        Return GetProperties(Nothing, component, attributes)
    End Function
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' The listed types fall through to the scene-memory list below. Any other object gets its
        ' converter's properties, or the default ones if its converter gives none.
        Select Case True
            Case TypeOf component Is GaltaLio.Protocol.DALDARELReply
            Case TypeOf component Is GaltaLio.Protocol.HardwareInfo
            Case TypeOf component Is GaltaLio.Protocol.CountersInfo
            Case TypeOf component Is GaltaLio.Protocol.SoftwareInfo
            Case TypeOf component Is GaltaLio.Protocol.NetworkInfo
            Case Else
                Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)
                If Not tc Is Nothing AndAlso tc.GetPropertiesSupported(context) Then
                    Return tc.GetProperties(context, component, attributes)
                Else
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
        End Select

        Dim saveprops As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)

        ' If there is no selection or the Tag has no oem member, the Catch sets the value to
        ' OemDaldarelTool.
        Dim typ As OEM
        Try
            typ = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            typ = OEM.OemDaldarelTool
        End Try
        ' Component_Info3 starting with "SLKey" selects the MGSL mode descriptor, and any other
        ' text selects MG. This read and the later Hardware reads are outside the Try, so they
        ' need a selected node whose Tag has a Hardware member.
        If Mainform.TreeView1.SelectedNode.Tag.Hardware.Component_Info3.StartsWith("SLKey") Then
            saveprops.Add(New DALDARELReply.Descriptor_SL_Mode_MGSL(My.Resources.Strings.Str_Stimmungsspeicher))
        Else
            saveprops.Add(New DALDARELReply.Descriptor_SL_Mode_MG(My.Resources.Strings.Str_Stimmungsspeicher))
        End If
        ' True only when the language is deutsch, because the comparison groups as (Language =
        ' deutsch) = True. German adds the plain descriptors and any other language the _en ones.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch = True Then
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Savebuf(My.Resources.Strings.Str_Stimmungsspeicher))
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Outbuf(My.Resources.Strings.Str_Stimmungsspeicher))
            ' Save-mode and trigger entries are added only for SLKey hardware, and this holds in
            ' both language branches.
            If Mainform.TreeView1.SelectedNode.Tag.Hardware.Component_Info3.StartsWith("SLKey") Then
                saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Savemode(My.Resources.Strings.Str_Stimmungsspeicher))
                saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Trigger(My.Resources.Strings.Str_Stimmungsspeicher))
            End If
        Else
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Savebuf_en(My.Resources.Strings.Str_Stimmungsspeicher))
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Outbuf_en(My.Resources.Strings.Str_Stimmungsspeicher))
            If Mainform.TreeView1.SelectedNode.Tag.Hardware.Component_Info3.StartsWith("SLKey") Then
                saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Savemode_en(My.Resources.Strings.Str_Stimmungsspeicher))
                saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Trigger_en(My.Resources.Strings.Str_Stimmungsspeicher))
            End If
        End If
        ' These six timing descriptors are added for every accepted component, whatever the
        ' hardware or language.
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Time_in(My.Resources.Strings.Str_Stimmungsspeicher))
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Time_out(My.Resources.Strings.Str_Stimmungsspeicher))
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_DimTime_in(My.Resources.Strings.Str_Stimmungsspeicher))
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_DimTime_out(My.Resources.Strings.Str_Stimmungsspeicher))
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Dimmtmo(My.Resources.Strings.Str_Stimmungsspeicher))
        saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_SLPagetmo(My.Resources.Strings.Str_Stimmungsspeicher))

        ' The dim-mode descriptor comes last and is again chosen by language.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch = True Then
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Dimmode(My.Resources.Strings.Str_Stimmungsspeicher))
        Else
            saveprops.Add(New DALDARELReply.Descriptor_Slx_Menuconfig_Dimmode_en(My.Resources.Strings.Str_Stimmungsspeicher))
        End If
        Return saveprops
    End Function
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_SLX_Tabname

        End Get

    End Property
    Public Overrides ReadOnly Property Bitmap() As Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_SLX_Tab)
        End Get
    End Property
End Class
End Namespace
