' Exposes a device reply's settings and status to a property grid through System.ComponentModel.
' The two timeout properties translate between a stored index from 0 to 18 and a localized
' duration text. The dim-mode pair keeps two enum views of one number in step, and most other
' properties wrap a backing field directly. Counters and Network return the same fields as Zaehler
' and Netzwerk. The ICustomTypeDescriptor members answer descriptor queries with TypeDescriptor's
' default results for this instance, so the Category, Browsable and TypeConverter attributes set
' here reach the grid.
Namespace Protocol
    Partial Public Class DALDARELReply
        Implements ComponentModel.ICustomTypeDescriptor

        ''' <summary>
        ''' The getter maps the stored index to its resource text, so index 5 reads as Value_5min.
        ''' Index 0 and any value outside 0 to 18 both read as Value_OFF, so a stored 25 displays as
        ''' OFF. The TypeConverter attribute hands editing of the text to TimeStringConverter.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("1. Allgemeine Einstellungen"), _
System.ComponentModel.TypeConverter(GetType(TimeStringConverter))> _
Public Property [Slx_Menuconfig_Dimmtmo]() As String
            Get
                Select Case valSlx_Menucfg_Dimmtmo
                    Case 0 : Return My.Resources.Strings.Value_OFF
                    Case 1 : Return My.Resources.Strings.Value_15s
                    Case 2 : Return My.Resources.Strings.Value_30s
                    Case 3 : Return My.Resources.Strings.Value_1min
                    Case 4 : Return My.Resources.Strings.Value_3min
                    Case 5 : Return My.Resources.Strings.Value_5min
                    Case 6 : Return My.Resources.Strings.Value_10min
                    Case 7 : Return My.Resources.Strings.Value_15min
                    Case 8 : Return My.Resources.Strings.Value_20min
                    Case 9 : Return My.Resources.Strings.Value_30min
                    Case 10 : Return My.Resources.Strings.Value_45min
                    Case 11 : Return My.Resources.Strings.Value_1h
                    Case 12 : Return My.Resources.Strings.Value_2h
                    Case 13 : Return My.Resources.Strings.Value_3h
                    Case 14 : Return My.Resources.Strings.Value_4h
                    Case 15 : Return My.Resources.Strings.Value_6h
                    Case 16 : Return My.Resources.Strings.Value_8h
                    Case 17 : Return My.Resources.Strings.Value_12h
                    Case 18 : Return My.Resources.Strings.Value_24h
                    Case Else : Return My.Resources.Strings.Value_OFF
                End Select
            End Get
            Set(ByVal value As String)
                ' The raw text is kept before the lookup, so strSlx_Menucfg_Dimmtmo can hold text
                ' that matched no entry while the index falls back to 0.
                strSlx_Menucfg_Dimmtmo = value
                ' A match needs text equal to one resource string as returned at the time of the
                ' call, and the first matching Case wins. Setting Value_5min stores 5, which the
                ' getter turns back into Value_5min.
                Select Case strSlx_Menucfg_Dimmtmo
                    Case My.Resources.Strings.Value_OFF : valSlx_Menucfg_Dimmtmo = 0
                    Case My.Resources.Strings.Value_15s : valSlx_Menucfg_Dimmtmo = 1
                    Case My.Resources.Strings.Value_30s : valSlx_Menucfg_Dimmtmo = 2
                    Case My.Resources.Strings.Value_1min : valSlx_Menucfg_Dimmtmo = 3
                    Case My.Resources.Strings.Value_3min : valSlx_Menucfg_Dimmtmo = 4
                    Case My.Resources.Strings.Value_5min : valSlx_Menucfg_Dimmtmo = 5
                    Case My.Resources.Strings.Value_10min : valSlx_Menucfg_Dimmtmo = 6
                    Case My.Resources.Strings.Value_15min : valSlx_Menucfg_Dimmtmo = 7
                    Case My.Resources.Strings.Value_20min : valSlx_Menucfg_Dimmtmo = 8
                    Case My.Resources.Strings.Value_30min : valSlx_Menucfg_Dimmtmo = 9
                    Case My.Resources.Strings.Value_45min : valSlx_Menucfg_Dimmtmo = 10
                    Case My.Resources.Strings.Value_1h : valSlx_Menucfg_Dimmtmo = 11
                    Case My.Resources.Strings.Value_2h : valSlx_Menucfg_Dimmtmo = 12
                    Case My.Resources.Strings.Value_3h : valSlx_Menucfg_Dimmtmo = 13
                    Case My.Resources.Strings.Value_4h : valSlx_Menucfg_Dimmtmo = 14
                    Case My.Resources.Strings.Value_6h : valSlx_Menucfg_Dimmtmo = 15
                    Case My.Resources.Strings.Value_8h : valSlx_Menucfg_Dimmtmo = 16
                    Case My.Resources.Strings.Value_12h : valSlx_Menucfg_Dimmtmo = 17
                    Case My.Resources.Strings.Value_24h : valSlx_Menucfg_Dimmtmo = 18
                    ' Unrecognized text selects 0, the same index as OFF, so a bad entry turns the
                    ' timeout off instead of raising an error.
                    Case Else : valSlx_Menucfg_Dimmtmo = 0
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Uses the same 19-entry index-to-text table as Slx_Menuconfig_Dimmtmo but appears in the
        ''' device-specific category. The getter and setter tables must list entries in the same
        ''' order, or a value that is set will read back as a different duration.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("3. Geraetespezifische Einstellungen"), _
