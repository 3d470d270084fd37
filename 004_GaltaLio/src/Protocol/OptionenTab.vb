' Supplies a PropertyGrid tab that decides which property descriptors the grid shows for each
' selected object. For DALDARELReply, HardwareInfo, SoftwareInfo, CountersInfo and NetworkInfo it
' builds a new PropertyDescriptorCollection by hand. The entries depend on the OEM value read from
' the Tag of the main tree's selected node, on the program language setting, and on a few values
' of the object itself. Every other object gets its converter's properties or the standard
' TypeDescriptor list. The two-argument GetProperties forwards to the three-argument overload,
' which holds all of the logic. The list is rebuilt on every call, so a change to the selection,
' the language, LogTargets, Default_Screen or a board revision appears only when the grid asks for
' properties again.
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.ComponentModel
Imports System.Reflection
Imports GaltaLio.Protocol

Namespace Protocol
''' <summary>
''' As a PropertyTab subclass it must supply a tab name, a bitmap and the property list through the
''' three overrides below.
''' </summary>
Public Class OptionenTab
    Inherits System.Windows.Forms.Design.PropertyTab

    ''' <summary>
    ''' Passes Nothing as the context, so the overload below sees no ITypeDescriptorContext and
    ''' forwards Nothing to a converter's GetPropertiesSupported and GetProperties.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Return GetProperties(Nothing, component, attributes)
    End Function

    ''' <summary>
    ''' The getter reads the resource each time it is called, so it returns the string for whatever
    ''' resource culture is current at that moment.
    ''' </summary>
    Public Overrides ReadOnly Property TabName() As String
        Get
            Return My.Resources.Strings.Str_Einstellungen_Tabname
        End Get
    End Property

    ''' <summary>
    ''' The resource string is passed to the main form's helper on every read, and the result is not
    ''' cached here.
    ''' </summary>
    Public Overrides ReadOnly Property Bitmap() As System.Drawing.Bitmap
        Get
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Einstellungen_Tab)
        End Get
    End Property

    ''' <summary>
    ''' Builds the property list in two stages. Objects of types outside the five handled here leave
    ''' at once through the Select Case. Objects of the five handled types go on to a hand-built
    ''' list whose entries follow the OEM value, the language setting and the object's own fields.
    ''' </summary>
    Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' Select Case True runs the first Case whose expression evaluates to True. The first Case
        ' has an empty body, so the five handled types jump past End Select and go on to the
        ' manual build below.
        Select Case True
            ' A type added to this list must also get a matching ElseIf branch further down.
            ' Without one it would reach the final Return with an empty collection.
            Case TypeOf component Is DALDARELReply, TypeOf component Is HardwareInfo, TypeOf component Is CountersInfo, TypeOf component Is SoftwareInfo, TypeOf component Is NetworkInfo
            Case Else
                ' Types outside this tab get their converter's properties first. The object's own
                ' descriptor list is used when no converter is returned or it supplies no properties.
                Dim tc As System.ComponentModel.TypeConverter = TypeDescriptor.GetConverter(component)
                ' This "filters" the object properties based on the object type. This is the normal functionality of the PropertyGrid...
                If tc Is Nothing OrElse Not tc.GetPropertiesSupported(context) Then
                    Return TypeDescriptor.GetProperties(component, attributes)
                End If
                Return tc.GetProperties(context, component, attributes)
        End Select


        ' A fresh, writable collection is made on each call. Descriptors are returned in the order
        ' they are added, so the Add order below sets the list order.
        Dim Props As New PropertyDescriptorCollection(Nothing)
        ' The local has the same name as its type. Each OEM.Oem... name below therefore means a
        ' member of that type, while a bare OEM in a Select Case or a comparison reads the value
        ' taken from the tree.
        Dim OEM As OEM
        ' The model is read late-bound from the Tag of the node selected in the main tree. A
        ' missing selection, a Nothing Tag or a Tag without an oem member all throw here. Every
        ' such failure falls back to OemDaldarelTool, so the grid still gets a list instead of an
        ' error.
        Try
            ' The value is read late-bound on each call, and it is read even for CountersInfo and
            ' NetworkInfo, whose lists do not use it.
            OEM = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch thrownException As Exception
            ' OemDaldarelTool matches no Case below. A DALDARELReply then shows only the five common
            ' settings, HardwareInfo gets no flash size entry, and SoftwareInfo takes the Case
            ' Else compiler fields.
            OEM = OEM.OemDaldarelTool
        End Try


        ' The CType casts in this branch follow the TypeOf check, so component is known to be a
        ' DALDARELReply.
        If TypeOf component Is DALDARELReply Then

            ' These five entries are added before any model check, so every DALDARELReply gets
            ' them, including one under the fallback OEM value.
            Props.Add(New DALDARELReply.Descriptor_HardwareInfo(My.Resources.Strings.Str_Einstellungen))
            Props.Add(New DALDARELReply.Descriptor_SoftwareInfo(My.Resources.Strings.Str_Einstellungen))
            Props.Add(New DALDARELReply.Descriptor_CountersInfo(My.Resources.Strings.Str_Einstellungen))
            Props.Add(New DALDARELReply.Descriptor_Menutmo_Time(My.Resources.Strings.Str_Einstellungen))
            Props.Add(New DALDARELReply.Descriptor_Scrsave_Time(My.Resources.Strings.Str_Einstellungen))

            ' There is no Case Else. Any OEM value not listed, such as the fallback, keeps only
            ' the five common entries added above.
            Select Case OEM

                ' MasterGate always adds PinMG and passes the object's oldpin value to it. The RM
                ' case below adds PinMG only when oldpin is False.
                Case OEM.OemDaldarelMasterGate
                    Props.Add(New DALDARELReply.Descriptor_PinMG(My.Resources.Strings.Str_Einstellungen, CType(component, DALDARELReply).oldpin))
                    ' A language other than deutsch picks the _en descriptor variants. Because the
                    ' setting is read on every call, a language change shows up the next time the
                    ' grid asks.
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_Scr_Events(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Log_Priority(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_LogTargets(My.Resources.Strings.Str_Einstellungen))
                    ' The two Syslog entries go between LogTargets and LogSources only when
                    ' LogTargets equals exactly 4. Any other value, 0 included, leaves them out,
                    ' and after LogTargets changes the list updates only when it is rebuilt.
                    If CType(component, DALDARELReply).LogTargets = 4 Then
                        Props.Add(New DALDARELReply.Descriptor_Syslog_IP(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Syslog_Port(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_LogSources(My.Resources.Strings.Str_Einstellungen))


                ' RM shares the screen, Art-Net and logging entries with the other cases and adds
                ' fan control, a front LED, a default screen, a profile and, on newer boards,
                ' universe entries.
                Case OEM.OemMasterPortRM

                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        ' PinMG is added only when oldpin is False. Here oldpin therefore always
                        ' reaches the constructor as False, unlike the unconditional MasterGate
                        ' and RailController cases.
                        If CType(component, DALDARELReply).oldpin = False Then
                            Props.Add(New DALDARELReply.Descriptor_PinMG(My.Resources.Strings.Str_Einstellungen, CType(component, DALDARELReply).oldpin))
                        End If
                        Props.Add(New DALDARELReply.Descriptor_Scr_Events(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_FanControl_RM(My.Resources.Strings.Str_Einstellungen))
                    Else
                        If CType(component, DALDARELReply).oldpin = False Then
                            ' Only the non-German branch puts the text "3. " in front of the
                            ' resource string it passes to PinMG. The German branch at the
                            ' matching line passes the string unchanged.
                            Props.Add(New DALDARELReply.Descriptor_PinMG("3. " & My.Resources.Strings.Str_Einstellungen, CType(component, DALDARELReply).oldpin))
                        End If
                        Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_FanControl_RM_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    ' This entry joins the Menutmo_Time entry already added among the five common
                    ' ones, so an RM reply lists both timeout descriptors.
                    Props.Add(New DALDARELReply.Descriptor_Menutmo_Time_MGRC(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scrsave_Time(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_MPRMProfile(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Log_Priority(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_LogTargets(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).LogTargets = 4 Then
                        Props.Add(New DALDARELReply.Descriptor_Syslog_IP(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Syslog_Port(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_LogSources(My.Resources.Strings.Str_Einstellungen))

                    ' Val reads the leading number of Board_Revision. "50" or "63" gives 50 or 63
                    ' and adds both universe entries, "49" gives 49 and skips them, and an empty
                    ' or non-numeric start gives 0 and also skips them.
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 50 Then
                        Props.Add(New DALDARELReply.Descriptor_MultiUniv(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_UnivList(My.Resources.Strings.Str_Einstellungen))
                    End If


                ' RailController adds PinMG with oldpin on every call, followed by five
                ' language-dependent entries and the same logging group as MasterGate.
                Case OEM.OemDaldarelRailController

                    Props.Add(New DALDARELReply.Descriptor_PinMG(My.Resources.Strings.Str_Einstellungen, CType(component, DALDARELReply).oldpin))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_LightAutoSwitch(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DiscoveryAutoSwitch(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_MA_RemoteCtl(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_LightAutoSwitch_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DiscoveryAutoSwitch_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_MA_RemoteCtl_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Log_Priority(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_LogTargets(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).LogTargets = 4 Then
                        Props.Add(New DALDARELReply.Descriptor_Syslog_IP(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Syslog_Port(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_LogSources(My.Resources.Strings.Str_Einstellungen))

                ' MasterSwitch, MasterPort, MasterDmxV, MasterPortPs and PowerDim use Pin_MP,
                ' which takes no oldpin argument. They also use Scr_Events_en whatever the
                ' language setting.
                Case OEM.OemMasterSwitch
                    Props.Add(New DALDARELReply.Descriptor_Pin_MP(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    ' DefaultScreenNumber follows Default_Screen only when that value is
                    ' DefScreen.fix_screen. Any other value hides it until the list is rebuilt.
                    If CType(component, DALDARELReply).Default_Screen = DefScreen.fix_screen Then
                        Props.Add(New DALDARELReply.Descriptor_DefaultScreenNumber(My.Resources.Strings.Str_Einstellungen))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    ' MasterSwitch ends with Contrast and adds none of the logging entries that
                    ' MasterPort adds after the same point.
                    Props.Add(New DALDARELReply.Descriptor_Contrast(My.Resources.Strings.Str_Einstellungen))

                ' MasterPort adds the same entries as MasterSwitch, in the same order, and then
                ' appends the logging group with the conditional Syslog pair.
                Case OEM.OemMasterPort
                    Props.Add(New DALDARELReply.Descriptor_Pin_MP(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).Default_Screen = DefScreen.fix_screen Then
                        Props.Add(New DALDARELReply.Descriptor_DefaultScreenNumber(My.Resources.Strings.Str_Einstellungen))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Contrast(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Log_Priority(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_LogTargets(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).LogTargets = 4 Then
                        Props.Add(New DALDARELReply.Descriptor_Syslog_IP(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Syslog_Port(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_LogSources(My.Resources.Strings.Str_Einstellungen))
                ' MasterDmxV swaps the language-dependent part for Curve, Sync, Art-Net and DEMO,
                ' and like MasterSwitch it has no logging group.
                Case OEM.OemMasterDmxV
                    Props.Add(New DALDARELReply.Descriptor_Pin_MP(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).Default_Screen = DefScreen.fix_screen Then
                        Props.Add(New DALDARELReply.Descriptor_DefaultScreenNumber(My.Resources.Strings.Str_Einstellungen))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_Curve(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Sync(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_Curve_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Sync_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Contrast(My.Resources.Strings.Str_Einstellungen))

                ' MasterPortPs builds exactly the MasterSwitch list.
                Case OEM.OemMasterPortPs
                    Props.Add(New DALDARELReply.Descriptor_Pin_MP(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).Default_Screen = DefScreen.fix_screen Then
                        Props.Add(New DALDARELReply.Descriptor_DefaultScreenNumber(My.Resources.Strings.Str_Einstellungen))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Contrast(My.Resources.Strings.Str_Einstellungen))


                ' PowerDim combines the MasterPort-style screen entries with five
                ' language-dependent entries, namely frequency, two join entries, DEMO and
                ' Art-Net, and then Contrast and the logging group.
                Case OEM.OemDALDARELPowerDim

                    Props.Add(New DALDARELReply.Descriptor_Pin_MP(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Scr_Events_en(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_FrontLED(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Default_Screen(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).Default_Screen = DefScreen.fix_screen Then
                        Props.Add(New DALDARELReply.Descriptor_DefaultScreenNumber(My.Resources.Strings.Str_Einstellungen))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_FreqControl(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_JoinSettings(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_JoinDMX(My.Resources.Strings.Str_Einstellungen))
                    Else
                        Props.Add(New DALDARELReply.Descriptor_ArtnetRemote_Control_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_DEMO_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_FreqControl_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_JoinSettings_en(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_JoinDMX_en(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_DebugMode(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Contrast(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_Log_Priority(My.Resources.Strings.Str_Einstellungen))
                    Props.Add(New DALDARELReply.Descriptor_LogTargets(My.Resources.Strings.Str_Einstellungen))
                    If CType(component, DALDARELReply).LogTargets = 4 Then
                        Props.Add(New DALDARELReply.Descriptor_Syslog_IP(My.Resources.Strings.Str_Einstellungen))
                        Props.Add(New DALDARELReply.Descriptor_Syslog_Port(My.Resources.Strings.Str_Einstellungen))
                    End If
                    Props.Add(New DALDARELReply.Descriptor_LogSources(My.Resources.Strings.Str_Einstellungen))

            End Select

        ElseIf TypeOf component Is HardwareInfo Then
            ' CPU manufacturer, CPU board and board version head the list for every OEM value, the
            ' fallback included.
            Props.Add(New HardwareInfo.Descriptor_HWInfo_CPU_Manufacturer)


            Props.Add(New HardwareInfo.Descriptor_HWInfo_CPU_Board)
            Props.Add(New HardwareInfo.Descriptor_BoardVersion)
            ' MasterGate, RM and RailController get the same eight entries: three component
            ' fields, PN, two dates, voltage and battery. Other models get a single Component_Info
            ' plus a varying subset, PowerDim being the exception with the three component fields
            ' and battery. The fallback gets none.
            Select Case OEM

                Case OEM.OemDaldarelMasterGate
                    Props.Add(New HardwareInfo.Descriptor_Component_Info1())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info2())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info3())
                    Props.Add(New HardwareInfo.Descriptor_PN())
                    Props.Add(New HardwareInfo.Descriptor_Prod_date())
                    Props.Add(New HardwareInfo.Descriptor_Rep_date())
                    Props.Add(New HardwareInfo.Descriptor_Voltage())
                    Props.Add(New HardwareInfo.Descriptor_Batt())

                Case OEM.OemMasterPortRM
                    Props.Add(New HardwareInfo.Descriptor_Component_Info1())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info2())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info3())
                    Props.Add(New HardwareInfo.Descriptor_PN())
                    Props.Add(New HardwareInfo.Descriptor_Prod_date())
                    Props.Add(New HardwareInfo.Descriptor_Rep_date())
                    Props.Add(New HardwareInfo.Descriptor_Voltage())
                    Props.Add(New HardwareInfo.Descriptor_Batt())

                Case OEM.OemDaldarelRailController
                    Props.Add(New HardwareInfo.Descriptor_Component_Info1())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info2())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info3())
                    Props.Add(New HardwareInfo.Descriptor_PN())
                    Props.Add(New HardwareInfo.Descriptor_Prod_date())
                    Props.Add(New HardwareInfo.Descriptor_Rep_date())
                    Props.Add(New HardwareInfo.Descriptor_Voltage())
                    Props.Add(New HardwareInfo.Descriptor_Batt())

                Case OEM.OemMasterSwitch
                    ' MasterSwitch gets only the single Component_Info entry at this point.
                    Props.Add(New HardwareInfo.Descriptor_Component_Info())
                Case OEM.OemMasterPort
                    Props.Add(New HardwareInfo.Descriptor_Component_Info())
                    Props.Add(New HardwareInfo.Descriptor_Temp_max_MP())
                ' MasterPortPs is the only single-component model that shows voltage, and it
                ' shares the Temp_max_MP entry with MasterPort.
                Case OEM.OemMasterPortPs
                    Props.Add(New HardwareInfo.Descriptor_Component_Info())
                    Props.Add(New HardwareInfo.Descriptor_Voltage())
                    Props.Add(New HardwareInfo.Descriptor_Batt())
                    Props.Add(New HardwareInfo.Descriptor_Temp_max_MP())
                Case OEM.OemMasterDmxV

                    Props.Add(New HardwareInfo.Descriptor_Component_Info())
                    Props.Add(New HardwareInfo.Descriptor_Batt())
                Case OEM.OemDALDARELPowerDim
                    Props.Add(New HardwareInfo.Descriptor_Component_Info1())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info2())
                    Props.Add(New HardwareInfo.Descriptor_Component_Info3())
                    Props.Add(New HardwareInfo.Descriptor_Batt())

            End Select


            ' Serial number and MAC are added for every OEM value, after the model-specific block.
            Props.Add(New HardwareInfo.Descriptor_Serial_No())



            Props.Add(New HardwareInfo.Descriptor_Mac())
            ' The string passed to the flash size descriptor is MByte for MasterGate, RM and
            ' RailController and kByte for the other five listed models.
            Select Case OEM
                Case OEM.OemDaldarelMasterGate
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("MByte"))
                Case OEM.OemMasterPortRM
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("MByte"))
                Case OEM.OemDaldarelRailController
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("MByte"))
                Case OEM.OemMasterSwitch
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("kByte"))
                Case OEM.OemMasterPort
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("kByte"))
                Case OEM.OemMasterPortPs
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("kByte"))
                Case OEM.OemMasterDmxV
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("kByte"))
                Case OEM.OemDALDARELPowerDim
                    Props.Add(New HardwareInfo.Descriptor_Flash_Size("kByte"))

            End Select

            ' Val is taken of BoardRev on each comparison. 51, 52, 53 and 54 get the string form
            ' of the RAM size. Any other result, for example 50, 55, or 0 from an empty or
            ' non-numeric value, gets Descriptor_RAM_Size.
            If Val(CType(component, HardwareInfo).BoardRev) = 51 Then
                Props.Add(New HardwareInfo.Descriptor_RAM_Size_String())
            ElseIf Val(CType(component, HardwareInfo).BoardRev) = 52 Then
                Props.Add(New HardwareInfo.Descriptor_RAM_Size_String())
            ElseIf Val(CType(component, HardwareInfo).BoardRev) = 53 Then
                Props.Add(New HardwareInfo.Descriptor_RAM_Size_String())
            ElseIf Val(CType(component, HardwareInfo).BoardRev) = 54 Then
                Props.Add(New HardwareInfo.Descriptor_RAM_Size_String())
            Else
                Props.Add(New HardwareInfo.Descriptor_RAM_Size())
            End If
            ' Only MasterGate and RailController show CMOS RAM. Every other value shows the EEPROM
            ' size, including RM, which matches those two in most other places here.
            If OEM = OEM.OemDaldarelMasterGate Or OEM = OEM.OemDaldarelRailController Then
                Props.Add(New HardwareInfo.Descriptor_CMOS_RAM())
            Else
                Props.Add(New HardwareInfo.Descriptor_EEPROM_Size())
            End If
            ' CPU temperature is limited to the same two models, and board temperature is then
            ' added for every model as the last hardware entry.
            If OEM = OEM.OemDaldarelMasterGate Or OEM = OEM.OemDaldarelRailController Then Props.Add(New HardwareInfo.Descriptor_Temp_CPU())
            Props.Add(New HardwareInfo.Descriptor_Temp_Board())


        ElseIf TypeOf component Is SoftwareInfo Then
            ' Version, date and time, build and OEM head the software list for every OEM value.
            Props.Add(New SoftwareInfo.Descriptor_Software_Version)
            Props.Add(New SoftwareInfo.Descriptor_SW_Date_Time)
            Props.Add(New SoftwareInfo.Descriptor_Build)
            Props.Add(New SoftwareInfo.Descriptor_OEM)
            ' MasterGate, RM and RailController show the XPR, memory, DOS and BIOS fields. Every
            ' other model, including the fallback OemDaldarelTool, shows the compiler fields
            ' instead.
            Select Case OEM
                Case OEM.OemDaldarelMasterGate
                    Props.Add(New SoftwareInfo.Descriptor_XPR)
                    Props.Add(New SoftwareInfo.Descriptor_Used_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_Free_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_DOS_Ver)
                    Props.Add(New SoftwareInfo.Descriptor_BIOS_Ver)
                Case OEM.OemMasterPortRM
                    Props.Add(New SoftwareInfo.Descriptor_XPR)
                    Props.Add(New SoftwareInfo.Descriptor_Used_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_Free_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_DOS_Ver)
                    Props.Add(New SoftwareInfo.Descriptor_BIOS_Ver)
                Case OEM.OemDaldarelRailController
                    Props.Add(New SoftwareInfo.Descriptor_XPR)
                    Props.Add(New SoftwareInfo.Descriptor_Used_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_Free_Mem)
                    Props.Add(New SoftwareInfo.Descriptor_DOS_Ver)
                    Props.Add(New SoftwareInfo.Descriptor_BIOS_Ver)
                Case Else
                    Props.Add(New SoftwareInfo.Descriptor_Compiler_Ver)
                    Props.Add(New SoftwareInfo.Descriptor_Compiler_date)
                    Props.Add(New SoftwareInfo.Descriptor_Compiler_Time)
            End Select
            ' Program size comes after either branch, so it is always the last software entry.
            Props.Add(New SoftwareInfo.Descriptor_Prog_Size)

        ElseIf TypeOf component Is CountersInfo Then

            ' The counters list is the same for every OEM value and every object, with three
            ' entries in this order.
            Props.Add(New CountersInfo.Descriptor_PowerON_Starts)
            Props.Add(New CountersInfo.Descriptor_Failed_Starts)
            Props.Add(New CountersInfo.Descriptor_Running_Time)


        ElseIf TypeOf component Is NetworkInfo Then


            ' The network list is fixed at 24 entries in this order, whatever the OEM value or the
            ' object's contents.
            Props.Add(New NetworkInfo.Descriptor_Ethmedia)
            Props.Add(New NetworkInfo.Descriptor_RX_Packets)
            Props.Add(New NetworkInfo.Descriptor_TX_Packets)
            Props.Add(New NetworkInfo.Descriptor_RX_Bytes)
            Props.Add(New NetworkInfo.Descriptor_TX_Bytes)
            Props.Add(New NetworkInfo.Descriptor_RX_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Dropped)
            Props.Add(New NetworkInfo.Descriptor_TX_Dropped)
            Props.Add(New NetworkInfo.Descriptor_Multicast)
            Props.Add(New NetworkInfo.Descriptor_Collisions)
            Props.Add(New NetworkInfo.Descriptor_RX_Length_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Over_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_CRC_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Frame_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Fifo_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Missed_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Aborted_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Carrier_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Fifo_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Heartbeat_Errors)
            Props.Add(New NetworkInfo.Descriptor_TX_Window_Errors)
            Props.Add(New NetworkInfo.Descriptor_RX_Compressed)
            Props.Add(New NetworkInfo.Descriptor_TX_Compressed)

        End If
        ' For each of the five handled types the returned collection holds at least one entry,
        ' because every branch adds some descriptors before any condition is tested.
        Return Props
    End Function

End Class
End Namespace
