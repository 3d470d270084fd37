''' <summary>
''' Holds font family names and a helper that builds a font in points from the given family, size
''' and style.
''' </summary>
Module MS_CODE
    Public Const TAHOMA As String = "Tahoma"
    Public Const MS_SANS_SERIF As String = "Microsoft Sans Serif"
    Public Const LUCIDA As String = "Lucida Console"
    Public Const ARIAL As String = "Arial"
    Public Const ARIAL_NARROW As String = "Arial Narrow"
    Public Const TIMES_NEW_ROMAN As String = "Times New Roman"
    Public Function MyFont(ByVal _font As String, ByVal _size As Single, ByVal _style As FontStyle) As Font
        Return New Font(_font, _size, _style, GraphicsUnit.Point, Byte.MinValue)
    End Function

End Module
