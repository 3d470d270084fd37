Option Strict On
Imports System
Imports System.ComponentModel

Namespace Protocol
''' <summary>
''' Holds the timeout codes of two DMX inputs and eight DMX outputs and presents them as text
''' choices in a property grid. The codes come either from fixed defaults or from fixed offsets in a
''' device byte block, and they live in the public structure valMG_Timeout, which the string
''' properties read and write. The string properties map each code to a resource text and back, and
''' outputs add a hold choice for code 0. GetProperties gives the grid ten descriptor objects whose
''' GetValue and SetValue call those string properties on the component passed in. ToString
''' condenses the same texts into one summary line.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class MG_Timeouts
    Implements ICustomTypeDescriptor

#Region "Variables"
    ''' <summary>
    ''' Kept as a public field, not a property, so its members can be assigned in place. A property
    ''' would hand back a copy of the structure, and the member assignments in this class would no
    ''' longer compile.
    ''' </summary>
    Public valMG_Timeout As S_MG_Timeout
    ''' <summary>
    ''' Holds the single byte at offset 29 of the block, or 0 when the object is built without one.
    ''' Unlike the timeout codes, it is kept as a Byte and is not part of valMG_Timeout.
    ''' </summary>
    Private nwprot As Byte
    ''' <summary>
    ''' After the block constructor this names the same array the caller passed in. After the
    ''' parameterless constructor it is Nothing, the default for an array field, so any code that
    ''' reads it must allow for both cases.
    ''' </summary>
    Private my_daten() As Byte
    ''' <summary>
    ''' Typed as the OEM enumeration. The CType in the block constructor converts whatever number
    ''' sits at offset 14, and a Visual Basic enum conversion does not require that number to match
    ''' a declared member.
    ''' </summary>
    Private oem As OEM
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Defaults for when there is no device block: both inputs get 2 and every output gets 1. With
    ''' this constructor, my_daten and oem keep their default values.
    ''' </summary>
    Sub New()
        ' The defaults are written as codes straight into the structure, not through the string
        ' setters, so the str fields stay Nothing here. The getters only need the codes, so a new
        ' object displays correctly anyway.
        valMG_Timeout.valDMXIn1_Tmo = 2
        valMG_Timeout.valDMXIn2_Tmo = 2
        ' Outputs default to 1 rather than 0. A new object therefore shows Str_1, not the hold
        ' text, on every output, and ToString shortens all eight output texts instead of writing
        ' H.
        valMG_Timeout.valDMXOut1_Tmo = 1
        valMG_Timeout.valDMXOut2_Tmo = 1
        valMG_Timeout.valDMXOut3_Tmo = 1
        valMG_Timeout.valDMXOut4_Tmo = 1
        valMG_Timeout.valDMXOut5_Tmo = 1
        valMG_Timeout.valDMXOut6_Tmo = 1
        valMG_Timeout.valDMXOut7_Tmo = 1
        ' With output 8 set, all ten codes have a default, the same ten that the block constructor
        ' reads from the device, so the getters see a set code on either path.
        valMG_Timeout.valDMXOut8_Tmo = 1

        ' Assigned even though a Byte field already starts at 0, so this constructor visibly sets
        ' the same fields as the block constructor, which takes the byte at offset 29 instead.
        nwprot = 0
    End Sub

    ''' <summary>
    ''' Keeps the caller's array itself, not a copy, so later writes to that array show through
    ''' my_daten. Codes are stored as read. Values outside the ranges the properties know are not
    ''' corrected here.
    ''' </summary>
    Sub New(ByVal data() As Byte)
        ' From here on, data and my_daten are the same array, so the reads below can use either
        ' name and see the same bytes.
        my_daten = data
        ' oem is set from the value MakeInt16 builds at offset 14, cast to OEM.
        oem = CType(Mainform.MakeInt16(data, 14), OEM)

        ' Input codes sit 10 bytes apart, at offsets 44 and 54. Output n sits at 124 + 10 × (n −
        ' 1), so output 8 is at 124 + 70 = 194. Every offset is fixed, so the block must be long
        ' enough for all of them.
        valMG_Timeout.valDMXIn1_Tmo = Mainform.MakeInt16(my_daten, 44)
        ' Input 2 lies ten bytes after input 1 (44 + 10 = 54). The output run starts 70 bytes
        ' later, at 124, so the block holds two separate groups of codes with a gap between them.
        valMG_Timeout.valDMXIn2_Tmo = Mainform.MakeInt16(my_daten, 54)
        ' Each result is stored unchanged in its Integer field. A code such as 11 from the device
        ' stays 11, and only the getter folds it to Str_1 when it is displayed, so the stored code
        ' and the shown text can disagree until the user edits the row.
        valMG_Timeout.valDMXOut1_Tmo = Mainform.MakeInt16(my_daten, 124)
        valMG_Timeout.valDMXOut2_Tmo = Mainform.MakeInt16(my_daten, 134)
        valMG_Timeout.valDMXOut3_Tmo = Mainform.MakeInt16(my_daten, 144)
        valMG_Timeout.valDMXOut4_Tmo = Mainform.MakeInt16(my_daten, 154)
        valMG_Timeout.valDMXOut5_Tmo = Mainform.MakeInt16(my_daten, 164)
        valMG_Timeout.valDMXOut6_Tmo = Mainform.MakeInt16(my_daten, 174)
        valMG_Timeout.valDMXOut7_Tmo = Mainform.MakeInt16(my_daten, 184)
        ' Offset 194 is the last start position read here, so the block must reach at least to 194
        ' plus however many bytes MakeInt16 takes from that position.
        valMG_Timeout.valDMXOut8_Tmo = Mainform.MakeInt16(my_daten, 194)

        ' nwprot is the single byte at offset 29, read straight from the array, so the block must
        ' hold at least 30 bytes.
        nwprot = data(29)
    End Sub
