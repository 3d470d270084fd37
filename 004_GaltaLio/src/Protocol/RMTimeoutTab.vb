' Supplies a property-grid tab listing DMX timeout rows for the ports of the device reply selected
' in Mainform's tree view. The reply and port types take a custom path, and all other components
' fall back to their type converter or the standard TypeDescriptor properties. The selected
' reply's ProtVersion picks the port array and descriptor classes, and the parent ArtReply's
' Revision picks eight or thirteen ports. Each port's DMX configuration then decides whether it
' gets an input timeout, an output timeout, both, or none. Unlike the merge tab, the number of
' rows varies with the port configuration.
Option Explicit On
Option Strict Off
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports GaltaLio.My.Resources
Imports System.Drawing
Imports System.Reflection

Namespace Protocol
    Public Class RMTimeoutTab
        Inherits PropertyTab


        ''' <summary>
        ''' Callers without a context reach the same descriptor logic through this overload.
        ''' </summary>
        Public Overrides Function GetProperties(ByVal component As System.Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

            Return GetProperties(Nothing, component, attributes)

        End Function

        Public Overrides ReadOnly Property TabName() As String
            Get
                Return Strings.Str_RMTimeout_Tabname
            End Get
        End Property

        Public Overrides ReadOnly Property Bitmap() As System.Drawing.Bitmap
            Get
                Return Mainform.GetBitmapFromRessource(Strings.Str_RMTimeout_Tab)
            End Get
        End Property

        Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal component As Object, ByVal attributes() As System.Attribute) As PropertyDescriptorCollection

            Select Case True
                ' These four types go on to build timeout rows, though the loops below cast
                ' component to LSSMPRMReply.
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
            ' A Tag without a readable oem member falls back to a fixed OEM value instead of
            ' failing.
            Try
                ooem = CType(Mainform.TreeView1.SelectedNode.Tag.oem, OEM)
            Catch ex As Exception
                ooem = OEM.OemDaldarelTool
            End Try
            ' This cast and the Parent.Tag casts below are not inside a Try, so an unexpected Tag
            ' or a missing parent node throws to the caller. The version number chooses the port
            ' array: RMPort_Prot17 for 17, RMPort_2 for 16, and RMPort otherwise.
            Select Case CType(Mainform.TreeView1.SelectedNode.Tag, LSSMPRMReply).ProtVersion
                Case 17
                    ' Val reads the leading number of the Revision text, so only a revision
                    ' starting with 4 limits the loop to ports 0 to 7; any other revision,
                    ' including non-numeric text that gives 0, covers ports 0 to 12.
                    If Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision) = 4 Then
                        For i As Short = 0 To 7S
                            Select Case True
                                ' The explicit cast requires component to be an LSSMPRMReply.
                                ' Select Case True takes the first matching configuration.
                                Case CType(component, LSSMPRMReply).RMPort_Prot17(i).DMXConfig = DMX_Config.physIN
                                    ' An input port gets two rows, IN then OUT, sharing index i.
                                    ' For example, with port 1 IN, port 2 OUT and the rest in
                                    ' another configuration, revision 4 yields three rows: Timeout
                                    ' Port 1 ( IN ), Timeout Port 1 ( OUT ), Timeout Port 2 ( OUT
                                    ' ).
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutInProt17("Timeout Port " & (i + 1).ToString & " ( IN )", i))
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOutProt17("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case CType(component, LSSMPRMReply).RMPort_Prot17(i).DMXConfig = DMX_Config.physOUT
                                    ' Labels are built from literal English text rather than
                                    ' resource strings, with the port number shown 1-based while
                                    ' the descriptor index stays 0-based.
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOutProt17("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                ' A port in any other configuration gets no timeout row, so the
                                ' whole list can be empty.
                                Case Else
                            End Select
                        Next
                    Else
                        ' Thirteen ports with the same IN, OUT and other split as the revision 4
                        ' branch.
                        For i As Short = 0 To 12S
                            Select Case True
                                Case CType(component, LSSMPRMReply).RMPort_Prot17(i).DMXConfig = DMX_Config.physIN
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutInProt17("Timeout Port " & (i + 1).ToString & " ( IN )", i))
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOutProt17("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case CType(component, LSSMPRMReply).RMPort_Prot17(i).DMXConfig = DMX_Config.physOUT
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOutProt17("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case Else
                            End Select
                        Next
                    End If
                ' Version 16 applies the same selection to RMPort_2, using the descriptors with
                ' the "2" suffix.
                Case 16
                    If Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision) = 4 Then
                        For i As Short = 0 To 7S
                            Select Case True
                                Case CType(component, LSSMPRMReply).RMPort_2(i).DMXConfig = DMX_Config.physIN
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutIn2("Timeout Port " & (i + 1).ToString & " ( IN )", i))
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOut2("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case CType(component, LSSMPRMReply).RMPort_2(i).DMXConfig = DMX_Config.physOUT
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOut2("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case Else
                            End Select
                        Next
                    Else
                        ' Thirteen RMPort_2 ports, with input ports again getting both an IN and
                        ' an OUT row.
                        For i As Short = 0 To 12S
                            Select Case True
                                Case CType(component, LSSMPRMReply).RMPort_2(i).DMXConfig = DMX_Config.physIN
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutIn2("Timeout Port " & (i + 1).ToString & " ( IN )", i))
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOut2("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case CType(component, LSSMPRMReply).RMPort_2(i).DMXConfig = DMX_Config.physOUT
                                    pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOut2("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                                Case Else
                            End Select
                        Next
                    End If
                ' Older versions read Config instead of DMXConfig. A physIN port gets only the
                ' input timeout row, not the paired output row that versions 16 and 17 add.
                Case Else
                    For i As Short = 0 To 12S
                        Select Case True
                            Case CType(component, LSSMPRMReply).RMPort(i).Config = DMX_Config.physIN
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutIn("Timeout Port " & (i + 1).ToString & " ( IN )", i))
                            Case CType(component, LSSMPRMReply).RMPort(i).Config = DMX_Config.physOUT
                                pArrayListTool.Add(New LSSMPRMReply.Descriptor_DMX_TimeoutOut("Timeout Port " & (i + 1).ToString & " ( OUT )", i))
                            Case Else
                                ' Nix
                        End Select
                    Next
            End Select

            ' Rows appear in port order, and for each input port the IN row comes before its OUT
            ' row.
            Return pArrayListTool

        End Function

    End Class

End Namespace
