''' <summary>
''' Byte helpers: the high and low byte of a 16-bit value and the four bytes of a 32-bit value
''' (byte_0 the lowest). Values are taken as their two's complement bits.
''' </summary>
Public Module VBHLP32

    Public Function vbHiByte(ByVal value As Long) As Byte
        Return CByte((value >> 8) And &HFF)
    End Function

    Public Function vbLoByte(ByVal value As Long) As Byte
        Return CByte(value And &HFF)
    End Function

    Public Function byte_0(ByVal value As Long) As Byte
        Return CByte(value And &HFF)
    End Function

    Public Function byte_1(ByVal value As Long) As Byte
        Return CByte((value >> 8) And &HFF)
    End Function

    Public Function byte_2(ByVal value As Long) As Byte
        Return CByte((value >> 16) And &HFF)
    End Function

    Public Function byte_3(ByVal value As Long) As Byte
        Return CByte((value >> 24) And &HFF)
    End Function

End Module
