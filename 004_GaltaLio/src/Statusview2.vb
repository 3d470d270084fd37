' Shows a live status window for the device chosen in Mainform.Treeview1. The window has a port
' list, parameter panels for the selected port and a scrolling graph of the board temperature, and
' it can append to temp.log and port.log. Load takes the reply objects from the selected node and
' its children, fills portbox through GetComboItems and retries View_MessPanels for up to 2
' seconds. After that, three timers work on the shared fields: jetzt refreshes lssstate and the
' run-time label, zeige_an reads, logs and plots the temperature, and zeige_status_an keeps
' portbox in step with fresh GetComboItems output. Load raises Mainform.messagelock, and Closing
' or Disposed lowers it once.
Imports System.Text.RegularExpressions
Imports System.Media
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports GaltaLio.Helper
Imports GaltaLio.Protocol

''' <summary>
''' Nearly all state is in the fields below and is read by several handlers. lssstate starts from
''' Mainform.AktStateProt when the form object is constructed and is replaced on every jetzt tick,
''' so the other handlers always read the most recent state object.
''' </summary>
Public Class Statusview2

#Region "Eigenschaften"
    ''' <summary>
    ''' Counts completed passes of the graph across TLP_Diagramm. zeige_an_Tick raises it when posx
    ''' wraps, and TLP_Diagramm_Paint adds durchlauf × 522 ticks to each minute label so the axis
    ''' keeps counting across passes.
    ''' </summary>
    Private durchlauf As Integer = 0
    ''' <summary>
    ''' Pixel column of the newest graph point. zeige_an_Tick adds 1 on every tick and resets it to
    ''' 1 once it reaches 528, so the first pass plots its first point at column 7.
    ''' </summary>
    Private posx As Integer = 6
    ''' <summary>
    ''' Pixel row of the newest point, computed as 148 - tempvalue × 148 / 800. It is 0 until the
    ''' first tick, which lies outside the band of rows 2 to 146 that Paint draws.
    ''' </summary>
    Private posy As Integer = 0
    ''' <summary>
    ''' Set when the form object is constructed. jetzt_Tick measures laufzeit from it, so the run
    ''' time counts from construction and not from the first valid reading.
    ''' </summary>
    Private startzeit As Date = Date.Now
    ''' <summary>
    ''' Elapsed time since startzeit, recomputed on each jetzt tick. zeige_an_Tick copies it into
    ''' the Min and Max labels when a new extreme appears.
    ''' </summary>
    Private laufzeit As TimeSpan
    ''' <summary>
    ''' Device reply. Its OEM selects the branch taken in Load, GetComboItems and View_MessPanels,
    ''' and its Shortname goes into the window title.
    ''' </summary>
    Private artreply As ArtReply = Nothing
    ''' <summary>
    ''' Load sets at most one of lssmprmreply, lssdimreply and lssrcreply. The choice depends on the
    ''' run-time type of the second child node's tag.
    ''' </summary>
    Private lssmprmreply As LSSMPRMReply = Nothing
    Private lssdimreply As DALDARELDimReply = Nothing
    Private lssrcreply As LSSRCReply = Nothing
    ''' <summary>
    ''' Reply taken from the first child node's tag. GetComboItems reads Board_Revision and most
    ''' port configurations from it.
    ''' </summary>
    Private lssreply As DALDARELReply = Nothing
    ''' <summary>
    ''' A Nothing value makes View_MessPanels return False and makes jetzt_Tick stop early, so no
    ''' panels are built until a state arrives.
    ''' </summary>
    Private lssstate As DALDARELState = Mainform.AktStateProt
    Private stateport As DALDARELStatePort
    ''' <summary>
    ''' The board temperature in tenths of a degree, that is the reading × 10. oldtempvalue keeps
    ''' the previous tick's value so templog can mark the trend.
    ''' </summary>
    Private oldtempvalue As Integer = 0
    Private tempvalue As Integer
    ''' <summary>
    ''' Min and max use the same tenths. 20 × 10 × 10 = 2000 is 200.0 °C and 0 is 0.0 °C, so the
    ''' first reading between the two replaces both.
    ''' </summary>
    Private minvalue As Integer = 20 * 10 * 10 ' Anfangswert, initialisiert
    Private maxvalue As Integer = 0 * 10 * 10
    Private TimeUnit() As String = {"µs", "ms", "s"}
    Private laufschrift_index As Short = 0
    ''' <summary>
    ''' Timestamp of the last state shown in the title. All three timers compare lssstate.timestamp
    ''' against it, so whichever timer sees a new stamp first rewrites the title.
    ''' </summary>
    Private oldtimestamp As Long
    ''' <summary>
    ''' Entry counter and pending text for portlog. Both are reset when the counter reaches 60 and
    ''' the line is written.
    ''' </summary>
    Private portlogcount As Integer = 0
    Private portlogstring As String = String.Empty
    ''' <summary>
    ''' Protocol version copied from lssstate once, in Load. It stays 0 if no state existed then,
    ''' and every View_MessPanels call receives this value.
    ''' </summary>
    Private protver As Byte
    ''' <summary>
    ''' True only after Load has raised Mainform.messagelock. Closing and Disposed clear it when
    ''' they lower the lock, so this form lowers the lock at most once.
    ''' </summary>
    Private lockgesetzt As Boolean = False
