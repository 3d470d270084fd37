' Supplies a property-grid tab whose caption and icon come from resources. GetProperties passes
' LSSRCReply and Lichtrangierung objects to custom lists and returns standard properties for
' anything else. For an LSSRCReply with oem 1139, it adds one Lichtconfig row per slave, labelled
' with a two-digit index and any telescope number. A Lichtrangierung gets a fixed list of its LCon
' settings, ending with a language-dependent Telescope_Diag entry.
Imports System.ComponentModel


Namespace Protocol
Public Class RangierungTab

    Inherits System.Windows.Forms.Design.PropertyTab

    #Region "Constructor"
    ''' <summary>
    ''' Forwards to the context overload with Nothing as the context.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function


    Public Overrides ReadOnly Property TabName As String
        Get
            Return My.Resources.Strings.Str_Rangierung_props
        End Get
    End Property


    Public Overrides ReadOnly Property Bitmap As System.Drawing.Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Rangierung_Tab_Bitmap)
        End Get
    End Property
    #End Region


    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' The two listed types fall through the empty Case to the lists below; any other object
        ' returns its converter or TypeDescriptor properties immediately.
        Select Case True

            Case TypeOf component Is LSSRCReply OrElse _
                    TypeOf component Is Lichtrangierung
            Case Else
                Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)

                If tc IsNot Nothing AndAlso tc.GetPropertiesSupported(context) Then
                    Return tc.GetProperties(context, component, attributes)
                Else
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
        End Select


        Dim lTmp_PropertyDescriptorCollection As New PropertyDescriptorCollection(Nothing)

        Select Case True

            Case TypeOf component Is LSSRCReply

                ' slave is declared As Object, so Slave_Count and LCon below are resolved
                ' late-bound at run time; the cast in each branch follows the type of the selected
                ' node's tag, not the declared type of component.
                Dim slave As Object = Nothing

                'Wird eigentlich schon komplett in der Hauptform erledigt. Hier wurd der String nochmal abgerufen, weil es
                'Unklarheiten mit dem LichtconfigDescriptor gab: Wenn threre wird der Dictionary als Lichtconfig verwendet
                'würde eine Type-Exception auftreten, wenn nicht der ArtReply sondern DALDARELReply-Lichtconfig dort zurückgegeben wird. (Was nicht 
                'sein darf... .

                If TypeOf Mainform.TreeView1.SelectedNode.Tag Is DALDARELReply Then
                    slave = CType(component, DALDARELReply)
                ElseIf TypeOf Mainform.TreeView1.SelectedNode.Tag Is ArtReply Then
                    slave = CType(component, ArtReply)
                Else
                    slave = CType(component, LSSRCReply)
                End If


                Dim nick As String
                ' Any failure reading the oem leaves nick as Nothing, which matches none of the
                ' numbered cases, so no rows are added.
                Try
                    nick = Mainform.TreeView1.SelectedNode.Tag.oem
                Catch ex As Exception
                    nick = Nothing
                End Try

                Select Case nick

                    Case 1138

                    Case 1139

                        ' Runs once per slave, and a Slave_Count of 0 skips the loop entirely;
                        ' LCon is indexed from 0, so slave ct uses LCon(ct - 1).
                        For ct As Int16 = 1 To slave.Slave_Count
                            Dim sInteger As String
                            ' Pads the index to two digits: ct 7 gives "07" and ct 12 gives "12".
                            If ct < 10 And ct >= 0 Then sInteger = "0" & ct.ToString() Else sInteger = ct.ToString()

                            Dim lTelescopeSTR As String

                            ' A positive Telescope_Number is appended to the Str_Teleskop text,
                            ' while 0 leaves that label empty. For example, ct 3 with
                            ' LCon(2).Telescope_Number 5 builds the row from "03" and Str_Teleskop
                            ' followed by "5".
                            If slave.LCon(ct - 1).Telescope_Number > 0 Then lTelescopeSTR = My.Resources.Strings.Str_Teleskop + slave.LCon(ct - 1).Telescope_Number.ToString Else lTelescopeSTR = ""
                            lTmp_PropertyDescriptorCollection.Add(New LSSRCReply.Descriptor_Lichtconfig(sInteger, lTelescopeSTR))
                        Next


                    ' These oem values, like 1138, add no rows to this tab.
                    Case 2128,
                        2129,
                        2130,
                        2131,
                        1141


                End Select


            Case TypeOf component Is Lichtrangierung

                ' Eight fixed entries in this order, followed by one telescope diag entry.
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_Param_set)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_Param_set_name)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_DMX1_Out)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_DMX1_Start)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_DMX2_Out)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_DMX2_Start)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_DMX2_Len)
                lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_Telescope_Number)

                ' A German language setting selects Descriptor_LCon_Telescope_Diag; any other
                ' language selects the _en variant.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_Telescope_Diag)
                Else
                    lTmp_PropertyDescriptorCollection.Add(New Lichtrangierung.Descriptor_LCon_Telescope_Diag_en)
                End If


        End Select


        Return lTmp_PropertyDescriptorCollection

    End Function

End Class
End Namespace
