' Shows one firmware file as a small selectable tile inside a parent panel. The constructor builds
' and places the tile hidden and hooks its paint, click and mouse-down handlers. Add then reads an
' .alf or .alu file and checks its size and the revision text in its header; the tile is left
' visible only when these checks pass. pn_paint draws the header text kept in trimmed_username and
' the extension kept in ALUFlag. Each tile's Tag holds its selected state, and the click handlers
' keep that to one tile at a time among siblings named FWPanel.
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml
Imports GaltaLio.Helper
Imports GaltaLio.Protocol
Imports System.Drawing.Drawing2D
Public Class FWPanel
    Private pn As Panel
    Private parent As Panel
    Private panelnr As Short
    Private trimmed_username As String
    Private file As String
    Private ALUFlag As String
    ''' <summary>
    ''' Tiles are laid out in three columns 143 pixels apart and in rows 43 pixels apart, wrapping
    ''' after nine rows. For nr = 4, Left = 390 + 143 = 533 and CInt(4/3 - 0.33) = CInt(1.003) = 1,
    ''' giving Top = 73. For nr 0 to 2 the 0.33 offset makes the row round down to 0, e.g. 2/3 -
    ''' 0.33 = 0.337 becomes 0.
    ''' </summary>
    Sub New(ByVal gui As Panel, ByVal nr As Short)
        panelnr = nr
        Me.parent = gui
        pn = New Panel
        ' pn_click and pn_Mousedown use the FWPanel prefix to find sibling tiles.
        pn.Name = "FWPanel" + panelnr.ToString
        pn.BorderStyle = Windows.Forms.BorderStyle.None
        pn.BackColor = Color.Gray
        pn.Height = 40
        pn.Width = 140
        pn.Left = 390 + 143 * (panelnr Mod 3)
        pn.Top = 30 + (43 * (CInt(panelnr / 3 - 0.33) Mod 9))
        ' Tag is the selection flag: False paints the grey gradient and True paints the green one.
        pn.Tag = False
        Try
            parent.Controls.Add(pn)
        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0xA018B: " + ex.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0xA018C: " + ex.ToString)
        End Try
        ' The tile stays hidden until Add has read a file.
        pn.Visible = False
        AddHandler pn.Paint, AddressOf pn_paint
        AddHandler pn.Click, AddressOf pn_click
        AddHandler pn.MouseDown, AddressOf pn_Mousedown
    End Sub

    ''' <summary>
    ''' Returns True when the file is an .alf or .alu of at least 1024 bytes whose header bytes 4 to
    ''' 33 contain a # followed by three characters. Otherwise it returns False, hides the tile and
    ''' sets pn to Nothing, so the instance no longer holds its panel. quiet suppresses the user
    ''' messages.
    ''' </summary>
    Function Add(ByVal FileString As String, ByVal quiet As Boolean) As Boolean
        ' The default buffer is 1524289 zero bytes, and a shorter file leaves the rest zero, so
        ' the fixed header offsets read below stay inside the buffer.
        Dim mybyte(1524288) As Byte 'represents file
        Dim lon As Integer 'version Number
        Dim length As Long 'Länge der Datei
        Dim unit As String 'Einheiten für die Länge
        Dim filetypeName As Integer 'Name des Dateityps
        Dim x As Integer
        Dim revision As String
        Dim versionstr As String = Nothing
        Dim ALFFlag As Short = 0
        file = FileString
        Try
            If file.EndsWith(".alf", StringComparison.OrdinalIgnoreCase) Or file.EndsWith(".alu", StringComparison.OrdinalIgnoreCase) Then
                Using rd As System.IO.Stream = System.IO.File.Open(file, IO.FileMode.Open, IO.FileAccess.Read)
                    ' Removes characters from the end until a directory separator is last, which
                    ' leaves the folder with its trailing separator, e.g. dir\a.alf becomes dir\.
                    Mainform.akt_ofd_pfad = FileString
                    Do
                        Mainform.akt_ofd_pfad = Mainform.akt_ofd_pfad.Remove((Mainform.akt_ofd_pfad.Length - 1), 1)
                    Loop Until Mainform.akt_ofd_pfad.EndsWith(IO.Path.DirectorySeparatorChar)
                    If Not rd Is Nothing Then
                        If rd.Length > mybyte.Length Then ReDim mybyte(CInt(rd.Length))
                        If file.EndsWith(".xml") Or file.EndsWith(".XML") Then
                            rd.Close()
                        ElseIf file.EndsWith(".alf", StringComparison.OrdinalIgnoreCase) Then
                            ALFFlag = 0
                            ' After the loop, length equals the number of bytes read, and the size
                            ' check below uses it. If the file was never opened, length stays 0.
                            For length = 0 To rd.Length - 1
                                mybyte(length) = rd.ReadByte
                            Next
                            rd.Close()
                            pn.Visible = True
                        ElseIf file.EndsWith(".alu", StringComparison.OrdinalIgnoreCase) Then
                            ALFFlag = 1
                            For length = 0 To rd.Length - 1
                                mybyte(length) = rd.ReadByte
                            Next
                            rd.Close()
                            pn.Visible = True
                        End If
                    End If
                End Using
            End If
        Catch ex As System.IO.FileNotFoundException
            ' Errors are only logged and the method carries on. The size check then rejects a file
            ' that was not read.
            DebugPrint("FileNotFoundException 0xA018D: " + ex.ToString)
        Catch ex As NullReferenceException
            DebugPrint("NullReferenceException 0xA018E: " + ex.ToString)
        Catch ex As Exception
            DebugPrint("Exception 0xA018F: " + ex.ToString)
        End Try
        'Änderungen vom 7.9.011
        'V1.7.955.16
        lon = mybyte(&H3FC)
        ' The bytes at offsets 0x3FC to 0x3FF are combined into filetypeName, most significant
        ' byte first; bytes 01 02 03 04 give &H01020304.
        lon = lon << 24
        filetypeName = lon
        lon = mybyte(&H3FD)
        lon = lon * 65536
        filetypeName = filetypeName + lon
        lon = mybyte(&H3FE)
        lon = lon * 256
        filetypeName = filetypeName + lon
        lon = mybyte(&H3FF)
        filetypeName = filetypeName + lon

        'Einheit und Größe feststellen
        If length < 1024 Then
            ' Files under 1024 bytes are rejected here, including files that could not be read.
            If Not quiet Then Info(My.Resources.Strings.Str_Dateifehler, 1000, Color.LightPink)
            x = 0
            file = Nothing
            mybyte = Nothing
            filetypeName = Nothing
            length = Nothing
            unit = Nothing
            revision = Nothing
            trimmed_username = Nothing
            lon = Nothing
            versionstr = Nothing
            pn.Visible = False
            pn = Nothing
            Return False
        ElseIf length >= 1024 And length < 1048576 Then
            ' Str puts a leading space before positive numbers, and Mid keeps at most seven
            ' characters, so 2048 bytes give " 2 Kbyte".
            unit = Mid(Str(length / (1024 ^ 1)), 1, 7) + " Kbyte"
        Else
            unit = Mid(Str(length / (1024 ^ 2)), 1, 7) + " Mbyte"
        End If

        revision = ""
        ' Scans header bytes 4 through 33. A # anywhere there makes the next three bytes
        ' versionstr, and all 30 bytes are kept in revision.
        x = 4
        Do
            If Chr(mybyte(x)) = "#" Then versionstr = Chr(mybyte(x + 1)) + Chr(mybyte(x + 2)) + Chr(mybyte(x + 3))
            revision = revision + Chr(mybyte(x))
            x += 1
        Loop Until x > 33
        ' Without a # the file is rejected in the same way as a file that is too short.
        If versionstr = Nothing Then
            If Not quiet Then CCoreHelper.Longmessage(My.Resources.Strings.Str_Firmware_Datei_enthaelt_keine_Revisionsinformationen + vbNewLine + My.Resources.Strings.Str_Update_kann_nicht_ausgefuehrt_werden, "", "Danger.bmp", False, MsgBoxStyle.OkOnly)
            x = 0
            file = Nothing
            mybyte = Nothing
            filetypeName = Nothing
            length = Nothing
            unit = Nothing
            revision = Nothing
            trimmed_username = Nothing
            lon = Nothing
            versionstr = Nothing
            ALFFlag = 0
            pn.Visible = False
            pn = Nothing
            Return False
        Else
            trimmed_username = revision
            ' Carriage returns and line feeds become spaces so that pn_paint can split on them,
            ' and the text is cut at the first NUL byte.
            For x = 1 To Len(trimmed_username)
                If Asc(Mid(trimmed_username, x, 1)) = 13 Or Asc(Mid(trimmed_username, x, 1)) = 10 Then
                    Mid(trimmed_username, x, 1) = " "
                ElseIf Asc(Mid(trimmed_username, x, 1)) = 0 Then
                    trimmed_username = Left(trimmed_username, x - 1)
                    Exit For
                End If
            Next

            ' Takes the last five characters and keeps the part after the dot, in upper case:
            ' fw.alf gives w.alf and then ALF.
            ALUFlag = file.Substring((file.Length - 5)).Split(".")(1).ToUpper

            Dim abfrage As String = Nothing
            If ALFFlag = 0 Then
                abfrage = My.Resources.Strings.Str_Firmware_fuer_die_ausgewaehlten_Geraete_aendern
            Else
                abfrage = My.Resources.Strings.Str_UBEA_fuer_die_ausgewaehlten_Geraete_aendern
            End If
            Return True
        End If
    End Function
    ReadOnly Property Filename() As String
        Get
            Return file
        End Get
    End Property
    ''' <summary>
    ''' Fills the tile with a gradient chosen by Tag, then draws the first three space-separated
    ''' words of the header text and the extension.
    ''' </summary>
    Private Sub pn_paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim brush As Brush
        If pn.Tag = False Then
            brush = New LinearGradientBrush(e.ClipRectangle, SystemColors.Control, SystemColors.ControlDarkDark, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, e.ClipRectangle)
        Else
            brush = New LinearGradientBrush(e.ClipRectangle, Color.LightGreen, SystemColors.ControlDarkDark, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, e.ClipRectangle)
        End If
        brush.Dispose()
        ' The two appended spaces guarantee at least three entries, so words(2) exists even when
        ' the text is empty.
        Dim words() As String = (trimmed_username + "  ").Split(" ")
        Using fb As Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Bold), fr As Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Regular), fi As Font = MyFont("Microsoft Sans Serif", 8, FontStyle.Italic)
            e.Graphics.DrawString(words(0), fb, Brushes.Black, 6, 3)
            e.Graphics.DrawString(words(1), fr, Brushes.Maroon, 40, 18)
            e.Graphics.DrawString(words(2), fi, Brushes.Black, 80, 18)
            e.Graphics.DrawString(ALUFlag, fr, Brushes.Black, 6, 18)
        End Using
    End Sub
    Private Sub pn_click(ByVal sender As Object, ByVal e As EventArgs)
        ' Clears the selection on every sibling tile and repaints it before selecting this one, so
        ' that only one tile is selected.
        For Each ctl As Control In pn.Parent.Controls
            If ctl.Name.StartsWith("FWPanel") Then
                ctl.Tag = False
                ctl.Refresh()
            End If
        Next
        pn.Tag = True
        pn.Refresh()
    End Sub
    Private Sub pn_Mousedown(ByVal sender As Object, ByVal e As MouseEventArgs)
        For Each ctl As Control In pn.Parent.Controls
            If ctl.Name.StartsWith("FWPanel") Then
                ctl.Tag = False
                ctl.Refresh()
            End If
        Next
        pn.Tag = True
        pn.Refresh()
        ' Selects the tile the same way a click does, then starts a drag whose data is the file
        ' path.
        If pn.Tag = True Then pn.DoDragDrop(file, DragDropEffects.Copy Or DragDropEffects.Move)
    End Sub

End Class