#End Region

    ''' <summary>
    ''' Reads the selected tree node. Its own tag is the ArtReply and its first child's tag is the
    ''' DALDARELReply.
    ''' </summary>
    Private Sub Statusview2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts the run time at or near zero. The two Date.Now reads can differ by a few ticks,
        ' and jetzt_Tick recomputes the value from startzeit anyway.
        LaufZeit = New TimeSpan(Date.Now.Ticks - Date.Now.Ticks)
        Dim node As TreeNode
        ' The form assumes a node is selected. Every later handler reads
        ' Mainform.Treeview1.SelectedNode again, so changing the tree selection while the form is
        ' open changes what those handlers read.
        node = Mainform.Treeview1.SelectedNode
        ' artreply is set here when the selected node is a top-level device node, otherwise from the
        ' parent's tag further below.
        If node.Parent Is Nothing Then
            artreply = DirectCast(node.Tag, ArtReply)
        End If
        ' DirectCast accepts only a tag of lssreply's type or Nothing. A tag of any other type
        ' throws here, before the form shows anything.
        If node.Nodes.Count = 0 OrElse node.Nodes(0) Is Nothing Then
        Else
            lssreply = DirectCast(node.Nodes(0).Tag, DALDARELReply)
        End If
        ' TypeOf tests on the second child's tag pick which of the three fields receives it. Any
        ' other tag type leaves all three fields Nothing.
        If node.Nodes.Count > 1 Then
            If TypeOf (node.Nodes(1).Tag) Is LSSMPRMReply Then
                lssmprmreply = DirectCast(node.Nodes(1).Tag, LSSMPRMReply)
            ElseIf TypeOf (node.Nodes(1).Tag) Is LSSRCReply Then
                lssrcreply = DirectCast(node.Nodes(1).Tag, LSSRCReply)
            ElseIf TypeOf (node.Nodes(1).Tag) Is DALDARELDimReply Then
                lssdimreply = DirectCast(node.Nodes(1).Tag, DALDARELDimReply)
            Else
                ' keine Ausgaben für  weiteres Node  > 2    
            End If
        End If
        ' For a port-level node, the parent device's ArtReply replaces any value set above. The
        ' title is Str_Statusansicht, three spaces and that Shortname. The timers later append the
        ' state timestamp in parentheses.
        If Mainform.Treeview1.SelectedNode.Parent IsNot Nothing Then
            If Mainform.Treeview1.SelectedNode.Parent.Tag IsNot Nothing Then
                artreply = TryCast(Mainform.Treeview1.SelectedNode.Parent.Tag, ArtReply)
                Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname
            End If
        Else
            If Mainform.Treeview1.SelectedNode.Tag IsNot Nothing Then
                Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname
            End If
        End If
        ' protver is read once at load, when a state is present, and used for every panel build after that.
        If lssstate IsNot Nothing Then protver = lssstate.Protver

        ' Lesen der Portzustände im OEM-typischen Array
        ' Behandlung der Ausgabe aller Guertel auf einer Kolonne
        Select Case artreply.OEM
            ' Each OEM listed here needs its reply object: the first case needs lssmprmreply and
            ' the others need lssreply. When it is missing, the form shows an error and disposes
            ' itself before messagelock is raised, so Disposed finds lockgesetzt False and leaves
            ' the lock alone. An OEM not listed passes through, and GetComboItems gives it a
            ' single "not available" entry.
            Case OEM.OemMasterPortRM ' MPRM
                If lssmprmreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
            Case OEM.OemDALDARELPowerDim ' OEM Dim
                If lssreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
            Case OEM.OemDaldarelMasterGate ' OEM MG
                If LSSreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
            Case OEM.OemMasterPortPs ' OEM MP2CX  
                If LSSreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
            Case OEM.OemMasterPort ' OEM MP1CX  
                If LSSreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
            Case OEM.OemDaldarelRailController ' OEM RC
                If LSSreply Is Nothing Then
                    MsgBox("Error reading port information", MsgBoxStyle.Critical)
                    Dispose()
                    Exit Sub
                End If
        End Select
        ' Lesen der Portzustände im OEM-typischen Array und 
        Dim portarray() As String = Nothing
        ' If GetComboItems throws, the form stops its status timer, opens the messages view
        ' through the main form's menu item and ends Load. messagelock is not raised on this path.
        Try
            portarray = GetComboItems()

        Catch ex As Exception
            CCoreHelper.DebugPrint("Exception 0xA0306: GetComboItems " & ex.ToString)
            zeige_status_an.Enabled = False
            Mainform.MessagesToolStripMenuItem.PerformClick()
            Exit Sub
        End Try
        ' Combobox füllen und anzeigen
        portbox.Enabled = False
        ' The wait cursors on portbox and TLP_Ports are reset only by
        ' portbox_SelectedValueChanged, after its own View_MessPanels call.
        portbox.Cursor = Cursors.WaitCursor
        TLP_Ports.Cursor = Cursors.WaitCursor
        ' GetComboItems returns at most 16 entries, which fits the Short counter.
        For i As Short = 0 To portarray.Length - 1 ' füllen der  Combobox
            portbox.Items.Add(portarray.GetValue(i))
        Next
        ' If the array is empty, nothing is selected and SelectedItem stays Nothing. Every attempt
        ' in the loop below then throws inside its Try, so the loop runs until the 2-second limit.
        If portbox.Items.Count > 0 Then portbox.SelectedItem = portbox.Items.Item(0)
        ' The main form shows a wait cursor for the length of the retry loop below.
        Mainform.Cursor = Cursors.WaitCursor
        ' pausieren bis alle Werte des States aktualisiert sind 
        Dim zeit As Stopwatch = Stopwatch.StartNew()
        ' zeit measures the wait; the loop gives up 2 seconds after it starts.
        While (True)
            ' Each pass asks View_MessPanels to build the panels for port 1. The selected item
            ' counts as an input when its text contains Input, physIN or In-Port. While the OEMs
            ' differ, only the time check can end the loop. Reading lssstate.OEM throws if
            ' lssstate is Nothing, and the Catch then applies the same time limit.
            Try
                If artreply.OEM = lssstate.OEM Then
                    If View_MessPanels(1, If(portbox.SelectedItem.Contains("Input") Or portbox.SelectedItem.Contains("physIN") Or portbox.SelectedItem.Contains("In-Port"), "In", "Out"), protver) Then
                        Exit While
                    Else
                        If zeit.ElapsedMilliseconds > 2000 Then ' Abbruch der Schleife nach 2 Sekunden 
                            Exit While
                        End If
                    End If
                End If
                If zeit.ElapsedMilliseconds > 2000 Then Exit While ' Abbruch der Schleife nach 2 Sekunden
                ' DoEvents lets queued messages run between attempts. These include timer ticks,
                ' and jetzt_Tick can replace lssstate during the wait.
                Application.DoEvents()
            Catch ex4 As Exception
                If zeit.ElapsedMilliseconds > 2000 Then ' Abbruch der Schleife nach 2 Sekunden 
                    Exit While
                End If
            End Try
        End While
        Mainform.Cursor = Cursors.Default
        ' synchronisieren mit Mainformdatenaktualisierung
        Mainform.messagelock += 1
        lockgesetzt = True
        ' messagelock was raised just above. Closing or Disposed, whichever runs first, lowers it
        ' again once.
        CCoreHelper.DebugPrint("Mainform.messagelock314a=" & Mainform.messagelock.ToString)
    End Sub

    ''' <summary>
    ''' Every paint redraws the grid and labels, but only the newest graph point and the maroon
    ''' cursor line. Older points stay visible because zeige_an_Tick invalidates only an 8-pixel
    ''' strip at posx. A full repaint of the panel therefore leaves just the grid, the labels and
    ''' the latest point.
    ''' </summary>
    Private Sub TLP_Diagramm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TLP_Diagramm.Paint
        Dim dia As Graphics = e.Graphics
        Dim rahmen As New Pen(Color.Black, 2)
        Dim posleiste As New Pen(Color.Maroon, 1)
        Dim posgraph As New Pen(Color.DarkBlue, 1)
        Dim grid As New Pen(Color.Black, 1)
        Dim zeit As New Font("Arial", 8, FontStyle.Bold)
        ' The plot area spans x 1 to 520 and y 1 to 149, with vertical grid lines every 100
        ' pixels.
        dia.DrawRectangle(grid, 1, 1, 519, 148)
        dia.DrawLine(grid, 101, 1, 101, 147)
        dia.DrawLine(grid, 201, 1, 201, 147)
        dia.DrawLine(grid, 301, 1, 301, 147)
        dia.DrawLine(grid, 401, 1, 401, 147)
        dia.DrawLine(grid, 501, 1, 501, 147)

        ' The horizontal lines sit where the formula in zeige_an_Tick places 20, 40 and 60 °C: 148
        ' - 200 × 148 / 800 = 111, 148 - 400 × 148 / 800 = 74 and 148 - 600 × 148 / 800 = 37. Each
        ' is one pixel from the drawn rows 110, 73 and 36.
        dia.DrawLine(grid, 1, 110, 519, 110)
        dia.DrawLine(grid, 1, 73, 519, 73)
        dia.DrawLine(grid, 1, 36, 519, 36)

        ' Each temperature label is drawn just below its line at the right edge. 80 °C sits at the
        ' top because the scale ends there.
        dia.DrawString("20 °C", zeit, Brushes.Black, 487, 110)
        dia.DrawString("40 °C", zeit, Brushes.Black, 487, 73)
        dia.DrawString("60 °C", zeit, Brushes.Black, 487, 36)
        dia.DrawString("80 °C", zeit, Brushes.Black, 487, -1)

        ' Zeitachse in Minuten
        Dim skala1 As Decimal = CDec((durchlauf * 522 * zeige_an.Interval / 600 + 100 * zeige_an.Interval / 600) / 100)
        Dim skala2 As Decimal = CDec((durchlauf * 522 * zeige_an.Interval / 600 + 200 * zeige_an.Interval / 600) / 100)
        Dim skala3 As Decimal = CDec((durchlauf * 522 * zeige_an.Interval / 600 + 300 * zeige_an.Interval / 600) / 100)
        Dim skala4 As Decimal = CDec((durchlauf * 522 * zeige_an.Interval / 600 + 400 * zeige_an.Interval / 600) / 100)
        dia.DrawString(String.Format("{0:0.0}", skala1), zeit, Brushes.Black, 91, 147)
        dia.DrawString(String.Format("{0:0.0}", skala2), zeit, Brushes.Black, 189, 147)
        dia.DrawString(String.Format("{0:0.0}", skala3), zeit, Brushes.Black, 289, 147)
        dia.DrawString(String.Format("{0:0.0}", skala4), zeit, Brushes.Black, 389, 147)
        dia.DrawString("min", zeit, Brushes.Black, 493, 147)
        ' The point is drawn only for rows 2 to 146, which covers readings from about 0.8 °C to
        ' about 79 °C. Outside that band no point is plotted, but the cursor still advances.
        If posy > 1 And posy < 147 Then dia.DrawLine(posgraph, posx, posy, posx + 1, posy)
        ' The maroon line marks the column just after the newest point. The next strip
        ' invalidation erases it.
        If posx > 0 And posx < 521 Then
            dia.DrawLine(posleiste, posx + 1, 1, posx + 1, 147)
        End If
        rahmen.Dispose()
        posleiste.Dispose()
        posgraph.Dispose()
        grid.Dispose()
        zeit.Dispose()
    End Sub

