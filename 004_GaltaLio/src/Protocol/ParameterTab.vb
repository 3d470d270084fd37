' Supplies the property-grid tab for parameter settings, with caption and icon taken from
' resources. GetProperties sends LSSRCReply and SlaveParameterSet objects to hand-built descriptor
' lists and returns standard properties for everything else. For an LSSRCReply, the oem of the
' node selected in Mainform's tree decides the list.
Imports System.ComponentModel


Namespace Protocol
Public Class ParameterTab
    Inherits System.Windows.Forms.Design.PropertyTab

    ''' <summary>
    ''' Forwards to the context overload with Nothing as the context.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function


    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_Parameter_Tabname
        End Get
    End Property


    Public Overrides ReadOnly Property Bitmap As System.Drawing.Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Parameter_Tab)
        End Get
    End Property


    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' The two listed types fall through the empty Case to the lists below; any other object
        ' returns its converter or TypeDescriptor properties immediately.
        Select Case True

            Case TypeOf component Is LSSRCReply OrElse _
                 TypeOf component Is SlaveParameterSet

            Case Else
                Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)

                If tc IsNot Nothing AndAlso tc.GetPropertiesSupported(context) Then
                    Return tc.GetProperties(context, component, attributes)
                Else
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
        End Select


        Dim lTmp_PropertyDescriptorCollection As New PropertyDescriptorCollection(Nothing)

        If TypeOf component Is LSSRCReply Then

            Try
                ' Only the rail controller oem adds entries: ten slave parameter set descriptors,
                ' numbered 1 to 10. The master gate, the oem values grouped below and any unlisted
                ' value leave the collection empty.
                Select Case Mainform.TreeView1.SelectedNode.Tag.oem
                    Case OEM.OemDaldarelMasterGate

                    Case OEM.OemDaldarelRailController

                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_1)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_2)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_3)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_4)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_5)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_6)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_7)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_8)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_9)
                        lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_SlavePrnSet_10)

                    Case OEM.OemMasterSwitch,
                         OEM.OemMasterPort,
                         OEM.OemMasterPortPs,
                         OEM.OemMasterDmxV,
                         OEM.OemDALDARELPowerDim

                End Select
            Catch ex As NullReferenceException
                ' The NullReferenceException clause must stay before the general one because the
                ' first matching Catch wins; in either case the error is only logged and the
                ' method returns whatever was added before the failure.
                GaltaLio.Helper.CCoreHelper.DebugPrint("NullReferenceException 0x40001: " & ex.ToString)
            Catch ex As Exception
                GaltaLio.Helper.CCoreHelper.DebugPrint("Exception 0x40002: " & ex.ToString)
            End Try


        ElseIf TypeOf component Is SlaveParameterSet Then
            ' A SlaveParameterSet always shows its DMX2 count and slave name, in that order.
            lTmp_PropertyDescriptorCollection.Add(New SlaveParameterSet.Description_DMX2_Count)
            lTmp_PropertyDescriptorCollection.Add(New SlaveParameterSet.Description_Slave_Name)
        End If

        Return lTmp_PropertyDescriptorCollection


    End Function


End Class
End Namespace
