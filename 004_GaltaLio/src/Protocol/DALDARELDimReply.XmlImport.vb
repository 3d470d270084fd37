' Loads a DimReply parameter set from an XML file into this object's fields and reports what it
' found in a Returnstructure. GetXML either asks the user for a file or takes the path it is
' given, then moves one XmlTextReader forward in three passes: up to the GaltaLio element, up to
' the first element whose name begins with DimReply, and then over every later element, copying
' its attributes into fields. Each DimmerSetup_n element is handed to GetDimmersetup along with
' the same reader and the rev string, and rev picks one of two attribute layouts. Any exception
' ends the import with an error box, and fields assigned before it keep their new values.
Imports System.ComponentModel
Imports GaltaLio.Helper

Namespace Protocol
    Partial Public Class DALDARELDimReply
        Implements ICustomTypeDescriptor

#Region "Xml-Einlesefunktionen"

        ''' <summary>
        ''' The result carries only file and status data. datei is the chosen or given path, xml_ok
        ''' turns True once a GaltaLio element is seen, type becomes "Dimm" once a DimReply element
        ''' is seen, and oem comes from the OEM element. The imported settings are written straight
        ''' into this instance's fields, not into the result. rev is not used here; it is passed
        ''' unchanged to GetDimmersetup.
        ''' </summary>
        Public Function GetXML(ByVal _datei As String, ByVal rev As String) As Returnstructure

            ' These defaults are what the caller gets back when the dialog is cancelled, and they
            ' stay in place for anything the file never sets.
            Dim myreturn As New Returnstructure
            myreturn.oem = 0
            myreturn.type = ""
            myreturn.xml_ok = False
            myreturn.datei = ""

            Dim mystream As System.IO.FileStream
            Dim mydatei As String
            mydatei = Nothing


            Dim mydialog As New OpenFileDialog
            ' The start folder comes from the shared Mainform path, which is rewritten below after
            ' a successful pick, so the next dialog opens where the last file was found.
            mydialog.InitialDirectory = Mainform.akt_ofd_pfad
            mydialog.Title = My.Resources.Strings.Name_OpenFileDialog
            mydialog.Filter = "XML Files (*.xml)|*.xml"
            mydialog.FilterIndex = 2
            mydialog.RestoreDirectory = True
            ' Mainform's ofd_centering timer is set to 100 and enabled before the decision on
            ' whether a dialog is shown at all.
            Mainform.ofd_centering.Interval = 100
            Mainform.ofd_centering.Enabled = True

            'Select-File abfragen

            If _datei Is Nothing Then
                If mydialog.ShowDialog() = DialogResult.OK Then
                    Mainform.akt_ofd_pfad = mydialog.FileName
                    ' Trims the picked file name back to its folder, one character at a time, so
                    ' that it ends in the separator. Example: "C:\data\set.xml" loses "set.xml"
                    ' and becomes "C:\data\". The body runs before the test, so at least one
                    ' character is always removed.
                    Do
                        Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove(Mainform.akt_ofd_pfad.Length - 1, 1)
                    Loop Until Mainform.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)
                    ' The file is opened only to read its full path from the stream's Name and is
                    ' closed at once. The XML reader below opens it again by that path.
                    mystream = CType(mydialog.OpenFile(), System.IO.FileStream)
                    mydatei = mystream.Name.ToString
                    mystream.Close()
                    myreturn.datei = mydatei
                Else
                    ' On cancel, no field of this object is touched and datei stays empty.
                    Return myreturn
                End If
            Else
                mydatei = _datei
                myreturn.datei = mydatei
            End If


            ' The reader is created outside the Try, but the Finally closes it on every path,
            ' including the Returns inside the Catch blocks.
            Dim xmlstream As New Xml.XmlTextReader(mydatei)
            Try
                ' Skips everything until the GaltaLio element. If it is missing, the reader
                ' reaches the end, xml_ok stays False and the loops below read nothing.
                While xmlstream.Read
                    Select Case xmlstream.NodeType
                        Case Xml.XmlNodeType.Element
                            Select Case xmlstream.Name
                                Case "GaltaLio"
                                    myreturn.xml_ok = True
                                    Exit While
                            End Select
                    End Select
                End While
                ' The second pass continues from where the first stopped. Elements between
                ' GaltaLio and the first DimReply-prefixed element are skipped, so settings are
                ' only read when they come after that element. If no such element exists, the
                ' reader runs to the end and the third pass reads nothing, even though xml_ok may
                ' already be True.
                While xmlstream.Read
                    Select Case xmlstream.NodeType
                        Case Xml.XmlNodeType.Element
                            If xmlstream.Name.ToString.StartsWith("DimReply") Then
                                myreturn.type = "Dimm"
                                Exit While
                            End If
                    End Select

                End While

                ' The third pass runs only when GaltaLio was found. It treats every remaining
                ' element the same way, without regard to nesting depth, and ignores names it does
                ' not list.
                If myreturn.xml_ok = True Then

                    While xmlstream.Read
                        Select Case xmlstream.NodeType

                            Case Xml.XmlNodeType.Element
                                Select Case xmlstream.Name
                                    Case "OEM"
                                        ' Attributes are taken by position, not by name, so their
                                        ' order in the file matters. Val reads the leading number
                                        ' of the text, so "12V" gives 12 and text without a
                                        ' leading number gives 0. CInt then rounds any fraction.
                                        myreturn.oem = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Dimmer_Type"
                                        ' One attribute value is cast into three different enum
                                        ' types, so all three fields hold the same number. An enum
                                        ' cast does not reject numbers that have no named member.
                                        valDimmer_Type_alt = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), DimmerType_alt)
                                        valDimmer_Type_neu = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), DimmerType_neu)
                                        valDimmer_Type_shuttle = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), DimmerType_shuttle)
                                    Case "Phase_Conn1"
                                        valPhase_Conn1 = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), Phase_conn)
                                    Case "Phase_Conn2"
                                        valPhase_Conn2 = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), Phase_conn)
                                    Case "Phase_Conn3"
                                        valPhase_Conn3 = CType(CInt(Val(xmlstream.GetAttribute(0).ToString)), Phase_conn)
                                    Case "Nom_Line_Voltage1"
                                        valNom_Line_Voltage1 = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Nom_Line_Voltage2"
                                        valNom_Line_Voltage2 = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Nom_Line_Voltage3"
                                        valNom_Line_Voltage3 = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Line_Max_Current1"
                                        ' CByte throws an OverflowException for values above 255
                                        ' or below 0 after rounding, which ends the whole import
                                        ' at the matching Catch.
                                        valLine_Max_Current1 = CByte(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Line_Max_Current2"
                                        valLine_Max_Current2 = CByte(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Line_Max_Current3"
                                        valLine_Max_Current3 = CByte(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Sum_Max_Current"
                                        valSum_Max_Current = CByte(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "Sum_Max_CurrentWM"
                                        valSum_Max_CurrentWM = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                    Case "DimmerSetup_1"
                                        ' Element DimmerSetup_n fills slot n - 1, so the 24 names
                                        ' map to indexes 0 through 23.
                                        Call GetDimmersetup(0, xmlstream, rev)
                                    Case "DimmerSetup_2"
                                        Call GetDimmersetup(1, xmlstream, rev)
                                    Case "DimmerSetup_3"
                                        Call GetDimmersetup(2, xmlstream, rev)
                                    Case "DimmerSetup_4"
                                        Call GetDimmersetup(3, xmlstream, rev)
                                    Case "DimmerSetup_5"
                                        Call GetDimmersetup(4, xmlstream, rev)
                                    Case "DimmerSetup_6"
                                        Call GetDimmersetup(5, xmlstream, rev)
                                    Case "DimmerSetup_7"
                                        Call GetDimmersetup(6, xmlstream, rev)
                                    Case "DimmerSetup_8"
                                        Call GetDimmersetup(7, xmlstream, rev)
                                    Case "DimmerSetup_9"
                                        Call GetDimmersetup(8, xmlstream, rev)
                                    Case "DimmerSetup_10"
                                        Call GetDimmersetup(9, xmlstream, rev)
                                    Case "DimmerSetup_11"
                                        Call GetDimmersetup(10, xmlstream, rev)
                                    Case "DimmerSetup_12"
                                        Call GetDimmersetup(11, xmlstream, rev)
                                    Case "DimmerSetup_13"
                                        Call GetDimmersetup(12, xmlstream, rev)
                                    Case "DimmerSetup_14"
                                        Call GetDimmersetup(13, xmlstream, rev)
                                    Case "DimmerSetup_15"
                                        Call GetDimmersetup(14, xmlstream, rev)
                                    Case "DimmerSetup_16"
                                        Call GetDimmersetup(15, xmlstream, rev)
                                    Case "DimmerSetup_17"
                                        Call GetDimmersetup(16, xmlstream, rev)
                                    Case "DimmerSetup_18"
                                        Call GetDimmersetup(17, xmlstream, rev)
                                    Case "DimmerSetup_19"
                                        Call GetDimmersetup(18, xmlstream, rev)
                                    Case "DimmerSetup_20"
                                        Call GetDimmersetup(19, xmlstream, rev)
                                    Case "DimmerSetup_21"
                                        Call GetDimmersetup(20, xmlstream, rev)
                                    Case "DimmerSetup_22"
                                        Call GetDimmersetup(21, xmlstream, rev)
                                    Case "DimmerSetup_23"
                                        Call GetDimmersetup(22, xmlstream, rev)
                                    Case "DimmerSetup_24"
                                        Call GetDimmersetup(23, xmlstream, rev)

                                    Case "OptionRelaySetup_1"
                                        ' Each option relay element holds four positional
                                        ' attributes: address, level, and backup and manual levels
                                        ' as onoff values. Its number n fills valOptRel(n - 1).
                                        valOptRel(0).Opt_Rel_Adr = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                        valOptRel(0).Opt_Rel_Lvl = CInt(Val(xmlstream.GetAttribute(1).ToString))
                                        valOptRel(0).Opt_Rel_Backup_Lvl = CType(CInt(Val(xmlstream.GetAttribute(2).ToString)), onoff)
                                        valOptRel(0).Opt_Rel_Manual_Lvl = CType(CInt(Val(xmlstream.GetAttribute(3).ToString)), onoff)
                                    Case "OptionRelaySetup_2"
                                        valOptRel(1).Opt_Rel_Adr = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                        valOptRel(1).Opt_Rel_Lvl = CInt(Val(xmlstream.GetAttribute(1).ToString))
                                        valOptRel(1).Opt_Rel_Backup_Lvl = CType(CInt(Val(xmlstream.GetAttribute(2).ToString)), onoff)
                                        valOptRel(1).Opt_Rel_Manual_Lvl = CType(CInt(Val(xmlstream.GetAttribute(3).ToString)), onoff)
                                    Case "OptionRelaySetup_3"
                                        valOptRel(2).Opt_Rel_Adr = CInt(Val(xmlstream.GetAttribute(0).ToString))
                                        valOptRel(2).Opt_Rel_Lvl = CInt(Val(xmlstream.GetAttribute(1).ToString))
                                        valOptRel(2).Opt_Rel_Backup_Lvl = CType(CInt(Val(xmlstream.GetAttribute(2).ToString)), onoff)
                                        valOptRel(2).Opt_Rel_Manual_Lvl = CType(CInt(Val(xmlstream.GetAttribute(3).ToString)), onoff)
                                End Select
                        End Select
                    End While
                End If
            Catch ex As System.NullReferenceException
                ' Returning here leaves every field set before the failure changed, and xml_ok may
                ' already be True, so the result alone does not show that the import stopped
                ' partway.
                CCoreHelper.DebugPrint("NullReferenceException 0x30156: " & ex.ToString)
                MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)
                Return myreturn
            Catch ex As System.OverflowException
                ' Mostly comes from CByte or CInt conversions when a number does not fit its
                ' target type.
                CCoreHelper.DebugPrint("OverflowException 0x301E2: " & ex.ToString)
                MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)
                Return myreturn
            Catch ex As Exception
                ' Catches everything else, for example a missing file or malformed XML raised by
                ' Read, or an element with fewer attributes than the positions asked for.
                CCoreHelper.DebugPrint("Exception 0x30157: " & ex.ToString)
                MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)
                Return myreturn

            Finally
                xmlstream.Close()
            End Try
            ' Reached only when the reader has run to the end of the file without an exception.
            Return myreturn

        End Function

        ''' <summary>
        ''' Copies one dimmer channel's attributes from the element the reader is on into slot nr.
        ''' The layout depends on rev: from 23 upward there are 11 attributes, all going to
        ''' valDimmerWM; below 23 there are 14, split between valDimmer and valRelay. Each value is
        ''' parsed with Val and narrowed with CInt or CByte, so out-of-range numbers throw into
        ''' GetXML's Catch blocks.
        ''' </summary>
        Sub GetDimmersetup(ByVal nr As Short, ByVal xr As Xml.XmlReader, ByVal rev As String)

            ' Val takes only the leading number, so rev "23" or "23.4" selects the newer layout,
            ' while "22" or text that does not start with a number (Val gives 0) selects the older
            ' one.
            If Val(rev) >= 23 Then
                ' In this layout, positions 0 to 10 are output, mode, curve, switch level,
                ' minimum, maximum, fade-in and fade-out values, backup level, manual level and
                ' config bits.
                valDimmerWM(nr).Out1 = CInt(Val(xr.GetAttribute(0).ToString))
                valDimmerWM(nr).Mode = CType(CByte(Val(xr.GetAttribute(1).ToString)), DimmerMode)
                valDimmerWM(nr).Curve = CType(CByte(Val(xr.GetAttribute(2).ToString)), DimmerCurve)
                valDimmerWM(nr).Swlvl1 = CByte(Val(xr.GetAttribute(3).ToString))
                valDimmerWM(nr).Minlvl = CByte(Val(xr.GetAttribute(4).ToString))
                valDimmerWM(nr).Maxlvl = CByte(Val(xr.GetAttribute(5).ToString))
                valDimmerWM(nr).valTin = CByte(Val(xr.GetAttribute(6).ToString))
                valDimmerWM(nr).valTout = CByte(Val(xr.GetAttribute(7).ToString))
                valDimmerWM(nr).Backlvl = CByte(Val(xr.GetAttribute(8).ToString))
                valDimmerWM(nr).Manlvl = CByte(Val(xr.GetAttribute(9).ToString))
                valDimmerWM(nr).BitsWM = CType(CByte(Val(xr.GetAttribute(10).ToString)), DimConfigBitsWM)
            Else
                ' In the older layout, the second output (position 1) and the second switch level
                ' (position 6) go into valRelay(nr), and the other twelve positions go into
                ' valDimmer(nr). This shifts every later index by one or two compared with the
                ' newer layout.
                valDimmer(nr).Out1 = CInt(Val(xr.GetAttribute(0).ToString))
                valRelay(nr).Out2 = CInt(Val(xr.GetAttribute(1).ToString))
                valDimmer(nr).Out3 = CInt(Val(xr.GetAttribute(2).ToString))
                valDimmer(nr).Mode = CType(CByte(Val(xr.GetAttribute(3).ToString)), DimmerMode)
                valDimmer(nr).Curve = CType(CByte(Val(xr.GetAttribute(4).ToString)), DimmerCurve)
                valDimmer(nr).Swlvl1 = CByte(Val(xr.GetAttribute(5).ToString))
                valRelay(nr).Swlvl2 = CByte(Val(xr.GetAttribute(6).ToString))
                valDimmer(nr).Minlvl = CByte(Val(xr.GetAttribute(7).ToString))
                valDimmer(nr).Maxlvl = CByte(Val(xr.GetAttribute(8).ToString))
                valDimmer(nr).valTin = CByte(Val(xr.GetAttribute(9).ToString))
                valDimmer(nr).valTout = CByte(Val(xr.GetAttribute(10).ToString))
                valDimmer(nr).Backlvl = CByte(Val(xr.GetAttribute(11).ToString))
                valDimmer(nr).Manlvl = CByte(Val(xr.GetAttribute(12).ToString))
                valDimmer(nr).Bits = CType(CByte(Val(xr.GetAttribute(13).ToString)), DimConfigBits)
            End If
        End Sub

#End Region

    End Class
End Namespace
