' Helpers for the main window. When wine is True, it converts the percentage layout of its table
' layout panels into absolute pixel sizes. It also chooses which Document-scope tabs the
' PropertyGrid shows for a selected reply object, and colors labels that display a given IPv4
' address. The other members are stateless helpers: big-endian integer readers over byte buffers,
' a dotted-quad check, a number formatter that turns commas into dots, a lookup from dimmer codes
' to text, and a builder for a 14-byte poll request with one variable byte. PaintInRed depends on
' AllControls and IsValidIPAddress; the other members do not call one another.
Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only when wine is True, each listed panel's rows or columns become absolute pixel sizes
    ''' computed from that panel's own current Height or Width. Within each panel the percentages
    ''' add up to 100. CInt rounds to the nearest integer, with halves going to the even value, so
    ''' the pixel total can differ from the panel size by a pixel or so. Every RowStyles or
    ''' ColumnStyles index used here must exist in the designer layout, or the indexer throws.
    ''' </summary>
    Public Sub Resize_Controls()
        If wine = True Then
            ' wieso Automatic
            With tlp_overall
                ' SizeType is switched to Absolute before the heights are written, so the Height
                ' values below count as pixels rather than as percentages.
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(2).SizeType = SizeType.Absolute
                ' Example: a panel 600 pixels high gets rows of CInt(20.34) = 20, CInt(550.86) =
                ' 551 and CInt(28.8) = 29 pixels, which total 600.
                .RowStyles(0).Height = CInt(.Height * 3.39F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 91.81F / 100.0F)
                .RowStyles(2).Height = CInt(.Height * 4.8F / 100.0F)
            End With
            With tlp_Main
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                ' Example: a width of 1000 gives columns of 390 and 610 pixels.
                .ColumnStyles(0).Width = CInt(.Width * 39.0F / 100.0F)
                .ColumnStyles(1).Width = CInt(.Width * 61.0F / 100.0F)
            End With
            With tlp_Mainleft
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(2).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 4.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 65.0F / 100.0F)
                .RowStyles(2).Height = CInt(.Height * 31.0F / 100.0F)
            End With
            With tlp_Treeview_Buttons
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 80.0F / 100.0F)
                .ColumnStyles(1).Width = CInt(.Width * 20.0F / 100.0F)
            End With
            With tlp_Treeview_State
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(2).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 5.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 70.0F / 100.0F)
                .RowStyles(2).Height = CInt(.Height * 25.0F / 100.0F)
            End With
            With tlp_Up_Down
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 35.0F / 100.0F)
                .ColumnStyles(1).Width = CInt(.Width * 65.0F / 100.0F)
            End With

            With tlp_Choices
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 50.0F / 100.0F)
                .ColumnStyles(1).Width = CInt(.Width * 50.0F / 100.0F)
            End With
            ' Ten equal rows. At a height of 305, each row gets CInt(30.5) = 30 pixels because
            ' halves round to even, so the rows total 300 and 5 pixels go unassigned.
            With tlp_Buttons
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(2).SizeType = SizeType.Absolute
                .RowStyles(3).SizeType = SizeType.Absolute
                .RowStyles(4).SizeType = SizeType.Absolute
                .RowStyles(5).SizeType = SizeType.Absolute
                .RowStyles(6).SizeType = SizeType.Absolute
                .RowStyles(7).SizeType = SizeType.Absolute
                .RowStyles(8).SizeType = SizeType.Absolute
                .RowStyles(9).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(2).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(3).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(4).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(5).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(6).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(7).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(8).Height = CInt(.Height * 10.0F / 100.0F)
                .RowStyles(9).Height = CInt(.Height * 10.0F / 100.0F)
            End With
            ' Seven columns split 19, 22 and 15 percent, then four columns of 11 percent each.
            With tlp_Status
                .ColumnStyles(0).SizeType = SizeType.Absolute
                .ColumnStyles(1).SizeType = SizeType.Absolute
                .ColumnStyles(2).SizeType = SizeType.Absolute
                .ColumnStyles(3).SizeType = SizeType.Absolute
                .ColumnStyles(4).SizeType = SizeType.Absolute
                .ColumnStyles(5).SizeType = SizeType.Absolute
                .ColumnStyles(6).SizeType = SizeType.Absolute
                .ColumnStyles(0).Width = CInt(.Width * 19.0F / 100.0F)
                .ColumnStyles(1).Width = CInt(.Width * 22.0F / 100.0F)
                .ColumnStyles(2).Width = CInt(.Width * 15.0F / 100.0F)
                .ColumnStyles(3).Width = CInt(.Width * 11.0F / 100.0F)
                .ColumnStyles(4).Width = CInt(.Width * 11.0F / 100.0F)
                .ColumnStyles(5).Width = CInt(.Width * 11.0F / 100.0F)
                .ColumnStyles(6).Width = CInt(.Width * 11.0F / 100.0F)
            End With
            With tlp_IP1
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 40.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 60.0F / 100.0F)
            End With
            ' tlp_IP2 to tlp_IP4 split their two rows evenly, whereas tlp_IP1 uses 40/60.
            With tlp_IP2
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 50.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 50.0F / 100.0F)
            End With
            With tlp_IP3
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 50.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 50.0F / 100.0F)
            End With
            With tlp_IP4
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 50.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 50.0F / 100.0F)
            End With
            With tlp_IP4
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 50.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 50.0F / 100.0F)
            End With
            ' tlp_aktiv and tlp_inaktiv use the same 60/40 row split.
            With tlp_aktiv
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 60.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 40.0F / 100.0F)
            End With
            With tlp_inaktiv
                .RowStyles(0).SizeType = SizeType.Absolute
                .RowStyles(1).SizeType = SizeType.Absolute
                .RowStyles(0).Height = CInt(.Height * 60.0F / 100.0F)
                .RowStyles(1).Height = CInt(.Height * 40.0F / 100.0F)
            End With
        End If
        ' Refresh runs whether or not wine is True, so every call repaints the form and its child
        ' controls.
        Refresh()
    End Sub
    ''' <summary>
    ''' Reads four bytes starting at index as a big-endian unsigned value on any host. BitConverter
    ''' reads in host byte order, so the copy is reversed only on little-endian hosts. Example:
    ''' bytes 00 00 01 02 give 258. Array.Copy throws when fewer than four bytes remain after index,
    ''' and because index is a Short the highest reachable offset is 32767.
    ''' </summary>
    Public Shared Function MakeInt32(ByVal daten() As Byte, ByVal index As Short) As UInt32
        Dim DWordArray(3) As Byte
        ' Copying into a local array means the reversal never changes daten itself.
        Array.Copy(daten, index, DWordArray, 0, 4)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(DWordArray)
        End If
        Return BitConverter.ToUInt32(DWordArray, 0)
    End Function
    ''' <summary>
    ''' Does the same big-endian read for two bytes. The unsigned 16-bit result is widened to
    ''' Integer, so it ranges from 0 to 65535; for example, bytes 01 00 give 256.
    ''' </summary>
    Public Shared Function MakeInt16(ByVal daten() As Byte, ByVal index As Short) As Integer
        Dim DWordArray(1) As Byte
        Array.Copy(daten, index, DWordArray, 0, 2)
        If BitConverter.IsLittleEndian Then
            Array.Reverse(DWordArray)
        End If
        Return BitConverter.ToUInt16(DWordArray, 0)
    End Function
    ''' <summary>
    ''' Select Case True runs only the first branch whose TypeOf test matches. Only Document-scope
    ''' tabs are cleared or added, so tabs of any other scope stay in the grid.
    ''' </summary>
    Public Sub Manage_Tabs(ByVal _Outprot As Object)
        Select Case True
            Case TypeOf _Outprot Is Protocol.ArtReply
                ' Every branch first clears the Document-scope tabs, so tabs from the previously
                ' selected device never add up. ArtReply, DALDARELDimReply and unknown objects end up
                ' with no document tabs at all.
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
            Case TypeOf _Outprot Is Protocol.DALDARELReply
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
                ' _Outprot is typed As Object, so oem is resolved at run time and must exist on
                ' the DALDARELReply instance. An OEM value not listed here leaves the grid with no
                ' document tabs.
                Select Case _Outprot.oem
                    ' Within this inner Select, the Case values are tested from the top, and only
                    ' the first equal value adds its set of tab types.
                    Case Protocol.OEM.OemDaldarelMasterGate
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.ProfibusTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.SLXTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterPortRM
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterPort
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterPortPs
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.PSUTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemDaldarelRailController
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterSwitch
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterDmxV
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.ViewTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemMasterPortRM
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Protocol.OEM.OemDALDARELPowerDim
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RoutingTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.EthernetTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.OptionenTab), System.ComponentModel.PropertyTabScope.Document)
                        PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.DMXTab), System.ComponentModel.PropertyTabScope.Document)
                    Case Else
                End Select
            ' LSSRCReply objects always get the same four tabs, without any OEM check.
            Case TypeOf _Outprot Is Protocol.LSSRCReply
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RangierungTab), System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.ParameterTab), System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.LichtTab), System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.ProfibusTabRC), System.ComponentModel.PropertyTabScope.Document)
            Case TypeOf _Outprot Is Protocol.DALDARELDimReply
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
            ' LSSMPRMReply objects get three fixed tabs, again without an OEM check.
            Case TypeOf _Outprot Is Protocol.LSSMPRMReply
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RMMergeTab), System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RMTimeoutTab), System.ComponentModel.PropertyTabScope.Document)
                PropertyGrid1.PropertyTabs.AddTabType(GetType(Protocol.RMProtlenTab), System.ComponentModel.PropertyTabScope.Document)
            Case Else
                PropertyGrid1.PropertyTabs.Clear(System.ComponentModel.PropertyTabScope.Document)
        End Select
    End Sub
    ''' <summary>
    ''' Colors maroon every label whose text is a dotted-quad address equal to ip, with both sides
    ''' first passed through prepare_to_parse. Labels that do not match keep whatever color they
    ''' had, so a highlight set here stays until other code changes it.
    ''' </summary>
    Private Sub PaintInRed(ByVal ip As String)
        Dim ctrl As Control
        ' AllControls walks the form and every nested container, so labels placed inside the
        ' table layout panels are visited too.
        For Each ctrl In AllControls(Me)
            If TypeOf (ctrl) Is Label Then
                ' IsValidIPAddress is checked first, so prepare_to_parse only receives label text
                ' made of four dot-separated byte values; non-label controls are skipped even
                ' earlier.
                If IsValidIPAddress(ctrl.Text) Then
                    If Helper.CCoreHelper.prepare_to_parse(ctrl.Text).Equals(Helper.CCoreHelper.prepare_to_parse(ip)) Then
                        ctrl.ForeColor = Color.Maroon
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects controls depth-first: each child is added before its own descendants, and the
    ''' parent passed in is not part of the result. Each recursion level builds its own list, which
    ''' is then merged into the caller's list.
    ''' </summary>
    Private Function AllControls(ByVal parent As Control) As System.Collections.Generic.List(Of Control)
        Dim result As New System.Collections.Generic.List(Of Control)
        For Each child As Control In parent.Controls
            result.Add(child)
            result.AddRange(AllControls(child))
        Next
        Return result
    End Function
    Public Function IsValidIPAddress(ByVal Address As String) As Boolean
        ' The length difference equals the number of dots, and requiring exactly three guarantees
        ' that Split below returns exactly four parts.
        If (Address.Length - Address.Replace(".", "").Length) <> 3 Then Return False
        Dim Temp As String() = Address.Split("."c)
        For Each TempByte As String In Temp
            ' The parsed value is discarded; only whether the parse succeeds matters.
            If Not Byte.TryParse(TempByte, 0) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns the number's current-culture text with commas turned into dots, and appends .0 when
    ''' there is no fractional part. Example: under a comma-decimal culture, 2.5 prints as 2,5,
    ''' which splits into two parts and returns 2.5. The value 3 prints as 3, which is one part, and
    ''' returns 3.0.
    ''' </summary>
    Public Function NormSingle(ByVal input As Double) As String
        Dim output As String = input.ToString
        If output.Split(CChar(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)).Length = 2 Then
            Return output.Replace(",", ".")
        Else
            ' Only the text before the first separator is kept here; commas are then replaced and
            ' .0 is appended.
            Return output.Split(CChar(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))(0).Replace(",", ".") & ".0"
        End If
    End Function

    ''' <summary>
    ''' Val takes the leading numeric part of instr and returns 0 when there is none. CInt then
    ''' converts that value and throws OverflowException outside the Integer range. The result of
    ''' Hexxxx is matched against four-character codes, and any code not listed returns an empty
    ''' string.
    ''' </summary>
    Public Function Get_Dimmertype_String(ByVal instr As String) As String
        Select Case Hexxxx(CInt(Val(instr)))
            Case "0000"
                Return "1 x 2.5kW"
            Case "0001"
                Return "1 x 3kW"
            Case "0041"
                Return "1 x 5kW"
            Case "0003"
                Return "2 x 3kW"
            Case "0043"
                Return "2 x 3kW, 1 x 5kW"
            Case "00C3"
                Return "2 x 5kW"
            Case "000F"
                Return "4 x 3kW"
            Case "00CF"
                Return "4 x 3kW, 2 x 5kW"
            Case "03CF"
                Return "4 x 5kW"
            Case "003F"
                Return "6 x 3kW"
            Case "01FF"
                Return "6 x 3kW, 3 x 5kW"
            Case "0FFF"
                Return "6 x 5kW"
            Case "103F"
                Return "WM 6x"
            Case "1FFF"
                Return "WM 12x"
            Case "203F"
                Return "WM 18x"
            Case "2FFF"
                Return "WM 24x"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Builds a new 14-byte request on each call from a fixed template, so callers may change the
    ''' returned array without affecting later calls; only byte 12 varies. A _dodiag equal to
    ''' IPAddress.None counts as unset, and a _dodiag of Nothing throws on Equals.
    ''' </summary>
    Public Function Pollbytes(ByVal t2me As Boolean, ByVal _dodiag As System.Net.IPAddress) As Byte()
        Dim _geraddbyte As Byte() = {&H41, &H72, &H74, &H2D, &H4E, &H65, &H74, 0, 0, &H20, 0, &HE, &H2, 0}
        ' The four branches cover every combination: t2me with a set _dodiag gives &H0F, t2me
        ' alone gives &H03, _dodiag alone gives &H0E, and neither gives &H02. In bit terms, the
        ' base &H02 gains bit 0 from t2me and &H0C from a set _dodiag.
        If t2me And Not _dodiag.Equals(System.Net.IPAddress.None) Then
            _geraddbyte(12) = &HF
        ElseIf t2me And _dodiag.Equals(System.Net.IPAddress.None) Then
            _geraddbyte(12) = &H3
        ElseIf Not t2me And Not _dodiag.Equals(System.Net.IPAddress.None) Then
            _geraddbyte(12) = &HE
        Else
            _geraddbyte(12) = &H2
        End If
        Return _geraddbyte
    End Function
End Class