System.ComponentModel.TypeConverter(GetType(TimeStringConverter))> _
Public Property [Slx_Menuconfig_SLPagetmo]() As String
            Get
                Select Case valSlx_Menucfg_SLPagetmo
                    Case 0 : Return My.Resources.Strings.Value_OFF
                    Case 1 : Return My.Resources.Strings.Value_15s
                    Case 2 : Return My.Resources.Strings.Value_30s
                    Case 3 : Return My.Resources.Strings.Value_1min
                    Case 4 : Return My.Resources.Strings.Value_3min
                    Case 5 : Return My.Resources.Strings.Value_5min
                    Case 6 : Return My.Resources.Strings.Value_10min
                    Case 7 : Return My.Resources.Strings.Value_15min
                    Case 8 : Return My.Resources.Strings.Value_20min
                    Case 9 : Return My.Resources.Strings.Value_30min
                    Case 10 : Return My.Resources.Strings.Value_45min
                    Case 11 : Return My.Resources.Strings.Value_1h
                    Case 12 : Return My.Resources.Strings.Value_2h
                    Case 13 : Return My.Resources.Strings.Value_3h
                    Case 14 : Return My.Resources.Strings.Value_4h
                    Case 15 : Return My.Resources.Strings.Value_6h
                    Case 16 : Return My.Resources.Strings.Value_8h
                    Case 17 : Return My.Resources.Strings.Value_12h
                    Case 18 : Return My.Resources.Strings.Value_24h
                    Case Else : Return My.Resources.Strings.Value_OFF
                End Select
            End Get
            Set(ByVal value As String)
                ' Only the index is kept here; the incoming text itself is not stored. Unknown
                ' text maps to 0, which reads back as Value_OFF.
                Select Case value
                    Case My.Resources.Strings.Value_OFF : valSlx_Menucfg_SLPagetmo = 0
                    Case My.Resources.Strings.Value_15s : valSlx_Menucfg_SLPagetmo = 1
                    Case My.Resources.Strings.Value_30s : valSlx_Menucfg_SLPagetmo = 2
                    Case My.Resources.Strings.Value_1min : valSlx_Menucfg_SLPagetmo = 3
                    Case My.Resources.Strings.Value_3min : valSlx_Menucfg_SLPagetmo = 4
                    Case My.Resources.Strings.Value_5min : valSlx_Menucfg_SLPagetmo = 5
                    Case My.Resources.Strings.Value_10min : valSlx_Menucfg_SLPagetmo = 6
                    Case My.Resources.Strings.Value_15min : valSlx_Menucfg_SLPagetmo = 7
                    Case My.Resources.Strings.Value_20min : valSlx_Menucfg_SLPagetmo = 8
                    Case My.Resources.Strings.Value_30min : valSlx_Menucfg_SLPagetmo = 9
                    Case My.Resources.Strings.Value_45min : valSlx_Menucfg_SLPagetmo = 10
                    Case My.Resources.Strings.Value_1h : valSlx_Menucfg_SLPagetmo = 11
                    Case My.Resources.Strings.Value_2h : valSlx_Menucfg_SLPagetmo = 12
                    Case My.Resources.Strings.Value_3h : valSlx_Menucfg_SLPagetmo = 13
                    Case My.Resources.Strings.Value_4h : valSlx_Menucfg_SLPagetmo = 14
                    Case My.Resources.Strings.Value_6h : valSlx_Menucfg_SLPagetmo = 15
                    Case My.Resources.Strings.Value_8h : valSlx_Menucfg_SLPagetmo = 16
                    Case My.Resources.Strings.Value_12h : valSlx_Menucfg_SLPagetmo = 17
                    Case My.Resources.Strings.Value_24h : valSlx_Menucfg_SLPagetmo = 18
                    Case Else : valSlx_Menucfg_SLPagetmo = 0
                End Select
            End Set
        End Property

        ''' <summary>
        ''' dimmode and dimmode_en are two enum views of one setting, and each setter writes both
        ''' fields. Setting a dimmode whose underlying number is 2 leaves Slx_Menuconfig_Dimmode_en
        ''' holding 2 as well.
        ''' </summary>
        Public Property Slx_Menuconfig_Dimmode() As dimmode
            Get
                Return valSlx_Menucfg_Dimmode
            End Get
            Set(ByVal value As dimmode)
                valSlx_Menucfg_Dimmode = value
                ' CType between enum types copies the underlying number unchanged and does not
                ' check that it names a defined dimmode_en member.
                valSlx_Menucfg_Dimmode_en = CType(value, dimmode_en)
            End Set
        End Property

        Public Property Slx_Menuconfig_Dimmode_en() As dimmode_en
            Get
                Return valSlx_Menucfg_Dimmode_en
            End Get
            Set(ByVal value As dimmode_en)
                ' Mirrors the other setter, so the two fields agree whichever property was set
                ' last.
                valSlx_Menucfg_Dimmode = CType(value, dimmode)
                valSlx_Menucfg_Dimmode_en = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the RDMOpt value exactly as given, with no validation of its members.
        ''' </summary>
        Public Property RDM_Options() As RDMOpt
            Get
                Return valRDM_Options
            End Get
            Set(ByVal value As RDMOpt)
                valRDM_Options = value
            End Set
        End Property

        ''' <summary>
        ''' Stores the IPAddress reference as given. Nothing is checked, including whether it is
        ''' Nothing.
        ''' </summary>
        Public Property LocalIP() As Net.IPAddress
            Get
                Return valLocalIP
            End Get
            Set(ByVal value As Net.IPAddress)
                valLocalIP = value
            End Set
        End Property

        ''' <summary>
        ''' Like LocalIP, the syslog target address is stored without any check.
        ''' </summary>
        Public Property Syslog_IP() As Net.IPAddress
            Get
                Return valSyslog_IP
            End Get
            Set(ByVal value As Net.IPAddress)
                valSyslog_IP = value
            End Set
        End Property

        ''' <summary>
        ''' Not range-checked: any Integer is accepted, including values outside 0 to 65535.
        ''' </summary>
        Public Property Syslog_Port() As Integer
            Get
                Return valSyslog_Port
            End Get
            Set(ByVal value As Integer)
                valSyslog_Port = value
            End Set
        End Property

        ''' <summary>
        ''' The priority enum is stored as given, with no check against defined members.
        ''' </summary>
        Public Property Log_Priority() As LogPriority
            Get
                Return valLog_Priority
            End Get
            Set(ByVal value As LogPriority)
                valLog_Priority = value
            End Set
        End Property

        ''' <summary>
        ''' Exposed as Integer, but the setter converts to LogTargets. CType to an enum does not
        ''' validate, so combined or undefined numbers are kept as they are.
        ''' </summary>
        Public Property LogTargets() As Integer
            Get
                Return valLogTargets
            End Get
            Set(ByVal value As Integer)
                valLogTargets = CType(value, LogTargets)
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as LogTargets, using a 64-bit value converted to LogSources without
        ''' validation.
        ''' </summary>
        Public Property LogSources() As Int64
            Get
                Return valLogSources
            End Get
            Set(ByVal value As Int64)
                valLogSources = CType(value, LogSources)
            End Set
        End Property

        ''' <summary>
        ''' The getter strips NUL characters from both ends, so a NUL-padded buffer reads as plain
        ''' text. The setter stores the value untrimmed, so the read-back can differ from what was
        ''' set. valDomain must not be Nothing when read, because Trim is called on it.
        ''' </summary>
        Public Property Domain() As String
            Get
                Return valDomain.Trim(vbNullChar)
            End Get
            Set(ByVal value As String)
                valDomain = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same NUL trimming and the same non-Nothing precondition as Domain.
        ''' </summary>
        Public Property Broker_Domain() As String
            Get
                Return valBroker_Domain.Trim(vbNullChar)
            End Get
            Set(ByVal value As String)
                valBroker_Domain = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the same NUL trimming as Domain, so trailing NUL padding never reaches the grid.
        ''' </summary>
        Public Property Scope() As String
            Get
                Return valScope.Trim(vbNullChar)
            End Get
            Set(ByVal value As String)
                valScope = value
            End Set
        End Property

        ''' <summary>
        ''' Shares valNetworkinfo with the read-only Network property, so replacing it here also
        ''' changes what Network returns.
        ''' </summary>
        Public Property Netzwerk() As NetworkInfo
            Get
                Return valNetworkinfo
            End Get
            Set(ByVal value As NetworkInfo)
                valNetworkinfo = value
            End Set
        End Property

        ''' <summary>
        ''' Shares valcountersinfo with the read-only Counters property, so a value set here is what
        ''' Counters returns.
        ''' </summary>
        Public Property Zaehler() As CountersInfo
            Get
                Return valcountersinfo
            End Get
            Set(ByVal value As CountersInfo)
                valcountersinfo = value
            End Set
        End Property

        ''' <summary>
        ''' Has no setter, so the grid can show the stored hardware info but cannot replace it.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("")> _
