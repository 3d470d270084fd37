' Supplies a property-grid tab listing one merge-mode row per DMX port of the device reply
' selected in Mainform's tree view. The LSSMPRM reply and port types continue to a custom list,
' while any other component is shown through its type converter or the standard TypeDescriptor
' properties. The custom list depends on three things: the ProtVersion of the LSSMPRMReply in the
' selected node's Tag, the Revision of the parent node's ArtReply, and each port's DMX
' configuration, read late-bound from component. Protocol versions 16 and 17 use separate port
' arrays and descriptor classes. Revision 4 limits the list to eight ports instead of thirteen.
Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports GaltaLio.My.Resources
Imports System.Drawing
Imports System.Reflection

Namespace Protocol
    Public Class RMMergeTab
        Inherits PropertyTab

        ''' <summary>
        ''' Callers without a context reach the same descriptor logic through this overload.
        ''' </summary>
        Public Overrides Function GetProperties(ByVal component As System.Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

            Return GetProperties(Nothing, component, attributes)

        End Function

        Public Overrides ReadOnly Property TabName() As String
            Get
                Return Strings.Str_RMMerge_Tabname
            End Get
        End Property

        Public Overrides ReadOnly Property Bitmap() As System.Drawing.Bitmap
            Get
                Return Mainform.GetBitmapFromRessource(Strings.Str_RMMerge_Tab)
            End Get
        End Property

        Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal component As Object, ByVal attributes() As System.Attribute) As PropertyDescriptorCollection

            Select Case True
                ' The reply and its three port types all take the custom path. The code below
                ' reads RMPort, RMPort_2 or RMPort_Prot17 from component late-bound, so component
                ' must expose the array that matches the selected reply's protocol version.
                Case TypeOf component Is LSSMPRMReply, TypeOf component Is LSSMPRMPort, TypeOf component Is LSSMPRMPort_2, TypeOf component Is LSSMPRMPort_Prot17
                    ' Do nothing
                Case Else
                    ' Every other object is left to its converter or to TypeDescriptor, so this
                    ' tab changes nothing for it.
                    Dim pIconverter As TypeConverter = TypeDescriptor.GetConverter(component)
                    If (pIconverter Is Nothing) OrElse Not pIconverter.GetPropertiesSupported(context) Then Return TypeDescriptor.GetProperties(component, attributes)
                    Return pIconverter.GetProperties(context, component, attributes)
            End Select

            Dim pArrayListTool As New PropertyDescriptorCollection(Nothing)
            Dim ooem As OEM
            ' If the Tag has no readable oem member, the value falls back to a fixed OEM value
            ' instead of failing.
            Try
                ooem = CType(Mainform.TreeView1.SelectedNode.Tag.oem, OEM)
            Catch ex As Exception
                ooem = OEM.OemDaldarelTool
            End Try
            ' Unlike the OEM lookup, this cast and the Parent.Tag casts below are not inside a
            ' Try, so an unexpected Tag or a missing parent node throws to the caller. Version 17
            ' uses RMPort_Prot17, version 16 uses RMPort_2, and any other version uses the older
            ' RMPort array.
            Select Case CType(Mainform.TreeView1.SelectedNode.Tag, LSSMPRMReply).ProtVersion
                Case 17
                    ' Val parses the leading number of the parent's Revision text: "4" gives 4,
                    ' and a non-numeric revision gives 0. Revision 4 devices get ports 0 to 7; all
                    ' others get ports 0 to 12.
                    If Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision) = 4 Then
                        For i As Short = 0 To 7S
                            ' physOUT and physIN ports both get the MG2 merge descriptor, and any
                            ' other configuration gets the MG2 descriptor without a merge mode.
                            ' Each port yields exactly one row, so this branch always returns 8
                            ' entries.
                            If CType(component.RMPort_Prot17(i), LSSMPRMPort_Prot17).DMXConfig = DMX_Config.physOUT Then
                                ' For i = 2 the label is Str_Mergemodes_Port_ followed by "3", and
                                ' the descriptor is given index 2, so labels are 1-based while
                                ' indexes stay 0-based.
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2Merge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                            Else
                                If CType(component.RMPort_Prot17(i), LSSMPRMPort_Prot17).DMXConfig = DMX_Config.physIN Then
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2Merge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                Else
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2_No_Mergemode2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                End If
                            End If
                        Next
                    Else
                        ' Thirteen ports, using the Prot17 descriptor classes with the same OUT,
                        ' IN and other split as above.
                        For i As Short = 0 To 12S
                            If CType(component.RMPort_Prot17(i), LSSMPRMPort_Prot17).DMXConfig = DMX_Config.physOUT Then
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_RMMerge2_Prot17(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                            Else
                                If CType(component.RMPort_Prot17(i), LSSMPRMPort_Prot17).DMXConfig = DMX_Config.physIN Then
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_RMMerge2_Prot17(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                Else
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_RM_No_MergemodeProt17(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                End If
                            End If
                        Next
                    End If
                ' Same structure as version 17, but it reads RMPort_2 and uses the descriptors
                ' without the Prot17 suffix.
                Case 16
                    If Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision) = 4 Then
                        For i As Short = 0 To 7S
                            If CType(component.RMPort_2(i), LSSMPRMPort_2).DMXConfig = DMX_Config.physOUT Then
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2Merge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                            Else
                                If CType(component.RMPort_2(i), LSSMPRMPort_2).DMXConfig = DMX_Config.physIN Then
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2Merge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                Else
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2_No_Mergemode2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                End If
                            End If
                        Next
                    Else
                        For i As Short = 0 To 12S
                            ' Here only physOUT ports get Descriptor_RMMerge2. physIN ports get
                            ' the MG2Merge2 descriptor used for revision 4, and other
                            ' configurations get the no-merge descriptor.
                            If CType(component.RMPort_2(i), LSSMPRMPort_2).DMXConfig = DMX_Config.physOUT Then
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_RMMerge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                            Else
                                If CType(component.RMPort_2(i), LSSMPRMPort_2).DMXConfig = DMX_Config.physIN Then
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_MG2Merge2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))

                                Else
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_RM_No_Mergemode2(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                                End If
                            End If
                        Next
                    End If
                ' Older protocol versions read the Config property instead of DMXConfig and give a
                ' merge row only to physOUT ports. physIN ports get the no-merge descriptor like
                ' every other configuration, so the list always has 13 entries.
                Case Else
                    For i As Short = 0 To 12S
                        If CType(component.RMPort(i), LSSMPRMPort).Config = DMX_Config.physOUT Then
                            pArrayListTool.Add(New LSSMPRMReply.Descriptor_RMMerge(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                        Else
                            pArrayListTool.Add(New LSSMPRMReply.Descriptor_RM_No_Mergemode(Strings.Str_Mergemodes_Port_ + (i + 1).ToString, i))
                        End If
                    Next
            End Select

            Return pArrayListTool

        End Function

    End Class

End Namespace
