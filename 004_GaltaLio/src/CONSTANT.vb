''' <summary>
''' Level conversions between percent (0..100) and a DMX value (0..255), both rounded.
''' </summary>
Public Module CONSTANT

    Public Function Level_to_DMX(ByVal level As Double) As Byte
        If level < 0 Then level = 0
        If level > 100 Then level = 100
        Return CByte(Math.Round(level * 255 / 100))
    End Function

    Public Function DMX_to_Level(ByVal dmx As Double) As Byte
        If dmx < 0 Then dmx = 0
        If dmx > 255 Then dmx = 255
        Return CByte(Math.Round(dmx * 100 / 255))
    End Function

End Module