#End Region

#Region "Properties"
#Region "Input"
    ''' <summary>
    ''' Inputs know codes 1 to 10 only, with no hold choice. The getter shows any other code, 0
    ''' included, as the text for 1 but leaves the stored code alone. So an out-of-range code from
    ''' the device displays as 1 and stays as it is until the user picks a value.
    ''' </summary>
    Public Property DMXIn1_Tmo_String() As String
        Get
            ' The getter is a pure lookup that changes no field, so the grid, the descriptors and
            ' ToString can call it any number of times, in any order. Example: a stored code of 7
            ' returns Str_7, and a stored code of 11 returns Str_1.
            Select Case valMG_Timeout.valDMXIn1_Tmo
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
                ' Because of this Case Else, every Integer code yields one of the ten input texts.
                ' ToString relies on that when it shortens the result.
                Case Else : Return My.Resources.Strings.Str_1
            End Select
        End Get
        Set(ByVal value As String)
            ' The raw text is stored before it is matched and is kept even when it matches no
            ' choice. The getters read only the code set below.
            valMG_Timeout.strDMXIn1_Tmo = value
            ' Cases are tried in order and the first equal resource string wins, so Str_1 to
            ' Str_10 must all differ.
            Select Case value
                ' Matching follows the project's Option Compare setting. Under the default Binary
                ' comparison, a text that differs from the resource only in letter case or spacing
                ' is not equal and falls through to Case Else.
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXIn1_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXIn1_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXIn1_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXIn1_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXIn1_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXIn1_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXIn1_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXIn1_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXIn1_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXIn1_Tmo = 10
                ' Text that matches no choice falls back to code 1. This includes the hold text,
                ' which inputs do not accept.
                Case Else : valMG_Timeout.valDMXIn1_Tmo = 1
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as input 1, applied to the code read from offset 54.
    ''' </summary>
    Public Property DMXIn2_Tmo_String() As String
        Get
            ' Both inputs default to code 2, so a new object built without a block shows Str_2 for
            ' input 2 as well as for input 1.
            Select Case valMG_Timeout.valDMXIn2_Tmo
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
            ' Setting and then reading is a round trip only for the ten accepted texts. Writing
            ' Str_4 stores 4 and reads back Str_4, while writing Str_hold stores 1 and reads back
            ' Str_1.
            valMG_Timeout.strDMXIn2_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXIn2_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXIn2_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXIn2_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXIn2_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXIn2_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXIn2_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXIn2_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXIn2_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXIn2_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXIn2_Tmo = 10
                ' Because of this fallback, text from the grid can never leave the input code
                ' outside 1 to 10, although a code read from the block can be outside that range.
                Case Else : valMG_Timeout.valDMXIn2_Tmo = 1
            End Select
        End Set
    End Property
#End Region

