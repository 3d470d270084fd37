' Supplies the PropertyDescriptor objects through which a property grid or any other
' ICustomTypeDescriptor consumer reads and edits the settings held by a DALDARELReply. Each nested
' descriptor takes a category string in its constructor, takes its display name and description
' mostly from My.Resources.Strings, and sends GetValue and SetValue straight to one property of
' the reply through DirectCast. Most settings come in pairs: a plain descriptor typed anaus over a
' property such as Patching, and an _en descriptor typed onoff over the matching _en property,
' both under the same display name. Every shown constructor adds RefreshPropertiesAttribute(All),
' so a write through any of them makes the host fetch the whole property list again. Every
' descriptor declines reset, and a few read through a Try/Catch that turns any failure into
' Nothing.
#Region "Imports"

Imports elberioEnumerables.Collection
Imports System.ComponentModel
Imports GaltaLio.Protocol.DALDARELReply

#End Region

Namespace Protocol
Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor

#Region "Props"



#Region "Descriptors"
    ''' <summary>
    ''' Exposes LightAutoSwitch as an anaus value. Descriptor_LightAutoSwitch_en below exposes
    ''' LightAutoSwitch_en as onoff under the same resource name and description, so in a grid the
    ''' two rows have the same label and differ only in value type. A maintainer must pick the
    ''' descriptor by class, not by displayed name.
    ''' </summary>
    Public Class Descriptor_LightAutoSwitch
        Inherits PropertyDescriptor
        ''' <summary>
        ''' The caller's category goes into a second CategoryAttribute next to
        ''' CategoryAttribute.Data, so the caller chooses the grid group for this row. The name and
        ''' description are read from My.Resources.Strings when the descriptor is built, so they
        ''' follow the resource culture in effect at that time and not any later change.
        ''' </summary>
        Public Sub New(ByVal category As String)
            ' RefreshPropertiesAttribute(RefreshProperties.All) tells a PropertyGrid to query
            ' every property again after this value is set. Any other value that the reply's
            ' setter changes is then shown without a manual refresh. Removing the attribute would
            ' leave other rows showing old values until the grid is rebuilt.
            MyBase.New(My.Resources.Strings.Name_LightAutoSwitch, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_LightAutoSwitch), New CategoryAttribute(category)})
        End Sub

        ''' <summary>
        ''' Returning False makes the grid disable Reset for this row, which matches the empty
        ''' ResetValue below.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Binds the descriptor to DALDARELReply. GetValue and SetValue cast the component to that
        ''' type without any check, so the host must only pair this descriptor with reply instances.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        ''' <summary>
        ''' Returns the anaus value boxed as Object. The grid then uses PropertyType, not the
        ''' runtime type, to find the converter that turns the value into display text.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DALDARELReply).LightAutoSwitch
        End Function

        ''' <summary>
        ''' False lets the grid edit the row. Every edit comes back through SetValue below.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The grid picks its TypeConverter and drop-down editor from this type. It must therefore
        ''' match both the reply's LightAutoSwitch property and the CType in SetValue, or edits fail
        ''' to convert or land as the wrong type.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing. Because CanResetValue is False a grid offers no reset, and a direct call
        ''' leaves the value as it was.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        ''' <summary>
        ''' The grid passes in a value already converted through PropertyType's converter. CType
        ''' turns it into anaus and throws InvalidCastException if no conversion exists. The
        ''' descriptor does no checks of its own and assigns straight to the reply's property, after
        ''' which RefreshProperties.All makes the grid reread every row.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, DALDARELReply).LightAutoSwitch = CType(value, anaus)
        End Sub

        ''' <summary>
        ''' False makes a PropertyGrid draw the value in normal weight instead of bold, and designer
        ''' serialization skips this property.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The _en twin of Descriptor_LightAutoSwitch. It shares the same resource name and description
    ''' but reads and writes LightAutoSwitch_en and types the value as onoff instead of anaus.
    ''' </summary>
    Public Class Descriptor_LightAutoSwitch_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            ' Same attribute set as the anaus twin. Both rows land in the same caller-chosen
            ' category, so they usually sit next to each other in a grid.
            MyBase.New(My.Resources.Strings.Name_LightAutoSwitch, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_LightAutoSwitch), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the _en property rather than LightAutoSwitch. Swapping these two member names
            ' between the twins would silently show each value under the other's type.
            Return DirectCast(component, DALDARELReply).LightAutoSwitch_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' onoff here against anaus in the twin. This type, the property it reads, and the
                ' CType at the SetValue below must stay in step.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff, not anaus. A value meant for the twin descriptor raises
            ' InvalidCastException here unless a conversion between the two types exists.
            DirectCast(component, DALDARELReply).LightAutoSwitch_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            ' Same as the twin: the value is not persisted and is drawn as a default value.
            Return False
        End Function
    End Class


    ''' <summary>
    ''' DiscoveryAutoSwitch follows the same pattern as LightAutoSwitch: anaus for the plain
    ''' property, and a separate _en descriptor with onoff for DiscoveryAutoSwitch_en.
    ''' </summary>
    Public Class Descriptor_DiscoveryAutoSwitch
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            ' Name_DiscoveryAutoSwitch and Description_DiscoveryAutoSwitch must exist in the
            ' string resources, because My.Resources exposes them as generated properties and the
            ' project does not build without them.
            MyBase.New(My.Resources.Strings.Name_DiscoveryAutoSwitch, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_DiscoveryAutoSwitch), New CategoryAttribute(category)})
        End Sub

        ''' <summary>
        ''' No reset for this row either; the grid's Reset entry stays disabled.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Like every unguarded GetValue here, this throws on a Nothing component or one that
            ' is not an DALDARELReply.
            Return DirectCast(component, DALDARELReply).DiscoveryAutoSwitch
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' anaus, like every plain (non-_en) descriptor from this one through JoinSettings
                ' except Descriptor_MultiUniv, which has no plain form.
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes straight to DiscoveryAutoSwitch with no range check in the descriptor. Any
            ' limits on the value have to live in the reply's property setter.
            DirectCast(component, DALDARELReply).DiscoveryAutoSwitch = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin for DiscoveryAutoSwitch_en, labelled exactly like
    ''' Descriptor_DiscoveryAutoSwitch.
    ''' </summary>
    Public Class Descriptor_DiscoveryAutoSwitch_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_DiscoveryAutoSwitch, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_DiscoveryAutoSwitch), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded like its twin. A Nothing component raises NullReferenceException, and a
            ' component of another type raises InvalidCastException.
            Return DirectCast(component, DALDARELReply).DiscoveryAutoSwitch_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' Must stay onoff to match the CType in SetValue below.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            DirectCast(component, DALDARELReply).DiscoveryAutoSwitch_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes ArtNet_as_BC as anaus. Its onoff twin follows directly below.
    ''' </summary>
    Public Class Descriptor_ArtNet_as_BC
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            ' Resource keys use the same ArtNet_as_BC spelling as the property, so renaming the
            ' property also means renaming both resource entries if the names are to stay aligned.
            MyBase.New(My.Resources.Strings.Name_ArtNet_as_BC, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_ArtNet_as_BC), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the current ArtNet_as_BC value boxed. No caching happens here; every grid
            ' repaint calls the reply again.
            Return DirectCast(component, DALDARELReply).ArtNet_as_BC
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' After this write, RefreshProperties.All makes the grid reread the _en twin and every
            ' other row.
            DirectCast(component, DALDARELReply).ArtNet_as_BC = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin for ArtNet_as_BC_en.
    ''' </summary>
    Public Class Descriptor_ArtNet_as_BC_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_ArtNet_as_BC, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_ArtNet_as_BC), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads ArtNet_as_BC_en, the member that pairs with the onoff type declared below.
            Return DirectCast(component, DALDARELReply).ArtNet_as_BC_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Same direct write pattern, converting the grid value to onoff first.
            DirectCast(component, DALDARELReply).ArtNet_as_BC_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes Patching as anaus, with the onoff twin over Patching_en below.
    ''' </summary>
    Public Class Descriptor_Patching
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Patching, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_Patching), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded read. Unlike the Scr_Events, FrontLED and ArtnetRemote_Control
            ' descriptors, a failing getter here surfaces as an exception in the host.
            Return DirectCast(component, DALDARELReply).Patching
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns through the reply's Patching setter. Whatever that setter does to other
            ' members becomes visible because of the RefreshProperties.All attribute set in the
            ' constructor.
            DirectCast(component, DALDARELReply).Patching = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin for Patching_en, sharing the Patching resource name and description.
    ''' </summary>
    Public Class Descriptor_Patching_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Patching, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_Patching), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DALDARELReply).Patching_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' onoff, matching the CType at the SetValue below.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes Patching_en. If the converted value is not an onoff, CType throws before the
            ' reply is touched.
            DirectCast(component, DALDARELReply).Patching_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' MultiUniv has no anaus twin; a single descriptor exposes it as onoff.
    ''' </summary>
    Public Class Descriptor_MultiUniv
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            ' The display name is the fixed English text "Multi Universe Merging" rather than a
            ' resource, so it stays the same in every UI language, while the description still
            ' comes from Description_MultiUniv.
            MyBase.New("Multi Universe Merging", _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_MultiUniv), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads MultiUniv directly. There is no _en member for this setting.
            Return DirectCast(component, DALDARELReply).MultiUniv
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' onoff even though there is no _en suffix. This is the only descriptor where the
                ' plain name carries the onoff type.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff and writes MultiUniv. The cast must change along with PropertyType
            ' if the property's type ever changes.
            DirectCast(component, DALDARELReply).MultiUniv = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes MA_RemoteCtl as anaus, with the onoff twin over MA_RemoteCtl_en below.
    ''' </summary>
    Public Class Descriptor_MA_RemoteCtl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_MA_RemoteCtl, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_MA_RemoteCtl), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded cast and read of MA_RemoteCtl.
            Return DirectCast(component, DALDARELReply).MA_RemoteCtl
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct write. The descriptor adds no check between the grid and the reply.
            DirectCast(component, DALDARELReply).MA_RemoteCtl = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin for MA_RemoteCtl_en, with the same label as Descriptor_MA_RemoteCtl.
    ''' </summary>
    Public Class Descriptor_MA_RemoteCtl_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_MA_RemoteCtl, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_MA_RemoteCtl), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads MA_RemoteCtl_en, the member that pairs with onoff.
            Return DirectCast(component, DALDARELReply).MA_RemoteCtl_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff before writing. A failed conversion leaves MA_RemoteCtl_en
            ' unchanged, because the exception is raised before the assignment.
            DirectCast(component, DALDARELReply).MA_RemoteCtl_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes SendACNDraft as anaus, with the onoff twin below.
    ''' </summary>
    Public Class Descriptor_SendACNDraft
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_SendACNDraft, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_SendACNDraft), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns SendACNDraft boxed; the grid formats it through the anaus converter that
            ' PropertyType selects.
            Return DirectCast(component, DALDARELReply).SendACNDraft
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes SendACNDraft after converting to anaus.
            DirectCast(component, DALDARELReply).SendACNDraft = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin for SendACNDraft_en.
    ''' </summary>
    Public Class Descriptor_SendACNDraft_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_SendACNDraft, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_SendACNDraft), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads SendACNDraft_en.
            Return DirectCast(component, DALDARELReply).SendACNDraft_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff and writes SendACNDraft_en.
            DirectCast(component, DALDARELReply).SendACNDraft_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' The property is Scr_Events, but the resource keys are Name_Screensaver_Events and
    ''' Description_Screensaver_Events. A search by the property name alone will not find the label
    ''' text.
    ''' </summary>
    Public Class Descriptor_Scr_Events
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Screensaver_Events, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_Screensaver_Events), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The Try makes every failure give Nothing instead of throwing: a component of another
            ' type fails the DirectCast, a Nothing component fails on member access with
            ' NullReferenceException, and an exception from the Scr_Events getter is caught too.
            ' In each case the grid shows an empty value instead of an error.
            Try
                Return DirectCast(component, DALDARELReply).Scr_Events
            Catch ex As Exception
                ' Nothing here also hides the cause. The exception object is not used, so the row
                ' just appears blank.
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unlike GetValue, the write has no Try. A bad component or a value CType cannot turn
            ' into anaus throws back to the grid, which reports it to the user.
            DirectCast(component, DALDARELReply).Scr_Events = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' The onoff twin for Scr_Events_en. It uses the same Screensaver_Events resources and the same
    ''' guarded read.
    ''' </summary>
    Public Class Descriptor_Scr_Events_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Screensaver_Events, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_Screensaver_Events), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' Guarded like the plain Scr_Events read: any exception, including one from the
                ' Scr_Events_en getter, is turned into Nothing.
                Return DirectCast(component, DALDARELReply).Scr_Events_en
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unguarded write converting to onoff, matching PropertyType below it.
            DirectCast(component, DALDARELReply).Scr_Events_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' FrontLED has no twin and uses its own LED_Mute type instead of anaus or onoff.
    ''' </summary>
    Public Class Descriptor_FrontLED
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            ' Both the display name and the description are the literal text "Front LED", so this
            ' row stays in English under every resource culture.
            MyBase.New("Front LED", _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute("Front LED"), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' Guarded read. If the component is not a DALDARELReply or the FrontLED getter
                ' throws, the grid receives Nothing.
                Return DirectCast(component, DALDARELReply).FrontLED
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                ' LED_Mute drives which converter and editor the grid uses, and must match the
                ' CType in SetValue.
                Return GetType(LED_Mute)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to LED_Mute; no Try, so conversion or setter failures reach the caller.
            DirectCast(component, DALDARELReply).FrontLED = CType(value, LED_Mute)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes ArtnetRemote_Control as a view-only anaus value. Its twin below is view-only as
    ''' well.
    ''' </summary>
    Public Class Descriptor_ArtnetRemote_Control
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_ArtnetRemote_Control, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_ArtnetRemote_Control), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' Guarded read: a failure gives Nothing and a blank row rather than an exception.
                Return DirectCast(component, DALDARELReply).ArtnetRemote_Control
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' True makes the grid show the value greyed out and offer no editor. Writes are
                ' also discarded by the empty SetValue below.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        ''' <summary>
        ''' Does nothing: a caller that sets the value anyway gets neither an error nor a change,
        ''' and the reply's ArtnetRemote_Control is never written through this descriptor.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' The view-only onoff twin for ArtnetRemote_Control_en.
    ''' </summary>
    Public Class Descriptor_ArtnetRemote_Control_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_ArtnetRemote_Control, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_ArtnetRemote_Control), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' Guarded read of ArtnetRemote_Control_en; any exception gives Nothing.
                Return DirectCast(component, DALDARELReply).ArtnetRemote_Control_en
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' View-only like its twin. To make this row editable, SetValue must also be given
                ' a body; otherwise edits would be accepted and then dropped.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        ''' <summary>
        ''' Does nothing, matching IsReadOnly True. The value can only change through code that sets
        ''' the reply's property directly.
        ''' </summary>
        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' The descriptor and its resource keys are named DEMO, but the value lives in the reply's
    ''' DEMO_Mode property.
    ''' </summary>
    Public Class Descriptor_DEMO
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_DEMO, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_DEMO), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads DEMO_Mode, not a member called DEMO.
            Return DirectCast(component, DALDARELReply).DEMO_Mode
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes DEMO_Mode after converting to anaus.
            DirectCast(component, DALDARELReply).DEMO_Mode = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The onoff twin over DEMO_Mode_en, labelled with the same Name_DEMO resource.
    ''' </summary>
    Public Class Descriptor_DEMO_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_DEMO, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_DEMO), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads DEMO_Mode_en.
            Return DirectCast(component, DALDARELReply).DEMO_Mode_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff and writes DEMO_Mode_en.
            DirectCast(component, DALDARELReply).DEMO_Mode_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Exposes FreqControl as anaus, with the onoff twin over FreqControl_en below.
    ''' </summary>
    Public Class Descriptor_FreqControl
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_FreqControl, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_FreqControl), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded read of FreqControl.
            Return DirectCast(component, DALDARELReply).FreqControl
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Direct write after the anaus conversion; RefreshProperties.All then makes the grid
            ' reread every row.
            DirectCast(component, DALDARELReply).FreqControl = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' The onoff twin for FreqControl_en.
    ''' </summary>
    Public Class Descriptor_FreqControl_en
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_FreqControl, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_FreqControl), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads FreqControl_en.
            Return DirectCast(component, DALDARELReply).FreqControl_en
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Converts to onoff and writes FreqControl_en.
            DirectCast(component, DALDARELReply).FreqControl_en = CType(value, onoff)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Exposes JoinSettings as anaus, with the _en descriptor over JoinSettings_en below.
    ''' </summary>
    Public Class Descriptor_JoinSettings
        Inherits PropertyDescriptor
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_JoinSettings, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_JoinSettings), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded read of JoinSettings.
            Return DirectCast(component, DALDARELReply).JoinSettings
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As System.Type
            Get
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes JoinSettings after converting to anaus.
            DirectCast(component, DALDARELReply).JoinSettings = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    Partial Public Class Descriptor_JoinSettings_en
        Inherits PropertyDescriptor
        ''' <summary>
        ''' Same name, description and attribute set as Descriptor_JoinSettings, so the two rows
        ''' share a label within the caller's category.
        ''' </summary>
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_JoinSettings, _
                                         New Attribute() {CategoryAttribute.Data, _
                                                          New RefreshPropertiesAttribute(RefreshProperties.All), _
                       New DescriptionAttribute(My.Resources.Strings.Description_JoinSettings), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As System.Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Unguarded read of JoinSettings_en. A Nothing component or a component of another
            ' type throws, as in the other plain reads.
            Return DirectCast(component, DALDARELReply).JoinSettings_en
        End Function

    End Class
#End Region

#End Region


End Class
End Namespace
