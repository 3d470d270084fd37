' Supplies a property-grid tab that lists custom property descriptors for LSSRCReply objects,
' chosen by the OEM value of the node selected in Mainform's tree view. The two-argument
' GetProperties forwards to the three-argument overload with no context. That overload lets every
' type except LSSRCReply and Lichtrangierung use its own type converter or the standard
' TypeDescriptor properties. Both of those types reach the custom list, but descriptors are added
' only for LSSRCReply. Which descriptors are added depends on the selected node's OEM value and on
' the program's language setting. The tab name and icon come from resource strings.
Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports GaltaLio.My.Resources
Imports System.Drawing
Imports System.Reflection
Imports GaltaLio.Helper

Namespace Protocol
    Public Class LichtTab
        Inherits PropertyTab

        ''' <summary>
        ''' Forwarding with a Nothing context means a converter later sees no context when asked
        ''' whether it supplies properties.
        ''' </summary>
        Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

            Return GetProperties(Nothing, component, attributes)

        End Function



        Public Overrides ReadOnly Property TabName() As String
            Get
                Return Strings.Str_Licht_Tabname
            End Get
        End Property

        ''' <summary>
        ''' The icon is fetched through Mainform by a resource key string each time the property is
        ''' read.
        ''' </summary>
        Public Overrides ReadOnly Property Bitmap() As System.Drawing.Bitmap
            Get
                Return Mainform.GetBitmapFromRessource(Strings.Str_licht_tab)
            End Get
        End Property

        Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal component As Object, ByVal attributes() As System.Attribute) As PropertyDescriptorCollection

            ' Select Case True runs the first case whose test is True. Both custom types leave the
            ' Select without returning and continue to the list below, while every other component
            ' returns from Case Else.
            Select Case True
                Case TypeOf component Is LSSRCReply
                    ' Do nothing
                Case TypeOf component Is Lichtrangierung
                Case Else
                    Dim pIconverter As TypeConverter = TypeDescriptor.GetConverter(component)
                    ' With no converter, or one that does not supply properties, the standard
                    ' TypeDescriptor properties are shown, filtered by the given attributes.
                    If (pIconverter Is Nothing) OrElse Not pIconverter.GetPropertiesSupported(context) Then Return TypeDescriptor.GetProperties(component, attributes)
                    Return pIconverter.GetProperties(context, component, attributes)
            End Select

            ' Starts empty and stays empty unless the selected node has an OEM value that is
            ' handled below.
            Dim pArrayListTool As New PropertyDescriptorCollection(Nothing)
            If TypeOf component Is LSSRCReply Then
                Try
                    ' The OEM is read late-bound from the Tag of the tree view's selected node,
                    ' not from component. With no node selected this throws
                    ' NullReferenceException, which is logged and leaves the collection empty.
                    Select Case Mainform.TreeView1.SelectedNode.Tag.oem
                        Case OEM.OemDaldarelMasterGate
                            ' Nix
                        Case OEM.OemDaldarelRailController
                            pArrayListTool.Add(New LSSRCReply.Descriptor_Slave_Count)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_Yoke_Start)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_Yoke_Axis)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_DMX_Start)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_DMX_Chan)
                            ' Exactly one of the two axis-mask descriptors is added, the German
                            ' one only when the language is deutsch. This OEM therefore always
                            ' gets nine rows.
                            If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                                pArrayListTool.Add(New LSSRCReply.Descriptor_Achsen_Maske)
                            Else
                                pArrayListTool.Add(New LSSRCReply.Descriptor_Axis_Mask)
                            End If
                            pArrayListTool.Add(New LSSRCReply.Descriptor_MA_Buffer)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_MA_Trigchan_Send)
                            pArrayListTool.Add(New LSSRCReply.Descriptor_MA_Trigchan_Receive)
                        ' These OEM values, and any value not listed, add nothing, so an empty
                        ' collection is returned.
                        Case OEM.OemMasterSwitch, OEM.OemMasterPort, OEM.OemMasterPortPs, OEM.OemMasterDmxV
                        Case OEM.OemDALDARELPowerDim
                            ' Noch nicht vorgesehen
                    End Select
                Catch ex1 As NullReferenceException
                    CCoreHelper.DebugPrint("NullReferenceException 0x40003: " + ex1.ToString)
                Catch ex As Exception
                    CCoreHelper.DebugPrint("Exception 0x40004: " + ex.ToString)
                End Try
            End If

            Return pArrayListTool

        End Function

    End Class
End Namespace
