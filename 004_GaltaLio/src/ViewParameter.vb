' Builds one row of a device status grid and keeps it refreshed: a gray panel with a name label, a
' small unit label and one or two value labels showing a single DMX, Ethernet, Profibus or SLX/SL
' state field. The constructor places the panel in a parent control, reads the network protocol
' from the tree view's selected device node, and takes the port's state object from the shared
' state held by Mainform. A 100 ms timer then re-reads Mainform.AktStateProt and calls
' Update_labels. A 250 ms timer advances the scroll offset that Laufschrift uses for texts longer
' than 20 characters. Both timers run only while the panel has a parent, and they are disposed
' together with the panel.
Imports GaltaLio.Protocol
Imports GaltaLio.Helper

''' <summary>
''' Members of the state object held in the Object field are resolved by late binding, so a member
''' the actual state type lacks throws only when Update_labels reaches it at run time.
''' </summary>
Friend Class ViewParameter
    ''' <summary>
    ''' Refresh timer, 100 ms; each Tick re-reads the shared state and rewrites the labels through
    ''' OnTimedEvent.
    ''' </summary>
    Private WithEvents jetzt As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Scroll timer, 250 ms; each Tick only advances laufschrift_index, and the new offset shows up
    ''' on the next refresh.
    ''' </summary>
    Private WithEvents laufschrifttimer As New System.Windows.Forms.Timer

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' One-based port number; the state arrays are indexed with _port - 1, so port 1 reads element
    ''' 0.
    ''' </summary>
    Private _port As Integer
    ''' <summary>
    ''' Chooses which field the row shows and its label text; every refresh passes it to
    ''' Update_labels.
    ''' </summary>
    Private _type As State_Params
    ''' <summary>
    ''' Source index used with the per-source Ethernet arrays and to pick Eth_MAC0 to Eth_MAC3
    ''' (values 0 to 3).
    ''' </summary>
    Private _src As Integer
    Private _oem As OEM

    Private pn As New Panel
    Private LB_name As New Label
    Private LB_mult As New Label
    Private Value As New Label
    Private Value2 As New Label
    ''' <summary>
    ''' Captured when the object is built; OnTimedEvent replaces it with the current shared state on
    ''' every tick, and the Profibus/SLX/SL rows read it directly rather than the per-port state.
    ''' </summary>
    Private lssstate As DALDARELState = Mainform.AktStateProt
    Private lssreply As DALDARELReply
    Private mprmreply As LSSMPRMReply
    ''' <summary>
    ''' Protocol byte from the device node's reply; when the lookup fails it stays 0, and the EthMAC
    ''' row compares it with Nwprot.ArtNet to choose between showing a MAC and an IP.
    ''' </summary>
    Private nwprot As Byte

    ''' <summary>
    ''' Per-port state object, typed as Object so one row type can serve several state classes
    ''' through late binding; it is filled once in the constructor and read by the public status
    ''' properties.
    ''' </summary>
    Private states As Object
    ''' <summary>
    ''' Becomes True only when the constructor gets to the end; every early Exit Sub leaves it
    ''' False.
    ''' </summary>
    Private _running As Boolean

    'reuse variables
    Private TimeUnit As String() = New String() {"µs", "ms", "s"}
    'Laufschrift
    Private laufschrift_index As Int16 = 0
    ''' <summary>
    ''' Upper bound of the scroll offset; Laufschrift resets it to the text length plus 5 on each
    ''' call.
    ''' </summary>
    Private laufschrift_index_max As Int16 = 25


    ''' <summary>
    ''' Field initializers, including actunivs at the end of the class, run before this body, so the
    ''' array already exists for the first Update_labels call. Order: protocol lookup, state fetch,
    ''' panel and labels, first fill, styling, then timers. A failed state fetch exits before
    ''' anything is added to cntrl. A failed first fill exits after the panel is already in cntrl
    ''' but before the timers start.
    ''' </summary>
    Sub New(ByVal pn_type As Int16, ByVal cntrl As Control, ByVal x As Int32, ByVal y As Int32, ByVal port As Int32, ByVal src As Int32, ByVal type As State_Params, ByVal oem As OEM)
        _port = port
        _type = type
        _src = src
        _oem = oem
        components = New System.ComponentModel.Container
        ' Reading SelectedNode.Parent is outside both Try blocks, so a node must be selected. A
        ' child node takes the reply from its parent's first child; a top-level node uses its own
        ' first child. Only a NullReferenceException is caught here, so a Tag of another type
        ' still throws out of the constructor.
        If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then
            Try
                lssreply = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply)
                nwprot = CType(lssreply.NWProt, Byte)
            Catch ex As System.NullReferenceException
                CCoreHelper.DebugPrint("If Mainform.TreeView1.SelectedNode.Parent IsNot Nothing Then: " + ex.ToString)
            End Try
        Else
            Try
                lssreply = CType(Mainform.TreeView1.SelectedNode.Nodes(0).Tag, DALDARELReply)
                nwprot = CType(lssreply.NWProt, Byte)
            Catch ex As NullReferenceException
                CCoreHelper.DebugPrint("Else im ViewParameter.new: " + ex.ToString)
            End Try
        End If




        ' Takes the port's entry from DMX_State; a bad port number or missing state ends
        ' construction here, before the panel exists, and Running stays False.
        Try
            states = lssstate.DMX_State(_port - 1)
        Catch ex As IndexOutOfRangeException
            CCoreHelper.DebugPrint("IndexOutOfRangeException : 0x1649944267 " + ex.ToString)
            Exit Sub
        Catch ex As Exception
            CCoreHelper.DebugPrint("IndexOutOfRangeException : 0x1649944301 " + ex.ToString)
            Exit Sub
        End Try

        pn.Name = "pn"
        pn.Size = New Size(235, 20)
        ' Grid placement: columns are 236 px apart and rows 21 px apart, with an offset of 10,1.
        ' For example, x = 1 and y = 2 gives the location (246, 43).
        pn.Location = New Point(10 + (x * 236), 1 + y * 21)
        cntrl.Controls.Add(pn)
        pn.Visible = True

        LB_name.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
        LB_name.Size = New Size(79, 20)
        LB_name.Location = New Point(0, 0)
        LB_name.TextAlign = ContentAlignment.MiddleLeft

        ' First fill, done before the timers start so the row is not blank for the first 100 ms;
        ' if it throws, construction stops and LB_name is never added to the panel.
        Try
            Update_labels(_type, states, actunivs)
        Catch ex As Exception
            Exit Sub
        End Try
        pn.Controls.Add(LB_name)

        LB_mult.Size = New Size(22, 20)
        LB_mult.Font = New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Point)
        LB_mult.Location = New Point(79, 0)
        LB_mult.TextAlign = ContentAlignment.BottomRight
        pn.Controls.Add(LB_mult)

        ' Type 3 stacks two 11-px value labels at y 0 and y 8 for rows that show 32 bits as two
        ' lines of 16; all other types use one 18-px value label.
        If pn_type = 3 Then
            Value.Size = New Size(132, 11)
            Value.Location = New Point(102, 0)
            Value.TextAlign = ContentAlignment.MiddleRight
            Value.Margin = New Padding(0)
            Value2.Size = New Size(132, 11)
            Value2.Location = New Point(102, 8)
            Value2.TextAlign = ContentAlignment.MiddleRight
            Value2.Margin = New Padding(0)

            pn.Controls.Add(Value)
            pn.Controls.Add(Value2)
        ElseIf pn_type = 4 Then
            Value.Size = New Size(132, 18)
            Value.Location = New Point(102, 1)
            Value.TextAlign = ContentAlignment.MiddleRight
            pn.Controls.Add(Value)
        Else
            Value.Size = New Size(132, 18)
            Value.Location = New Point(102, 1)
            Value.TextAlign = ContentAlignment.MiddleRight
            pn.Controls.Add(Value)
        End If

        ' Colors and fonts encode the row kind: blue header-style values for labels (0, 3, 4),
        ' light gray for read-only values (1) and white for an input look (2). Any other pn_type
        ' keeps the default look.
        Select Case pn_type
            Case 0  'Kategorie-Label
                pn.BackColor = Color.Gray
                Value.Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                Value.ForeColor = Color.White
                Value.BackColor = Color.Blue
            Case 4  'Update Label
                pn.BackColor = Color.Gray
                Value.Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
                Value.ForeColor = Color.White
                Value.BackColor = Color.Blue

            Case 3 'mehrzeiliges Label
                pn.BackColor = Color.Gray
                Value.Font = New Font("Arial", 7, FontStyle.Bold, GraphicsUnit.Point)
                Value.ForeColor = Color.White
                Value.BackColor = Color.Blue
                Value2.Font = New Font("Arial", 7, FontStyle.Bold, GraphicsUnit.Point)
                Value2.ForeColor = Color.White
                Value2.BackColor = Color.Blue
            Case 1  'ist nicht editierbares Label
                pn.BackColor = Color.LightGray
                Value.Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                Value.ForeColor = Color.Black
                Value.BackColor = Color.LightGray

            Case 2 'Eingabefeld
                pn.BackColor = Color.Gray
                Value.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
                Value.ForeColor = Color.Black
                Value.BackColor = Color.White
        End Select
        ' The timers are declared WithEvents but have no Handles clauses, so these AddHandler
        ' calls are the only hookups; the ticks arrive on the UI thread, so the label writes need
        ' no marshalling.
        AddHandler jetzt.Tick, AddressOf OnTimedEvent
        AddHandler laufschrifttimer.Tick, AddressOf OnLaufschriftEvent

        jetzt.Interval = 100
        jetzt.Enabled = True
        laufschrifttimer.Interval = 250
        laufschrifttimer.Enabled = True

        ' Ties the timers' lifetime to the panel: they pause while the panel has no parent and are
        ' disposed with it, so a removed row stops polling the shared state.
        AddHandler pn.ParentChanged, AddressOf OnPanelParentChanged
        AddHandler pn.Disposed, AddressOf OnPanelDisposed

        _running = True
    End Sub

