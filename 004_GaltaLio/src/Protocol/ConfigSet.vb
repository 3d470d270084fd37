' Wraps values read from a device configuration byte buffer as objects a property grid can show
' and edit, each linked to its own UITypeEditor by the Editor attribute. PasswordConfig reads a
' six-byte ASCII password, either at a fixed offset or at the start of the buffer for one OEM. The
' three TimeUnitConfig classes each read a 16-bit value and a multiplier byte for one of four
' ParameterTypus kinds, using a different base offset and record stride, or fill fixed defaults
' when built from an OEM. RCParameterConfig holds ten SlaveParameterSet objects built from the
' same buffer. VTPropertyTypeConverter lets the designer expand such objects and build them in
' code.
Imports System.Windows.Forms
Imports System.Text

Namespace Protocol

    ' =========================================================================================================
    ' Struktur für die vom Modul unterstützten Bytes 
    ' =========================================================================================================
    <Serializable()> <System.ComponentModel.Editor(GetType(PasswordUIEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Class PasswordConfig

        ''' <summary>
        ''' Six spaces are the default, so a password that is never set still has six characters;
        ''' the Password getter trims only null characters, so these spaces are kept.
        ''' </summary>
        Public valPassword As String = "      "

        ''' <summary>
        ''' Keeps the six-space default.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The buffer must hold at least 215 bytes, because six bytes are read from offset 209; a
        ''' shorter array makes GetString throw.
        ''' </summary>
        Public Sub New(ByVal data() As Byte) ' Normal
            Dim myencoding As Encoding = Encoding.ASCII
            ' ASCII decoding turns each byte above 127 into '?', so the string always has exactly
            ' six characters.
            valPassword = myencoding.GetString(data, 209, 6)
        End Sub

        ''' <summary>
        ''' Only OemMasterPortRM is decoded, from the first six bytes of data; for any other OEM the
        ''' six-space default stays.
        ''' </summary>
        Public Sub New(ByVal _oem As OEM, ByVal data() As Byte)
            Select Case _oem
                Case OEM.OemMasterPortRM
                    Dim myencoding As Encoding = Encoding.ASCII
                    valPassword = myencoding.GetString(data, 0, 6)
                Case Else
            End Select

        End Sub

        ''' <summary>
        ''' The property grid shows this mask instead of the real password, whatever its length.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "******"
        End Function

        Public Property Password() As String
            Get
                ' Removes padding nulls at both ends, so a buffer holding "abc" followed by three
                ' zero bytes gives "abc".
                Return valPassword.Trim(vbNullChar)
            End Get
            Set(ByVal Value As String)
                valPassword = Value
            End Set
        End Property
    End Class

    <Serializable()> <System.ComponentModel.Editor(GetType(TimeUnitUIEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Class TimeUnitConfig

        ''' <summary>
        ''' Selects the unit in ToString: 0 is µs, 1 is ms, 2 is s, and any other value shows the
        ''' bare number.
        ''' </summary>
        Private valMultiplier As Byte
        Private valValue As Integer
        ''' <summary>
        ''' Record index used only while the constructor computes offsets.
        ''' </summary>
        Private mypos As Integer = 0

        ''' <summary>
        ''' The defaults depend only on typus; _oem is not read. A typus outside the four cases
        ''' leaves both fields at 0.
        ''' </summary>
        Public Sub New(ByVal _oem As OEM, ByVal typus As ParameterTypus)

            Select Case typus
                Case ParameterTypus.Break
                    valMultiplier = 0
                    valValue = 200
                Case ParameterTypus.MAB
                    valMultiplier = 0
                    valValue = 20
                Case ParameterTypus.MBB
                    valMultiplier = 0
                    valValue = 0
                Case ParameterTypus.MBSL
                    valMultiplier = 0
                    valValue = 0
            End Select
        End Sub

        ''' <summary>
        ''' Each record is 30 bytes long and holds four 16-bit values at 36 to 43 and then four
        ''' multiplier bytes at 44 to 47. For _pos = 2 and MAB, the multiplier is read from 45 + 60
        ''' = 105 and the value from 38 + 60 = 98.
        ''' </summary>
        Public Sub New(ByVal data() As Byte, ByVal _pos As Integer, ByVal typus As ParameterTypus)
            mypos = _pos
            Select Case typus
                Case ParameterTypus.Break
                    valMultiplier = data(44 + mypos * 30)
                    ' Mainform.MakeInt16 reads a 16-bit value that starts at the given offset.
                    valValue = Mainform.MakeInt16(data, 36 + mypos * 30)
                Case ParameterTypus.MAB
                    valMultiplier = data(45 + mypos * 30)
                    valValue = Mainform.MakeInt16(data, 38 + mypos * 30)
                Case ParameterTypus.MBB
                    valMultiplier = data(46 + mypos * 30)
                    valValue = Mainform.MakeInt16(data, 40 + mypos * 30)
                Case ParameterTypus.MBSL
                    valMultiplier = data(47 + mypos * 30)
                    valValue = Mainform.MakeInt16(data, 42 + mypos * 30)
            End Select
        End Sub

        ''' <summary>
        ''' multi must fit in a Byte (0 to 255) when it is stored in valMultiplier.
        ''' </summary>
        Public Sub New(ByVal value As Integer, ByVal multi As Integer)
            valMultiplier = multi
            valValue = value
        End Sub

        ''' <summary>
        ''' Gives the text shown in the property grid, for example Value 200 with Multiplier 1 gives
        ''' "200 ms".
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case valMultiplier
                Case 0
                    Return valValue.ToString & " µs"
                Case 1
                    Return valValue.ToString & " ms"
                Case 2
                    Return valValue.ToString & " s"
                Case Else
                    Return valValue.ToString
            End Select
        End Function

        Public Property Value() As Integer
            Get
                Return valValue
            End Get
            Set(ByVal Value As Integer)
                valValue = Value
            End Set
        End Property

        Public Property Multiplier() As Byte
            Get
                Return valMultiplier
            End Get
            Set(ByVal Value As Byte)
                valMultiplier = Value
            End Set
        End Property
    End Class

    <Serializable()> <System.ComponentModel.Editor(GetType(TimeUnitUIEditor2), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Class TimeUnitConfig2

        Private valMultiplier As Byte
        Private valValue As Integer
        Private mypos As Integer = 0

        ''' <summary>
        ''' Inside each 40-byte record the values lie at 30 to 37 and the multipliers at 38 to 41.
        ''' For _pos = 1 and Break, the multiplier comes from 38 + 40 = 78 and the value from 30 +
        ''' 40 = 70.
        ''' </summary>
        Public Sub New(ByVal data() As Byte, ByVal _pos As Integer, ByVal typus As ParameterTypus)
            mypos = _pos
            Select Case typus
                Case ParameterTypus.Break
                    valMultiplier = data(38 + mypos * 40)
                    valValue = Mainform.MakeInt16(data, 30 + mypos * 40)
                Case ParameterTypus.MAB
                    valMultiplier = data(39 + mypos * 40)
                    valValue = Mainform.MakeInt16(data, 32 + mypos * 40)
                Case ParameterTypus.MBB
                    valMultiplier = data(40 + mypos * 40)
                    valValue = Mainform.MakeInt16(data, 34 + mypos * 40)
                Case ParameterTypus.MBSL
                    valMultiplier = data(41 + mypos * 40)
                    valValue = Mainform.MakeInt16(data, 36 + mypos * 40)
            End Select
        End Sub

        Public Sub New(ByVal value As Integer, ByVal multi As Integer)
            valMultiplier = multi
            valValue = value
        End Sub

        Public Overrides Function ToString() As String
            Select Case valMultiplier
                Case 0
                    Return valValue.ToString & " µs"
                Case 1
                    Return valValue.ToString & " ms"
                Case 2
                    Return valValue.ToString & " s"
                Case Else
                    Return valValue.ToString
            End Select
        End Function

        ''' <summary>
        ''' Both OEM branches set the same defaults. For any other OEM, or any typus outside the
        ''' four cases, Value and Multiplier stay 0, which ToString shows as "0 µs".
        ''' </summary>
        Public Sub New(ByVal _oem As OEM, ByVal typus As ParameterTypus)

            If _oem = OEM.OemDaldarelMasterGate Then
                Select Case typus
                    Case ParameterTypus.Break
                        valMultiplier = 0
                        valValue = 200
                    Case ParameterTypus.MAB
                        valMultiplier = 0
                        valValue = 20
                    Case ParameterTypus.MBB
                        valMultiplier = 0
                        valValue = 0
                    Case ParameterTypus.MBSL
                        valMultiplier = 0
                        valValue = 0
                End Select
            ElseIf _oem = OEM.OemMasterPortRM Then
                Select Case typus
                    Case ParameterTypus.Break
                        valMultiplier = 0
                        valValue = 200
                    Case ParameterTypus.MAB
                        valMultiplier = 0
                        valValue = 20
                    Case ParameterTypus.MBB
                        valMultiplier = 0
                        valValue = 0
                    Case ParameterTypus.MBSL
                        valMultiplier = 0
                        valValue = 0
                End Select
            End If

        End Sub

        Public Property Value() As Integer
            Get
                Return valValue
            End Get
            Set(ByVal Value As Integer)
                valValue = Value
            End Set
        End Property

        Public Property Multiplier() As Byte
            Get
                Return valMultiplier
            End Get
            Set(ByVal Value As Byte)
                valMultiplier = Value
            End Set
        End Property
    End Class

    <Serializable()> <System.ComponentModel.Editor(GetType(TimeUnitUIEditor3), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Class TimeUnitConfig3

        Private valMultiplier As Byte
        Private valValue As Integer
        Private mypos As Integer = 0

        ''' <summary>
        ''' The revision is only stored and returned by Revision; it does not change which offsets
        ''' the constructor reads.
        ''' </summary>
        Private valRevision As String = String.Empty

        ''' <summary>
        ''' Inside each 76-byte record the values lie at 22 to 29 and the multipliers at 30 to 33.
        ''' For _pos = 3 and MBSL, the multiplier comes from 33 + 228 = 261 and the value from 28 +
        ''' 228 = 256.
        ''' </summary>
        Public Sub New(ByVal data() As Byte, ByVal _pos As Integer, ByVal typus As ParameterTypus, ByVal Revision As String)
            valRevision = Revision
            mypos = _pos
            Select Case typus
                Case ParameterTypus.Break
                    valMultiplier = data(30 + mypos * 76)
                    valValue = Mainform.MakeInt16(data, 22 + mypos * 76)
                Case ParameterTypus.MAB
                    valMultiplier = data(31 + mypos * 76)
                    valValue = Mainform.MakeInt16(data, 24 + mypos * 76)
                Case ParameterTypus.MBB
                    valMultiplier = data(32 + mypos * 76)
                    valValue = Mainform.MakeInt16(data, 26 + mypos * 76)
                Case ParameterTypus.MBSL
                    valMultiplier = data(33 + mypos * 76)
                    valValue = Mainform.MakeInt16(data, 28 + mypos * 76)
            End Select
        End Sub

        Public Sub New(ByVal value As Integer, ByVal multi As Integer)
            valMultiplier = multi
            valValue = value
        End Sub

        Public Overrides Function ToString() As String
            Select Case valMultiplier
                Case 0
                    Return valValue.ToString & " µs"
                Case 1
                    Return valValue.ToString & " ms"
                Case 2
                    Return valValue.ToString & " s"
                Case Else
                    Return valValue.ToString
            End Select
        End Function

        ''' <summary>
        ''' Sets the same defaults as TimeUnitConfig2: Break is 200, MAB is 20, and MBB and MBSL are
        ''' 0, all with multiplier 0. Any other OEM leaves every field at 0.
        ''' </summary>
        Public Sub New(ByVal _oem As OEM, ByVal typus As ParameterTypus)

            If _oem = OEM.OemDaldarelMasterGate Then
                Select Case typus
                    Case ParameterTypus.Break
                        valMultiplier = 0
                        valValue = 200
                    Case ParameterTypus.MAB
                        valMultiplier = 0
                        valValue = 20
                    Case ParameterTypus.MBB
                        valMultiplier = 0
                        valValue = 0
                    Case ParameterTypus.MBSL
                        valMultiplier = 0
                        valValue = 0
                End Select
            ElseIf _oem = OEM.OemMasterPortRM Then
                Select Case typus
                    Case ParameterTypus.Break
                        valMultiplier = 0
                        valValue = 200
                    Case ParameterTypus.MAB
                        valMultiplier = 0
                        valValue = 20
                    Case ParameterTypus.MBB
                        valMultiplier = 0
                        valValue = 0
                    Case ParameterTypus.MBSL
                        valMultiplier = 0
                        valValue = 0
                End Select
            End If

        End Sub

        Public Property Value() As Integer
            Get
                Return valValue
            End Get
            Set(ByVal Value As Integer)
                valValue = Value
            End Set
        End Property

        Public Property Multiplier() As Byte
            Get
                Return valMultiplier
            End Get
            Set(ByVal Value As Byte)
                valMultiplier = Value
            End Set
        End Property

        Public Property Revision() As String
            Get
                Return valRevision
            End Get
            Set(ByVal Value As String)
                valRevision = Value
            End Set
        End Property
    End Class

    <Serializable()> <System.ComponentModel.Editor(GetType(RCParameterUIEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Class RCParameterConfig

        ''' <summary>
        ''' Sets of slave parameters, looked up by slave index through the default property.
        ''' </summary>
        Private valSlavePrmSet() As SlaveParameterSet

        ''' <summary>
        ''' Every SlaveParameterSet gets its index and the whole buffer, so each set reads its own
        ''' part of data.
        ''' </summary>
        Public Sub New(ByVal data() As Byte)
            ReDim valSlavePrmSet(10)
            For i As Int16 = 0 To 9
                valSlavePrmSet(i) = New SlaveParameterSet(i, data)
            Next
        End Sub

        ''' <summary>
        ''' As the default property, it allows access such as config(3) to reach the set for slave
        ''' 3.
        ''' </summary>
        Default Property SlavePrmSet(ByVal i As Int16) As SlaveParameterSet
            Get
                Return valSlavePrmSet(i)
            End Get
            Set(ByVal Value As SlaveParameterSet)
                valSlavePrmSet(i) = Value
            End Set
        End Property

        ''' <summary>
        ''' The grid shows "..." in place of a summary, which means the user has to open the editor
        ''' to see the sets.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "..."
        End Function
    End Class

    'Stellt eine Klasse dar, die Konvertierungsaufgaben für ein anderes Datentypformat von Umrechnung von, zu Umrechnung zu anderen, allgemeinen Werttypen, sowie Zugriff auf Standardwerte und Untereigenschaften erleichtert.
    Public Class VTPropertyTypeConverter : Inherits System.ComponentModel.ExpandableObjectConverter
        Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        End Function

        ''' <summary>
        ''' Reports that the object can become an InstanceDescriptor, which the designer uses to
        ''' write code that rebuilds it. Every other target type is passed to the base converter.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            If (destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor)) Then Return True Else Return MyBase.CanConvertTo(context, destinationType)
        End Function

    End Class

End Namespace
