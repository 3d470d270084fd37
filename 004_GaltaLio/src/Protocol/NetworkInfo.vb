Imports System.ComponentModel
Imports System.Text

Namespace Protocol
''' <summary>
''' Network statistics of a DALDAREL reply (0x4C52): 23 unsigned 32-bit counters from 674 in the
''' order RX/TX packets, bytes, errors, dropped, multicast, collisions and the detailed error
''' counts, then the Ethernet media code at 766.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class NetworkInfo

    Private ReadOnly valCounter(22) As Long
    Private valEth_media As Byte

    Public Sub New(ByVal _oem As Integer)
    End Sub

    Public Sub New(ByVal data() As Byte)
        For i As Integer = 0 To 22
            valCounter(i) = Mainform.MakeInt32(data, 674 + 4 * i) And &HFFFFFFFFL
        Next
        valEth_media = data(766)
    End Sub

    Public Overrides Function ToString() As String
        Return "..."
    End Function

    Public ReadOnly Property Eth_media_value() As Byte
        Get
            Return valEth_media
        End Get
    End Property

    Public ReadOnly Property RX_Packets() As Long
        Get
            Return valCounter(0)
        End Get
    End Property

    Public ReadOnly Property TX_Packets() As Long
        Get
            Return valCounter(1)
        End Get
    End Property

    Public ReadOnly Property RX_Bytes() As Long
        Get
            Return valCounter(2)
        End Get
    End Property

    Public ReadOnly Property TX_Bytes() As Long
        Get
            Return valCounter(3)
        End Get
    End Property

    Public ReadOnly Property RX_Errors() As Long
        Get
            Return valCounter(4)
        End Get
    End Property

    Public ReadOnly Property TX_Errors() As Long
        Get
            Return valCounter(5)
        End Get
    End Property

    Public ReadOnly Property RX_Dropped() As Long
        Get
            Return valCounter(6)
        End Get
    End Property

    Public ReadOnly Property TX_Dropped() As Long
        Get
            Return valCounter(7)
        End Get
    End Property

    Public ReadOnly Property Multicast() As Long
        Get
            Return valCounter(8)
        End Get
    End Property

    Public ReadOnly Property Collisions() As Long
        Get
            Return valCounter(9)
        End Get
    End Property

    Public ReadOnly Property RX_Length_Errors() As Long
        Get
            Return valCounter(10)
        End Get
    End Property

    Public ReadOnly Property RX_Over_Errors() As Long
        Get
            Return valCounter(11)
        End Get
    End Property

    Public ReadOnly Property RX_CRC_Errors() As Long
        Get
            Return valCounter(12)
        End Get
    End Property

    Public ReadOnly Property RX_Frame_Errors() As Long
        Get
            Return valCounter(13)
        End Get
    End Property

    Public ReadOnly Property RX_Fifo_Errors() As Long
        Get
            Return valCounter(14)
        End Get
    End Property

    Public ReadOnly Property RX_Missed_Errors() As Long
        Get
            Return valCounter(15)
        End Get
    End Property

    Public ReadOnly Property TX_Aborted_Errors() As Long
        Get
            Return valCounter(16)
        End Get
    End Property

    Public ReadOnly Property TX_Carrier_Errors() As Long
        Get
            Return valCounter(17)
        End Get
    End Property

    Public ReadOnly Property TX_Fifo_Errors() As Long
        Get
            Return valCounter(18)
        End Get
    End Property

    Public ReadOnly Property TX_Heartbeat_Errors() As Long
        Get
            Return valCounter(19)
        End Get
    End Property

    Public ReadOnly Property TX_Window_Errors() As Long
        Get
            Return valCounter(20)
        End Get
    End Property

    Public ReadOnly Property RX_Compressed() As Long
        Get
            Return valCounter(21)
        End Get
    End Property

    Public ReadOnly Property TX_Compressed() As Long
        Get
            Return valCounter(22)
        End Get
    End Property

    #Region "Property Descriptoren"

    Public Class Descriptor_RX_Packets
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Packets", My.Resources.Strings.Name_RX_Packets, My.Resources.Strings.Description_RX_Packets, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Packets
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Packets", My.Resources.Strings.Name_TX_Packets, My.Resources.Strings.Description_TX_Packets, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Bytes
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Bytes", My.Resources.Strings.Name_RX_Bytes, My.Resources.Strings.Description_RX_Bytes, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Bytes
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Bytes", My.Resources.Strings.Name_TX_Bytes, My.Resources.Strings.Description_TX_Bytes, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Errors", My.Resources.Strings.Name_RX_Errors, My.Resources.Strings.Description_RX_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Errors", My.Resources.Strings.Name_TX_Errors, My.Resources.Strings.Description_TX_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Dropped
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Dropped", My.Resources.Strings.Name_RX_Dropped, My.Resources.Strings.Description_RX_Dropped, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Dropped
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Dropped", My.Resources.Strings.Name_TX_Dropped, My.Resources.Strings.Description_TX_Dropped, "Network")
        End Sub
    End Class

    Public Class Descriptor_Multicast
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "Multicast", My.Resources.Strings.Name_Multicast, My.Resources.Strings.Description_Multicast, "Network")
        End Sub
    End Class

    Public Class Descriptor_Collisions
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "Collisions", My.Resources.Strings.Name_Collisions, My.Resources.Strings.Description_Collisions, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Length_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Length_Errors", My.Resources.Strings.Name_RX_Length_Errors, My.Resources.Strings.Description_RX_Length_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Over_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Over_Errors", My.Resources.Strings.Name_RX_Over_Errors, My.Resources.Strings.Description_RX_Over_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_CRC_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_CRC_Errors", "RX CRC Errors", "RX CRC Errors", "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Frame_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Frame_Errors", My.Resources.Strings.Name_RX_Frame_Errors, My.Resources.Strings.Description_RX_Frame_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Fifo_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Fifo_Errors", My.Resources.Strings.Name_RX_Fifo_Errors, My.Resources.Strings.Description_RX_Fifo_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Missed_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Missed_Errors", My.Resources.Strings.Name_RX_Missed_Errors, My.Resources.Strings.Description_RX_Missed_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Aborted_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Aborted_Errors", My.Resources.Strings.Name_TX_Aborted_Errors, My.Resources.Strings.Description_TX_Aborted_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Carrier_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Carrier_Errors", My.Resources.Strings.Name_TX_Carrier_Errors, My.Resources.Strings.Description_TX_Carrier_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Fifo_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Fifo_Errors", My.Resources.Strings.Name_TX_Fifo_Errors, My.Resources.Strings.Description_TX_Fifo_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Heartbeat_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Heartbeat_Errors", My.Resources.Strings.Name_TX_Heartbeat_Errors, My.Resources.Strings.Description_TX_Heartbeat_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Window_Errors
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Window_Errors", My.Resources.Strings.Name_TX_Window_Errors, My.Resources.Strings.Description_TX_Window_Errors, "Network")
        End Sub
    End Class

    Public Class Descriptor_RX_Compressed
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "RX_Compressed", My.Resources.Strings.Name_RX_Compressed, My.Resources.Strings.Description_RX_Compressed, "Network")
        End Sub
    End Class

    Public Class Descriptor_TX_Compressed
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "TX_Compressed", My.Resources.Strings.Name_TX_Compressed, My.Resources.Strings.Description_TX_Compressed, "Network")
        End Sub
    End Class

    Public Class Descriptor_Ethmedia
        Inherits ReplyDescriptor

        Public Sub New()
            MyBase.New(GetType(NetworkInfo), "Eth_media_value", My.Resources.Strings.Name_EthMedia, My.Resources.Strings.Description_EthMedia, "Network")
        End Sub
    End Class

    #End Region

End Class

''' <summary>
''' All counters of a DALDAREL reply in one object: the start counters and the network
''' statistics, read from the same packet.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class AllCountersInfo

    Private ReadOnly valCounters As CountersInfo
    Private ReadOnly valNetwork As NetworkInfo

    Public Sub New(ByVal _oem As Integer)
        valCounters = New CountersInfo()
        valNetwork = New NetworkInfo(_oem)
    End Sub

    Public Sub New(ByVal data() As Byte)
        valCounters = New CountersInfo(data)
        valNetwork = New NetworkInfo(data)
    End Sub

    Public Overrides Function ToString() As String
        Return "..."
    End Function

    Public ReadOnly Property Counters() As CountersInfo
        Get
            Return valCounters
        End Get
    End Property

    Public ReadOnly Property Network() As NetworkInfo
        Get
            Return valNetwork
        End Get
    End Property

End Class

End Namespace
