Imports System.ComponentModel

Namespace Protocol

''' <summary>
''' Grid row for one property of a reply object, read and written by the property's name. The
''' rows are built like the hand-written descriptors: the name and description given, refresh of
''' all rows after a change, and the caller's category. A row is read-only when the property has
''' no setter or the caller says so.
''' </summary>
Public Class ReplyDescriptor
    Inherits PropertyDescriptor

    Private ReadOnly owner As Type
    Private ReadOnly prop As String
    Private ReadOnly editable As Boolean

    Public Sub New(ByVal owner As Type, ByVal prop As String, ByVal name As String, ByVal description As String, ByVal category As String, Optional ByVal editable As Boolean = True)
        MyBase.New(name, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(description), New CategoryAttribute(category)})
        Me.owner = owner
        Me.prop = prop
        Me.editable = editable
    End Sub

    Private ReadOnly Property Info() As Reflection.PropertyInfo
        Get
            Return owner.GetProperty(prop, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return owner
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return Info.GetValue(component, Nothing)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Not (editable AndAlso Info.CanWrite)
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return Info.PropertyType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        If Not IsReadOnly Then Info.SetValue(component, value, Nothing)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function

End Class

''' <summary>
''' Grid row for an IPAddress property, shown and entered as dotted text.
''' </summary>
Public Class IPReplyDescriptor
    Inherits ReplyDescriptor

    Public Sub New(ByVal owner As Type, ByVal prop As String, ByVal name As String, ByVal description As String, ByVal category As String)
        MyBase.New(owner, prop, name, description, category)
    End Sub

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Dim ip As Object = MyBase.GetValue(component)
        If ip Is Nothing Then Return String.Empty
        Return ip.ToString
    End Function

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        MyBase.SetValue(component, Net.IPAddress.Parse(CStr(value)))
    End Sub
End Class

End Namespace
