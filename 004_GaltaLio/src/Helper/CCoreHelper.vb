' Shared helpers for the main window. They write diagnostic messages to Mainform's list boxes, to
' the console and to append-only files in the temp folder. They also normalise IPv4 texts, switch
' the main window between a working and a greyed-out state, and run the firmware upload dialog
' that passes the chosen file to Mainform.SendArtFWMaster. Further helpers rewrite configuration
' XML and apply localised texts. No state lives here: every method reads and writes fields and
' controls on Mainform, such as actualnode2, updatestop, protcnt, going_down and messagelock. The
' dialog wrappers create a form and poll its button flags with Application.DoEvents until the
' form's Running flag drops, so they block their caller while other UI events keep running;
' enable_controls(False) stores the selected tree node that enable_controls(True) reselects, so
' the two are used as a pair.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Threading

Imports GaltaLio.Protocol


Namespace Helper
    ''' <summary>
    ''' Holds only Shared members and is used without an instance; almost every method reaches into
    ''' Mainform's controls and fields, so they need the main window to exist before they are
    ''' called.
    ''' </summary>
    Class CCoreHelper

        ''' <summary>
        ''' Geht eine Normalisierung der IP Adresse nach einheitlichem Muster.
        ''' (z.B. 192.168.8.1 wird zu 192.168.008.001)
        ''' </summary>
        ''' <param name="ipaddr"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NormIP(ByVal ipaddr As String) As String
            ' Builds the result by parsing the cleaned text into an IPAddress and padding each of
            ' its first four bytes to three digits. Any parse failure, including an input that
            ' prepare_to_parse cannot split into four parts, returns the literal text "Error"
            ' instead of throwing, so callers must test for that value before using the result as
            ' an address.
            Dim ipstr As String = ""
            Dim results() As Byte = Nothing
            Dim AdrNetAddr As IPAddress = Nothing
            Dim strAddr As String = Nothing

            Try
                AdrNetAddr = Nothing
                strAddr = prepare_to_parse(ipaddr)
                AdrNetAddr = IPAddress.Parse(strAddr)
                results = AdrNetAddr.GetAddressBytes
                strAddr = Nothing
                AdrNetAddr = Nothing
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x80190: " & ex.ToString)
                results = Nothing
                Return "Error"
            Catch ex As Exception
                DebugPrint("Exception 0x80191: " & ex.ToString)
                results = Nothing
                Return "Error"
            End Try

            For bytcnt As Int16 = 0 To 3
                If results(bytcnt) < 10 Then ipstr &= "0"
                If results(bytcnt) < 100 Then ipstr &= "0"
                ipstr &= Format(results(bytcnt))
                ' Dots go only between parts, so every successful result is exactly 15 characters
                ' long, which lets these texts be compared and sorted as plain strings.
                If bytcnt <> 3 Then ipstr &= "."
            Next
            results = Nothing
            Return ipstr
        End Function

        ''' <summary>
        ''' Eigene Debug-Routine
        ''' </summary>
        ''' <param name="str">Zu protokollierendes Ereignis
        ''' Falls string mit "_" beginnt, gibt Anzahl der Unterstriche die einzuschätzende Wichtigkeit an.
        ''' Je Höher die Zahl desto unwichtiger die Mitteilung ('Debuglevel' in den Programmeinstellungen)
        ''' </param>
        ''' <remarks>Textdatei wird im Temp-Verzeichnis angelegt und wächst unbegrenzt an!</remarks>
        Public Shared Sub DebugPrint(ByVal str As Object)
            ' Every call first switches Mainform.Timer5 on; if the window or the timer is not
            ' available yet, the exception is swallowed and logging carries on.
            Try
                Mainform.Timer5.Enabled = True
            Catch ex As InvalidOperationException
            Catch ex As NullReferenceException
            Catch ex As Exception
                ' ... Bearbeitung nicht vorgesehener Ausnahmesituationen ...
            End Try
            Try
            Catch ex As Reflection.TargetInvocationException
            Catch ex As NullReferenceException
            Catch ex As Exception
            End Try

            ' Strings are logged as text, and any other object is shown in a new property window
            ' instead. The loop counts and strips leading underscores, which set the message's
            ' importance level: "__Link up" gives quork = 2 and the text "Link up". A text made
            ' only of underscores ends up empty.
            If TypeOf str Is String Then
                Dim quork As Integer = 0
                Dim zzz As Integer = str.Length - 1
                Dim yyy As Integer
                For yyy = 0 To zzz
                    If str.StartsWith("_") Then quork += 1 : str = str.Substring(1) Else Exit For
                Next

                'für Linux: debug-Meldungen NICHT in Listbox anzeigen
                Try
                    ' The list box receives every string message regardless of its level; only the
                    ' file write below is filtered by Debuglevel.
                    Mainform.Diagprintbox.AppendText(str + vbCrLf)
                Catch ex As NullReferenceException
                Catch ex As Exception
                End Try

                Try
                    Dim dblvl As Integer = 0
                    Try
                        ' If the settings object cannot be read, the sub returns here, so neither
                        ' the file nor the console receives the message; the list box already has
                        ' it.
                        dblvl = Mainform.Programmeinstellungen.Debuglevel
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    ' A message is written when Debuglevel is at least its underscore count: with
                    ' Debuglevel 1, plain and "_" messages are kept and "__" messages are dropped;
                    ' Debuglevel 0 keeps only messages without underscores.
                    If dblvl >= quork Then
                        Try
                            ' Each entry is appended to debug.txt in the user's temp folder, and
                            ' the file is opened and closed for every message. CR LF is written
                            ' before the text, so every entry starts on a new line and the file
                            ' begins with an empty line.
                            Using Stream As FileStream = File.Open(Path.GetTempPath & "debug.txt", FileMode.Append)
                                Dim b() As Byte = {13, 10}
                                Stream.Write(b, 0, b.Length)    'alle 'newline' sammeln und am Anfang 
                                Dim Encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
                                ' ASCIIEncoding turns every character outside 7-bit ASCII, such as
                                ' German umlauts, into "?" in the file, while the list box and the
                                ' console still get the original text.
                                b = Encoding.GetBytes(str) : Stream.Write(b, 0, b.Length)
                                Stream.Close()
                                b = Nothing : Encoding = Nothing : b = Nothing
                            End Using
                        Catch ex As UnauthorizedAccessException
                            ' Without write access to the temp folder, the sub returns before the
                            ' console output.
                            Exit Sub
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As InvalidOperationException
                    ' This copy of the write runs without the level check when an
                    ' InvalidOperationException escapes the block above, so such a message reaches
                    ' the file whatever its underscore count.
                    Try
                        Using Stream As FileStream = File.Open(Path.GetTempPath & "debug.txt", FileMode.Append)
                            Dim b As Byte() = {13, 10}
                            Stream.Write(b, 0, b.Length)    'alle 'newline' sammeln und am Anfang 
                            Dim Encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
                            Dim b1 As Byte() = Encoding.GetBytes(str) : Stream.Write(b1, 0, b1.Length)
                            Stream.Close()
                            b = Nothing : Encoding = Nothing : b1 = Nothing
                        End Using
                    Catch ex2 As UnauthorizedAccessException
                        Exit Sub
                    Catch ex2 As Exception
                    End Try
                End Try
            Else

                ' Non-string objects open a new 250-pixel-wide window placed against the right
                ' edge of Mainform, with a PropertyGrid bound to the object itself, so its
                ' properties can be inspected and edited on the live object. Each call opens
                ' another window, and none is closed here.
                Dim DebugForm As New System.Windows.Forms.Form
                DebugForm.Width = 250 : DebugForm.Height = Mainform.Height : DebugForm.Name = "Debugging"
                DebugForm.Top = Mainform.Top : DebugForm.Left = Mainform.Left + Mainform.Width
                DebugForm.Visible = True

                Dim propGrid As New System.Windows.Forms.PropertyGrid
                propGrid.Width = DebugForm.Width - 50 : propGrid.Height = DebugForm.Height - 50
                propGrid.Top = 1 : propGrid.Left = 1
                DebugForm.Controls.Add(propGrid)
                propGrid.Visible = True

                propGrid.SelectedObject = str

                DebugForm.BringToFront()
            End If
            ' The console gets the text after underscore stripping, or the object for non-strings,
            ' and is reached only when none of the earlier Exit Sub statements ran.
            Console.WriteLine(str)
        End Sub

        ''' <summary>
        ''' Eigene Debug-Routine für Netzwerk-Kommunikation
        ''' </summary>
        ''' <param name="str">Verwendung  	ProtDebugPrint(datenstring, ziel, netzwerknode, "kurzkommentar")
        ''' oder   ProtDebugPrint(parameterstring, netzwerknode, "kurzkommentar")
        '''  zu protokollierendes Ereignis
        '''  Falls string mit "_" beginnt, gibt Anzahl der Unterstriche die einzuschätzende Wichtigkeit an.
        '''  Je Höher die Zahl desto unwichtiger die Mitteilung ('Debuglevel' in den Programmeinstellungen)</param>
        ''' <remarks></remarks>
        Public Shared Sub ProtDebugPrint(ByVal ptype As String, ByVal str As Object)
            ' Protocol tracing is a separate channel: nothing at all is logged unless
            ' Mainform.protdebugflag is set. The level handling matches DebugPrint, but ptype is
            ' put in front of the text, and the output goes to ProtDiagprintbox and protdebug.txt
            ' instead.
            If Not Mainform.protdebugflag Then Exit Sub

            Try
                Mainform.Timer5.Enabled = True
            Catch ex As InvalidOperationException
            Catch ex As NullReferenceException
            Catch ex As Exception
                ' ... Bearbeitung nicht vorgesehener Ausnahmesituationen ...
            End Try
            Try
            Catch ex As System.Reflection.TargetInvocationException
            Catch ex As NullReferenceException
            Catch ex As Exception
            End Try

            If TypeOf str Is String Then

                Dim quork As Integer = 0
                Dim zzz As Integer = str.Length - 1
                Dim yyy As Integer
                For yyy = 0 To zzz
                    ' Only str loses its leading underscores; ptype is prefixed unchanged, so
                    ' underscores in ptype never raise the level.
                    If str.StartsWith("_") Then quork += 1 : str = str.Substring(1) Else Exit For
                Next

                'für Linux: debug-Meldungen NICHT in Listbox anzeigen
                Try
                    ' ptype and the text are joined without any separator, in the list box and in
                    ' the file alike, so ptype has to carry its own spacing.
                    Mainform.ProtDiagprintbox.AppendText(ptype + str + vbCrLf)
                Catch ex As NullReferenceException
                Catch ex As Exception
                End Try
                Try
                    Dim dblvl As Integer = 0
                    Try
                        dblvl = Mainform.Programmeinstellungen.Debuglevel
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    ' The filter uses the same Debuglevel setting as DebugPrint, so the general
                    ' and the protocol files cannot be tuned separately.
                    If dblvl >= quork Then
                        Try
                            ' protdebug.txt grows in the temp folder in the same way as debug.txt:
                            ' CR LF first, then ptype and the text converted to ASCII.
                            Using Stream As FileStream = File.Open(Path.GetTempPath & "protdebug.txt", FileMode.Append)
                                Dim b() As Byte = {13, 10}
                                Stream.Write(b, 0, b.Length)    'alle 'newline' sammeln und am Anfang 
                                Dim Encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
                                b = Encoding.GetBytes(ptype + str) : Stream.Write(b, 0, b.Length)
                                Stream.Close()
                                b = Nothing : Encoding = Nothing : b = Nothing
                            End Using
                        Catch ex As UnauthorizedAccessException
                            Exit Sub
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As InvalidOperationException
                    Try
                        Using Stream As FileStream = File.Open(Path.GetTempPath & "protdebug.txt", FileMode.Append)
                            Dim b() As Byte = {13, 10}
                            Stream.Write(b, 0, b.Length)    'alle 'newline' sammeln und am Anfang 
                            Dim Encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
                            b = Encoding.GetBytes(ptype + str) : Stream.Write(b, 0, b.Length)
                            Stream.Close()
                            b = Nothing : Encoding = Nothing : b = Nothing
                        End Using
                    Catch ex2 As UnauthorizedAccessException
                        Exit Sub
                    Catch ex2 As Exception
                    End Try
                End Try
            Else
                ' Non-string payloads get their own inspection window named "ProtDebugging",
                ' placed like the one in DebugPrint; ptype is not shown in it.
                Dim ProtDebugForm As New System.Windows.Forms.Form
                ProtDebugForm.Width = 250 : ProtDebugForm.Height = Mainform.Height : ProtDebugForm.Name = "ProtDebugging"
                ProtDebugForm.Top = Mainform.Top : ProtDebugForm.Left = Mainform.Left + Mainform.Width
                ProtDebugForm.Visible = True
                Dim protpropGrid As New System.Windows.Forms.PropertyGrid
                protpropGrid.Width = ProtDebugForm.Width - 50 : protpropGrid.Height = ProtDebugForm.Height - 50
                protpropGrid.Top = 1 : protpropGrid.Left = 1
                ProtDebugForm.Controls.Add(protpropGrid) : protpropGrid.Visible = True
                protpropGrid.SelectedObject = str
                ProtDebugForm.BringToFront()
            End If
            ' Convert.ToString lets a non-string payload reach the console as its ToString text
            ' behind ptype.
            Console.WriteLine(ptype + Convert.ToString(str))
        End Sub

        ''' <summary>
        ''' Erzeugt einen Zeitstempel für Datenanalyse 'Sekundengenau'
        ''' <remarks>
        ''' </remarks>
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function GetSec() As String
            ' Numbers messages within one second. GetTimestamp gives whole seconds, and
            ' Mainform.oldunixtime and Mainform.protcnt carry the last second seen and the count
            ' in it between calls.
            Dim juxt As Long = GetTimestamp(DateTime.Now)
            If juxt = Mainform.oldunixtime Then
                Mainform.protcnt += 1
            Else
                Mainform.protcnt = 1
                ' A new second resets the count to 1, so the first message of each second shows 1;
                ' all callers within the same second share one counter.
                Mainform.oldunixtime = juxt
            End If
            ' Each branch pads to the same eight-character width: 7 gives "    7   ", 42 gives "
            ' 42   " and 1234 gives " 1234   ". Because the last test is "< 9999", a count of 9999
            ' or more returns the fixed text ">9999   ".
            If Mainform.protcnt < 10 Then
                Return "    " & Mainform.protcnt.ToString & "   "
            ElseIf Mainform.protcnt < 100 Then
                Return "   " & Mainform.protcnt.ToString & "   "
            ElseIf Mainform.protcnt < 1000 Then
                Return "  " & Mainform.protcnt.ToString & "   "
            ElseIf Mainform.protcnt < 9999 Then
                Return " " & Mainform.protcnt.ToString & "   "
            Else
                Return ">9999   "
            End If
        End Function

        ''' <summary>
        ''' Zeitstempel in Sekunden seit 1.1.1970 (Unix-Zeit)
        ''' </summary>
        ''' <param name="FromDateTime"></param>
        ''' <returns></returns>
        Public Shared Function GetTimestamp(ByVal FromDateTime As DateTime) As Integer

            ' Seconds between FromDateTime and the reference DateTime built from this tick count.
            ' TotalSeconds is a Double, and returning it as Integer rounds to the nearest second
            ' (halves to even) rather than cutting, so the value changes at half-second points.
            ' Math.Abs makes dates before the reference positive too, and a span beyond the
            ' Integer range throws OverflowException.
            Dim reftime As New DateTime(621355968000000000L)

            Return Math.Abs(FromDateTime.Subtract(reftime).TotalSeconds)
        End Function

        ''' <summary>
        ''' Prüft und korrigiert IP Adresse, um ein Fehler beim Parsing zu unterbinden.
        ''' </summary>
        ''' <param name="ip"></param>
        ''' <returns>kleine >0< am Anfang entfernen
        ''' 0. => 0 
        ''' 0 => 0
        ''' "" => 0
        ''' </returns>
        ''' <remarks></remarks>
        Public Shared Function prepare_to_parse(ByVal ip As String) As String

            If ip Is Nothing Then Return "0.0.0.0"
            If ip.StartsWith("XML") Then Return "0.0.0.0" 'marg assigment
            ' Each part loses at most two leading zeros, and an empty part becomes "0": "008"
            ' gives "8", "000" gives "0", and "00" gives "0" after becoming empty. A part "0007"
            ' keeps one zero, as "07".
            Dim Adressteile() As String = ip.Split(".")
            For cth As Int16 = 0 To Adressteile.Length - 1
                If Adressteile(cth).StartsWith("0") Then Adressteile(cth) = Adressteile(cth).Substring(1)
                If Adressteile(cth).StartsWith("0") Then Adressteile(cth) = Adressteile(cth).Substring(1)
                If Adressteile(cth) = "" Then Adressteile(cth) = "0"
            Next
            ' Exactly four parts are rebuilt: parts after the fourth are dropped, and fewer than
            ' four, as for "" or "10.0.1", throw IndexOutOfRangeException to the caller; NormIP
            ' turns that into "Error".
            Return Adressteile(0) & "." & Adressteile(1) & "." & Adressteile(2) & "." & Adressteile(3)

        End Function

        ''' <summary>
        ''' Pingt ein System an. 
        ''' </summary>
        ''' <param name="addr">zu pingende adresse</param>
        ''' <returns>Statustext</returns>
        ''' <remarks></remarks>
        Public Shared Function pinging(ByVal addr As String) As String
            ' My.Computer.Network.Ping blocks until the reply or its timeout. DoEvents afterwards
            ' lets queued UI events run before the status text is returned; the text ends in CR
            ' LF, so results can be appended one per line.
            If My.Computer.Network.Ping(addr) = True Then Application.DoEvents() : Return "success for " + addr + vbCrLf
            Application.DoEvents() : Return "failed for " + addr + vbCrLf
        End Function

        ''' <summary>
        ''' Enable oder disable Controls und Farben
        ''' </summary>
        ''' <param name="enable">True für enable</param>
        ''' <remarks></remarks>
        Public Shared Sub enable_controls(ByVal enable As Boolean)
            ' True restores the normal look and re-enables the window. False stores the current
            ' selection in Mainform.actualnode2, greys the tree and property grid and sets
            ' updatestop. Both paths end in the shared block that sets Enabled on the menu, tree,
            ' filters, grid and buttons to the same value.
            If enable Then
                ' Reselects the node saved by the last disabling call, so the selection survives
                ' the greyed phase.
                If Mainform.actualnode2 IsNot Nothing Then Mainform.TreeView1.SelectedNode = Mainform.actualnode2
                ' updatestop False lets Mainform's updates run again; the disabling path sets it
                ' True.
                Mainform.updatestop = False

                'Farben wieder erlauben:
                Mainform.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.TreeView1.BackColor = Color.White : Mainform.TreeView1.ForeColor = Color.Black
                Mainform.TreeView1.LineColor = Color.Black : Mainform.TreeView1.BorderStyle = BorderStyle.Fixed3D
                ' Changing the width and setting it back puts the tree through a resize with the
                ' restored colours.
                Mainform.TreeView1.Width -= 1 : Mainform.TreeView1.Width += 1

                Mainform.Picture1.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.PropertyGrid1.BackColor = Color.White
                Mainform.PropertyGrid1.ViewBackColor = Color.White
                Mainform.PropertyGrid1.ViewForeColor = Color.Black
                Mainform.PropertyGrid1.CommandsBackColor = Color.FromArgb(224, 223, 227)
                Mainform.PropertyGrid1.CommandsForeColor = Color.White
                Mainform.PropertyGrid1.CommandsLinkColor = Color.FromArgb(0, 0, 255)
                Mainform.PropertyGrid1.CategoryForeColor = Color.Black
                Mainform.PropertyGrid1.HelpBackColor = Color.FromArgb(224, 223, 227)
                Mainform.PropertyGrid1.ToolbarVisible = True : Mainform.PropertyGrid1.HelpVisible = True
                Mainform.PropertyGrid1.LineColor = Color.FromArgb(224, 223, 227)
                Mainform.PropertyGrid1.CommandsVisibleIfAvailable = True

                If Mainform.TreeView1.SelectedNode IsNot Nothing Then
                    If Mainform.TreeView1.SelectedNode.Tag IsNot Nothing Then
                        Try
                            If TypeOf Mainform.PropertyGrid1.SelectedObject Is GaltaLio.Protocol.PropertyManager Then

                            Else
                                If Mainform.PropertyGrid1.SelectedObject.timestamp < Mainform.TreeView1.SelectedNode.Tag.timestamp Then
                                End If
                            End If
                        Catch ex As NullReferenceException
                        End Try
                    End If
                End If

                ' The status panel and the action buttons get the normal background back, and
                ' UseVisualStyleBackColor returns their drawing to the visual style.
                Mainform.statepn.BackColor = Color.FromArgb(224, 223, 227)

                Mainform.Button_set.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Button_set.UseVisualStyleBackColor = True
                Mainform.Button_new.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Button_new.UseVisualStyleBackColor = True
                Mainform.Btn_OK.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Btn_OK.UseVisualStyleBackColor = True

                Mainform.Button_Identify.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Button_Identify.UseVisualStyleBackColor = True
                Mainform.Button_Reset.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Button_Reset.UseVisualStyleBackColor = True
                Mainform.Button_Default.BackColor = Color.FromArgb(224, 223, 227)
                Mainform.Button_Default.UseVisualStyleBackColor = True
                ' Button_Polloff is tinted pink while its caption reads "Poll on"; with "Poll off"
                ' or any other caption it gets the normal background.
                If Mainform.Button_Polloff.Text = "Poll off" Then
                    Mainform.Button_Polloff.BackColor = Color.FromArgb(224, 223, 227)
                    Mainform.Button_Polloff.UseVisualStyleBackColor = True
                ElseIf Mainform.Button_Polloff.Text = "Poll on" Then
                    Mainform.Button_Polloff.BackColor = Color.Pink
                Else
                    Mainform.Button_Polloff.BackColor = Color.FromArgb(224, 223, 227)
                    Mainform.Button_Polloff.UseVisualStyleBackColor = True
                End If


                ' The device picture is chosen from parnode: for a child node that is its parent,
                ' and for a top-level node the node itself. When parnode has a parent of its own,
                ' the revision and the RM bit are read from that grandparent node instead.
                If Mainform.TreeView1.SelectedNode IsNot Nothing Then
                    Dim parnode As TreeNode
                    If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
                        parnode = Mainform.TreeView1.SelectedNode.Parent
                    Else
                        parnode = Mainform.TreeView1.SelectedNode
                    End If
                    Dim revision As String = Nothing : Dim rimini As Boolean = Nothing
                    If Not parnode.Parent Is Nothing Then
                        revision = parnode.Parent.Tag.Revision
                        Try
                            ' The RM bit is 0x10 of Err_Mask in the second child's
                            ' DALDARELDimReply. Any failure leaves it False.
                            rimini = Checkbit(CType(parnode.Parent.Nodes(1).Tag, GaltaLio.Protocol.DALDARELDimReply).Err_Mask, &H10) 'RM-Bit im Gerät gesetzt ?
                        Catch ex As Exception
                        End Try
                    Else 'Mainapparat selektiert:
                        revision = parnode.Tag.Revision
                        Try
                            rimini = Checkbit(CType(parnode.Nodes(1).Tag, GaltaLio.Protocol.DALDARELDimReply).Err_Mask, &H10) 'RM-Bit im Gerät gesetzt ?
                        Catch ex As Exception
                        End Try
                    End If
                    ' The previous bitmap is kept so it can be disposed once the new one is in
                    ' place.
                    Dim oldImage As System.Drawing.Image = Mainform.Picture1.Image
                    ' Revision texts go through Val, which reads the leading number and gives 0
                    ' for an empty or non-numeric text: "11" and "12B" pick the second-generation
                    ' MasterPort bitmaps, and "10" picks the older ones. MasterPort RM shows its T
                    ' picture when the revision ends in "T". PowerDim takes the RM picture
                    ' whenever the RM bit is set, regardless of revision, then the picture for
                    ' revision 23 and up, then the plain one. An unknown device with revision 90
                    ' or more is shown as a bootloader.
                    Select Case parnode.Tag.OEM
                        Case GaltaLio.Protocol.OEM.OemDaldarelMasterGate : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MG.bmp"))
                        Case GaltaLio.Protocol.OEM.OemDaldarelRailController : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("RC.bmp"))
                        Case GaltaLio.Protocol.OEM.OemDaldarelTool : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("Toolneu.bmp"))
                        Case GaltaLio.Protocol.OEM.OemMasterDmxV : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MDMX.bmp"))
                        Case GaltaLio.Protocol.OEM.OemMasterPort : If Val(revision) >= 11 Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MP2.bmp")) Else Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MP.bmp"))
                        Case GaltaLio.Protocol.OEM.OemMasterPortPs : If Val(revision) >= 11 Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MP2PSU.bmp")) Else Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MPPSU.bmp"))

                        Case GaltaLio.Protocol.OEM.OemMasterPortRM : If revision.EndsWith("T") Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MPRM_T.bmp")) Else Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MPRM.bmp"))
                        Case GaltaLio.Protocol.OEM.OemMasterSwitch : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("MS.bmp"))
                        Case GaltaLio.Protocol.OEM.OemDALDARELPowerDim : If rimini Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("DimRM.bmp")) Else If Val(revision) >= 23 Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("DimWM.bmp")) Else Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("Dim.bmp"))
                        Case GaltaLio.Protocol.OEM.OemUnknownOrNotRegistred : If Val(revision) >= 90 Then Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("Bootloader.bmp")) Else Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("Unknown.bmp"))
                        Case Else : Mainform.Picture1.Image = System.Drawing.Image.FromStream(Mainform.GetPictureFromRessource("Unknown.bmp"))
                    End Select
                    ' Disposing only when a different image object was set keeps the picture that
                    ' Picture1 now shows from being disposed.
                    If oldImage IsNot Nothing AndAlso Mainform.Picture1.Image IsNot oldImage Then oldImage.Dispose()
                    parnode = Nothing
                End If

                ' The filters, sort buttons and tree are made visible again, undoing what the
                ' disabling path hid.
                Mainform.Dev_Choice.Visible = True : Mainform.CB_Dev_Ort.Visible = True

                Mainform.TreeView1.Visible = True

                Mainform.BtnIPSort.Visible = True : Mainform.BtnNameSort.Visible = True

                Mainform.statepn.Visible = True

                Mainform.TreeView1.Focus()

            Else 'disable

                ' Only a non-null selection overwrites actualnode2, so a repeated disabling call
                ' keeps the last real selection.
                If Mainform.TreeView1.SelectedNode IsNot Nothing Then Mainform.actualnode2 = Mainform.TreeView1.SelectedNode

                'Farben ausgrauen:
                Mainform.TreeView1.BackColor = SystemColors.ControlLight : Mainform.TreeView1.ForeColor = SystemColors.ControlLight
                ' Background, text and lines all get ControlLight, so the tree content blends into
                ' the background while it is disabled.
                Mainform.TreeView1.FullRowSelect = True
                Mainform.TreeView1.LineColor = SystemColors.ControlLight

                Mainform.PropertyGrid1.BackColor = SystemColors.ControlLight
                Mainform.PropertyGrid1.ViewBackColor = SystemColors.ControlLight

                ' updatestop True holds Mainform's updates until enable_controls(True) clears it.
                Mainform.updatestop = True


                Mainform.BtnIPSort.Visible = False : Mainform.BtnNameSort.Visible = False

                'ausgrauen:
                Mainform.Dev_Choice.Visible = False : Mainform.CB_Dev_Ort.Visible = False
            End If

            ' From here both paths set the same Enabled value; the menu bar is hidden entirely
            ' while disabled rather than just greyed.
            Mainform.MenuStrip1.Visible = enable

            Mainform.TreeView1.Enabled = enable
            Mainform.Dev_Choice.Enabled = enable

            Mainform.CB_Dev_Ort.Enabled = enable
            Mainform.PropertyGrid1.Enabled = enable

            Mainform.Button_set.Enabled = enable
            Mainform.Btn_OK.Enabled = enable
            Mainform.Button_set.Enabled = enable
            Mainform.Button_new.Enabled = enable

            Mainform.Button_Identify.Enabled = enable
            Mainform.Button_Reset.Enabled = enable
            Mainform.Button_Default.Enabled = enable
            Mainform.Button_Polloff.Enabled = enable
            Mainform.statepn.Enabled = enable
            Mainform.TreeView1.Focus()
        End Sub

        ''' <summary>
        ''' Infobildschirm
        ''' </summary>
        ''' <param name="text">Meldungstext</param>
        ''' <param name="time">Meldezeit</param>
        ''' <param name="farbe">Hintergrundfarbe des Meldungsfeldes</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Info(ByVal text As String, ByVal time As Long, ByVal farbe As Color)
            ' Shows a rounded, coloured banner with the text in the middle of Mainform for time
            ' milliseconds, then removes it. The panel is 60 pixels plus 8 per character wide and
            ' 30 high: a 20-character text gives a 220 x 30 panel.
            Dim InfoPanel As New Panel
            InfoPanel.BackColor = farbe
            InfoPanel.Size = New Size(60 + text.Length * 8, 30)
            ' Centre of Mainform minus half the panel: with a 1000 x 700 window and a 220 x 30
            ' panel, the banner's top-left corner sits at 390, 335.
            InfoPanel.Location = New Point(Mainform.Width / 2 - InfoPanel.Width / 2, Mainform.Height / 2 - InfoPanel.Height / 2)
            ' abrunden clips the panel to a rounded outline whose corners are drawn in 20-pixel
            ' boxes.
            abrunden(InfoPanel, 0, 0, InfoPanel.Width, InfoPanel.Height, 20)
            Mainform.Controls.Add(InfoPanel)
            InfoPanel.BringToFront()
            Dim InfoText As New Label
            InfoText.Text = text
            InfoText.Font = MyFont("Microsoft Sans Serif", 9.75, FontStyle.Bold)
            InfoText.RightToLeft = RightToLeft.No
            ' The label is centred vertically and horizontally from the measured size of the text
            ' in its bold font; its fixed width of 671 pixels is clipped by the panel.
            InfoText.Top = (InfoPanel.Height - System.Windows.Forms.TextRenderer.MeasureText(InfoText.Text, InfoText.Font).Height) / 2
            InfoText.Width = 671
            InfoText.Left = (InfoPanel.Width - System.Windows.Forms.TextRenderer.MeasureText(InfoText.Text, InfoText.Font).Width) / 2
            InfoPanel.Controls.Add(InfoText)
            InfoText.BringToFront()
            ' Blocks the caller for time ms. DoEvents keeps the form responsive, so
            ' other event handlers can run during the wait.
            Dim vorher As Long = MyMilliSecTimer()
            While True
                Application.DoEvents()
                If MyMilliSecTimer() > vorher + time Then Exit While
            End While
            ' The label and then the panel are disposed, which also removes the panel from
            ' Mainform's controls.
            InfoText.Dispose() : InfoText = Nothing
            InfoPanel.Dispose() : InfoPanel = Nothing
            ' The function has no declared type, so it returns Object; True is its only result,
            ' and callers can ignore it.
            Return True
        End Function

        Shared Sub abrunden(ByVal was As Object, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer)
            ' Builds a rounded rectangle as the region of was, which must expose a Region property
            ' as a Control does; the object is bound late. Each arc is drawn in a radius x radius
            ' box, so the visible corner radius is half the argument: 20 gives 10-pixel corners.
            Dim path As New System.Drawing.Drawing2D.GraphicsPath
            ' The straight edges start and stop radius pixels from the corners, while each arc
            ' ends radius/2 from them; GraphicsPath joins each segment to the next with a straight
            ' line, so the gaps close into one outline.
            path.AddLine(x + radius, y, x + width - radius, y)
            path.AddArc(x + width - radius, y, radius, radius, 270, 90)
            path.AddLine(x + width, y + radius, x + width, y + height - radius)
            path.AddArc(x + width - radius, y + height - radius, radius, radius, 0, 90)
            path.AddLine(x + width - radius, y + height, x + radius, y + height)
            path.AddArc(x, y + height - radius, radius, radius, 90, 90)
            path.AddLine(x, y + height - radius, x, y + radius)
            path.AddArc(x, y, radius, radius, 180, 90)
            ' CloseFigure joins the last arc back to the first line, so the region is one closed
            ' shape.
            path.CloseFigure()
            was.region = New Region(path)
            path.Dispose()
        End Sub

        Public Shared Function MyTimer() As Long 'seconds
            ' Whole seconds of a clock that runs on across midnight, so the waits that compare
            ' two readings never spin.
            Return Stopwatch.GetTimestamp() \ Stopwatch.Frequency
        End Function

        ''' <summary>
        ''' Divides ticks by ticks per millisecond: with a Stopwatch frequency of 10,000,000 per
        ''' second the divisor is 10,000, so 25,000,000 ticks read as 2,500 ms.
        ''' </summary>
        Public Shared Function MyMilliSecTimer() As Long 'milli seconds
            ' The same clock as MyTimer, in milliseconds.
            Return Stopwatch.GetTimestamp() \ (Stopwatch.Frequency \ 1000)
        End Function

        Public Shared Function GetSec(ByVal millis As Integer) As Integer
            ' Rounds milliseconds to seconds by adding 0.49 before the conversion to Integer,
            ' which itself rounds to nearest: 1000 gives 1.49 and so 1, 1200 gives 1.69 and so 2,
            ' 400 gives 0.89 and so 1, and 0 gives 0. Any value more than about 10 ms past a whole
            ' second therefore counts as the next second.
            Dim foloat As Double = millis / 1000
            foloat += 0.49
            Dim sec As Integer = foloat
            Return sec
        End Function

        ''' <summary>
        ''' Prüft ob PatchForceFlag ob von Eltern oder Grosseltern gesetzt ist.
        ''' </summary>
        ''' <param name="node"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsPatchingEnabled(ByVal node As TreeNode) As Boolean
            ' The flag is read from the first child of the parent, or of the node itself at root
            ' level. If the parent's first child has no DALDARELReply tag, the result is False. At
            ' root level a missing or different tag throws to the caller.
            If node.Parent IsNot Nothing Then
                Try
                    Dim temp As DALDARELReply = node.Parent.FirstNode.Tag
                Catch ex As Exception : Return False
                End Try
                ' The Try above only checks that the tag casts to DALDARELReply; the flag itself
                ' is read here with a second cast of the same tag.
                If CType(node.Parent.FirstNode.Tag, DALDARELReply).Patching = anaus._on Then
                    Return True
                End If
            Else
                If CType(node.FirstNode.Tag, DALDARELReply).Patching = anaus._on Then
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Sortiert Treeview alphabethisch aufsteigend mittels Bubble-Sort
        ''' </summary>
        ''' <param name="Spalte"></param>
        ''' <param name="Ascending"></param>
        ''' <remarks></remarks>
        Public Shared Sub Sortiere(ByVal Spalte As Short, ByVal Ascending As Boolean)
            ' Sorts only the top-level nodes of TreeView1 by exchange sort. For each position y,
            ' every later node is compared with the node at y, and the two swap when out of order,
            ' so after pass y the right node sits at y. Spalte 0 compares the whole node text, and
            ' Spalte 1 the text from the twentieth character on.
            Dim tvn1 As TreeNode, tvn2 As TreeNode
            Dim akt = Mainform.TreeView1.SelectedNode
            Dim y As Integer, tief As Integer
            Dim Ergebnis As Integer, Okay As Boolean = True

            ' The tree is disabled, hidden and wrapped in BeginUpdate while nodes move, and its
            ' selection is cleared first; the original selection is put back at the end.
            Mainform.TreeView1.Enabled = False
            Mainform.TreeView1.Visible = False
            Mainform.Cursor = Cursors.WaitCursor

            Mainform.TreeView1.SelectedNode = Nothing 'Nötig da Timeout

            Mainform.TreeView1.BeginUpdate()
            Select Case Spalte
                Case 0
                    For y = 0 To Mainform.TreeView1.Nodes.Count
                        tief = Mainform.TreeView1.Nodes.Count
                        While tief > y
                            ' DoEvents inside the inner loop keeps the window answering during a
                            ' long sort, which also lets other handlers change the node list while
                            ' its indices are in use.
                            Application.DoEvents()
                            tief -= 1
                            Try
                                tvn1 = Mainform.TreeView1.Nodes(y)
                                tvn2 = Mainform.TreeView1.Nodes(tief)
                            Catch ex As ArgumentOutOfRangeException
                                ' If another handler shrank the node list so that an index no
                                ' longer exists, the sub returns at once.
                                tvn1 = Nothing
                                tvn2 = Nothing
                                Exit Sub
                            End Try
                            ' String.CompareTo follows the current culture's comparison rules, not
                            ' ordinal character codes.
                            Ergebnis = tvn1.Text.CompareTo(tvn2.Text)
                            ' And binds tighter than Or, so the test reads (Ascending And Ergebnis
                            ' > 0) Or (Not Ascending And Ergebnis < 0); equal texts never swap.
                            If Ascending And Ergebnis > 0 Or Not (Ascending) And Ergebnis < 0 Then
                                With Mainform.TreeView1.Nodes
                                    ' Both nodes are removed before inserting because a node
                                    ' cannot sit in the collection twice. Trace for [A, B, C] with
                                    ' y = 0 and tief = 2: removing A gives [B, C], removing C
                                    ' gives [B], inserting C at 0 gives [C, B], and inserting A at
                                    ' 2 gives [C, B, A].
                                    .Remove(tvn1)
                                    .Remove(tvn2)
                                    .Insert(y, tvn2)
                                    .Insert(tief, tvn1)
                                End With
                            End If
                        End While
                    Next y
                Case 1 'node
                    For y = 0 To Mainform.TreeView1.Nodes.Count
                        tief = Mainform.TreeView1.Nodes.Count
                        While tief > y
                            Application.DoEvents()
                            tief -= 1
                            tvn1 = Mainform.TreeView1.Nodes(y)
                            tvn2 = Mainform.TreeView1.Nodes(tief)
                            ' Substring(19) drops the first nineteen characters and compares the
                            ' rest; a text of exactly 19 characters compares as empty, and a
                            ' shorter one makes Substring throw ArgumentOutOfRangeException.
                            Ergebnis = (tvn1.Text.Substring(19)).CompareTo(tvn2.Text.Substring(19))
                            If Ascending And Ergebnis > 0 Or Not (Ascending) And Ergebnis < 0 Then
                                With Mainform.TreeView1.Nodes
                                    .Remove(tvn1)
                                    .Remove(tvn2)
                                    .Insert(y, tvn2)
                                    .Insert(tief, tvn1)

                                End With
                            End If
                        End While
                    Next y
            End Select

            ' Without an earlier selection, the first node is selected, so the tree has a
            ' selection after sorting whenever it has nodes.
            If akt Is Nothing Then
                If Mainform.TreeView1.Nodes.Count > 0 Then
                    akt = Mainform.TreeView1.Nodes(0)
                End If
            End If

            Mainform.TreeView1.SelectedNode = akt

            Mainform.TreeView1.EndUpdate()
            Mainform.Cursor = Cursors.Default
            Mainform.PropertyGrid1.Enabled = True
            Mainform.sorted = True
            Mainform.TreeView1.Visible = True
            Mainform.TreeView1.Focus()
            Mainform.TreeView1.Enabled = True
            tvn1 = Nothing : tvn2 = Nothing : akt = Nothing
            tief = 0 : Ergebnis = 0 : Ascending = Nothing
            Mainform.TreeView1.Focus()
        End Sub

        ''' <summary>
        ''' Prüft auf Schreibberechtigungen für das Temp-Verzeichnis
        ''' </summary>
        ''' <returns>Erfolg</returns>
        ''' <remarks></remarks>
        Public Shared Function AccessRights() As Boolean
            ' Tests write access by really appending to debug.txt, the file DebugPrint uses, so
            ' each successful check adds CR LF and a space to it. Any exception, not only denied
            ' access, gives False.
            Try
                Using Stream As FileStream = File.Open(Path.GetTempPath & "debug.txt", FileMode.Append)
                    Dim b() As Byte = {13, 10}
                    Stream.Write(b, 0, b.Length)    'alle 'newline' sammeln und am Anfang 
                    Dim Encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
                    b = Encoding.GetBytes(" ") : Stream.Write(b, 0, b.Length)
                    Stream.Close() : b = Nothing : Encoding = Nothing : b = Nothing
                End Using
            Catch ex As UnauthorizedAccessException
                Return False
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Zeigt an, ob IP-Addresse in laufender Änderungs-Transaktion ist. Änderungen müssen dann unterbleiben!
        ''' </summary>
        ''' <param name="_MACstr"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsInChange(ByVal _MACstr As String) As Boolean
            ' Linear search of Mainform.change for an entry equal to the given text, with Nothing
            ' slots skipped. String.Equals compares ordinally and case-sensitively, so "00:1A" and
            ' "00:1a" do not match.
            Dim cnt As Int16
            Dim rValue As Boolean = False
            For cnt = 0 To Mainform.change.Length - 1
                If Mainform.change(cnt) IsNot Nothing Then
                    If Mainform.change(cnt).Equals(_MACstr) Then rValue = True : Exit For
                End If
            Next
            Return rValue
        End Function

        ''' <summary>
        ''' Settings-Box aufrufen
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Settingsbox() As MsgBoxStyle
            ' Shows the Settingsbox form and polls its Button_OK and Button_Cancel flags with
            ' DoEvents. The loop runs while OK is not set or Cancel is set, so it ends when OK
            ' alone is set or when the form's Running flag drops. On shutdown, going_down sets
            ' Cancel on the form, which keeps the loop going until the form stops running.
            Dim a As New Settingsbox(Mainform.BUILD)
            Dim ok As Boolean = a.Button_OK : Dim cn As Boolean = a.Button_Cancel
            While ok = False Or cn = True
                ok = a.Button_OK : cn = a.Button_Cancel : Application.DoEvents()
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            ' The result reuses MsgBoxStyle values as codes: OK gives OkOnly (0), Cancel gives
            ' AbortRetryIgnore (2), and a form closed with neither also gives OkOnly.
            If ok Then Return MsgBoxStyle.OkOnly
            If cn Then Return MsgBoxStyle.AbortRetryIgnore
            Return MsgBoxStyle.OkOnly
        End Function


        ''' <summary>
        ''' About-Box aufrufen und anzeigen
        ''' </summary>
        ''' <param name="exbutton"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Aboutbox(ByVal exbutton As Boolean) As MsgBoxStyle
            ' Polls the About form until its Button_Cancel flag is set or it stops running, and
            ' going_down sets that flag. A set flag returns AbortRetryIgnore (2), anything else
            ' OkOnly (0).
            Dim a As New About(exbutton, Mainform.BUILD)
            Dim ok As Boolean = a.Button_Cancel
            While ok = False
                ok = a.Button_Cancel : Application.DoEvents()
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            If ok Then Return MsgBoxStyle.AbortRetryIgnore
            Return MsgBoxStyle.OkOnly
        End Function

        ''' <summary>
        ''' größere, hochwertige Messagebox
        ''' <remarks>springt in den GaltaLio-'heiligen'-Code sofort zurück, d.h. GaltaLio
        ''' haengt
        ''' </remarks>
        ''' </summary>
        ''' <param name="prompt"></param>
        ''' <param name="inputstr">center-Text</param>
        ''' <param name="pict">Bild im Header</param>
        ''' <param name="dontask">Ausserkraftsetzung</param>
        ''' <param name="buttons">Button-Set</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Longmessage(ByVal prompt As String, ByVal inputstr As String, ByVal pict As String, ByVal dontask As Boolean, Optional ByRef buttons As Object = Nothing) As MsgBoxStyle
            ' Creates a Longmessage form, passing buttons on to its constructor, and waits for it
            ' with the loop below.
            Dim a As New Longmessage(prompt, inputstr, pict, dontask, buttons)
            Dim ok As Boolean = a.Button_OK : Dim cn As Boolean = a.Button_Cancel : Dim yes As Boolean = a.Button_Yes : Dim no As Boolean = a.Button_No : Dim del As Boolean = a.Button_Del : Dim ret As Boolean = a.Button_Retry : Dim abr As Boolean = a.Button_Abort : Dim ign As Boolean = a.Button_Ignore
            ' The condition stays true until every flag is set, so in practice only the form's
            ' Running flag ends the wait. The flags, ret and ign among them, are read after the
            ' click has been handled.
            While ok = False Or cn = False Or yes = False Or no = False Or del = False Or abr = False
                Application.DoEvents()
                ok = a.Button_OK : cn = a.Button_Cancel : yes = a.Button_Yes : no = a.Button_No : del = a.Button_Del : abr = a.Button_Abort : ret = a.Button_Retry : ign = a.Button_Ignore
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            ' Flags are tested in a fixed order, so if several are set, the first wins. The values
            ' equal the MsgBoxResult codes except for OK: Cancel 2, Yes 2 Or 4 = 6, No 2 Or 1 Or 4
            ' = 7, Del 8, Retry 4, Abort 3, Ignore 5, while OK gives 0, the same as no button at
            ' all.
            If ok Then Return MsgBoxStyle.OkOnly
            If cn Then Return MsgBoxStyle.AbortRetryIgnore
            If yes Then Return MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.YesNo
            If no Then Return MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo
            If del Then Return 8
            If ret Then Return MsgBoxStyle.YesNo
            If abr Then Return MsgBoxStyle.YesNoCancel
            If ign Then Return MsgBoxStyle.RetryCancel
            Return MsgBoxStyle.OkOnly
        End Function

        ''' <summary>
        ''' Funktion dem Aussehen von der normalen Message-Box nachempfunden
        ''' <remarks>springt in den GaltaLio-'heiligen'-Code sofort zurück, d.h. GaltaLio
        ''' haengt.  Frontend für LongMessageBox
        ''' </remarks>
        ''' </summary>
        ''' <param name="inputstr">center-Text</param>
        ''' <param name="buttons">Button-Set</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Inputtext(ByVal inputstr As String, Optional ByRef buttons As Object = Nothing) As MsgBoxStyle
            ' Same waiting scheme as Longmessage, with an Inputtext form. Only the form's Running
            ' flag ends the loop, and the result is read from the form's flags directly after the
            ' wait, so Retry and Ignore count even though the loop does not copy them.
            Dim a As New Inputtext(inputstr, buttons)
            Dim ok As Boolean = a.Button_OK : Dim cn As Boolean = a.Button_Cancel : Dim yes As Boolean = a.Button_Yes : Dim no As Boolean = a.Button_No : Dim del As Boolean = a.Button_Del : Dim ret As Boolean = a.Button_Retry : Dim abr As Boolean = a.Button_Abort : Dim ign As Boolean = a.Button_Ignore
            While ok = False Or cn = False Or yes = False Or no = False Or del = False Or abr = False
                ok = a.Button_OK : cn = a.Button_Cancel : yes = a.Button_Yes : no = a.Button_No : del = a.Button_Del : abr = a.Button_Abort
                Application.DoEvents()
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            ' Result codes and their order match Longmessage, with OK and no button both giving 0.
            If a.Button_OK Then Return MsgBoxStyle.OkOnly
            If a.Button_Cancel Then Return MsgBoxStyle.AbortRetryIgnore
            If a.Button_Yes Then Return MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.YesNo
            If a.Button_No Then Return MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo
            If a.Button_Del Then Return 8
            If a.Button_Retry Then Return MsgBoxStyle.YesNo
            If a.Button_Abort Then Return MsgBoxStyle.YesNoCancel
            If a.Button_Ignore Then Return MsgBoxStyle.RetryCancel
            Return MsgBoxStyle.OkOnly
        End Function


        ''' <summary>
        ''' Updateprüfung und -durchführung
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub FirmwareUpdater()
            ' Loads a firmware (.alf) or UBEA (.alu) image chosen by the user, sends it to the
            ' selected device through Mainform.SendArtFWMaster and reports the returned code.
            ' Nothing happens while Mainform.messagelock is above zero. With Mainform.dont_ask
            ' False the user confirms twice; with it True the transfer starts at once, and the
            ' device node is removed from the tree afterwards.
            If Mainform.messagelock > 0 Then Return
            Dim aktcnt As Int16
            Dim Dateipfad As String
            ' The whole file is read into this fixed buffer. Wert ends as the number of bytes
            ' read, and the header fields are taken from fixed offsets in the buffer.
            Dim FWImage(33554432 - 1) As Byte
            Dim Filelen As Integer
            Dim Wert As Int64
            Dim _newFirmware As String
            Dim Filelen_out As String
            Dim Old_FW_Rev As String = Nothing
            Dim Val_string As String = String.Empty
            Dim arti_rev As String = Nothing
            Dim Daten_type As Int16 = 0
            ' 238 is the start value. It stays when no adapter matched the device, which leads to
            ' the could-not-verify message at the end.
            Dim still_running As Int16 = 238
            Dim updatecnt As Int16
            Mainform.StrNode_IP = Nothing
            Dim akt_node_IP As IPAddress = Nothing
            Dim akt_node_str As String = String.Empty
            Dim akt_node_rev_old As Integer = Nothing
            Dim akt_node_art_rev As String = String.Empty
            Dim akt_node_revision As String = String.Empty
            Dim akt_node_Build As String = String.Empty

            Try
                ' A child node selected in the tree is replaced by its parent, so the update
                ' always targets the device's top-level node.
                If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
                    Mainform.TreeView1.SelectedNode = Mainform.TreeView1.SelectedNode.Parent
                End If
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x8019A: " & ex.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x8019B: " & ex.ToString)
            End Try

            Dim akt_node As TreeNode = Mainform.TreeView1.SelectedNode
            Try
                ' Device data comes from the top-level ArtReply tag and the first child's
                ' DALDARELReply tag. A failure part-way leaves the remaining values at their start
                ' values, for example akt_node_art_rev empty, and is only logged; the update
                ' continues.
                akt_node_str = (CType(akt_node.Tag, GaltaLio.Protocol.ArtReply)).BoxAddr.ToString
                akt_node_IP = CType(akt_node.Tag, GaltaLio.Protocol.ArtReply).LocalIP
                Mainform.StrNode_IP = akt_node_str
                Val_string = CType(akt_node.Tag, GaltaLio.Protocol.ArtReply).MAC
                Old_FW_Rev = CType(akt_node.Tag, GaltaLio.Protocol.ArtReply).FirmwareVersion
                akt_node_rev_old = CType(akt_node.Nodes(0).Tag, GaltaLio.Protocol.DALDARELReply).CMOS_RAM
                akt_node_art_rev = CType(akt_node.Nodes(0).Tag, GaltaLio.Protocol.DALDARELReply).Board_Revision.ToString
                akt_node_Build = CType(akt_node.Nodes(0).Tag, GaltaLio.Protocol.DALDARELReply).Software.Build
                akt_node_revision = akt_node_art_rev
            Catch ex As NullReferenceException
                DebugPrint("NullReferenceException 0x8019C: " & ex.ToString)
            Catch ex As Exception
                DebugPrint("Exception 0x8019D: " & ex.ToString)
            End Try
            ' Disables the window so no other command runs during the file choice and the
            ' transfer.
            enable_controls(False) 'Nicht trotzdem klicken!
            Mainform.ofd_centering.Interval = 100 : Mainform.ofd_centering.Enabled = True
            Mainform.OpenFileDialog1.Reset() : Mainform.OpenFileDialog1.InitialDirectory = Mainform.akt_ofd_pfad
            Mainform.OpenFileDialog1.Filter = "Firmware Files (*.alf,*.alu)|*.alf;*.alu|All Files (*.*)|*.*" : Mainform.OpenFileDialog1.FilterIndex = 1
            ' The folder from the previous selection is saved to the registry before the dialog
            ' opens, so the folder picked now is stored only on the next run.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "AktOFDPath", Mainform.akt_ofd_pfad)

            If Mainform.OpenFileDialog1.ShowDialog = DialogResult.OK Then
                Dateipfad = Mainform.OpenFileDialog1.FileName

                Using myStream As Stream = Mainform.OpenFileDialog1.OpenFile()
                    Mainform.akt_ofd_pfad = Mainform.OpenFileDialog1.FileName
                    While True
                        ' Characters are cut from the end until the path ends with the directory
                        ' separator: "C:\fw\a.alf" becomes "C:\fw\", the InitialDirectory for the
                        ' next dialog.
                        Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove(Mainform.akt_ofd_pfad.Length - 1, 1)
                        If Mainform.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar) Then Exit While                       'endet mit Backslash index-leng-1 entfernen
                    End While
                    'Daten vom Stream in Array pushen.. auch ALF-Files kennzeichnen
                    If myStream IsNot Nothing Then
                        ' Firmware extensions are compared without regard to case. ".xml" files
                        ' load nothing and leave Wert at 0, so the
                        ' size check rejects them.
                        If Dateipfad.EndsWith(".xml") Or Dateipfad.EndsWith(".XML") Then
                            myStream.Close()
                        ElseIf Dateipfad.EndsWith(".alf", StringComparison.OrdinalIgnoreCase) Then
                            Daten_type = 0
                            ' For leaves Wert one past its limit, so after the loop Wert equals
                            ' the stream length: a 70,000-byte file gives Wert = 70,000.
                            For Wert = 0 To myStream.Length - 1
                                FWImage(Wert) = myStream.ReadByte()
                            Next
                            myStream.Close()

                        ElseIf Dateipfad.EndsWith(".alu", StringComparison.OrdinalIgnoreCase) Then
                            Daten_type = 1
                            For Wert = 0 To myStream.Length - 1
                                FWImage(Wert) = myStream.ReadByte()
                            Next
                            myStream.Close()
                        End If
                    End If
                End Using

            Else
                enable_controls(True) 'Alles Wieder aktiv'nicht trotzdem klicken
                Exit Sub
                'Dann nicht updaten
            End If

            ' Bytes 1020 to 1023 of the image hold Filelen, the length passed on to
            ' SendArtFWMaster, most significant byte first: 00 01 11 70 gives 65,536 + 4,352 + 112
            ' = 70,000.
            Dim Mantel As Int32 = FWImage(1020)
            Mantel *= 16777216 : Filelen = Mantel
            Mantel = FWImage(1021) : Mantel *= 65536 : Filelen += Mantel
            Mantel = FWImage(1022) : Mantel *= 256 : Filelen += Mantel
            Mantel = FWImage(1023) : Filelen += Mantel

            ' Anything under 1024 bytes is refused, which also covers .xml files and other
            ' extensions, where Wert stays 0.
            If Wert < 1024 Then
                Info(My.Resources.Strings.Str_Dateifehler, 1000, Color.LightPink)
                Mainform.TopMost = True
                enable_controls(True) : Mainform.TopMost = False
                Exit Sub
            End If
            ' Str puts a leading space before positive numbers, and Mid keeps seven characters:
            ' 1500 bytes give " 1.4648 Kbyte" and 2,621,440 bytes give " 2.5 Mbyte"; Trim removes
            ' the space when the text is shown.
            If Wert >= 1024 And Wert < 1048576 Then
                Filelen_out = Mid(Str(Wert / 1024), 1, 7) + " Kbyte"
            Else
                Filelen_out = Mid(Str(Wert / 1048576), 1, 7) + " Mbyte"  'Dateilaenge
            End If

            _newFirmware = ""
            ' Bytes 4 to 33 form the header text shown as the new firmware name. A "#" in that
            ' range makes the three following bytes the file's revision, and the last "#" wins: a
            ' header "V1.07 #02" followed by a zero byte gives arti_rev "02" plus that zero byte,
            ' which the Trim(Chr(0)) calls below remove.
            For aktcnt = 4 To 33
                If Chr(FWImage(aktcnt)) = "#" Then arti_rev = Chr(FWImage(aktcnt + 1)) + Chr(FWImage(aktcnt + 2)) + Chr(FWImage(aktcnt + 3))
                _newFirmware = _newFirmware + Chr(FWImage(aktcnt))
                'Revisionsinfo in Datei suchen       
            Next aktcnt
            ' arti_rev = Nothing is also true for an empty text. Without a revision, the update
            ' stops here with a warning and the controls restored.
            If arti_rev = Nothing Then
                Longmessage(My.Resources.Strings.Str_Firmware_Datei_enthaelt_keine_Revisionsinformationen + vbNewLine + My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, "", "Danger.bmp", False, MsgBoxStyle.OkOnly)
                enable_controls(True)
                Exit Sub
            Else
                ' The display name has CR and LF replaced by spaces and is cut at the first zero
                ' byte, so "V1.07 #02" keeps only the text before the padding.
                For aktcnt = 1 To Len(_newFirmware)
                    If Asc(Mid(_newFirmware, aktcnt, 1)) = 13 Or Asc(Mid(_newFirmware, aktcnt, 1)) = 10 Then
                        Mid(_newFirmware, aktcnt, 1) = " "
                    ElseIf Asc(Mid(_newFirmware, aktcnt, 1)) = 0 Then
                        _newFirmware = Left(_newFirmware, aktcnt - 1)
                        Exit For
                    End If
                Next
            End If
            Dim Dateipfad_short As String = Dateipfad
            ' Long paths are shortened to ".." plus their last 38 characters, 40 in all, for the
            ' confirmation text.
            If Len(Dateipfad_short) > 40 Then Dateipfad_short = ".." + Microsoft.VisualBasic.Right(Dateipfad_short, 38)
            Dim Longmessagestring As String = Nothing
            If Daten_type = 0 Then
                Longmessagestring = My.Resources.Strings.Str_Firmware_fuer_die_ausgewaehlten_Geraete_aendern
            Else
                Longmessagestring = My.Resources.Strings.Str_UBEA_fuer_die_ausgewaehlten_Geraete_aendern
            End If

            If Not Mainform.dont_ask Then 'suppress dialog 
                ' Ackn returns Ok only when the form's OK flag is set; any other button leads to
                ' the cancelled banner.
                If Ackn(Longmessagestring, akt_node_str, True, MsgBoxStyle.OkCancel) = vbOK Then
                    Dim answer As String
                    answer = My.Resources.Strings.Str_Bitte_ueberpruefen_Sie_die_folgenden_Parameter & vbCrLf
                    answer = answer & vbCrLf
                    answer = answer & My.Resources.Strings.Str_Datei & Dateipfad_short & vbCrLf
                    answer = answer & My.Resources.Strings.Str_Laenge & Trim(Filelen_out) & vbCrLf 'Trim funktioniert ganz gut
                    answer = answer & My.Resources.Strings.Str_Neue_Firmwarerevision & _newFirmware & vbCrLf
                    answer = answer & My.Resources.Strings.Str_aktuelle_Geraeterevision & Old_FW_Rev & " / #" & CType(akt_node_revision, String) & vbCrLf 'liest jetzt die Ziel-Revieson correct aus
                    answer = answer & "aktuelle " & My.Resources.Strings.Str_Build & "                : " & akt_node_Build & vbCrLf
                    answer = answer & vbCrLf
                    If Daten_type = 0 Then
                        answer = answer & My.Resources.Strings.Str_Nun_wird_die_Firmwaredatei_zum_ausgewaehlten_Geraet_uebertragen_Alle_Einstellungen
                    Else
                        answer = answer & My.Resources.Strings.Str_Nun_wird_die_UBEA_Datei_zum_ausgewaehlten
                    End If

                    ' The answer is read from Mainform.longmessageresult, not from Longmessage's
                    ' return value; 6 is the MsgBoxResult value for Yes.
                    If Not Mainform.dont_ask Then Longmessage(answer, "", "Quest.bmp", True, MsgBoxStyle.YesNo)
                    If Mainform.longmessageresult = 6 Or Mainform.dont_ask Then
                        'Nun Updaten, da wir uns sicher sind..
                        Mainform.TreeView1.Enabled = False
                        Try
                            ' The loop finds the local adapter to send through. An entry in
                            ' Mainform.alleaddr qualifies when the device address lies in its
                            ' subnet and the device's LocalIP equals the adapter address, and its
                            ' index goes to SendArtFWMaster as akt_byte. When none qualifies,
                            ' nothing is sent and still_running keeps 238.
                            For updatecnt = 0 To Mainform.alleaddr.Length - 1
                                Dim parip1 As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(updatecnt).ipaddr))
                                Dim parnm1 As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(updatecnt).subnetaddr))
                                Dim parip2 As IPAddress = IPAddress.Parse(prepare_to_parse(akt_node_str))
                                Dim par_lip2 As IPAddress = akt_node_IP
                                If Mainform.SameSubnet(parip1, parnm1, parip2) And par_lip2.Equals(parip1) Then
                                    Dim akt_byte As Int16 = updatecnt
                                    If akt_node_str <> Nothing Then
                                        ' Revision rules are tried in order, and the first match
                                        ' sends. A device revision whose number by Val is 90 or
                                        ' more always receives the image as type 0.
                                        If Val(akt_node_art_rev.Trim(Chr(0))) >= 90 Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        End If
                                        ' Both revisions are compared with zero bytes trimmed, so
                                        ' a file revision "02" matches a device revision "02"
                                        ' whatever padding follows. An exact match sends with the
                                        ' file's own type. The pairs after it accept specific
                                        ' device and file revisions that differ, some also
                                        ' requiring CMOS_RAM (akt_node_rev_old) to be 0, 128 or
                                        ' 512 and, in one case, firmware version "1.05"; they
                                        ' always send as type 0.
                                        If akt_node_art_rev.Trim(Chr(0)).Equals(arti_rev.Trim(Chr(0))) Then
                                            still_running = Mainform.SendArtFWMaster(Daten_type, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("3")) And (arti_rev.Trim(Chr(0)).Equals("01"))) Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("3")) And (arti_rev.Trim(Chr(0)).Equals("02"))) And (akt_node_rev_old = 0) And (Old_FW_Rev.Equals("1.05")) Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("4")) And (arti_rev.Trim(Chr(0)).Equals("02"))) And (akt_node_rev_old = 128) Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte) 'PatchMG RevisionC gegen RevisonB tauschen
                                            Exit For
                                        ElseIf (akt_node_art_rev.Trim(Chr(0)).Equals("4") And (arti_rev.Trim(Chr(0)).Equals("03"))) And (akt_node_rev_old = 512) Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte) 'PatchMG RevisionC gegen RevisonB tauschen
                                            Exit For
                                        ElseIf ((Int32.TryParse(akt_node_art_rev, 0)) = False) And (arti_rev.Trim(Chr(0)).Equals("B2")) Then
                                            ' Int32.TryParse fails for device revision texts that
                                            ' are not plain integers, such as "14A"; with such a
                                            ' device, a file revision "B2" or "C0" is accepted.
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf ((Int32.TryParse(akt_node_art_rev, 0)) = False) And (arti_rev.Trim(Chr(0)).Equals("C0")) Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf akt_node_art_rev.Trim(Chr(0)).Equals("14A") And arti_rev.Trim(Chr(0)).Equals("14") Then
                                            ' 14 and 14A are accepted in both directions.
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf akt_node_art_rev.Trim(Chr(0)).Equals("14") And arti_rev.Trim(Chr(0)).Equals("14A") Then
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf akt_node_art_rev.Trim(Chr(0)).Trim("T"c).StartsWith("5") And arti_rev.Trim(Chr(0)).StartsWith("5") Then
                                            ' For the 5 series, zero bytes and a trailing T are
                                            ' trimmed from the device revision, so "5T" and "5"
                                            ' both match a file revision starting with "5".
                                            still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                            Exit For
                                        ElseIf Mainform.Programmeinstellungen.RevCheck And Daten_type = 0 Then
                                            ' With the revision check setting on, a firmware file
                                            ' that matched no rule is refused with a two-second
                                            ' banner, and the sub ends with the controls restored;
                                            ' UBEA files are never refused here.
                                            Info(My.Resources.Strings.Str_Revisionsfehler_fuer & akt_node_str.ToString, 2000, Color.LightPink)
                                            akt_node = Nothing
                                            Mainform.TreeView1.Enabled = True
                                            enable_controls(True)
                                            Exit Sub
                                        Else
                                            ' Only this fallback and the exact match pass 1 for
                                            ' .alu files. The other matching cases above always
                                            ' pass 0, whatever the file type.
                                            If Daten_type = 0 Then
                                                still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                                Exit For
                                            Else
                                                still_running = Mainform.SendArtFWMaster(1, akt_node_str, FWImage, Filelen, akt_byte)
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                            Next updatecnt
                        Catch ex As ObjectDisposedException
                            DebugPrint("ObjectDisposedException #1622038263: " & ex.ToString)
                        Catch ex As NullReferenceException
                            DebugPrint("NullReferenceExceptio #1622038436: " & ex.ToString)
                        Catch ex As Exception
                            DebugPrint("Exception #1622038457: " & ex.ToString)
                        End Try
                        ' Result codes from SendArtFWMaster: 1 shows the success banner for the
                        ' file type, and 255 and 17 show the text left in Mainform.fwresult when
                        ' there is one. Every other value, including the start value 238, shows
                        ' the message that success could not be checked and asks the user to
                        ' reduce network load.
                        If still_running = 1 Then
                            If Daten_type = 0 Then
                                Info(My.Resources.Strings.Str_Firmware_Updates_fertig, 2000, Color.LightGreen) 'Anzeige nicht sehr sichtbar...
                            Else
                                Info(My.Resources.Strings.Str_UBEA_Updates_fertig, 2000, Color.LightGreen) 'Anzeige nicht sehr sichtbar...
                            End If
                        ElseIf still_running = 255 Then
                            If Mainform.fwresult IsNot Nothing Then
                                If Mainform.fwresult.Length > 0 Then Ackn(Mainform.fwresult, "", False, MsgBoxStyle.OkOnly)
                            End If
                        ElseIf still_running = 17 Then
                            If Mainform.fwresult IsNot Nothing Then
                                If Mainform.fwresult.Length > 0 Then Ackn(Mainform.fwresult, "", False, MsgBoxStyle.OkOnly)
                            End If
                        Else
                            Ackn(My.Resources.Strings.Str_Update_Erfolg_konnte_nicht_geprueft_werden_Bitte_reduzieren_Sie_die_Netzwerklast, "", False, MsgBoxStyle.OkOnly)
                        End If
                        Dim n As Integer = 0
                        Try : n = akt_node.Index : Catch ex As Exception : End Try
                        Dim tdel As TreeNode = akt_node
                        If n > 0 Then tdel = Mainform.TreeView1.Nodes(n - 1)
                        Try
                            ' The updated device is marked dark red in the tree rather than
                            ' removed.
                            akt_node.ForeColor = Color.DarkRed
                            Mainform.TreeView1.Enabled = True
                        Catch ex As ObjectDisposedException
                        Catch ex As NullReferenceException
                        Catch ex As Exception
                        End Try
                    Else
                        Info(My.Resources.Strings.Str_Transfer_abgebrochen, 2000, Color.LightPink)
                    End If
                Else
                    'ack abgebrochen
                    Info(My.Resources.Strings.Str_Transfer_abgebrochen, 2000, Color.LightPink)
                    ' On shutdown, the sub returns without restoring the controls.
                    If Mainform.going_down Then Exit Sub
                End If
                enable_controls(True)
            Else

                ' Without confirmation, the same adapter search and revision rules run, except
                ' that the 5-series rule is not in this list. Afterwards only 1 and 255 are told
                ' apart, and 17 falls into the could-not-verify message.
                Mainform.TreeView1.Enabled = False
                Try
                    For updatecnt = 0 To Mainform.alleaddr.Length - 1
                        Dim parip1 As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(updatecnt).ipaddr))
                        Dim parnm1 As IPAddress = IPAddress.Parse(prepare_to_parse(Mainform.alleaddr(updatecnt).subnetaddr))
                        Dim parip2 As IPAddress = IPAddress.Parse(prepare_to_parse(akt_node_str))
                        Dim par_lip2 As IPAddress = akt_node_IP
                        If Mainform.SameSubnet(parip1, parnm1, parip2) And par_lip2.Equals(parip1) Then
                            Dim akt_byte As Int16 = updatecnt
                            If akt_node_str <> Nothing Then
                                If Val(akt_node_art_rev.Trim(Chr(0))) >= 90 Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                End If
                                If akt_node_art_rev.Trim(Chr(0)).Equals(arti_rev.Trim(Chr(0))) Then
                                    still_running = Mainform.SendArtFWMaster(Daten_type, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("3")) And (arti_rev.Trim(Chr(0)).Equals("01"))) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("3")) And (arti_rev.Trim(Chr(0)).Equals("02"))) And (akt_node_rev_old = 0) And (Old_FW_Rev.Equals("1.05")) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf ((akt_node_art_rev.Trim(Chr(0)).Equals("4")) And (arti_rev.Trim(Chr(0)).Equals("02"))) And (akt_node_rev_old = 128) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte) 'PatchMG RevisionC gegen RevisonB tauschen  
                                    Exit For
                                ElseIf (akt_node_art_rev.Trim(Chr(0)).Equals("4") And (arti_rev.Trim(Chr(0)).Equals("03"))) And (akt_node_rev_old = 512) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte) 'PatchMG RevisionC gegen RevisonB tauschen  
                                    Exit For
                                ElseIf ((Int32.TryParse(akt_node_art_rev, 0)) = False) And (arti_rev.Trim(Chr(0)).Equals("B2")) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf ((Int32.TryParse(akt_node_art_rev, 0)) = False) And (arti_rev.Trim(Chr(0)).Equals("C0")) Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf akt_node_art_rev.Trim(Chr(0)).Equals("14A") And arti_rev.Trim(Chr(0)).Equals("14") Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf akt_node_art_rev.Trim(Chr(0)).Equals("14") And arti_rev.Trim(Chr(0)).Equals("14A") Then
                                    still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                    Exit For
                                ElseIf Mainform.Programmeinstellungen.RevCheck And Daten_type = 0 Then
                                    Info(My.Resources.Strings.Str_Revisionsfehler_fuer & akt_node_str.ToString, 2000, Color.LightPink)
                                    akt_node = Nothing : Mainform.TreeView1.Enabled = True : enable_controls(True)
                                    Exit Sub
                                Else
                                    If Daten_type = 0 Then
                                        still_running = Mainform.SendArtFWMaster(0, akt_node_str, FWImage, Filelen, akt_byte)
                                        Exit For
                                    Else
                                        still_running = Mainform.SendArtFWMaster(1, akt_node_str, FWImage, Filelen, akt_byte)
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next updatecnt
                Catch ex As ObjectDisposedException
                    DebugPrint("ObjectDisposedException 0x8019E: " & ex.ToString)
                Catch ex As NullReferenceException
                    DebugPrint("NullReferenceExceptio 0x8019F: " & ex.ToString)
                Catch ex As Exception
                    DebugPrint("Exception 0x801A0: " & ex.ToString)
                End Try
                If still_running = 1 Then
                    If Daten_type = 0 Then
                        Info(My.Resources.Strings.Str_Firmware_Updates_fertig, 2000, Color.LightGreen) 'Anzeige nicht sehr sichtbar...
                    Else
                        Info(My.Resources.Strings.Str_UBEA_Updates_fertig, 2000, Color.LightGreen) 'Anzeige nicht sehr sichtbar...
                    End If
                ElseIf still_running = 255 Then
                    If Mainform.fwresult IsNot Nothing Then
                        If Mainform.fwresult.Length > 0 Then Ackn(Mainform.fwresult, "", False, MsgBoxStyle.OkOnly)
                    End If
                Else
                    Ackn(My.Resources.Strings.Str_Update_Erfolg_konnte_nicht_geprueft_werden_Bitte_reduzieren_Sie_die_Netzwerklast, "", False, MsgBoxStyle.OkOnly)
                End If
                ' The updated device node is removed from the tree, and the node before it is
                ' selected.
                Dim n As Integer = akt_node.Index
                Dim tdel As TreeNode = akt_node : If n > 0 Then tdel = Mainform.TreeView1.Nodes(n - 1)
                Try
                    akt_node.Remove() : Mainform.TreeView1.SelectedNode = tdel : Mainform.TreeView1.Enabled = True
                Catch ex As ObjectDisposedException
                Catch ex As NullReferenceException
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Nachfrage-Box
        ''' <remarks>In GaltaLio-'heiligen'-Code wird bei Aufruf erst zurückgesprungen.</remarks>
        ''' </summary>
        ''' <param name="prompt">Elephantentitel</param>
        ''' <param name="prompt_title">Center-Text</param>
        ''' <param name="dontaskflag"></param>
        ''' <param name="buttons"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Ackn(ByVal prompt As String, ByVal prompt_title As String, ByVal dontaskflag As Boolean, Optional ByRef buttons As Object = Nothing) As MsgBoxResult
            ' Shows an Ackn_class form and waits until its Cancel flag is set or it stops running;
            ' going_down sets Cancel, which ends the wait on the next pass.
            Dim a As New Ackn_class(prompt, prompt_title, dontaskflag, buttons)
            Dim ok As Boolean = a.Button_OK : Dim cn As Boolean = a.Button_Cancel : Dim yes As Boolean = a.Button_Yes : Dim no As Boolean = a.Button_No : Dim del As Boolean = a.Button_Del : Dim ret As Boolean = a.Button_Retry : Dim abr As Boolean = a.Button_Abort : Dim ign As Boolean = a.Button_Ignore
            While cn = False
                cn = a.Button_Cancel
                Application.DoEvents()
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            ' Buttons are tested in the order OK, Cancel, Yes, No, Del, Retry, Abort, Ignore. Del
            ' returns 8, a value with no MsgBoxResult name, and no flag at all returns Nothing,
            ' which is 0 for the enum.
            If a.Button_OK Then Return MsgBoxResult.Ok
            If a.Button_Cancel Then Return MsgBoxResult.Cancel
            If a.Button_Yes Then Return MsgBoxResult.Yes
            If a.Button_No Then Return MsgBoxResult.No
            If a.Button_Del Then Return 8
            If a.Button_Retry Then Return MsgBoxResult.Retry
            If a.Button_Abort Then Return MsgBoxResult.Abort
            If a.Button_Ignore Then Return MsgBoxResult.Ignore
            Return Nothing
        End Function

        ''' <summary>
        ''' Aufruf der Nachrichtenbox von verschiedenen Module aus ohne
        ''' </summary>
        ''' <param name="prompt">Elephantentitel</param>
        ''' <param name="buttons"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Ackn_news(ByVal prompt As String, Optional ByRef buttons As Object = Nothing) As MsgBoxResult
            ' While Mainform.messagelock is above zero, no message is shown and Nothing (0) is
            ' returned at once.
            If Mainform.messagelock > 0 Then Return Nothing
            Dim a As New Ackn_class(prompt, "Message", False, buttons)
            Dim ok As Boolean = a.Button_OK : Dim cn As Boolean = a.Button_Cancel : Dim yes As Boolean = a.Button_Yes : Dim no As Boolean = a.Button_No : Dim del As Boolean = a.Button_Del : Dim ret As Boolean = a.Button_Retry : Dim abr As Boolean = a.Button_Abort : Dim ign As Boolean = a.Button_Ignore
            ' Unlike Ackn, this loop watches only the form's Running flag. A set Cancel flag,
            ' including the one going_down sets, does not end the wait until the form stops.
            While True
                Application.DoEvents()
                If Mainform.going_down Then a.Button_Cancel = True
                If a.Running = False Then Exit While
            End While
            If a.Button_OK Then Return MsgBoxResult.Ok
            If a.Button_Cancel Then Return MsgBoxResult.Cancel
            If a.Button_Yes Then Return MsgBoxResult.Yes
            If a.Button_No Then Return MsgBoxResult.No
            If a.Button_Del Then Return 8
            If a.Button_Retry Then Return MsgBoxResult.Retry
            If a.Button_Abort Then Return MsgBoxResult.Abort
            If a.Button_Ignore Then Return MsgBoxResult.Ignore
            Return Nothing
        End Function

        Public Shared Function Checkbit(ByVal bt As Byte, ByVal pos As Byte) As Boolean
            ' True only when every bit of pos is set in bt: bt &H35 gives True with pos &H10,
            ' False with pos &H0A, and True with pos &H14 since both its bits are set. pos 0
            ' always gives True.
            If (bt And pos) = pos Then Return True Else Return False
        End Function

        Public Shared Function Startpic(ByVal ipHinweis As Boolean, ByVal _wine As Boolean) As PrepareNetwork.Adapterstate
            ' Shows the Startbild2 window modally and returns its Adapterstate only on OK; any
            ' other result reaches the end of the function, which returns the type's default
            ' value.
            Dim x As New Startbild2(ipHinweis, _wine)
            If x.ShowDialog = DialogResult.OK Then
                Return x.Adapterstate
            End If
        End Function

        ''' <summary>
        ''' Anzeige Waitbar
        ''' </summary>
        ''' <param name="waittime"></param>
        ''' <remarks></remarks>
        Public Shared Sub waitbar(ByVal waittime As Integer)
            ' Shows a five-step progress bar near the middle of Mainform and sleeps on the calling
            ' thread for waittime split into five equal parts, so 1000 gives five 200 ms sleeps.
            ' No DoEvents runs between the steps, so other window events wait until the bar is
            ' removed.
            Dim prgb As New System.Windows.Forms.ProgressBar
            prgb.Width = 200 : prgb.Height = 20 : prgb.Top = Mainform.Height / 2 : prgb.Left = Mainform.Width / 2 - 100
            prgb.Maximum = 5
            Mainform.Controls.Add(prgb)
            Mainform.Cursor = Cursors.WaitCursor
            prgb.Visible = True
            prgb.BringToFront()
            For i As Int16 = 0 To 4
                prgb.Value = 1 + i
                Thread.Sleep(waittime / 5)
            Next i
            prgb.Visible = False : Mainform.Controls.Remove(prgb) : prgb.Dispose() : prgb = Nothing
            Mainform.Cursor = Cursors.Default
        End Sub

        Public Shared Function TypString(ByVal _oem As Protocol.OEM) As String
            ' Maps a device OEM code to its display name; OemUnknownOrNotRegistred and every value
            ' not listed give "Unknown device".
            Select Case _oem
                Case Protocol.OEM.OemDaldarelMasterGate : Return "MasterGate"
                Case Protocol.OEM.OemDALDARELPowerDim : Return "PowerDim"
                Case Protocol.OEM.OemDaldarelRailController : Return "RailController"
                Case Protocol.OEM.OemDaldarelTool : Return "GaltaLio"
                Case Protocol.OEM.OemMasterDmxV : Return "DMXView"
                Case Protocol.OEM.OemMasterPort : Return "MasterPort"
                Case Protocol.OEM.OemMasterPortPs : Return "MasterPort PSU"
                Case Protocol.OEM.OemMasterPortRM : Return "MasterPort RM"
                Case Protocol.OEM.OemMasterSwitch : Return "MasterSwitch"
            End Select
            Return "Unknown device"
        End Function


        Public Shared Function Beautify(ByVal doc As XmlDocument) As String
            ' Serialises the document into a string without indentation; NewLineHandling.Replace
            ' makes the writer normalise line breaks in text content to its NewLineChars.
            Dim sb As New StringBuilder()
            Dim settings As New XmlWriterSettings()
            settings.Indent = False
            settings.NewLineHandling = NewLineHandling.Replace
            Using writer As XmlWriter = XmlWriter.Create(sb, settings)
                doc.Save(writer)
            End Using
            Return sb.ToString()
        End Function

        Public Shared Sub SaveFormattedXml(ByVal doc As XmlDocument, ByVal outputPath As String)
            ' Indentation follows the XMLIndentModus setting. The document is written as UTF-8
            ' into a memory buffer first, and the buffer is copied to the file only after the
            ' whole save succeeded.
            Dim settings As New XmlWriterSettings()
            settings.Indent = Mainform.Programmeinstellungen.XMLIndentModus
            Using ms As New MemoryStream()
                Using sw As New StreamWriter(ms, System.Text.Encoding.UTF8)
                    Using writer As XmlWriter = XmlWriter.Create(sw, settings)
                        ' FileMode.Create empties an existing file as soon as it opens, before the
                        ' save. If the save throws, the file stays empty, which Beautify(String)
                        ' checks through its length.
                        Using fs As New FileStream(outputPath, FileMode.Create)
                            ' A processing instruction at the top is removed from doc itself, so
                            ' the caller's document loses it too.
                            If doc.ChildNodes.Count > 0 Then
                                If TypeOf doc.ChildNodes(0) Is XmlProcessingInstruction Then
                                    doc.RemoveChild(doc.ChildNodes(0))
                                End If
                            End If

                            Try
                                doc.Save(writer)
                                ' Flush pushes the XmlWriter and StreamWriter output into ms.
                                ' GetBuffer can be larger than the data, so ms.Length bounds the
                                ' write.
                                writer.Flush()
                                fs.Write(ms.GetBuffer(), 0, ms.Length)
                            Catch ex As NullReferenceException
                                DebugPrint("XML-Datei konnte wegen Zeichenfehlers nicht erstellt werden, Abbruch")
                                DebugPrint("NullReferenceException 0x101DD: " & ex.ToString)
                            Catch ex As ArgumentException
                                DebugPrint("ArgumentException 0x101DE: " & ex.ToString)
                                ' An invalid character reported as ArgumentException also shows a
                                ' two-second banner; the other failures are only logged.
                                Info(My.Resources.Strings.Str_Ungueltiges_Zeichen_im_XML_Stream_Abbruch, 2000, Color.LightPink)
                            Catch ex As Exception
                                DebugPrint("Exception 0x101DF: " & ex.ToString)
                            End Try
                        End Using

                    End Using
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Beautify(Von einem aktiven liegenden Configfile)
        ''' </summary>
        ''' <param name="SWParam"></param>
        ''' <remarks></remarks>
        Public Shared Sub Beautify(ByVal SWParam As String)
            ' Rebuilds the file under a fresh GaltaLio root carrying Version = BUILD. Only the
            ' first child node of the loaded root is carried over, and everything after it is
            ' dropped.
            Dim work_file As XmlDocument = New XmlDocument
            Dim targetfilestub As New XmlDocument()
            work_file.Load(SWParam)

            ' The new file is first built at the same path with "_" added, for example
            ' "devices.xml_", beside the original.
            Dim aktcfgpath As String = SWParam & "_"
            Dim tempdatei As New StreamWriter(aktcfgpath)
            Using writer As New Xml.XmlTextWriter(tempdatei)
                writer.WriteStartDocument()
                writer.WriteStartElement("GaltaLio")
                writer.WriteAttributeString("Version", Mainform.BUILD)
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Close()
            End Using
            tempdatei.Dispose() : tempdatei = Nothing

            ' The stub written above holds only the GaltaLio root with its Version attribute;
            ' loading it back gives the document that the copied node is imported into.
            targetfilestub.Load(aktcfgpath)

            Dim zielnode As System.Xml.XmlNode

            ' ImportNode with deep = True copies the first child of the loaded root with all its
            ' descendants into the stub's document.
            zielnode = targetfilestub.ImportNode(work_file.DocumentElement.FirstChild, True)
            ' The source is deleted only after the new content has been saved to the "_" file. Until
            ' File.Copy finishes, only the "_" file holds the data.
            targetfilestub.DocumentElement.AppendChild(zielnode)
            Try
                SaveFormattedXml(targetfilestub, aktcfgpath)
            Catch ex As Exception
                DebugPrint(ex.ToString)
            End Try
            ' An empty "_" file means SaveFormattedXml failed after truncating it, so the original
            ' is kept and the empty file is deleted.
            If New FileInfo(aktcfgpath).Length = 0 Then File.Delete(aktcfgpath) : Exit Sub
            File.Delete(SWParam)

            File.Copy(aktcfgpath, SWParam)
            File.Delete(aktcfgpath)
        End Sub

        Public Shared Function paramAssign(ByVal errStr As String, ByVal src As String, ByRef param As Object, _
                                           ByVal value As String) As String
            ' Stores value in param, converted to the type param holds now: strings as they are,
            ' Short, Integer and Long as numbers, and each listed enum type as either Integer or
            ' Byte. The result is errStr extended by one line per failure, so callers can collect
            ' errors over many assignments.
            Try
                ' Select Case True runs the first Case whose test is True. A param with no value,
                ' or of a type not listed, reaches Case Else, which clears param and throws
                ' InvalidCastException.
                Select Case True

                    Case TypeOf param Is String             ' Str
                        param = value
                    Case TypeOf param Is Short              ' Integerzahl, 16 Bit
                        param = CType(value, Short)
                    Case TypeOf param Is Integer             ' Integerzahl, 32 Bit
                        param = CType(value, Integer)

                    Case TypeOf param Is autoneg
                        ' The new value is boxed as a plain Integer, not as the enum type; the
                        ' same holds for the Byte cases below.
                        param = CType(value, Integer)
                    Case TypeOf param Is autoneg_en
                        param = CType(value, Integer)
                    Case TypeOf param Is LED_Mute
                        param = CType(value, Integer)
                    Case TypeOf param Is fulldup                       'on =1/off=0
                        param = CType(value, Integer)
                    Case TypeOf param Is curve
                        param = CType(value, Integer)
                    Case TypeOf param Is curve_en
                        param = CType(value, Integer)
                    Case TypeOf param Is netspeed
                        param = CType(value, Integer)

                    Case TypeOf param Is Long               ' Integerzahl, 64 Bit

                        param = CType(value, Long)
                    Case TypeOf param Is Byte               ' einzelnes Byte
                        param = CType(value, Byte)
                    Case TypeOf param Is onoff
                        param = CType(value, Byte)
                    Case TypeOf param Is anaus
                        param = CType(value, Byte)
                    Case TypeOf param Is DefScreen
                        param = CType(value, Byte)
                    Case TypeOf param Is FanControl
                        param = CType(value, Byte)
                    Case TypeOf param Is Filter_config
                        param = CType(value, Byte)
                    Case TypeOf param Is Filter_config_en
                        param = CType(value, Byte)
                    Case TypeOf param Is FilterEna_MG2
                        param = CType(value, Byte)
                    Case TypeOf param Is NwprotGMA_Send
                        param = CType(value, Byte)
                    Case TypeOf param Is Nwprot_Send
                        param = CType(value, Byte)
                    Case TypeOf param Is NwprotGMA
                        param = CType(value, Byte)
                    Case TypeOf param Is Nwprot
                        param = CType(value, Byte)

                    Case TypeOf param Is merge_Mode
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_MP
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_MS
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_DMXView
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_PDim_In1
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_PDim_In2
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_PDim_In3
                        param = CType(value, Integer)
                    Case TypeOf param Is merge_Mode_PDim_In4
                        param = CType(value, Integer)

                    Case TypeOf param Is PSU_MaxStrom
                        param = CType(value, Integer)

                    Case TypeOf param Is PSU_MaxStrom_10A
                        param = CType(value, Integer)


                    Case TypeOf param Is Controlmode_PSU             ' Integerzahl, 8 Bit
                        param = CType(value, Byte)

                    Case TypeOf param Is Off_Time
                        param = CType(value, Byte)

                    Case Else
                        param = Nothing : Throw New InvalidCastException()
                End Select
                Return errStr
            Catch ex As InvalidCastException
                ' Names ending in "Pin" take 0 on a cast failure without logging, and an empty src
                ' suppresses both the log and the message. Example: src "Port" with value "abc"
                ' for a Short gives errStr plus "Port not assigned. Reason: InvalidCastException"
                ' and CR LF.
                If src.EndsWith("Pin") Then param = 0 : Return errStr
                If src.Equals(String.Empty) Then Return errStr
                DebugPrint(src & " not assigned. Reason: InvalidCastException")
                Return errStr & src & " not assigned. Reason: InvalidCastException" & vbCrLf

            Catch ex As NullReferenceException
                If src.Equals(String.Empty) Then Return errStr
                DebugPrint(src & " not assigned. Reason: NullReferenceException")
                Return errStr & src & " not assigned. Reason: NullReferenceException" & vbCrLf

            Catch ex As IndexOutOfRangeException
                If src.Equals(String.Empty) Then Return errStr
                DebugPrint(src & " not assigned. Reason: IndexOutOfRangeException")
                Return errStr & src & " not assigned. Reason: IndexOutOfRangeException" & vbCrLf

            Catch ex As OverflowException
                ' A number too large for the target type ends here, for example "70000" for a
                ' Short or "300" for a Byte.
                If src.Equals(String.Empty) Then Return errStr
                DebugPrint(src & " not assigned. Reason: OverflowException")
                Return errStr & src & " not assigned. Reason: OverflowException" & vbCrLf

            Catch ex As Exception
                If src.Equals(String.Empty) Then Return errStr
                DebugPrint(src & " not assigned. Reason: Exception")
                Return errStr & src & " not assigned. Reason: Exception" & vbCrLf

            End Try
        End Function

        Public Shared Sub tci(ByVal controls As Control.ControlCollection)
            ' Reapplies Mainform's localised resources to every control, recursing into child
            ' collections. Each control is looked up by its Name, and ApplyResources reads the
            ' current UI culture, so the texts follow the culture that Switch_to set. A new
            ' resource manager is made at each level of the recursion.
            Dim ctli As New ComponentModel.ComponentResourceManager(GetType(Mainform))
            For Each ctrl As Control In controls
                ctli.ApplyResources(ctrl, ctrl.Name)
                If ctrl.HasChildren Then tci(ctrl.Controls)
            Next ctrl
        End Sub

        Public Shared Sub Switch_to(ByVal lang As String)
            ' An unknown culture name throws from the CultureInfo constructor. The default is set
            ' too: replies are handed to the window thread by BeginInvoke, which runs them in the
            ' receiving thread's culture, and the filters compare their texts with the lists'.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(lang)
            CultureInfo.DefaultThreadCurrentUICulture = Thread.CurrentThread.CurrentUICulture
            DebugPrint("Ab jetzt " & CultureInfo.CurrentUICulture.ToString)
        End Sub

        Public Shared Sub keys_()
            ' Shortcut letters follow the menu language: the German set when Language is deutsch,
            ' and the second set for any other value.
            If Mainform.Programmeinstellungen.Language = Protocol.Lang_enum.deutsch Then
                Mainform.DateiToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.D
                Mainform.GeraetToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.G
                Mainform.AnsichtToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.N
                Mainform.ExtrasToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.E
                Mainform.Licht2ToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.L
                Mainform.HilfeToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.H
                Mainform.ProgrammeinstellungenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.P
                Mainform.BeendenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.B
                Mainform.IdentifizierenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.I
                Mainform.ResetToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.R
                Mainform.WerkseinstellungenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.W
                Mainform.AktualisierenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.A
                Mainform.FirmwareUpdateToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.F
                Mainform.PollingAusToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.O
                Mainform.UpdateToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.U
            Else
                Mainform.DateiToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.F
                Mainform.GeraetToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.D
                Mainform.AnsichtToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.V
                Mainform.ExtrasToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.A
                Mainform.Licht2ToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.L
                Mainform.HilfeToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.H
                Mainform.ProgrammeinstellungenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.P
                Mainform.BeendenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.E
                Mainform.IdentifizierenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.I
                Mainform.ResetToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.R
                Mainform.WerkseinstellungenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.C
                Mainform.AktualisierenToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.A
                Mainform.FirmwareUpdateToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.W
                Mainform.PollingAusToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.O
                Mainform.UpdateToolStripMenuItem.ShortcutKeys = Keys.Alt Or Keys.U
            End If
        End Sub

        Public Shared Sub Refresh_Strings()

            ' Reapplies every localised text of the main window after a language change: title,
            ' menu items, labels and filter lists, followed by keys_ for the shortcuts. In
            ' tool-window mode, the title text is left empty.
            If Mainform.Programmeinstellungen.Start_as_Toolwindow Then
                Mainform.Text = ""
            Else
                Mainform.Text = My.Resources.Strings.Str_Mainform_Text + " " + Mainform.BUILD
            End If
            Mainform.TreeView1.Enabled = False

            Mainform.DateiToolStripMenuItem.Text = My.Resources.Strings.Str_Datei_Menuitem
            Mainform.GeraetToolStripMenuItem.Text = My.Resources.Strings.Str_Geraet_Menuitem
            Mainform.SendenToolStripMenuItem1.Text = My.Resources.Strings.Str_Senden_Menuitem
            Mainform.EmpfangenToolStripMenuItem1.Text = My.Resources.Strings.Str_Empfangen_Menuitem
            Mainform.Licht2ToolStripMenuItem.Text = My.Resources.Strings.Str_Licht_Menuitem
            Mainform.AnsichtToolStripMenuItem.Text = My.Resources.Strings.Str_Ansicht_Menuitem
            Mainform.ExtrasToolStripMenuItem.Text = My.Resources.Strings.Str_Extras_Menuitem
            Mainform.HilfeToolStripMenuItem.Text = My.Resources.Strings.Str_Hilfe_Menuitem
            Mainform.ProgrammeinstellungenToolStripMenuItem.Text = My.Resources.Strings.Str_Programmeinstellungen_Menuitem
            Mainform.BeendenToolStripMenuItem.Text = My.Resources.Strings.Str_Beenden_Menuitem
            Mainform.IdentifizierenToolStripMenuItem.Text = My.Resources.Strings.Str_Identifizieren_Menuitem
            Mainform.ResetToolStripMenuItem.Text = My.Resources.Strings.Str_Reset_Menuitem
            Mainform.WerkseinstellungenToolStripMenuItem.Text = My.Resources.Strings.Str_Werkseinstellungen_Menuitem
            Mainform.AktualisierenToolStripMenuItem.Text = My.Resources.Strings.Str_Aktualisieren_Menuitem
            Mainform.FirmwareUpdateToolStripMenuItem.Text = My.Resources.Strings.Str_Firmware_Update_Menuitem
            Mainform.PollingAusToolStripMenuItem.Text = My.Resources.Strings.Str_Polling_aus_Menuitem
            Mainform.GerätelisteSpeichernToolStripMenuItem.Text = My.Resources.Strings.Str_Geraeteliste_Speichern_Menuitem
            Mainform.GerätelisteEinlesenToolStripMenuItem.Text = My.Resources.Strings.Str_Geraeteliste_Einlesen_Menuitem
            Mainform.HilfeToolStripMenuItem1.Text = My.Resources.Strings.Str_Hilfe_Menuitem
            Mainform.Label7.Text = My.Resources.Strings.Str_aktiv
            Mainform.Label9.Text = My.Resources.Strings.Str_inaktiv
            keys_()
            ' Both filter lists are rebuilt with their "all" entry first and selected. The device
            ' names are fixed texts, and the location list keeps only that first entry.
            Mainform.Dev_Choice.Items.Clear()
            Mainform.Dev_Choice.Items.Add(My.Resources.Strings.Str_alle_Geraete)
            Mainform.Dev_Choice.Items.Add(" MasterGate")
            Mainform.Dev_Choice.Items.Add(" MasterPort")
            Mainform.Dev_Choice.Items.Add(" MasterSwitch")
            Mainform.Dev_Choice.Items.Add(" DMXAnalyzer")
            Mainform.Dev_Choice.Items.Add(" RailController")
            Mainform.Dev_Choice.Items.Add(" PowerDim")
            Mainform.CB_Dev_Ort.Items.Clear()
            Mainform.CB_Dev_Ort.Items.Add(My.Resources.Strings.Str_alle_Orte)
            Mainform.Dev_Choice.SelectedItem = Mainform.Dev_Choice.Items(0)
            Mainform.CB_Dev_Ort.SelectedItem = Mainform.CB_Dev_Ort.Items(0)
            ' The tree is emptied through a copied list, so no node is skipped while the live
            ' collection shrinks.
            For Each knoten As TreeNode In Mainform.TreeView1.Nodes.Cast(Of TreeNode)().ToList()
                knoten.Remove()
            Next
            Try
                ' The first eight entries of Mainform.alleaddr fill the adapter labels. With fewer
                ' than eight, IndexOutOfRangeException stops the assignments there; the remaining
                ' labels keep their previous text, and the event is only logged.
                Mainform.Label1.Text = Mainform.alleaddr(0).ipaddr : Mainform.Label13.Text = Mainform.alleaddr(1).ipaddr : Mainform.Label2.Text = Mainform.alleaddr(2).ipaddr : Mainform.Label14.Text = Mainform.alleaddr(3).ipaddr
                Mainform.Label3.Text = Mainform.alleaddr(4).ipaddr : Mainform.Label15.Text = Mainform.alleaddr(5).ipaddr : Mainform.Label5.Text = Mainform.alleaddr(6).ipaddr : Mainform.Label16.Text = Mainform.alleaddr(7).ipaddr
            Catch ex As System.IndexOutOfRangeException
                DebugPrint("IP-Label erneut zugewiesen")
            End Try
            Mainform.Label1.ForeColor = Color.Black : Mainform.Label13.ForeColor = Color.Black : Mainform.Label2.ForeColor = Color.Black : Mainform.Label14.ForeColor = Color.Black
            Mainform.Label3.ForeColor = Color.Black : Mainform.Label15.ForeColor = Color.Black : Mainform.Label5.ForeColor = Color.Black : Mainform.Label16.ForeColor = Color.Black
            Mainform.PropertyGrid1.Height = 641
            Mainform.TreeView1.Enabled = True
            Mainform.Refresh()
        End Sub

    End Class
End Namespace
