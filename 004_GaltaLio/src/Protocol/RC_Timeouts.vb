' Holds eight output timeout codes, loads them from a byte block or uses defaults, and shows them
' in a property grid as localized text. Each code is an Int32 in valRC_Timeout. The DMXOutN_Tmo
' properties convert between that integer and a resource string, where 0 stands for the Str_hold
' text and 1 to 10 for Str_1 to Str_10. The ICustomTypeDescriptor implementation replaces
' reflection, so GetProperties publishes exactly eight nested PropertyDescriptor classes. Each
' descriptor calls back into one of those string properties on the instance that GetPropertyOwner
' returns. ToString combines the eight current texts into one dash-separated summary.
Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' The class-level TypeConverter and Serializable attributes apply to the object as a whole. The
''' per-output converters are attached separately, in the constructor of each nested descriptor.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class RC_Timeouts
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Value container for the timeouts. The Int32 fields hold the numeric codes, which are 0 to 10
    ''' when written through the property setters. The String fields hold the last text passed to a
    ''' setter.
    ''' </summary>
    <Serializable()> Public Structure S_RC_Timeout
        'Output Timeout
        Public DMXOut1_Tmo As Int32
        Public DMXOut2_Tmo As Int32
        Public DMXOut3_Tmo As Int32
        Public DMXOut4_Tmo As Int32
        Public DMXOut5_Tmo As Int32
        Public DMXOut6_Tmo As Int32
        Public DMXOut7_Tmo As Int32
        Public DMXOut8_Tmo As Int32
        'Input Start Timeout
        Public strDMXIn1_Tmo As String
        Public strDMXIn2_Tmo As String
        Public strDMXIn3_Tmo As String
        Public strDMXIn4_Tmo As String
        Public strDMXIn5_Tmo As String
        Public strDMXIn6_Tmo As String
        Public strDMXIn7_Tmo As String
        Public strDMXIn8_Tmo As String
        'Output Timeout
        Public strDMXOut1_Tmo As String
        Public strDMXOut2_Tmo As String
        Public strDMXOut3_Tmo As String
        Public strDMXOut4_Tmo As String
        Public strDMXOut5_Tmo As String
        Public strDMXOut6_Tmo As String
        Public strDMXOut7_Tmo As String
        Public strDMXOut8_Tmo As String
    End Structure 'Output Timeouts


    ''' <summary>
    ''' Single backing store shared by both constructors, the eight properties and ToString. It is a
    ''' field rather than a property, so assignments such as valRC_Timeout.DMXOut1_Tmo = 1 change
    ''' this instance's copy of the structure in place.
    ''' </summary>
    Public valRC_Timeout As S_RC_Timeout

    ''' <summary>
    ''' Set to 0 by the integer constructor, or read from byte 29 by the byte constructor.
    ''' </summary>
    Private nwprot As Byte
    ''' <summary>
    ''' Reference to the array passed to the byte constructor. Assigning an array does not copy it,
    ''' so later changes the caller makes to that array are visible through this field. The integer
    ''' constructor leaves it Nothing.
    ''' </summary>
    Private my_daten() As Byte
    ''' <summary>
    ''' Set from the integer argument, or from the Int16 read at offset 14 of the data.
    ''' </summary>
    Private oem As OEM

    ''' <summary>
    ''' Builds a default instance. Every output code starts at 1, which the getters show as the
    ''' Str_1 text, and no byte array is kept.
    ''' </summary>
    Public Sub New(ByVal _oem As Integer)
        ' CType to an enum does not check that the integer is a defined member, so any Int32 value
        ' is accepted as the OEM value.
        oem = CType(_oem, OEM)
        'Modem_RC-Start
        valRC_Timeout.DMXOut1_Tmo = 1
        valRC_Timeout.DMXOut2_Tmo = 1
        valRC_Timeout.DMXOut3_Tmo = 1
        valRC_Timeout.DMXOut4_Tmo = 1
        valRC_Timeout.DMXOut5_Tmo = 1
        valRC_Timeout.DMXOut6_Tmo = 1
        valRC_Timeout.DMXOut7_Tmo = 1
        valRC_Timeout.DMXOut8_Tmo = 1

        ' The integer constructor sets nwprot to 0 explicitly, while the byte constructor reads it
        ' from the data.
        nwprot = 0
    End Sub

    ''' <summary>
    ''' Decodes a settings block from fixed offsets: the OEM value at 14, nwprot at 29 and the eight
    ''' output codes from 124 onward. The array must reach the highest offset MakeInt16 reads, 194.
    ''' A shorter array makes the indexing throw, and the constructor does not catch that exception.
    ''' </summary>
    Public Sub New(ByVal data() As Byte)
        my_daten = data
        ' The OEM value is read from the passed data itself rather than from my_daten, although
        ' both name the same array.
        oem = CType(Mainform.MakeInt16(data, 14), OEM)

        'Modem_RC-Start
        valRC_Timeout.DMXOut1_Tmo = Mainform.MakeInt16(my_daten, 124)
        valRC_Timeout.DMXOut2_Tmo = Mainform.MakeInt16(my_daten, 134)
        valRC_Timeout.DMXOut3_Tmo = Mainform.MakeInt16(my_daten, 144)
        valRC_Timeout.DMXOut4_Tmo = Mainform.MakeInt16(my_daten, 154)
        valRC_Timeout.DMXOut5_Tmo = Mainform.MakeInt16(my_daten, 164)
        valRC_Timeout.DMXOut6_Tmo = Mainform.MakeInt16(my_daten, 174)
        valRC_Timeout.DMXOut7_Tmo = Mainform.MakeInt16(my_daten, 184)
        valRC_Timeout.DMXOut8_Tmo = Mainform.MakeInt16(my_daten, 194)

        ' Byte 29 is taken as a single raw byte, unlike the fields read through MakeInt16.
        nwprot = data(29)

    End Sub

    ''' <summary>
    ''' Shows output 1's code as display text for the property grid. For example, a stored 15 from
    ''' the byte constructor is shown as Str_1, while the field still holds 15.
    ''' </summary>
    Public Property DMXOut1_Tmo() As String
        Get
            ' The getter reads the integer on every call, so the text always follows the latest
            ' code and the current resource language.
            Select Case valRC_Timeout.DMXOut1_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                ' This fallback covers negative codes and codes above 10, which only the byte
                ' constructor can produce.
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' The raw text is recorded before matching, so strDMXOut1_Tmo holds the caller's input
            ' even when it is not recognized.
            valRC_Timeout.strDMXOut1_Tmo = value
            ' Select Case on strings takes the first matching branch. Text that matches no
            ' resource string, such as an empty string, sets the code to 1. Writing back the Str_1
            ' text shown for a stored 15 turns the field into 1, so an out-of-range code does not
            ' survive a round trip through the grid.
            Select Case value
                ' Hold maps to code 0, the only code that ToString summarizes as "H".
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut1_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut1_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut1_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut1_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut1_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut1_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut1_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut1_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut1_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut1_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut1_Tmo = 10
                Case Else : valRC_Timeout.DMXOut1_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same text-to-code mapping as DMXOut1_Tmo, applied to valRC_Timeout.DMXOut2_Tmo, which the
    ''' byte constructor reads from offset 134.
    ''' </summary>
    Public Property DMXOut2_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut2_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                ' Codes outside 0 to 10 are shown as Str_1 without changing the stored field.
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Keeps the raw input in strDMXOut2_Tmo before matching it.
            valRC_Timeout.strDMXOut2_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut2_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut2_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut2_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut2_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut2_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut2_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut2_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut2_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut2_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut2_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut2_Tmo = 10
                ' Unmatched text falls back to code 1, the same value the integer constructor
                ' uses.
                Case Else : valRC_Timeout.DMXOut2_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 3, whose code the byte constructor reads from offset 144.
    ''' </summary>
    Public Property DMXOut3_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut3_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut3_Tmo; an unmatched text still ends as code 1.
            valRC_Timeout.strDMXOut3_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut3_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut3_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut3_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut3_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut3_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut3_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut3_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut3_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut3_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut3_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut3_Tmo = 10
                Case Else : valRC_Timeout.DMXOut3_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 4, whose code is read from offset 154 in the byte constructor.
    ''' </summary>
    Public Property DMXOut4_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut4_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut4_Tmo before it is converted.
            valRC_Timeout.strDMXOut4_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut4_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut4_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut4_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut4_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut4_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut4_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut4_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut4_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut4_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut4_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut4_Tmo = 10
                Case Else : valRC_Timeout.DMXOut4_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 5, whose code is read from offset 164 in the byte constructor.
    ''' </summary>
    Public Property DMXOut5_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut5_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut5_Tmo; code 0 is set only when the text equals Str_hold.
            valRC_Timeout.strDMXOut5_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut5_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut5_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut5_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut5_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut5_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut5_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut5_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut5_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut5_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut5_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut5_Tmo = 10
                Case Else : valRC_Timeout.DMXOut5_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 6, whose code is read from offset 174 in the byte constructor.
    ''' </summary>
    Public Property DMXOut6_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut6_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut6_Tmo before it is converted.
            valRC_Timeout.strDMXOut6_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut6_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut6_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut6_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut6_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut6_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut6_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut6_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut6_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut6_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut6_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut6_Tmo = 10
                Case Else : valRC_Timeout.DMXOut6_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 7, whose code is read from offset 184 in the byte constructor.
    ''' </summary>
    Public Property DMXOut7_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut7_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut7_Tmo; unmatched text gives code 1.
            valRC_Timeout.strDMXOut7_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut7_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut7_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut7_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut7_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut7_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut7_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut7_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut7_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut7_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut7_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut7_Tmo = 10
                Case Else : valRC_Timeout.DMXOut7_Tmo = 1
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Same mapping for output 8, the last block, whose code is read from offset 194 in the byte
    ''' constructor.
    ''' </summary>
    Public Property DMXOut8_Tmo() As String
        Get
            Select Case valRC_Timeout.DMXOut8_Tmo
                Case 0 : Return My.Resources.Strings.Str_hold
                Case 1 : Return My.Resources.Strings.Str_1
                Case 2 : Return My.Resources.Strings.Str_2
                Case 3 : Return My.Resources.Strings.Str_3
                Case 4 : Return My.Resources.Strings.Str_4
                Case 5 : Return My.Resources.Strings.Str_5
                Case 6 : Return My.Resources.Strings.Str_6
                Case 7 : Return My.Resources.Strings.Str_7
                Case 8 : Return My.Resources.Strings.Str_8
                Case 9 : Return My.Resources.Strings.Str_9
                Case 10 : Return My.Resources.Strings.Str_10
                Case Else : Return My.Resources.Strings.Str_1
            End Select

        End Get
        Set(ByVal value As String)
            ' Raw input goes to strDMXOut8_Tmo before it is converted.
            valRC_Timeout.strDMXOut8_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valRC_Timeout.DMXOut8_Tmo = 0
                Case My.Resources.Strings.Str_1 : valRC_Timeout.DMXOut8_Tmo = 1
                Case My.Resources.Strings.Str_2 : valRC_Timeout.DMXOut8_Tmo = 2
                Case My.Resources.Strings.Str_3 : valRC_Timeout.DMXOut8_Tmo = 3
                Case My.Resources.Strings.Str_4 : valRC_Timeout.DMXOut8_Tmo = 4
                Case My.Resources.Strings.Str_5 : valRC_Timeout.DMXOut8_Tmo = 5
                Case My.Resources.Strings.Str_6 : valRC_Timeout.DMXOut8_Tmo = 6
                Case My.Resources.Strings.Str_7 : valRC_Timeout.DMXOut8_Tmo = 7
                Case My.Resources.Strings.Str_8 : valRC_Timeout.DMXOut8_Tmo = 8
                Case My.Resources.Strings.Str_9 : valRC_Timeout.DMXOut8_Tmo = 9
                Case My.Resources.Strings.Str_10 : valRC_Timeout.DMXOut8_Tmo = 10
                Case Else : valRC_Timeout.DMXOut8_Tmo = 1
            End Select

        End Set
    End Property


    ''' <summary>
    ''' Builds a one-line summary of all eight outputs in order. Each output gives "H" if its
    ''' display text equals Str_hold. Otherwise it gives that text with its last l characters
    ''' removed. The parts are joined with single dashes.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String
        Dim l As Integer
        Dim v1 As String
        Dim v2 As String
        Dim v3 As String
        Dim v4 As String
        Dim v5 As String
        Dim v6 As String
        Dim v7 As String
        Dim v8 As String


        ' l is the number of trailing characters removed from each non-hold text: 2 when the
        ' program language is German, 4 for any other language. Each Str_1 to Str_10 resource text
        ' must be at least l characters long, or String.Remove throws ArgumentOutOfRangeException.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            l = 2
        Else
            l = 4
        End If

        ' Compares the getter's text, not the raw code, so an out-of-range code is summarized like
        ' code 1. For example, with l = 4 and a 7-character text, Remove(3, 4) keeps the first 3
        ' characters.
        If DMXOut1_Tmo = My.Resources.Strings.Str_hold Then
            v1 = "H"
        Else
            ' Calls the getter twice, once for the text and once for its length, and both calls
            ' return the same string for the same code.
            v1 = DMXOut1_Tmo.Remove(DMXOut1_Tmo.Length - l, l)
        End If


        ' Output 2 follows the same hold-or-trim rule as output 1.
        If DMXOut2_Tmo = My.Resources.Strings.Str_hold Then
            v2 = "H"
        Else
            v2 = DMXOut2_Tmo.Remove(DMXOut2_Tmo.Length - l, l)
        End If


        ' Output 3, same rule.
        If DMXOut3_Tmo = My.Resources.Strings.Str_hold Then
            v3 = "H"
        Else
            v3 = DMXOut3_Tmo.Remove(DMXOut3_Tmo.Length - l, l)
        End If


        ' Output 4, same rule.
        If DMXOut4_Tmo = My.Resources.Strings.Str_hold Then
            v4 = "H"
        Else
            v4 = DMXOut4_Tmo.Remove(DMXOut4_Tmo.Length - l, l)
        End If


        ' Output 5, same rule.
        If DMXOut5_Tmo = My.Resources.Strings.Str_hold Then
            v5 = "H"
        Else
            v5 = DMXOut5_Tmo.Remove(DMXOut5_Tmo.Length - l, l)
        End If


        ' Output 6, same rule.
        If DMXOut6_Tmo = My.Resources.Strings.Str_hold Then
            v6 = "H"
        Else
            v6 = DMXOut6_Tmo.Remove(DMXOut6_Tmo.Length - l, l)
        End If


        ' Output 7, same rule.
        If DMXOut7_Tmo = My.Resources.Strings.Str_hold Then
            v7 = "H"
        Else
            v7 = DMXOut7_Tmo.Remove(DMXOut7_Tmo.Length - l, l)
        End If


        ' Output 8, same rule, completing the eight parts.
        If DMXOut8_Tmo = My.Resources.Strings.Str_hold Then
            v8 = "H"
        Else
            v8 = DMXOut8_Tmo.Remove(DMXOut8_Tmo.Length - l, l)
        End If

        ' Eight parts joined by seven dashes. For example, with outputs 1 and 2 on hold and the
        ' rest at the default code 1, the result is "H-H-" followed by six copies of the trimmed
        ' Str_1 text, separated by dashes.
        s = v1 & "-" & v2 & "-" & v3 & "-" & v4 & "-" & v5 & "-" & v6 & "-" & v7 & "-" & v8

        Return s
    End Function

    ' All the methods required to implement ICustomTypeDescriptor.
    ' In almost all cases, these methods should be implemented exactly as
    ' shown below.

    Public Function GetAttributes() As AttributeCollection _
       Implements ICustomTypeDescriptor.GetAttributes
        ' Each pass-through below calls TypeDescriptor with noCustomTypeDesc set to True.
        ' TypeDescriptor then uses the type's own metadata instead of calling back into this
        ' ICustomTypeDescriptor implementation, which would recurse without end.
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String _
       Implements ICustomTypeDescriptor.GetClassName
        ' Class name taken from metadata, with no custom descriptor involved.
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String _
       Implements ICustomTypeDescriptor.GetComponentName
        ' Component name resolved by TypeDescriptor for this instance.
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter _
       Implements ICustomTypeDescriptor.GetConverter
        ' Returns the converter found through the type's attributes, which here means the
        ' class-level TypeConverterAttribute.
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor _
       Implements ICustomTypeDescriptor.GetDefaultEvent
        ' Default event taken from metadata.
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor _
       Implements ICustomTypeDescriptor.GetDefaultProperty
        ' Default property taken from metadata, not from the eight descriptors that GetProperties
        ' builds.
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) _
       As Object _
       Implements ICustomTypeDescriptor.GetEditor
        ' Editor lookup for the requested base type, taken from metadata.
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection _
       Implements ICustomTypeDescriptor.GetEvents
        ' Events come from metadata; only properties are replaced by this class.
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As _
       EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        ' Filtered events, also taken from metadata.
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection _
        Implements ICustomTypeDescriptor.GetProperties

        ' The parameterless overload passes Nothing, so both overloads return the same eight
        ' descriptors.
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Ignores the attributes filter and all reflected members. A grid sees exactly Output1 to
    ''' Output8 in this order, and public members such as valRC_Timeout are not listed. Each call
    ''' creates a new collection and new descriptor instances.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) _
       As PropertyDescriptorCollection _
       Implements ICustomTypeDescriptor.GetProperties
        ' Create a collection object to hold property descriptors
        Dim pds As New PropertyDescriptorCollection(Nothing)
        pds.Add(New Descriptor_DMXOut1_Tmo)
        pds.Add(New Descriptor_DMXOut2_Tmo)
        pds.Add(New Descriptor_DMXOut3_Tmo)
        pds.Add(New Descriptor_DMXOut4_Tmo)
        pds.Add(New Descriptor_DMXOut5_Tmo)
        pds.Add(New Descriptor_DMXOut6_Tmo)
        pds.Add(New Descriptor_DMXOut7_Tmo)
        pds.Add(New Descriptor_DMXOut8_Tmo)

        Return pds
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) _
    As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        ' Every descriptor receives this instance as its component, and GetValue and SetValue cast
        ' it back to RC_Timeouts.
        Return Me
    End Function

    ''' <summary>
    ''' Shows DMXOut1_Tmo in the grid as a string property named Output1. Reads and writes go
    ''' through the class property, so the code mapping and its fallback to 1 apply to every edit.
    ''' </summary>
    Public Class Descriptor_DMXOut1_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            ' The attributes set the data category, RefreshProperties.All (the grid requeries all
            ' properties after an edit), a description, and MGTimeoutsOutputStringConverter as
            ' this property's converter.
            MyBase.New("Output1", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out1 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            ' CanResetValue returns False, so the grid offers no reset; this matches the empty
            ' ResetValue.
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                ' Ties the descriptor to RC_Timeouts, the type GetValue and SetValue cast to.
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' DirectCast throws InvalidCastException for any component that is not an RC_Timeouts.
            ' GetPropertyOwner supplies the instance itself, so the grid path passes the right
            ' type.
            Return DirectCast(component, RC_Timeouts).DMXOut1_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        ''' <summary>
        ''' Does nothing, so the stored code stays as it was.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' CStr turns the edited value into text, and the class setter maps it to a code, so an
            ' unmatched text becomes 1.
            CType(component, RC_Timeouts).DMXOut1_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern as Descriptor_DMXOut1_Tmo, bound to DMXOut2_Tmo under the grid name Output2.
    ''' </summary>
    Public Class Descriptor_DMXOut2_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output2", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out2 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            ' No reset is offered for output 2 either.
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Reads the localized text through the getter, so a code outside 0 to 10 shows as
            ' Str_1.
            Return DirectCast(component, RC_Timeouts).DMXOut2_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Writing goes through the DMXOut2_Tmo setter, which also updates strDMXOut2_Tmo.
            CType(component, RC_Timeouts).DMXOut2_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut3_Tmo under the grid name Output3.
    ''' </summary>
    Public Class Descriptor_DMXOut3_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output3", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out3 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut3_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut3_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' The setter does the text-to-code conversion, with a fallback to 1.
            CType(component, RC_Timeouts).DMXOut3_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut4_Tmo under the grid name Output4.
    ''' </summary>
    Public Class Descriptor_DMXOut4_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output4", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out4 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut4_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut4_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Edited text is converted by the DMXOut4_Tmo setter.
            CType(component, RC_Timeouts).DMXOut4_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut5_Tmo under the grid name Output5.
    ''' </summary>
    Public Class Descriptor_DMXOut5_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output5", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out5 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut5_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut5_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Edited text is converted by the DMXOut5_Tmo setter.
            CType(component, RC_Timeouts).DMXOut5_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut6_Tmo under the grid name Output6.
    ''' </summary>
    Public Class Descriptor_DMXOut6_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output6", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out6 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut6_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut6_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Edited text is converted by the DMXOut6_Tmo setter.
            CType(component, RC_Timeouts).DMXOut6_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut7_Tmo under the grid name Output7.
    ''' </summary>
    Public Class Descriptor_DMXOut7_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output7", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out7 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut7_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut7_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Edited text is converted by the DMXOut7_Tmo setter.
            CType(component, RC_Timeouts).DMXOut7_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Same pattern, bound to DMXOut8_Tmo under the grid name Output8, the last entry GetProperties
    ''' adds.
    ''' </summary>
    Public Class Descriptor_DMXOut8_Tmo
        Inherits PropertyDescriptor

        Public Sub New()
            MyBase.New("Output8", _
            New Attribute() { _
            CategoryAttribute.Data, _
            New RefreshPropertiesAttribute( _
                RefreshProperties.All), _
            New DescriptionAttribute("Out8 Timeout"), _
            New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})

        End Sub

        Public Overrides Function CanResetValue( _
           ByVal component As Object) As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(RC_Timeouts)
            End Get
        End Property
        Public Overrides Function GetValue( _
           ByVal component As Object) As Object
            ' Text comes from the DMXOut8_Tmo getter.
            Return DirectCast(component, RC_Timeouts).DMXOut8_Tmo
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False 'ReadOnly attribute is not set
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Property value to be returned from GetValue must
                ' be convertible to type returned from this property
                Return GetType(String)
            End Get
        End Property
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub
        Public Overrides Sub SetValue( _
           ByVal component As Object, ByVal value As Object)
            ' Edited text is converted by the DMXOut8_Tmo setter, which also records it in
            ' strDMXOut8_Tmo.
            CType(component, RC_Timeouts).DMXOut8_Tmo = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue( _
           ByVal component As Object) As Boolean
            ' Indicates to the designer whether the property value
            ' should be persisted. Static persistence in 
            ' InitializeComponent is never generated for read-only
            ' properties, but this method is internally called to 
            ' determine whether to call ResetValue 
            Return False
        End Function

    End Class

End Class
End Namespace
