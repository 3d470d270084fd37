' Serializable type whose constructor allocates a 512-byte entry buffer, with indices 0 to 511.
Namespace Protocol
<Serializable(), System.ComponentModel.TypeConverter(GetType(VTPropertyTypeConverter))> _
            Public Class Patch
    Private _oem As OEM

    Private Patch_entry() As Byte

    Public Sub New(ByVal slot As Short)
        ReDim Patch_entry(511)
    End Sub

End Class
End Namespace
