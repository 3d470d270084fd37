' Exposes DALDARELReply's network, broker, Art-Net, DMX timing and screen settings to a property
' grid through one hand-written PropertyDescriptor class per setting. Each descriptor takes a
' category string and reads its display name and description from resource strings. GetValue and
' SetValue cast the component to DALDARELReply and read or write one property, and
' GetPropertyOwner supplies the reply itself as that component. Every descriptor refuses reset,
' reports nothing to serialize and carries RefreshProperties.All, so after any edit the grid
' requeries all rows. That requery is how the IP and subnet rows re-evaluate their read-only state
' from the IP mode of the reply they cached.
Imports System.Net
Imports System.ComponentModel
Imports GaltaLio.Helper


#Region "Customiser"

Namespace Protocol
Partial Public Class DALDARELReply : Implements System.ComponentModel.ICustomTypeDescriptor



    ''' <summary>
    ''' Every descriptor here is therefore handed the DALDARELReply itself as component, which their
    ''' DirectCast calls depend on.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' pd is ignored, so the same DALDARELReply is the owner for every descriptor in this file,
        ' including the IP and subnet descriptors whose GetValue caches it.
        Return Me
    End Function


    'CATEGORY: Import->Netzwerk

    Class Descriptor_Net_IPmode
        Inherits PropertyDescriptor

        ''' <summary>
        ''' This descriptor also names IPModeStringConverter, so the grid formats and parses the
        ''' mode through that converter instead of the plain String converter. With
        ''' RefreshProperties.All, a change here makes the grid re-read every row, which lets
        ''' Descriptor_IP and Descriptor_Subn re-check their read-only state against the new mode.
        ''' </summary>
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_NetIpmode, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_NetIpmode), New CategoryAttribute(category), New TypeConverterAttribute(GetType(IPModeStringConverter))})
        End Sub

        ''' <summary>
        ''' Returning False disables Reset for this row in the grid, and ResetValue below is left
        ''' empty to match; the same pair appears in every descriptor of this file.
        ''' </summary>
        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' GetValue and SetValue DirectCast the component to DALDARELReply, so passing any other
        ''' component raises an InvalidCastException.
        ''' </summary>
        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns whatever Net_IPMode holds; turning it into display text is left to the
            ' converter named in the constructor.
            Return DirectCast(component, DALDARELReply).Net_IPMode
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' The mode itself is always editable; only the IP and subnet rows change their
                ' editability according to it.
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The Object from the grid is assigned with late-bound conversion to Net_IPMode's
            ' type. A value that cannot convert raises InvalidCastException before the property is
            ' written.
            DirectCast(component, DALDARELReply).Net_IPMode = value
        End Sub

        ''' <summary>
        ''' Returning False means the grid never treats the value as changed from a default, so it
        ''' is not drawn in bold; every descriptor here does the same.
        ''' </summary>
        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Maps NWProt with its declared type Nwprot, so the grid takes this row's converter and editor
    ''' from Nwprot; Descriptor_RX_Protokoll maps the same property as String.
    ''' </summary>
    Class Descriptor_Nwprot
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' No TypeConverterAttribute is given here, unlike the IP-mode descriptor, so the
            ' converter comes from PropertyType.
            MyBase.New(My.Resources.Strings.Name_Nwprot, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Nwprot), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads NWProt directly, with no caching and no conversion in the descriptor.
            Return DirectCast(component, DALDARELReply).NWProt
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Nwprot)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the same property as Descriptor_RX_Protokoll.SetValue, so an edit through
            ' either descriptor shows through the other one after the grid refreshes.
            DirectCast(component, DALDARELReply).NWProt = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Exposes Default_Screen as a DefScreen value; the numeric screen index is a separate property
    ''' handled by Descriptor_DefaultScreenNumber.
    ''' </summary>
    Class Descriptor_Default_Screen
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Default_Screen, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Default_Screen), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the stored value as is; the grid picks the display conversion from the
            ' DefScreen type declared below.
            Return DirectCast(component, DALDARELReply).Default_Screen
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(DefScreen)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid's value is assigned to Default_Screen with late-bound conversion to its
            ' type.
            DirectCast(component, DALDARELReply).Default_Screen = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Maps DefaultScreenNumber as a Byte and is the only descriptor in this file whose SetValue
    ''' checks a range before writing.
    ''' </summary>
    Class Descriptor_DefaultScreenNumber
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Name and description reuse the Default_Screen resources with " #" appended. For
            ' example, a name resource reading "Screen" gives the row title "Screen #", which
            ' keeps it distinct from the Descriptor_Default_Screen row.
            MyBase.New(My.Resources.Strings.Name_Default_Screen & " #", _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Default_Screen & " #"), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            Return DirectCast(component, DALDARELReply).DefaultScreenNumber
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Byte makes the grid convert typed text with the Byte converter before SetValue
                ' runs, so non-numeric text or text outside 0..255 is rejected there, ahead of the
                ' 0..15 check.
                Return GetType(Byte)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

            ' Range check before any write. With value 7 both tests are False and
            ' DefaultScreenNumber becomes 7. With value 16 the second test is True, and the
            ' exception leaves the stored number untouched. The comparisons on the Object value
            ' are late-bound, and Or evaluates both sides.
            If value < 0 Or value > 15 Then
                Throw New ArgumentOutOfRangeException(My.Resources.Strings.Name_NetSwitch, value, My.Resources.Strings.Str_Erlaubte_Werte & "0..15")
            End If

            ' Reached only for values 0 through 15; the Object is converted to
            ' DefaultScreenNumber's type on assignment.
            DirectCast(component, DALDARELReply).DefaultScreenNumber = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    Class Descriptor_IP
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Written only by GetValue and read only by IsReadOnly. It holds Nothing until this
        ''' descriptor instance's first GetValue call.
        ''' </summary>
        Dim lssreplay As DALDARELReply

        ''' <summary>
        ''' No converter attribute is given, so the address is edited as plain text.
        ''' RefreshProperties.All makes the grid re-query every row after a change.
        ''' </summary>
        Sub New(ByVal category As String)

            MyBase.New(My.Resources.Strings.Name_IP, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_IP), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Caches the component for IsReadOnly, which receives none. The cache belongs to this
            ' descriptor instance, so it reflects whichever DALDARELReply this descriptor read last.
            lssreplay = DirectCast(component, DALDARELReply)
            ' prepare_to_parse adjusts the stored IP text before IPAddress.Parse, and the parsed
            ' address is turned back into a string, so the grid shows IPAddress's formatting
            ' rather than the raw stored text. If the prepared text is not a valid address, Parse
            ' throws FormatException out of GetValue. The cache has already been set by then, so a
            ' failed read still updates it.
            Return IPAddress.Parse(prepare_to_parse(DirectCast(component, DALDARELReply).IP)).ToString
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' IsReadOnly gets no component, so it relies on the DALDARELReply cached by the last
                ' GetValue call on this descriptor instance. If the grid asks before any GetValue
                ' has run, the field is still Nothing, and the Catch reports the address as
                ' editable.
                Try
                    ' A cached mode of 0 is the only case that keeps the address editable. A reply
                    ' with mode 1, or any other non-zero mode, makes the row read-only.
                    If lssreplay.valNet_Ipmode = 0 Then
                        Return False
                    Else
                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try

            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' String is the declared type, so the grid passes the edited text to SetValue as
                ' typed.
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' This descriptor passes the edited text on without IPAddress.Parse; the parsing in
            ' this descriptor happens only on the read side, in GetValue.
            DirectCast(component, DALDARELReply).IP = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    Class Descriptor_Subn
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Same cache pattern as in Descriptor_IP, but each descriptor instance keeps its own copy,
        ''' so the two caches can point at different replies.
        ''' </summary>
        Dim lssreplay As DALDARELReply

        Sub New(ByVal category As String)
            ' Built like the IP descriptor: plain text editing, with RefreshProperties.All so that
            ' an IP-mode change elsewhere re-evaluates this row.
            MyBase.New(My.Resources.Strings.Name_Sub, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Sub), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Caches the component for IsReadOnly, which receives none. It reflects whichever
            ' DALDARELReply this descriptor read last.
            lssreplay = DirectCast(component, DALDARELReply)
            ' Same read path as Descriptor_IP: prepare the text, parse it, then format it again. A
            ' subnet string that fails IPAddress.Parse raises FormatException here, after the
            ' cache has been set.
            Return IPAddress.Parse(prepare_to_parse(DirectCast(component, DALDARELReply).Subnet)).ToString
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                ' Same rule as for the IP address: valNet_Ipmode = 0 keeps the subnet editable and
                ' any other mode locks it. The mode is read from the component cached in GetValue;
                ' Mono's grid asks before the first GetValue, and then the subnet counts as editable.
                If lssreplay Is Nothing Then Return False
                ' Unlike Descriptor_IP, an explicit Nothing check stands in for a Try/Catch, so
                ' any other exception while reading valNet_Ipmode is not caught here.
                If lssreplay.valNet_Ipmode = 0 Then
                    Return False
                Else
                    Return True
                End If


            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The edited subnet text is written back without parsing; only the read side
            ' normalizes it.
            DirectCast(component, DALDARELReply).Subnet = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Gateway row. It reads through the same prepare-and-parse path as the IP address, but it
    ''' keeps no cache and stays editable whatever the IP mode is.
    ''' </summary>
    Class Descriptor_GW
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_GW, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_GW), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' No component is cached here because IsReadOnly below does not depend on the reply.
            ' An unparsable gateway text throws FormatException from this call.
            Return IPAddress.Parse(prepare_to_parse(DirectCast(component, DALDARELReply).Gateway)).ToString
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The edited text reaches Gateway unchanged; normalization happens only when the value
            ' is read back.
            DirectCast(component, DALDARELReply).Gateway = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' DNS row, with the same shape as the gateway row: normalized on read, written as typed, and
    ''' never read-only.
    ''' </summary>
    Class Descriptor_DNS
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_DNS, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DNS), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' prepare_to_parse and IPAddress.Parse round-trip the stored DNS text, so the shown
            ' value is IPAddress's string form, and a value Parse rejects raises FormatException.
            Return IPAddress.Parse(prepare_to_parse(DirectCast(component, DALDARELReply).DNS)).ToString
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the grid's text straight to DNS, with no address check in this descriptor.
            DirectCast(component, DALDARELReply).DNS = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Broker address row. It follows the gateway pattern, so its editability does not follow the
    ''' IP mode.
    ''' </summary>
    Class Descriptor_Broker_IP
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Broker_IP, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Broker_IP), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' The stored Broker_IP text goes through prepare_to_parse and IPAddress.Parse, so what
            ' the grid shows is the parsed address formatted again, not the raw field.
            Return IPAddress.Parse(prepare_to_parse(DirectCast(component, DALDARELReply).Broker_IP)).ToString
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the edited text to Broker_IP as entered.
            DirectCast(component, DALDARELReply).Broker_IP = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Broker port row, typed as Integer, so the grid uses the Int32 converter for it.
    ''' </summary>
    Class Descriptor_Broker_Port
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Broker_Port, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Broker_Port), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns Broker_Port as stored; the grid formats it through the Integer type declared
            ' below.
            Return DirectCast(component, DALDARELReply).Broker_Port
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Integer means text such as "abc" or a number beyond Int32's range fails
                ' conversion in the grid before SetValue is called; no narrower port range is
                ' checked here.
                Return GetType(Integer)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The converted value is assigned to Broker_Port with late-bound conversion; this
            ' descriptor adds no range check of its own.
            DirectCast(component, DALDARELReply).Broker_Port = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Domain is a plain text row, read and written as stored with no address parsing, unlike the
    ''' address rows above.
    ''' </summary>
    Class Descriptor_Domain
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Domain, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Domain), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns Domain unchanged, so an empty or Nothing value reaches the grid as it is.
            Return DirectCast(component, DALDARELReply).Domain
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The edited text is assigned to Domain without trimming or validation in this
            ' descriptor.
            DirectCast(component, DALDARELReply).Domain = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Broker domain row, with the same plain-text pattern as Descriptor_Domain but mapped to
    ''' Broker_Domain.
    ''' </summary>
    Class Descriptor_Broker_Domain
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Broker_Domain, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Broker_Domain), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns Broker_Domain as stored, with no parsing.
            Return DirectCast(component, DALDARELReply).Broker_Domain
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid's text goes to Broker_Domain unchanged.
            DirectCast(component, DALDARELReply).Broker_Domain = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Plain-text row mapped to the Scope property, with no converter and no parsing.
    ''' </summary>
    Class Descriptor__Scope
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Scope, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Scope), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns Scope as stored.
            Return DirectCast(component, DALDARELReply).Scope
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the edited text to Scope with no checks in this descriptor.
            DirectCast(component, DALDARELReply).Scope = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    'EXTROPTS
    Class Descriptor_Artnet_2nd_IP
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Named with the Artnet_2nd_IP resources. No converter attribute is given, so the
        ''' AdditionalLightProtIP type declared below decides the grid's converter.
        ''' </summary>
        Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Artnet_2nd_IP, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Artnet_2nd_IP), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Despite the name, this value is returned directly with no prepare_to_parse or
            ' IPAddress step, unlike the address rows above.
            Return DirectCast(component, DALDARELReply).Artnet_2nd_IP
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid picks this row's converter and editor from AdditionalLightProtIP.
                Return GetType(AdditionalLightProtIP)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid's value is assigned to Artnet_2nd_IP with late-bound conversion to its
            ' type.
            DirectCast(component, DALDARELReply).Artnet_2nd_IP = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Artnet4
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' The category comes from the caller, and the name and description from the Artnet4
            ' resources.
            MyBase.New(My.Resources.Strings.Name_Artnet4, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Artnet4), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object

            ' Returns Artnet4 unchanged; display conversion comes from the onoff type.
            Return DirectCast(component, DALDARELReply).Artnet4
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' onoff is the declared type, so the grid's converter for onoff governs how this
                ' row is shown and edited.
                Return GetType(onoff)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the converted value back to Artnet4.
            DirectCast(component, DALDARELReply).Artnet4 = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    'RX Protocol
    Class Descriptor_RX_Protokoll
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Takes no category parameter, so this row is always placed in the category named by the
        ''' Str_Netzwerk resource. It reuses the name and description resources of
        ''' Descriptor_Nwprot.
        ''' </summary>
        Sub New()
            MyBase.New(My.Resources.Strings.Name_Nwprot, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Nwprot), New CategoryAttribute(My.Resources.Strings.Str_Netzwerk)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the same NWProt property as Descriptor_Nwprot.
            Return DirectCast(component, DALDARELReply).NWProt
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' String here, whereas Descriptor_Nwprot declares Nwprot for the same property, so
                ' the grid converts this row's edits with the String converter.
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The String from the grid is assigned to NWProt with late-bound conversion; text that
            ' cannot convert to NWProt's type raises InvalidCastException.
            DirectCast(component, DALDARELReply).NWProt = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    'TX Protocol
    Class Descriptor_NWProt_Send
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Uses its own Nwprot_Sende resources, so this row is titled apart from the NWProt
            ' rows even though the words are similar.
            MyBase.New(My.Resources.Strings.Name_Nwprot_Sende, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Nwprot_Sende), New CategoryAttribute(category)})

        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns NWProt_Send, which is a separate property from NWProt.
            Return DirectCast(component, DALDARELReply).NWProt_Send
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Nwprot_Send is the declared type, so its converter and editor apply to this row.
                Return GetType(Nwprot_Send)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes only NWProt_Send and does not touch NWProt.
            DirectCast(component, DALDARELReply).NWProt_Send = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    Class Descriptor_Net_TXRate
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Adds TXRateStringConverter, so the rate is shown and parsed through that converter
            ' while the declared type stays String.
            MyBase.New(My.Resources.Strings.Name_Net_TXRate, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Net_TXRate), New CategoryAttribute(category), New TypeConverterAttribute(GetType(TXRateStringConverter))})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns Net_TXRate as stored; formatting is left to the converter.
            Return DirectCast(component, DALDARELReply).Net_TXRate
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Whatever the converter produced is assigned to Net_TXRate with late-bound
            ' conversion.
            DirectCast(component, DALDARELReply).Net_TXRate = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Net_Timeout_MGRC
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Uses the same Name_Net_Timeout and Description_Net_Timeout resources as
            ' Descriptor_Net_Timeout_MP; the two differ only in the property they map.
            MyBase.New(My.Resources.Strings.Name_Net_Timeout, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Net_Timeout), New CategoryAttribute(category)})

        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads Net_Timeout_MGRC, not Net_Timeout_MP.
            Return DirectCast(component, DALDARELReply).Net_Timeout_MGRC
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Integer makes the grid parse the timeout with the Int32 converter; no range is
                ' enforced in this descriptor.
                Return GetType(Integer)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the converted integer to Net_Timeout_MGRC.
            DirectCast(component, DALDARELReply).Net_Timeout_MGRC = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Net_Timeout_MP
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Same display name and description as the MGRC timeout row, but backed by
            ' Net_Timeout_MP.
            MyBase.New(My.Resources.Strings.Name_Net_Timeout, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Net_Timeout), New CategoryAttribute(category)})

        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads Net_Timeout_MP.
            Return DirectCast(component, DALDARELReply).Net_Timeout_MP
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)

        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes to Net_Timeout_MP only; the MGRC timeout is left as it was.
            DirectCast(component, DALDARELReply).Net_Timeout_MP = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    '===DMX

    Class Descriptor_Dmx_tx_Breaklen
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' DMX transmit break length row, with no converter attribute, so it is edited as plain
            ' text.
            MyBase.New(My.Resources.Strings.Name_DMX_tx_Breaklen, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMX_tx_Breaklen), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns DMX_tx_Breaklen as stored, with no unit or number conversion in the
            ' descriptor.
            Return DirectCast(component, DALDARELReply).DMX_tx_Breaklen
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Declared as String even though it is a length, so the grid does no numeric check
                ' on entry.
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the edited text to DMX_tx_Breaklen with late-bound conversion to that
            ' property's type.
            DirectCast(component, DALDARELReply).DMX_tx_Breaklen = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Dmx_tx_Marklen
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' DMX transmit mark length row, built the same way as the break length row.
            MyBase.New(My.Resources.Strings.Name_DMX_tx_Marklen, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_DMX_tx_Marklen), New CategoryAttribute(category)})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns DMX_tx_Marklen unchanged.
            Return DirectCast(component, DALDARELReply).DMX_tx_Marklen
        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The typed text goes to DMX_tx_Marklen with no check in this descriptor.
            DirectCast(component, DALDARELReply).DMX_tx_Marklen = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

    Class Descriptor_Scrsave_Time
        Inherits PropertyDescriptor

        Sub New(ByVal category As String)
            ' Adds TimeStringConverter, so the screen-saver time is shown and parsed through that
            ' converter while the declared type is String.
            MyBase.New(My.Resources.Strings.Name_Scrsave_Time, _
                             New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Scrsave_Time), New CategoryAttribute(category), New TypeConverterAttribute(GetType(TimeStringConverter))})
        End Sub

        Overloads Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Any exception while casting the component or reading Scrsave_Time is swallowed and
            ' Nothing is returned, so the grid shows an empty value instead of an error. This is
            ' the only GetValue in the file that guards its read.
            Try
                Return DirectCast(component, DALDARELReply).Scrsave_Time
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property

        Overloads Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Overloads Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' SetValue has no such guard, so a failing conversion or assignment still propagates
            ' to the grid.
            DirectCast(component, DALDARELReply).Scrsave_Time = value
        End Sub

        Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
End Class

End Namespace

#End Region