#Region "Timer"

    ''' <summary>
    ''' Each tick reads the board temperature from the device's first child node. For logging types
    ''' 1 and 2 it also builds a current string. It then logs when cb_logdat is checked, updates min
    ''' and max, moves the graph one column and beeps above 75.0 °C. For a port node the device is
    ''' the parent; for a device node it is the node itself.
    ''' </summary>
    Private Sub zeige_an_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zeige_an.Tick
        Dim CURStr As String = ""
        Dim loggingtype As Integer
        ' Ermittle Logginart
        loggingtype = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "LoggingType", Nothing)
        If loggingtype = Nothing Then ' vorherige Version ohne Registrykey-Typ
            loggingtype = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "PowerDimCurrentLogging", Nothing)
        End If

        ' Ermittle gewünschten Portlog-Port
        Dim portlogval As Integer = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\DALDAREL", "PortLogValue", Nothing)

        ' For a port-level node, the temperature and currents come from the parent's first child,
        ' which is this node's first sibling.
        If Mainform.Treeview1.SelectedNode.Parent IsNot Nothing Then
            If Mainform.Treeview1.SelectedNode.Parent.Nodes(0) IsNot Nothing Then
                If Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag IsNot Nothing Then
                    ' The title changes only when the timestamp differs from the last one shown.
                    ' The format is the same as Load's, with the timestamp added in parentheses.
                    Dim state_timestamp As Long = lssstate.timestamp
                    If Not state_timestamp = oldtimestamp Then
                        Me.Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname & " (" & state_timestamp.ToString & ")"
                        oldtimestamp = state_timestamp
                    End If

                    ' Hardware.Temp_Board is read late-bound through Tag, so the tag's type is
                    ' checked only at run time.
                    Templabel.Text = Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag.Hardware.Temp_Board.ToString
                    If (loggingtype = 1) Then ' Evaluation board

                        Try
                            If lssreply IsNot Nothing Then
                                If TypeOf (Mainform.Treeview1.SelectedNode.Parent.Nodes(1).Tag) Is DALDARELDimReply Then
                                    Try
                                        ' valInput_Current4 is read late-bound from the second
                                        ' sibling's tag. If that read fails, the entry becomes
                                        ' ";".
                                        CURStr = Mainform.Treeview1.SelectedNode.Parent.Nodes(1).Tag.valInput_Current4.ToString()
                                    Catch
                                        CURStr = ";"
                                    End Try
                                Else
                                End If
                            End If
                        Catch nex1 As NullReferenceException
                            CCoreHelper.DebugPrint("NullReferenceException 0xA0300: " & nex1.ToString)
                        Catch ex1 As Exception
                            CCoreHelper.DebugPrint("Exception 0xA0301: " & ex1.ToString)
                        End Try
                    ElseIf (loggingtype = 2) Then
                        Try

                            ' Val parses each current string, and the Integer conversion rounds
                            ' it. Values from 2 to 5 are replaced by six spaces; values above 5 or
                            ' at most 1 keep their text. For example, "12", "3", "0" and "8" join
                            ' to "12 /        / 0 / 8". "1.6" rounds to 2 and is blanked. Any
                            ' exception turns the whole string into ";".
                            Dim intout1 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU)
                            Dim intout2 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU)
                            Dim intout3 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU)
                            Dim intout4 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU)
                            Dim strout1 As String = ""
                            Dim strout2 As String = ""
                            Dim strout3 As String = ""
                            Dim strout4 As String = ""

                            If intout1 > 5 Then
                                strout1 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU
                            ElseIf intout1 > 1 Then
                                strout1 = "      "
                            Else
                                strout1 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU
                            End If

                            If intout2 > 5 Then
                                strout2 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU
                            ElseIf intout2 > 1 Then
                                strout2 = "      "
                            Else
                                strout2 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU
                            End If

                            If intout3 > 5 Then
                                strout3 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU
                            ElseIf intout3 > 1 Then
                                strout3 = "      "
                            Else
                                strout3 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU
                            End If

                            If intout4 > 5 Then
                                strout4 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU
                            ElseIf intout4 > 1 Then
                                strout4 = "      "
                            Else
                                strout4 = DirectCast(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU
                            End If

                            CURStr = strout1 + " / " + strout2 + " / " + strout3 + " / " + strout4


                        Catch
                            CURStr = ";"
                        End Try
                    Else


                    End If
                    ' If the board temperature reads as the not-available text, the tick stops
                    ' here. The time label resets, and nothing is logged or plotted. oldtempvalue,
                    ' min and max stay unchanged, and posx does not move.
                    If Templabel.Text.Equals(My.Resources.Strings.Str_nicht_verfuegbar) Then
                        TimeLabel.Text = "00:00:00,0"
                        Exit Sub
                    End If
                    ' Val reads the leading number with '.' as the decimal point. A temperature
                    ' text of "23.4 °C" gives 23.4, so tempvalue becomes 234.
                    tempvalue = Val(Mainform.Treeview1.SelectedNode.Parent.Nodes(0).Tag.Hardware.Temp_Board.ToString) * 10
                    ' Logging types 1 and 2 append the current string between semicolons. Any
                    ' other type logs only the temperature and the device name, and also feeds one
                    ' entry to portlog.
                    If (loggingtype = 1) Then ' Evaluation board
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Parent.Tag.Shortname + ";" + CURStr + ";")
                    ElseIf (loggingtype = 2) Then ' PowerDim
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Parent.Tag.Shortname + ";" + CURStr + ";")
                    Else ' switchbox
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Parent.Tag.Shortname)
                        If cb_logdat.Checked Then portlog(portlogval)
                    End If
                    ' Updated only after logging, so the next templog call compares the previous
                    ' tick's value with the new one.
                    oldtempvalue = tempvalue
                End If
            End If
        Else
            ' Geräteebene
            If Mainform.Treeview1.SelectedNode.GetNodeCount(True) > 0 Then
                If Mainform.Treeview1.SelectedNode.Nodes(0).Tag IsNot Nothing Then
                    Dim state_timestamp As Long = 0
                    ' If lssstate is missing, the tick ends here, before anything is shown, logged
                    ' or plotted.
                    Try
                        state_timestamp = lssstate.timestamp
                    Catch ex As Exception
                        Exit Sub
                    End Try
                    If Not state_timestamp = oldtimestamp Then
                        Me.Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname & " (" & state_timestamp.ToString & ")"
                        oldtimestamp = state_timestamp
                    End If
                    ' At device level, the temperature comes from the node's own first child.
                    Templabel.Text = Mainform.Treeview1.SelectedNode.Nodes(0).Tag.Hardware.Temp_Board.ToString
                    If (loggingtype = 1) Then ' Evaluation board
                        Try
                            ' With only one child, Nodes(1) throws ArgumentOutOfRangeException.
                            ' The outer general Catch logs it and CURStr stays empty, so the log
                            ' line carries an empty field between the semicolons.
                            If Mainform.Treeview1.SelectedNode.Nodes(1) IsNot Nothing Then
                                If TypeOf (Mainform.Treeview1.SelectedNode.Nodes(1).Tag) Is DALDARELDimReply Then
                                    Try
                                        ' This local shadows the lssreply field inside the block
                                        ' only. The field keeps the reply loaded in Load.
                                        Dim lssreply As DALDARELDimReply = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(1).Tag, DALDARELDimReply)
                                        CURStr = lssreply.Input_Current4.ToString()
                                    Catch
                                        CURStr = ";"
                                    End Try

                                End If
                            End If
                        Catch nex1 As NullReferenceException
                            CCoreHelper.DebugPrint("NullReferenceException 0xA0302: " & nex1.ToString)
                        Catch ex1 As Exception
                            CCoreHelper.DebugPrint("Exception 0xA0303: " & ex1.ToString)
                        End Try
                    ElseIf (loggingtype = 2) Then
                        Try

                            ' Same rule as the port-level branch, applied to the node's own first
                            ' child: currents from 2 to 5 become six spaces.
                            Dim intout1 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU)
                            Dim intout2 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU)
                            Dim intout3 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU)
                            Dim intout4 As Integer = Val(DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU)
                            Dim strout1 As String = ""
                            Dim strout2 As String = ""
                            Dim strout3 As String = ""
                            Dim strout4 As String = ""

                            If intout1 > 5 Then
                                strout1 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU
                            ElseIf intout1 > 1 Then
                                strout1 = "      "
                            Else
                                strout1 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_1.Output_Current_PSU
                            End If

                            If intout2 > 5 Then
                                strout2 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU
                            ElseIf intout2 > 1 Then
                                strout2 = "      "
                            Else
                                strout2 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_2.Output_Current_PSU
                            End If

                            If intout3 > 5 Then
                                strout3 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU
                            ElseIf intout3 > 1 Then
                                strout3 = "      "
                            Else
                                strout3 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_3.Output_Current_PSU
                            End If

                            If intout4 > 5 Then
                                strout4 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU
                            ElseIf intout4 > 1 Then
                                strout4 = "      "
                            Else
                                strout4 = DirectCast(Mainform.Treeview1.SelectedNode.Nodes(0).Tag, DALDARELReply).PSU_Output_4.Output_Current_PSU
                            End If

                            CURStr = strout1 + " / " + strout2 + " / " + strout3 + " / " + strout4

                        Catch
                            CURStr = ";"
                        End Try
                    Else


                    End If

                    If Templabel.Text.Equals(My.Resources.Strings.Str_nicht_verfuegbar) Then
                        TimeLabel.Text = "00:00:00,0"
                        Exit Sub
                    End If
                    tempvalue = Val(Mainform.Treeview1.SelectedNode.Nodes(0).Tag.Hardware.Temp_Board.ToString) * 10
                    If (loggingtype = 1) Then ' Evaluation board
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Tag.Shortname + ";" + CURStr + ";")
                    ElseIf (loggingtype = 2) Then ' PowerDim
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Tag.Shortname + ";" + CURStr + ";")
                    Else ' switchbox
                        If cb_logdat.Checked Then templog(oldtempvalue, tempvalue, Templabel.Text + "  " + Mainform.Treeview1.SelectedNode.Tag.Shortname)
                        If cb_logdat.Checked Then portlog(portlogval)
                    End If
                    oldtempvalue = tempvalue
                End If
            End If
        End If
        ' This runs on every tick that gets this far, including ticks where no branch above read a
        ' new value, in which case tempvalue repeats the last reading. Example: a first reading of
        ' 234 exceeds the initial max of 0 and is below the initial min of 2000, so both labels
        ' show 23.4 °C.
        If tempvalue > maxvalue Then
            maxvalue = tempvalue
            ' The label divides by 10 and formats with the current culture, so the decimal
            ' separator may be a comma. The run time appears as hh:mm:ss.
            MaxLabel.Text = "Max: " & (maxvalue / 10).ToString & " °C, " & String.Format("{0:00}:{1:00}:{2:00}", laufzeit.Hours, laufzeit.Minutes, laufzeit.Seconds)
        End If
        If tempvalue < minvalue Then
            minvalue = tempvalue
            MinLabel.Text = "Min: " & (minvalue / 10).ToString & " °C, " & String.Format("{0:00}:{1:00}:{2:00}", laufzeit.Hours, laufzeit.Minutes, laufzeit.Seconds)
        End If
        ' Advances one column. When posx reaches 528 it wraps to 1 and durchlauf grows. The strip
        ' from y 148 down, where the minute labels are, is invalidated so Paint redraws them for
        ' the new pass.
        posx += 1
        ' Maps tenths of a degree onto 148 rows, with 80.0 °C at the top. For example, 234 gives
        ' 148 - CInt(43.29) = 105.
        posy = 148 - CInt(tempvalue * 148 / (10 * 80))
        If (1 + posx) > 528 Then
            posx = 1
            durchlauf += 1
            TLP_Diagramm.Invalidate(New Rectangle(3, 148, 525, 142))
        End If
        ' Only the 8-pixel strip starting at posx is repainted. That erases the old cursor line
        ' and draws the new point, while older points stay on screen.
        TLP_Diagramm.Invalidate(New Rectangle(0 + posx, 1, 8, 148))
        ' 750 tenths is 75.0 °C. The beep repeats on every tick above that value.
        If tempvalue > 750 Then
            My.Computer.Audio.PlaySystemSound(SystemSounds.Beep)
        End If
    End Sub

    ''' <summary>
    ''' Keeps lssstate pointing at the current Mainform.AktStateProt, which the other handlers then
    ''' read. Also shows the run time since startzeit with one decimal place of seconds.
    ''' </summary>
    Private Sub jetzt_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jetzt.Tick
        lssstate = Mainform.AktStateProt

        ' With no state, the title, lssstate and the time label stay as they were on the last
        ' tick.
        If lssstate Is Nothing Then Exit Sub
        Dim secondscount As Long = DateTime.Now.TimeOfDay.TotalSeconds
        ' hier Zeitanzeige
        Dim state_timestamp As Long = lssstate.timestamp
        ' Same timestamp check as in the other timers. oldtimestamp is shared, so each new stamp
        ' updates the title once.
        If Not state_timestamp = oldtimestamp Then
            Me.Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname & " (" & state_timestamp.ToString & ")"
            oldtimestamp = state_timestamp
        End If

        ' While the temperature is unavailable, the label reads zero but startzeit is unchanged.
        ' Once readings return, the label jumps back to the full elapsed time.
        If Not (Templabel.Text.Equals(My.Resources.Strings.Str_nicht_verfuegbar)) Then
            ' Hours is only the hour component, and Days is not shown, so the label restarts at 00
            ' after 24 hours.
            LaufZeit = New TimeSpan(Date.Now.Ticks - startzeit.Ticks)
            Dim msek As Decimal
            ' Tenths of a second: 430 ms gives 4.3, which rounds to 4. From 950 ms on, the result
            ' rounds to 10, and the next line turns it into 0, so 970 ms shows as ",0" without
            ' carrying into the seconds.
            msek = Math.Round(laufzeit.Milliseconds / 100)
            If CDbl(msek) > 9.9 Then msek = 0
            ' The comma before the tenths is a literal in the format string, not a culture
            ' setting.
            TimeLabel.Text = String.Format("{0:00}:{1:00}:{2:00},{3:0}", laufzeit.Hours, laufzeit.Minutes, laufzeit.Seconds, msek)
        Else
            TimeLabel.Text = "00:00:00,0"
        End If

    End Sub

    ''' <summary>
    ''' Appends one line to temp.log in the current working directory. The line holds the clock
    ''' time, two spaces, str and a trend marker comparing oldval with newval.
    ''' </summary>
    Public Sub templog(ByVal oldval As Integer, ByVal newval As Integer, ByVal str As String)
        Dim diff As String = ""
        ' Markers: "  =" for unchanged, " <" for falling and "   >" for rising. The three tests
        ' cover every pair of integers, so diff is always set.
        If oldval = newval Then
            diff = "  ="
        ElseIf oldval > newval Then
            diff = " <"
        ElseIf oldval < newval Then
            diff = "   >"
        Else
            ' kommt nicht vor
        End If
        ' ASCIIEncoding writes '?' for characters outside ASCII, so the degree sign is spelled out
        ' before encoding.
        str = str.Replace("°C", "deg C")
        ' Example: at 14:05:09, with str "23.4 °C  Name" and a rising value, the line reads
        ' "14:05:09  23.4 deg C  Name   >".
        str = String.Format("{0:00}:{1:00}:{2:00}", DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second) + "  " + str + diff
        ' FileMode.Append creates the file if it is missing and writes at its end. An error
        ' opening the file propagates to the calling timer handler.
        Using fstr As FileStream = File.Open("temp.log", FileMode.Append)

            ' The CR LF is written before the text, so each entry starts a new line. The file
            ' begins with an empty line, and the last entry has no line ending until the next
            ' call.
            Dim endlineArray() As Byte = {13, 10}
            fstr.Write(endlineArray, 0, endlineArray.Length)

            Dim asc As New ASCIIEncoding()
            Dim newcontent() As Byte = asc.GetBytes(str)
            fstr.Write(newcontent, 0, newcontent.Length)
            fstr.Close()
            newcontent = Nothing
            asc = Nothing
            endlineArray = Nothing
        End Using
    End Sub

    ''' <summary>
    ''' Collects one entry per call and writes a line to port.log after every 60 calls. At one call
    ''' per 3-second tick that is one line about every 3
    ''' minutes.
    ''' </summary>
    Public Sub portlog(ByVal portlogval As String)
        Dim loggingchar As String
        Try
            ' The String parameter is converted to a number for the subtraction. Mode NONE adds
            ' "x", RECORD adds ".", and any other mode adds nothing, so a written line can hold
            ' fewer than 60 characters.
            loggingchar = If(lssstate.DMX_State(portlogval - 1).DMXInMode = DMXMODE.NONE, "x", If(lssstate.DMX_State(portlogval - 1).DMXInMode = DMXMODE.RECORD, ".", String.Empty))
            portlogcount += 1
        Catch ex As Exception
            ' On failure the exception text goes into the line instead, and it counts as one of
            ' the 60 entries.
            loggingchar = ex.Message
            portlogcount += 1
        End Try

        ' The 60th entry is appended before the line is written. The counter resets first, so if
        ' File.Open fails, the time-prefixed text stays in portlogstring and the next batch is
        ' appended to it.
        If portlogcount = 60 Then
            portlogstring &= loggingchar
            portlogcount = 0


            ' Line format: the clock time as hh:mm:ss, two spaces, then the entries in call order,
            ' for example "14:05:09  xx..x".
            portlogstring = String.Format("{0:00}:{1:00}:{2:00}", DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second) + "  " + portlogstring
            Using fstr As FileStream = File.Open("port.log", FileMode.Append)

                ' As in templog, the line break comes first, so each line of port.log follows a CR
                ' LF.
                Dim endlineArray() As Byte = {13, 10}
                fstr.Write(endlineArray, 0, endlineArray.Length)

                Dim asc As New ASCIIEncoding()
                Dim newcontent() As Byte = asc.GetBytes(portlogstring)
                fstr.Write(newcontent, 0, newcontent.Length)
                fstr.Close()
                newcontent = Nothing
                asc = Nothing
                endlineArray = Nothing
                ' Cleared only after both writes have succeeded.
                portlogstring = String.Empty
            End Using
        Else
            portlogstring &= loggingchar
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the parameter panels whenever the selection changes. This includes selections made
    ''' in code by Load and by zeige_status_an_Tick.
    ''' </summary>
    Private Sub portbox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles portbox.SelectedValueChanged
        ' löschen aller Steuerelemente in den Kolonnen
        Try
            ' Disposing a control removes it from its parent's Controls and shifts the later
            ' indices, so each loop runs from the last index down to 0. Any exception is ignored
            ' so the remaining panels are still cleared.
            For i As Integer = TLP_Ports.Controls.Count - 1 To 0 Step -1
                TLP_Ports.Controls(i).Dispose()
            Next
        Catch
        End Try
        Try
            For i As Integer = TLP_MGParams_links.Controls.Count - 1 To 0 Step -1
                TLP_MGParams_links.Controls(i).Dispose()
            Next
        Catch
        End Try
        Try
            For i As Integer = TLP_MGParams_rechts.Controls.Count - 1 To 0 Step -1
                TLP_MGParams_rechts.Controls(i).Dispose()
            Next
        Catch
        End Try
        ' auslesen der Portnummer, wo die SelectedIndex = vorhanden ist
        Dim port As Integer = Val(Regex.Replace(CStr(DirectCast(sender, System.Windows.Forms.ComboBox).SelectedItem), "[a-z|-]", "", RegexOptions.IgnoreCase).ToString.Trim)
        ' Input or output is decided by the same three substrings as in Load. During Load, portbox
        ' is still disabled at this point, so this call returns False at once and only the
        ' enabling below takes effect.
        View_MessPanels(port, If(DirectCast(sender, System.Windows.Forms.ComboBox).SelectedItem.Contains("Input") Or DirectCast(sender, System.Windows.Forms.ComboBox).SelectedItem.Contains("physIN") Or DirectCast(sender, System.Windows.Forms.ComboBox).SelectedItem.Contains("In-Port"), "In", "Out"), protver)
        'Diese Werte werden dann an die Prozedur gesendet, die die Controls dann erstellt.

        portbox.Enabled = True
        portbox.Cursor = Cursors.Default
        TLP_Ports.Cursor = Cursors.Default
    End Sub

    Private Sub TLP_Ports_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TLP_BasisLinks.Paint
        Dim dia As Graphics = e.Graphics
        Dim rahmen As New Pen(Color.Black, 2)
        Dim posleiste As New Pen(Color.Maroon, 1)
        Dim posgraph As New Pen(Color.DarkBlue, 1)
        Dim grid As New Pen(Color.Black, 1)
        Dim zeit As New Font("Arial", 8, FontStyle.Bold)
        rahmen.Dispose()
        posleiste.Dispose()
        posgraph.Dispose()
        grid.Dispose()
        zeit.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the detail fields for one port and returns True once they are built. It requires a
    ''' non-null lssstate and port type and an enabled portbox. Panels are created only when protver
    ''' is not 17 and a device-level node is selected whose OEM and MAC match lssstate. Load retries
    ''' the call until it returns True.
    ''' </summary>
    Public Function View_MessPanels(ByVal port As Integer, ByVal _typeofport As String, protver As Byte) As Boolean
        ' Parameter: _typeofport "In" or "Out"
        ' Rückgabe:  Boolean
        If lssstate Is Nothing Then Return False
        If _typeofport Is Nothing Then Return False
        If portbox.Enabled = False Then Return False
        Dim theader As System.Windows.Forms.Panel
        Dim tmitte As System.Windows.Forms.Panel
        Dim trechts As System.Windows.Forms.Panel
        ' One fill-docked panel is added to each of TLP_Ports, TLP_MGParams_links and
        ' TLP_MGParams_rechts before the later checks. A call that returns False still leaves
        ' these panels in place. portbox_SelectedValueChanged disposes all of them before its next
        ' call, while each of Load's retries adds another set.
        theader = New Panel
        TLP_Ports.Controls.Add(theader)
        theader.Dock = System.Windows.Forms.DockStyle.Fill
        theader.Margin = New System.Windows.Forms.Padding(0)
        tmitte = New Panel
        TLP_MGParams_links.Controls.Add(tmitte)
        tmitte.Dock = System.Windows.Forms.DockStyle.Fill
        tmitte.Margin = New System.Windows.Forms.Padding(0)
        trechts = New Panel
        TLP_MGParams_rechts.Controls.Add(trechts)
        trechts.Dock = System.Windows.Forms.DockStyle.Fill
        trechts.Margin = New System.Windows.Forms.Padding(0)
        ' Felder der Detailansicht erzeugen
        If protver = 17 Then ' Settings fuer Protokoll neu
            If (artreply.OEM = lssstate.OEM) Then
                If (Mainform.Treeview1.SelectedNode.Parent Is Nothing) Then
                    If (Mainform.Treeview1.SelectedNode.Tag.MAC.Equals(lssstate.MAC)) Then
                    End If
                End If
            End If
        Else
            ' The MAC is read late-bound from the selected node's tag and compared with
            ' lssstate.MAC. A port-level selection, where Parent is not Nothing, falls through to
            ' the final Return False.
            If (artreply.OEM = lssstate.OEM) Then
                If (Mainform.Treeview1.SelectedNode.Parent Is Nothing) Then
                    If (Mainform.Treeview1.SelectedNode.Tag.MAC.Equals(lssstate.MAC)) Then
                        ' Problem: im zweiten Node ist keine Art vorhanden, der MAC im zweit untergeordneten node ist cast ist aber nicht möglich. 
                        If (_typeofport.Equals("In")) Then
                            ' Each ViewParameter receives a control kind, the target panel, 0, an
                            ' index that counts down the panel, the port, a source index and a
                            ' State_Params member. The objects are kept only in these locals.
                            Dim dmxinmode As New ViewParameter(ControlFelder.Label, theader, 0, 0, port, 0, State_Params.DMXInMode, artreply.OEM)
                            ' For an input port, the first OEM case adds DMXInBreak, DMXInMAB,
                            ' DMXInMBB and DMXInMBSL at indices 1 to 4. That pushes start code,
                            ' FPS and protocol length to 5 to 7. Other OEMs place those three at 1
                            ' to 3.
                            If artreply.OEM = OEM.OemMasterPortRM Then
                                Dim dmxinbreak As New ViewParameter(ControlFelder.NoControl, theader, 0, 1, port, 0, State_Params.DMXInBreak, artreply.OEM)
                                Dim dmxinmab As New ViewParameter(ControlFelder.NoControl, theader, 0, 2, port, 0, State_Params.DMXInMAB, artreply.OEM)
                                Dim dmxinmbb As New ViewParameter(ControlFelder.NoControl, theader, 0, 3, port, 0, State_Params.DMXInMBB, artreply.OEM)
                                Dim dmxinmbsl As New ViewParameter(ControlFelder.NoControl, theader, 0, 4, port, 0, State_Params.DMXInMBSL, artreply.OEM)
                                Dim dmxinstartcode As New ViewParameter(ControlFelder.NoControl, theader, 0, 5, port, 0, State_Params.DMXInStartcode, artreply.OEM)
                                Dim dmxinfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 6, port, 0, State_Params.DMXInFPS, artreply.OEM)
                                Dim dmxinprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 7, port, 0, State_Params.DMXInProtlen, artreply.OEM)
                            Else
                                Dim dmxinstartcode As New ViewParameter(ControlFelder.NoControl, theader, 0, 1, port, 0, State_Params.DMXInStartcode, artreply.OEM)
                                Dim dmxinfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 2, port, 0, State_Params.DMXInFPS, artreply.OEM)
                                Dim dmxinprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 3, port, 0, State_Params.DMXInProtlen, artreply.OEM)
                            End If
                        ElseIf (_typeofport.Equals("Out")) Then
                            ' An output port starts with DMXOutMode at index 0 and the
                            ' merge-source field at index 1.
                            Dim dmxoutmode As New ViewParameter(ControlFelder.Label, theader, 0, 0, port, 0, State_Params.DMXOutMode, artreply.OEM)
                            Select Case protver
                                Case 17 ' Version 1.4.0405
                                    Dim dmxoutmerge4sources As New ViewParameter(ControlFelder.Label, theader, 0, 1, port, 0, State_Params.DMXOutMergesrc17, artreply.OEM)
                                Case Else
                                    ' Index 2 is left unused. Each source then takes five indices:
                                    ' its label, then EthMAC, EthFramerate, EthProtlen and EthPri,
                                    ' with source index 0, 1, 2 or 3 for sources 1 to 4.
                                    Dim dmxoutmerge4sources As New ViewParameter(ControlFelder.Label, theader, 0, 1, port, 0, State_Params.DMXOutMergesrc, artreply.OEM)
                                    Dim dmxsource1 As New ViewParameter(ControlFelder.Label, theader, 0, 3, port, 0, State_Params.Source1, artreply.OEM)
                                    Dim dmxsource1ethmac As New ViewParameter(ControlFelder.Testbutton, theader, 0, 4, port, 0, State_Params.EthMAC, artreply.OEM)
                                    Dim dmxsource1ethfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 5, port, 0, State_Params.EthFramerate, artreply.OEM)
                                    Dim dmxsource1ethprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 6, port, 0, State_Params.EthProtlen, artreply.OEM)
                                    Dim dmxsource1ethpri As New ViewParameter(ControlFelder.NoControl, theader, 0, 7, port, 0, State_Params.EthPri, artreply.OEM)
                                    Dim dmxsource2 As New ViewParameter(ControlFelder.Label, theader, 0, 8, port, 0, State_Params.Source2, artreply.OEM)
                                    Dim dmxsource2ethmac As New ViewParameter(ControlFelder.Testbutton, theader, 0, 9, port, 1, State_Params.EthMAC, artreply.OEM)
                                    Dim dmxsource2ethfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 10, port, 1, State_Params.EthFramerate, artreply.OEM)
                                    Dim dmxsource2ethprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 11, port, 1, State_Params.EthProtlen, artreply.OEM)
                                    Dim dmxsource2ethpri As New ViewParameter(ControlFelder.NoControl, theader, 0, 12, port, 1, State_Params.EthPri, artreply.OEM)
                                    Dim dmxsource3 As New ViewParameter(ControlFelder.Label, theader, 0, 13, port, 0, State_Params.Source3, artreply.OEM)
                                    Dim dmxsource3ethmac As New ViewParameter(ControlFelder.Testbutton, theader, 0, 14, port, 2, State_Params.EthMAC, artreply.OEM)
                                    Dim dmxsource3ethfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 15, port, 2, State_Params.EthFramerate, artreply.OEM)
                                    Dim dmxsource3ethprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 16, port, 2, State_Params.EthProtlen, artreply.OEM)
                                    Dim dmxsource3ethpri As New ViewParameter(ControlFelder.NoControl, theader, 0, 17, port, 2, State_Params.EthPri, artreply.OEM)
                                    ' The OEM tested here stops after three sources, at index 17.
                                    ' Every other OEM adds a fourth group at indices 18 to 22.
                                    If Not (artreply.OEM = OEM.OemMasterPortRM) Then ' Wenn kein Masterport RM
                                        Dim dmxsource4 As New ViewParameter(ControlFelder.Label, theader, 0, 18, port, 0, State_Params.Source4, artreply.OEM)
                                        Dim dmxsource4ethmac As New ViewParameter(ControlFelder.Testbutton, theader, 0, 19, port, 3, State_Params.EthMAC, artreply.OEM)
                                        Dim dmxsource4ethfps As New ViewParameter(ControlFelder.NoControl, theader, 0, 20, port, 3, State_Params.EthFramerate, artreply.OEM)
                                        Dim dmxsource4ethprotlen As New ViewParameter(ControlFelder.NoControl, theader, 0, 21, port, 3, State_Params.EthProtlen, artreply.OEM)
                                        Dim dmxsource4ethpri As New ViewParameter(ControlFelder.NoControl, theader, 0, 22, port, 3, State_Params.EthPri, artreply.OEM)
                                    End If
                            End Select

                        End If
                        ' The two OEM values tested here get PBLabel, PBState and PBAnsp at
                        ' indices 0 to 2 of the middle panel.
                        If artreply.OEM = OEM.OemDaldarelMasterGate Or artreply.OEM = OEM.OemDaldarelRailController Then
                            Dim tailbuttonlabel As New ViewParameter(ControlFelder.Label, tmitte, 0, 0, port, 0, State_Params.PBLabel, artreply.OEM)
                            Dim tailbuttonstate As New ViewParameter(ControlFelder.Testbutton, tmitte, 0, 1, port, 0, State_Params.PBState, artreply.OEM)
                            Dim tailansp As New ViewParameter(ControlFelder.NoControl, tmitte, 0, 2, port, 0, State_Params.PBAnsp, artreply.OEM)
                        End If
                        ' Slider + DMX In/Out rest of MG
                        If artreply.OEM = OEM.OemDaldarelMasterGate Then
                            ' Only the first of those two OEMs fills indices 4 to 13 of the middle
                            ' panel, leaving index 3 unused, and indices 0 to 13 of the right
                            ' panel. The SLPoti fields use NumChart, and SLUsedreg, SLXKeys,
                            ' SLXDimIn and SLXDimOut use Chart.
                            Dim slidergraph As New ViewParameter(ControlFelder.Label, tmitte, 0, 4, port, 0, State_Params.SLLabel, artreply.OEM)
                            Dim slidertext_0 As New ViewParameter(ControlFelder.NoControl, tmitte, 0, 5, port, 0, State_Params.SLLastCue, artreply.OEM)
                            Dim sliderflags_0 As New ViewParameter(ControlFelder.NoControl, tmitte, 0, 6, port, 0, State_Params.SLFlags, artreply.OEM)
                            Dim sliderA As New ViewParameter(ControlFelder.NumChart, tmitte, 0, 7, port, 0, State_Params.SLPotiA, artreply.OEM)
                            Dim sliderB As New ViewParameter(ControlFelder.NumChart, tmitte, 0, 8, port, 0, State_Params.SLPotiB, artreply.OEM)
                            Dim sliderC As New ViewParameter(ControlFelder.NumChart, tmitte, 0, 9, port, 0, State_Params.SLPotiC, artreply.OEM)
                            Dim sliderD As New ViewParameter(ControlFelder.NumChart, tmitte, 0, 10, port, 0, State_Params.SLPotiD, artreply.OEM)
                            Dim slidersumme_0 As New ViewParameter(ControlFelder.NoControl, tmitte, 0, 11, port, 0, State_Params.SLSumme, artreply.OEM)
                            Dim sliderstatus_0 As New ViewParameter(ControlFelder.NoControl, tmitte, 0, 12, port, 0, State_Params.SLStatus, artreply.OEM)
                            Dim usedreg_0 As New ViewParameter(ControlFelder.Chart, tmitte, 0, 13, port, 0, State_Params.SLUsedreg, artreply.OEM)
                            ' Slider + DMX In/Out  blau  X
                            Dim sliderlabel As New ViewParameter(ControlFelder.Label, trechts, 0, 0, port, 0, State_Params.SLXLabel, artreply.OEM)
                            Dim slider_rest_Label As New ViewParameter(ControlFelder.NoControl, trechts, 0, 1, port, 0, State_Params.SLXMenucfgOutbuf, artreply.OEM)
                            Dim slider_rest_Text As New ViewParameter(ControlFelder.NoControl, trechts, 0, 2, port, 0, State_Params.SLXMenucfgSavemode, artreply.OEM)
                            Dim slider_rest_Flags As New ViewParameter(ControlFelder.NoControl, trechts, 0, 3, port, 0, State_Params.SLXMenucfgSavebuf, artreply.OEM)
                            Dim slider_rest_Pot_A As New ViewParameter(ControlFelder.NoControl, trechts, 0, 4, port, 0, State_Params.SLXMenucfgTimeIn, artreply.OEM)
                            Dim slider_rest_Pot_B As New ViewParameter(ControlFelder.NoControl, trechts, 0, 5, port, 0, State_Params.SLXMenucfgTimeOut, artreply.OEM)
                            Dim slider_rest_Pot_C As New ViewParameter(ControlFelder.NoControl, trechts, 0, 6, port, 0, State_Params.SLXMenucfgDimtimeIn, artreply.OEM)
                            Dim slider_rest_Pot_D As New ViewParameter(ControlFelder.NoControl, trechts, 0, 7, port, 0, State_Params.SLXMenucfgDimtimeOut, artreply.OEM)
                            Dim slider_s_keys As New ViewParameter(ControlFelder.NoControl, trechts, 0, 8, port, 0, State_Params.SLXSkeys, artreply.OEM)
                            Dim lastcues As New ViewParameter(ControlFelder.Chart, trechts, 0, 9, port, 0, State_Params.SLXKeys, artreply.OEM)
                            Dim dmxin As New ViewParameter(ControlFelder.Chart, trechts, 0, 10, port, 0, State_Params.SLXDimIn, artreply.OEM)
                            Dim dmxout As New ViewParameter(ControlFelder.Chart, trechts, 0, 11, port, 0, State_Params.SLXDimOut, artreply.OEM)
                            Dim pctrl As New ViewParameter(ControlFelder.NoControl, trechts, 0, 12, port, 0, State_Params.SLXPotctrl, artreply.OEM)
                            Dim potival5 As New ViewParameter(ControlFelder.NoControl, trechts, 0, 13, port, 0, State_Params.SLXPotival5, artreply.OEM)
                        End If
                        ' True is returned whenever the MAC matched, whatever OEM-specific fields
                        ' were added, and that ends Load's retry loop.
                        Return True
                    End If
                End If
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Periodically compares portbox with a fresh GetComboItems result. It adds new entries, and it
    ''' rebuilds the whole list when an existing entry has disappeared or the selection is no longer
    ''' offered.
    ''' </summary>
    Private Sub zeige_status_an_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zeige_status_an.Tick
        ' Skipped while the drop-down list is open, so the entries do not change while the user is
        ' choosing.
        If portbox.DroppedDown = True Then
            Exit Sub
        Else
            ' we get all possible items from the given board/sgv-file
            Dim portarray() As String = Nothing
            Dim inside_allstrings As Boolean = False
            Dim inside_items As Boolean = False
            ' Any exception while updating the title, such as a Nothing lssstate, ends this tick
            ' before the list is touched.
            Try
                If Mainform.Treeview1.SelectedNode.Parent IsNot Nothing Then
                    If Mainform.Treeview1.SelectedNode.Parent.Tag IsNot Nothing Then
                        Dim state_timestamp As Long = lssstate.timestamp
                        If Not state_timestamp = oldtimestamp Then
                            Me.Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname & " (" & state_timestamp.ToString & ")"
                            oldtimestamp = state_timestamp
                        End If
                    End If
                Else
                    If Mainform.Treeview1.SelectedNode.Tag IsNot Nothing Then
                        Dim state_timestamp As Long = lssstate.timestamp
                        If Not state_timestamp = oldtimestamp Then
                            Me.Text = My.Resources.Strings.Str_Statusansicht & "   " & artreply.Shortname & " (" & state_timestamp.ToString & ")"
                            oldtimestamp = state_timestamp
                        End If
                    End If
                End If
            Catch ex2 As Exception
                Exit Sub
            End Try

            Try
                portarray = GetComboItems()
            Catch nex1 As NullReferenceException
                CCoreHelper.DebugPrint("NullReferenceException 0xA0304: " & nex1.ToString)
                Mainform.MessagesToolStripMenuItem.PerformClick()
                zeige_status_an.Enabled = False
                Exit Sub
            Catch ex As Exception
                CCoreHelper.DebugPrint("Exception 0xA0305: " & ex.ToString)
                Mainform.MessagesToolStripMenuItem.PerformClick()
                zeige_status_an.Enabled = False
                Exit Sub
            End Try
            ' comparing the items in order to find new combinations  and adding them to ITEMS
            For i As Short = 0 To portarray.Length - 1
                ' portarray hat jetzt den aktuellen Stand (z. B. Port-Werte können sich geändert haben, Guertel wurde eingesteckt oder verschoben
                ' mal sehen ob "neuer" Port vorhanden ist.
                ' Falls ! schaun wa mal ob ein Port ausgesteckt wurde oder weggefallen ist.
                If portbox.SelectedItem = portarray.GetValue(i) Then inside_items = True

                ' For each listed entry, inside_allstrings becomes True when it equals new entry
                ' i. inside_items is forced False when that listed entry is absent from the whole
                ' new array. That check does not depend on i, so one vanished entry overrides a
                ' matching selection.
                For ii As Short = 0 To portbox.Items.Count - 1
                    If portbox.Items.Item(ii) = portarray.GetValue(i) Then
                        inside_allstrings = True
                    End If
                    Dim noporttakenout As Boolean = True
                    For iii As Short = 0 To portarray.Length - 1
                        If portbox.Items.Item(ii) = portarray.GetValue(iii) Then
                            noporttakenout = False
                        End If
                    Next
                    If noporttakenout = True Then inside_items = False
                Next

                ' New entries are added, and Sorted is set. From then on the list stays sorted and
                ' later Add calls, including the rebuild below, insert in sorted order.
                If inside_allstrings = False Then
                    ' neue Kombi gefunden 
                    portbox.Items.Add(portarray.GetValue(i))
                    portbox.Sorted = True
                Else
                    ' keine neue Kombination gefunden
                    inside_allstrings = False
                End If
            Next
            ' The list is rebuilt and its first entry selected, which fires
            ' portbox_SelectedValueChanged and rebuilds the panels. Example: "Port 1 A" and "Port
            ' 2 B" are listed, with "Port 2 B" selected, and the new array is "Port 1 A" and "Port
            ' 3 C". "Port 3 C" is added, "Port 2 B" has vanished, so this rebuild runs.
            If inside_items = False Then
                ' Anzeige Selectionbox neu füllen
                portbox.Items.Clear()
                For i As Short = 0 To portarray.Length - 1
                    portbox.Items.Add(portarray.GetValue(i))
                Next
                Try
                    ' With an empty new array, the loops above never run and inside_items stays
                    ' False. The list is cleared, Items(0) throws, and the selection becomes
                    ' Nothing.
                    portbox.SelectedItem = portbox.Items.Item(0)
                Catch ex As Exception
                    portbox.SelectedItem = Nothing
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the portbox entries from the reply fields, choosing the case by artreply.OEM. Entries
    ''' collect in a 16-slot buffer and are copied into an array of exactly counter elements. A
    ''' counter of 0 gives the zero-length array (0 To -1). Exceptions from the reply objects reach
    ''' Load and zeige_status_an_Tick, which both catch them.
    ''' </summary>
    Private Function GetComboItems() As String()
        ' No case adds more than 16 entries. The largest is the 16-port loop of the first case.
        Dim strarray(0 To 15) As String
        Dim counter As Short = 0
        Select Case artreply.OEM
            Case OEM.OemMasterPortRM ' MPRM
                Dim i As Short
                Try
                    For i = 0 To 15
                        If Not ((lssmprmreply.RMPort(i).Config) = 0) Then
                            ' Port numbers below 10 are zero-padded: i = 8 gives "Port 09" and i =
                            ' 9 gives "Port 10". This keeps text order equal to port order when
                            ' portbox sorts its entries.
                            If (i < 9) Then
                                strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort(i).Config.ToString
                            Else
                                strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort(i).Config.ToString
                            End If
                            counter += 1
                        End If
                    Next
                    Dim tmp(0 To counter - 1) As String
                    For j As Short = 0 To CShort(counter - 1)
                        tmp(j) = strarray(j)
                    Next
                    Return tmp
                Catch ex1 As NullReferenceException           ' Dateiversion in array-stil
                    Try
                        For i = 0 To 15
                            If Not ((lssmprmreply.RMPort_2(i).DMXConfig) = 0) Then
                                If (i < 9) Then
                                    strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort_2(i).DMXConfig.ToString
                                Else
                                    strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort_2(i).DMXConfig.ToString
                                End If
                                counter += 1
                            End If
                        Next
                        Dim tmp(0 To counter - 1) As String
                        For j As Short = 0 To CShort(counter - 1)
                            tmp(j) = strarray(j)
                        Next
                        Return tmp
                    Catch ex2 As Exception
                        For i = 0 To 15
                            If Not ((lssmprmreply.RMPort_Prot17(i).DMXConfig) = 0) Then
                                If (i < 9) Then
                                    strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort_Prot17(i).DMXConfig.ToString
                                Else
                                    strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort_Prot17(i).DMXConfig.ToString
                                End If
                                counter += 1
                            End If
                        Next
                        Dim tmp(0 To counter - 1) As String
                        For j As Short = 0 To CShort(counter - 1)
                            tmp(j) = strarray(j)
                        Next
                        Return tmp
                    End Try
                End Try
            Case OEM.OemDaldarelMasterGate  ' OEM MG
                ' Board_Revision 4 takes its ports from lssmprmreply, using the same fallback
                ' order. The last form, RMPort_Prot17_MG1, covers 10 ports. Either fallback ends
                ' in the shared copy after the inner Try.
                If Val(lssreply.Board_Revision) = 4 Then
                    Dim i As Short
                    Try
                        For i = 0 To 15
                            If Not ((lssmprmreply.RMPort(i).Config) = 0) Then
                                If (i < 9) Then
                                    strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort(i).Config.ToString
                                Else
                                    strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort(i).Config.ToString
                                End If
                                counter += 1
                            End If
                        Next
                        Dim tmp(0 To counter - 1) As String
                        For j As Short = 0 To CShort(counter - 1)
                            tmp(j) = strarray(j)
                        Next
                        Return tmp
                    Catch ex1 As NullReferenceException           ' Dateiversion in array-stil
                        Try
                            For i = 0 To 15
                                If Not ((lssmprmreply.RMPort_2(i).DMXConfig) = 0) Then
                                    If (i < 9) Then
                                        strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort_2(i).DMXConfig.ToString
                                    Else
                                        strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort_2(i).DMXConfig.ToString
                                    End If
                                    counter += 1
                                End If
                            Next
                        Catch ex2 As Exception
                            For i = 0 To 9
                                ' Only 10 entries are checked here, so the last one is "Port 10".
                                If Not ((lssmprmreply.RMPort_Prot17_MG1(i).DMXConfigMG1) = 0) Then
                                    If (i < 9) Then
                                        strarray(counter) = "Port 0" & (i + 1).ToString & "  " & lssmprmreply.RMPort_Prot17_MG1(i).DMXConfigMG1.ToString
                                    Else
                                        strarray(counter) = "Port " & (i + 1).ToString & "  " & lssmprmreply.RMPort_Prot17_MG1(i).DMXConfigMG1.ToString
                                    End If
                                    counter += 1
                                End If
                            Next i
                        End Try
                        Dim tmp(0 To counter - 1) As String
                        For j As Short = 0 To CShort(counter - 1)
                            tmp(j) = strarray(j)
                        Next
                        Return tmp
                    End Try
                    ' ############  Protver 142 start
                Else
                    ' Other revisions list the two inputs when their config is 1, and buffers 1 to
                    ' 8 when their config is 1 or 2. That gives at most 10 entries, named from
                    ' resource strings.
                    If lssreply.DMX_Input_1.valDMXInProp.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXin1 + "  " + lssreply.DMX_Input_1.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_2.valDMXInProp.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXin2 + "  " + lssreply.DMX_Input_2.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_1.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout1 + " " + lssreply.Buffer_1.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_1.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout1 + " " + lssreply.Buffer_1.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_2.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout2 + " " + lssreply.Buffer_2.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_2.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout2 + " " + lssreply.Buffer_2.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_3.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout3 + " " + lssreply.Buffer_3.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_3.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout3 + " " + lssreply.Buffer_3.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_4.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout4 + " " + lssreply.Buffer_4.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_4.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout4 + " " + lssreply.Buffer_4.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_5.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout5 + " " + lssreply.Buffer_5.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_5.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout5 + " " + lssreply.Buffer_5.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_6.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout6 + " " + lssreply.Buffer_6.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_6.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout6 + " " + lssreply.Buffer_6.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_7.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout7 + " " + lssreply.Buffer_7.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_7.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout7 + " " + lssreply.Buffer_7.Config.ToString
                        counter += 1
                    End If
                    If lssreply.Buffer_8.valBuffers.Config = 1 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout8 + " " + lssreply.Buffer_8.Config.ToString
                        counter += 1
                    ElseIf lssreply.Buffer_8.valBuffers.Config = 2 Then
                        strarray(counter) = My.Resources.Strings.Name_DMXout8 + " " + lssreply.Buffer_8.Config.ToString
                        counter += 1
                    End If
                    Dim tmp(0 To counter - 1) As String
                    For i As Short = 0 To counter - 1
                        tmp(i) = strarray(i)
                    Next
                    Return tmp
                End If
            Case OEM.OemDALDARELPowerDim  ' OEM Dim
                ' Each of ports 1 to 4 appears at most once. A non-zero input config wins, and the
                ' output is checked only when the input config is 0.
                If lssreply.DMX_Input_1.valDMXInProp.Config <> 0 Then
                    strarray(counter) = "Port 1 " + lssreply.DMX_Input_1.Config.ToString
                    counter += 1
                ElseIf lssreply.DMX_Output_1.valDMX_Outputs.Config <> 0 Then
                    strarray(counter) = "Port 1 " + lssreply.DMX_Output_1.Config.ToString
                    counter += 1
                End If
                If lssreply.DMX_Input_2.valDMXInProp.Config <> 0 Then
                    strarray(counter) = "Port 2 " + lssreply.DMX_Input_2.Config.ToString
                    counter += 1
                ElseIf lssreply.DMX_Output_2.valDMX_Outputs.Config <> 0 Then
                    strarray(counter) = "Port 2 " + lssreply.DMX_Output_2.Config.ToString
                    counter += 1
                End If
                If lssreply.DMX_Input_3.valDMXInProp.Config <> 0 Then
                    strarray(counter) = "Port 3 " + lssreply.DMX_Input_3.Config.ToString
                    counter += 1
                ElseIf lssreply.DMX_Output_3.valDMX_Outputs.Config <> 0 Then
                    strarray(counter) = "Port 3 " + lssreply.DMX_Output_3.Config.ToString
                    counter += 1
                End If
                If lssreply.DMX_Input_4.valDMXInProp.Config <> 0 Then
                    strarray(counter) = "Port 4 " + lssreply.DMX_Input_4.Config.ToString
                    counter += 1
                ElseIf lssreply.DMX_Output_4.valDMX_Outputs.Config <> 0 Then
                    strarray(counter) = "Port 4 " + lssreply.DMX_Output_4.Config.ToString
                    counter += 1
                End If
                Dim tmp(0 To counter - 1) As String
                For i As Short = 0 To counter - 1
                    tmp(i) = strarray(i)
                Next
                Return tmp
            Case OEM.OemMasterPortPs, OEM.OemMasterPort ' MP1CX MP2CX
                ' Board_Revision below 13 lists ports 1 to 8 with the same input-before-output
                ' rule.
                If Val(lssreply.Board_Revision) < 13 Then ' Revision 3.1a
                    If lssreply.DMX_Input_1.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 1 " + lssreply.DMX_Input_1.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_1.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 1 " + lssreply.DMX_Output_1.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_2.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 2 " + lssreply.DMX_Input_2.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_2.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 2 " + lssreply.DMX_Output_2.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_3.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 3 " + lssreply.DMX_Input_3.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_3.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 3 " + lssreply.DMX_Output_3.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_4.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 4 " + lssreply.DMX_Input_4.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_4.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 4 " + lssreply.DMX_Output_4.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_5.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 5 " + lssreply.DMX_Input_5.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_5.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 5 " + lssreply.DMX_Output_5.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_6.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 6 " + lssreply.DMX_Input_6.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_6.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 6 " + lssreply.DMX_Output_6.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_7.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 7 " + lssreply.DMX_Input_7.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_7.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 7 " + lssreply.DMX_Output_7.Config.ToString
                        counter += 1
                    End If
                    If lssreply.DMX_Input_8.valDMXInProp.Config <> 0 Then
                        strarray(counter) = "Port 8 " + lssreply.DMX_Input_8.Config.ToString
                        counter += 1
                    ElseIf lssreply.DMX_Output_8.valDMX_Outputs.Config <> 0 Then
                        strarray(counter) = "Port 8 " + lssreply.DMX_Output_8.Config.ToString
                        counter += 1
                    End If
                Else                                     ' MP1CX MP2CX
                    ' Higher revisions list each buffer whose config is non-zero. The entry is the
                    ' matching output's config text followed by the port digit, so the port number
                    ' ends the text instead of starting it.
                    If lssreply.Buffer_1.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_1.Config.ToString + " 1"
                        counter += 1
                    End If
                    If lssreply.Buffer_2.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_2.Config.ToString + " 2"
                        counter += 1
                    End If
                    If lssreply.Buffer_3.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_3.Config.ToString + " 3"
                        counter += 1
                    End If
                    If lssreply.Buffer_4.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_4.Config.ToString + " 4"
                        counter += 1
                    End If
                    If lssreply.Buffer_5.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_5.Config.ToString + " 5"
                        counter += 1
                    End If
                    If lssreply.Buffer_6.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_6.Config.ToString + " 6"
                        counter += 1
                    End If
                    If lssreply.Buffer_7.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_7.Config.ToString + " 7"
                        counter += 1
                    End If
                    If lssreply.Buffer_8.valBuffers.Config <> 0 Then
                        strarray(counter) = lssreply.DMX_Output_8.Config.ToString + " 8"
                        counter += 1
                    End If
                End If
                Dim tmp(0 To counter - 1) As String
                For i As Short = 0 To counter - 1
                    tmp(i) = strarray(i)
                Next
                Return tmp
            Case OEM.OemDaldarelRailController
                ' One entry for each buffer whose config is non-zero, made of Name_Buffer, the
                ' buffer number and the buffer's config.
                If lssreply.Buffer_1.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 1  " + lssreply.Buffer_1.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_2.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 2  " + lssreply.Buffer_2.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_3.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 3  " + lssreply.Buffer_3.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_4.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 4  " + lssreply.Buffer_4.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_5.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 5  " + lssreply.Buffer_5.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_6.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 6  " + lssreply.Buffer_6.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_7.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 7  " + lssreply.Buffer_7.Config.ToString
                    counter += 1
                End If
                If lssreply.Buffer_8.valBuffers.Config <> 0 Then
                    strarray(counter) = My.Resources.Strings.Name_Buffer + " 8  " + lssreply.Buffer_8.Config.ToString
                    counter += 1
                End If
                Dim tmp(0 To counter - 1) As String
                For i As Short = 0 To counter - 1
                    tmp(i) = strarray(i)
                Next
                Return tmp
            Case Else
                ' Any other OEM gets one placeholder entry, so portbox is not empty for it.
                Dim tmp(0) As String
                tmp(0) = "not available"
                Return tmp
        End Select
    End Function

    ''' <summary>
    ''' Closing or Disposed, whichever runs first, decrements messagelock once if Load raised it.
    ''' </summary>
    Private Sub Statusview2_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Both conditions must hold, so this form never lowers the counter below 0 and never
        ' lowers it twice.
        If lockgesetzt AndAlso Mainform.messagelock > 0 Then
            lockgesetzt = False
            Mainform.messagelock -= 1
            CCoreHelper.DebugPrint("Mainform.messagelock317a=" & Mainform.messagelock.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Closing a form raises Closing before any disposal, so a normal close usually does the
    ''' decrement here, and Disposed then finds lockgesetzt False.
    ''' </summary>
    Private Sub Statusview2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' synchronisieren mit Mainformdatenaktualisierung
        If lockgesetzt AndAlso Mainform.messagelock > 0 Then
            lockgesetzt = False
            Mainform.messagelock -= 1
            CCoreHelper.DebugPrint("Mainform.messagelock318a=" & Mainform.messagelock.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when Mainform.wine is True. It turns the percentage rows and columns of the layout
    ''' panels into absolute pixel sizes, taken from each panel's current Width or Height. The sizes
    ''' stay fixed until this runs again. Example: a TLP_Basis 900 pixels wide gets columns of
    ''' CInt(300.6) = 301 and CInt(599.4) = 599.
    ''' </summary>
    Public Sub Resize_Controls()
        If Mainform.wine Then
            With TLP_Basis
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 33.4! / 100!)
                .ColumnStyles(1).Width = CInt(.Width * 66.6! / 100!)
            End With
            With TLP_BasisLinks
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                ' The combo row of TLP_BasisLinks gets 6 % of the height and the port area 94 %.
                .RowStyles(0).Height = CInt(.Height * 6! / 100!)
                .RowStyles(1).Height = CInt(.Height * 94! / 100!)
            End With
            With TLP_Combo
                .ColumnStyles(0).SizeType = SizeType.Absolute
                ' A factor of 100 % fixes the single row and column at the panel's current size.
                .ColumnStyles(0).Width = CInt(.Width * 100! / 100!)
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 100! / 100!)
            End With

            With TLP_Diagramm
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 100! / 100!)
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 100! / 100!)
            End With

            With TLP_MGParams
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 50! / 100!)
                .ColumnStyles(1).Width = CInt(.Width * 50! / 100!)
            End With
            With TLP_MGParams_links
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 100! / 100!)
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 100! / 100!)
            End With
            With TLP_MGParams_rechts
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 100! / 100!)
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 100! / 100!)
            End With
            With TLP_Ports
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 100! / 100!)
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 100! / 100!)
            End With

            With TLP_Temp
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(2).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 13.5! / 100!)
                ' The middle row of TLP_Temp is fixed at 168 pixels, whatever the panel's height,
                ' while the outer rows take 13.5 % each.
                .RowStyles(1).Height = 168
                .RowStyles(2).Height = CInt(.Height * 13.5! / 100!)
            End With
            With TLP_TempBasis
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                ' The first row of TLP_TempBasis is fixed at 230 pixels and the second takes 56.7
                ' % of the height.
                .RowStyles(0).Height = 230
                .RowStyles(1).Height = CInt(.Height * 56.7! / 100!)
            End With
            With TLP_TempOben
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(2).SizeType = SizeType.Absolute
                ' Three columns take 33.3 %, 33.3 % and 33.4 % of the width, which adds up to the
                ' full width before rounding.
                .ColumnStyles(0).Width = CInt(.Width * 33.3! / 100!)
                .ColumnStyles(1).Width = CInt(.Width * 33.3! / 100!)
                .ColumnStyles(2).Width = CInt(.Width * 33.4! / 100!)
            End With
            With TLP_TempUnten
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                ' The lower temperature row splits 80 % and 20 %.
                .ColumnStyles(0).Width = CInt(.Width * 80! / 100!)
                .ColumnStyles(1).Width = CInt(.Width * 20! / 100!)
            End With

        End If
        ' Refresh repaints the form on every call, including when the Mainform.wine branch is
        ' skipped.
        Me.Refresh()
    End Sub

#End Region

End Class
