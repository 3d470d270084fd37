' Decides which property rows a property grid shows for one device reply, by returning a
' collection of descriptor objects from this partial DALDARELReply class's
' ICustomTypeDescriptor.GetProperties member. A device type code comes from the Tag of the node
' selected in Mainform.TreeView1, or from Mainform.oldoem when no node is selected. A Select Case
' on that code picks a per-device layout. Inside a layout, the board revision, several stored
' field values of this reply and the program's language setting decide which descriptors are added
' and which language variant is used. Each row gets a group label such as "1. Ethernet", whose
' numeric prefix gives that group's position within the layout.
Imports System.ComponentModel


Namespace Protocol
    Partial Public Class DALDARELReply

#Region "Property Grid"
        ''' <summary>
        ''' Builds a new collection on every call from the current state. A changed selector value,
        ''' for example MGRemoteProt set to _off, therefore changes the returned rows the next time
        ''' this method runs. The attributes argument is never read, so whatever filter the caller
        ''' passes, the same rows come back. The result depends on shared state in Mainform (the
        ''' tree selection, oldoem and the language setting) as well as on this instance's fields.
        ''' </summary>
        Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

            ' Passing Nothing gives an empty collection that is not read-only, which is why the
            ' Add calls below succeed. A code whose branch adds nothing returns this collection
            ' still empty.
            Dim CustomProperties As New PropertyDescriptorCollection(Nothing)
            ' Starts as the empty string, so a selected node whose Tag is Nothing leaves the code
            ' empty and the Case "" branch returns no rows.
            Dim oem As String = ""

            ' The selected node takes priority. Mainform.oldoem is read only when no node is
            ' selected at all, not when a node is selected but carries no Tag.
            If Mainform.TreeView1.SelectedNode IsNot Nothing Then
                If Mainform.TreeView1.SelectedNode.Tag IsNot Nothing Then
                    ' Tag is typed Object, so .oem is resolved by late binding at run time, and
                    ' the object stored in Tag must expose an oem member. Its value is converted
                    ' to String on assignment. A Nothing result compares equal to "" in Visual
                    ' Basic string comparison, so it also reaches the empty case.
                    oem = Mainform.TreeView1.SelectedNode.Tag.oem
                End If
            Else
                ' With no selection, the code remembered in Mainform.oldoem decides the layout. An
                ' empty value there also leads to the Case "" branch and an empty grid.
                oem = Mainform.oldoem
            End If

            ' Matches the code as exact text, and the first matching Case wins. No trimming or
            ' numeric parsing happens, so " 1138" or "01138" would fall through to Case Else and
            ' show only the two information rows.
            Select Case oem

                ' An empty code adds nothing, so the grid receives an empty collection and shows
                ' no rows at all.
                Case ""

                Case "1138" 'Mediaserver
                    ' Within this code, the layout is chosen by Val(Board_Revision). The exact
                    ' values 4, 54 and 51 each get their own layout, and every other value uses
                    ' the Else layout. Val reads the leading number of the text, so "4" and "4.0"
                    ' both give 4. An empty string or text starting with a letter gives 0 and
                    ' lands in the Else layout.
                    If Val(Board_Revision) = 4 Then
                        ' Every row of the first group is given the literal label "1. Ethernet".
                        ' The number before the dot matches the group's position in this layout,
                        ' so moving a group to another position means renumbering every label
                        ' passed for it.
                        CustomProperties.Add(New Descriptor_Nwprot("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_NWProt_Send("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_TXRate("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_txProtlen("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_IPmode("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_IP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Subn("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_GW("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_DNS("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Domain("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Domain("1. Ethernet"))
                        CustomProperties.Add(New Descriptor__Scope("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_MGRemoteProt("1. Ethernet"))
                        ' The remote IP and remote timeout rows are added only when MGRemoteProt
                        ' holds a value other than MG_Remote_Prot._off. With _off, the two rows
                        ' are left out of the grid entirely rather than shown empty.
                        If MGRemoteProt <> MG_Remote_Prot._off Then
                            CustomProperties.Add(New Descriptor_Remote_IP("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Remote_Timeout("1. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Telnet_on("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_mDNS_on("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_FTP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Artnet_2nd_IP("1. Ethernet"))
                        ' This language test is used throughout. Lang_enum.deutsch selects the
                        ' descriptor class without a suffix, and any other language value selects
                        ' the matching _en class. Both variants receive the same group label.
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("1. Ethernet"))
                        End If

                        ' The broker address and port rows follow the stored RDM_over_Eth value.
                        ' For any value other than RDMoverEth.RDMNet they are not added, so
                        ' switching the selector changes the row count on the next call.
                        If RDM_over_Eth = RDMoverEth.RDMNet Then
                            CustomProperties.Add(New Descriptor_Broker_IP("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Broker_Port("1. Ethernet"))
                        End If
                        ' Descriptor_ArtNetwork is the same class in both branches. Only the
                        ' ArtNet_as_BC and SendACNDraft rows switch between the plain and _en
                        ' classes.
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft_en("1. Ethernet"))
                        End If
                        ' Artnet4 and UDP_ChkSOff have one class each and are added regardless of
                        ' language.
                        CustomProperties.Add(New Descriptor_Artnet4("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_UDP_ChkSOff("1. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_SetEtherMedia("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_SetEtherMedia_en("1. Ethernet"))
                        End If
                        ' The duplex and speed rows depend on valSetEtherMedia: 0 hides both, and
                        ' any non-zero value such as 1 or 2 adds both. In this layout they come
                        ' after the SetEtherMedia selector row.
                        If valSetEtherMedia <> 0 Then
                            CustomProperties.Add(New Descriptor_FullDuplex("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Net_Speed("1. Ethernet"))
                        End If
                        ' NetworkInfo closes the Ethernet group in the 1138 layouts. The 2128 and
                        ' 2131 layouts place it in the settings group instead.
                        CustomProperties.Add(New Descriptor_NetworkInfo("1. Ethernet"))

                        ' The second group's label is built by joining "2. " with the
                        ' Str_Global_DMX_settings resource string on each call, so its text
                        ' follows whatever the resource lookup returns at that moment.
                        CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        CustomProperties.Add(New Descriptor_RDM_Options("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Patching("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_TermPort6("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_TermPort7("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_StaticFilter("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        Else
                            CustomProperties.Add(New Descriptor_Patching_en("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_TermPort6_en("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_TermPort7_en("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                            CustomProperties.Add(New Descriptor_StaticFilter_en("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        End If
                        ' FilterEna_MG2 is added in both languages. Among the 1138 layouts, only
                        ' this revision 4 layout adds it.
                        CustomProperties.Add(New Descriptor_FilterEna_MG2("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        ' The third group's label joins "3. " with the Str_Einstellungen resource.
                        ' In this layout the patching, termination and static filter rows sit in
                        ' group 2, whereas the revision 54 layout puts them in this group.
                        CustomProperties.Add(New Descriptor_HardwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_SoftwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_CountersInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' Each 1138 layout and the 3904 layout use Menutmo_Time_MGRC. The
                        ' port-based codes 2128, 2129, 2130, 2131 and 1141 use Menutmo_Time
                        ' instead.
                        CustomProperties.Add(New Descriptor_Menutmo_Time_MGRC("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Scrsave_Time("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' Scr_Events_en is used whatever the language in this layout. The revision
                        ' 51 and Else layouts switch that row by language.
                        CustomProperties.Add(New Descriptor_Scr_Events_en("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_FrontLED("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Default_Screen("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' MG2Profile belongs to the revision 4 and 54 layouts. The revision 51
                        ' layout adds MG1Profile instead.
                        CustomProperties.Add(New Descriptor_MG2Profile("3. " + My.Resources.Strings.Str_Einstellungen))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            ' The PIN row appears only while oldpin is False, so the oldpin value
                            ' handed to the constructor is False whenever this Add runs. With
                            ' oldpin True, the row is omitted for both languages.
                            If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_FanControlMGneu("3. " + My.Resources.Strings.Str_Einstellungen))
                        Else
                            If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_FanControlMGneu_en("3. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_DebugMode("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Log_Priority("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LogTargets("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' LogTargets is tested as a bit mask, and only the bit with value 4
                        ' matters here. For example, LogTargets = 5 (binary 101) gives 5 And 4 =
                        ' 4, so the syslog IP and port rows are added. LogTargets = 3 (binary 011)
                        ' gives 0, and both rows are left out.
                        If (LogTargets And 4) <> 0 Then
                            CustomProperties.Add(New Descriptor_Syslog_IP("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_Syslog_Port("3. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        ' LogSources is added after the conditional syslog rows, whether or not
                        ' the bit with value 4 is set.
                        CustomProperties.Add(New Descriptor_LogSources("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' The Profibus rows form group 4 here, with the fixed label "4. Profibus".
                        ' The revision 51 layout numbers the same group 3.
                        CustomProperties.Add(New Descriptor_This_Station("4. Profibus"))
                        CustomProperties.Add(New Descriptor_DP_Buffer_Mode("4. Profibus"))
                        ' Hardware.Component_Info3 must be a non-Nothing string here, because
                        ' StartsWith is called on it directly. A value beginning with "SLKey"
                        ' selects SL_Mode_MGSL, and anything else selects SL_Mode_MG. StartsWith
                        ' without a comparison argument uses the current culture's rules.
                        If Hardware.Component_Info3.StartsWith("SLKey") Then
                            CustomProperties.Add(New Descriptor_SL_Mode_MGSL("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_SL_Mode_MG("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            ' The same prefix test is repeated inside each language branch. As a
                            ' result, the Savemode and Trigger rows appear only for hardware whose
                            ' Component_Info3 starts with "SLKey", in either language.
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        End If
                        ' The fade and dim timing rows have no language variant and are added in
                        ' each layout that has the Str_Stimmungsspeicher group.
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmtmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        ' Among the timing rows, only Dimmode switches by language.
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_SLPagetmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                    ElseIf Val(Board_Revision) = 54 Then
                        ' Revision 54 layout. Its Ethernet group matches revision 4 row for row.
                        ' Its DMX settings group keeps only the two RDM rows. The patching,
                        ' termination and static filter rows move into group 3, FilterEna_MG2 is
                        ' not added, and MultiUniv and UnivList are added to group 3.
                        CustomProperties.Add(New Descriptor_Nwprot("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_NWProt_Send("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_TXRate("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_txProtlen("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_IPmode("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_IP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Subn("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_GW("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_DNS("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Domain("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Domain("1. Ethernet"))
                        CustomProperties.Add(New Descriptor__Scope("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_MGRemoteProt("1. Ethernet"))
                        If MGRemoteProt <> MG_Remote_Prot._off Then
                            CustomProperties.Add(New Descriptor_Remote_IP("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Remote_Timeout("1. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Telnet_on("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_mDNS_on("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_FTP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Artnet_2nd_IP("1. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("1. Ethernet"))
                        End If
                        If RDM_over_Eth = RDMoverEth.RDMNet Then
                            CustomProperties.Add(New Descriptor_Broker_IP("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Broker_Port("1. Ethernet"))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft_en("1. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Artnet4("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_UDP_ChkSOff("1. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_SetEtherMedia("1. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_SetEtherMedia_en("1. Ethernet"))
                        End If
                        If valSetEtherMedia <> 0 Then
                            CustomProperties.Add(New Descriptor_FullDuplex("1. Ethernet"))
                            CustomProperties.Add(New Descriptor_Net_Speed("1. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_NetworkInfo("1. Ethernet"))

                        ' Group 2 holds only the RDM discovery time and RDM options rows in this
                        ' layout.
                        CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        CustomProperties.Add(New Descriptor_RDM_Options("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                        CustomProperties.Add(New Descriptor_HardwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_SoftwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_CountersInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Menutmo_Time_MGRC("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Scrsave_Time("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Scr_Events_en("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_FrontLED("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Default_Screen("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_MG2Profile("3. " + My.Resources.Strings.Str_Einstellungen))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_FanControlMGneu("3. " + My.Resources.Strings.Str_Einstellungen))
                            ' Here the patching, termination and static filter rows join the
                            ' settings group after fan control, under the same "3. " label.
                            CustomProperties.Add(New Descriptor_Patching("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_TermPort6("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_TermPort7("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_StaticFilter("3. " + My.Resources.Strings.Str_Einstellungen))
                        Else
                            If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_FanControlMGneu_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_Patching_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_TermPort6_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_TermPort7_en("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_StaticFilter_en("3. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_DebugMode("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Log_Priority("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LogTargets("3. " + My.Resources.Strings.Str_Einstellungen))
                        If (LogTargets And 4) <> 0 Then
                            CustomProperties.Add(New Descriptor_Syslog_IP("3. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_Syslog_Port("3. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_LogSources("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' MultiUniv and UnivList are added without any condition in this layout,
                        ' right after the logging rows and before the Profibus group.
                        CustomProperties.Add(New Descriptor_MultiUniv("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_UnivList("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_This_Station("4. Profibus"))
                        CustomProperties.Add(New Descriptor_DP_Buffer_Mode("4. Profibus"))
                        If Hardware.Component_Info3.StartsWith("SLKey") Then
                            CustomProperties.Add(New Descriptor_SL_Mode_MGSL("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_SL_Mode_MG("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmtmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_SLPagetmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                    ElseIf Val(Board_Revision) = 51 Then
                        ' Revision 51 layout. DMX timing becomes group 1 and Ethernet group 2, so
                        ' every later group shifts by one. Its Ethernet group does not add Domain,
                        ' Broker_Domain or _Scope, and it has no RDM discovery rows.
                        CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("1. DMX"))
                        CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("1. DMX"))
                        ' The slow DMX row needs valSlow_Dmx of at least 3. A value of 2 hides it,
                        ' and 3 or 4 shows it.
                        If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("1. DMX"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Filter_config("1. DMX"))
                        Else
                            CustomProperties.Add(New Descriptor_Filter_config_en("1. DMX"))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            ' Patching is placed in the DMX group for this layout, after the
                            ' filter row.
                            CustomProperties.Add(New Descriptor_Patching("1. DMX"))
                        Else
                            CustomProperties.Add(New Descriptor_Patching_en("1. DMX"))
                        End If
                        CustomProperties.Add(New Descriptor_Nwprot("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_NWProt_Send("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_TXRate("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_txProtlen("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_IPmode("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_IP("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Subn("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_GW("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_DNS("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_MGRemoteProt("2. Ethernet"))
                        If MGRemoteProt <> MG_Remote_Prot._off Then
                            CustomProperties.Add(New Descriptor_Remote_IP("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_Remote_Timeout("2. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Telnet_on("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_mDNS_on("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_FTP("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_Artnet_2nd_IP("2. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("2. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("2. Ethernet"))
                        End If
                        If RDM_over_Eth = RDMoverEth.RDMNet Then
                            CustomProperties.Add(New Descriptor_Broker_IP("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_Broker_Port("2. Ethernet"))
                        End If

                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_ArtNetwork("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft("2. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_ArtNetwork("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft_en("2. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Artnet4("2. Ethernet"))
                        CustomProperties.Add(New Descriptor_UDP_ChkSOff("2. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_SetEtherMedia("2. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_SetEtherMedia_en("2. Ethernet"))
                        End If
                        If valSetEtherMedia <> 0 Then
                            CustomProperties.Add(New Descriptor_FullDuplex("2. Ethernet"))
                            CustomProperties.Add(New Descriptor_Net_Speed("2. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_NetworkInfo("2. Ethernet"))
                        ' Profibus is group 3 and the Str_Stimmungsspeicher rows are group 4. The
                        ' settings rows come after them, the reverse of the revision 4 order,
                        ' where settings precede Profibus.
                        CustomProperties.Add(New Descriptor_This_Station("3. Profibus"))
                        CustomProperties.Add(New Descriptor_DP_Buffer_Mode("3. Profibus"))
                        If Hardware.Component_Info3.StartsWith("SLKey") Then
                            CustomProperties.Add(New Descriptor_SL_Mode_MGSL("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_SL_Mode_MG("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf_en("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf_en("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode_en("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger_en("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_in("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_out("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_in("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_out("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmtmo("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode_en("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_SLPagetmo("4. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        ' Settings come last as group 5 in this layout. They do not add the front
                        ' LED or default screen rows.
                        CustomProperties.Add(New Descriptor_HardwareInfo("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_SoftwareInfo("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_CountersInfo("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Menutmo_Time_MGRC("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Scrsave_Time("5. " + My.Resources.Strings.Str_Einstellungen))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            ' Unlike revisions 4 and 54, this layout switches Scr_Events by
                            ' language. It also adds the PIN row with the current oldpin, whatever
                            ' its value.
                            CustomProperties.Add(New Descriptor_Scr_Events("5. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_PinMG("5. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control("5. " + My.Resources.Strings.Str_Einstellungen))
                        Else
                            CustomProperties.Add(New Descriptor_Scr_Events_en("5. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_PinMG("5. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("5. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_DebugMode("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Log_Priority("5. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LogTargets("5. " + My.Resources.Strings.Str_Einstellungen))
                        If (LogTargets And 4) <> 0 Then
                            CustomProperties.Add(New Descriptor_Syslog_IP("5. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_Syslog_Port("5. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_LogSources("5. " + My.Resources.Strings.Str_Einstellungen))
                        ' MG1Profile is added only in this layout.
                        CustomProperties.Add(New Descriptor_MG1Profile("5. " + My.Resources.Strings.Str_Einstellungen))
                        ' Inside the revision 51 branch Val(Board_Revision) is 51, so this test
                        ' passes and MultiUniv and UnivList are added at the end of the settings
                        ' group.
                        If Val(Board_Revision) >= 50 Then
                            CustomProperties.Add(New Descriptor_MultiUniv("5. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_UnivList("5. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                    Else
                        ' Else layout, reached for every revision other than 4, 54 and 51,
                        ' including 0 from empty or non-numeric text. Eight buffer rows come
                        ' first, and they are constructed without a group label argument.
                        CustomProperties.Add(New Descriptor_Buffer_1())
                        CustomProperties.Add(New Descriptor_Buffer_2())
                        CustomProperties.Add(New Descriptor_Buffer_3())
                        CustomProperties.Add(New Descriptor_Buffer_4())
                        CustomProperties.Add(New Descriptor_Buffer_5())
                        CustomProperties.Add(New Descriptor_Buffer_6())
                        CustomProperties.Add(New Descriptor_Buffer_7())
                        CustomProperties.Add(New Descriptor_Buffer_8())

                        ' The DMX group is number 2 here because the buffer rows lead. MG_Timeouts
                        ' is added to this group only in this layout.
                        CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                        CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                        If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Filter_config("2. DMX"))
                        Else
                            CustomProperties.Add(New Descriptor_Filter_config_en("2. DMX"))
                        End If
                        CustomProperties.Add(New Descriptor_MG_Timeouts("2. DMX"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Patching("2. DMX"))
                        Else
                            CustomProperties.Add(New Descriptor_Patching_en("2. DMX"))
                        End If


                        ' Ethernet is group 3 here. It adds neither FTP nor the Domain,
                        ' Broker_Domain and _Scope rows that the revision 4 and 54 layouts
                        ' include.
                        CustomProperties.Add(New Descriptor_Nwprot("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_NWProt_Send("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_DNS("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_MGRemoteProt("3. Ethernet"))
                        If MGRemoteProt <> MG_Remote_Prot._off Then
                            CustomProperties.Add(New Descriptor_Remote_IP("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_Remote_Timeout("3. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Telnet_on("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_mDNS_on("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("3. Ethernet"))
                        End If
                        If RDM_over_Eth = RDMoverEth.RDMNet Then
                            CustomProperties.Add(New Descriptor_Broker_IP("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_Broker_Port("3. Ethernet"))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_SendACNDraft_en("3. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                        End If

                        If valSetEtherMedia <> 0 Then
                            CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                            CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                        End If
                        CustomProperties.Add(New Descriptor_NetworkInfo("3. Ethernet"))

                        ' Group order in this layout runs: buffers, DMX, Ethernet, Profibus, the
                        ' Str_Stimmungsspeicher rows, and then settings as group 6.
                        CustomProperties.Add(New Descriptor_This_Station("4. Profibus"))
                        CustomProperties.Add(New Descriptor_DP_Buffer_Mode("4. Profibus"))
                        If Hardware.Component_Info3.StartsWith("SLKey") Then
                            CustomProperties.Add(New Descriptor_SL_Mode_MGSL("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_SL_Mode_MG("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savebuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Outbuf_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            If Hardware.Component_Info3.StartsWith("SLKey") Then
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Savemode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                                CustomProperties.Add(New Descriptor_Slx_Menuconfig_Trigger_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                            End If
                        End If
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Time_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_in("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_DimTime_out("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmtmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        Else
                            CustomProperties.Add(New Descriptor_Slx_Menuconfig_Dimmode_en("5. " + My.Resources.Strings.Str_Stimmungsspeicher))
                        End If

                        CustomProperties.Add(New Descriptor_Slx_Menuconfig_SLPagetmo("5. " + My.Resources.Strings.Str_Stimmungsspeicher))

                        ' Settings group 6 does not add the front LED, default screen or profile
                        ' rows of the revision 4 layout. It ends with the logging rows.
                        CustomProperties.Add(New Descriptor_HardwareInfo("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_SoftwareInfo("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_CountersInfo("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Menutmo_Time_MGRC("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Scrsave_Time("6. " + My.Resources.Strings.Str_Einstellungen))
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_Scr_Events("6. " + My.Resources.Strings.Str_Einstellungen))
                            ' The PIN row is added with oldpin in either language, as in the
                            ' revision 51 layout.
                            CustomProperties.Add(New Descriptor_PinMG("6. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control("6. " + My.Resources.Strings.Str_Einstellungen))
                        Else
                            CustomProperties.Add(New Descriptor_Scr_Events_en("6. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_PinMG("6. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                            CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("6. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_DebugMode("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Log_Priority("6. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LogTargets("6. " + My.Resources.Strings.Str_Einstellungen))
                        If (LogTargets And 4) <> 0 Then
                            CustomProperties.Add(New Descriptor_Syslog_IP("6. " + My.Resources.Strings.Str_Einstellungen))
                            CustomProperties.Add(New Descriptor_Syslog_Port("6. " + My.Resources.Strings.Str_Einstellungen))
                        End If
                        CustomProperties.Add(New Descriptor_LogSources("6. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                Case "3904" 'MC
                    ' One layout for this code, with no revision split at the start. Ethernet
                    ' follows revision 4 of 1138 but without the MGRemoteProt rows. DMX settings
                    ' hold RDM and patching, and the settings group uses MPRMProfile and
                    ' FanControl_RM. There are no Profibus or Str_Stimmungsspeicher groups.
                    CustomProperties.Add(New Descriptor_Nwprot("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_Send("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_txProtlen("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_DNS("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Domain("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Broker_Domain("1. Ethernet"))
                    CustomProperties.Add(New Descriptor__Scope("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Telnet_on("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_mDNS_on("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_FTP("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("1. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_RDM_over_Eth("1. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_RDM_over_Eth_en("1. Ethernet"))
                    End If
                    If RDM_over_Eth = RDMoverEth.RDMNet Then
                        CustomProperties.Add(New Descriptor_Broker_IP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Port("1. Ethernet"))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft("1. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_ArtNetwork("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("1. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Artnet4("1. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("1. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("1. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("1. Ethernet"))
                    End If
                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("1. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_NetworkInfo("1. Ethernet"))

                    CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                    CustomProperties.Add(New Descriptor_RDM_Options("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                    ' Patching is the only language-dependent row in this DMX settings group. No
                    ' termination or filter rows are added for this code.
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_Patching("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                    Else
                        CustomProperties.Add(New Descriptor_Patching_en("2. " + My.Resources.Strings.Str_Global_DMX_settings))
                    End If

                    CustomProperties.Add(New Descriptor_HardwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time_MGRC("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_MPRMProfile("3. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("3. " + My.Resources.Strings.Str_Einstellungen))
                        ' FanControl_RM and its _en variant take the place of the FanControlMGneu
                        ' rows used by the 1138 layouts.
                        CustomProperties.Add(New Descriptor_FanControl_RM("3. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("3. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_FanControl_RM_en("3. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_DebugMode("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Log_Priority("3. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_LogTargets("3. " + My.Resources.Strings.Str_Einstellungen))
                    If (LogTargets And 4) <> 0 Then
                        CustomProperties.Add(New Descriptor_Syslog_IP("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Syslog_Port("3. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_LogSources("3. " + My.Resources.Strings.Str_Einstellungen))

                    ' Only boards whose Val(Board_Revision) is 50 or more get the MultiUniv and
                    ' UnivList rows. For example, "49" skips them and "50" adds both at the end of
                    ' group 3.
                    If Val(Board_Revision) >= 50 Then
                        CustomProperties.Add(New Descriptor_MultiUniv("3. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_UnivList("3. " + My.Resources.Strings.Str_Einstellungen))
                    End If

                Case "1139" 'SMODEM
                    ' Eight unlabelled buffer rows lead. Next comes a network timeout group whose
                    ' label comes from the Str_Netzwerktimeouts resource, then Ethernet as group
                    ' 3.
                    CustomProperties.Add(New Descriptor_Buffer_1())
                    CustomProperties.Add(New Descriptor_Buffer_2())
                    CustomProperties.Add(New Descriptor_Buffer_3())
                    CustomProperties.Add(New Descriptor_Buffer_4())
                    CustomProperties.Add(New Descriptor_Buffer_5())
                    CustomProperties.Add(New Descriptor_Buffer_6())
                    CustomProperties.Add(New Descriptor_Buffer_7())
                    CustomProperties.Add(New Descriptor_Buffer_8())

                    CustomProperties.Add(New Descriptor_RC_Timeouts("2. " + My.Resources.Strings.Str_Netzwerktimeouts))

                    ' Protocol selection uses the NwprotGMA and NWProt_SendGMA classes here rather
                    ' than Nwprot and NWProt_Send.
                    CustomProperties.Add(New Descriptor_NwprotGMA("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_SendGMA("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MGRC("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_DNS("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Domain("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Broker_Domain("3. Ethernet"))
                    CustomProperties.Add(New Descriptor__Scope("3. Ethernet"))
                    ' For this code the remote protocol row is RCRemoteProt, chosen by language,
                    ' instead of MGRemoteProt.
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_RCRemoteProt("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_RCRemoteProt_en("3. Ethernet"))
                    End If
                    ' RCRemoteProt is compared with the number 0 rather than with an enum member.
                    ' A value of 0 hides the remote IP and timeout rows, and any other value shows
                    ' them.
                    If RCRemoteProt <> 0 Then
                        CustomProperties.Add(New Descriptor_Remote_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Remote_Timeout("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Telnet_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_mDNS_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_RDM_over_Eth("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_RDM_over_Eth_en("3. Ethernet"))
                    End If
                    If RDM_over_Eth = RDMoverEth.RDMNet Then
                        CustomProperties.Add(New Descriptor_Broker_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Port("3. Ethernet"))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("3. Ethernet"))
                    End If

                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If

                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_NetworkInfo("3. Ethernet"))

                    ' Settings group 4 here has no menu timeout, screen saver or default screen
                    ' rows. It adds remote control, automatic switch, demo and patching rows
                    ' instead.
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("4. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_MA_RemoteCtl("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LightAutoSwitch("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DiscoveryAutoSwitch("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Patching("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        If oldpin = False Then CustomProperties.Add(New Descriptor_PinMG("4. " + My.Resources.Strings.Str_Einstellungen, oldpin))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_MA_RemoteCtl_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_LightAutoSwitch_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        ' DiscoveryAutoSwitch has a single class, so both language branches add
                        ' the same one. LightAutoSwitch, DEMO and MA_RemoteCtl do switch by
                        ' language.
                        CustomProperties.Add(New Descriptor_DiscoveryAutoSwitch("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Patching_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Log_Priority("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_LogTargets("4. " + My.Resources.Strings.Str_Einstellungen))
                    If (LogTargets And 4) <> 0 Then
                        CustomProperties.Add(New Descriptor_Syslog_IP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Syslog_Port("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_LogSources("4. " + My.Resources.Strings.Str_Einstellungen))
                Case "2128" 'MP FW<13
                    ' The port rows are fixed here. In_1, In_2, Out_3 and Out_4 are added
                    ' unconditionally, constructed without a group label, and no port Config value
                    ' is read.
                    CustomProperties.Add(New Descriptor_DMX_In_1())
                    CustomProperties.Add(New Descriptor_DMX_In_2())
                    CustomProperties.Add(New Descriptor_DMX_Out_3())
                    CustomProperties.Add(New Descriptor_DMX_Out_4())

                    CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                    CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                    If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))
                    ' MP_OutputBehaviour is added to the DMX group for this code and for 2129 and
                    ' 2130.
                    CustomProperties.Add(New Descriptor_MP_OutputBehaviour("2. DMX"))

                    CustomProperties.Add(New Descriptor_Nwprot("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_Send("3. Ethernet"))
                    ' Net_Timeout_MP replaces the Net_Timeout_MGRC row used by the 1138, 3904 and
                    ' 1139 layouts. This layout adds no DNS, Telnet or mDNS rows.
                    CustomProperties.Add(New Descriptor_Net_Timeout_MP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    ' The duplex and speed rows are added ahead of the SetEtherMedia selector in
                    ' this layout, but the rule is unchanged: a non-zero valSetEtherMedia shows
                    ' them.
                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If
                    ' Net_txProtlen comes last in the Ethernet group here, instead of directly
                    ' after Net_TXRate.
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    ' NetworkInfo is placed in the settings group for this code rather than in
                    ' Ethernet.
                    CustomProperties.Add(New Descriptor_NetworkInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("4. " + My.Resources.Strings.Str_Einstellungen))
                    ' The default screen number row is added only when Default_Screen equals
                    ' DefScreen.fix_screen. Any other screen choice leaves it out.
                    If Default_Screen = DefScreen.fix_screen Then CustomProperties.Add(New Descriptor_DefaultScreenNumber("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        ' Pin_MP has one class and is added in both languages. Unlike PinMG, it
                        ' takes no oldpin argument.
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                        ' For this code, the SendACNDraft, ArtNetwork and ArtNet_as_BC rows go
                        ' into the settings group, not Ethernet.
                        CustomProperties.Add(New Descriptor_SendACNDraft("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtNetwork("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtNetwork("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If

                    ' DebugMode and Contrast end this layout, which adds no logging rows.
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Contrast("4. " + My.Resources.Strings.Str_Einstellungen))
                Case "2129" 'MP FW>=13
                    ' The port rows depend on what get_portconfig returns for the eight port
                    ' objects. An empty string adds all eight port rows without looking at Config.
                    ' Any other text filters each port by its Config value. The call runs before
                    ' the Config reads below, so those reads see the objects as the call leaves
                    ' them.
                    If Mainform.get_portconfig(DMX_Input_1, DMX_Input_2, DMX_Input_3, DMX_Input_4, DMX_Output_1, DMX_Output_2, DMX_Output_3, DMX_Output_4) = "" Then
                        CustomProperties.Add(New Descriptor_DMX_In_1())
                        CustomProperties.Add(New Descriptor_DMX_In_2())
                        CustomProperties.Add(New Descriptor_DMX_In_3())
                        CustomProperties.Add(New Descriptor_DMX_In_4())
                        CustomProperties.Add(New Descriptor_DMX_Out_1())
                        CustomProperties.Add(New Descriptor_DMX_Out_2())
                        CustomProperties.Add(New Descriptor_DMX_Out_3())
                        CustomProperties.Add(New Descriptor_DMX_Out_4())
                    Else
                        ' Not x < 1 is the same as x >= 1. A port with Config 0 or a negative
                        ' value is hidden, and Config 1 or 2 is shown. Example: In_1 with Config 0
                        ' and In_2 with Config 2 gives a DMX_In_2 row and no DMX_In_1 row.
                        If Not DMX_Input_1.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_1())
                        If Not DMX_Input_2.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_2())
                        If Not DMX_Input_3.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_3())
                        If Not DMX_Input_4.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_4())
                        If Not DMX_Output_1.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_1())
                        If Not DMX_Output_2.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_2())
                        If Not DMX_Output_3.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_3())
                        If Not DMX_Output_4.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_4())
                    End If
                    CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                    CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                    If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))
                    ' The DMX protocol length row appears when valDMX_tx_Protlen is above 0. A
                    ' value of 0 hides it.
                    If valDMX_tx_Protlen > 0 Then CustomProperties.Add(New Descriptor_DMX_tx_Protlen("2. DMX"))
                    CustomProperties.Add(New Descriptor_MP_OutputBehaviour("2. DMX"))
                    ' The RDM rows need Val(Board_Revision) of 13 or more. "12" skips them, and
                    ' "13" adds them to the DMX group.
                    If Val(Board_Revision) >= 13 Then
                        CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. DMX"))
                        CustomProperties.Add(New Descriptor_RDM_Options("2. DMX"))
                    End If
                    CustomProperties.Add(New Descriptor_Nwprot("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_Send("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_DNS("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Domain("3. Ethernet"))
                    ' Unlike 2128, this layout adds DNS, Domain, Telnet and mDNS rows to the
                    ' Ethernet group.
                    CustomProperties.Add(New Descriptor_Telnet_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_mDNS_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    ' The RDM over Ethernet selector uses the same revision threshold of 13 as the
                    ' RDM rows.
                    If Val(Board_Revision) >= 13 Then
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("3. Ethernet"))
                        End If
                    End If
                    ' The broker rows follow the stored RDM_over_Eth value. This test stands apart
                    ' from the revision check above.
                    If RDM_over_Eth = RDMoverEth.RDMNet Then
                        CustomProperties.Add(New Descriptor_Broker_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Port("3. Ethernet"))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If

                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_NetworkInfo("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Default_Screen = DefScreen.fix_screen Then CustomProperties.Add(New Descriptor_DefaultScreenNumber("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Contrast("4. " + My.Resources.Strings.Str_Einstellungen))
                    ' The logging rows come after Contrast here, with the same rule on the bit
                    ' with value 4 of LogTargets for the syslog rows.
                    CustomProperties.Add(New Descriptor_Log_Priority("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_LogTargets("4. " + My.Resources.Strings.Str_Einstellungen))
                    If (LogTargets And 4) <> 0 Then
                        CustomProperties.Add(New Descriptor_Syslog_IP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Syslog_Port("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_LogSources("4. " + My.Resources.Strings.Str_Einstellungen))

                Case "2130" 'Hesiod
                    ' Port and DMX handling match 2129: the same get_portconfig test, the same
                    ' Config filter, the same protocol length rule and the same revision 13
                    ' thresholds.
                    If Mainform.get_portconfig(DMX_Input_1, DMX_Input_2, DMX_Input_3, DMX_Input_4, DMX_Output_1, DMX_Output_2, DMX_Output_3, DMX_Output_4) = "" Then
                        CustomProperties.Add(New Descriptor_DMX_In_1())
                        CustomProperties.Add(New Descriptor_DMX_In_2())
                        CustomProperties.Add(New Descriptor_DMX_In_3())
                        CustomProperties.Add(New Descriptor_DMX_In_4())
                        CustomProperties.Add(New Descriptor_DMX_Out_1())
                        CustomProperties.Add(New Descriptor_DMX_Out_2())
                        CustomProperties.Add(New Descriptor_DMX_Out_3())
                        CustomProperties.Add(New Descriptor_DMX_Out_4())
                    Else
                        If Not DMX_Input_1.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_1())
                        If Not DMX_Input_2.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_2())
                        If Not DMX_Input_3.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_3())
                        If Not DMX_Input_4.valDMXInProp.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_In_4())
                        If Not DMX_Output_1.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_1())
                        If Not DMX_Output_2.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_2())
                        If Not DMX_Output_3.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_3())
                        If Not DMX_Output_4.valDMX_Outputs.Config < 1 Then CustomProperties.Add(New Descriptor_DMX_Out_4())
                    End If
                    CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                    CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                    If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))
                    If valDMX_tx_Protlen > 0 Then CustomProperties.Add(New Descriptor_DMX_tx_Protlen("2. DMX"))
                    CustomProperties.Add(New Descriptor_MP_OutputBehaviour("2. DMX"))
                    If Val(Board_Revision) >= 13 Then
                        CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. DMX"))
                        CustomProperties.Add(New Descriptor_RDM_Options("2. DMX"))
                    End If
                    CustomProperties.Add(New Descriptor_Nwprot("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_Send("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_DNS("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Domain("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Telnet_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_mDNS_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    If Val(Board_Revision) >= 13 Then
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("3. Ethernet"))
                        End If
                    End If
                    If RDM_over_Eth = RDMoverEth.RDMNet Then
                        CustomProperties.Add(New Descriptor_Broker_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Port("3. Ethernet"))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If

                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_NetworkInfo("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Default_Screen = DefScreen.fix_screen Then CustomProperties.Add(New Descriptor_DefaultScreenNumber("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Contrast("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Log_Priority("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_LogTargets("4. " + My.Resources.Strings.Str_Einstellungen))
                    If (LogTargets And 4) <> 0 Then
                        CustomProperties.Add(New Descriptor_Syslog_IP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Syslog_Port("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_LogSources("4. " + My.Resources.Strings.Str_Einstellungen))

                    ' PSU group 5 is added only for this code and follows the settings group.
                    CustomProperties.Add(New Descriptor_Input_Voltage1_PSU("5. PSU"))
                    ' The second input voltage row needs Val(Board_Revision) of 11 or more.
                    If Val(Board_Revision) >= 11 Then CustomProperties.Add(New Descriptor_Input_Voltage2_PSU("5. PSU"))
                    ' The warning and off temperature rows receive True as their second argument
                    ' for this code. The 1141 layout chooses that flag from Pin_MP.
                    CustomProperties.Add(New Descriptor_Warntemp("5. PSU", True))
                    CustomProperties.Add(New Descriptor_Offtemp("5. PSU", True))
                    CustomProperties.Add(New Descriptor_OverCurrent_OffTime_PSU("5. PSU"))
                    ' The PSU output rows are handed Board_Revision itself, not its Val result,
                    ' alongside the label.
                    CustomProperties.Add(New Descriptor_PSU_Output_1(Board_Revision, "5. PSU"))
                    ' Outputs 2 to 4 share the revision 11 threshold. "10" gives one output row,
                    ' and "11" gives four.
                    If Val(Board_Revision) >= 11 Then
                        CustomProperties.Add(New Descriptor_PSU_Output_2(Board_Revision, "5. PSU"))
                        CustomProperties.Add(New Descriptor_PSU_Output_3(Board_Revision, "5. PSU"))
                        CustomProperties.Add(New Descriptor_PSU_Output_4(Board_Revision, "5. PSU"))
                    End If

                ' Layout for code 2131: ports, a short DMX group, Ethernet with the GMA protocol
                ' row, and settings with curve, sync and demo rows. It has no logging rows.
                Case "2131"
                    ' Port rows for this code are chosen by exact Config values, with no
                    ' get_portconfig call. Config 1 adds the plain port row and Config 2 adds the
                    ' _Puffer row. A Config of 0, 3 or any other value adds neither, and the rows
                    ' carry no group label.
                    If DMX_Input_1.valDMXInProp.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_In_1())
                    If DMX_Input_2.valDMXInProp.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_In_2())
                    If DMX_Input_3.valDMXInProp.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_In_3())
                    If DMX_Input_4.valDMXInProp.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_In_4())
                    If DMX_Output_1.valDMX_Outputs.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_Out_1())
                    If DMX_Output_2.valDMX_Outputs.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_Out_2())
                    If DMX_Output_3.valDMX_Outputs.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_Out_3())
                    If DMX_Output_4.valDMX_Outputs.Config = 1 Then CustomProperties.Add(New Descriptor_DMX_Out_4())
                    ' All _Puffer rows are added after all plain rows, so the rows are grouped by
                    ' kind rather than by port. Each port still appears at most once, because its
                    ' Config cannot be both 1 and 2. Example: In_1 with Config 2 and Out_1 with
                    ' Config 1 gives DMX_Out_1 first, then DMX_In_1_Puffer.
                    If DMX_Input_1.valDMXInProp.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_In_1_Puffer())
                    If DMX_Input_2.valDMXInProp.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_In_2_Puffer())
                    If DMX_Input_3.valDMXInProp.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_In_3_Puffer())
                    If DMX_Input_4.valDMXInProp.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_In_4_Puffer())
                    If DMX_Output_1.valDMX_Outputs.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_Out_1_Puffer())
                    If DMX_Output_2.valDMX_Outputs.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_Out_2_Puffer())
                    If DMX_Output_3.valDMX_Outputs.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_Out_3_Puffer())
                    If DMX_Output_4.valDMX_Outputs.Config = 2 Then CustomProperties.Add(New Descriptor_DMX_Out_4_Puffer())

                    ' This DMX group has no protocol length, output behaviour or RDM rows.
                    CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                    CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                    If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))

                    ' Only NwprotGMA is added for protocol selection. There is no send protocol,
                    ' TX rate, DNS, Telnet or mDNS row for this code.
                    CustomProperties.Add(New Descriptor_NwprotGMA("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_NetworkInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Default_Screen = DefScreen.fix_screen Then CustomProperties.Add(New Descriptor_DefaultScreenNumber("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                        ' The Curve and Sync rows switch by language and are added only for this
                        ' code.
                        CustomProperties.Add(New Descriptor_Curve("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Sync("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Curve_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Sync_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    ' ArtNetwork is added once, after the language split, with no broadcast or
                    ' draft rows alongside it here.
                    CustomProperties.Add(New Descriptor_ArtNetwork("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))

                Case "1141" 'Dimmermodul
                    ' Each port number is one slot. An input with Config 1 wins. Otherwise the
                    ' output's Config picks the row: 1 for the _DMXOut dimmer row and 2 for the
                    ' plain dimmer row, and any other output value adds nothing. Example: In_1
                    ' Config 1 with Out_1 Config 2 gives only DMX_In_1_Dimmer. In_1 Config 0 with
                    ' Out_1 Config 2 gives DMX_Out_1_Dimmer.
                    If DMX_Input_1.valDMXInProp.Config = 1 Then
                        CustomProperties.Add(New Descriptor_DMX_In_1_Dimmer())
                    Else
                        If DMX_Output_1.valDMX_Outputs.Config = 1 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_1_Dimmer_DMXOut())
                        ElseIf DMX_Output_1.valDMX_Outputs.Config = 2 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_1_Dimmer())
                        End If
                    End If

                    ' Slot 2 is decided on its own. Slot 1 may show an input row while slot 2
                    ' shows an output row or nothing.
                    If DMX_Input_2.valDMXInProp.Config = 1 Then
                        CustomProperties.Add(New Descriptor_DMX_In_2_Dimmer())
                    Else
                        If DMX_Output_2.valDMX_Outputs.Config = 1 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_2_Dimmer_DMXOut())
                        ElseIf DMX_Output_2.valDMX_Outputs.Config = 2 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_2_Dimmer())
                        End If
                    End If

                    If DMX_Input_3.valDMXInProp.Config = 1 Then
                        CustomProperties.Add(New Descriptor_DMX_In_3_Dimmer())
                    Else
                        If DMX_Output_3.valDMX_Outputs.Config = 1 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_3_Dimmer_DMXOut())
                        ElseIf DMX_Output_3.valDMX_Outputs.Config = 2 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_3_Dimmer())
                        End If
                    End If

                    If DMX_Input_4.valDMXInProp.Config = 1 Then
                        CustomProperties.Add(New Descriptor_DMX_In_4_Dimmer())
                    Else
                        If DMX_Output_4.valDMX_Outputs.Config = 1 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_4_Dimmer_DMXOut())
                        ElseIf DMX_Output_4.valDMX_Outputs.Config = 2 Then
                            CustomProperties.Add(New Descriptor_DMX_Out_4_Dimmer())
                        End If
                    End If

                    CustomProperties.Add(New Descriptor_Dmx_tx_Breaklen("2. DMX"))
                    CustomProperties.Add(New Descriptor_Dmx_tx_Marklen("2. DMX"))
                    If valSlow_Dmx >= 3 Then CustomProperties.Add(New Descriptor_Slow_DMX("2. DMX"))
                    ' The same protocol length rule as 2129 applies: a valDMX_tx_Protlen above 0
                    ' adds the row.
                    If valDMX_tx_Protlen > 0 Then CustomProperties.Add(New Descriptor_DMX_tx_Protlen("2. DMX"))
                    ' PDim_OutputBehaviour takes the place of the MP_OutputBehaviour row used by
                    ' 2128, 2129 and 2130.
                    CustomProperties.Add(New Descriptor_PDim_OutputBehaviour("2. DMX"))

                    ' The RDM rows need revision 21 or more here, a higher threshold than the 13
                    ' used for 2129 and 2130.
                    If Val(Board_Revision) >= 21 Then
                        CustomProperties.Add(New Descriptor_RDM_Discovery_Time("2. DMX"))
                        CustomProperties.Add(New Descriptor_RDM_Options("2. DMX"))
                    End If

                    CustomProperties.Add(New Descriptor_Nwprot("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_NWProt_Send("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_Timeout_MP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_TXRate("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_txProtlen("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Net_IPmode("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_IP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Subn("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_GW("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_DNS("3. Ethernet"))
                    ' Domain needs revision 22. "21" adds the RDM rows but no Domain row, and "22"
                    ' adds both.
                    If Val(Board_Revision) >= 22 Then
                        CustomProperties.Add(New Descriptor_Domain("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Telnet_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_mDNS_on("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_FTP("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_Artnet_2nd_IP("3. Ethernet"))
                    ' Fan control is tied to two exact revisions. 23 and 25 add it, while 24 and
                    ' every other value do not. It is labelled as part of the Ethernet group.
                    If Val(Board_Revision) = 23 Or Val(Board_Revision) = 25 Then
                        CustomProperties.Add(New Descriptor_FanControlWM("3. Ethernet"))
                    End If
                    ' The RDM over Ethernet selector shares the revision 21 threshold with the RDM
                    ' rows.
                    If Val(Board_Revision) >= 21 Then
                        If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                            CustomProperties.Add(New Descriptor_RDM_over_Eth("3. Ethernet"))
                        Else
                            CustomProperties.Add(New Descriptor_RDM_over_Eth_en("3. Ethernet"))
                        End If
                    End If

                    If RDM_over_Eth = RDMoverEth.RDMNet Then
                        CustomProperties.Add(New Descriptor_Broker_IP("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Broker_Port("3. Ethernet"))
                    End If
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_ArtNetwork("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_ArtNet_as_BC_en("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_SendACNDraft_en("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_Artnet4("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_UDP_ChkSOff("3. Ethernet"))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_SetEtherMedia("3. Ethernet"))
                    Else
                        CustomProperties.Add(New Descriptor_SetEtherMedia_en("3. Ethernet"))
                    End If
                    If valSetEtherMedia <> 0 Then
                        CustomProperties.Add(New Descriptor_FullDuplex("3. Ethernet"))
                        CustomProperties.Add(New Descriptor_Net_Speed("3. Ethernet"))
                    End If
                    CustomProperties.Add(New Descriptor_NetworkInfo("3. Ethernet"))
                    CustomProperties.Add(New Descriptor_HardwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_CountersInfo("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Menutmo_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scrsave_Time("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Scr_Events_en("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_FrontLED("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Default_Screen("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Default_Screen = DefScreen.fix_screen Then CustomProperties.Add(New Descriptor_DefaultScreenNumber("4. " + My.Resources.Strings.Str_Einstellungen))
                    If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO("4. " + My.Resources.Strings.Str_Einstellungen))
                        ' FreqControl, JoinSettings and JoinDMX are added only for this code and
                        ' switch by language.
                        CustomProperties.Add(New Descriptor_FreqControl("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_JoinSettings("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_JoinDMX("4. " + My.Resources.Strings.Str_Einstellungen))
                    Else
                        CustomProperties.Add(New Descriptor_Pin_MP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_ArtnetRemote_Control_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_DEMO_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_FreqControl_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_JoinSettings_en("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_JoinDMX_en("4. " + My.Resources.Strings.Str_Einstellungen))

                    End If
                    CustomProperties.Add(New Descriptor_Contrast("4. " + My.Resources.Strings.Str_Einstellungen))
                    ' Pin_MP is compared as text with "1109". An exact match passes True to both
                    ' temperature rows, and any other value passes False.
                    If Pin_MP = "1109" Then
                        CustomProperties.Add(New Descriptor_Warntemp("4. " + My.Resources.Strings.Str_Einstellungen, True))
                        CustomProperties.Add(New Descriptor_Offtemp("4. " + My.Resources.Strings.Str_Einstellungen, True))
                    Else
                        CustomProperties.Add(New Descriptor_Warntemp("4. " + My.Resources.Strings.Str_Einstellungen, False))
                        CustomProperties.Add(New Descriptor_Offtemp("4. " + My.Resources.Strings.Str_Einstellungen, False))
                    End If
                    ' The logging rows close this layout, with the same LogTargets rule on the bit
                    ' with value 4 for the syslog rows.
                    CustomProperties.Add(New Descriptor_DebugMode("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_Log_Priority("4. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_LogTargets("4. " + My.Resources.Strings.Str_Einstellungen))
                    If (LogTargets And 4) <> 0 Then
                        CustomProperties.Add(New Descriptor_Syslog_IP("4. " + My.Resources.Strings.Str_Einstellungen))
                        CustomProperties.Add(New Descriptor_Syslog_Port("4. " + My.Resources.Strings.Str_Einstellungen))
                    End If
                    CustomProperties.Add(New Descriptor_LogSources("4. " + My.Resources.Strings.Str_Einstellungen))

                Case "255" 'PSU 1-n
                    ' The Ethernet rows need Val(Board_Revision) of 90 or more. "89" gives only
                    ' the two information rows, and "90" adds IP mode, address, subnet and
                    ' gateway, with no DNS row.
                    If Val(Board_Revision) >= 90 Then
                        CustomProperties.Add(New Descriptor_Net_IPmode("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_IP("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_Subn("1. Ethernet"))
                        CustomProperties.Add(New Descriptor_GW("1. Ethernet"))
                    End If

                    ' The information group is labelled "2. " even when no Ethernet group precedes
                    ' it.
                    CustomProperties.Add(New Descriptor_HardwareInfo("2. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("2. " + My.Resources.Strings.Str_Einstellungen))
                Case Else

                    ' Any code not matched above still gets the hardware and software information
                    ' rows, labelled as group 1.
                    CustomProperties.Add(New Descriptor_HardwareInfo("1. " + My.Resources.Strings.Str_Einstellungen))
                    CustomProperties.Add(New Descriptor_SoftwareInfo("1. " + My.Resources.Strings.Str_Einstellungen))

            End Select
            ' The collection built during this call is returned directly, so each call hands back
            ' a fresh instance.
            Return CustomProperties
        End Function


#End Region

    End Class

End Namespace
