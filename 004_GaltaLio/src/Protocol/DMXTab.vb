' Supplies the property-grid tab for DMX settings: the grid reads TabName and Bitmap for the tab
' button and calls GetProperties to fill the tab. GetProperties first checks whether the object is
' one of five handled types. Any other object gets its ordinary properties from its TypeConverter
' or from TypeDescriptor. For a DALDARELReply, the oem value of the tree node selected in Mainform
' picks which descriptors are listed, and some of them also depend on values on the reply. The
' four smaller types get a mostly fixed set.
Imports System.ComponentModel


Namespace Protocol
Public Class DMXTab

    Inherits System.Windows.Forms.Design.PropertyTab

    #Region "Constructor"
    ''' <summary>
    ''' Overload without a context; it forwards to the three-argument version with Nothing as the
    ''' context, so both entry points build the same collection.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function


    ''' <summary>
    ''' Caption of the tab, read from the string resources on each access.
    ''' </summary>
    Public Overrides ReadOnly Property TabName As String
        Get
            Return My.Resources.Strings.Str_DMX_Tabname
        End Get
    End Property


    ''' <summary>
    ''' Icon for the tab button; the resource string is passed to Mainform.GetBitmapFromRessource,
    ''' which supplies the image.
    ''' </summary>
    Public Overrides ReadOnly Property Bitmap As System.Drawing.Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_DMX_Tab)
        End Get
    End Property
    #End Region




    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' The five listed types match an empty Case and fall out of this Select to the custom
        ' lists below. Every other object returns here with its standard properties, so none of
        ' the code after this block runs for it.
        Select Case True

            Case TypeOf component Is DALDARELReply OrElse _
                TypeOf component Is DMX_OutputBehaviour OrElse _
                TypeOf component Is PDim_OutputBehaviour OrElse _
                TypeOf component Is MG_Timeouts OrElse _
                TypeOf component Is RC_Timeouts


            Case Else
                Dim tc As TypeConverter = TypeDescriptor.GetConverter(component)

                ' A converter that reports GetPropertiesSupported for this context supplies the
                ' list (the context is Nothing when called through the short overload); otherwise
                ' TypeDescriptor returns the component's properties filtered by the given
                ' attributes.
                If tc IsNot Nothing AndAlso tc.GetPropertiesSupported(context) Then
                    Return tc.GetProperties(context, component, attributes)
                Else
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
        End Select



        ' Starts empty and each branch below appends descriptors, so a branch that adds nothing
        ' leaves the tab empty for that object.
        Dim lTmp_PropertyDescriptorCollection As New PropertyDescriptorCollection(Nothing)

        Dim nick As String
        ' The oem value is read late-bound from the tag of the node selected in Mainform's tree
        ' and stored as a String; any failure, such as no node being selected, leaves nick as
        ' Nothing.
        Try
            nick = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            nick = Nothing
        End Try


        Select Case True


            Case TypeOf component Is DALDARELReply

                ' nick is a String, so each Case compares it as a number: "1138" matches Case
                ' 1138. A Nothing nick converts to 0 and matches no case, just like an unlisted
                ' value, so nothing is added.
                Select Case nick

                    Case 1138
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        ' Slow DMX is listed only when valSlow_Dmx is at least 3; a value of 2
                        ' hides it.
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_MG_Timeouts("DMX"))

                        ' A German language setting selects Descriptor_Filter_config; any other
                        ' language selects the _en variant.
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Filter_config("DMX"))
                        Else
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Filter_config_en("DMX"))
                        End If

                    ' oem 1139 adds no descriptors on this tab.
                    Case 1139

                    Case 3904

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Discovery_Time("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Options("DMX"))

                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Patching("DMX"))
                        Else
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Patching_en("DMX"))
                        End If


                    ' Same timing descriptors as 1138, but followed by the MP output behaviour
                    ' instead of the MG timeouts and filter configuration.
                    Case 2128

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_MP_OutputBehaviour("DMX"))


                    Case 2129

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))

                        ' Protlen is listed only for a positive DMX_tx_Protlen; 0 hides it.
                        If CType(component, DALDARELReply).DMX_tx_Protlen > 0 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_DMX_tx_Protlen("DMX"))


                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_MP_OutputBehaviour("DMX"))

                        ' Val reads the leading number of Board_Revision, so a revision of 12
                        ' hides the RDM entries and 13 shows them; text without a leading number
                        ' reads as 0 and hides them.
                        If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Discovery_Time("DMX"))
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Options("DMX"))
                        End If



                    ' Matches 2129 except that the RDM descriptors are constructed with "2. DMX"
                    ' instead of "DMX".
                    Case 2130

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))

                        If CType(component, DALDARELReply).DMX_tx_Protlen > 0 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_DMX_tx_Protlen("DMX"))

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_MP_OutputBehaviour("DMX"))

                        If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Discovery_Time("2. DMX"))
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Options("2. DMX"))
                        End If


                    ' oem 2131 gets only break length, mark length and, when valSlow_Dmx reaches
                    ' 3, Slow DMX.
                    Case 2131

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))

                    ' Like 2130, but with the PDim output behaviour in place of the MP one and a
                    ' revision threshold of 21 instead of 13 for the RDM entries.
                    Case 1141

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Breaklen("DMX"))
                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Dmx_tx_Marklen("DMX"))
                        If CType(component, DALDARELReply).valSlow_Dmx >= 3 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_Slow_DMX("DMX"))
                        If CType(component, DALDARELReply).DMX_tx_Protlen > 0 Then lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_DMX_tx_Protlen("DMX"))

                        lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_PDim_OutputBehaviour("DMX"))

                        If Val(CType(component, DALDARELReply).Board_Revision) >= 21 Then
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Discovery_Time("2. DMX"))
                            lTmp_PropertyDescriptorCollection.Add(New DALDARELReply.Descriptor_RDM_Options("2. DMX"))
                        End If

                End Select


            Case TypeOf component Is DMX_OutputBehaviour

                ' Bit 0 of each of the four DMXOut_Config entries, read late-bound, decides
                ' whether that output's behaviour row appears: an entry of 3 gives 3 And 1 = 1 and
                ' shows it, while an entry of 2 gives 0 and hides it.
                If (component.DMXOut_Config(0) And 1) = 1 Then lTmp_PropertyDescriptorCollection.Add(New DMX_OutputBehaviour.Descriptor_DMXOut1_Behaviour)
                If (component.DMXOut_Config(1) And 1) = 1 Then lTmp_PropertyDescriptorCollection.Add(New DMX_OutputBehaviour.Descriptor_DMXOut2_Behaviour)
                If (component.DMXOut_Config(2) And 1) = 1 Then lTmp_PropertyDescriptorCollection.Add(New DMX_OutputBehaviour.Descriptor_DMXOut3_Behaviour)
                If (component.DMXOut_Config(3) And 1) = 1 Then lTmp_PropertyDescriptorCollection.Add(New DMX_OutputBehaviour.Descriptor_DMXOut4_Behaviour)



            Case TypeOf component Is PDim_OutputBehaviour

                ' Outputs 2 to 4 always get a dimming behaviour row; no descriptor is added for
                ' output 1.
                lTmp_PropertyDescriptorCollection.Add(New PDim_OutputBehaviour.Descriptor_DMXOut2_Behaviour_Dim)
                lTmp_PropertyDescriptorCollection.Add(New PDim_OutputBehaviour.Descriptor_DMXOut3_Behaviour_Dim)
                lTmp_PropertyDescriptorCollection.Add(New PDim_OutputBehaviour.Descriptor_DMXOut4_Behaviour_Dim)


            Case TypeOf component Is MG_Timeouts

                ' Fixed list of two DMX input timeouts followed by eight DMX output timeouts,
                ' regardless of the component's values.
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXIn1_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXIn2_Tmo)

                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut1_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut2_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut3_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut4_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut5_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut6_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut7_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New MG_Timeouts.Descriptor_DMXOut8_Tmo)


            Case TypeOf component Is RC_Timeouts
                ' Eight output timeouts only; unlike MG_Timeouts, there are no input entries.
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut1_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut2_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut3_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut4_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut5_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut6_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut7_Tmo)
                lTmp_PropertyDescriptorCollection.Add(New RC_Timeouts.Descriptor_DMXOut8_Tmo)

            ' Not reached, because the gate above lets only the five types handled by the cases
            ' above get this far.
            Case Else

        End Select
        Return lTmp_PropertyDescriptorCollection

    End Function

End Class
End Namespace