#Region "Output"
    ''' <summary>
    ''' Outputs add code 0, shown with the hold text. Otherwise they follow the inputs: codes 1 to
    ''' 10, and any other code is shown as 1 but not stored as 1.
    ''' </summary>
    Public Property DMXOut1_Tmo_String() As String
        Get
            ' Code 0 is the one value where outputs and inputs differ: a stored 0 shows Str_hold
            ' here but Str_1 on an input. Every other code maps the same way on both.
            Select Case valMG_Timeout.valDMXOut1_Tmo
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
                ' A device code such as 12 lands here and shows Str_1. ToString then shortens it
                ' like the text for code 1 rather than writing H.
                Case Else : Return My.Resources.Strings.Str_1
            End Select
        End Get
        Set(ByVal value As String)
            ' Writing Str_hold and reading it back gives Str_hold again, because the setter stores
            ' 0 and the getter's first case maps 0 back to that text.
            valMG_Timeout.strDMXOut1_Tmo = value
            ' Str_hold is checked first, so code 0 is set only by exactly that text. Unmatched
            ' text becomes 1, not hold.
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut1_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut1_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut1_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut1_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut1_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut1_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut1_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut1_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut1_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut1_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut1_Tmo = 10
                ' Unlike the getter's Case Else, this one writes a value. After unmatched text the
                ' stored code is 1, and the code originally read from the block is gone.
                Case Else : valMG_Timeout.valDMXOut1_Tmo = 1
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as output 1, applied to the code read from offset 134. Outputs 3 to 8 repeat it
    ''' for offsets 144 to 194.
    ''' </summary>
    Public Property DMXOut2_Tmo_String() As String
        Get
            ' Output 2 takes its code from offset 134 (124 + 10) or the default 1. Its cases must
            ' stay in step with output 1, because ToString and the output descriptors treat every
            ' output the same way.
            Select Case valMG_Timeout.valDMXOut2_Tmo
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
            ' Only output 2's two fields in the structure change here; the other channels are
            ' untouched.
            valMG_Timeout.strDMXOut2_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut2_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut2_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut2_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut2_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut2_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut2_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut2_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut2_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut2_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut2_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut2_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut2_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut3_Tmo_String() As String
        Get
            ' Output 3 takes its code from offset 144 (124 + 2 × 10) or the default 1.
            Select Case valMG_Timeout.valDMXOut3_Tmo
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
            ' Writing any text here updates only valDMXOut3_Tmo and strDMXOut3_Tmo.
            valMG_Timeout.strDMXOut3_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut3_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut3_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut3_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut3_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut3_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut3_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut3_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut3_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut3_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut3_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut3_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut3_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut4_Tmo_String() As String
        Get
            ' Output 4 takes its code from offset 154 (124 + 3 × 10) or the default 1.
            Select Case valMG_Timeout.valDMXOut4_Tmo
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
            ' Writing any text here updates only valDMXOut4_Tmo and strDMXOut4_Tmo.
            valMG_Timeout.strDMXOut4_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut4_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut4_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut4_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut4_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut4_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut4_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut4_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut4_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut4_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut4_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut4_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut4_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut5_Tmo_String() As String
        Get
            ' Output 5 takes its code from offset 164 (124 + 4 × 10) or the default 1.
            Select Case valMG_Timeout.valDMXOut5_Tmo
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
            ' Writing any text here updates only valDMXOut5_Tmo and strDMXOut5_Tmo.
            valMG_Timeout.strDMXOut5_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut5_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut5_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut5_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut5_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut5_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut5_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut5_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut5_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut5_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut5_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut5_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut5_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut6_Tmo_String() As String
        Get
            ' Output 6 takes its code from offset 174 (124 + 5 × 10) or the default 1.
            Select Case valMG_Timeout.valDMXOut6_Tmo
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
            ' Writing any text here updates only valDMXOut6_Tmo and strDMXOut6_Tmo.
            valMG_Timeout.strDMXOut6_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut6_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut6_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut6_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut6_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut6_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut6_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut6_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut6_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut6_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut6_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut6_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut6_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut7_Tmo_String() As String
        Get
            ' Output 7 takes its code from offset 184 (124 + 6 × 10) or the default 1.
            Select Case valMG_Timeout.valDMXOut7_Tmo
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
            ' Writing any text here updates only valDMXOut7_Tmo and strDMXOut7_Tmo.
            valMG_Timeout.strDMXOut7_Tmo = value
            Select Case value
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut7_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut7_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut7_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut7_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut7_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut7_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut7_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut7_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut7_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut7_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut7_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut7_Tmo = 1
            End Select
        End Set
    End Property

    Public Property DMXOut8_Tmo_String() As String
        Get
            ' Output 8 takes its code from offset 194 (124 + 7 × 10), the last code in the block,
            ' or the default 1.
            Select Case valMG_Timeout.valDMXOut8_Tmo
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
            valMG_Timeout.strDMXOut8_Tmo = value
            Select Case value
                ' For a new object, writing Str_hold here changes the last part of the summary
                ' from the shortened Str_1 to H.
                Case My.Resources.Strings.Str_hold : valMG_Timeout.valDMXOut8_Tmo = 0
                Case My.Resources.Strings.Str_1 : valMG_Timeout.valDMXOut8_Tmo = 1
                Case My.Resources.Strings.Str_2 : valMG_Timeout.valDMXOut8_Tmo = 2
                Case My.Resources.Strings.Str_3 : valMG_Timeout.valDMXOut8_Tmo = 3
                Case My.Resources.Strings.Str_4 : valMG_Timeout.valDMXOut8_Tmo = 4
                Case My.Resources.Strings.Str_5 : valMG_Timeout.valDMXOut8_Tmo = 5
                Case My.Resources.Strings.Str_6 : valMG_Timeout.valDMXOut8_Tmo = 6
                Case My.Resources.Strings.Str_7 : valMG_Timeout.valDMXOut8_Tmo = 7
                Case My.Resources.Strings.Str_8 : valMG_Timeout.valDMXOut8_Tmo = 8
                Case My.Resources.Strings.Str_9 : valMG_Timeout.valDMXOut8_Tmo = 9
                Case My.Resources.Strings.Str_10 : valMG_Timeout.valDMXOut8_Tmo = 10
                Case Else : valMG_Timeout.valDMXOut8_Tmo = 1
            End Select
        End Set
    End Property
