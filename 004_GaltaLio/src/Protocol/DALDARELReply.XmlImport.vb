' Loads a GaltaLio XML file into a Returnstructure holding an OEM value, a type string, an xml_ok
' flag and a file path. GetXML picks the source. With no name, it asks the user through an
' open-file dialog and remembers the folder in Mainform and the registry. With a name containing
' DALDAREL_MP_, it parses only one numbered entry itself. Any other name goes straight to
' ReadFromXML. Both parsers first look for a GaltaLio element and then pass elements to
' GetParameters, keeping any non-zero oem and non-empty type it returns.
Imports System.ComponentModel
Imports System.IO
Imports GaltaLio.Protocol
Imports System.Xml
Imports System.Windows.Forms
Imports GaltaLio.Helper


Namespace Protocol

    Partial Public Class DALDARELReply

        Implements ICustomTypeDescriptor


        ''' <summary>
        ''' Returns the parsed result for a file; position is used only for DALDAREL_MP_ files,
        ''' where it picks the entry counted by DALDARELReply_ elements.
        ''' </summary>
        Public Function GetXML(ByVal _datei As String, ByVal position As Short) As Returnstructure

            Dim datei As String = Nothing

            Dim result As Returnstructure

            ' A cancelled dialog returns these values unchanged.
            result.oem = OEM.OemUnknownOrNotRegistred
            result.type = ""

            result.xml_ok = False
            result.datei = ""

            If _datei Is Nothing Then

                ' Using disposes the dialog on every exit from this block, including the early
                ' Return on cancel.
                Using ofd As New OpenFileDialog
                    With ofd

                        .InitialDirectory = Mainform.akt_ofd_pfad
                        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)

                        .Title = My.Resources.Strings.Name_OpenFileDialog
                        .Filter = "XML Files (*.xml)|*.xml"
                        .FilterIndex = 2
                        .RestoreDirectory = True

                        ' The timer is started before ShowDialog, which blocks until the user
                        ' closes the dialog.
                        Mainform.ofd_centering.Interval = 100
                        Mainform.ofd_centering.Enabled = True

                        If .ShowDialog() = DialogResult.OK Then
                            Dim myStream As FileStream

                            Mainform.akt_ofd_pfad = .FileName
                            ' The registry gets the full selected path, including the file name,
                            ' because the trimming loop below runs after this write.
                            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)
                            ' Drops characters from the end until a separator is last, leaving the
                            ' folder: C:\data\a.xml becomes C:\data\. As a Do...Loop Until it
                            ' always removes at least one character.
                            Do
                                Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove(Mainform.akt_ofd_pfad.Length - 1, 1)
                            Loop Until Mainform.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)

                            ' The stream is opened only to read its full path through
                            ' FileStream.Name and is closed at once; the file itself is parsed
                            ' later by ReadFromXML.
                            myStream = CType(.OpenFile, FileStream)
                            datei = myStream.Name.ToString
                            myStream.Close()
                            result.datei = datei
                        Else

                            Return result

                        End If
                    End With
                End Using

            Else

                'Vorabcheck für Parameterdatei
                If _datei.Contains("DALDAREL_MP_") = True Then

                    ' This branch returns without calling ReadFromXML. The result keeps xml_ok
                    ' False and datei empty; only oem and type can change.
                    Dim positions As Integer = 0
                    Dim reader As XmlTextReader = New XmlTextReader(_datei)
                    ' With no resolver, external DTDs or entities referenced by the file are not
                    ' fetched.
                    reader.XmlResolver = Nothing
                    Dim xml_ok2 As Boolean = False

                    Dim buffer As Byte() = New [Byte](1500) {}

                    Try
                        'XML-Header checken
                        Do While (reader.Read())
                            Select Case reader.NodeType
                                Case XmlNodeType.Element
                                    Select Case reader.Name
                                        Case "GaltaLio"
                                            xml_ok2 = True
                                            Exit Do
                                    End Select
                            End Select
                        Loop

                        'Anzahl Positionen checken...
                        Do While (reader.Read())
                            Select Case reader.NodeType
                                Case XmlNodeType.Element

                                    If reader.Name.ToString.StartsWith("DALDARELReply") Then positions += 1
                            End Select
                        Loop

                        ' If no GaltaLio element exists, the first loop already read to the end
                        ' and the counting loop read nothing.
                        If xml_ok2 Then


                            Dim lastNumber As Integer = 0

                            ' XmlTextReader only moves forward, so a new reader on the same file
                            ' is needed to walk the elements again from the start.
                            reader.Close()
                            reader = New XmlTextReader(_datei)
                            reader.XmlResolver = Nothing
                            Mainform.errStr = String.Empty

                            Do While (reader.Read())

                                Select Case reader.NodeType
                                    Case XmlNodeType.Element

                                        Select Case reader.Name
                                            ' The empty case keeps the root element away from the
                                            ' entry counting and from GetParameters.
                                            Case "GaltaLio"

                                            Case Else

                                                ' Entries are counted by their DALDARELReply_ elements,
                                                ' and position is zero-based. Position 2 reads the
                                                ' elements after the third DALDARELReply_ up to the
                                                ' fourth.
                                                If reader.Name.StartsWith("DALDARELReply_") Then

                                                    lastNumber += 1
                                                Else

                                                    ' Only elements inside the requested entry reach
                                                    ' GetParameters; elements before the first DALDARELReply_
                                                    ' have lastNumber 0 and never match.
                                                    If lastNumber = position + 1 Then

                                                        ' GetParameters receives the reader positioned on
                                                        ' the current element inside the selected entry.
                                                        Dim temp_result As Returnstructure = GetParameters(reader)

                                                        ' Later elements overwrite earlier values, but a
                                                        ' zero oem or empty type never clears one already
                                                        ' found. For example, oem 3 followed by 0 stays 3.
                                                        If temp_result.oem <> 0 Then result.oem = temp_result.oem
                                                        If temp_result.type.Equals("") = False Then result.type = temp_result.type

                                                    End If

                                                End If

                                        End Select
                                End Select
                            Loop

                            lastNumber = 0
                            positions = 0

                            reader.Close()
                            reader = Nothing

                            xml_ok2 = False
                            buffer = Nothing

                            Return result

                        Else

                            positions = 0

                            reader.Close()
                            reader = Nothing

                            xml_ok2 = False
                            buffer = Nothing

                            ' Returning Nothing gives the default value of the return type, not
                            ' the defaults set at the start of the method.
                            Return Nothing
                        End If

                    Catch ex As NullReferenceException

                        ' Both handlers show the same invalid-parameter-file message and return
                        ' Nothing after closing the reader.
                        CCoreHelper.DebugPrint("NullReferenceException 0x2014C: " & ex.ToString)
                        MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)

                        xml_ok2 = False

                        positions = 0

                        reader.Close()
                        reader = Nothing

                        xml_ok2 = False
                        buffer = Nothing
                        Return Nothing

                    Catch ex As Exception

                        CCoreHelper.DebugPrint("Exception 0x2014D: " & ex.ToString)
                        MsgBox(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, MsgBoxStyle.Critical)

                        xml_ok2 = False

                        positions = 0

                        reader.Close()
                        reader = Nothing

                        xml_ok2 = False
                        buffer = Nothing
                        Return Nothing

                    Finally

                        ' The reader is closed here only if control leaves a branch before that
                        ' branch has cleared it.
                        If reader IsNot Nothing Then reader.Close()

                    End Try
                Else
                    datei = _datei
                    result.datei = datei
                End If

            End If

            ' Both the dialog path and a plain file name reach this line. The caller gets the
            ' structure that ReadFromXML builds, not the one filled above.
            Return ReadFromXML(datei)

        End Function

        ''' <summary>
        ''' Parses the whole file in three forward passes over one reader: find GaltaLio, find the
        ''' first DALDARELReply element, then feed every following element to GetParameters.
        ''' </summary>
        Public Function ReadFromXML(ByVal datei As String) As Returnstructure

            Dim result As Returnstructure

            result = New Returnstructure

            Using reader As XmlTextReader = New XmlTextReader(datei)
                ' No resolver is set, so external references in the file are not loaded.
                reader.XmlResolver = Nothing
                Try

                    'Lesen der XML-Datei
                    Do While (reader.Read())
                        Select Case reader.NodeType
                            Case XmlNodeType.Element
                                Select Case reader.Name
                                    Case "GaltaLio"
                                        result.xml_ok = True
                                        Exit Do
                                End Select
                        End Select
                    Loop

                    'Lesen der XML-Datei
                    Do While (reader.Read())
                        ' This pass runs even when xml_ok is False, but the reader is then already
                        ' at the end. If no DALDARELReply element follows GaltaLio, it consumes
                        ' the rest of the file and the third pass reads nothing.
                        Select Case reader.NodeType
                            Case XmlNodeType.Element

                                ' Type is "DALDAREL" as soon as any element name starts with DALDARELReply;
                                ' GetParameters below may replace it.
                                If reader.Name.ToString.StartsWith("DALDARELReply") Then
                                    result.type = "DALDAREL"
                                    Exit Do
                                End If
                        End Select
                    Loop

                    ' Without a GaltaLio element the first loop has already read to the end, so
                    ' nothing further is parsed.
                    If result.xml_ok Then

                        'Lesen der XML-Datei
                        Do While (reader.Read())

                            Select Case reader.NodeType
                                Case XmlNodeType.Element

                                    ' Every element after the first DALDARELReply element goes to
                                    ' GetParameters, across all entries. The last non-zero oem and
                                    ' last non-empty type therefore win.
                                    Dim temp_result As Returnstructure = GetParameters(reader)

                                    If temp_result.oem <> 0 Then
                                        result.oem = temp_result.oem
                                    End If

                                    If temp_result.type.Equals("") = False Then
                                        result.type = temp_result.type
                                    End If


                            End Select

                        Loop
                    End If

                Catch ex As NullReferenceException

                    ' Each handler returns whatever oem and type were gathered before the failure,
                    ' with xml_ok set to False.
                    CCoreHelper.DebugPrint("NullReferenceException 0x2014E: " & ex.ToString)
                    result.xml_ok = False
                    Return result

                Catch ex As ArgumentOutOfRangeException

                    CCoreHelper.DebugPrint("ArgumentOutOfRangeException 0x201E4: " & ex.ToString)
                    result.xml_ok = False
                    Return result

                Catch ex As Exception

                    CCoreHelper.DebugPrint("Exception 0x2014F: " & ex.ToString)
                    result.xml_ok = False
                    Return result

                Finally

                    ' The Finally runs before any Return inside the Try, so the reader is closed
                    ' on every exit from the Try; Using disposes it again afterwards.
                    reader.Close()

                End Try

            End Using

            Return result

        End Function

    End Class
End Namespace
