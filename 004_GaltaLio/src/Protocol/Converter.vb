' Supplies the property grid with a custom tab and a set of drop-down string converters, plus a
' status-code text lookup. The tab builds one property descriptor per port for RM reply objects.
' It picks the descriptor class from three things: the protocol version stored on the tree view's
' selected node, the revision of that node's parent, and each port's DMX configuration. Each
' converter class holds one shared list of standard values, built once per class, and returns it
' on every call; the grid offers the list as suggestions but still accepts typed text. ArtReport
' turns a numeric status code into a fixed English sentence.
Option Infer On

Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace Protocol


    ''' <summary>
    ''' Property grid tab whose property list is the per-port length entries of an RM reply. Any
    ''' other component gets its normal properties instead.
    ''' </summary>
    Public Class RMProtlenTab
        Inherits PropertyTab

        ''' <summary>
        ''' Passes a Nothing context so that both GetProperties entry points run through the same
        ''' selection logic in the three-argument overload.
        ''' </summary>
        Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
            Return GetProperties(Nothing, component, attributes)
        End Function

        ''' <summary>
        ''' The caption comes from the resource strings, so it follows the UI culture in effect when
        ''' the grid asks for it.
        ''' </summary>
        Public Overrides ReadOnly Property TabName As String
            Get
                Return My.Resources.Strings.Str_RMProtlen_Tabname
            End Get
        End Property

        ''' <summary>
        ''' The tab image is loaded through the main form's helper, using a name taken from the
        ''' resource strings rather than a bitmap resource directly.
        ''' </summary>
        Public Overrides ReadOnly Property Bitmap As Bitmap
            Get
                Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_RMProtlen_Tab)
            End Get
        End Property

        ''' <summary>
        ''' Builds the tab's property list. The version and revision are read from the tree view's
        ''' selected node and its parent, not from component. The port count and descriptor classes
        ''' therefore follow the tree selection, while the port objects themselves are read from
        ''' component.
        ''' </summary>
        Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
            ' The nested Select Case statements form an if-chain with empty Case True branches. A
            ' component of any of the four listed types drops out of every Select and reaches the
            ' descriptor-building code below. Only other types take the innermost Case Else branch
            ' and return early.
            Select Case (TypeOf component Is LSSMPRMReply)
                Case True
                Case Else
                    Select Case TypeOf component Is LSSMPRMPort
                        Case True
                        Case Else
                            Select Case TypeOf component Is LSSMPRMPort_2
                                Case True
                                Case Else
                                    Select Case TypeOf component Is LSSMPRMPort_Prot17
                                        Case True
                                        Case Else
                                            ' Components outside the four types are handed to
                                            ' their own converter, or to TypeDescriptor when no
                                            ' converter is returned or it supplies no properties.
                                            ' The context is passed along unchanged.
                                            Dim objConverter As System.ComponentModel.TypeConverter = TypeDescriptor.GetConverter(component)
                                            ' A converter that reports no property support is not
                                            ' asked for properties; TypeDescriptor supplies them
                                            ' instead, filtered by the same attributes array.
                                            If objConverter Is Nothing OrElse Not objConverter.GetPropertiesSupported(context) Then
                                                Return TypeDescriptor.GetProperties(component, attributes)
                                            Else
                                                Return objConverter.GetProperties(context, component, attributes)
                                            End If
                                    End Select
                            End Select
                    End Select
            End Select
            ' Starts empty and is filled in ascending port index. Each label is the resource
            ' prefix followed by the 1-based port number, so index 0 gets suffix "1" and index 12
            ' gets "13".
            Dim pdc As New PropertyDescriptorCollection(Nothing)
            Dim oemValue As OEM
            Try
                ' Tag.oem is late bound. A Tag without that member, or a value that does not
                ' convert to OEM, both land in the Catch and fall back to OemDaldarelTool.
                oemValue = CType(Mainform.TreeView1.SelectedNode.Tag.oem, OEM)
            Catch ex As Exception
                oemValue = OEM.OemDaldarelTool
            End Try
            ' The selected node's Tag is cast to LSSMPRMReply, which requires it to hold that
            ' type. Its ProtVersion chooses which port array of component is read and which
            ' descriptor classes are created.
            Select Case CType(Mainform.TreeView1.SelectedNode.Tag, LSSMPRMReply).ProtVersion
                Case RMProt_Version.RMProt_V_17
                    ' Val reads the leading number from Revision, so "4" gives 4 and "51" gives
                    ' 51. Text with no leading digits gives 0, which lands in Case Else. The
                    ' parent node's Tag has to be an ArtReply for the cast to succeed.
                    Select Case (Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision))
                        ' Revision 4 under version 17: eight ports, indexes 0 to 7, using the
                        ' Prot17 port array but the _2 descriptor classes.
                        Case 4
                            For i As Short = 0 To 7
                                ' component is typed Object, so RMPort_Prot17(i) is resolved late,
                                ' at run time, against whatever object the grid passed in.
                                Dim prt17 As LSSMPRMPort_Prot17 = component.RMPort_Prot17(i)
                                ' A port configured as physOUT gets the Descriptor_RMProtlen_2
                                ' class; every other configuration gets Descriptor_No_RMProtlen_2
                                ' with the same label and index.
                                If prt17.DMXConfig = DMX_Config.physOUT Then
                                    pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                Else
                                    pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                End If
                            Next
                        ' Revision 51: ten ports, indexes 0 to 9. They are read from the separate
                        ' MG1 array and compared against the MG1 enum's physOUT, yet still mapped
                        ' to the _2 descriptor classes.
                        Case 51
                            For i As Short = 0 To 9
                                Dim prt17_mg1 As LSSMPRMPort_Prot17_MG1 = component.RMPort_Prot17_MG1(i)
                                If prt17_mg1.DMXConfigMG1 = DMX_ConfigMG1.physOUT Then
                                    pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                Else
                                    pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                End If
                            Next
                        ' Any other revision under version 17: thirteen ports, indexes 0 to 12.
                        ' This is the only branch that creates the Prot17 descriptor classes.
                        Case Else
                            For i As Short = 0 To 12
                                Dim prt17 As LSSMPRMPort_Prot17 = component.RMPort_Prot17(i)
                                If prt17.DMXConfig = DMX_Config.physOUT Then
                                    pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen_Prot17(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                Else
                                    pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen_Prot17(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                End If
                            Next
                    End Select
                ' Version 16 always reads the RMPort_2 array and always uses the _2 descriptors.
                ' The revision only decides between eight ports (revision 4) and thirteen
                ' (anything else).
                Case RMProt_Version.RMProt_V_16
                    Select Case (Val(CType(Mainform.TreeView1.SelectedNode.Parent.Tag, ArtReply).Revision))
                        Case 4
                            For i As Short = 0 To 7
                                Dim prt As LSSMPRMPort_2 = component.RMPort_2(i)
                                If prt.DMXConfig = DMX_Config.physOUT Then
                                    pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                Else
                                    pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                End If
                            Next
                        Case Else
                            For i As Short = 0 To 12
                                Dim prt As LSSMPRMPort_2 = component.RMPort_2(i)
                                If prt.DMXConfig = DMX_Config.physOUT Then
                                    pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                Else
                                    pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen_2(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                                End If
                            Next
                    End Select
                ' Any version other than 16 or 17 uses the base RMPort array and the base
                ' descriptor classes, regardless of revision, with thirteen ports.
                Case Else
                    For i As Short = 0 To 12
                        Dim prt As LSSMPRMPort = component.RMPort(i)
                        ' This port type exposes Config rather than DMXConfig. It is still
                        ' compared against the DMX_Config enum's physOUT value.
                        If prt.Config = DMX_Config.physOUT Then
                            pdc.Add(New LSSMPRMReply.Descriptor_RMProtlen(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                        Else
                            pdc.Add(New LSSMPRMReply.Descriptor_No_RMProtlen(My.Resources.Strings.Str_Sendeprotokoll_Laenge_Port_ & (i + 1).ToString(), i))
                        End If
                    Next
            End Select
            ' The grid shows exactly this collection on the tab, so a port left out of the loops
            ' above has no entry there.
            Return pdc
        End Function

    End Class


    ''' <summary>
    ''' Nineteen time choices, starting with the OFF text and rising from 15 s to 24 h. The Shared
    ''' initializer reads the resources once, on first use of the class, so later changes of UI
    ''' culture do not alter the list.
    ''' </summary>
    Public Class TimeStringConverter : Inherits StringConverter
        Private Shared TimeStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_OFF,
            My.Resources.Strings.Value_15s,
            My.Resources.Strings.Value_30s,
            My.Resources.Strings.Value_1min,
            My.Resources.Strings.Value_3min,
            My.Resources.Strings.Value_5min,
            My.Resources.Strings.Value_10min,
            My.Resources.Strings.Value_15min,
            My.Resources.Strings.Value_20min,
            My.Resources.Strings.Value_30min,
            My.Resources.Strings.Value_45min,
            My.Resources.Strings.Value_1h,
            My.Resources.Strings.Value_2h,
            My.Resources.Strings.Value_3h,
            My.Resources.Strings.Value_4h,
            My.Resources.Strings.Value_6h,
            My.Resources.Strings.Value_8h,
            My.Resources.Strings.Value_12h,
            My.Resources.Strings.Value_24h})

        ''' <summary>
        ''' Returns the same shared collection on every call; the context is ignored.
        ''' </summary>
        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return TimeStrings
        End Function

        ''' <summary>
        ''' False makes the list a set of suggestions. A typed value outside it is passed through by
        ''' StringConverter as a plain string, so callers must handle text that matches no entry.
        ''' </summary>
        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' True tells the grid to show the drop-down for properties that use this converter.
        ''' </summary>
        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The same eighteen entries as TimeStringConverter without its leading OFF item, so an entry's
    ''' position is one lower here than in that list.
    ''' </summary>
    Public Class TimeStringConverter_ohne_OFF : Inherits StringConverter
        Private Shared TimeStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_15s,
            My.Resources.Strings.Value_30s,
            My.Resources.Strings.Value_1min,
            My.Resources.Strings.Value_3min,
            My.Resources.Strings.Value_5min,
            My.Resources.Strings.Value_10min,
            My.Resources.Strings.Value_15min,
            My.Resources.Strings.Value_20min,
            My.Resources.Strings.Value_30min,
            My.Resources.Strings.Value_45min,
            My.Resources.Strings.Value_1h,
            My.Resources.Strings.Value_2h,
            My.Resources.Strings.Value_3h,
            My.Resources.Strings.Value_4h,
            My.Resources.Strings.Value_6h,
            My.Resources.Strings.Value_8h,
            My.Resources.Strings.Value_12h,
            My.Resources.Strings.Value_24h})

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return TimeStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Twelve transmit-rate choices from 20 ms up to 4 s, localized through the resource strings.
    ''' </summary>
    Public Class TXRateStringConverter : Inherits StringConverter
        Private Shared TXRateStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_20ms,
            My.Resources.Strings.Value_25ms,
            My.Resources.Strings.Value_30ms,
            My.Resources.Strings.Value_40ms,
            My.Resources.Strings.Value_50ms,
            My.Resources.Strings.Value_0p1s,
            My.Resources.Strings.Value_0p2s,
            My.Resources.Strings.Value_0p5s,
            My.Resources.Strings.Value_1s,
            My.Resources.Strings.Value_2s,
            My.Resources.Strings.Value_3s,
            My.Resources.Strings.Value_4s})

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return TXRateStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Thirty-eight entries: Value_0, then 10 to 90 ms in 10 ms steps (nine), 0.1 to 0.9 s (nine),
    ''' 1 to 9 s (nine), and 10 to 100 s in 10 s steps (ten).
    ''' </summary>
    Public Class TimeStringConverter2 : Inherits StringConverter
        Private Shared TimeStrings As New TypeConverter.StandardValuesCollection(
        New String() {
        My.Resources.Strings.Value_0,
            My.Resources.Strings.Value_10ms,
            My.Resources.Strings.Value_20ms,
            My.Resources.Strings.Value_30ms,
            My.Resources.Strings.Value_40ms,
            My.Resources.Strings.Value_50ms,
            My.Resources.Strings.Value_60ms,
            My.Resources.Strings.Value_70ms,
            My.Resources.Strings.Value_80ms,
            My.Resources.Strings.Value_90ms,
            My.Resources.Strings.Value_0p1s,
            My.Resources.Strings.Value_0p2s,
            My.Resources.Strings.Value_0p3s,
            My.Resources.Strings.Value_0p4s,
            My.Resources.Strings.Value_0p5s,
            My.Resources.Strings.Value_0p6s,
            My.Resources.Strings.Value_0p7s,
            My.Resources.Strings.Value_0p8s,
            My.Resources.Strings.Value_0p9s,
            My.Resources.Strings.Value_1s,
            My.Resources.Strings.Value_2s,
            My.Resources.Strings.Value_3s,
            My.Resources.Strings.Value_4s,
            My.Resources.Strings.Value_5s,
            My.Resources.Strings.Value_6s,
            My.Resources.Strings.Value_7s,
            My.Resources.Strings.Value_8s,
            My.Resources.Strings.Value_9s,
            My.Resources.Strings.Value_10s,
            My.Resources.Strings.Value_20s,
            My.Resources.Strings.Value_30s,
            My.Resources.Strings.Value_40s,
            My.Resources.Strings.Value_50s,
            My.Resources.Strings.Value_60s,
            My.Resources.Strings.Value_70s,
            My.Resources.Strings.Value_80s,
            My.Resources.Strings.Value_90s,
            My.Resources.Strings.Value_100s})

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return TimeStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class


    ''' <summary>
    ''' Eleven entries: manual, two Art-Net modes, six entries named after network address ranges,
    ''' DHCP, and one entry named after the link-local range.
    ''' </summary>
    Public Class IPModeStringConverter : Inherits StringConverter

        ''' <summary>
        ''' All eleven texts come from resources, so the stored property value is whatever text the
        ''' current culture supplied when the list was first built.
        ''' </summary>
        Private Shared IPModeStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_manual,
            My.Resources.Strings.Value_Art_Net_2,
            My.Resources.Strings.Value_Art_Net_10,
            My.Resources.Strings.Value_10_0_0_0__8,
            My.Resources.Strings.Value_172_16_0_0__16,
            My.Resources.Strings.Value_192_168_0_0__16,
            My.Resources.Strings.Value_192_0_2_0__24,
            My.Resources.Strings.Value_198_51_100_0__24,
            My.Resources.Strings.Value_203_0_113_0__24,
            My.Resources.Strings.Value_DHCP,
            My.Resources.Strings.Value_169_254_0_0__16
            })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return IPModeStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' These three values are literal English strings, not resources, so the text stored in the
    ''' property does not change with the UI language.
    ''' </summary>
    Public Class BehaviourStringConverter : Inherits StringConverter
        Private Shared BehaviourStrings As New TypeConverter.StandardValuesCollection(
        New String() {
            "off",
            "hold",
            "zero"
        })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return BehaviourStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Same pattern as BehaviourStringConverter, with the third choice "backup" in place of "zero".
    ''' </summary>
    Public Class BehaviourDimStringConverter : Inherits StringConverter
        Private Shared BehaviourDimStrings As New TypeConverter.StandardValuesCollection(
        New String() {
            "off",
            "hold",
            "backup"
        })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return BehaviourDimStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Ten literal timeout values from "1 s" to "10 s". The field is Private Shared, so reusing the
    ''' name BehaviourStrings does not clash with the other classes.
    ''' </summary>
    Public Class MGTimeoutsInputStringConverter : Inherits StringConverter
        Private Shared BehaviourStrings As New TypeConverter.StandardValuesCollection(
        New String() {
            "1 s",
            "2 s",
            "3 s",
            "4 s",
            "5 s",
            "6 s",
            "7 s",
            "8 s",
            "9 s",
            "10 s"
        })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return BehaviourStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Same ten timeouts as the input list, preceded by "hold", for eleven entries in all.
    ''' </summary>
    Public Class MGTimeoutsOutputStringConverter : Inherits StringConverter
        Private Shared BehaviourStrings As New TypeConverter.StandardValuesCollection(
        New String() {
            "hold",
            "1 s",
            "2 s",
            "3 s",
            "4 s",
            "5 s",
            "6 s",
            "7 s",
            "8 s",
            "9 s",
            "10 s"
        })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return BehaviourStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Five resource-backed mode names. They are the same first five entries, in the same order, as
    ''' in SLModeStringConverter_MGSL.
    ''' </summary>
    Public Class SLModeStringConverter_MG : Inherits StringConverter

        Private Shared SLModeStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_Profibus,
            My.Resources.Strings.Value_DMXIn2,
            My.Resources.Strings.Value_Art_Net,
            My.Resources.Strings.Value_6_In,
            My.Resources.Strings.Value_6_plus_8_In
            })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return SLModeStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Extends the five MG modes with three keyboard modes, for eight entries; an entry shared with
    ''' the MG list sits at the same position in both.
    ''' </summary>
    Public Class SLModeStringConverter_MGSL : Inherits StringConverter

        Private Shared SLModeStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_Profibus,
            My.Resources.Strings.Value_DMXIn2,
            My.Resources.Strings.Value_Art_Net,
            My.Resources.Strings.Value_6_In,
            My.Resources.Strings.Value_6_plus_8_In,
            My.Resources.Strings.Value_Keyboard_plus_6_In,
            My.Resources.Strings.Value_Keyboard_plus_14_In,
            My.Resources.Strings.Value_Keyboard
            })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return SLModeStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Two choices: one universe or eight universes.
    ''' </summary>
    Public Class MultibufferStringConverter : Inherits StringConverter
        Private Shared MultibufferStrings As New TypeConverter.StandardValuesCollection(
            New String() {
            My.Resources.Strings.Value_1Universe,
            My.Resources.Strings.Value_8Universes
            })

        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return MultibufferStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' ON comes before OFF; both texts are read from resources once, when the class is first used.
    ''' </summary>
    Public Class OnOffStringConverter : Inherits StringConverter

        Private Shared OnOffStrings As New TypeConverter.StandardValuesCollection(
            New String() {
                My.Resources.Strings.Value_ON,
                My.Resources.Strings.Value_OFF})


        Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
            Return OnOffStrings
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
            Return False
        End Function

        Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Wraps a single numeric status code and exposes it as fixed English text.
    ''' </summary>
    Public Class ArtReport

        ''' <summary>
        ''' Set only by the constructor and never changed afterwards, so Getstatus returns the same
        ''' text on every read.
        ''' </summary>
        Dim statcode As Integer

        Sub New(ByVal xxxx As Integer)
            statcode = xxxx
        End Sub

        ReadOnly Property Getstatus As String
            Get
                ' Codes 0 to 19 map to fixed texts; any other value, including negatives, gives an
                ' empty string. For example, New ArtReport(13).Getstatus returns "DMX output is
                ' shorted, " and New ArtReport(20).Getstatus returns "".
                Select Case statcode
                    Case 0
                        ' Texts for codes 0 to 15 end with a comma and a space, so a caller can
                        ' append more text directly after them.
                        Return "Booted in debug mode, "
                    Case 1
                        Return "Power On Tests successful, "
                    Case 2
                        Return "Hardware tests failed at Power On, "
                    Case 3
                        Return "Last UDP from Node failed due to truncated length, "
                    Case 4
                        Return "Unable to identify last UDP transmission, "
                    Case 5
                        Return "Unable to open Udp Socket in last transmission attempt, "
                    Case 6
                        Return "Confirms that Short Name programming via ArtAddress accepted, "
                    Case 7
                        Return "Confirms that Long Name programming via ArtAddress accepted, "
                    Case 8
                        Return "DMX512 receive errors detected, "
                    Case 9
                        Return "Ran out of internal DMX transmit buffers, "
                    Case 10
                        Return "Ran out of internal DMX rx buffers, "
                    Case 11
                        Return "Rx Universe switches conflict, "
                    Case 12
                        Return "Node's hardware configuration is wrong, "
                    Case 13
                        Return "DMX output is shorted, "
                    Case 14
                        Return "Last firmware upload failed, "
                    Case 15
                        Return "User attempted to change physical switches when universe switches locked, "
                    ' Codes 16 to 19 carry no trailing separator, unlike the earlier codes.
                    Case 16
                        Return "All values saved"
                    Case 17
                        Return "Default values loaded"
                    Case 18
                        Return "Got watchdog reset"
                    Case 19
                        Return "Parameter set"
                    ' Unknown codes yield an empty string rather than an exception, so appending
                    ' the result is harmless.
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

    End Class

End Namespace