#End Region
#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds the one-line summary in the form "In1-In2 / Out1-Out2-Out3-Out4-Out5-Out6-Out7-Out8",
    ''' for example "a-b / c-d-e-f-g-h-i-j". Each part is that channel's display text with its end
    ''' cut off.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The ten temporaries are filled outputs first, then inputs. The fill order has no effect,
        ' because only the final concatenation decides where each part appears.
        Dim tmpDMXIn1_Tmo As String
        Dim tmpDMXIn2_Tmo As String
        Dim tmpDMXOut1_Tmo As String
        Dim tmpDMXOut2_Tmo As String
        Dim tmpDMXOut3_Tmo As String
        Dim tmpDMXOut4_Tmo As String
        Dim tmpDMXOut5_Tmo As String
        Dim tmpDMXOut6_Tmo As String
        Dim tmpDMXOut7_Tmo As String
        Dim tmpDMXOut8_Tmo As String
        Dim em As Integer

        ' em is how many characters are cut from the end of each display text: 2 when the language
        ' is Lang_enum.deutsch, 4 otherwise. For example, with em = 4 a 7-character text keeps its
        ' first 3. The resource texts for 1 to 10 must end in a suffix of exactly that length in
        ' each language, or the summary keeps or loses the wrong characters.
        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
            em = 2
        Else
            em = 4
        End If
        ' The hold text is not shortened but replaced by "H". Only outputs can show it, since only
        ' code 0 on an output yields Str_hold.
        If DMXOut1_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut1_Tmo = "H"
        Else
            ' Remove throws if the display text is shorter than em, so every text for codes 1 to
            ' 10 must be at least em characters long.
            tmpDMXOut1_Tmo = DMXOut1_Tmo_String.Remove(DMXOut1_Tmo_String.Length - em, em)
        End If
        ' Each output property is read twice, once for the comparison and once inside Remove. Both
        ' reads give the same text because the getters change no state.
        If DMXOut2_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut2_Tmo = "H"
        Else
            ' Remove starts at Length - em and removes em characters, which reaches exactly the
            ' end of the string. Only the trailing suffix is dropped, and the front of the text is
            ' kept.
            tmpDMXOut2_Tmo = DMXOut2_Tmo_String.Remove(DMXOut2_Tmo_String.Length - em, em)
        End If
        If DMXOut3_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut3_Tmo = "H"
        Else
            tmpDMXOut3_Tmo = DMXOut3_Tmo_String.Remove(DMXOut3_Tmo_String.Length - em, em)
        End If
        If DMXOut4_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut4_Tmo = "H"
        Else
            tmpDMXOut4_Tmo = DMXOut4_Tmo_String.Remove(DMXOut4_Tmo_String.Length - em, em)
        End If
        If DMXOut5_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut5_Tmo = "H"
        Else
            tmpDMXOut5_Tmo = DMXOut5_Tmo_String.Remove(DMXOut5_Tmo_String.Length - em, em)
        End If
        If DMXOut6_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut6_Tmo = "H"
        Else
            tmpDMXOut6_Tmo = DMXOut6_Tmo_String.Remove(DMXOut6_Tmo_String.Length - em, em)
        End If
        If DMXOut7_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut7_Tmo = "H"
        Else
            tmpDMXOut7_Tmo = DMXOut7_Tmo_String.Remove(DMXOut7_Tmo_String.Length - em, em)
        End If
        If DMXOut8_Tmo_String = My.Resources.Strings.Str_hold Then
            tmpDMXOut8_Tmo = "H"
        Else
            tmpDMXOut8_Tmo = DMXOut8_Tmo_String.Remove(DMXOut8_Tmo_String.Length - em, em)
        End If
        ' Inputs have no hold case, so their texts are always shortened.
        tmpDMXIn1_Tmo = DMXIn1_Tmo_String.Remove(DMXIn1_Tmo_String.Length - em, em)
        ' An input holding code 0 or any other out-of-range code shows Str_1 and is shortened like
        ' that text. It never becomes H.
        tmpDMXIn2_Tmo = DMXIn2_Tmo_String.Remove(DMXIn2_Tmo_String.Length - em, em)

        ' The layout is fixed: a hyphen between the two inputs, " / " before the outputs, and a
        ' hyphen between each pair of outputs, which makes eight hyphen separators in all.
        ' Example: with all defaults and no hold, the two input parts are the shortened Str_2 and
        ' the eight output parts are the shortened Str_1.
        Return tmpDMXIn1_Tmo & "-" & tmpDMXIn2_Tmo & " / " & tmpDMXOut1_Tmo & "-" & tmpDMXOut2_Tmo & "-" & _
                                                            tmpDMXOut3_Tmo & "-" & tmpDMXOut4_Tmo & "-" & _
                                                            tmpDMXOut5_Tmo & "-" & tmpDMXOut6_Tmo & "-" & _
                                                            tmpDMXOut7_Tmo & "-" & tmpDMXOut8_Tmo
    End Function
