' Exports a box tree node and its child units to XML or CSV files, and provides the address
' helpers used with the network. The XML savers choose a target file, either through a save dialog
' or through a snapshot folder kept in akt_snap_path. Each reply object then writes its XML with
' MakeXML, and the ~tmp file in the startup folder is read right after that call. The first child
' element of that file is imported under a GaltaLio root that carries a Version attribute. Because
' every MakeXML result passes through the same ~tmp file, each load must be followed by its delete
' before the next MakeXML runs. The network helpers AND addresses with subnet masks byte by byte
' to find the local address that shares a subnet with a remote device, and they look up MAC
' addresses from the tree or from the alleaddr table.
Imports System.Net.Sockets
Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.ValueType
Imports GaltaLio.Enums
Imports GaltaLio.Protocol
Imports GaltaLio.Helper
Imports GaltaLio.Helper.CCoreHelper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    '
    ' Speichert die XML Daten im neuen Format auf die Festplatte
    '
    Public Sub XMLSave_1(ByVal _node As System.Windows.Forms.TreeNode, Optional ByVal dateiname As String = Nothing)

        ' While messagelock is above zero, all three save routines return at once and write
        ' nothing.
        If messagelock > 0 Then
            Exit Sub
        End If

        Dim filename As String = Nothing

        ' With no dateiname the user picks the file. With a dateiname this is snapshot mode: the
        ' folder is asked for once, stored in akt_snap_path, and reused by every later call
        ' without a dialog.
        If dateiname Is Nothing Then
            Using SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog

                SaveFileDialog1.InitialDirectory = akt_ofd_pfad
                ' The title is the same resource string that EnumTitleDescription looks for when
                ' it repositions windows.
                SaveFileDialog1.Title = My.Resources.Strings.Name_OpenFileDialog
                SaveFileDialog1.Filter = "XML Files (*.xml)|*.xml"
                SaveFileDialog1.FilterIndex = 2
                SaveFileDialog1.RestoreDirectory = True

                ofd_centering.Interval = 100
                ofd_centering.Enabled = True

                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    akt_ofd_pfad = SaveFileDialog1.FileName

                    ' Cuts characters off the end until the text ends in a separator, leaving the
                    ' folder. For example "C:\data\box.xml" becomes "C:\data\", which the next
                    ' dialog opens in.
                    Do
                        akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                    Loop Until akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)

                    ' OpenFile creates or truncates the chosen file. The stream is closed at once,
                    ' so only the name is used from here on.
                    Using myStream As Stream = SaveFileDialog1.OpenFile()

                        filename = SaveFileDialog1.FileName
                        myStream.Close()
                    End Using
                Else
                    filename = Nothing
                    ' Cancelling the save dialog here leaves akt_snap_cancel unchanged. Only the
                    ' folder-dialog cancel sets it.
                    Exit Sub
                End If
            End Using
        Else
            If akt_snap_path Is Nothing Then
                Using FolderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog

                    ' Wählen Sie ein Verzeichnis aus, dass in der Bevorzugten-Liste angezeigt wird
                    ' .
                    FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

                    ' Fügen Sie Text hinzu, um Anweisungen im Dialogfeld bereitzustellen
                    ' .
                    FolderBrowserDialog1.Description = My.Resources.Strings.Str_Waehle_den_Speicherort_aus

                    FolderBrowserDialog1.SelectedPath = Application.StartupPath

                    ' Zeigt das Dialogfeld an und prüft, ob der Benutzer auf OK klickt.
                    If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then

                        ' Holt sich den Namen des ausgewählten Ordner
                        filename = FolderBrowserDialog1.SelectedPath & "\" & dateiname
                        ' Storing the folder means later snapshot calls take the branch at the
                        ' Else below and show no dialog.
                        akt_snap_path = FolderBrowserDialog1.SelectedPath
                    Else
                        filename = Nothing
                        ' Records the cancel in akt_snap_cancel. This routine never resets the
                        ' flag.
                        akt_snap_cancel = True
                        Exit Sub
                    End If
                End Using
            Else
                ' The separator is written out. For example akt_snap_path "D:\snaps" with
                ' dateiname "box.xml" gives "D:\snaps\box.xml".
                filename = akt_snap_path & "\" & dateiname
            End If
        End If


        ' The node's Tag must hold an ArtReply. Any other type throws InvalidCastException here.
        Dim boxReply As ArtReply = CType(_node.Tag, ArtReply)
        Dim deviceIP As String = boxReply.BoxAddr.ToString()
        deviceIP = deviceIP.Replace(".", "_")

        ' The ~tmp file in the startup folder is loaded right after this call, so the box's XML is
        ' taken from there.
        boxReply.MakeXML(deviceIP, True)

        deviceIP = CType(Nothing, String)
        boxReply = CType(Nothing, ArtReply)

        ' In Visual Basic, Dim with As New creates a separate new XmlDocument for each of the two
        ' names.
        Dim xmlDocument1, xmlDocument2 As New XmlDocument()

        Dim path1 As String = System.Windows.Forms.Application.StartupPath() & "\" & "~tmp"
        Dim path2 As String = filename

        ' The box fragment is read before the target is overwritten below, so both files are never
        ' open at the same time.
        xmlDocument1.Load(path1)

        ' Overwrites the target with a document that holds only an empty GaltaLio root carrying
        ' the Version attribute. The device data is appended to this root afterwards.
        Dim xmlStreamWriter As New StreamWriter(path2)

        Using writer As XmlTextWriter = New XmlTextWriter(xmlStreamWriter)

            writer.WriteStartDocument()

            ' Add the configuration node.
            writer.WriteStartElement("GaltaLio")
            ' BUILD is written as the Version attribute of the root.
            writer.WriteAttributeString("Version", BUILD)
            writer.WriteEndElement()

            writer.WriteEndDocument()
            writer.Close()
        End Using

        xmlStreamWriter.Dispose()
        xmlStreamWriter = CType(Nothing, StreamWriter)

        Dim newNode1 As XmlNode

        xmlDocument2.Load(path2)

        ' Only the first child of the ~tmp root is copied, deep, and any further children are
        ' dropped. ImportNode is needed because a node from one XmlDocument cannot be appended to
        ' another.
        newNode1 = xmlDocument2.ImportNode(CType(xmlDocument1.DocumentElement.FirstChild, XmlNode), True)

        ' Deleting the scratch file means each later MakeXML starts with no ~tmp file in place.
        File.Delete(path1)

        xmlDocument2.DocumentElement.AppendChild(CType(newNode1, XmlNode))

        xmlDocument2.Save(path2)

        ' Each direct child node is one unit. Its Tag must be a DALDARELReply, or the cast below
        ' throws.
        For Each N As System.Windows.Forms.TreeNode In _node.Nodes

            Dim xmlDocument3, xmlDocument4 As New XmlDocument()

            Dim tmpReply As DALDARELReply = CType(N.Tag, DALDARELReply)

            Dim parameter_str As String

            ' The IP text is passed through prepare_to_parse and IPAddress.Parse, then turned back
            ' to text. An address that cannot be parsed throws FormatException and ends the save
            ' partway.
            parameter_str = IPAddress.Parse(prepare_to_parse(tmpReply.IP)).ToString()
            parameter_str = parameter_str.Replace(".", "_")

            tmpReply.MakeXML(parameter_str, True)

            Dim path3 As String = System.Windows.Forms.Application.StartupPath() & "\" & "~tmp"
            Dim path4 As String = filename

            xmlDocument3.Load(path3)

            Dim newNode2 As XmlNode

            ' If the target is missing, it is created again with an empty GaltaLio root, so each
            ' unit is appended after the box and after the units before it.
            If System.IO.File.Exists(path4) = False Then

                Dim streamWriter2 As New StreamWriter(path4)

                Using writer As XmlTextWriter = New XmlTextWriter(streamWriter2)

                    writer.Formatting = Formatting.None
                    writer.WriteStartDocument()

                    ' Add the configuration node.
                    writer.WriteStartElement("GaltaLio")
                    writer.WriteAttributeString("Version", BUILD)
                    writer.WriteEndElement()

                    writer.WriteEndDocument()
                    writer.Close()
                End Using

                streamWriter2.Dispose()
                streamWriter2 = Nothing
            End If

            xmlDocument4.Load(path4)

            ' As with the box, only the first element of the unit's ~tmp output is imported, and
            ' it follows the box and any earlier units in document order.
            newNode2 = xmlDocument4.ImportNode(CType(xmlDocument3.DocumentElement.FirstChild, XmlNode), True)

            File.Delete(path3)

            xmlDocument4.DocumentElement.AppendChild(CType(newNode2, XmlNode))

            ' The whole target file is rewritten once per unit, so the file holds every unit saved
            ' so far after each pass.
            CCoreHelper.SaveFormattedXml(xmlDocument4, path4)

            newNode2 = Nothing
            path3 = Nothing
            path4 = Nothing
            xmlDocument3 = Nothing
            xmlDocument4 = Nothing
            tmpReply = Nothing
            parameter_str = Nothing
            newNode1 = Nothing
            path2 = Nothing
            path1 = Nothing
            xmlDocument2 = Nothing
            xmlDocument1 = Nothing
        Next

        boxReply = Nothing
        deviceIP = Nothing

    End Sub

    '
    ' Speichert die CSV Daten auf die Festplatte
    '
    Public Sub CSVSave_1(ByVal _node As System.Windows.Forms.TreeNode, Optional ByVal dateiname As String = Nothing)

        ' Same guard as the XML savers: a held messagelock skips the export entirely.
        If messagelock > 0 Then
            Exit Sub
        End If

        Dim filename As String = Nothing

        If dateiname Is Nothing Then
            Using SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog

                SaveFileDialog1.InitialDirectory = akt_ofd_pfad
                SaveFileDialog1.Title = My.Resources.Strings.Name_OpenFileDialog
                SaveFileDialog1.Filter = "CSV Files (*.csv)|*.csv"
                SaveFileDialog1.FilterIndex = 2
                SaveFileDialog1.RestoreDirectory = True

                ofd_centering.Interval = 100
                ofd_centering.Enabled = True

                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    akt_ofd_pfad = SaveFileDialog1.FileName

                    Do
                        akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                    Loop Until akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)

                    Using myStream As Stream = SaveFileDialog1.OpenFile()

                        filename = SaveFileDialog1.FileName
                        myStream.Close()
                    End Using
                Else
                    filename = Nothing
                    Exit Sub
                End If
            End Using
        Else
            If akt_snap_path Is Nothing Then
                Using FolderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog

                    ' Wählen Sie ein Verzeichnis aus, dass in der Bevorzugten-Liste angezeigt wird
                    ' .
                    FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

                    ' Fügen Sie Text hinzu, um Anweisungen im Dialogfeld bereitzustellen
                    ' .
                    FolderBrowserDialog1.Description = My.Resources.Strings.Str_Waehle_den_Speicherort_aus

                    FolderBrowserDialog1.SelectedPath = Application.StartupPath

                    ' Zeigt das Dialogfeld an und prüft, ob der Benutzer auf OK klickt.
                    If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then

                        ' Holt sich den Namen des ausgewählten Ordner
                        filename = FolderBrowserDialog1.SelectedPath & "\" & dateiname
                        akt_snap_path = FolderBrowserDialog1.SelectedPath
                    Else
                        filename = Nothing
                        akt_snap_cancel = True
                        Exit Sub
                    End If
                End Using
            Else
                filename = akt_snap_path & "\" & dateiname
            End If
        End If

        ' The CSV path uses no scratch file. Each reply receives the target name directly.
        Dim boxReply As ArtReply = CType(_node.Tag, ArtReply)

        boxReply.MakeCSV(filename)

        ' Only the first child node is exported. A box with no child nodes throws
        ' ArgumentOutOfRangeException at Nodes(0).
        Dim lssreplyparent As DALDARELReply = CType(_node.Nodes(0).Tag, DALDARELReply)

        lssreplyparent.MakeCSV(filename)

    End Sub

    '
    ' Speichert die XML Daten auf die Festplatte
    '
    Public Sub XMLSave_2(ByVal _node As System.Windows.Forms.TreeNode, Optional ByVal dateiname As String = Nothing)

        ' This routine follows the same file choice and box export as XMLSave_1, but it accepts
        ' several unit reply types. It also flags a cancelled save dialog in akt_snap_cancel.
        If messagelock > 0 Then
            Exit Sub
        End If

        Dim filename As String = Nothing

        If dateiname Is Nothing Then
            Using SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog

                SaveFileDialog1.InitialDirectory = akt_ofd_pfad
                SaveFileDialog1.Title = My.Resources.Strings.Name_OpenFileDialog
                SaveFileDialog1.Filter = "XML Files (*.xml)|*.xml"
                SaveFileDialog1.FilterIndex = 2
                SaveFileDialog1.RestoreDirectory = True

                ofd_centering.Interval = 100
                ofd_centering.Enabled = True

                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    akt_ofd_pfad = SaveFileDialog1.FileName

                    Do
                        akt_ofd_pfad = akt_ofd_pfad.Remove(akt_ofd_pfad.Length - 1, 1)
                    Loop Until akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)

                    Using myStream As Stream = SaveFileDialog1.OpenFile()

                        filename = SaveFileDialog1.FileName
                        myStream.Close()
                    End Using
                Else
                    filename = Nothing
                    ' Unlike XMLSave_1 and CSVSave_1, a cancelled save dialog here also sets
                    ' akt_snap_cancel.
                    akt_snap_cancel = True
                    Exit Sub
                End If
            End Using
        Else
            If akt_snap_path Is Nothing Then
                Using FolderBrowserDialog1 As New System.Windows.Forms.FolderBrowserDialog

                    ' Wählen Sie ein Verzeichnis aus, dass in der Bevorzugten-Liste angezeigt wird
                    ' .
                    FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer

                    ' Fügen Sie Text hinzu, um Anweisungen im Dialogfeld bereitzustellen
                    ' .
                    FolderBrowserDialog1.Description = My.Resources.Strings.Str_Waehle_den_Speicherort_aus

                    FolderBrowserDialog1.SelectedPath = Application.StartupPath

                    ' Zeigt das Dialogfeld an und prüft, ob der Benutzer auf OK klickt.
                    If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then

                        ' Holt sich den Namen des ausgewählten Ordner
                        filename = FolderBrowserDialog1.SelectedPath & "\" & dateiname
                        akt_snap_path = FolderBrowserDialog1.SelectedPath
                    Else
                        filename = Nothing
                        akt_snap_cancel = True
                        Exit Sub
                    End If
                End Using
            Else
                filename = akt_snap_path & "\" & dateiname
            End If
        End If

        Dim boxReply As ArtReply = CType(_node.Tag, ArtReply)
        Dim deviceIP As String = boxReply.BoxAddr.ToString()
        deviceIP = deviceIP.Replace(".", "_")

        boxReply.MakeXML(deviceIP, True)

        Dim xmlDocument1, xmlDocument2 As New XmlDocument()

        Dim path1 As String = System.Windows.Forms.Application.StartupPath() & "\" & "~tmp"
        Dim path2 As String = filename

        xmlDocument1.Load(path1)

        Dim xmlStreamWriter As New StreamWriter(path2)

        Using writer As XmlTextWriter = New XmlTextWriter(xmlStreamWriter)

            writer.WriteStartDocument()

            ' Add the configuration node.
            writer.WriteStartElement("GaltaLio")
            writer.WriteAttributeString("Version", BUILD)
            writer.WriteEndElement()

            writer.WriteEndDocument()
            writer.Close()
        End Using

        xmlStreamWriter.Dispose()
        xmlStreamWriter = CType(Nothing, StreamWriter)

        Dim newNode1 As XmlNode

        xmlDocument2.Load(path2)

        newNode1 = xmlDocument2.ImportNode(CType(xmlDocument1.DocumentElement.FirstChild, XmlNode), True)

        File.Delete(path1)

        xmlDocument2.DocumentElement.AppendChild(CType(newNode1, XmlNode))

        ' The box is saved through SaveFormattedXml here, and each unit below is saved the same
        ' way.
        CCoreHelper.SaveFormattedXml(xmlDocument2, path2)

        For Each N As System.Windows.Forms.TreeNode In _node.Nodes

            Dim xmlDocument3, xmlDocument4 As New XmlDocument()
            Dim parameter_str As String

            ' Select Case True runs the first Case whose TypeOf test holds. A Tag of any other
            ' type makes no MakeXML call, so no fresh ~tmp file is written for that unit.
            Select Case True
                Case TypeOf N.Tag Is DALDARELReply
                    Dim ip As String = CType(N.Tag, DALDARELReply).IP
                    Dim ip_str As String = CCoreHelper.prepare_to_parse(ip)
                    Dim ip_test As String = ip_str.ToString()

                    ' The name is built from the prepare_to_parse result directly, without the
                    ' IPAddress.Parse step used in the other branches.
                    parameter_str = ip_test.Replace(".", "_")

                    CType(N.Tag, DALDARELReply).MakeXML(parameter_str, True)

                    ' MakeXML runs a second time for this type, late-bound through the Object Tag,
                    ' with Nothing as a third argument. The ~tmp file is read only after both
                    ' calls.
                    N.Tag.MakeXML(IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(N.Tag, DALDARELReply).IP)).ToString.Replace(".", "_"), True, Nothing)

                Case TypeOf N.Tag Is LSSRCReply

                    ' Calling through N.Tag, which is typed Object, binds MakeXML at run time, so
                    ' the overload is chosen by the argument count.
                    N.Tag.MakeXML(IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(N.Tag, LSSRCReply).IP)).ToString.Replace(".", "_"), True)

                Case TypeOf N.Tag Is DALDARELDimReply

                    ' This type alone passes its Revision as the third MakeXML argument.
                    N.Tag.MakeXML(IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(N.Tag, DALDARELDimReply).IP)).ToString.Replace(".", "_"), True, CType(N.Tag, DALDARELDimReply).Revision)

                Case TypeOf N.Tag Is LSSMPRMReply

                    N.Tag.MakeXML(IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(N.Tag, LSSMPRMReply).IP)).ToString.Replace(".", "_"), True)

            End Select

            Dim path3 As String
            Dim path4 As String

            path3 = System.Windows.Forms.Application.StartupPath() & "\" & "~tmp"
            path4 = filename

            ' If ~tmp is missing, for example after a Tag of an unknown type, the whole routine
            ' ends here. The box and the units before it stay in the file, and the units after it
            ' are not saved.
            Try
                xmlDocument3.Load(path3)
            Catch ex As Exception
                Exit Sub
            End Try

            Dim newNode2 As XmlNode

            ' After the box has been saved the target file normally exists, so the file is
            ' recreated here only if it has gone missing in between.
            If System.IO.File.Exists(path4) = False Then

                Dim streamWriter2 As New StreamWriter(path4)

                Using writer As XmlTextWriter = New XmlTextWriter(streamWriter2)

                    writer.WriteStartDocument()

                    ' Add the configuration node.
                    writer.WriteStartElement("GaltaLio")
                    writer.WriteAttributeString("Version", BUILD)
                    writer.WriteEndElement()

                    writer.WriteEndDocument()
                    writer.Close()
                End Using

                streamWriter2.Dispose()
                streamWriter2 = Nothing
            End If

            xmlDocument4.Load(path4)

            ' The import rule matches the box: the first element of the unit's ~tmp output is
            ' deep-copied into the target.
            newNode2 = xmlDocument4.ImportNode(CType(xmlDocument3.DocumentElement.FirstChild, XmlNode), True)

            File.Delete(path3)

            xmlDocument4.DocumentElement.AppendChild(CType(newNode2, XmlNode))

            CCoreHelper.SaveFormattedXml(xmlDocument4, path4)

            newNode2 = Nothing
            path3 = Nothing
            path4 = Nothing
            xmlDocument3 = Nothing
            xmlDocument4 = Nothing
            newNode1 = Nothing
            path2 = Nothing
            path1 = Nothing
            xmlDocument2 = Nothing
            xmlDocument1 = Nothing

        Next


        boxReply = Nothing
        deviceIP = Nothing

    End Sub

    ''' <summary>
    ''' Builds a port summary by checking the input and then the output of each of the four ports in
    ''' turn. Each one whose Config is 1 or more adds "In," or "Out,", and the fourth pair adds its
    ''' word without a comma. For example, port 1 in and out plus port 4 out gives "In,Out,Out". If
    ''' only port 3's input is set, the result is "In," with a trailing comma.
    ''' </summary>
    Public Function get_portconfig(ByVal DMX_Input_1 As DMXInProperty, ByVal DMX_Input_2 As DMXInProperty, ByVal DMX_Input_3 As DMXInProperty, ByVal DMX_Input_4 As DMXInProperty, _
                                   ByVal DMX_Output_1 As DMXOutProperty, ByVal DMX_Output_2 As DMXOutProperty, ByVal DMX_Output_3 As DMXOutProperty, ByVal DMX_Output_4 As DMXOutProperty) As String



        Dim ret As String = ""

        If DMX_Input_1.valDMXInProp.Config >= 1 Then
            ret += "In,"
        End If
        If DMX_Output_1.valDMX_Outputs.Config >= 1 Then
            ret += "Out,"
        End If

        If DMX_Input_2.valDMXInProp.Config >= 1 Then
            ret += "In,"
        End If
        If DMX_Output_2.valDMX_Outputs.Config >= 1 Then
            ret += "Out,"
        End If

        If DMX_Input_3.valDMXInProp.Config >= 1 Then
            ret += "In,"
        End If
        If DMX_Output_3.valDMX_Outputs.Config >= 1 Then
            ret += "Out,"
        End If

        If DMX_Input_4.valDMXInProp.Config >= 1 Then
            ret += "In"
        End If
        If DMX_Output_4.valDMX_Outputs.Config >= 1 Then
            ret += "Out"
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Counts the first Slave_Count entries of LCon whose Telescope_Diag equals
    ''' telediag.dataexchange. With a Slave_Count of 0 the loop does not run and the result is 0.
    ''' </summary>
    Private Function Devices_in_DataExchange(ByVal lssrcprot As LSSRCReply) As Int16

        Dim cnt As Int16 = 0
        Dim slaver_cnt As Int16
        slaver_cnt = lssrcprot.Slave_Count

        For i As Int16 = 0 To slaver_cnt - 1
            If lssrcprot.LCon(i).Telescope_Diag = telediag.dataexchange Then
                cnt = cnt + 1
            End If
        Next

        Return cnt

    End Function


    '
    ' Gibt die Anzahl der Endgeräte zurück, Werte unter 100 mit führendem Leerzeichen
    '
    Private Function DeviceCounter(ByVal cnt As Integer) As String

        ' Only one space is added, so 7 gives " 7" and 42 gives " 42". Two-digit counts line up
        ' with three-digit ones, but single digits do not.
        If cnt < 100 Then
            Return " " & cnt.ToString()
        Else
            Return cnt.ToString()
        End If

    End Function

    ''' <summary>
    ''' Counts how many of the first cnt top-level tree nodes have a ForeColor other than
    ''' Color.Black. Color.Equals also compares the named-colour state, so black built with
    ''' FromArgb(0, 0, 0) still counts. A cnt larger than the node count throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Function RedEntries(ByVal cnt As Integer) As Integer

        Dim cnt1 As Integer = 0

        For i = 0 To cnt - 1
            If TreeView1.Nodes.Item(i).ForeColor.Equals(System.Drawing.Color.Black) <> True Then
                cnt1 += 1
            End If
        Next

        Return cnt1

    End Function

    ''' <summary>
    ''' Walks the top-level tree nodes and returns valMAC of the first box whose BoxAddr equals ip.
    ''' It returns Nothing when no box matches.
    ''' </summary>
    Public Function GetMACfromIP(ByVal ip As String) As Byte()

        Dim mac() As Byte

        ' The parse sits outside the Try, so an invalid ip string throws to the caller.
        Dim ipaddr As IPAddress = IPAddress.Parse(ip)

        Try
            For Each N As System.Windows.Forms.TreeNode In TreeView1.Nodes
                Dim boxReply As ArtReply
                Try
                    ' A Tag of Nothing casts to Nothing without an exception. A Tag of another
                    ' type throws InvalidCastException, which the general Catch turns into
                    ' Nothing.
                    boxReply = CType(N.Tag, ArtReply)
                Catch ex As NullReferenceException
                    DebugPrint("NullReferenceException 0x101D9: " & ex.ToString())
                    DebugPrint("artreply = DirectCast(N.Tag, ArtReply)")
                    DebugPrint("Faulty device was " & N.ToString())
                    boxReply = Nothing
                Catch ex As Exception
                    DebugPrint("Exception 0x101E3: " & ex.ToString())
                    DebugPrint("artreply = DirectCast(N.Tag, ArtReply)")
                    DebugPrint("Faulty device was " & N.ToString())
                    boxReply = Nothing
                End Try

                If boxReply IsNot Nothing Then
                    Dim b As IPAddress = boxReply.BoxAddr

                    If ipaddr.Equals(b) Then
                        mac = boxReply.valMAC
                        b = Nothing
                        boxReply = Nothing
                        ipaddr = Nothing
                        Return mac
                    Else
                        b = Nothing
                    End If
                Else
                    ' The first node without an ArtReply ends the search with Nothing, so boxes
                    ' listed after such a node are never examined.
                    Return Nothing
                End If
                boxReply = Nothing
            Next
        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0x10148: " & ex.ToString())
        Catch ex As Exception
            DebugPrint("Exception 0x10149: " & ex.ToString())
        End Try

        ipaddr = Nothing
        Return mac

    End Function

    ''' <summary>
    ''' Looks up the local adapter by comparing address text, then fills a six-byte buffer through
    ''' get_macadr.
    ''' </summary>
    Public Function GetMACfromEP(ByVal _localEP As IPEndPoint) As Byte()

        Dim ret(5) As Byte
        Dim macstr As String = String.Empty

        Dim tmpIPstr As String = _localEP.Address.ToString

        For i As Int16 = 0 To alleaddr.Length - 1

            ' This is an exact string match with no prepare_to_parse step. An entry stored in a
            ' different textual form of the same address will not match.
            If tmpIPstr = alleaddr(i).ipaddr Then
                macstr = alleaddr(i).macaddr
                Exit For
            End If
        Next

        StringModule.get_macadr(macstr, ret)
        tmpIPstr = Nothing
        Return ret

    End Function

    ''' <summary>
    ''' Returns the first local address whose network, taken with that entry's own mask, equals the
    ''' remote address masked the same way. It returns Nothing when none matches.
    ''' </summary>
    Private Function GetLocalIP(ByVal _remoteEP As IPEndPoint, ByVal _alleaddr() As Addr) As IPAddress

        Dim ret As IPAddress = Nothing


        Dim rIPstr As String = _remoteEP.Address.ToString


        'Test auf IP
        For i As Short = 0 To _alleaddr.Length - 1

            Dim lIP As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(_alleaddr(i), Addr).ipaddr))
            Dim lIPaddr() As Byte = lIP.GetAddressBytes()
            Dim lSubNet As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(_alleaddr(i), Addr).subnetaddr))
            Dim lSubNetAddr() As Byte = lSubNet.GetAddressBytes()

            Dim ByteNet(3) As Byte

            Dim AddrByteNet As String = String.Empty

            'RechenIP
            For j As Short = 0 To 3
                ByteNet(j) = lIPaddr(j) And lSubNetAddr(j)
                AddrByteNet += ByteNet(j).ToString() & "."
            Next

            ' Drops the trailing dot left by the loop before the text is parsed back into an
            ' IPAddress for comparison.
            AddrByteNet = AddrByteNet.Remove(AddrByteNet.Length - 1, 1)
            Dim tmp As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(AddrByteNet))


            Dim rIPaddr() As Byte = _remoteEP.Address.GetAddressBytes()

            Dim rByteNet(3) As Byte

            Dim rAddrByteNet As String = String.Empty

            'RemoteIP
            For j As Int16 = 0 To 3
                rByteNet(j) = rIPaddr(j) And lSubNetAddr(j)
                rAddrByteNet += rByteNet(j).ToString() & "."
            Next

            rAddrByteNet = rAddrByteNet.Remove(rAddrByteNet.Length - 1, 1)
            Dim rtmp As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(rAddrByteNet))

            If rtmp.Equals(tmp) Then
                ret = lIP
                Exit For
            End If

        Next

        Return ret

    End Function
    Public Function GetPictureFromRessource(ByVal Name As String) As Stream
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        'Bildhohlen
        Dim test As String = asm.ToString
        ' The resource name is prefixed with "GaltaLio.". An unknown name gives Nothing. The
        ' caller owns the returned stream and must dispose it.
        Dim img As Stream = asm.GetManifestResourceStream("GaltaLio." & Name)
        test = Nothing
        asm = Nothing
        Return img
    End Function

    ''' <summary>
    ''' The named resource picture as a new Bitmap, which does not depend on the resource stream:
    ''' the stream and the image read from it are disposed here.
    ''' </summary>
    Public Function GetBitmapFromRessource(ByVal Name As String) As Bitmap
        ' An unknown Name makes GetPictureFromRessource return Nothing, and Image.FromStream then
        ' throws.
        Using s As Stream = GetPictureFromRessource(Name)
            Using img As Image = Image.FromStream(s)
                ' Image.FromStream needs its stream open for the image's lifetime, so the pixels
                ' are copied into an independent Bitmap before both are disposed.
                Return New Bitmap(img)
            End Using
        End Using
    End Function

    Public Function SameSubnet(ByVal localIP As IPAddress, ByVal localSubMask As IPAddress, ByVal remoteIP As IPAddress) As Boolean

        Dim lIPaddr() As Byte = localIP.GetAddressBytes()
        Dim lSubNetAddr() As Byte = localSubMask.GetAddressBytes()

        Dim ByteNet(3) As Byte

        Dim AddrByteNet As String = String.Empty

        'RechenIP
        For j As Int16 = 0 To 3
            'MSB *1 UND *1 = *1
            'MSB *1 UND *0 = *0
            'MSB *0 UND *1 = *0
            'MSB *0 UND *0 = *0
            ByteNet(j) = lIPaddr(j) And lSubNetAddr(j)
            AddrByteNet += ByteNet(j).ToString() & "."
        Next

        AddrByteNet = AddrByteNet.Remove(AddrByteNet.Length - 1, 1)
        Dim lIPTmp As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(AddrByteNet))

        ' The remote address is masked with the local mask, not with a mask of its own, so the
        ' test is made from the local side.
        Dim rIPaddr() As Byte = remoteIP.GetAddressBytes()

        Dim rByteNet(3) As Byte

        Dim rAddrByteNet As String = String.Empty

        'RechenIP
        For j As Int16 = 0 To 3
            'MSB *1 UND *1 = *1
            'MSB *1 UND *0 = *0
            'MSB *0 UND *1 = *0
            'MSB *0 UND *0 = *0
            rByteNet(j) = rIPaddr(j) And lSubNetAddr(j)
            rAddrByteNet += rByteNet(j).ToString() & "."
        Next

        rAddrByteNet = rAddrByteNet.Remove(rAddrByteNet.Length - 1, 1)
        Dim rIPTmp As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(rAddrByteNet))

        If rIPTmp.Equals(lIPTmp) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' First finds the adapter number (nicno) of the entry whose address equals lIP. Then, among
    ''' all entries of that adapter, it returns the first address whose subnet holds rIP, or Nothing
    ''' if none does.
    ''' </summary>
    Public Function CheckSubnet(ByVal rIP As IPAddress, ByVal lIP As IPAddress, ByVal alleaddr() As Addr) As IPAddress

        ' If no entry equals lIP, nic_nr stays 0, and the entries with nicno 0 are the ones
        ' searched.
        Dim nic_nr As Short = 0
        Dim i, j As Short
        Dim ret As IPAddress = Nothing

        For i = 0 To alleaddr.Length - 1
            Dim tmp As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(alleaddr(i), Addr).ipaddr))
            If tmp.Equals(lIP) Then
                nic_nr = CType(alleaddr(i), Addr).nicno
                Exit For
            End If
        Next

        'Test auf IP
        For j = 0 To alleaddr.Length - 1
            If CType(alleaddr(j), Addr).nicno = nic_nr Then
                Dim ip As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(alleaddr(j), Addr).ipaddr))
                Dim subnet As IPAddress = IPAddress.Parse(CCoreHelper.prepare_to_parse(CType(alleaddr(j), Addr).subnetaddr))

                If SameSubnet(ip, subnet, rIP) = True Then
                    ret = ip
                    Exit For
                End If
            End If

        Next

        Return ret

    End Function

    ''' <summary>
    ''' Waits by pumping Application.DoEvents until waitflag turns True, resetting it, and waiting
    ''' for it again. The timer interval is half of time, so the wait covers two such periods, and
    ''' other form events keep running during it.
    ''' </summary>
    Public Sub Waittime(ByVal time As Integer)

        waitflag = False
        ' CInt rounds halves to even: time 5 gives an interval of 2, while time 7 gives 4.
        wait.Interval = CInt(time / 2)
        wait.Start()

        While waitflag = False
            Application.DoEvents()
        End While

        waitflag = False

        While waitflag = False
            Application.DoEvents()
        End While

        wait.Stop()

    End Sub

    ''' <summary>
    ''' Window enumeration callback that moves visible windows with known dialog titles to the
    ''' middle of this form. It returns 1 in every case, which tells the Win32 enumeration to
    ''' continue.
    ''' </summary>
    Private Function EnumTitleDescription(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Integer

        If Not WIN32AP2.IsWindowVisible(hWnd) Then ' Is window visible?
            Return 1
        End If
        Dim length As Integer = WIN32AP2.GetWindowTextLength(hWnd) ' Get Title Length
        ' The extra character leaves room for the terminating null that GetWindowText writes.
        Dim sb As New System.Text.StringBuilder(length + 1)
        Dim result As Integer = WIN32AP2.GetWindowText(hWnd, sb, sb.Capacity) 'get Title Text

        If result > 0 Then 'Test if Title catch.

            If sb.ToString = My.Resources.Strings.Name_OpenFileDialog Then
                ' The position centres a 566 by 421 area on the form, but the size is set to 500
                ' by 400. For a form with Left 100 and Width 1000, x is 100 + 217 = 317. Flag 4 is
                ' SWP_NOZORDER, so the 0 passed as the insert-after handle is ignored.
                WIN32AP2.SetWindowPos(hWnd, 0, Me.Left + CInt((Me.Width - 566) / 2), Me.Top + CInt((Me.Height - 421) / 2), 500, 400, 4) 'Set Position
            End If

            If (sb.ToString = My.Resources.Strings.Name_HelpDialog) Or (sb.ToString = My.Resources.Strings.Name_HelpDialog_default) Then
                ' The help dialog is centred by its own size of 750 by 400, and the translated and
                ' default titles are treated alike.
                WIN32AP2.SetWindowPos(hWnd, 0, Me.Left + CInt((Me.Width - 750) / 2), Me.Top + CInt((Me.Height - 400) / 2), 750, 400, 4) 'Set Position
            End If

        End If

        result = 0
        sb = Nothing
        length = 0
        Return 1

    End Function

End Class
