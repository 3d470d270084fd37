' Holds one indexed configuration entry (output buffers, start addresses, second-block length,
' telescope and IO data) and shows it in a property grid. An instance is built either from
' defaults or from a raw device buffer. From the buffer it reads a 12-byte record at 1060 + 12 ×
' index, plus the name and channel count of the chosen parameter set from a 100-byte block per
' set. Setters check ranges and report rejected values through CCoreHelper or by appending to
' Mainform.errStr. GetProperties gives the grid a fixed list of the nested PropertyDescriptor
' classes, picking enum variants by program language, and ToString builds a summary from the
' selected tree node.
Imports System.ComponentModel
Imports GaltaLio.Helper

Namespace Protocol
''' <summary>
''' The class implements ICustomTypeDescriptor, so a property grid sees only the descriptors built
''' in GetProperties, not the public properties declared here. Number, DMX2_Count and DMX_Chan are
''' therefore reachable from code only.
''' </summary>
<Serializable()> _
<System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class Lichtrangierung
    Implements System.ComponentModel.ICustomTypeDescriptor
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Per-entry values kept in one structure. Each Patch_Buf and telediag field has an _en twin
    ''' that the code always sets from the same underlying number, so both enums of a pair describe
    ''' one stored byte.
    ''' </summary>
    <Serializable()> _
    Private Structure S_LichtConfig

        Dim Slave_Count As Byte
        Dim Param_set As Byte
        Dim Param_set_name As String
        ''' <summary>
        ''' Set from byte 1061 + 12 × index in the buffer constructor and changed only through the
        ''' DMX1_Out or DMX1_Out_en setters, which also update DMX1_Out_en.
        ''' </summary>
        Dim DMX1_Out As Patch_Buf
        Dim DMX1_Out_en As Patch_Buf_en
        ''' <summary>
        ''' Read as a 16-bit value from two bytes, 1062 and 1063 + 12 × index. The setter only
        ''' stores values from 1 to 512.
        ''' </summary>
        Dim DMX1_Start As Integer
        Dim DMX2_Out As Patch_Buf
        Dim DMX2_Out_en As Patch_Buf_en
        Dim DMX2_Start As Integer
        ''' <summary>
        ''' Number of extra channels in the second block. Its upper bound is DMX2_Count minus
        ''' DMX_Chan, floored at 0, whenever DMX2_Count is not zero.
        ''' </summary>
        Dim DMX2_Len As Byte
        Dim Telescope_Number As Integer
        Dim Telescope_Diag_en As telediag_en
        Dim Telescope_Diag As telediag
        Dim IO_Type As Byte
    End Structure


    ''' <summary>
    ''' The single copy of all per-entry values. Every property below reads or writes fields of this
    ''' structure.
    ''' </summary>
    Private valLichtrangierung As S_LichtConfig

    ''' <summary>
    ''' Raw buffer passed to the second constructor. It is kept by reference, since arrays are
    ''' reference types, so the Param_set setter can later read set names and counts from it. It
    ''' stays Nothing after the default constructor, and the Param_set setter then falls back to
    ''' built-in values.
    ''' </summary>
    Dim _data As Byte()
    ''' <summary>
    ''' Channel count of the currently chosen parameter set, read from byte 79 + 100 × Param_set. It
    ''' is refreshed whenever Param_set changes and bounds DMX2_Len.
    ''' </summary>
    Private valDMX2_Count As Byte
    ''' <summary>
    ''' Index of this entry. It selects the 12-byte record in the buffer and, as index + 1, is both
    ''' the number shown in messages and the threshold compared with Slave_Count.
    ''' </summary>
    Private valConfigNumber As Short

    ''' <summary>
    ''' Channel count subtracted from DMX2_Count to get the room left for DMX2_Len. It is 5 by
    ''' default or read from byte 1052.
    ''' </summary>
    Private valDMX_Chan As Byte


    ''' <summary>
    ''' Builds an entry without device data. With port 0 it gets the default set name and a
    ''' DMX2_Count of 5; with any other port it gets "Not available" and a count of 0. Param_set is
    ''' given the port number, which is narrowed to Byte.
    ''' </summary>
    Sub New(ByVal port As Short)
        Me.valConfigNumber = port

        With Me.valLichtrangierung
            ' Default Slave_Count of 30 lets range messages appear for entries with index 0 to 29.
            .Slave_Count = 30
            .Param_set = Me.valConfigNumber
            .DMX1_Out = Patch_Buf.Buffer1
            .DMX1_Out_en = Patch_Buf_en.Buffer1
            .DMX1_Start = 1
            If .DMX1_Start > 512 Then .DMX1_Start = 1
            .DMX2_Out = Patch_Buf.Buffer1
            .DMX2_Out_en = Patch_Buf_en.Buffer1
            .DMX2_Start = 1
            If .DMX2_Start > 512 Then .DMX2_Start = 1
            .DMX2_Len = 0
            .Telescope_Number = 0
            .Telescope_Diag = telediag.notexist
            .Telescope_Diag_en = telediag_en.notexist
            .IO_Type = 0
            ' Only entry 0 gets a non-empty default set. With DMX2_Count 5 and DMX_Chan 5 the free
            ' room is 5 − 5 = 0, so DMX2_Len can only be kept at 0 here until the count changes.
            Select Case valConfigNumber
                Case 0
                    .Param_set_name = "DALDAREL-TC ID=0AA4 DMX=5 (Default)"
                    valDMX2_Count = 5
                Case Else
                    .Param_set_name = "Not available"
                    valDMX2_Count = 0
            End Select
        End With
        ' Assigned after the With block because it is a class field, not part of the structure. It
        ' feeds the DMX2_Len bound.
        valDMX_Chan = 5
    End Sub

    ''' <summary>
    ''' Decodes this entry from a device buffer. For port 2 the record starts at 1060 + 24 = 1084:
    ''' Param_set 1084, DMX1_Out 1085, DMX1_Start 1086–1087, DMX2_Out 1088, DMX2_Start 1089–1090,
    ''' DMX2_Len 1091, Telescope_Number 1092–1093, Telescope_Diag 1094, IO_Type 1095. A buffer
    ''' shorter than the indexes read throws from here.
    ''' </summary>
    Sub New(ByVal port As Short, ByVal data() As Byte)
        _data = data
        Me.valConfigNumber = port

        With Me.valLichtrangierung
            ' Slave_Count is a global byte shared by all entries. Setters compare it with index +
            ' 1 to decide whether to report an out-of-range value.
            .Slave_Count = _data(1048)
            ' Param_set must be read before the next line, because the DMX2_Count and name offsets
            ' depend on it.
            .Param_set = _data((1060 + (Me.valConfigNumber * 12)))
            ' Each parameter set occupies 100 bytes from offset 48. The name takes 31 bytes and
            ' the count sits right after it at offset 79. For set 3 the name spans 348–378 and the
            ' count is byte 379.
            valDMX2_Count = _data(79 + (.Param_set * 100))
            ' The same byte feeds both enums of the pair, so the German and English grid views
            ' show one value.
            .DMX1_Out = CType(_data(1061 + (Me.valConfigNumber * 12)), Patch_Buf)
            .DMX1_Out_en = CType(_data(1061 + (Me.valConfigNumber * 12)), Patch_Buf_en)
            .DMX1_Start = Mainform.MakeInt16(_data, 1062 + (Me.valConfigNumber * 12))

            ' Only starts above 512 are replaced by 1. Smaller values, including 0, are kept as
            ' read.
            If .DMX1_Start > 512 Then .DMX1_Start = 1
            .DMX2_Out = CType(_data(1064 + (Me.valConfigNumber * 12)), Patch_Buf)
            .DMX2_Out_en = CType(_data(1064 + (Me.valConfigNumber * 12)), Patch_Buf_en)
            .DMX2_Start = Mainform.MakeInt16(_data, 1065 + (Me.valConfigNumber * 12))

            If .DMX2_Start > 512 Then .DMX2_Start = 1
            ' Reads through the data parameter rather than _data. Both refer to the same array
            ' after the first line of this constructor.
            .DMX2_Len = data(1067 + (Me.valConfigNumber * 12))
            .Telescope_Number = Mainform.MakeInt16(_data, 1068 + (Me.valConfigNumber * 12))
            .Telescope_Diag = CType(_data(1070 + (Me.valConfigNumber * 12)), telediag)
            .Telescope_Diag_en = CType(_data(1070 + (Me.valConfigNumber * 12)), telediag_en)
            .IO_Type = _data(1071 + (Me.valConfigNumber * 12))
            ' Exactly 31 ASCII bytes are decoded, so the name always has 31 characters, including
            ' any padding.
            .Param_set_name = System.Text.Encoding.ASCII.GetString(_data, 48 + (.Param_set * 100), 31)
            ' NUL padding becomes spaces instead of being trimmed, so the string keeps its
            ' 31-character length and shows without control characters.
            .Param_set_name = .Param_set_name.Replace(Chr(0), " "c)
        End With


        ' Global byte shared by all entries. It bounds DMX2_Len together with DMX2_Count.
        valDMX_Chan = _data(1052)

    End Sub

    ''' <summary>
    ''' Changes only the index. Values already read from the buffer are not reloaded, but later
    ''' messages and the Slave_Count check use the new index.
    ''' </summary>
    Public Property Number() As Short
        Get
            Number = valConfigNumber
        End Get
        Set(ByVal Value As Short)
            valConfigNumber = Value
        End Set
    End Property


    ''' <summary>
    ''' Picking a parameter set reloads its name and channel count, and may shrink DMX2_Len to fit
    ''' the new count.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property Param_set() As Byte
        Get
            Param_set = valLichtrangierung.Param_set
        End Get
        Set(ByVal Value As Byte)
            ' Values above 9 show a CCoreHelper.Info message and leave the set, name and count
            ' unchanged. Sets 0 to 9 read offsets up to 948 + 31 = 979.
            If Value < 0 Or Value > 9 Then
                CCoreHelper.Info(My.Resources.Strings.Name_LCon_Param_set & ": " & My.Resources.Strings.Str_Erlaubte_Werte & "0..9", 1000, Color.Pink)
            Else

                valLichtrangierung.Param_set = Value
                ' When _data is Nothing or too short, GetString throws and the catch uses the same
                ' defaults as the first constructor: set 0 gets the default name, other sets "not
                ' available".
                Try
                    valLichtrangierung.Param_set_name = System.Text.Encoding.ASCII.GetString(_data, 48 + (valLichtrangierung.Param_set * 100), 31)
                Catch ex As Exception
                    If valLichtrangierung.Param_set = 0 Then
                        valLichtrangierung.Param_set_name = "DALDAREL-TC ID=0AA4 DMX=5 (Default)"
                    Else : valLichtrangierung.Param_set_name = "not available"
                    End If
                End Try
                ' Applied to both the decoded and the fallback name, so either ends up free of NUL
                ' characters.
                valLichtrangierung.Param_set_name = valLichtrangierung.Param_set_name.Replace(Chr(0), " "c)

                Dim old As Byte
                ' The previous count is kept so DMX2_Len is only checked when the new set offers
                ' fewer channels.
                old = valDMX2_Count
                ' Like the name, the count falls back to 5 for set 0 and to 0 otherwise when the
                ' buffer cannot be read.
                Try
                    valDMX2_Count = _data(79 + (valLichtrangierung.Param_set * 100))
                Catch ex As Exception
                    If valLichtrangierung.Param_set = 0 Then
                        valDMX2_Count = 5
                    Else : valDMX2_Count = 0
                    End If
                End Try

                ' DMX2_Len is only clamped when the count drops and the current length no longer
                ' fits. Example: old count 20, new count 8, DMX_Chan 5 and DMX2_Len 12 give a
                ' bound of 8 − 5 = 3, so DMX2_Len becomes 3 and a message is appended to
                ' Mainform.errStr.
                If old > valDMX2_Count Then
                    ' CInt before subtracting avoids a negative Byte result when DMX_Chan exceeds
                    ' the count; Math.Max then floors the bound at 0.
                    If (valLichtrangierung.DMX2_Len > Math.Max(0, CInt(valDMX2_Count) - CInt(valDMX_Chan))) Then
                        valLichtrangierung.DMX2_Len = CByte(Math.Max(0, CInt(valDMX2_Count) - CInt(valDMX_Chan)))
                        Mainform.errStr &= My.Resources.Strings.Str_Zusatzkreise_reduziert & vbNewLine
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Direct access without checks. Setting it does not revalidate the current DMX2_Len.
    ''' </summary>
    Public Property DMX2_Count() As Byte
        Get
            DMX2_Count = valDMX2_Count
        End Get
        Set(ByVal Value As Byte)
            valDMX2_Count = Value
        End Set
    End Property

    ''' <summary>
    ''' Direct access without checks. A new value only affects later DMX2_Len checks.
    ''' </summary>
    Public Property DMX_Chan() As Byte
        Get
            DMX_Chan = valDMX_Chan
        End Get
        Set(ByVal Value As Byte)
            valDMX_Chan = Value
        End Set
    End Property


    ''' <summary>
    ''' Read-only because the name is derived from Param_set. It is refreshed only through the
    ''' Param_set setter or the constructors.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public ReadOnly Property Param_set_name() As String
        Get
            Param_set_name = valLichtrangierung.Param_set_name
        End Get
    End Property

    ''' <summary>
    ''' Grid property used when the program language is German. The setter copies the same number
    ''' into DMX1_Out_en so both views stay equal.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DMX1_Out() As Patch_Buf

        Get
            DMX1_Out = valLichtrangierung.DMX1_Out
        End Get
        Set(ByVal Value As Patch_Buf)
            valLichtrangierung.DMX1_Out = Value
            valLichtrangierung.DMX1_Out_en = CType(Value, Patch_Buf_en)
        End Set
    End Property

    ''' <summary>
    ''' just a helper to display the strings -property
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
   Public Property DMX1_Out_en() As Patch_Buf_en

        Get
            ' Derived from DMX1_Out by numeric cast rather than read from the stored _en field, so
            ' it always matches DMX1_Out.
            DMX1_Out_en = CType(valLichtrangierung.DMX1_Out, Patch_Buf_en)
        End Get
        Set(ByVal Value As Patch_Buf_en)
            valLichtrangierung.DMX1_Out = CType(Value, Patch_Buf)
            valLichtrangierung.DMX1_Out_en = CType(Value, Patch_Buf_en)
        End Set
    End Property


    ''' <summary>
    ''' Rejected values leave DMX1_Start unchanged and are reported through CCoreHelper.Ackn.
    ''' DMX2_Start instead reports through Mainform.errStr.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DMX1_Start() As Integer
        Get
            DMX1_Start = valLichtrangierung.DMX1_Start
        End Get
        Set(ByVal Value As Integer)
            ' The message appears only for entries whose index + 1 does not exceed Slave_Count.
            ' Example: with Slave_Count 4, entries 0–3 report and entries 4 and above stay silent.
            If Value < 1 Or Value > 512 Then
                '  Darf hier nicht fehlen, da nicht nur aus Grid
                '-> fehler nicht anzeigen bei "unused" Eintrag
                If valLichtrangierung.Slave_Count >= valConfigNumber + 1 Then
                    CCoreHelper.Ackn(My.Resources.Strings.Str_LichtConfiguration & " " & (valConfigNumber + 1).ToString & ": " & My.Resources.Strings.Name_LCon_DMX1_Start & ": " & My.Resources.Strings.Str_Erlaubte_Werte & "1..512", "", False, MsgBoxStyle.OkOnly)
                End If
            Else
                valLichtrangierung.DMX1_Start = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Twin of DMX1_Out for the second block. The setter keeps DMX2_Out_en at the same number.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DMX2_Out() As Patch_Buf

        Get
            DMX2_Out = valLichtrangierung.DMX2_Out
        End Get
        Set(ByVal Value As Patch_Buf)
            valLichtrangierung.DMX2_Out = Value
            valLichtrangierung.DMX2_Out_en = CType(Value, Patch_Buf_en)
        End Set
    End Property

    ''' <summary>
    ''' just a helper to display the strings -property
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
   Public Property DMX2_Out_en() As Patch_Buf_en

        Get
            ' Derived from DMX2_Out by cast, like DMX1_Out_en.
            DMX2_Out_en = CType(valLichtrangierung.DMX2_Out, Patch_Buf_en)
        End Get
        Set(ByVal Value As Patch_Buf_en)
            valLichtrangierung.DMX2_Out = CType(Value, Patch_Buf)
            valLichtrangierung.DMX2_Out_en = CType(Value, Patch_Buf_en)
        End Set
    End Property



    ''' <summary>
    ''' Values outside 1..512 are not stored. The message text is appended to Mainform.errStr for
    ''' the caller to show, and only for entries within Slave_Count.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DMX2_Start() As Integer
        Get
            DMX2_Start = valLichtrangierung.DMX2_Start
        End Get
        Set(ByVal Value As Integer)
            If Value < 1 Or Value > 512 Then
                If valLichtrangierung.Slave_Count >= valConfigNumber + 1 Then
                    Mainform.errStr &= My.Resources.Strings.Str_LichtConfiguration & " " & (valConfigNumber + 1).ToString & ": DMX2_Start: " & My.Resources.Strings.Str_Erlaubte_Werte & "1..512" & vbNewLine
                End If
            Else
                valLichtrangierung.DMX2_Start = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Validation depends on DMX2_Count. When it is zero, the value is stored without checks;
    ''' otherwise the fixed maximum of 235 is checked first, then the room left by the channel
    ''' count.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DMX2_Len() As Byte
        Get
            DMX2_Len = valLichtrangierung.DMX2_Len
        End Get
        Set(ByVal Value As Byte)
            'set only to 0 if no 2nd Dimmer Set exists
            If valDMX2_Count = 0 Then
                valLichtrangierung.DMX2_Len = Value
            Else
                ' The 235 check runs before the channel-room check, so a value above 235 always
                ' gets the maximum message, even when the room is smaller.
                If Value > 235 Then
                    If valLichtrangierung.Slave_Count >= valConfigNumber + 1 Then
                        Mainform.errStr &= My.Resources.Strings.Str_LichtConfiguration & (valConfigNumber + 1).ToString & ": " & My.Resources.Strings.Name_LCon_DMX2_Len & ": " & My.Resources.Strings.Str_Maximalwert_ueberschritten & " 235" & vbNewLine
                    End If
                ElseIf Value < 0 Or Value > Math.Max(0, CInt(valDMX2_Count) - CInt(valDMX_Chan)) Then
                    ' Example: DMX2_Count 20 and DMX_Chan 5 allow up to 15. A value of 16 is
                    ' rejected, and the message names 15 as the available channels.
                    If valLichtrangierung.Slave_Count >= valConfigNumber + 1 Then
                        Mainform.errStr &= My.Resources.Strings.Str_LichtConfiguration & (valConfigNumber + 1).ToString & ": " & My.Resources.Strings.Name_LCon_DMX2_Len & ": " & My.Resources.Strings.Str_Verfuegbare_Kanaele & Math.Max(0, CInt(valDMX2_Count) - CInt(valDMX_Chan)).ToString & vbNewLine
                    End If
                Else
                    valLichtrangierung.DMX2_Len = Value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read-only in code and in the grid. The value comes only from bytes 1068–1069 + 12 × index,
    ''' or is 0 for the default entry.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public ReadOnly Property Telescope_Number() As Integer
        Get
            Telescope_Number = valLichtrangierung.Telescope_Number
        End Get
    End Property

    ''' <summary>
    ''' Shown in the grid for German; Telescope_Diag_en is shown otherwise. Both were filled from
    ''' the same byte.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    Public ReadOnly Property Telescope_Diag() As telediag
        Get
            Return valLichtrangierung.Telescope_Diag
        End Get
    End Property

    <System.ComponentModel.DefaultValue(0)> _
    Public ReadOnly Property Telescope_Diag_en() As telediag_en
        Get
            Return valLichtrangierung.Telescope_Diag_en
        End Get
    End Property

    ''' <summary>
    ''' Backed by byte 1071 + 12 × index. Edits arrive from the grid through
    ''' Descriptor_LCon_IO_Type, which parses the text with Val.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property IO_Type() As Byte
        Get
            IO_Type = valLichtrangierung.IO_Type
        End Get
        Set(ByVal Value As Byte)
            If Value < 0 Or Value > 255 Then
                CCoreHelper.Info(My.Resources.Strings.Name_LCon_Param_set & ": " & My.Resources.Strings.Str_Erlaubte_Werte & "0..255", 1000, Color.Pink)
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_LCon_Param_set & ": " & My.Resources.Strings.Str_Erlaubte_Werte & "0..255", Value.ToString)
            Else
                valLichtrangierung.IO_Type = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Listeners are notified only through NotifyPropertyChanged. None of the setters shown call
    ''' it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with the given property name as the event argument.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub


    ''' <summary>
    ''' Builds the grid summary from the currently selected tree node rather than from this object.
    ''' The first child of the selected node's parent must carry a DALDARELReply in its Tag. Any
    ''' exception, including a different Tag type, yields an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String

        ' Mainform ja offensichtlich die höchste Instanz
        If Not Mainform.TreeView1.SelectedNode Is Nothing Then

            ' Every failure below, such as a missing parent node, an empty Nodes collection or a
            ' Tag of another type, ends in the empty-string return after the Try.
            Try
                ' The Tag is an Object, so .nwprot is resolved by late binding at run time and
                ' fails inside the Try if the Tag has no such member.
                Dim App As Nwprot = Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag.nwprot
                Dim dmx As Integer = 0

                ' If DMX1_Out matches none of Buffer1 to Buffer8, dmx stays 0.
                Select Case DMX1_Out
                    Case Patch_Buf.Buffer1
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_1.RXUniverse
                    Case Patch_Buf.Buffer2
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_2.RXUniverse
                    Case Patch_Buf.Buffer3
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_3.RXUniverse
                    Case Patch_Buf.Buffer4
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_4.RXUniverse
                    Case Patch_Buf.Buffer5
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_5.RXUniverse
                    Case Patch_Buf.Buffer6
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_6.RXUniverse
                    Case Patch_Buf.Buffer7
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_7.RXUniverse
                    Case Patch_Buf.Buffer8
                        dmx = CType(Mainform.TreeView1.SelectedNode.Parent.Nodes(0).Tag, DALDARELReply).Buffer_8.RXUniverse
                End Select
                Dim uni As String
                ' For ArtNet the received universe is shown one lower, and 0 means no universe.
                ' Example: RXUniverse 3 shows "Univ 2", and 0 returns Str_Kein_Universe. For any
                ' other protocol the raw value is shown, including 0.
                If App = Nwprot.ArtNet Then
                    If dmx > 0 Then
                        dmx -= 1
                        uni = dmx.ToString
                    Else
                        uni = "OFF"
                    End If
                Else
                    uni = dmx.ToString
                End If
                ' The "OFF" marker is set only in the ArtNet branch above, so only ArtNet entries
                ' can return the no-universe text.
                If uni.Equals("OFF") Then
                    Return My.Resources.Strings.Str_Kein_Universe
                Else
                    ' Both branches build the same text. The second-block part (start and length)
                    ' is appended only when DMX2_Len is above 0.
                    If App = Nwprot.sACN Or App = Nwprot.ShowNet Then
                        If valLichtrangierung.DMX2_Len > 0 Then
                            Return ("Univ " & uni & ", Fixture Addr: " & valLichtrangierung.DMX1_Start.ToString & My.Resources.Strings.Str_Zusatz & valLichtrangierung.DMX2_Start.ToString & My.Resources.Strings.Str_KlammerAnz & valLichtrangierung.DMX2_Len.ToString & " )")
                        Else
                            Return ("Univ " & uni & ", Fixture Addr: " & valLichtrangierung.DMX1_Start.ToString)
                        End If
                    Else
                        If valLichtrangierung.DMX2_Len > 0 Then
                            Return ("Univ " & uni & ", Fixture Addr: " & valLichtrangierung.DMX1_Start.ToString & My.Resources.Strings.Str_Zusatz & valLichtrangierung.DMX2_Start.ToString & My.Resources.Strings.Str_KlammerAnz & valLichtrangierung.DMX2_Len.ToString & " )")
                        Else
                            Return ("Univ " & uni & ", Fixture Addr: " & valLichtrangierung.DMX1_Start.ToString)
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try
            ' Reached when the Try catches an exception, since every successful path inside it
            ' returns earlier.
            Return ""
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' These ICustomTypeDescriptor members pass True as noCustomTypeDesc. TypeDescriptor then uses
    ''' the plain type metadata instead of calling back into this class's own descriptor methods,
    ''' which would recurse.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' The parameterless overload goes through the filtered overload, so the grid sees the same
    ''' list either way.
    ''' </summary>
    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return Me.GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' The attributes filter is ignored and a fixed set of 10 descriptors is returned: 7 common
    ''' ones plus 3 picked by language. German gets the Patch_Buf and telediag variants, other
    ''' languages the _en enums, so the grid never shows both of a pair.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim filteredProperties As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

        filteredProperties.Add(New Descriptor_LCon_Param_set)
        filteredProperties.Add(New Descriptor_LCon_Param_set_name)
        filteredProperties.Add(New Descriptor_LCon_DMX1_Start)
        filteredProperties.Add(New Descriptor_LCon_DMX2_Start)
        filteredProperties.Add(New Descriptor_LCon_DMX2_Len)
        filteredProperties.Add(New Descriptor_LCon_Telescope_Number)
        filteredProperties.Add(New Descriptor_LCon_IO_Type)
        ' Checked on every call, so a language change takes effect the next time the grid asks for
        ' properties.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            filteredProperties.Add(New Descriptor_LCon_Telescope_Diag)
            filteredProperties.Add(New Descriptor_LCon_DMX1_Out)
            filteredProperties.Add(New Descriptor_LCon_DMX2_Out)
        Else
            filteredProperties.Add(New Descriptor_LCon_Telescope_Diag_en)
            filteredProperties.Add(New Descriptor_LCon_DMX1_Out_en)
            filteredProperties.Add(New Descriptor_LCon_DMX2_Out_en)
        End If


        Return filteredProperties
    End Function

    ''' <summary>
    ''' Returning this instance makes the grid pass it as the component to each descriptor's
    ''' GetValue and SetValue.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Grid descriptor for Param_set. The grid edits it as a String and SetValue parses it with
    ''' Val, so input such as "3x" becomes 3. Input above 255 fails the narrowing to Byte before the
    ''' setter can check it.
    ''' </summary>
    Public Class Descriptor_LCon_Param_set
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            ' RefreshProperties.All makes the grid re-query every property after an edit, so the
            ' name, count and possibly clamped DMX2_Len update at once.
            MyBase.New(My.Resources.Strings.Name_LCon_Param_set, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_Param_set), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).Param_set
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ''' <summary>
        ''' Val returns a Double, which is narrowed to Byte on assignment. The setter then rejects
        ''' anything above 9.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Lichtrangierung).Param_set = Val(value)
        End Sub

        ''' <summary>
        ''' Returning False here and in CanResetValue means the grid never marks the value as
        ''' changed and offers no reset. ResetValue is therefore empty.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Read-only descriptor for the derived set name. SetValue is empty, so edits can never reach
    ''' the object.
    ''' </summary>
    Public Class Descriptor_LCon_Param_set_name
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_Param_set_name, _
               New Attribute() {CategoryAttribute.Data, _
                          New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_Param_set_name), _
                          New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus), _
                           New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All) _
                           })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).Param_set_name
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    ''' <summary>
    ''' German-language descriptor for the first output buffer. The grid shows it as the Patch_Buf
    ''' enum.
    ''' </summary>
    Public Class Descriptor_LCon_DMX1_Out

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_LCon_DMX1_Out, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX1_Out), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                })
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX1_Out
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Patch_Buf)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The boxed enum from the grid is narrowed to Byte and stored through DMX1_Out, which
            ' also updates DMX1_Out_en.
            CType(component, Lichtrangierung).DMX1_Out = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English-side twin of Descriptor_LCon_DMX1_Out, typed as Patch_Buf_en.
    ''' </summary>
    Public Class Descriptor_LCon_DMX1_Out_en

        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            ' Uses the same name resource as the German descriptor, so both variants appear under
            ' one label. Only one of them is added per language.
            MyBase.New(My.Resources.Strings.Name_LCon_DMX1_Out, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX1_Out), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                })
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX1_Out_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Patch_Buf_en)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes through DMX1_Out_en, which sets both enum fields to the same number.
            CType(component, Lichtrangierung).DMX1_Out_en = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' German-language descriptor for the second output buffer, typed as Patch_Buf.
    ''' </summary>
    Public Class Descriptor_LCon_DMX2_Out
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_LCon_DMX2_Out, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX2_Out), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                })
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX2_Out
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Patch_Buf)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Narrowed to Byte and stored through DMX2_Out, which keeps DMX2_Out_en equal.
            CType(component, Lichtrangierung).DMX2_Out = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English-side twin of Descriptor_LCon_DMX2_Out, with the same display name and typed as
    ''' Patch_Buf_en.
    ''' </summary>
    Public Class Descriptor_LCon_DMX2_Out_en
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_LCon_DMX2_Out, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX2_Out), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                })
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX2_Out_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Patch_Buf_en)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, Lichtrangierung).DMX2_Out_en = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Descriptor for DMX1_Start. It is edited as text and parsed with Val.
    ''' </summary>
    Public Class Descriptor_LCon_DMX1_Start
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_DMX1_Start, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX1_Start), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX1_Start
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' String is reported so the grid offers a plain text box. GetValue still returns the
        ''' Integer, which the grid converts for display.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The setter decides whether the parsed number is kept. Values outside 1..512 leave
            ' the old start and raise an acknowledgement message.
            CType(component, Lichtrangierung).DMX1_Start = Val(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Descriptor for DMX2_Start, handled like DMX1_Start, except that rejections go to
    ''' Mainform.errStr.
    ''' </summary>
    Public Class Descriptor_LCon_DMX2_Start
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_DMX2_Start, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX2_Start), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX2_Start
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Val turns empty or non-numeric text into 0, which the setter then rejects as outside
            ' 1..512.
            CType(component, Lichtrangierung).DMX2_Start = Val(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Descriptor for DMX2_Len. Parsed input is narrowed to Byte before the DMX2_Len setter applies
    ''' its 235 and channel-room checks.
    ''' </summary>
    Public Class Descriptor_LCon_DMX2_Len
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_DMX2_Len, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_DMX2_Len), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).DMX2_Len
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Example: with DMX2_Count 20 and DMX_Chan 5, input "15" is stored but "16" only adds
            ' a message to Mainform.errStr.
            CType(component, Lichtrangierung).DMX2_Len = Val(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class


    ''' <summary>
    ''' Read-only descriptor for Telescope_Number, typed as Integer. SetValue does nothing.
    ''' </summary>
    Public Class Descriptor_LCon_Telescope_Number
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_Telescope_Number, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_Telescope_Number), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).Telescope_Number
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' German-language read-only descriptor for the telescope diagnosis, typed as telediag.
    ''' </summary>
    Public Class Descriptor_LCon_Telescope_Diag
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_Telescope_Diag, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_Telescope_Diag), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the enum stored at construction. No setter exists on the object, and
            ' SetValue here is empty.
            Return CType(component, Lichtrangierung).Telescope_Diag
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(telediag)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' English-side twin of Descriptor_LCon_Telescope_Diag, with the same display name and typed as
    ''' telediag_en.
    ''' </summary>
    Public Class Descriptor_LCon_Telescope_Diag_en
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_Telescope_Diag, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_Telescope_Diag), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).Telescope_Diag_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(telediag_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Descriptor for IO_Type. The grid edits it as text.
    ''' </summary>
    Public Class Descriptor_LCon_IO_Type
        Inherits System.ComponentModel.PropertyDescriptor

        Public Sub New()

            MyBase.New(My.Resources.Strings.Name_LCon_IO_Type, _
                New Attribute() {CategoryAttribute.Data, _
                                 New System.ComponentModel.RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), _
                                 New System.ComponentModel.DescriptionAttribute(My.Resources.Strings.Description_LCon_IO_Type), _
                                 New System.ComponentModel.CategoryAttribute(My.Resources.Strings.Str_Profibus) _
                                 })

        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(Lichtrangierung)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, Lichtrangierung).IO_Type
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Val output is narrowed to Byte, so input above 255 fails the conversion before the
            ' IO_Type setter runs.
            CType(component, Lichtrangierung).IO_Type = Val(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

End Class
End Namespace
