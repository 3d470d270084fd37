''' <summary>
''' Field styles of a ViewParameter row (its pn_type): category label, plain value, entry field,
''' two-line bit row and update label.
''' </summary>
Public Enum ControlFelder As Short
    Label = 0
    NoControl = 1
    Testbutton = 2
    Chart = 3
    NumChart = 4
End Enum

''' <summary>
''' In/out configuration code of an RM port (low three bits of its config bytes).
''' </summary>
Public Enum DMXPortConfig As Byte
    not_available = 0
    Physical_DMX = 1
    Virtual_DMX = 2
End Enum

''' <summary>
''' Config code of a DMX port of a DALDARELReply: 0 not available, 1 physical port.
''' </summary>
Public Enum DMXConfig As Byte
    Disabled = 0
    InputMerkMidi5Din = 1
End Enum

''' <summary>
''' Merge bits of an MG1 port (MG1MergeConfig.DMXOutMergeMG1); 0 merges nothing.
''' </summary>
Public Enum MergeMG1 As Integer
    NO_MERGE = 0
End Enum

''' <summary>
''' Protocol version byte of an RM config reply (LSSMPRMReply.ProtVersion).
''' </summary>
Public Enum RMProt_Version As Byte
    RMProt_V_16 = &H10
    RMProt_V_17 = &H11
End Enum

''' <summary>
''' DMX-in mode byte of a port state: 0 off, 4 DMX received.
''' </summary>
Public Enum DMXMODE As Byte
    NONE = 0
    RECORD = 4
End Enum

''' <summary>
''' Results of the program's own message panels (Inputtext, Longmessage): the MsgBoxResult
''' values and Del for the delete button.
''' </summary>
Public Class Enumerated
    Public Enum DialogResult As Short
        OK = 1
        Cancel = 2
        Abort = 3
        Retry = 4
        Ignore = 5
        Yes = 6
        No = 7
        Del = 8
    End Enum
End Class
