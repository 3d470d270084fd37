Imports System.ComponentModel

Namespace Protocol

Partial Public Class DALDARELReply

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

    ' Second halves of the descriptors whose first half stands in DALDARELReply.OutputDescriptors.vb and DALDARELReply.SlxDescriptors.vb.
    Partial Class Descriptor_DMX_Out_2_Puffer
        Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Return DirectCast(component, DALDARELReply).DMX_Output_2
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DMXOutProperty)
            End Get
        End Property

        Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub

        Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Partial Public Class Descriptor_Slx_Menuconfig_DimTime_in
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_DimTime_in)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, DALDARELReply).Slx_Menuconfig_DimTime_in = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Class
End Namespace
