Imports System.ComponentModel
Imports System.Text

Namespace Protocol
''' <summary>
''' Hardware data of a DALDAREL reply (0x4C52): MAC at 236, identification texts from 242, memory
''' sizes, temperatures, supply and component versions from 377. The (OEM, board revision)
''' constructor gives an empty set for offline parameter files.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class HardwareInfo

    <Serializable()> Structure DALDAREL_HardwareInfo
        Dim valMAC() As Byte
        Dim valSerial_No As String
        Dim valPN As String
        Dim valProd_date As String
        Dim valRep_date As String
        Dim valBoardVersion As String
        Dim valBoardRev As String
        Dim valCPU_Board As String
        Dim valCPU_Manufacturer As String
        Dim valCMOS_RAM As Integer
        Dim valRAM_Size As Integer
        Dim valFlash_Size As Integer
        Dim valTemp_Board As SByte
        Dim valTemp_CPU As SByte
        Dim valTemp_max_MP As SByte
        Dim valVoltage As String
        Dim valBatt As String
        Dim valAccuState As Byte
        Dim valComponent_Info1 As String
        Dim valComponent_Info2 As String
        Dim valComponent_Info3 As String
    End Structure

    Public valHardwareInfo As DALDAREL_HardwareInfo

    Public Sub New(ByVal _oem As Integer, ByVal boardrev As String)
        With valHardwareInfo
            .valMAC = New Byte(5) {}
            .valSerial_No = "" : .valPN = "" : .valProd_date = "" : .valRep_date = ""
            .valBoardVersion = boardrev : .valBoardRev = boardrev
            .valCPU_Board = "" : .valCPU_Manufacturer = "" : .valVoltage = "" : .valBatt = ""
            .valComponent_Info1 = "" : .valComponent_Info2 = "" : .valComponent_Info3 = ""
        End With
    End Sub

    Public Sub New(ByVal data() As Byte)
        Dim e As Encoding = Encoding.ASCII
        With valHardwareInfo
            .valMAC = New Byte(5) {}
            Array.Copy(data, 236, .valMAC, 0, 6)
            .valSerial_No = e.GetString(data, 242, 8)
            .valPN = e.GetString(data, 250, 16)
            .valProd_date = e.GetString(data, 266, 8)
            .valRep_date = e.GetString(data, 274, 8)
            .valBoardVersion = e.GetString(data, 282, 8)
            .valBoardRev = .valBoardVersion.Trim(Chr(0))
            .valCPU_Board = e.GetString(data, 290, 16)
            .valCPU_Manufacturer = e.GetString(data, 306, 16)
            .valCMOS_RAM = Mainform.MakeInt16(data, 358)
            .valRAM_Size = Mainform.MakeInt32(data, 377)
            .valFlash_Size = Mainform.MakeInt32(data, 381)
            .valTemp_Board = CSByte(If(data(385) > 127, CInt(data(385)) - 256, data(385)))
            .valTemp_CPU = CSByte(If(data(386) > 127, CInt(data(386)) - 256, data(386)))
            .valTemp_max_MP = CSByte(If(data(387) > 127, CInt(data(387)) - 256, data(387)))
            .valVoltage = e.GetString(data, 388, 5)
            .valBatt = e.GetString(data, 393, 5)
            .valAccuState = data(398)
            .valComponent_Info1 = e.GetString(data, 399, 16)
            .valComponent_Info2 = e.GetString(data, 415, 16)
            .valComponent_Info3 = e.GetString(data, 431, 16)
        End With
    End Sub

    Public Overrides Function ToString() As String
        Return "..."
    End Function

    Public ReadOnly Property Serial_No() As String
        Get
            Return valHardwareInfo.valSerial_No.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property PN() As String
        Get
            Return valHardwareInfo.valPN.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property Prod_date() As String
        Get
            Return valHardwareInfo.valProd_date.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property Rep_date() As String
        Get
            Return valHardwareInfo.valRep_date.Trim(Chr(0))
        End Get
    End Property

    Public Property BoardVersion() As String
        Get
            Return valHardwareInfo.valBoardVersion.Trim(Chr(0))
        End Get
        Set(ByVal value As String)
            valHardwareInfo.valBoardVersion = value
        End Set
    End Property

    Public Property BoardRev() As String
        Get
            Return valHardwareInfo.valBoardRev
        End Get
        Set(ByVal value As String)
            valHardwareInfo.valBoardRev = value
        End Set
    End Property

    Public ReadOnly Property CPU_Board() As String
        Get
            Return valHardwareInfo.valCPU_Board.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property CPU_Manufacturer() As String
        Get
            Return valHardwareInfo.valCPU_Manufacturer.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property CMOS_RAM() As Integer
        Get
            Return valHardwareInfo.valCMOS_RAM
        End Get
    End Property

    Public ReadOnly Property RAM_Size() As Integer
        Get
            Return valHardwareInfo.valRAM_Size
        End Get
    End Property

    Public ReadOnly Property Flash_Size() As Integer
        Get
            Return valHardwareInfo.valFlash_Size
        End Get
    End Property

    Public ReadOnly Property Temp_Board() As String
        Get
            Return valHardwareInfo.valTemp_Board.ToString & " °C"
        End Get
    End Property

    Public ReadOnly Property Temp_CPU() As String
        Get
            Return valHardwareInfo.valTemp_CPU.ToString & " °C"
        End Get
    End Property

    Public ReadOnly Property Temp_max_MP() As String
        Get
            Return valHardwareInfo.valTemp_max_MP.ToString & " °C"
        End Get
    End Property

    Public ReadOnly Property Voltage() As String
        Get
            Return valHardwareInfo.valVoltage.Trim(Chr(0)) & " V"
        End Get
    End Property

    Public ReadOnly Property Batt() As String
        Get
            Return valHardwareInfo.valBatt.Trim(Chr(0)) & " V"
        End Get
    End Property

    Public ReadOnly Property AccuState() As Byte
        Get
            Return valHardwareInfo.valAccuState
        End Get
    End Property

    Public ReadOnly Property Component_Info1() As String
        Get
            Return valHardwareInfo.valComponent_Info1.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property Component_Info2() As String
        Get
            Return valHardwareInfo.valComponent_Info2.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property Component_Info3() As String
        Get
            Return valHardwareInfo.valComponent_Info3.Trim(Chr(0))
        End Get
    End Property

    Public ReadOnly Property MAC() As String
        Get
            Return BitConverter.ToString(valHardwareInfo.valMAC).Replace("-", ":")
        End Get
    End Property

    #Region "Property Descriptoren"

    Public Class Descriptor_Batt
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Batt", My.Resources.Strings.Name_Batt, My.Resources.Strings.Description_Batt, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_CMOS_RAM
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "CMOS_RAM", My.Resources.Strings.Name_CMOS_RAM, My.Resources.Strings.Description_CMOS_RAM, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Component_Info
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Component_Info1", My.Resources.Strings.Name_Component_Info, My.Resources.Strings.Description_Component_Info, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Component_Info1
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Component_Info1", My.Resources.Strings.Name_Component_Info1, My.Resources.Strings.Description_Component_Info1, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Component_Info2
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Component_Info2", My.Resources.Strings.Name_Component_Info2, My.Resources.Strings.Description_Component_Info2, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Component_Info3
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Component_Info3", My.Resources.Strings.Name_Component_Info3, My.Resources.Strings.Description_Component_Info3, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_EEPROM_Size
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "CMOS_RAM", My.Resources.Strings.Name_EEPROM_Size, My.Resources.Strings.Description_EEPROM_Size, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Mac
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "MAC", My.Resources.Strings.Name_MAC, My.Resources.Strings.Description_MAC, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_PN
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "PN", My.Resources.Strings.Name_PN, My.Resources.Strings.Description_PN, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Prod_date
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Prod_date", "Production date", "Production date", "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_RAM_Size
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "RAM_Size", My.Resources.Strings.Name_RAM_Size, My.Resources.Strings.Description_RAM_Size, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_RAM_Size_String
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "RAM_Size", My.Resources.Strings.Name_RAM_Size, My.Resources.Strings.Description_RAM_Size, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Rep_date
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Rep_date", "Repair date", "Repair date", "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Serial_No
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Serial_No", My.Resources.Strings.Name_Serial_No, My.Resources.Strings.Description_Serial_No, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Temp_Board
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Temp_Board", My.Resources.Strings.Name_Temp_Board, My.Resources.Strings.Description_Temp_Board, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Temp_CPU
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Temp_CPU", My.Resources.Strings.Name_Temp_CPU, My.Resources.Strings.Description_Temp_CPU, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Temp_max_MP
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Temp_max_MP", My.Resources.Strings.Name_Temp_max_MP, My.Resources.Strings.Description_Temp_max_MP, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_Voltage
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "Voltage", My.Resources.Strings.Name_Voltage, My.Resources.Strings.Description_Voltage, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_HWInfo_CPU_Board
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "CPU_Board", My.Resources.Strings.Name_CPU_Board, My.Resources.Strings.Description_CPU_Board, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_HWInfo_CPU_Manufacturer
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "CPU_Manufacturer", My.Resources.Strings.Name_CPU_Manufacturer, My.Resources.Strings.Description_CPU_Manufacturer, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    Public Class Descriptor_BoardVersion
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(HardwareInfo), "BoardVersion", My.Resources.Strings.Name_Board_Version, My.Resources.Strings.Description_Board_Version, "5. " & My.Resources.Strings.Str_Einstellungen)
        End Sub
    End Class

    ''' <summary>
    ''' Flash size row shown with the unit the caller names (kByte or MByte).
    ''' </summary>
    Public Class Descriptor_Flash_Size
        Inherits ReplyDescriptor

        Private ReadOnly unit As String

        Public Sub New(ByVal unit As String)
            MyBase.New(GetType(HardwareInfo), "Flash_Size", My.Resources.Strings.Name_Flash_Size, My.Resources.Strings.Description_Flash_Size, "5. " & My.Resources.Strings.Str_Einstellungen)
            Me.unit = unit
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return MyBase.GetValue(component).ToString & " " & unit
        End Function

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
    End Class

    #End Region

End Class

End Namespace
