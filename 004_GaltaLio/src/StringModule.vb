''' <summary>
''' Hex texts of fixed width (two, four or eight digits, upper case) and the parsing of a MAC
''' address text ("00:1A:2B:3C:4D:5E", dashes or no separators) into six bytes.
''' </summary>
Public Module StringModule

    Public Function Hexx(ByVal value As Long) As String
        Return Hex(value And &HFF).PadLeft(2, "0"c)
    End Function

    Public Function Hexxxx(ByVal value As Long) As String
        Return Hex(value And &HFFFF).PadLeft(4, "0"c)
    End Function

    Public Function Hexxxxxxxx(ByVal value As Long) As String
        Return Hex(value And &HFFFFFFFFL).PadLeft(8, "0"c)
    End Function

    ''' <summary>
    ''' Fills ret(0..5) from the text; bytes the text does not give stay 0.
    ''' </summary>
    Public Sub get_macadr(ByVal macstr As String, ByRef ret() As Byte)
        If macstr Is Nothing Then Exit Sub
        Dim digits As String = macstr.Replace(":", "").Replace("-", "").Replace(" ", "").Replace(".", "")
        For i As Integer = 0 To Math.Min(5, digits.Length \ 2 - 1)
            ret(i) = Convert.ToByte(digits.Substring(i * 2, 2), 16)
        Next
    End Sub

End Module
