Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Protocol

''' <summary>
''' One of the three optional non-dim relays of a dimmer reply. In the reply (0x4C57) relay n has
''' 12 bytes from 1100 + 12 * n: address word (address in bits 0..13, backup-level flag bit 14,
''' manual-level flag bit 15), level, maximum current (0.1 A), output current (0.1 A) and error
''' bits; the send side (0x4C58) writes the first three words at 540 + 8 * n.
''' </summary>
<Serializable(), TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class DALDARELDimReplyRel

    Private valNumber As Short
    Public valOpt_Rel_Adr As Integer
    Public valOpt_Rel_Lvl As Integer
    Public valOpt_Rel_Backup_Lvl As onoff
    Public valOpt_Rel_Manual_Lvl As onoff
    Public valOpt_Rel_MaxCurr As Integer
    Public valOpt_Rel_Output_Current As Integer
    Public valOpt_Rel_Errs As Byte

    ''' <summary>
    ''' Defaults for an offline file: address = relay number, level 0, backup and manual off.
    ''' </summary>
    Public Sub New(ByVal _oem As OEM, ByVal nr As Short)
        valNumber = nr
        valOpt_Rel_Adr = nr + 1
    End Sub

    Public Sub New(ByVal data() As Byte, ByVal nr As Short)
        Dim p As Integer = 1100 + 12 * nr
        Dim word As Integer = Mainform.MakeInt16(data, p)
        valNumber = nr
        valOpt_Rel_Adr = word And &H3FFF
        valOpt_Rel_Backup_Lvl = CType((word >> 14) And 1, onoff)
        valOpt_Rel_Manual_Lvl = CType((word >> 15) And 1, onoff)
        valOpt_Rel_Lvl = Mainform.MakeInt16(data, p + 2)
        valOpt_Rel_MaxCurr = Mainform.MakeInt16(data, p + 4)
        valOpt_Rel_Output_Current = Mainform.MakeInt16(data, p + 6)
        valOpt_Rel_Errs = data(p + 8)
    End Sub

    Public Overrides Function ToString() As String
        Return "DMX: " & valOpt_Rel_Adr.ToString & ", " & If(valOpt_Rel_Lvl > 0, "ON", "OFF")
    End Function

    <Browsable(False)>
    Public ReadOnly Property Number() As Short
        Get
            Return valNumber
        End Get
    End Property

    ''' <summary>
    ''' DMX address 1..512.
    ''' </summary>
    Public Property Opt_Rel_Adr() As Integer
        Get
            Return valOpt_Rel_Adr
        End Get
        Set(ByVal value As Integer)
            If value < 1 Or value > 512 Then Throw New ArgumentOutOfRangeException("Opt_Rel_Adr", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..512")
            valOpt_Rel_Adr = value
        End Set
    End Property

    Public Property Opt_Rel_Lvl() As Integer
        Get
            Return valOpt_Rel_Lvl
        End Get
        Set(ByVal value As Integer)
            valOpt_Rel_Lvl = value
        End Set
    End Property

    Public Property Opt_Rel_Backup_Lvl() As onoff
        Get
            Return valOpt_Rel_Backup_Lvl
        End Get
        Set(ByVal value As onoff)
            valOpt_Rel_Backup_Lvl = value
        End Set
    End Property

    Public Property Opt_Rel_Manual_Lvl() As onoff
        Get
            Return valOpt_Rel_Manual_Lvl
        End Get
        Set(ByVal value As onoff)
            valOpt_Rel_Manual_Lvl = value
        End Set
    End Property

    Public ReadOnly Property Opt_Rel_MaxCurr() As String
        Get
            Return (valOpt_Rel_MaxCurr / 10).ToString("0.0", Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Public ReadOnly Property Opt_Rel_Output_Current() As String
        Get
            Return (valOpt_Rel_Output_Current / 10).ToString("0.0", Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    Public ReadOnly Property Opt_Rel_Errs() As Byte
        Get
            Return valOpt_Rel_Errs
        End Get
    End Property

End Class

''' <summary>
''' Shows a PWM level (0..65280 = 0..100 %) as a bar in front of the value.
''' </summary>
Public Class VisualizedPWMConverter
    Inherits UITypeEditor

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim lvl As Double = Math.Max(0, Math.Min(65280, CDbl(e.Value)))
        Dim r As Rectangle = e.Bounds
        e.Graphics.FillRectangle(Brushes.White, r)
        e.Graphics.FillRectangle(Brushes.Orange, r.X, r.Y, CInt(r.Width * lvl / 65280), r.Height)
    End Sub

End Class

End Namespace