Public ReadOnly Property Hardware() As HardwareInfo
            Get
                Return valhardwareinfo
            End Get
        End Property

        ''' <summary>
        ''' Like Hardware, the software info is shown without a setter.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("")> _
Public ReadOnly Property Software() As SoftwareInfo
            Get
                Return valsoftwareinfo
            End Get
        End Property

        ''' <summary>
        ''' Returns the same field as Zaehler and offers a read-only entry point to it.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("")> _
Public ReadOnly Property Counters() As CountersInfo
            Get
                Return valcountersinfo
            End Get
        End Property

        ''' <summary>
        ''' Returns the same field as Netzwerk and offers a read-only entry point to it.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("")> _
Public ReadOnly Property Network() As NetworkInfo
            Get
                Return valNetworkinfo
            End Get
        End Property

        ''' <summary>
        ''' Read-only view of valAllCountersInfo, which has no settable counterpart in this class.
        ''' </summary>
        <System.ComponentModel.Description(""), _
System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("")> _
Public ReadOnly Property AllCounters() As AllCountersInfo
            Get
                Return valAllCountersInfo
            End Get
        End Property

        ''' <summary>
        ''' Every TypeDescriptor call in these members passes True for noCustomTypeDesc. That makes
        ''' TypeDescriptor skip this class's own ICustomTypeDescriptor implementation; without it,
        ''' the call would come back into these methods and recurse.
        ''' </summary>
        Public Function GetAttributes() As ComponentModel.AttributeCollection Implements ComponentModel.ICustomTypeDescriptor.GetAttributes
            Return ComponentModel.TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetClassName() As String Implements ComponentModel.ICustomTypeDescriptor.GetClassName
            Return ComponentModel.TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetComponentName() As String Implements ComponentModel.ICustomTypeDescriptor.GetComponentName
            Return ComponentModel.TypeDescriptor.GetComponentName(Me, True)
        End Function

        ''' <summary>
        ''' Returns the converter for the instance as a whole. Property-level converters such as
        ''' TimeStringConverter come from the property attributes instead.
        ''' </summary>
        Public Function GetConverter() As ComponentModel.TypeConverter Implements ComponentModel.ICustomTypeDescriptor.GetConverter
            Return ComponentModel.TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As ComponentModel.EventDescriptor Implements ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
            Return ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As ComponentModel.PropertyDescriptor Implements ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
            Return ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        ''' <summary>
        ''' Looks up an editor of the requested base type for the instance as a whole, using the
        ''' same recursion-avoiding flag.
        ''' </summary>
        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ComponentModel.ICustomTypeDescriptor.GetEditor
            Return ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents() As ComponentModel.EventDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetEvents
            Return ComponentModel.TypeDescriptor.GetEvents(Me, True)
        End Function

        ''' <summary>
        ''' Event lookup filtered by the given attributes, also using the default reflection path.
        ''' </summary>
        Public Function GetEvents(ByVal attributes() As Attribute) As ComponentModel.EventDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetEvents
            Return ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        ''' <summary>
        ''' Routes the unfiltered request through the overload that takes an attribute array,
        ''' passing Nothing as the filter. The CType gives Nothing the Attribute() type so that
        ''' overload is chosen.
        ''' </summary>
        Public Function GetProperties() As ComponentModel.PropertyDescriptorCollection Implements ComponentModel.ICustomTypeDescriptor.GetProperties
            Return GetProperties(CType(Nothing, Attribute()))
        End Function
    End Class
End Namespace