#End Region

#Region "ICustomTypeDescriptor"
    ''' <summary>
    ''' Each pass-through passes noCustomTypeDesc = True so TypeDescriptor reads the class's own
    ''' metadata. Without it, the call would come back into this interface and recurse without end.
    ''' </summary>
    Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    ''' <summary>
    ''' With True this finds the converter named on the class, VTPropertyTypeConverter, through its
    ''' attribute.
    ''' </summary>
    Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    ''' <summary>
    ''' The requested editor base type is passed on unchanged, so the editor is looked up from the
    ''' class's own metadata, as with the other pass-throughs.
    ''' </summary>
    Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        ' The class declares no events, so this lookup only reports what TypeDescriptor finds in
        ' the type's metadata.
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        ' The attribute filter is handed on to TypeDescriptor here, unlike GetProperties, which
        ' ignores its filter.
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Delegates with no filter so both overloads return the same set.
    ''' </summary>
    Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' The attribute filter is ignored. Every call builds ten new descriptors and returns them in
    ''' the same order: the two inputs, then the eight outputs.
    ''' </summary>
    Public Function GetProperties(ByVal attributes As Attribute()) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        ' Passing Nothing starts an empty collection, which the Add calls below fill one
        ' descriptor at a time.
        Dim pdc As New PropertyDescriptorCollection(Nothing)

        ' The collection returns the descriptors in the order they are added. A grid that sorts
        ' rows by name still places "DMX Input1" and "DMX Input2" before the outputs, because "I"
        ' sorts before "O".
        pdc.Add(New Descriptor_DMXIn1_Tmo())
        pdc.Add(New Descriptor_DMXIn2_Tmo())
        ' No descriptor keeps a reference to this object. The grid passes the component back into
        ' GetValue and SetValue, where it is cast to MG_Timeouts.
        pdc.Add(New Descriptor_DMXOut1_Tmo())
        pdc.Add(New Descriptor_DMXOut2_Tmo())
        pdc.Add(New Descriptor_DMXOut3_Tmo())
        pdc.Add(New Descriptor_DMXOut4_Tmo())
        pdc.Add(New Descriptor_DMXOut5_Tmo())
        pdc.Add(New Descriptor_DMXOut6_Tmo())
        pdc.Add(New Descriptor_DMXOut7_Tmo())
        pdc.Add(New Descriptor_DMXOut8_Tmo())

        ' The collection is rebuilt on every call, so a change to the descriptor set takes effect
        ' on the next call, with no cache to clear.
        Return pdc
    End Function

    ''' <summary>
    ''' Every descriptor reads and writes this object, so the owner is always Me. The descriptors
    ''' rely on the component being an MG_Timeouts.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
