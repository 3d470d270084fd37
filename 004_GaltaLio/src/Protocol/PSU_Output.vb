Imports System.ComponentModel
Imports System.Text

Namespace Protocol
''' <summary>
''' One output of the PSU model. In the reply (0x4C52) output n has 12 bytes from 566 + 12 * n:
''' maximum current (0.1 A steps), control mode, DMX channel (16 bit), state bits (16 bit),
''' output voltage (0.1 V) and output current (0.01 A). The send side writes the first three.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class PSU_Output

    Private valNumber As Short
    Private valMaximal_Current As Integer
    Private valControlmode As Byte
    Private valChannel As Integer
    Private valState As Integer
    Private valOutput_Voltage As Integer
    Private valOutput_Current As Integer

    ''' <summary>
    ''' Defaults for an offline file: on, channel = output number, 5.0 A (10.0 A from board
    ''' revision 13).
    ''' </summary>
    Public Sub New(ByVal nr As Short, ByVal boardrev As Integer)
        valNumber = nr
        valControlmode = Protocol.Controlmode_PSU.an
        valChannel = nr + 1
        valMaximal_Current = If(boardrev >= 13, 100, 50)
    End Sub

    Public Sub New(ByVal data() As Byte)
        Me.New(0S, data)
    End Sub

    Public Sub New(ByVal nr As Short, ByVal data() As Byte)
        Dim p As Integer = 566 + 12 * nr
        valNumber = nr
        valMaximal_Current = data(p)
        valControlmode = data(p + 1)
        valChannel = Mainform.MakeInt16(data, p + 2)
        valState = Mainform.MakeInt16(data, p + 4)
        valOutput_Voltage = Mainform.MakeInt16(data, p + 6)
        valOutput_Current = Mainform.MakeInt16(data, p + 8)
    End Sub

    Public Overrides Function ToString() As String
        Return "PSU Output " & (valNumber + 1).ToString
    End Function

    Public Property Maximal_Current_PSU() As PSU_MaxStrom
        Get
            Return CType(valMaximal_Current, PSU_MaxStrom)
        End Get
        Set(ByVal value As PSU_MaxStrom)
            valMaximal_Current = value
        End Set
    End Property

    Public Property Maximal_Current_PSU_10A() As PSU_MaxStrom_10A
        Get
            Return CType(valMaximal_Current, PSU_MaxStrom_10A)
        End Get
        Set(ByVal value As PSU_MaxStrom_10A)
            valMaximal_Current = value
        End Set
    End Property

    Public Property Controlmode_PSU() As Controlmode_PSU
        Get
            Return CType(valControlmode, Controlmode_PSU)
        End Get
        Set(ByVal value As Controlmode_PSU)
            valControlmode = value
        End Set
    End Property

    Public Property Controlmode_PSU_en() As Controlmode_PSU_en
        Get
            Return CType(valControlmode, Controlmode_PSU_en)
        End Get
        Set(ByVal value As Controlmode_PSU_en)
            valControlmode = value
        End Set
    End Property

    ''' <summary>
    ''' DMX channel 1..512.
    ''' </summary>
    Public Property Channel_PSU() As Integer
        Get
            Return valChannel
        End Get
        Set(ByVal value As Integer)
            If value < 1 Or value > 512 Then Throw New ArgumentOutOfRangeException("Channel_PSU", value, My.Resources.Strings.Str_Erlaubte_Werte & "1..512")
            valChannel = value
        End Set
    End Property

    Public ReadOnly Property State_PSU() As PSU_State
        Get
            Return CType(valState, PSU_State)
        End Get
    End Property

    Public ReadOnly Property Output_Voltage_PSU() As String
        Get
            Return (valOutput_Voltage / 10).ToString("0.0", Globalization.CultureInfo.InvariantCulture) & " V"
        End Get
    End Property

    Public ReadOnly Property Output_Current_PSU() As String
        Get
            Return (valOutput_Current / 100).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " A"
        End Get
    End Property

    #Region "Property Descriptoren"

    Public Class Descriptor_Maximal_Current_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Maximal_Current_PSU", My.Resources.Strings.Name_Maximal_Current_PSU, My.Resources.Strings.Description_Maximal_Current_PSU, category)
        End Sub
    End Class

    Public Class Descriptor_Maximal_Current_PSU_10A
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Maximal_Current_PSU_10A", My.Resources.Strings.Name_Maximal_Current_PSU, My.Resources.Strings.Description_Maximal_Current_PSU, category)
        End Sub
    End Class

    Public Class Descriptor_Controlmode_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Controlmode_PSU", My.Resources.Strings.Name_Controlmode_PSU, My.Resources.Strings.Description_Controlmode_PSU, category)
        End Sub
    End Class

    Public Class Descriptor_Controlmode_PSU_en
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Controlmode_PSU_en", My.Resources.Strings.Name_Controlmode_PSU, My.Resources.Strings.Description_Controlmode_PSU, category)
        End Sub
    End Class

    Public Class Descriptor_Channel_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Channel_PSU", "Channel", "Channel", category)
        End Sub
    End Class

    Public Class Descriptor_State_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "State_PSU", My.Resources.Strings.Name_State_PSU, My.Resources.Strings.Description_State_PSU, category)
        End Sub
    End Class

    Public Class Descriptor_Output_Voltage_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Output_Voltage_PSU", "Output voltage", "Output voltage", category)
        End Sub
    End Class

    Public Class Descriptor_Output_Current_PSU
        Inherits ReplyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(GetType(PSU_Output), "Output_Current_PSU", "Output current", "Output current", category)
        End Sub
    End Class

    #End Region

End Class

End Namespace
