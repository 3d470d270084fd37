' Decodes a fixed-layout software-information block, received as a byte array, into a structure of
' strings, bytes and longs, and shows those values read-only in a property grid. The byte
' constructor reads every field once at fixed offsets. The integer constructor records only an OEM
' code and leaves every other field empty or zero. Public read-only properties strip NUL padding
' or combine bytes when read. Through ICustomTypeDescriptor, GetProperties returns nested
' PropertyDescriptor classes chosen by the OEM code, and each descriptor's GetValue casts the
' component back to SoftwareInfo and calls the matching property; most other interface members
' defer to TypeDescriptor's default handling.
Imports System.ComponentModel
Imports System.Management

Namespace Protocol
''' <summary>
''' Serializable, like the nested structure, so the runtime serializers accept instances; the
''' TypeConverter attribute is what GetConverter below hands back, because that call bypasses custom
''' descriptors.
''' </summary>
<Serializable(), TypeConverter(GetType(VTPropertyTypeConverter))> _
Public Class SoftwareInfo
    Implements ICustomTypeDescriptor

    '----------------------------------------------------------------------------------------------
    'DALDAREL - Software Info
    '----------------------------------------------------------------------------------------------
    <Serializable()> Structure DALDAREL_SoftwareInfo
        ''' <summary>
        ''' Holds the decoded values. The string fields come from fixed-width ASCII slices and keep
        ''' any NUL padding, which the properties trim on read. The firmware bytes and the OEM bytes
        ''' are stored separately and are combined only when Build or OEM is read.
        ''' </summary>
        Dim valSoftware_Version As String
        Dim valSW_Date_Time As String
        Dim valCompiler_Date As String
        Dim valCompiler_Time As String
        ''' <summary>
        ''' High and low bytes of the build number, taken from bytes 10 and 11 of the block; Build
        ''' joins them as high*256+low.
        ''' </summary>
        Dim valFirmwareVerH As Byte
        Dim valFirmwareVer As Byte
        ''' <summary>
        ''' High and low bytes of the OEM code from bytes 14 and 15; the OEM property shows them
        ''' side by side, while _oem keeps them combined into one integer.
        ''' </summary>
        Dim valOemHi As Byte
        Dim valoem As Byte
        Dim valXPR As String
        Dim valBIOS_Ver As String
        Dim valDOS_Ver As String
        Dim valCompiler_Ver As String
        ''' <summary>
        ''' Filled through Mainform.MakeInt32 from offsets 554, 558 and 562, four bytes apart,
        ''' directly after the last 24-byte string slice.
        ''' </summary>
        Dim valProg_Size As Long
        Dim valUsed_Mem As Long
        Dim valFree_Mem As Long
    End Structure

    ''' <summary>
    ''' Public, so other code can read or replace the raw structure; as a structure field it is the
    ''' single storage that every getter below reads.
    ''' </summary>
    Public valSoftwareInfo As DALDAREL_SoftwareInfo

    ''' <summary>
    ''' Starts as a 1501-byte buffer, indices 0 to 1500. The byte constructor replaces it with a
    ''' reference to the caller's array, not a copy, so its length then depends on the caller.
    ''' </summary>
    Private data(1500) As Byte
    ''' <summary>
    ''' OEM code as one integer, high byte times 256 plus low byte; GetProperties switches on it to
    ''' decide which extra rows appear.
    ''' </summary>
    Private _oem As Integer


    ''' <summary>
    ''' Builds an instance without device data. Only the OEM bytes and _oem come from the argument,
    ''' so GetProperties still chooses rows by OEM while every string row shows empty and every
    ''' number row shows 0.
    ''' </summary>
    Public Sub New(ByVal __oem As Integer)
        _oem = __oem

        With valSoftwareInfo
            ' Splits the code with vbHiByte and vbLoByte into the same two fields that the byte
            ' constructor fills from bytes 14 and 15.
            .valOemHi = vbHiByte(_oem)
            .valoem = vbLoByte(_oem)
            ' Strings start as empty strings rather than Nothing, so the Trim calls in the getters
            ' have a value to act on and don't throw NullReferenceException.
            .valSoftware_Version = ""
            .valSW_Date_Time = ""
            .valCompiler_Date = ""
            .valCompiler_Time = ""
            .valFirmwareVerH = 0
            .valFirmwareVer = 0
            .valXPR = ""
            .valBIOS_Ver = ""
            .valDOS_Ver = ""
            .valCompiler_Ver = ""
            .valProg_Size = 0
            .valUsed_Mem = 0
            .valFree_Mem = 0
        End With
    End Sub

    ''' <summary>
    ''' Decodes a received block. The array must reach at least offset 562 plus whatever MakeInt32
    ''' reads; a shorter array makes an index, GetString or MakeInt32 throw, and no object is built.
    ''' </summary>
    Public Sub New(ByVal daten() As Byte)
        data = daten

        ' The ASCII decoder turns bytes above 127 into '?' and keeps NUL bytes as Chr(0)
        ' characters, which the getters later trim from the ends.
        Dim aktEnc As System.Text.Encoding = System.Text.Encoding.ASCII

        ' Combines the OEM bytes with the high byte first: bytes 8 and 80 give 8*256+80 = 2128,
        ' which GetProperties then treats as one of the compiler-row cases.
        _oem = daten(14) * 256 + daten(15)

        With valSoftwareInfo
            .valOemHi = data(14)
            .valoem = data(15)
            ' Each string is a fixed-width slice. This one covers bytes 482 to 505, the next
            ' covers 506 to 529, and the 24-byte slice at 530 follows directly.
            .valSoftware_Version = aktEnc.GetString(data, 482, 24)
            .valSW_Date_Time = aktEnc.GetString(data, 506, 24)
            ' Builds the date from bytes 322, 323 and 324 by taking the first and second character
            ' of Hexx for each byte and joining the three pairs with '/'. Unlike the neighbouring
            ' fields, these bytes go through Hexx rather than being decoded as ASCII.
            .valCompiler_Date = Mid(Hexx(data(322)), 1, 1) & Mid(Hexx(data(322)), 2, 1) & "/" & Mid(Hexx(data(323)), 1, 1) & Mid(Hexx(data(323)), 2, 1) & "/" & Mid(Hexx(data(324)), 1, 1) & Mid(Hexx(data(324)), 2, 1)
            ' Eight ASCII bytes, 338 to 345; XPR takes the eight bytes that follow, 346 to 353.
            .valCompiler_Time = aktEnc.GetString(data, 338, 8)
            ' Kept as raw bytes; the multiplication by 256 happens only in Build.
            .valFirmwareVerH = data(10)
            .valFirmwareVer = data(11)
            .valXPR = aktEnc.GetString(data, 346, 8)
            .valBIOS_Ver = aktEnc.GetString(data, 338, 8)
            .valDOS_Ver = aktEnc.GetString(data, 530, 24)
            .valCompiler_Ver = aktEnc.GetString(data, 530, 24)
            ' MakeInt32 receives the whole array and a start index; the three starts follow the
            ' 24-byte slice that ends at byte 553.
            .valProg_Size = Mainform.MakeInt32(data, 554)
            .valUsed_Mem = Mainform.MakeInt32(data, 558)
            .valFree_Mem = Mainform.MakeInt32(data, 562)
        End With
    End Sub

    ''' <summary>
    ''' These category and description attributes belong to the plain property. The descriptors that
    ''' GetProperties returns take their names, descriptions and categories from resources instead.
    ''' </summary>
    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Software_Version() As String
        Get

            ' Trim(Chr(0)) removes NUL characters at both ends, left there by the fixed-width
            ' slice; spaces, and NULs between other characters, stay.
            Return valSoftwareInfo.valSoftware_Version.Trim(Chr(0))
        End Get

    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property SW_Date_Time() As String
        Get

            ' Same NUL trimming on the 24-byte slice starting at 506.
            Return valSoftwareInfo.valSW_Date_Time.Trim(Chr(0))
        End Get

    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Compiler_date() As String
        Get

            ' This value was built from Hexx text and slashes in the constructor, not from a raw
            ' ASCII slice.
            Return valSoftwareInfo.valCompiler_Date.Trim(Chr(0))
        End Get

    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Compiler_time() As String
        Get

            Return valSoftwareInfo.valCompiler_Time.Trim(Chr(0))
        End Get

    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Build() As String
        Get
            ' Combines the two firmware bytes into one number: high byte 3 and low byte 10 give
            ' 3*256+10 = 778, returned as "778". The largest result, 255*256+255 = 65535, fits
            ' easily in an Integer.
            Dim wert As Integer

            wert = valSoftwareInfo.valFirmwareVerH * 256
            wert = wert + valSoftwareInfo.valFirmwareVer
            Return wert.ToString
        End Get

    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property OEM() As String
        Get
            ' Joins Hexx of the high byte and Hexx of the low byte, high byte first. It reads the
            ' two stored bytes, not _oem, so both constructors give the same text for the same
            ' code.
            Return Hexx(valSoftwareInfo.valOemHi) & Hexx(valSoftwareInfo.valoem)

        End Get
    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property XPR() As String
        Get
            ' Trims NUL padding from the eight-byte slice at 346.
            Return valSoftwareInfo.valXPR.Trim(Chr(0))

        End Get
    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property DOS_Ver() As String
        Get
            ' Trims NUL padding from the 24-byte slice at 530.
            Return valSoftwareInfo.valDOS_Ver.Trim(Chr(0))

        End Get
    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Compiler_Ver() As String
        Get
            Return valSoftwareInfo.valCompiler_Ver.Trim(Chr(0))

        End Get
    End Property

    <CategoryAttribute("4. Allgemeine Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property BIOS_Ver() As String
        Get

            ' Trims NUL padding from the eight-byte slice at 338.
            Return valSoftwareInfo.valBIOS_Ver.Trim(Chr(0))
        End Get

    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Prog_Size() As Long
        Get
            ' The Long decoded at offset 554, or 0 for an instance built from an OEM code alone.
            Return valSoftwareInfo.valProg_Size

        End Get
    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Used_Mem() As Long
        Get

            ' The Long decoded at offset 558, or 0 when no block was given.
            Return valSoftwareInfo.valUsed_Mem
        End Get
    End Property

    <CategoryAttribute("5. Geraetespezifische Anzeigen"), DescriptionAttribute("")> _
    <Browsable(True)> Public ReadOnly Property Free_Mem() As Long
        Get
            ' The Long decoded at offset 562, or 0 when no block was given.
            Return valSoftwareInfo.valFree_Mem

        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing instead of the type name that Object.ToString would give.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nothing
    End Function

    ''' <summary>
    ''' Each TypeDescriptor call here passes True for noCustomTypeDesc, so TypeDescriptor uses the
    ''' type's own metadata and does not call back into this ICustomTypeDescriptor implementation,
    ''' which would otherwise recurse endlessly.
    ''' </summary>
    Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    ''' <summary>
    ''' Because custom descriptors are bypassed, this returns the converter named by the
    ''' TypeConverter attribute on the class.
    ''' </summary>
    Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Function GetEvents(ByVal attributes() As System.Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Delegates with Nothing, so both overloads return the same OEM-dependent set.
    ''' </summary>
    Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' Builds a new collection on every call, adding five rows for any OEM and then extra rows
    ''' chosen by _oem. The attributes argument is not read, so a caller's filter does not change
    ''' the result.
    ''' </summary>
    Function GetProperties(ByVal attributes() As System.Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties

        ' Passing Nothing creates an empty collection that Add can fill.
        Dim myProps As New PropertyDescriptorCollection(Nothing)
        ' These five are added for every OEM value, including values that no Case below lists.
        myProps.Add(New Descriptor_Software_Version)
        myProps.Add(New Descriptor_SW_Date_Time)
        myProps.Add(New Descriptor_Build)
        myProps.Add(New Descriptor_OEM)
        myProps.Add(New Descriptor_Prog_Size)

        ' 1138, 3904 and 1139 each add DOS, used memory, free memory, BIOS and XPR, for ten rows
        ' in all. 2128 to 2131 and 1141 each add the three compiler rows: for example, _oem = 2130
        ' yields 5+3 = 8 descriptors. 1140 and every other value add nothing.
        Select Case _oem
            Case 1138
                myProps.Add(New Descriptor_DOS_Ver)
                myProps.Add(New Descriptor_Used_Mem)
                myProps.Add(New Descriptor_Free_Mem)
                myProps.Add(New Descriptor_BIOS_Ver)
                myProps.Add(New Descriptor_XPR)

            Case 3904
                myProps.Add(New Descriptor_DOS_Ver)
                myProps.Add(New Descriptor_Used_Mem)
                myProps.Add(New Descriptor_Free_Mem)
                myProps.Add(New Descriptor_BIOS_Ver)
                myProps.Add(New Descriptor_XPR)
            Case 1139
                myProps.Add(New Descriptor_DOS_Ver)
                myProps.Add(New Descriptor_Used_Mem)
                myProps.Add(New Descriptor_Free_Mem)
                myProps.Add(New Descriptor_BIOS_Ver)
                myProps.Add(New Descriptor_XPR)
            Case 2128
                myProps.Add(New Descriptor_Compiler_Time)
                myProps.Add(New Descriptor_Compiler_Ver)
                myProps.Add(New Descriptor_Compiler_date)
            Case 2129
                myProps.Add(New Descriptor_Compiler_Time)
                myProps.Add(New Descriptor_Compiler_Ver)
                myProps.Add(New Descriptor_Compiler_date)
            Case 2130
                myProps.Add(New Descriptor_Compiler_Time)
                myProps.Add(New Descriptor_Compiler_Ver)
                myProps.Add(New Descriptor_Compiler_date)
            Case 2131
                myProps.Add(New Descriptor_Compiler_Time)
                myProps.Add(New Descriptor_Compiler_Ver)
                myProps.Add(New Descriptor_Compiler_date)
            Case 1141
                myProps.Add(New Descriptor_Compiler_Time)
                myProps.Add(New Descriptor_Compiler_Ver)
                myProps.Add(New Descriptor_Compiler_date)
            ' An empty case: 1140 ends with the same five rows as an unlisted value.
            Case 1140
        End Select

        Return myProps
    End Function

    ''' <summary>
    ''' Returning Me makes this instance the owner of every row, so each descriptor's GetValue
    ''' receives it as component.
    ''' </summary>
    Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me

    End Function

    ''' <summary>
    ''' One nested descriptor per displayed value. Every one follows the same pattern: it is
    ''' read-only, offers no reset, is never serialized, and GetValue reads the matching public
    ''' property.
    ''' </summary>
    Class Descriptor_Software_Version
        Inherits PropertyDescriptor
        Public Sub New()
            ' Name and description come from resources. The attribute array holds
            ' CategoryAttribute.Data plus a second category built from the Str_Informationen
            ' resource.
            MyBase.New(My.Resources.Strings.Name_Software_Version, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Software_Version), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        ''' <summary>
        ''' False, together with the empty ResetValue, means the grid offers no reset for this row.
        ''' </summary>
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' Declares SoftwareInfo as the component type, matching the cast in GetValue.
        ''' </summary>
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        ''' <summary>
        ''' Casts the component and reads the trimmed property, so the grid shows the text without
        ''' NUL padding; a component of any other type makes CType throw InvalidCastException.
        ''' </summary>
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).Software_Version
        End Function
        ''' <summary>
        ''' True makes the grid show the row as not editable.
        ''' </summary>
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        ''' <summary>
        ''' Does nothing; the shown value stays whatever the structure holds.
        ''' </summary>
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        ''' <summary>
        ''' Ignores the incoming value, so an edit could not change the structure.
        ''' </summary>
        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        ''' <summary>
        ''' False keeps designer serialization from writing this value out.
        ''' </summary>
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Same pattern as above, reading SW_Date_Time; added for every OEM.
    ''' </summary>
    Class Descriptor_SW_Date_Time
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_SW_Date_Time, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_SW_Date_Time), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            ' Returns the trimmed 24-byte slice from offset 506.
            Return CType(component, SoftwareInfo).SW_Date_Time
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added only for 2128 to 2131 and 1141; reads the slash-joined text built from bytes 322 to
    ''' 324.
    ''' </summary>
    Class Descriptor_Compiler_date
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Compiler_date, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Compiler_date), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).Compiler_date
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added in the same compiler cases; reads the eight-byte slice at 338 through Compiler_time.
    ''' </summary>
    Class Descriptor_Compiler_Time
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Compiler_Time, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Compiler_Time), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        ''' <summary>
        ''' Returns the trimmed text, so NUL padding never reaches the grid.
        ''' </summary>
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).Compiler_time
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Present for every OEM; reads Build, the firmware bytes combined into one decimal string.
    ''' </summary>
    Class Descriptor_Build
        Inherits PropertyDescriptor
        Public Sub New()
            ' Unlike the other descriptors, the second category here comes from the Str_Build
            ' resource instead of Str_Informationen.
            MyBase.New(My.Resources.Strings.Name_Build, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Build), New CategoryAttribute(My.Resources.Strings.Str_Build)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            ' Build already returns text, so this value is a String like the declared
            ' PropertyType.
            Return CType(component, SoftwareInfo).Build
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Present for every OEM; the value is the Hexx text of the two stored OEM bytes, not the
    ''' combined _oem number.
    ''' </summary>
    Class Descriptor_OEM
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_ArtOEM, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_ArtOEM), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).OEM
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added only when _oem is 1138, 3904 or 1139.
    ''' </summary>
    Class Descriptor_XPR
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_XPR, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_XPR), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            ' Returns the trimmed eight-byte slice from offset 346.
            Return CType(component, SoftwareInfo).XPR
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added only when _oem is 1138, 3904 or 1139, together with the DOS, memory and XPR rows.
    ''' </summary>
    Class Descriptor_BIOS_Ver
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_BIOS_Ver, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_BIOS_Ver), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).BIOS_Ver
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added in the same three OEM cases as the BIOS row.
    ''' </summary>
    Class Descriptor_DOS_Ver
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_DOS_Ver, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_DOS_Ver), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).DOS_Ver
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added only for 2128 to 2131 and 1141, together with the compiler date and time rows.
    ''' </summary>
    Class Descriptor_Compiler_Ver
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Compiler_Ver, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Compiler_Ver), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).Compiler_Ver
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Present for every OEM; GetValue returns the Long from Prog_Size boxed as an object.
    ''' </summary>
    Class Descriptor_Prog_Size
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Prog_Size, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Prog_Size), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            Return CType(component, SoftwareInfo).Prog_Size
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Used memory and free memory always appear together, in the 1138, 3904 and 1139 cases.
    ''' </summary>
    Class Descriptor_Used_Mem
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Used_Mem, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Used_Mem), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            ' Returns the boxed Long read at offset 558.
            Return CType(component, SoftwareInfo).Used_Mem
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function

    End Class
    ''' <summary>
    ''' Added alongside the used-memory row in the same three cases.
    ''' </summary>
    Class Descriptor_Free_Mem
        Inherits PropertyDescriptor
        Public Sub New()
            MyBase.New(My.Resources.Strings.Name_Free_Mem, New Attribute() { _
            CategoryAttribute.Data, _
            New DescriptionAttribute(My.Resources.Strings.Description_Free_Mem), New CategoryAttribute(My.Resources.Strings.Str_Informationen)})

        End Sub
        Public Overloads Overrides Function CanResetValue(ByVal component As [Object]) As Boolean
            Return False
        End Function
        Public Overloads Overrides ReadOnly Property ComponentType() As Type
            Get
                Return GetType(SoftwareInfo)
            End Get
        End Property
        Public Overloads Overrides Function GetValue(ByVal component As [Object]) As [Object]
            ' Returns the boxed Long read at offset 562.
            Return CType(component, SoftwareInfo).Free_Mem
        End Function
        Public Overloads Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property PropertyType() As Type
            Get
                Return GetType(String)
            End Get
        End Property
        Public Overloads Overrides Sub ResetValue(ByVal component As [Object])
        End Sub

        Public Overloads Overrides Sub SetValue(ByVal component As [Object], ByVal value As [Object])
        End Sub
        Public Overloads Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            ' As in every descriptor here, false, so the value is never serialized.
            Return False
        End Function

    End Class

End Class
End Namespace
