' Supplies the property list for a property-grid tab. For a DALDARELReply it builds a list of
' Ethernet descriptors by hand; for any other object it falls back to the standard type-converter
' or TypeDescriptor properties. GetProperties reads shared state from Mainform: the Tag of the
' tree node currently selected and the language in the program settings. It also reads current
' values of the reply itself, so the result reflects all of these only as of the call. The
' two-argument overload funnels into the three-argument one with no context, and TabName and
' Bitmap supply the tab's caption and icon from resources.
Namespace Protocol
''' <summary>
''' Property tab that shows the Ethernet settings of a selected DALDARELReply. Which entries appear, and
''' in what order, depends on the OEM of the selected tree node, the UI language, the board revision
''' and some current values.
''' </summary>
Public Class EthernetTab : Inherits System.Windows.Forms.Design.PropertyTab

    ''' <summary>
    ''' Does nothing. The tab keeps no state of its own, so every list is computed anew inside
    ''' GetProperties.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Overload without a descriptor context. It passes Nothing as the context, so a type converter
    ''' reached through the fallback path is asked with no context whether it supports properties.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal component As Object, ByVal attributes As System.Attribute()) As System.ComponentModel.PropertyDescriptorCollection
        Return Me.GetProperties(Nothing, component, attributes)
    End Function

    ''' <summary>
    ''' Returns a new collection on every call. For a DALDARELReply, the order of the Add calls is
    ''' the order of the list. Entries tied to other settings appear or vanish only when this method
    ''' runs again after those settings change. The OEM of the selected node picks a branch; within
    ''' it, the language, the board revision and current values of the reply pick the entries.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal component As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        Dim protcol As System.ComponentModel.PropertyDescriptorCollection
        ' Any component other than DALDARELReply gets its ordinary properties: from its type converter
        ' when that converter supplies properties, otherwise straight from TypeDescriptor.
        If Not TypeOf component Is DALDARELReply Then
            Dim typeConverter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(component)
            ' OrElse stops before GetPropertiesSupported when GetConverter returns Nothing, so the
            ' converter is only queried when one exists. The context here is Nothing when the call
            ' comes from the two-argument overload.
            If typeConverter Is Nothing OrElse Not typeConverter.GetPropertiesSupported(context) Then
                ' Get the properties from type of component
                Return System.ComponentModel.TypeDescriptor.GetProperties(component, attributes)
            Else
                'Return the correct property collection
                Return typeConverter.GetProperties(context, component, attributes)
            End If
        End If

        ' The DALDARELReply list is assembled by hand in the order entries are added. When no branch
        ' adds anything, the list is returned empty.
        protcol = New System.ComponentModel.PropertyDescriptorCollection(Nothing)

        'Getting OEM
        Dim oemnumber As String
        Try
            ' Reads oem late bound from the Tag of the node selected in Mainform and converts it
            ' to text on assignment. No selected node, a Tag of Nothing, or a Tag without an oem
            ' member all throw. The Catch turns any such exception into Nothing instead of letting
            ' it reach the grid.
            oemnumber = Mainform.TreeView1.SelectedNode.Tag.oem
        Catch ex As Exception
            oemnumber = Nothing
        End Try

        ' Cases are tested from the top and the first match wins, so a failed lookup stops at Case
        ' Nothing before any comparison with an OEM value.
        Select Case oemnumber


            ' No entries for a missing OEM. A DALDARELReply gets an empty list when no node or no
            ' usable Tag is selected.
            Case Nothing
            ' This branch uses the GMA variants of the two network-protocol descriptors and the
            ' MGRC timeout. It gates the remote entries on RCRemoteProt rather than MGRemoteProt,
            ' and it is the only branch that ends with RC_Timeouts.
            Case OEM.PriviraLichtsteuerungen

                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_NwprotGMA("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_SendGMA("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MGRC("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_IPmode("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Subn("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_GW("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Domain("1. Ethernet"))
                ' Broker_Domain and _Scope are added only here and in the Case Else branch.
                protcol.Add(New DALDARELReply.Descriptor_Broker_Domain("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor__Scope("1. Ethernet"))

                ' German settings get the plain descriptor and every other language gets the _en
                ' variant. In this branch the _en variant also takes a different string argument,
                ' built from the settings resource, instead of the literal used by the surrounding
                ' entries.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_RCRemoteProt("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_RCRemoteProt_en("1. " & My.Resources.Strings.Str_Einstellungen))
                End If

                ' Remote address and remote timeout are listed only while RCRemoteProt is anything
                ' other than _off. The TypeOf test at the top guarantees that this cast succeeds.
                If CType(component, DALDARELReply).RCRemoteProt <> RC_Remote_Prot._off Then
                    protcol.Add(New DALDARELReply.Descriptor_Remote_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Remote_Timeout("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Telnet_on("1. Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_mDNS_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("1. Ethernet"))

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    ' Val reads the leading number of Board_Revision, and text with no leading
                    ' number gives 0, which fails every threshold. Example: revision 15 shows the
                    ' RDM selector under German (15 >= 13) but not under any other language, where
                    ' 21 is required. Revision 21 or above shows it in both.
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("1. Ethernet"))
                    End If
                Else
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 21 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth_en("1. Ethernet"))
                    End If
                End If

                ' Late bound on Object, so a renamed member on DALDARELReply still compiles and fails
                ' only when this branch runs. The broker entries follow the current value even
                ' when the revision test above left the RDM selector out.
                If component.RDM_over_Eth = RDMoverEth.RDMNet Then
                    protcol.Add(New DALDARELReply.Descriptor_Broker_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Broker_Port("1. Ethernet"))
                End If

                ' The Art-Net group differs by language only in the _en variants of ArtNet_as_BC
                ' and SendACNDraft. ArtNetwork is the same descriptor in both arms.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft_en("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Artnet4("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("1. Ethernet"))

                'Ethernetmedia
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("1. Ethernet"))
                End If
                ' FullDuplex and Net_Speed follow the media selector just added and appear only
                ' when valSetEtherMedia is something other than autonegotiation. valSetEtherMedia
                ' is read late bound, so its name is resolved only at run time.
                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("1. Ethernet"))
                End If
                protcol.Add(New DALDARELReply.Descriptor_NetworkInfo("1. Ethernet"))
                ' Only this branch adds RC_Timeouts. It passes the network-timeouts resource
                ' string instead of the Ethernet literal used for every other entry here.
                protcol.Add(New DALDARELReply.Descriptor_RC_Timeouts(My.Resources.Strings.Str_Netzwerktimeouts))

            ' Short list with the literal "Ethernet" instead of "1. Ethernet". The duplex and
            ' speed entries come before the media selector they depend on.
            Case OEM.JALDABEX
                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_NwprotGMA("Ethernet"))
                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("Ethernet"))
                ' Non-localized RDM selector, with no language or revision test. No broker entries
                ' are added in this branch, even when RDMNet is selected.
                protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("Ethernet"))

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("Ethernet"))
                End If

                ' Uses the _MP timeout descriptor, as the next four branches do, rather than the
                ' _MGRC one from the first and last branches.
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MP("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("Ethernet"))

            ' Uses the plain Nwprot and NWProt_Send descriptors and the _MP timeout.
            ' Broker_Domain, _Scope and any remote-protocol selector are left out.
            Case OEM.GarraRa

                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_Nwprot("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_Send("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_IPmode("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Subn("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_GW("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS("1. Ethernet"))

                ' Domain is shown only from board revision 22. For example, "21" gives Val 21 and
                ' the entry is skipped, while "22" shows it.
                If Val(CType(component, DALDARELReply).Board_Revision) >= 22 Then
                    protcol.Add(New DALDARELReply.Descriptor_Domain("1. Ethernet"))
                End If

                ' Remote_IP is added with no remote-protocol gate, and no Remote_Timeout entry
                ' follows it in this branch.
                protcol.Add(New DALDARELReply.Descriptor_Remote_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Telnet_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_mDNS_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("1. Ethernet"))

                ' Same language-dependent revision thresholds as the first branch: 13 for German,
                ' 21 otherwise.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("1. Ethernet"))
                    End If
                Else
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 21 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth_en("1. Ethernet"))
                    End If
                End If

                If component.RDM_over_Eth = RDMoverEth.RDMNet Then
                    protcol.Add(New DALDARELReply.Descriptor_Broker_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Broker_Port("1. Ethernet"))
                End If

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft_en("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Artnet4("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("1. Ethernet"))

                'Ethernetmedia
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("1. Ethernet"))
                End If

                ' Same media rule as the first branch. Duplex and speed are hidden while
                ' autonegotiation is selected.
                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("1. Ethernet"))
                End If
                protcol.Add(New DALDARELReply.Descriptor_NetworkInfo("1. Ethernet"))

            ' Same entries as the previous branch, except that Domain is unconditional and the RDM
            ' selector needs revision 13 in both languages.
            Case OEM.TITAN
                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_Nwprot("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_Send("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_IPmode("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Subn("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_GW("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Domain("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Remote_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Telnet_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_mDNS_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("1. Ethernet"))

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("1. Ethernet"))
                    End If
                Else
                    ' The threshold is 13 for the _en variant too, so revision "15" shows the
                    ' selector in every language.
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth_en("1. Ethernet"))
                    End If
                End If

                If component.RDM_over_Eth = RDMoverEth.RDMNet Then
                    protcol.Add(New DALDARELReply.Descriptor_Broker_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Broker_Port("1. Ethernet"))
                End If

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft_en("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Artnet4("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("1. Ethernet"))

                'Ethernetmedia
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("1. Ethernet"))
                End If

                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("1. Ethernet"))
                End If
                protcol.Add(New DALDARELReply.Descriptor_NetworkInfo("1. Ethernet"))

            ' Matches the previous branch entry for entry, including the 13 threshold for both
            ' languages. A change to one of these two branches does not carry over to the other.
            Case OEM.AlvibexAlvibex_G2

                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_Nwprot("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_Send("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_IPmode("1. Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Subn("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_GW("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Domain("1. Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_Remote_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Telnet_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_mDNS_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("1. Ethernet"))

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("1. Ethernet"))
                    End If
                Else
                    If Val(CType(component, DALDARELReply).Board_Revision) >= 13 Then
                        protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth_en("1. Ethernet"))
                    End If
                End If

                ' Broker IP and port appear when RDM_over_Eth equals RDMNet, whether or not the
                ' revision test above added the selector.
                If component.RDM_over_Eth = RDMoverEth.RDMNet Then
                    protcol.Add(New DALDARELReply.Descriptor_Broker_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Broker_Port("1. Ethernet"))
                End If

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft_en("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Artnet4("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("1. Ethernet"))

                'Ethernetmedia
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("1. Ethernet"))
                End If

                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("1. Ethernet"))
                End If
                protcol.Add(New DALDARELReply.Descriptor_NetworkInfo("1. Ethernet"))

            ' Like the second branch, this uses the literal "Ethernet" and a short list. It uses
            ' Nwprot instead of NwprotGMA and adds NWProt_Send, TXRate and Artnet_2nd_IP. Duplex
            ' and speed again precede the media selector.
            Case OEM.Landavex

                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_Nwprot("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_Send("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("Ethernet"))
                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("Ethernet"))


                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MP("Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("Ethernet"))

            ' Any OEM value not matched above lands here. The list is close to the first branch
            ' but uses the plain Nwprot and NWProt_Send descriptors and MGRemoteProt instead of
            ' RCRemoteProt. It adds no RC_Timeouts and applies no revision test to the RDM
            ' selector.
            Case Else
                'Netzwerk
                protcol.Add(New DALDARELReply.Descriptor_Nwprot("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_NWProt_Send("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_Timeout_MGRC("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_TXRate("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_txProtlen("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Net_IPmode("1. Ethernet"))

                protcol.Add(New DALDARELReply.Descriptor_IP("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Subn("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_GW("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Domain("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Broker_Domain("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor__Scope("1. Ethernet"))

                ' A single, non-localized remote-protocol selector whose value decides the two
                ' entries below.
                protcol.Add(New DALDARELReply.Descriptor_MGRemoteProt("1. Ethernet"))

                ' MGRemoteProt is compared with 0 rather than a named member, so any nonzero value
                ' brings in Remote_IP and Remote_Timeout.
                If CType(component, DALDARELReply).MGRemoteProt <> 0 Then
                    protcol.Add(New DALDARELReply.Descriptor_Remote_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Remote_Timeout("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Telnet_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_mDNS_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_DNS_SD_on("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_Artnet_2nd_IP("1. Ethernet"))

                ' No board-revision test in this branch: the German or _en RDM selector is always
                ' added.
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_RDM_over_Eth_en("1. Ethernet"))
                End If

                ' Read late bound, as in the other branches; broker address and port follow only
                ' the stored value.
                If component.RDM_over_Eth = RDMoverEth.RDMNet Then
                    protcol.Add(New DALDARELReply.Descriptor_Broker_IP("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Broker_Port("1. Ethernet"))
                End If

                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_ArtNetwork("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_ArtNet_as_BC_en("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_SendACNDraft_en("1. Ethernet"))
                End If

                protcol.Add(New DALDARELReply.Descriptor_Artnet4("1. Ethernet"))
                protcol.Add(New DALDARELReply.Descriptor_UDP_ChkSOff("1. Ethernet"))

                'Ethernetmedia
                If Mainform.Programmeinstellungen.Language = Lang_enum.deutsch Then
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia("1. Ethernet"))
                Else
                    protcol.Add(New DALDARELReply.Descriptor_SetEtherMedia_en("1. Ethernet"))
                End If

                ' Duplex and speed are listed only for a non-autonegotiation media setting.
                If Not (component.valSetEtherMedia = autoneg.autonegotiation) Then
                    protcol.Add(New DALDARELReply.Descriptor_FullDuplex("1. Ethernet"))
                    protcol.Add(New DALDARELReply.Descriptor_Net_Speed("1. Ethernet"))
                End If
                protcol.Add(New DALDARELReply.Descriptor_NetworkInfo("1. Ethernet"))
        End Select

        ' Returns the collection built above. For the Nothing OEM case it holds no entries.
        Return protcol

    End Function

    Public Overrides ReadOnly Property TabName() As String
        Get
            ' The tab caption comes from the string resources rather than a literal.
            Return My.Resources.Strings.Str_Netzwerk_Tabname
        End Get
    End Property
    Public Overrides ReadOnly Property Bitmap() As System.Drawing.Bitmap
        Get
            ' The icon is looked up through Mainform.GetBitmapFromRessource, with a resource
            ' string as its argument. What that string resolves to is decided inside that method.
            Return Mainform.GetBitmapFromRessource(My.Resources.Strings.Str_Netzwerk_Tab)
        End Get
    End Property
End Class
End Namespace
