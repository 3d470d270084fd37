' Exposes single DALDARELReply properties as PropertyDescriptor subclasses, so a property grid or
' any other TypeDescriptor consumer can list, show and edit them; DALDARELReply implements
' ICustomTypeDescriptor, the interface through which such consumers ask a component for its
' property list. Each nested descriptor pairs one reply property with a display name and
' description from My.Resources.Strings, and most constructors take the category heading as an
' argument. Reading goes through GetValue, which casts the component to DALDARELReply and returns
' the property. Editing goes through SetValue, which casts the incoming value to the descriptor's
' PropertyType and assigns it, leaving checks to the reply's own setter. CanResetValue and
' ShouldSerializeValue return False wherever they are overridden here, and several descriptors
' come in pairs whose _en variant reuses the same resources but binds a different property and
' type.
Imports System.ComponentModel
Imports GaltaLio.Helper

Namespace Protocol
Partial Public Class DALDARELReply
    Implements ICustomTypeDescriptor

#Region "PropertyDescriptors"


#Region "Custom Reply"
#Region "Slx_Menuconfig_Grp"
    Partial Public Class Descriptor_FanControl_RM_en
        Inherits PropertyDescriptor

        ''' <summary>
        ''' The TypeDescriptor machinery uses ComponentType to match this descriptor to its
        ''' component; DALDARELReply here agrees with the casts in GetValue and SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            ' Casts before reading; a component that is not an DALDARELReply throws
            ' InvalidCastException here.
            lssreplay = DirectCast(component, DALDARELReply)
            ' Reads FanControl_RM_en through a second cast of the argument, not through the stored
            ' field, and hands back whatever the reply's getter returns with no conversion in
            ' between.
            Return (DirectCast(component, DALDARELReply).FanControl_RM_en)
        End Function

        ''' <summary>
        ''' Returning False lets the grid open the entry for editing and commit the new value
        ''' through SetValue.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The grid picks its editor and TypeConverter from this type; if FanControl_RM_en is an
        ''' enum, the standard EnumConverter offers its members in a drop-down.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(FanControl_RM_en)
            End Get
        End Property

        ''' <summary>
        ''' Has an empty body, so a reset request leaves FanControl_RM_en at its current value.
        ''' </summary>
        Public Overrides Sub ResetValue(component As Object)

        End Sub

        ''' <summary>
        ''' Writes straight into the DALDARELReply property; any range check or follow-up happens there.
        ''' </summary>
        Public Overrides Sub SetValue(component As Object, ByVal value As Object)
            ' If value cannot be cast to FanControl_RM_en, CType throws and the exception goes to
            ' the caller, because there is no Try block here.
            DirectCast(component, DALDARELReply).FanControl_RM_en = CType(value, FanControl_RM_en)
        End Sub

        ''' <summary>
        ''' With False the grid draws the value in normal rather than bold text, and designer
        ''' serialization leaves the property out.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.DebugMode, edited as an onoff enum.
    ''' </summary>
    Public Class Descriptor_DebugMode
        Inherits PropertyDescriptor

        ''' <summary>
        ''' The display name comes from Name_Debug, so the grid label changes with the resource
        ''' language and not with the property name DebugMode.
        ''' </summary>
        Public Sub New(ByVal category As String)
            ' RefreshProperties.All makes the grid re-read every entry after this one changes, so
            ' any value DALDARELReply derives from DebugMode is shown current. The category comes in as
            ' an argument, so one descriptor type can be placed under different headings.
            MyBase.New(My.Resources.Strings.Name_Debug, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Debug), New CategoryAttribute(category)})
        End Sub

        ''' <summary>
        ''' Written on each GetValue call with the component being read, so it holds the last
        ''' DALDARELReply this descriptor showed.
        ''' </summary>
        Private lssreplay As DALDARELReply

        ''' <summary>
        ''' With False the grid's Reset command stays disabled, so the empty ResetValue below is not
        ''' reached from the grid.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Must agree with the casts in GetValue and SetValue; a descriptor list built for another
        ''' component type would not fit this one.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        ''' <summary>
        ''' DirectCast throws InvalidCastException for anything but an DALDARELReply, in line with
        ''' ComponentType. There is no catch here, so such an exception reaches the caller.
        ''' </summary>
        Public Overloads Overrides Function GetValue(ByVal component As Object) As Object
            ' Saves the component before reading; the cast fails, as the summary says, before
            ' anything is stored.
            lssreplay = DirectCast(component, DALDARELReply)
            ' Casts again instead of reading lssreplay, so the returned DebugMode always belongs
            ' to the argument of this call.
            Return DirectCast(component, DALDARELReply).DebugMode
        End Function

        ''' <summary>
        ''' Editable, so a choice in the grid goes straight to SetValue and then, through
        ''' RefreshProperties.All, refreshes every other row.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' As an enum type, onoff gets the standard EnumConverter, so the grid shows a
                ' drop-down of its member names instead of a text box.
                Return GetType(onoff)
            End Get
        End Property

        ''' <summary>
        ''' Empty, so nothing changes even if a caller ignores CanResetValue and calls it anyway.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The grid's converter has already turned the chosen name into an onoff value, so
            ' CType here only unboxes it.
            DirectCast(component, DALDARELReply).DebugMode = CType(value, onoff)
        End Sub

        ''' <summary>
        ''' False keeps the entry out of designer serialization and stops the grid from marking it
        ''' bold as changed.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

#End Region

#Region "Device Intern"


    ''' <summary>
    ''' Grid entry for DALDARELReply.Pin_MP. It is plain text in the grid; any format check happens in
    ''' the DALDARELReply property.
    ''' </summary>
    Public Class Descriptor_Pin_MP
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Built like the other descriptors here: resource name and description,
        ''' RefreshProperties.All, and a category supplied by the caller.
        ''' </summary>
        Public Sub New(ByVal category As String)
            ' CategoryAttribute.Data and New CategoryAttribute(category) are of one attribute
            ' type; the descriptor's attribute collection keeps one per type, and the later entry,
            ' the argument, is the heading the grid shows.
            MyBase.New(My.Resources.Strings.Name_Pin_MP, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Pin_MP), New CategoryAttribute(category)})
        End Sub

        ''' <summary>
        ''' Reset is disabled in the grid, so the empty ResetValue cannot clear the PIN from there.
        ''' </summary>
        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        ''' <summary>
        ''' A failing cast or an exception from the Pin_MP getter is caught here, so the grid shows
        ''' an empty value instead of an error.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Return (DirectCast(component, DALDARELReply).Pin_MP)
            Catch ex As Exception
                ' Logs only a fixed marker through CCoreHelper.DebugPrint; the exception's message
                ' and stack are not written.
                CCoreHelper.DebugPrint("Ex: Prot21")
                ' Nothing reaches the grid as an empty cell, and the same marker text is logged by
                ' Descriptor_PinMG, so the log alone does not tell the two apart.
                Return Nothing
            End Try
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' String gives a plain text box with the standard StringConverter, so whatever is
                ' typed reaches SetValue unchanged.
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Unlike GetValue there is no Try here, so an exception from the Pin_MP setter reaches
            ' the grid instead of being logged.
            DirectCast(component, DALDARELReply).Pin_MP = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' One descriptor type serves two rows: the old_pin flag chosen at construction decides whether
    ''' it shows strOldPinMG read-only or Pin_MG for editing.
    ''' </summary>
    Public Class Descriptor_PinMG
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Set once by the constructor and only read afterwards, so one instance always shows the
        ''' same one of the two values.
        ''' </summary>
        Dim old_pin As Boolean = False
        ''' <summary>
        ''' Example: New(cat, True) gives a greyed row showing strOldPinMG; New(cat, False) gives an
        ''' editable row bound to Pin_MG. Both use the Pin_MP name and description resources.
        ''' </summary>
        Public Sub New(ByVal category As String, oldpin As Boolean)
            MyBase.New(My.Resources.Strings.Name_Pin_MP, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Pin_MP), New CategoryAttribute(category)})
            old_pin = oldpin
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                ' With old_pin set, the previous PIN is returned and Pin_MG is not read at all.
                If (old_pin) Then Return (DirectCast(component, DALDARELReply).strOldPinMG)
                Return (DirectCast(component, DALDARELReply).Pin_MG)

            Catch ex As Exception
                ' Same marker text as in Descriptor_Pin_MP; no detail of the caught exception is
                ' kept.
                CCoreHelper.DebugPrint("Ex: Prot21")
                Return Nothing
            End Try
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' The old-PIN row is read-only, so the grid never calls SetValue on it; SetValue
                ' below therefore only writes for the Pin_MG variant.
                If (old_pin) Then
                    Return True

                End If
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
            ' Writes Pin_MG whatever old_pin holds; strOldPinMG is never set through this
            ' descriptor.
            DirectCast(component, DALDARELReply).Pin_MG = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class


    ''' <summary>
    ''' Grid entry for DALDARELReply.Contrast, held as a Byte, so valid values run from 0 to 255.
    ''' </summary>
    Public Class Descriptor_Contrast
        Inherits PropertyDescriptor

        ''' <summary>
        ''' Uses the Contrast name and description resources and the caller's category, like the
        ''' other entries in this region.
        ''' </summary>
        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Contrast, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Contrast), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        ''' <summary>
        ''' Swallows every exception without logging, unlike the Pin descriptors, so a failed read
        ''' only shows as an empty cell.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Try
                Return (DirectCast(component, DALDARELReply).Contrast)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid converts typed text with the standard ByteConverter, so input such as
                ' 300 or -1 is rejected before SetValue runs.
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' By the time this runs the value is already a Byte, so CType only unboxes it and the
            ' 0 to 255 range holds.
            DirectCast(component, DALDARELReply).Contrast = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

#End Region 'DeviceIntern


#Region "Netzwerkkonfig."

    ''' <summary>
    ''' Grid entry for DALDARELReply.NWProtGMA, picked from the NwprotGMA enum.
    ''' </summary>
    Public Class Descriptor_NwprotGMA
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Display name and description come from the Nwprot resources, not from names matching
            ' the property NWProtGMA.
            MyBase.New(My.Resources.Strings.Name_Nwprot, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Nwprot), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' No Try here, so a failing cast or getter exception reaches the grid rather than
            ' showing as an empty value.
            Return (DirectCast(component, DALDARELReply).NWProtGMA)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' An enum type, so the grid lists the NwprotGMA members for selection rather than
                ' accepting free text.
                Return GetType(NwprotGMA)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The value arrives as an NwprotGMA from the grid's EnumConverter and is written
            ' without further checks.
            DirectCast(component, DALDARELReply).NWProtGMA = CType(value, NwprotGMA)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.NWProtGMA_Send, picked from the NwprotGMA_Send enum, under the
    ''' Nwprot_Sende name and description resources.
    ''' </summary>
    Public Class Descriptor_NWProt_SendGMA
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Category, refresh behaviour and resources are set the same way as for
            ' Descriptor_NwprotGMA, with the Nwprot_Sende strings instead.
            MyBase.New(My.Resources.Strings.Name_Nwprot_Sende, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Nwprot_Sende), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads without a Try block, so exceptions reach the caller.
            Return (DirectCast(component, DALDARELReply).NWProtGMA_Send)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' NwprotGMA_Send is a separate enum from NwprotGMA, so the send setting offers its
                ' own member list.
                Return GetType(NwprotGMA_Send)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the chosen NwprotGMA_Send member directly to the reply.
            DirectCast(component, DALDARELReply).NWProtGMA_Send = CType(value, NwprotGMA_Send)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.ArtNetwork, shown as a Byte under the NetSwitch name and description
    ''' resources, not under a name of its own.
    ''' </summary>
    Public Class Descriptor_ArtNetwork
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Because of RefreshProperties.All, a change here makes the grid re-read every row,
            ' including any the reply derives from ArtNetwork.
            MyBase.New(My.Resources.Strings.Name_NetSwitch, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_NetSwitch), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' No Try block, so a non-DALDARELReply component throws InvalidCastException to the
            ' caller.
            Return (DirectCast(component, DALDARELReply).ArtNetwork)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Shown and parsed through the standard ByteConverter, which limits input to 0
                ' through 255.
                Return GetType(Byte)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Receives an already converted Byte and passes it to the reply's ArtNetwork setter.
            DirectCast(component, DALDARELReply).ArtNetwork = CType(value, Byte)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

