Imports System.ComponentModel

Namespace Protocol
Partial Public Class DALDARELDimReply

    ''' <summary>
    ''' Result of GetXML: oem read from the file, type of the element found, xml_ok when the file
    ''' was read without errors, datei the chosen path ("" when the dialog was cancelled).
    ''' </summary>
    Public Structure Returnstructure
        Public oem As Integer
        Public type As String
        Public xml_ok As Boolean
        Public datei As String
    End Structure

    ' Second half of Descriptor_OptionRelay (first half in DALDARELDimReply.ChannelDescriptors.vb).
    Partial Class Descriptor_OptionRelay
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DALDARELDimReplyRel)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Class
End Namespace