#End Region

#Region "Custom Descriptors"
    ''' <summary>
    ''' Exposes DMXIn1_Tmo_String to the property grid under the name "DMX Input1". The ten
    ''' descriptor classes differ only in name, description, backing property and converter, so a
    ''' change to one should be carried to the others of its kind.
    ''' </summary>
    Public Class Descriptor_DMXIn1_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' RefreshProperties.All makes the grid reread every property after an edit, so the
            ' other rows and the object's summary are redrawn too. Inputs use
            ' MGTimeoutsInputStringConverter. The converter should offer only texts the input
            ' setter accepts, or the choice falls back to 1.
            MyBase.New("DMX Input1" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXIn1 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsInputStringConverter))})
        End Sub

        ''' <summary>
        ''' There is no reset: CanResetValue is False and ResetValue does nothing, so the grid
        ''' offers no Reset for these rows.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' ComponentType names MG_Timeouts, the same type that GetValue and SetValue cast to.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        ''' <summary>
        ''' CType throws InvalidCastException for any component that is not an MG_Timeouts.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, MG_Timeouts).DMXIn1_Tmo_String
        End Function

        ''' <summary>
        ''' The row is not read-only, so the grid lets the user edit it, and each edit goes through
        ''' SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' String matches the type of DMXIn1_Tmo_String, so GetValue returns the getter's text
        ''' without conversion.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ''' <summary>
        ''' CStr turns the grid's value into text. The setter then maps it to a code and falls back
        ''' to 1 when it matches no choice.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Setting through the descriptor is the same as assigning the property directly. The
            ' setter's rules, including the str field update and the fallback to 1, apply
            ' unchanged.
            CType(component, MG_Timeouts).DMXIn1_Tmo_String = CStr(value)
        End Sub

        ''' <summary>
        ''' False keeps the value from showing as changed (bold) in the grid and from being written
        ''' out by designer serialization.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Same as the first input descriptor, bound to DMXIn2_Tmo_String, whose code comes from offset
    ''' 54.
    ''' </summary>
    Public Class Descriptor_DMXIn2_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' Only the display name and description differ from input 1. It uses the same input
            ' converter, so both input rows offer the same choices.
            MyBase.New("DMX Input2" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXIn2 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsInputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reading through the getter means an out-of-range code from offset 54 reaches the
            ' grid as Str_1.
            Return CType(component, MG_Timeouts).DMXIn2_Tmo_String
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
            ' A text written here changes only input 2's code and text; input 1 is untouched.
            CType(component, MG_Timeouts).DMXIn2_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Output descriptors use MGTimeoutsOutputStringConverter. The setter behind them also accepts
    ''' the hold text, mapping it to code 0.
    ''' </summary>
    Public Class Descriptor_DMXOut1_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' Code 0 can be set from the grid only if MGTimeoutsOutputStringConverter yields text
            ' exactly equal to Str_hold, because the setter matches by equality.
            MyBase.New("DMX Output1" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut1 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns Str_hold for code 0, the case that ToString writes as H.
            Return CType(component, MG_Timeouts).DMXOut1_Tmo_String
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
            ' Text that matches no output choice stores code 1 here, as it does for the inputs.
            CType(component, MG_Timeouts).DMXOut1_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut2_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The attributes are the same as for output 1 apart from the name "DMX Output2" and
            ' its description. All eight output rows use the same converter.
            MyBase.New("DMX Output2" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut2 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 134, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut2_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 2, after which the second output
            ' part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut2_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut3_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The row is named "DMX Output3". Only the name and description set it apart from the
            ' other output rows.
            MyBase.New("DMX Output3" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut3 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 144, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut3_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 3, after which the third output
            ' part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut3_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut4_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The row is named "DMX Output4". Only the name and description set it apart from the
            ' other output rows.
            MyBase.New("DMX Output4" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut4 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 154, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut4_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 4, after which the fourth output
            ' part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut4_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut5_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The row is named "DMX Output5". Only the name and description set it apart from the
            ' other output rows.
            MyBase.New("DMX Output5" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut5 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 164, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut5_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 5, after which the fifth output
            ' part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut5_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut6_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The row is named "DMX Output6". Only the name and description set it apart from the
            ' other output rows.
            MyBase.New("DMX Output6" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut6 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 174, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut6_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 6, after which the sixth output
            ' part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut6_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut7_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' The row is named "DMX Output7". Only the name and description set it apart from the
            ' other output rows.
            MyBase.New("DMX Output7" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut7 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 184, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut7_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 7, after which the seventh
            ' output part of ToString becomes H.
            CType(component, MG_Timeouts).DMXOut7_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Public Class Descriptor_DMXOut8_Tmo
        Inherits PropertyDescriptor

        Sub New()
            ' "DMX Output8" is the last descriptor that GetProperties adds.
            MyBase.New("DMX Output8" _
                  , New Attribute() {CategoryAttribute.Data, _
                                    New RefreshPropertiesAttribute(RefreshProperties.All), _
                                     New DescriptionAttribute("DMXOut8 Timeout"), _
                                     New TypeConverterAttribute(GetType(MGTimeoutsOutputStringConverter))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(MG_Timeouts)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Shows the code from offset 194, or the default 1, through the output getter.
            Return CType(component, MG_Timeouts).DMXOut8_Tmo_String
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
            ' Writing the hold text here stores code 0 for output 8, after which the last part of
            ' ToString becomes H.
            CType(component, MG_Timeouts).DMXOut8_Tmo_String = CStr(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
#End Region


#Region "Struct"
    ''' <summary>
    ''' Plain data holder, serializable like its owner class. The val fields hold the codes the
    ''' getters read: inputs 1 to 10, outputs 0 to 10. Codes read from a device block may lie
    ''' outside these ranges.
    ''' </summary>
    <Serializable()> _
    Public Structure S_MG_Timeout
        ''' <summary>
        ''' Under Option Strict On a narrowing assignment would not compile, so these Integer fields
        ''' take MakeInt16's result without loss.
        ''' </summary>
        Public valDMXIn1_Tmo As Integer
        Public valDMXIn2_Tmo As Integer
        ''' <summary>
        ''' The output fields follow channel order 1 to 8, matching offsets 124 to 194 in the block
        ''' constructor.
        ''' </summary>
        Public valDMXOut1_Tmo As Integer
        Public valDMXOut2_Tmo As Integer
        Public valDMXOut3_Tmo As Integer
        Public valDMXOut4_Tmo As Integer
        Public valDMXOut5_Tmo As Integer
        Public valDMXOut6_Tmo As Integer
        Public valDMXOut7_Tmo As Integer
        Public valDMXOut8_Tmo As Integer

        ''' <summary>
        ''' Each str field holds the last text passed to its setter, verbatim. The getters never
        ''' read these fields, so they can disagree with the val fields, for example after unmatched
        ''' text set the code to 1.
        ''' </summary>
        Public strDMXIn1_Tmo As String
        ''' <summary>
        ''' Neither constructor assigns the str fields, so each one stays Nothing until its setter
        ''' first runs.
        ''' </summary>
        Public strDMXIn2_Tmo As String
        Public strDMXOut1_Tmo As String
        Public strDMXOut2_Tmo As String
        Public strDMXOut3_Tmo As String
        Public strDMXOut4_Tmo As String
        Public strDMXOut5_Tmo As String
        Public strDMXOut6_Tmo As String
        Public strDMXOut7_Tmo As String
        Public strDMXOut8_Tmo As String
    End Structure
#End Region
End Class
End Namespace
