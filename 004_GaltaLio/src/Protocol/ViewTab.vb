' Provides a property-grid tab with DMX view settings for a DALDARELReply whose selected tree node
' has oem 2131. GetProperties reads that type late-bound from the node's Tag. It then adds curve,
' sync and demo descriptors in German or English, depending on the program language. Other device
' types give an empty tab, and other components get their converter's or default properties.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Protocol
''' <summary>
''' Tab with the DMX view settings. Only DALDARELReply components from devices with oem 2131 get entries.
''' </summary>
Public Class ViewTab
    Inherits PropertyTab

    Public Overloads Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' Passes a null context when the grid asks without one.
        Return GetProperties(Nothing, component, attributes)
    End Function
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' Non-reply components return here before the tree is read.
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
        Try
            ' Any failure reading oem clears typ, which then matches no case and leaves the tab
            ' empty.
            typ = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            typ = Nothing
        End Try

        Select Case typ
            Case 2131
                ' Groups as (Language = deutsch) = True, so German gets the plain descriptors and
                ' other languages get the _en ones, all in the DMXView category.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch = True Then
                    saveprops.Add(New DALDARELReply.Descriptor_Curve("DMXView"))
                    saveprops.Add(New DALDARELReply.Descriptor_Sync("DMXView"))
                    saveprops.Add(New DALDARELReply.Descriptor_DEMO("DMXView"))
                Else
                    saveprops.Add(New DALDARELReply.Descriptor_Curve_en("DMXView"))
                    saveprops.Add(New DALDARELReply.Descriptor_Sync_en("DMXView"))
                    saveprops.Add(New DALDARELReply.Descriptor_DEMO_en("DMXView"))
                End If
        End Select

        Return saveprops
    End Function
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_View_Tabname

        End Get

    End Property
    Public Overrides ReadOnly Property Bitmap() As Bitmap

        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_View_Tab)

        End Get
    End Property

End Class
End Namespace
