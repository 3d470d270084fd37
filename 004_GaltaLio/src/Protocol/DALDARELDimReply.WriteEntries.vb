' Turns protocol reply data into XML elements through an XmlTextWriter and normalises dotted
' address strings. Write_XML_Entry picks its layout from the prefix of the element name.
' "DimmerSetup" names write one dimmer channel element, and "OptionRelaySetup" names write one
' option relay element. Any other name writes a plain element carrying one attribute.
' prepare_to_parse strips leading zeros from each part of a four-part dotted string and rebuilds
' it.
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Net.Sockets
Imports System.ComponentModel
Imports System.IO.Ports

Namespace Protocol
Partial Public Class DALDARELDimReply
    Implements System.ComponentModel.ICustomTypeDescriptor
#Region "private subs --------------------------------------------------"

    ''' <summary>
    ''' Writes one complete element per call and closes it before returning, so the caller only has
    ''' to position TW. attribtype is read only by the plain branch, and wert00 only by the
    ''' DimmerSetup branch. For numbered elements, the channel's Number gets 1 added in the element
    ''' name.
    ''' </summary>
    Private Sub Write_XML_Entry(ByVal TW As System.Xml.XmlTextWriter, ByVal ElementString As String, Optional ByVal attribtype As String = Nothing, Optional ByVal wert0 As Object = Nothing, Optional ByVal wert00 As Object = Nothing)
        Dim DALDARELDimReplyChanlvar As DALDARELDimReplyChan
        Dim DALDARELRelReplyChanlvar As DALDARELRelReplyChan
        Dim DALDARELDimReplyRelvar As GaltaLio.Protocol.DALDARELDimReplyRel
        Dim DALDARELDimReplyChanWMlvar As DALDARELDimReplyChanWM
        If ElementString.StartsWith("DimmerSetup") Then
            Try
                ' wert0 is tried as DALDARELDimReplyChan first, paired with the relay channel in
                ' wert00. Out2, Swlvl2 and NonDim_Output_Current come from wert00, not from wert0.
                DALDARELDimReplyChanlvar = CType(wert0, DALDARELDimReplyChan)
                ' Both casts run before WriteStartElement, so when either one throws, no element
                ' is open yet and the catch block can start its own element cleanly.
                DALDARELRelReplyChanlvar = CType(wert00, DALDARELRelReplyChan)
                ' The suffix is one-based: a channel with Number 0 produces "DimmerSetup_1", and
                ' Number 3 with "DimmerSetup" produces "DimmerSetup_4".
                TW.WriteStartElement(ElementString & "_" & (DALDARELDimReplyChanlvar.Number + 1).ToString)

                TW.WriteAttributeString("Out1", DALDARELDimReplyChanlvar.Out1)
                TW.WriteAttributeString("Out2", DALDARELRelReplyChanlvar.Out2)
                TW.WriteAttributeString("Out3", DALDARELDimReplyChanlvar.Out3)
                ' CByte writes the value as decimal text of a Byte. A value outside 0 to 255
                ' raises an OverflowException, which this Try does not catch.
                TW.WriteAttributeString("Mode", CByte(DALDARELDimReplyChanlvar.Mode))
                TW.WriteAttributeString("Curve", CByte(DALDARELDimReplyChanlvar.Curve))

                TW.WriteAttributeString("Swlvl1", DALDARELDimReplyChanlvar.Swlvl1)
                TW.WriteAttributeString("Swlvl2", DALDARELRelReplyChanlvar.Swlvl2)

                TW.WriteAttributeString("Minlvl", DALDARELDimReplyChanlvar.Minlvl)
                TW.WriteAttributeString("Maxlvl", DALDARELDimReplyChanlvar.Maxlvl)

                TW.WriteAttributeString("Tin", DALDARELDimReplyChanlvar.valTin)
                TW.WriteAttributeString("Tout", DALDARELDimReplyChanlvar.valTout)

                TW.WriteAttributeString("Backlvl", DALDARELDimReplyChanlvar.Backlvl)
                TW.WriteAttributeString("Manlvl", DALDARELDimReplyChanlvar.Manlvl)

                TW.WriteAttributeString("Bits", CByte(DALDARELDimReplyChanlvar.Bits))
                TW.WriteAttributeString("Ioffset", DALDARELDimReplyChanlvar.Ioffset)
                TW.WriteAttributeString("Relaybits", CByte(DALDARELDimReplyChanlvar.Relaybits))

                TW.WriteAttributeString("Pwmlvl", DALDARELDimReplyChanlvar.Pwmlvl)
                TW.WriteAttributeString("Ti", DALDARELDimReplyChanlvar.Ti)
                TW.WriteAttributeString("To", DALDARELDimReplyChanlvar.To_)
                ' Mbits goes through CInt rather than CByte, so its range is not limited to one
                ' byte here.
                TW.WriteAttributeString("Mbits", CInt(DALDARELDimReplyChanlvar.Mbits))
                TW.WriteAttributeString("Curdown", DALDARELDimReplyChanlvar.Curdown)

                TW.WriteAttributeString("Dimmer_Errs", CByte(DALDARELDimReplyChanlvar.Dimmer_Errs))

                TW.WriteAttributeString("Cube_Temp", DALDARELDimReplyChanlvar.Cube_Temp)
                TW.WriteAttributeString("Dimmer_Output_Current", DALDARELDimReplyChanlvar.Dimmer_Output_Current)
                TW.WriteAttributeString("NonDim_Output_Current", DALDARELRelReplyChanlvar.NonDim_Output_Current)

                TW.WriteEndElement()
            Catch ex As InvalidCastException
                ' Reached when either cast above throws InvalidCastException. wert0 is then read
                ' as DALDARELDimReplyChanWM, which writes BitsWM and RelaybitsWM and has no Out2, Out3,
                ' Swlvl2 or NonDim_Output_Current attributes.
                DALDARELDimReplyChanWMlvar = CType(wert0, DALDARELDimReplyChanWM)
                ' If wert0 is not a DALDARELDimReplyChanWM either, this cast throws again, and
                ' that exception leaves the method, because it is raised inside the Catch block.
                TW.WriteStartElement(ElementString & "_" & (DALDARELDimReplyChanWMlvar.Number + 1).ToString)

                TW.WriteAttributeString("Out1", DALDARELDimReplyChanWMlvar.Out1)
                TW.WriteAttributeString("Mode", CByte(DALDARELDimReplyChanWMlvar.Mode))
                TW.WriteAttributeString("Curve", CByte(DALDARELDimReplyChanWMlvar.Curve))

                TW.WriteAttributeString("Swlvl1", DALDARELDimReplyChanWMlvar.Swlvl1)

                TW.WriteAttributeString("Minlvl", DALDARELDimReplyChanWMlvar.Minlvl)
                TW.WriteAttributeString("Maxlvl", DALDARELDimReplyChanWMlvar.Maxlvl)

                TW.WriteAttributeString("Tin", DALDARELDimReplyChanWMlvar.valTin)
                TW.WriteAttributeString("Tout", DALDARELDimReplyChanWMlvar.valTout)

                TW.WriteAttributeString("Backlvl", DALDARELDimReplyChanWMlvar.Backlvl)
                TW.WriteAttributeString("Manlvl", DALDARELDimReplyChanWMlvar.Manlvl)

                ' The WM form writes BitsWM and RelaybitsWM in place of Bits and Relaybits.
                ' Readers of the XML therefore need to expect either attribute name under the same
                ' DimmerSetup element name.
                TW.WriteAttributeString("BitsWM", CByte(DALDARELDimReplyChanWMlvar.BitsWM))
                TW.WriteAttributeString("Ioffset", DALDARELDimReplyChanWMlvar.Ioffset)
                TW.WriteAttributeString("RelaybitsWM", CByte(DALDARELDimReplyChanWMlvar.RelaybitsWM))

                TW.WriteAttributeString("Pwmlvl", DALDARELDimReplyChanWMlvar.Pwmlvl)
                TW.WriteAttributeString("Ti", DALDARELDimReplyChanWMlvar.Ti)
                TW.WriteAttributeString("To", DALDARELDimReplyChanWMlvar.To_)
                TW.WriteAttributeString("Mbits", CInt(DALDARELDimReplyChanWMlvar.Mbits))
                TW.WriteAttributeString("Curdown", DALDARELDimReplyChanWMlvar.Curdown)

                TW.WriteAttributeString("Dimmer_Errs", CByte(DALDARELDimReplyChanWMlvar.Dimmer_Errs))

                TW.WriteAttributeString("Cube_Temp", DALDARELDimReplyChanWMlvar.Cube_Temp)
                TW.WriteAttributeString("Dimmer_Output_Current", DALDARELDimReplyChanWMlvar.Dimmer_Output_Current)

                TW.WriteEndElement()


            End Try

        ElseIf ElementString.StartsWith("OptionRelaySetup") Then
            ' Only wert0 is used here, and it must be a DALDARELDimReplyRel. This cast has no Try,
            ' so a wrong type goes straight to the caller.
            DALDARELDimReplyRelvar = CType(wert0, DALDARELDimReplyRel)
            TW.WriteStartElement(ElementString & "_" & (DALDARELDimReplyRelvar.Number + 1).ToString)

            TW.WriteAttributeString("Opt_Rel_Adr", DALDARELDimReplyRelvar.Opt_Rel_Adr)
            TW.WriteAttributeString("Opt_Rel_Lvl", DALDARELDimReplyRelvar.Opt_Rel_Lvl)
            ' The backup and manual levels are written as Integer text, while the error bits below
            ' are narrowed with CByte.
            TW.WriteAttributeString("Opt_Rel_Backup_Lvl", CInt(DALDARELDimReplyRelvar.Opt_Rel_Backup_Lvl))
            TW.WriteAttributeString("Opt_Rel_Manual_Lvl", CInt(DALDARELDimReplyRelvar.Opt_Rel_Manual_Lvl))
            TW.WriteAttributeString("Opt_Rel_MaxCurr", DALDARELDimReplyRelvar.Opt_Rel_MaxCurr)
            TW.WriteAttributeString("Opt_Rel_Output_Current", DALDARELDimReplyRelvar.Opt_Rel_Output_Current)
            TW.WriteAttributeString("Opt_Rel_Errs", CByte(DALDARELDimReplyRelvar.Opt_Rel_Errs))

            TW.WriteEndElement()
        Else
            ' In this fallback, the element name is ElementString unchanged, with no number
            ' suffix. It gets exactly one attribute, named attribtype and holding wert0.
            TW.WriteStartElement(ElementString)
            TW.WriteAttributeString(attribtype, wert0)
            TW.WriteEndElement()
        End If
    End Sub
#End Region


    Public Function prepare_to_parse(ByVal ip As String) As String

        If ip Is Nothing Then Return "0.0.0.0"
        If ip.StartsWith("XML") Then Return "0.0.0.0"
        ' A string with fewer than four parts makes the index at the Return throw
        ' IndexOutOfRangeException. Parts after the fourth are ignored.
        Dim Werte() As String = ip.Split(New Char() {"."})
        Dim ind As Short
        For ind = 0 To Werte.Length - 1
            ' Removing one zero per test, twice, covers three-digit parts: "001" becomes "01",
            ' then "1". "000" becomes "00", then "0", and is kept as it is.
            If Werte(ind).StartsWith("0") Then
                Werte(ind) = Werte(ind).Substring(1)
            End If
            If Werte(ind).StartsWith("0") Then
                Werte(ind) = Werte(ind).Substring(1)
            End If
            ' This catches parts that were all zeros or empty, such as "00" stripped down to "",
            ' and turns them into "0".
            If Werte(ind) = "" Then
                Werte(ind) = "0"
            End If
        Next
        Return Werte(0) & "." & Werte(1) & "." & Werte(2) & "." & Werte(3)
    End Function

End Class
End Namespace
