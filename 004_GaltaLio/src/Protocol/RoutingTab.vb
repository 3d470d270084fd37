Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' Property tab for the routing of a DALDARELReply: the rows its own property list files under
''' the routing category (DMX and Ethernet inputs and outputs). Other objects keep their ordinary
''' properties.
''' </summary>
Public Class RoutingTab

    Inherits System.Windows.Forms.Design.PropertyTab

    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function

    Public Overrides ReadOnly Property TabName As String
        Get
            Return My.Resources.Strings.Str_Routing_Tabname
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap As System.Drawing.Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Routing_Tab)
        End Get
    End Property

    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        If Not TypeOf component Is DALDARELReply Then
            Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)
            If tc IsNot Nothing AndAlso tc.GetPropertiesSupported(context) Then Return tc.GetProperties(context, component, attributes)
            Return TypeDescriptor.GetProperties(component, attributes)
        End If

        Dim rows As New PropertyDescriptorCollection(Nothing)
        For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(component, attributes)
            If pd.Category = My.Resources.Strings.Str_Routing Then rows.Add(pd)
        Next
        Return rows
    End Function

End Class

End Namespace