#Region "xxx"


    ''' <summary>
    ''' True when either the DMX input or output mode is nonzero, meaning the port is active in some
    ''' direction.
    ''' </summary>
    Public ReadOnly Property _On() As Boolean
        Get
            If states.DMXInMode > 0 Then
                Return True
            ElseIf states.DMXOutMode > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' An address counts as present when any of the first four bytes of Eth_MAC0 is nonzero; IPSrc2
    ''' to IPSrc4 do the same for Eth_MAC1 to Eth_MAC3.
    ''' </summary>
    Public ReadOnly Property IPSrc1() As Boolean
        Get
            Return GetStatus(states.Eth_MAC0)
        End Get
    End Property
    Public ReadOnly Property IPSrc2() As Boolean
        Get
            Return GetStatus(states.Eth_MAC1)
        End Get
    End Property
    Public ReadOnly Property IPSrc3() As Boolean
        Get
            Return GetStatus(states.Eth_MAC2)
        End Get
    End Property
    Public ReadOnly Property IPSrc4() As Boolean
        Get
            Return GetStatus(states.Eth_MAC3)
        End Get
    End Property
    ''' <summary>
    ''' Stricter than IPSrc1: all six bytes must be nonzero. The non-short-circuit And evaluates
    ''' every byte even after one has failed.
    ''' </summary>
    Public ReadOnly Property MACSrc1() As Boolean
        Get
            If states.Eth_MAC0(0) > 0 And states.Eth_MAC0(1) > 0 And states.Eth_MAC0(2) > 0 And states.Eth_MAC0(3) > 0 And states.Eth_MAC0(4) > 0 And states.Eth_MAC0(5) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property MACSrc2() As Boolean
        Get

            If states.Eth_MAC1(0) > 0 And states.Eth_MAC1(1) > 0 And states.Eth_MAC1(2) > 0 And states.Eth_MAC1(3) > 0 And states.Eth_MAC1(4) > 0 And states.Eth_MAC1(5) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property MACSrc3() As Boolean
        Get
            If states.Eth_MAC2(0) > 0 And states.Eth_MAC2(1) > 0 And states.Eth_MAC2(2) > 0 And states.Eth_MAC2(3) > 0 And states.Eth_MAC2(4) > 0 And states.Eth_MAC2(5) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property MACSrc4() As Boolean
        Get
            If states.Eth_MAC3(0) > 0 And states.Eth_MAC3(1) > 0 And states.Eth_MAC3(2) > 0 And states.Eth_MAC3(3) > 0 And states.Eth_MAC3(4) > 0 And states.Eth_MAC3(5) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Turns a merge-source bit mask into a comma-separated list of source names. The layout of the
    ''' names depends on both the OEM and _type. Each bit i is tested with (wert And 2^i) &gt;&gt; i
    ''' into a 0/1 array: 16 entries for DMXOutMergesrc, 32 for DMXOutMergesrc17. For any other type
    ''' both arrays stay all zero, so the result is "off".
    ''' </summary>
    Private Function GetMergeString(ByVal oem As OEM, ByVal wert As Object, ByVal actunivs As Int32()) As String
        Dim str As String = ""
        Dim bytes As Byte() = New Byte(15) {}
        Dim bytes32 As Byte() = New Byte(31) {}
        ' A mask that cannot be evaluated bit by bit makes the method return the fixed text of the
        ' Catch at once, without going through the name mapping below.
        Try
            If _type = State_Params.DMXOutMergesrc17 Then
                For i As Int16 = 0 To 31
                    bytes32(i) = CByte((wert And 2 ^ i) >> (i))
                Next
            ElseIf _type = State_Params.DMXOutMergesrc Then
                For i As Int16 = 0 To 15
                    bytes(i) = CByte((wert And 2 ^ i) >> (i))
                Next
            Else

            End If
        Catch
            Return "Off, "
        End Try
        Select Case oem
            ' Example for DMXOutMergesrc: wert = 5 sets bits 0 and 2, which builds "P1, P3, "; the
            ' final trim turns it into "P1, P3".
            Case OEM.OemMasterPortRM
                If _type = State_Params.DMXOutMergesrc Then
                    If bytes(0) = 1 Then str += "P1, "
                    If bytes(1) = 1 Then str += "P2, "
                    If bytes(2) = 1 Then str += "P3, "
                    If bytes(3) = 1 Then str += "P4, "
                    If bytes(4) = 1 Then str += "P5, "
                    If bytes(5) = 1 Then str += "P6, "
                    If bytes(6) = 1 Then str += "P7, "
                    If bytes(7) = 1 Then str += "P8, "
                    If bytes(8) = 1 Then str += "P9, "
                    If bytes(9) = 1 Then str += "P10, "
                    If bytes(10) = 1 Then str += "P11, "
                    If bytes(11) = 1 Then str += "P12, "
                    If bytes(12) = 1 Then str += "P13, "
                    If bytes(13) = 1 Then str += "Eth1, "
                    If bytes(14) = 1 Then str += "Eth2, "
                    If bytes(15) = 1 Then str += "Eth3, "
                ElseIf _type = State_Params.DMXOutMergesrc17 Then
                    ' The 32-bit layout repeats the port names for bits 0 to 12. Bit 15 adds
                    ' nothing, and bits 16 to 31 each name a universe taken from actunivs at bit -
                    ' 16, so bit 18 prints actunivs(2).
                    If bytes32(0) = 1 Then str += "P1, "
                    If bytes32(1) = 1 Then str += "P2, "
                    If bytes32(2) = 1 Then str += "P3, "
                    If bytes32(3) = 1 Then str += "P4, "
                    If bytes32(4) = 1 Then str += "P5, "
                    If bytes32(5) = 1 Then str += "P6, "
                    If bytes32(6) = 1 Then str += "P7, "
                    If bytes32(7) = 1 Then str += "P8, "
                    If bytes32(8) = 1 Then str += "P9, "
                    If bytes32(9) = 1 Then str += "P10, "
                    If bytes32(10) = 1 Then str += "P11, "
                    If bytes32(11) = 1 Then str += "P12, "
                    If bytes32(12) = 1 Then str += "P13, "
                    If bytes32(13) = 1 Then str += "PB, "
                    If bytes32(14) = 1 Then str += "SLX, "
                    If bytes32(15) = 1 Then str += "" 'future
                    '20110425 werte der register seit firmware 2.25/2.35
                    If bytes32(16) = 1 Then str += "Univ " + actunivs(0).ToString + ", " 'actunivs aktualisieren
                    If bytes32(17) = 1 Then str += "Univ " + actunivs(1).ToString + ", "
                    If bytes32(18) = 1 Then str += "Univ " + actunivs(2).ToString + ", "
                    If bytes32(19) = 1 Then str += "Univ " + actunivs(3).ToString + ", "
                    If bytes32(20) = 1 Then str += "Univ " + actunivs(4).ToString + ", "
                    If bytes32(21) = 1 Then str += "Univ " + actunivs(5).ToString + ", "
                    If bytes32(22) = 1 Then str += "Univ " + actunivs(6).ToString + ", "
                    If bytes32(23) = 1 Then str += "Univ " + actunivs(7).ToString + ", "
                    If bytes32(24) = 1 Then str += "Univ " + actunivs(8).ToString + ", "
                    If bytes32(25) = 1 Then str += "Univ " + actunivs(9).ToString + ", "
                    If bytes32(26) = 1 Then str += "Univ " + actunivs(10).ToString + ", "
                    If bytes32(27) = 1 Then str += "Univ " + actunivs(11).ToString + ", "
                    If bytes32(28) = 1 Then str += "Univ " + actunivs(12).ToString + ", "
                    If bytes32(29) = 1 Then str += "Univ " + actunivs(13).ToString + ", "
                    If bytes32(30) = 1 Then str += "Univ " + actunivs(14).ToString + ", "
                    If bytes32(31) = 1 Then str += "Univ " + actunivs(15).ToString + ", "
                Else

                End If

            Case OEM.OemDaldarelMasterGate
                ' Master gate and rail controller read bits 0, 1, 6 and 7 as a pattern, not as
                ' single sources. "FirstOnly" needs bit 0 alone; "4Max" needs all four bits set;
                ' any other mix adds no Ethernet text. These two cases read the 16-entry array, so
                ' for DMXOutMergesrc17 they always show "off".
                If bytes(0) = 1 And bytes(1) = 0 And bytes(6) = 0 And bytes(7) = 0 Then str += "Eth FirstOnly, "
                If bytes(0) = 1 And bytes(1) = 1 And bytes(6) = 1 And bytes(7) = 1 Then str += "Eth 4Max, "

                If bytes(3) = 1 Then str += "DMX In1, "
                If bytes(4) = 1 Then str += "DMX In2, "
                If bytes(5) = 1 Then str += "Profibus, "

            Case OEM.OemDaldarelRailController
                If bytes(0) = 1 And bytes(1) = 0 And bytes(6) = 0 And bytes(7) = 0 Then str += "Eth FirstOnly, "
                If bytes(0) = 1 And bytes(1) = 1 And bytes(6) = 1 And bytes(7) = 1 Then str += "Eth 4Max, "
            ' Default layout: bits 0 to 3 are Ethernet inputs and bits 4 to 7 are DMX inputs. For
            ' example, wert = &H11 gives "Eth1, DMX In1".
            Case Else
                If bytes(0) = 1 Then str += "Eth1, "
                If bytes(1) = 1 Then str += "Eth2, "
                If bytes(2) = 1 Then str += "Eth3, "
                If bytes(3) = 1 Then str += "Eth4, "
                If bytes(4) = 1 Then str += "DMX In1, "
                If bytes(5) = 1 Then str += "DMX In2, "
                If bytes(6) = 1 Then str += "DMX In3, "
                If bytes(7) = 1 Then str += "DMX In4, "
        End Select
        ' An empty list becomes "off, " so that the trim that follows, which removes the last ",
        ' ", always has two characters to cut.
        If str = "" Then str = "off, "
        str = str.Remove(str.Length - 2, 2)
        Return str
    End Function
    ''' <summary>
    ''' Six bytes, each formatted by Hexx and joined with ":"; the last separator is removed. The
    ''' array must hold at least six bytes.
    ''' </summary>
    Private Function GetMACString(ByVal MACbytes As Byte()) As String
        Dim str As String = ""
        For i As Int16 = 0 To 5
            str = str + Hexx(MACbytes(i)) + ":"
        Next i
        str = str.Remove(str.Length - 1, 1)
        Return str
    End Function
    ''' <summary>
    ''' Reuses the Eth_MAC byte arrays: their first four bytes are printed in decimal and joined
    ''' with dots, with the last dot removed.
    ''' </summary>
    Private Function GetIPString(ByVal MACbytes As Byte()) As String
        Dim str As String = ""
        For i As Int16 = 0 To 3
            str = str + MACbytes(i).ToString + "."
        Next i
        str = str.Remove(str.Length - 1, 1)
        Return str
    End Function
    ''' <summary>
    ''' Presence test on the first four bytes only: any nonzero byte counts. It decides both whether
    ''' an IP is shown and whether a MAC is shown.
    ''' </summary>
    Private Function GetStatus(ByVal macbytes As Byte()) As Boolean
        If macbytes(0) > 0 Or macbytes(1) > 0 Or macbytes(2) > 0 Or macbytes(3) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Bits 1, 2 and 4 add "Dim In", ", Dim Out" and ", Sum". A nonzero And result converts to
    ''' True. When bit 1 is clear the leading comma is cut but its space stays: 6 gives " Dim Out,
    ''' Sum", while 5 gives "Dim In, Sum".
    ''' </summary>
    Private Function GetSKeys(ByVal skeys As Byte) As String
        Dim str As String = String.Empty
        If (skeys And 1) Then str += "Dim In"
        If (skeys And 2) Then str += ", Dim Out"
        If (skeys And 4) Then str += ", Sum"
        If str.StartsWith(",") Then str = str.Substring(1)
        Return str
    End Function
    ''' <summary>
    ''' Splits the first eight characters from Hexxxxxxxx into four space-separated pairs; a shorter
    ''' string makes Substring throw.
    ''' </summary>
    Private Function GetKeys(ByVal keys As Int64) As String
        Dim str As String = Hexxxxxxxx(keys)
        str = str.Substring(0, 2) + " " + str.Substring(2, 2) + " " + str.Substring(4, 2) + " " + str.Substring(6, 2)
        Return str
    End Function
    ''' <summary>
    ''' Base-2 text padded with zeros on the left to at least 32 characters, so 5 becomes 29 zeros
    ''' followed by "101". Callers split the first 32 characters into four 8-bit groups over two
    ''' lines; a negative value produces 64 characters.
    ''' </summary>
    Private Function GetBitsFromLong(ByVal wert As Int64) As String
        Try
            Dim str As String = Convert.ToString(wert, 2)
            While str.Length < 32
                str = "0" + str
            End While
            Return str
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Same as GetBitsFromLong but padded to 8 characters, so 5 becomes "00000101".
    ''' </summary>
    Private Function GetBitsFromByte(ByVal wert As Byte) As String
        Try
            Dim str As String = Convert.ToString(wert, 2)
            While str.Length < 8
                str = "0" + str
            End While
            Return str
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Only the low two bits are kept, so every input maps to one of the four names: 6 And 3 = 2
    ''' gives "Art-Net".
    ''' </summary>
    Private Function GetSLStatus(ByVal wert As Byte) As String
        Dim str As String = String.Empty
        wert = CType(wert And 3, Byte)
        Select Case wert
            Case 0
                str = "Profibus"
            Case 1
                str = "DMXIn2"
            Case 2
                str = "Art-Net"
            Case 3
                str = "Keyboard"
            Case Else
                str = String.Empty
        End Select
        Return str
    End Function

    ''' <summary>
    ''' Formats two values as four hex pairs each and joins them, giving eight pairs per row, which
    ''' matches the "Potis 1-8" style labels that use it.
    ''' </summary>
    Private Function GetPotibytes(ByVal wert1 As Int64, ByVal wert2 As Int64) As String
        Dim str As String = Hexxxxxxxx(wert1)
        str = str.Substring(0, 2) + " " + str.Substring(2, 2) + " " + str.Substring(4, 2) + " " + str.Substring(6, 2)
        Dim str2 As String = Hexxxxxxxx(wert2)
        str2 = str2.Substring(0, 2) + " " + str2.Substring(2, 2) + " " + str2.Substring(4, 2) + " " + str2.Substring(6, 2)
        Return str + " " + str2
    End Function
#End Region

    ''' <summary>
    ''' Sets the name, unit and value texts for the selected field. A Nothing state leaves every
    ''' label unchanged. Exceptions are not caught here: the constructor stops on them, while
    ''' OnTimedEvent retries with the Prot17 state array.
    ''' </summary>
    Private Sub Update_labels(ByVal type As State_Params, ByVal states As Object, ByVal act_univs As Int32())
        If states Is Nothing Then

        Else
            Select Case type
                Case State_Params.DMXInMode
                    LB_name.Text = "Mode"
                    Value.TextAlign = ContentAlignment.MiddleLeft
                    ' Input mode codes 0 to 4 have names; any other code shows "unknown". The
                    ' value is left-aligned because it is text, not a number.
                    Select Case states.DMXInMode
                        Case 0
                            Value.Text = "off"
                        Case 1
                            Value.Text = "Reserve/Test"
                        Case 2
                            Value.Text = "Error"
                        Case 3
                            Value.Text = "RDM"
                        Case 4
                            Value.Text = "DMX ok"
                        Case Else
                            Value.Text = "unknown"
                    End Select
                Case State_Params.DMXInStartcode
                    LB_name.Text = "Startcode"
                    LB_mult.Text = "#"
                    If states.DMXInStartcode > 0 Then
                        Value.Text = states.DMXInStartcode.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXInProtlen
                    LB_name.Text = "Prot.Length"
                    LB_mult.Text = "#"
                    ' Timing and length values show "0" while the input mode is 0, so figures from
                    ' a port that is switched off are not displayed.
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInProt_len.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXInBreak
                    LB_name.Text = "Break"
                    ' The _mult value indexes TimeUnit: 0 is µs, 1 is ms, 2 is s. Any other value
                    ' throws IndexOutOfRangeException before the value is written.
                    LB_mult.Text = TimeUnit(states.DMXInBreak_mult)
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInBreak_length.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXInMAB
                    LB_name.Text = "MAB"
                    LB_mult.Text = TimeUnit(states.DMXInMAB_mult)
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInMAB_length.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXInMBB
                    LB_name.Text = "MBB"
                    LB_mult.Text = TimeUnit(states.DMXInMBB_mult)
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInMBB_length.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXInMBSL
                    LB_name.Text = "MBSL"
                    LB_mult.Text = TimeUnit(states.DMXInMBSL_mult)
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInMBSL_length.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.DMXOutMode
                    LB_name.Text = "Mode"
                    Value.TextAlign = ContentAlignment.MiddleLeft
                    ' The output mode numbering differs from the input one: 1 is Zero/Backup, 2 is
                    ' RDM and 3 is Hold.
                    Select Case states.DMXOutMode
                        Case 0
                            Value.Text = "off"
                        Case 3
                            Value.Text = "Hold"
                        Case 1
                            Value.Text = "Zero/Backup"
                        Case 2
                            Value.Text = "RDM"
                        Case 4
                            Value.Text = "DMX ok"
                        Case 5
                            Value.Text = "DMX ok + Merge"
                        Case Else
                            Value.Text = "unknown"
                    End Select

                Case State_Params.DMXOutMergesrc
                    LB_name.Text = "Merge src"
                    Value.TextAlign = ContentAlignment.MiddleLeft
                    ' Passes Nothing for the universe list; this is safe only because the 16-bit
                    ' layout never reads actunivs.
                    Value.Text = Laufschrift(GetMergeString(_oem, states.DMXOutMerge_src, Nothing))
                Case State_Params.EthProtlen
                    LB_name.Text = "Channels"
                    ' Per-source Ethernet values exist only on DALDARELStatePort, where _src
                    ' indexes the source arrays; other state types show an empty value.
                    If TypeOf states Is DALDARELStatePort Then
                        Value.Text = states.Eth_Protlen(_src).ToString
                    Else
                        Value.Text = String.Empty
                    End If
                    LB_mult.Text = "#"

                Case State_Params.EthFramerate
                    LB_name.Text = "Frame rate"
                    If TypeOf states Is DALDARELStatePort Then
                        Value.Text = states.Eth_Framerate(_src).ToString
                    Else
                        Value.Text = String.Empty
                    End If
                    LB_mult.Text = TimeUnit(1)

                Case State_Params.EthMAC
                    ' Under Art-Net the row shows the source's MAC, or "-" when its first four
                    ' bytes are zero. Under any other protocol it shows the first four bytes of
                    ' the same array as an IP. _src values outside 0 to 3 leave the texts as they
                    ' were.
                    If nwprot = Protocol.Nwprot.ArtNet Then
                        Select Case _src
                            Case 0
                                LB_name.Text = "MAC"
                                If TypeOf states Is DALDARELStatePort Then
                                    Value.Text = GetMACString(states.Eth_MAC0)
                                    If GetStatus(states.Eth_MAC0) Then
                                        Value.Text = GetMACString(states.Eth_MAC0)
                                    Else
                                        Value.Text = "-"
                                    End If
                                Else
                                    Value.Text = String.Empty
                                End If
                            Case 1
                                LB_name.Text = "MAC"
                                If TypeOf states Is DALDARELStatePort Then
                                    Value.Text = GetMACString(states.Eth_MAC1)
                                    If GetStatus(states.Eth_MAC1) Then
                                        Value.Text = GetMACString(states.Eth_MAC1)
                                    Else
                                        Value.Text = "-"
                                    End If
                                Else
                                    Value.Text = String.Empty
                                End If
                            Case 2
                                LB_name.Text = "MAC"
                                If TypeOf states Is DALDARELStatePort Then
                                    Value.Text = GetMACString(states.Eth_MAC2)
                                    If GetStatus(states.Eth_MAC2) Then
                                        Value.Text = GetMACString(states.Eth_MAC2)
                                    Else
                                        Value.Text = "-"
                                    End If
                                Else
                                    Value.Text = String.Empty
                                End If
                            Case 3
                                LB_name.Text = "MAC"
                                If TypeOf states Is DALDARELStatePort Then
                                    Value.Text = GetMACString(states.Eth_MAC3)
                                    If GetStatus(states.Eth_MAC3) Then
                                        Value.Text = GetMACString(states.Eth_MAC3)
                                    Else
                                        Value.Text = "-"
                                    End If
                                Else
                                    Value.Text = String.Empty
                                End If
                        End Select
                    Else
                        Select Case _src
                            Case 0
                                LB_name.Text = "IP "
                                If GetStatus(states.Eth_MAC0) Then
                                    Value.Text = GetIPString(states.Eth_MAC0)
                                Else
                                    Value.Text = "-"
                                End If
                            Case 1
                                LB_name.Text = "IP "
                                If GetStatus(states.Eth_MAC1) Then
                                    Value.Text = GetIPString(states.Eth_MAC1)
                                Else
                                    Value.Text = "-"
                                End If
                            Case 2
                                LB_name.Text = "IP "
                                If GetStatus(states.Eth_MAC2) Then
                                    Value.Text = GetIPString(states.Eth_MAC2)
                                Else
                                    Value.Text = "-"
                                End If
                            Case 3
                                LB_name.Text = "IP "
                                If GetStatus(states.Eth_MAC3) Then
                                    Value.Text = GetIPString(states.Eth_MAC3)
                                Else
                                    Value.Text = "-"
                                End If
                        End Select
                    End If

                Case State_Params.EthPri
                    LB_name.Text = "Priority"
                    ' Unlike the other Ethernet rows, this read has no type check, so a state
                    ' object without Eth_Pri throws here.
                    Value.Text = states.Eth_Pri(_src).ToString
                    LB_mult.Text = ""

                Case State_Params.PBState
                    LB_name.Text = "PB State"


                    ' Device-wide Profibus status taken from lssstate rather than the per-port
                    ' state. Codes 0 to 8 are scrolled through Laufschrift; any other code shows
                    ' "unknown" without scrolling.
                    Select Case lssstate.PB_State
                        Case 0
                            Value.Text = Laufschrift("Bus Error")
                        Case 1
                            Value.Text = Laufschrift("Init Error")
                        Case 2
                            Value.Text = Laufschrift("Param Error")
                        Case 3
                            Value.Text = Laufschrift("Config Error")
                        Case 4
                            Value.Text = Laufschrift("Init(SPC3)")
                        Case 5
                            Value.Text = Laufschrift("Unknown Error")
                        Case 6
                            Value.Text = Laufschrift("Baudrate(found)")
                        Case 7
                            Value.Text = Laufschrift("Data(Exchange)")
                        Case 8
                            Value.Text = Laufschrift("Data(Exchange + WD)")
                        Case Else
                            Value.Text = "unknown"
                    End Select
                    '------------------------------------------
                Case State_Params.PBAnsp
                    LB_name.Text = "WD-Time"
                    LB_mult.Text = "ms"
                    Value.Text = lssstate.PB_Ansp.ToString
                ' Source header rows: the value text is padded with trailing spaces and the name
                ' label is cleared.
                Case State_Params.Source1
                    LB_name.Text = ""
                    Value.Text = "Source 1        "
                Case State_Params.Source2
                    LB_name.Text = ""
                    Value.Text = "Source 2        "
                Case State_Params.Source3
                    LB_name.Text = ""
                    Value.Text = "Source 3        "
                Case State_Params.Source4
                    LB_name.Text = ""
                    Value.Text = "Source 4        "
                Case State_Params.DMXInFPS
                    LB_name.Text = "Frames/s"
                    LB_mult.Text = "#"
                    If states.DMXInMode > 0 Then
                        Value.Text = states.DMXInFPS.ToString
                    Else
                        Value.Text = "0"
                    End If
                Case State_Params.SLXMenucfgOutbuf
                    LB_name.Text = "Outbuf"
                    Value.Text = Hexx(lssstate.SLX_Menucfg_Outbuf)
                    LB_mult.Text = "0x"
                Case State_Params.SLXMenucfgSavemode
                    LB_name.Text = "Savemode"
                    Value.Text = Hexx(lssstate.SLX_Menucfg_Savemode)
                    LB_mult.Text = "0x"
                Case State_Params.SLXMenucfgSavebuf
                    LB_name.Text = "Savebuf"
                    Value.Text = lssstate.SLX_Menucfg_Savebuf.ToString
                    LB_mult.Text = "#"
                Case State_Params.SLXMenucfgTimeIn
                    LB_name.Text = "Time_in"
                    Value.Text = lssstate.SLX_Menucfg_Time_in.ToString
                    LB_mult.Text = "s"
                Case State_Params.SLXMenucfgTimeOut
                    LB_name.Text = "Time_out"
                    Value.Text = lssstate.SLX_Menucfg_Time_out.ToString
                    LB_mult.Text = "s"
                Case State_Params.SLXMenucfgDimtimeIn
                    LB_name.Text = "Dimtime_in"
                    Value.Text = lssstate.SLX_Menucfg_Dimtime_in.ToString
                    LB_mult.Text = "s"
                Case State_Params.SLXMenucfgDimtimeOut
                    LB_name.Text = "Dimtime_out"
                    Value.Text = lssstate.SLX_Menucfg_Dimtime_out.ToString
                    LB_mult.Text = "s"
                Case State_Params.SLXSkeys
                    LB_name.Text = "SLX Keys"
                    Value.Text = GetSKeys(lssstate.SLX_Skeys)
                    LB_mult.Text = ""
                Case State_Params.SLXKeys
                    LB_name.Text = "Register Keys"
                    ' Shows 32 bits over two lines: Value gets bits 31 to 16 and Value2 gets bits
                    ' 15 to 0, each as two groups of 8. This needs the two-label layout of pn_type
                    ' 3.
                    Dim idx As String = GetBitsFromLong(lssstate.SLX_Keys)
                    Value.Text = idx.Substring(0, 16).Substring(0, 8) + " " + idx.Substring(0, 16).Substring(8, 8)
                    Value2.Text = idx.Substring(16, 16).Substring(0, 8) + " " + idx.Substring(16, 16).Substring(8, 8)
                    LB_mult.Text = "bit"
                Case State_Params.SLXDimIn
                    LB_name.Text = "Plus Keys"
                    Dim idx As String = GetBitsFromLong(lssstate.SLX_Dim_In)
                    Value.Text = idx.Substring(0, 16).Substring(0, 8) + " " + idx.Substring(0, 16).Substring(8, 8)
                    Value2.Text = idx.Substring(16, 16).Substring(0, 8) + " " + idx.Substring(16, 16).Substring(8, 8)
                    LB_mult.Text = "bit"
                Case State_Params.SLXDimOut
                    LB_name.Text = "Minus Keys"
                    Dim idx As String = GetBitsFromLong(lssstate.SLX_Dim_Out)
                    Value.Text = idx.Substring(0, 16).Substring(0, 8) + " " + idx.Substring(0, 16).Substring(8, 8)
                    Value2.Text = idx.Substring(16, 16).Substring(0, 8) + " " + idx.Substring(16, 16).Substring(8, 8)
                    LB_mult.Text = "bit"
                Case State_Params.SLXPotctrl
                    LB_name.Text = "Poti Control"
                    Value.Text = GetBitsFromByte(lssstate.SLX_Potctrl)
                    LB_mult.Text = "bit"
                Case State_Params.SLXPotival5
                    LB_name.Text = "Potival"
                    ' The raw state value is assigned to Text, which relies on implicit conversion
                    ' under late binding.
                    Value.Text = lssstate.SLX_Potival5
                    LB_mult.Text = "0x"
                Case State_Params.SLXLabel
                    LB_name.Text = ""
                    Value.Text = "     SLX        "
                Case State_Params.SLLabel
                    LB_name.Text = ""
                    Value.Text = "      SL        "
                Case State_Params.PBLabel
                    LB_name.Text = ""
                    Value.Text = "   Profibus     "

                Case State_Params.SLLastCue
                    LB_name.Text = "Last cue loaded"
                    Value.Text = lssstate.SL_Last_Cue
                    LB_mult.Text = "#"
                Case State_Params.SLFlags
                    LB_name.Text = "SL Flags"
                    Value.Text = Hexx(lssstate.SL_Flags)
                    LB_mult.Text = "0x"
                Case State_Params.SLPotiA
                    LB_name.Text = "Potis 1-8"
                    Value.Text = GetPotibytes(lssstate.SL_Poti1, lssstate.SL_Poti2)
                    LB_mult.Text = "0x"
                Case State_Params.SLPotiB
                    LB_name.Text = "Potis 9-16"
                    Value.Text = GetPotibytes(lssstate.SL_Poti3, lssstate.SL_Poti4)
                    LB_mult.Text = "0x"
                Case State_Params.SLPotiC
                    LB_name.Text = "Potis 17-24"
                    Value.Text = GetPotibytes(lssstate.SL_Poti5, lssstate.SL_Poti6)
                    LB_mult.Text = "0x"
                Case State_Params.SLPotiD
                    LB_name.Text = "Potis 25-32"
                    Value.Text = GetPotibytes(lssstate.SL_Poti7, lssstate.SL_Poti8)
                    LB_mult.Text = "0x"
                Case State_Params.SLSumme
                    LB_name.Text = "Summenpoti"
                    Value.Text = lssstate.SL_Summe
                    LB_mult.Text = "#"
                Case State_Params.SLStatus
                    LB_name.Text = "SL Status"
                    Value.Text = Hexx(lssstate.SL_Status)
                    LB_mult.Text = "0x"
                Case State_Params.SLUsedreg
                    LB_name.Text = "Used Regs"
                    Dim idx As String = GetBitsFromLong(lssstate.SL_Usedreg)
                    Value.Text = idx.Substring(0, 16).Substring(0, 8) + " " + idx.Substring(0, 16).Substring(8, 8)
                    Value2.Text = idx.Substring(16, 16).Substring(0, 8) + " " + idx.Substring(16, 16).Substring(8, 8)
                    LB_mult.Text = "bit"
                Case State_Params.DMXOutMergesrc17
                    LB_name.Text = "Merge src"
                    Value.TextAlign = ContentAlignment.MiddleLeft
                    ' The only caller that passes the universe list, so universe numbers appear
                    ' only for 32-bit merge rows.
                    Value.Text = Laufschrift(GetMergeString(_oem, states.DMXOutMerge_src, act_univs))
                Case Else
                    LB_name.Text = "unknown"
                    LB_mult.Text = ""
                    Value.Text = ""

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Counts 0, 1, ..., laufschrift_index_max and then wraps to 0. Laufschrift lowers the offset
    ''' again when it goes past the current text length.
    ''' </summary>
    Public Sub OnLaufschriftEvent(ByVal s As Object, ByVal e As EventArgs)
        If laufschrift_index < laufschrift_index_max Then
            laufschrift_index += CShort(1)
        Else
            laufschrift_index = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs on every reparenting: the timers run only while the panel is attached and not disposed,
    ''' and they restart when it is added again.
    ''' </summary>
    Private Sub OnPanelParentChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim attached As Boolean = pn.Parent IsNot Nothing AndAlso Not pn.IsDisposed
        jetzt.Enabled = attached
        laufschrifttimer.Enabled = attached
    End Sub

    ''' <summary>
    ''' Stops and releases both timers, so a disposed panel gets no further label writes.
    ''' </summary>
    Private Sub OnPanelDisposed(ByVal sender As Object, ByVal e As EventArgs)
        jetzt.Stop()
        laufschrifttimer.Stop()
        jetzt.Dispose()
        laufschrifttimer.Dispose()
    End Sub

    ''' <summary>
    ''' Each tick reloads the shared state and drops it when its timestamp is more than 8 seconds
    ''' older than now. A dropped or missing state makes the argument reads throw, and the labels
    ''' keep their last text.
    ''' </summary>
    Public Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        Try
            lssstate = Mainform.AktStateProt
            If lssstate Is Nothing Then
                Exit Sub
            End If

            ' Seconds since local midnight, rounded to a whole number. For example, with timestamp
            ' 1000 the state is dropped at now = 1009 but kept at 1008.
            Dim now As Long = CType(DateTime.Now.TimeOfDay.TotalSeconds, Long)
            Dim sttimestamp As Long = CType(lssstate.timestamp, Long)
            If now > sttimestamp + 8 Then
                lssstate = Nothing
            End If

            ' Tries the regular per-port array first. Any exception, whether from indexing, a
            ' missing late-bound member or a label update, triggers a second attempt with
            ' DMX_State_Prot17, and a failure there is ignored.
            Try
                Update_labels(_type, lssstate.DMX_State(_port - 1), actunivs)
            Catch ex As Exception
                Try
                    Update_labels(_type, lssstate.DMX_State_Prot17(_port - 1), actunivs)
                Catch exx As Exception

                End Try

            End Try

        Catch ex As NullReferenceException
            CCoreHelper.DebugPrint("Ex: ViewParameter.OnTimedEvent")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the text unchanged when it is 20 characters or less. Longer text is wrapped as "
    ''' &gt;&gt;&gt;  " + text + 5 spaces and rotated left by the current offset. For a 25-character
    ''' text the wrapped string has 37 characters, the maximum offset becomes 30, and offsets above
    ''' 25 restart at 0. Offset 3 moves the first 3 characters to the end.
    ''' </summary>
    Private Function Laufschrift(ByVal instr As String) As String
        Dim result As String = instr
        'Falls instr zu kurz, nicht scrollen
        laufschrift_index_max = CShort(result.Length + 5)

        'Instring trimmen
        If result.Length <= 20 Then
            Return result
        Else
            result = "  >>>  " + result + "     "
            ' Keeps the offset no greater than the text length, which is always shorter than the
            ' wrapped string, so Remove and Substring stay in range.
            If laufschrift_index > instr.Length Then laufschrift_index = 0
            result = result.Remove(0, laufschrift_index) + result.Substring(0, laufschrift_index)
            If result.Length <= 0 Then laufschrift_index = 0
            Return result
        End If
    End Function

    ''' <summary>
    ''' Lets the creator check whether construction completed and the timers are running.
    ''' </summary>
    Public ReadOnly Property Running() As Boolean
        Get
            Return _running
        End Get
    End Property
    ''' <summary>
    ''' One entry per universe bit, 16 to 31, in the 32-bit merge mask. It is allocated at
    ''' construction with all values zero, and this class only ever reads it.
    ''' </summary>
    Private actunivs() As Int32 = New Int32(15) {}

End Class
