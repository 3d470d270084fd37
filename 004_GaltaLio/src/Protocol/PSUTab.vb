' Provides a property-grid tab that lists power-supply settings for a DALDARELReply or PSU_Output
' selected in the main tree. Both GetProperties overloads end in the context-aware one. It reads
' the device type from the selected node's Tag and the firmware revision from its parent node's
' Tag, then builds a new descriptor collection for that combination. Other components get their
' type converter's properties, or the default ones.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Protocol
Public Class PSUTab
    Inherits PropertyTab

    Public Overloads Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' Passes a null context, so the converter check in the other overload runs without one.
        Return GetProperties(Nothing, component, attributes)
    End Function
    ''' <summary>
    ''' Only DALDARELReply and PSU_Output get the PSU list. Any other object shows its converter's
    ''' properties, or the default ones.
    ''' </summary>
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' Select Case True runs the first case whose test is true. The two empty cases leave the
        ' Select and go on to build the PSU list, while every other component returns here.
        Select Case True
            Case TypeOf component Is GaltaLio.Protocol.DALDARELReply
            Case TypeOf component Is GaltaLio.Protocol.PSU_Output
            Case Else
                Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)
                If Not tc Is Nothing AndAlso tc.GetPropertiesSupported(context) Then
                    Return tc.GetProperties(context, component, attributes)
                Else
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
        End Select

        Dim saveprops As PropertyDescriptorCollection = New PropertyDescriptorCollection(Nothing)
        Dim typ As String
        Dim fwversion As String
        Try
            ' Tag is an Object, so oem and Revision resolve at run time. If nothing is selected,
            ' the node has no parent or a member is missing, the call throws and the Catch clears
            ' both values.
            typ = Mainform.TreeView1.SelectedNode.Tag.oem
            fwversion = Mainform.TreeView1.SelectedNode.Parent.Tag.Revision
        Catch ex As Exception
            fwversion = Nothing
            typ = Nothing
        End Try

        ' Only type 2130 adds descriptors; any other value returns the empty collection.
        Select Case typ
            Case 2130
                If TypeOf component Is DALDARELReply Then
                    saveprops.Add(New DALDARELReply.Descriptor_Input_Voltage1_PSU("PSU"))
                    ' Val reads the leading number of the revision, so "13A" gives 13 and adds the
                    ' second input voltage, while "10" gives 10 and skips it.
                    If Val(fwversion) >= 11 Then
                        saveprops.Add(New DALDARELReply.Descriptor_Input_Voltage2_PSU("PSU"))
                    End If

                    saveprops.Add(New DALDARELReply.Descriptor_Warntemp("PSU", True))
                    saveprops.Add(New DALDARELReply.Descriptor_Offtemp("PSU", True))

                    saveprops.Add(New DALDARELReply.Descriptor_PSU_Output_1(fwversion, "PSU"))
                    If Val(fwversion) >= 11 Then
                        saveprops.Add(New DALDARELReply.Descriptor_PSU_Output_2(fwversion, "PSU"))
                        saveprops.Add(New DALDARELReply.Descriptor_PSU_Output_3(fwversion, "PSU"))
                        saveprops.Add(New DALDARELReply.Descriptor_PSU_Output_4(fwversion, "PSU"))
                    End If

                ElseIf TypeOf component Is PSU_Output Then
                    ' Revisions starting with "13A" or "14A" get the 10A maximal-current
                    ' descriptor; "12" gets the other one.
                    If fwversion.StartsWith("13A") Or fwversion.StartsWith("14A") Then
                        saveprops.Add(New PSU_Output.Descriptor_Maximal_Current_PSU_10A("PSU"))
                    Else
                        saveprops.Add(New PSU_Output.Descriptor_Maximal_Current_PSU("PSU"))
                    End If

                    ' Groups as (Language = deutsch) = True, so German picks the plain
                    ' control-mode descriptor and any other language picks the _en one.
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch = True Then
                        saveprops.Add(New PSU_Output.Descriptor_Controlmode_PSU("PSU"))
                    Else
                        saveprops.Add(New PSU_Output.Descriptor_Controlmode_PSU_en("PSU"))
                    End If
                    saveprops.Add(New PSU_Output.Descriptor_Channel_PSU("PSU"))
                    saveprops.Add(New PSU_Output.Descriptor_State_PSU("PSU"))
                    saveprops.Add(New PSU_Output.Descriptor_Output_Voltage_PSU("PSU"))
                    saveprops.Add(New PSU_Output.Descriptor_Output_Current_PSU("PSU"))
                End If
        End Select

        Return saveprops
    End Function
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_PSU_Tabname

        End Get

    End Property
    Public Overrides ReadOnly Property Bitmap() As Bitmap

        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_PSU_Tab)

        End Get
    End Property

End Class
End Namespace