#End Region 'Netzwerkkonfig.

#Region "Slx-config"

    ''' <summary>
    ''' Grid entry for DALDARELReply.SL_Mode_MG, a String whose editing goes through
    ''' SLModeStringConverter_MG.
    ''' </summary>
    Public Class Descriptor_SL_Mode_MG
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' The TypeConverterAttribute in this array is what PropertyDescriptor.Converter
            ' returns, so the grid formats and parses this String through SLModeStringConverter_MG
            ' instead of the default StringConverter.
            MyBase.New(My.Resources.Strings.Name_SL_Mode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_SL_Mode), New CategoryAttribute(category), New TypeConverterAttribute(GetType(SLModeStringConverter_MG))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the stored text; any mapping to display text is done by the converter named
            ' in the constructor.
            Return (DirectCast(component, DALDARELReply).SL_Mode_MG)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Stays String even though a custom converter is attached; the converter changes
                ' how the text is shown and entered, not the value type.
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Gets whatever the converter's conversion produced and stores it as a String on the
            ' reply.
            DirectCast(component, DALDARELReply).SL_Mode_MG = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class
    ''' <summary>
    ''' Grid entry for DALDARELReply.SL_Mode_MGSL, a String whose editing goes through
    ''' SLModeStringConverter_MGSL.
    ''' </summary>
    Public Class Descriptor_SL_Mode_MGSL
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Shares the SL_Mode name and description with Descriptor_SL_Mode_MG; only the bound
            ' property and the converter, SLModeStringConverter_MGSL, differ.
            MyBase.New(My.Resources.Strings.Name_SL_Mode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_SL_Mode), New CategoryAttribute(category), New TypeConverterAttribute(GetType(SLModeStringConverter_MGSL))})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns SL_Mode_MGSL without a Try block, so read errors are not caught here.
            Return (DirectCast(component, DALDARELReply).SL_Mode_MGSL)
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
            ' Writes SL_Mode_MGSL only; SL_Mode_MG is untouched by this descriptor.
            DirectCast(component, DALDARELReply).SL_Mode_MGSL = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class
    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Outbuf, picked from the Slx_Menucfg_Outbuf enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Outbuf
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Name and description come from the Slx_Menuconfig_Outbuf resources, which
            ' Descriptor_Slx_Menuconfig_Outbuf_en uses as well.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Outbuf, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Outbuf), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Outbuf)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid offers the Slx_Menucfg_Outbuf members in a drop-down.
                Return GetType(Slx_Menucfg_Outbuf)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the converted enum value straight to Slx_Menuconfig_Outbuf.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Outbuf = CType(value, Slx_Menucfg_Outbuf)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Twin of Descriptor_Slx_Menuconfig_Outbuf: same label and description, but bound to
    ''' Slx_Menuconfig_Outbuf_en and typed as Slx_Menucfg_Outbuf_en, so the grid shows the same
    ''' label for either row.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Outbuf_en
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Outbuf, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Outbuf), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Reads the _en property only; the plain Slx_Menuconfig_Outbuf value is not consulted.
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Outbuf_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' This enum type, not Slx_Menucfg_Outbuf, decides which members the drop-down
                ' lists for this twin.
                Return GetType(Slx_Menucfg_Outbuf_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The CType target matches PropertyType, so the value handed over by the grid converts
            ' without loss.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Outbuf_en = CType(value, Slx_Menucfg_Outbuf_en)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class


    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Savemode, picked from the toggleSL enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Savemode
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Uses the Savemode name and description resources, shared with the _en twin below.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Savemode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Savemode), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Savemode)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' toggleSL decides the choices the grid shows for this entry.
                Return GetType(toggleSL)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the chosen toggleSL member to Slx_Menuconfig_Savemode.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Savemode = CType(value, toggleSL)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Same label and description as Descriptor_Slx_Menuconfig_Savemode, but bound to
    ''' Slx_Menuconfig_Savemode_en with the toggleSL_en enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Savemode_en
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Savemode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Savemode), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Savemode_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' toggleSL_en gives this twin its own list of choices.
                Return GetType(toggleSL_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes only the _en property; the plain Savemode value is left as it is.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Savemode_en = CType(value, toggleSL_en)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class
    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Savebuf, picked from the Slx_Menucfg_Savebuf enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Savebuf
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' The Savebuf name and description resources are shared with
            ' Descriptor_Slx_Menuconfig_Savebuf_en.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Savebuf, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Savebuf), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Savebuf)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid lists the Slx_Menucfg_Savebuf members for selection.
                Return GetType(Slx_Menucfg_Savebuf)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the chosen Slx_Menucfg_Savebuf value to the reply.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Savebuf = CType(value, Slx_Menucfg_Savebuf)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class


    ''' <summary>
    ''' Twin of Descriptor_Slx_Menuconfig_Savebuf with the same label, bound to
    ''' Slx_Menuconfig_Savebuf_en and the Slx_Menucfg_Savebuf_en enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Savebuf_en
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Savebuf, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Savebuf), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Savebuf_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' Slx_Menucfg_Savebuf_en decides this twin's choices.
                Return GetType(Slx_Menucfg_Savebuf_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes only Slx_Menuconfig_Savebuf_en.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Savebuf_en = CType(value, Slx_Menucfg_Savebuf_en)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class


    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Dimmode, picked from the dimmode enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Dimmode
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Takes its label from Name_SLX_Dimmmode, as the resource is spelled, and shares it
            ' with the _en twin.
            MyBase.New(My.Resources.Strings.Name_SLX_Dimmmode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_SLX_Dimmmode), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Dimmode)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid lists the dimmode members for selection.
                Return GetType(dimmode)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Assigns the chosen dimmode value to Slx_Menuconfig_Dimmode.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Dimmode = CType(value, dimmode)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Twin of Descriptor_Slx_Menuconfig_Dimmode with the same label, bound to
    ''' Slx_Menuconfig_Dimmode_en and the dimmode_en enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Dimmode_en
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_SLX_Dimmmode, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_SLX_Dimmmode), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Dimmode_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' dimmode_en decides this twin's choices.
                Return GetType(dimmode_en)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes only the _en property.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Dimmode_en = CType(value, dimmode_en)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Trigger, picked from the anaus enum.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Trigger
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' The Trigger name and description resources are shared with
            ' Descriptor_Slx_Menuconfig_Trigger_en.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Trigger, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Trigger), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Trigger)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid lists the anaus members for selection.
                Return GetType(anaus)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' Writes the chosen anaus value to Slx_Menuconfig_Trigger.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Trigger = CType(value, anaus)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Shares the Trigger label, but binds Slx_Menuconfig_Trigger_en and is edited with the onoff
    ''' enum that Descriptor_DebugMode also uses.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Trigger_en
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Trigger, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Trigger), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Trigger_en)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The grid shows the onoff members and converts the choice to an onoff before
                ' SetValue runs.
                Return GetType(onoff)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' CByte turns the onoff value into its underlying number before assignment; a number
            ' outside 0 to 255 would make CByte throw OverflowException.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Trigger_en = CByte(value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Time_in, edited as free text.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Time_in
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Uses the Time_in name and description resources and the caller's category.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Time_in, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Time_in), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the stored text; the grid shows it as is, with no time formatting in this
            ' descriptor.
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Time_in)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' String means a plain text box, so any format is accepted at the grid level.
                Return GetType(String)
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            ' The text is passed on unparsed; converting it to a time, and rejecting bad input, is
            ' left to the DALDARELReply property.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Time_in = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class

    ''' <summary>
    ''' Grid entry for DALDARELReply.Slx_Menuconfig_Time_out, edited as free text like Time_in.
    ''' </summary>
    Public Class Descriptor_Slx_Menuconfig_Time_out
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Set up like Descriptor_Slx_Menuconfig_Time_in, with the Time_out resources.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_Time_out, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_Time_out), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' Returns the stored text without a Try block.
            Return (DirectCast(component, DALDARELReply).Slx_Menuconfig_Time_out)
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
            ' As for Time_in, the text reaches the reply unparsed; any format rules live in the
            ' Slx_Menuconfig_Time_out setter.
            DirectCast(component, DALDARELReply).Slx_Menuconfig_Time_out = CType(value, String)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function


    End Class
    Partial Public Class Descriptor_Slx_Menuconfig_DimTime_in
        Inherits PropertyDescriptor

        Public Sub New(ByVal category As String)
            ' Uses the DimTime_in name and description resources and the caller's category, with
            ' RefreshProperties.All like its neighbours.
            MyBase.New(My.Resources.Strings.Name_Slx_Menuconfig_DimTime_in, New Attribute() {CategoryAttribute.Data, New RefreshPropertiesAttribute(RefreshProperties.All), New DescriptionAttribute(My.Resources.Strings.Description_Slx_Menuconfig_DimTime_in), New CategoryAttribute(category)})
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Ties this descriptor to DALDARELReply, like every other descriptor in this region.
        ''' </summary>
        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(DALDARELReply)
            End Get
        End Property

    End Class
#End Region 'Slx-config


#End Region
#End Region

End Class

End Namespace
