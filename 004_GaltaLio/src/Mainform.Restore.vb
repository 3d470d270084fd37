' Handles button and menu events for the main form's device tree, TreeView1, whose nodes carry
' Protocol reply objects in their Tag. The restore handler calls GetXML on the selected node's
' reply and checks xml_ok, the combined oem value and the type string before it calls that reply's
' Send. For a root node holding an ArtReply it walks the first two children the same way, handing
' them the datei value from the root's result. A root node's ForeColor is shared state: restore
' requires Black, while time sync paints the node DarkRed after running. The flags
' btn_restore_clickevent, messagelock and choiceevent gate the handlers.
Imports System.IO.Ports
Imports System.Xml
Imports GaltaLio.Protocol
Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing unless btn_restore_clickevent is True. The tree is disabled while the work runs
    ''' and is enabled again on every exit after that point. A successful run ends by removing the
    ''' device's root node from the tree, unless its text starts with XML.
    ''' </summary>
    Private Sub Btn_Restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not btn_restore_clickevent Then Exit Sub
        ' A missing selection does nothing here and is reported by the later null check. A root
        ' node must be Black to count as online, and a child node is judged by its parent's color.
        If IsNothing(TreeView1.SelectedNode) Then
        ElseIf TreeView1.SelectedNode.Parent Is Nothing Then
            If TreeView1.SelectedNode.ForeColor <> Color.Black Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Geraet_nicht_online, 2000, Color.LightPink)
                Exit Sub
            End If
        Else
            If TreeView1.SelectedNode.Parent.ForeColor <> Color.Black Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Geraet_nicht_online, 2000, Color.LightPink)
                Exit Sub
            End If
        End If
        Dim DALDAREL_XML As Protocol.ArtReply
        Dim WS_XML As Protocol.DALDARELReply
        Dim daw_XML As Protocol.LSSRCReply
        Dim dimm_XML As Protocol.DALDARELDimReply
        Dim rsm_XML As Protocol.LSSMPRMReply
        ' Each Returnstructure is read for xml_ok, oem and type; the ArtReply one also supplies
        ' datei, which becomes xml_filename for the children.
        Dim comparestruct1 As ArtReply.Returnstructure, comparestruct2 As DALDARELReply.Returnstructure, comparestruct3 As LSSRCReply.Returnstructure, comparestruct4 As DALDARELDimReply.Returnstructure, comparestruct5 As LSSMPRMReply.Returnstructure
        Dim oem_osc As Integer, oem_ws As Integer, oem_daw As Integer, oem_dimm As Integer, oem_rsm As Integer, haschildnodes As Short
        Dim xml_filename As String = Nothing
        Dim old_node As TreeNode
        old_node = TreeView1.SelectedNode
        ' A null selection passes the online test above without a message and is caught here
        ' instead.
        If IsNothing(TreeView1.SelectedNode) Then
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt, 2000, Color.LightPink)
            Exit Sub
        End If
        ' oldtag is written back to the selected node's Tag on the invalid-file and wrong-type
        ' exits; the oem-mismatch exits do not write it back.
        Dim oldtag As Object
        oldtag = TreeView1.SelectedNode.Tag
        ' Disabled so the user cannot change the selection while GetXML and Send run; each later
        ' exit enables it again.
        TreeView1.Enabled = False
        ' A root node holding an ArtReply is restored together with up to two children: child 0 as
        ' a DALDARELReply, and child 1 as one of three other reply types.
        If TypeOf TreeView1.SelectedNode.Tag Is Protocol.ArtReply Then
            ' The child count, taken before any Send, sets the last Send argument in the chain. It
            ' is False while another send follows and True on the final one. With two children,
            ' the root and child 0 get False and child 1 gets True; with none, the root gets True.
            haschildnodes = TreeView1.SelectedNode.Nodes.Count
            DALDAREL_XML = DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply)
            ' High byte times 256 plus low byte: valOemH 0x12 and valOem 0x34 give 18*256+52 =
            ' 4660, which is 0x1234.
            oem_osc = DALDAREL_XML.valOemH * 256 + DALDAREL_XML.valOem
            comparestruct1 = DALDAREL_XML.GetXML()
            ' A result with xml_ok False stops the run before anything is sent: the flag is
            ' cleared and the tag is put back.
            If Not comparestruct1.xml_ok Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                btn_restore_clickevent = False
                comparestruct1 = Nothing
                ' Assigning Nothing to an Integer stores 0, so this and the matching lines on the
                ' other exits zero the oem_ variables.
                oem_osc = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            ' The result's oem must equal the device's combined value and its type must be the
            ' literal Art; only then is the root sent.
            If comparestruct1.oem = oem_osc Then
                If comparestruct1.type = "Art" Then
                    If haschildnodes > 0 Then
                        DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).Send(TreeView1.SelectedNode, Nothing, False, 0)
                    Else
                        DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).Send(TreeView1.SelectedNode, Nothing, True, 0)
                    End If
                    ' The root result's datei value is kept so each child's GetXML receives the
                    ' same value; a child selected on its own gets Nothing there instead.
                    xml_filename = comparestruct1.datei
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct1 = Nothing
                    oem_osc = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            Else
                ' On an oem mismatch the message depends on the type: a matching Art type is
                ' reported as different hardware, any other type as a protocol error.
                If comparestruct1.type = "Art" Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                End If
                btn_restore_clickevent = False
                comparestruct1 = Nothing
                oem_osc = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            If TreeView1.SelectedNode.Nodes.Count > 0 Then
                ' DirectCast requires the first child's Tag to be an DALDARELReply. Any other tag
                ' throws here instead of showing a message.
                WS_XML = DirectCast(TreeView1.SelectedNode.Nodes(0).Tag, Protocol.DALDARELReply)
                ' oem_ws is built the same way, but the check below compares the child's result
                ' with the root's oem_osc, so the root and its children must carry one value.
                oem_ws = WS_XML.valOemHi * 256 + WS_XML.valoem
                ' Receives the root's xml_filename; the second argument is Nothing, as in the
                ' single-node case.
                comparestruct2 = WS_XML.GetXML(xml_filename, Nothing)
                If Not comparestruct2.xml_ok Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct2 = Nothing
                    oem_ws = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
                If comparestruct2.oem = oem_osc Then
                    If comparestruct2.type = "DALDAREL" Then
                        ' haschildnodes above 1 means a second child follows, so this send passes
                        ' False; with only one child it is the last send and passes True.
                        If haschildnodes > 1 Then
                            DirectCast(TreeView1.SelectedNode.Nodes(0).Tag, Protocol.DALDARELReply).Send(TreeView1.SelectedNode.Nodes(0), Nothing, False, 0)
                        Else
                            DirectCast(TreeView1.SelectedNode.Nodes(0).Tag, Protocol.DALDARELReply).Send(TreeView1.SelectedNode.Nodes(0), Nothing, True, 0)
                        End If
                    Else
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct2 = Nothing
                        oem_ws = Nothing
                        TreeView1.SelectedNode.Tag = oldtag
                        TreeView1.Enabled = True
                        Exit Sub
                    End If
                Else
                    ' An oem equal to its type's default value is reported as a protocol error and
                    ' any other mismatch as different hardware; neither branch writes oldtag back.
                    If comparestruct2.oem = Nothing Then
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct1 = Nothing
                        oem_osc = Nothing
                        TreeView1.Enabled = True
                        Exit Sub
                    Else
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct1 = Nothing
                        oem_osc = Nothing
                        TreeView1.Enabled = True
                        Exit Sub
                    End If
                End If
                comparestruct2 = Nothing
                oem_ws = Nothing
                haschildnodes = Nothing
            End If
            ' Child 1 is optional. It is handled only if its Tag is one of three reply types; any
            ' other tag is skipped without a message, and the run goes on to the removal step.
            If TreeView1.SelectedNode.Nodes.Count > 1 Then
                If TypeOf TreeView1.SelectedNode.Nodes(1).Tag Is Protocol.LSSRCReply Then
                    daw_XML = DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.LSSRCReply)
                    oem_daw = daw_XML.valOemHi * 256 + daw_XML.valoem
                    comparestruct3 = daw_XML.GetXML(xml_filename)
                    If Not comparestruct3.xml_ok Then
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct3 = Nothing
                        oem_daw = Nothing
                        TreeView1.SelectedNode.Tag = oldtag
                        TreeView1.Enabled = True
                        Exit Sub
                    End If
                    If comparestruct3.oem = oem_osc Then
                        ' The type must be the literal RC. As the last send in the chain, this
                        ' child always passes True.
                        If comparestruct3.type = "RC" Then
                            DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.LSSRCReply).Send(TreeView1.SelectedNode.Nodes(1), Nothing, True, 0)
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct3 = Nothing
                            oem_daw = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.SelectedNode.Tag = oldtag
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    Else
                        ' As with child 0, an oem at its default value gives a protocol error and
                        ' anything else gives different hardware. The root's comparestruct1 and
                        ' oem_osc are cleared too.
                        If comparestruct3.oem = Nothing Then
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct3 = Nothing
                            oem_daw = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct3 = Nothing
                            oem_daw = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    End If
                    comparestruct3 = Nothing
                    oem_daw = Nothing
                ElseIf TypeOf TreeView1.SelectedNode.Nodes(1).Tag Is Protocol.DALDARELDimReply Then
                    dimm_XML = DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.DALDARELDimReply)
                    oem_dimm = dimm_XML.valOemHi * 256 + dimm_XML.valOem
                    ' Unlike the other reply types, this GetXML also receives the reply's own
                    ' Revision along with the root's xml_filename.
                    comparestruct4 = dimm_XML.GetXML(xml_filename, dimm_XML.Revision)
                    If Not comparestruct4.xml_ok Then
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct4 = Nothing
                        oem_dimm = Nothing
                        TreeView1.SelectedNode.Tag = oldtag
                        TreeView1.Enabled = True
                        Exit Sub
                    End If
                    ' Matched against the root's oem_osc and the literal type Dimm, then sent with
                    ' True as the last step.
                    If comparestruct4.oem = oem_osc Then
                        If comparestruct4.type = "Dimm" Then
                            DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.DALDARELDimReply).Send(TreeView1.SelectedNode.Nodes(1), Nothing, True, 0)
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct4 = Nothing
                            oem_dimm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.SelectedNode.Tag = oldtag
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    Else
                        If comparestruct4.oem = Nothing Then
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct4 = Nothing
                            oem_dimm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct4 = Nothing
                            oem_dimm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    End If
                    comparestruct4 = Nothing
                    oem_dimm = Nothing
                ElseIf TypeOf TreeView1.SelectedNode.Nodes(1).Tag Is Protocol.LSSMPRMReply Then
                    rsm_XML = DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.LSSMPRMReply)
                    oem_rsm = rsm_XML.valOemHi * 256 + rsm_XML.valOem
                    ' Same checks with the literal type RM; GetXML gets only the root's
                    ' xml_filename.
                    comparestruct5 = rsm_XML.GetXML(xml_filename)
                    If Not comparestruct5.xml_ok Then
                        Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                        btn_restore_clickevent = False
                        comparestruct5 = Nothing
                        oem_rsm = Nothing
                        TreeView1.SelectedNode.Tag = oldtag
                        TreeView1.Enabled = True
                        Exit Sub
                    End If
                    If comparestruct5.oem = oem_osc Then
                        If comparestruct5.type = "RM" Then
                            DirectCast(TreeView1.SelectedNode.Nodes(1).Tag, Protocol.LSSMPRMReply).Send(TreeView1.SelectedNode.Nodes(1), Nothing, True, 0)
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct5 = Nothing
                            oem_rsm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.SelectedNode.Tag = oldtag
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    Else
                        If comparestruct5.oem = Nothing Then
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct5 = Nothing
                            oem_rsm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        Else
                            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                            btn_restore_clickevent = False
                            comparestruct5 = Nothing
                            oem_rsm = Nothing
                            comparestruct1 = Nothing
                            oem_osc = Nothing
                            TreeView1.Enabled = True
                            Exit Sub
                        End If
                    End If
                    comparestruct5 = Nothing
                    oem_rsm = Nothing
                End If
                comparestruct1 = Nothing
                oem_osc = Nothing
            End If
        ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.DALDARELReply Then
            WS_XML = DirectCast(TreeView1.SelectedNode.Tag, Protocol.DALDARELReply)
            oem_ws = WS_XML.valOemHi * 256 + WS_XML.valoem
            comparestruct2 = WS_XML.GetXML(Nothing, Nothing)
            If Not comparestruct2.xml_ok Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                btn_restore_clickevent = False
                comparestruct2 = Nothing
                oem_ws = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            ' The type must be DALDAREL; as the only send, its last argument is True.
            If comparestruct2.oem = oem_ws Then
                If comparestruct2.type = "DALDAREL" Then
                    DirectCast(TreeView1.SelectedNode.Tag, Protocol.DALDARELReply).Send(TreeView1.SelectedNode, Nothing, True, 0)
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct2 = Nothing
                    oem_ws = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            Else
                If comparestruct2.oem = Nothing Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct2 = Nothing
                    oem_ws = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct2 = Nothing
                    oem_ws = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            End If
            comparestruct2 = Nothing
            oem_ws = Nothing
        ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.LSSRCReply Then
            daw_XML = DirectCast(TreeView1.SelectedNode.Tag, Protocol.LSSRCReply)
            oem_daw = daw_XML.valOemHi * 256 + daw_XML.valoem
            comparestruct3 = daw_XML.GetXML(Nothing)
            If Not comparestruct3.xml_ok Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                btn_restore_clickevent = False
                comparestruct3 = Nothing
                oem_daw = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            If comparestruct3.oem = oem_daw Then
                If comparestruct3.type = "RC" Then
                    DirectCast(TreeView1.SelectedNode.Tag, Protocol.LSSRCReply).Send(TreeView1.SelectedNode, Nothing, True, 0)
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct3 = Nothing
                    oem_daw = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            Else
                If comparestruct3.oem = Nothing Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct3 = Nothing
                    oem_daw = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct3 = Nothing
                    oem_daw = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            End If
            comparestruct3 = Nothing
            oem_daw = Nothing
        ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.DALDARELDimReply Then
            dimm_XML = DirectCast(TreeView1.SelectedNode.Tag, Protocol.DALDARELDimReply)
            oem_dimm = dimm_XML.valOemHi * 256 + dimm_XML.valOem
            comparestruct4 = dimm_XML.GetXML(Nothing, dimm_XML.Revision)
            If Not comparestruct4.xml_ok Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                btn_restore_clickevent = False
                comparestruct4 = Nothing
                oem_dimm = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            If comparestruct4.oem = oem_dimm Then
                If comparestruct4.type = "Dimm" Then
                    DirectCast(TreeView1.SelectedNode.Tag, Protocol.DALDARELDimReply).Send(TreeView1.SelectedNode, Nothing, True, 0)
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct4 = Nothing
                    oem_dimm = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            Else
                If comparestruct4.oem = Nothing Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct4 = Nothing
                    oem_dimm = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct4 = Nothing
                    oem_dimm = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            End If
            comparestruct4 = Nothing
            oem_dimm = Nothing
        ElseIf TypeOf TreeView1.SelectedNode.Tag Is Protocol.LSSMPRMReply Then
            rsm_XML = DirectCast(TreeView1.SelectedNode.Tag, Protocol.LSSMPRMReply)
            oem_rsm = rsm_XML.valOemHi * 256 + rsm_XML.valOem
            comparestruct5 = rsm_XML.GetXML(Nothing)
            If Not comparestruct5.xml_ok Then
                Helper.CCoreHelper.Info(My.Resources.Strings.Str_Keine_gueltige_Parameterdatei, 2000, Color.LightPink)
                btn_restore_clickevent = False
                comparestruct5 = Nothing
                oem_rsm = Nothing
                TreeView1.SelectedNode.Tag = oldtag
                TreeView1.Enabled = True
                Exit Sub
            End If
            If comparestruct5.oem = oem_rsm Then
                If comparestruct5.type = "RM" Then
                    DirectCast(TreeView1.SelectedNode.Tag, Protocol.LSSMPRMReply).Send(TreeView1.SelectedNode, Nothing, True, 0)
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Datei_enthaelt_kein_passendes_Protokoll, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct5 = Nothing
                    oem_rsm = Nothing
                    TreeView1.SelectedNode.Tag = oldtag
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            Else
                If comparestruct5.oem = Nothing Then
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Protokollfehler, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct5 = Nothing
                    oem_rsm = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                Else
                    Helper.CCoreHelper.Info(My.Resources.Strings.Str_Hardware_unterschiedlich, 1500, Color.LightPink)
                    btn_restore_clickevent = False
                    comparestruct5 = Nothing
                    oem_rsm = Nothing
                    TreeView1.Enabled = True
                    Exit Sub
                End If
            End If
            comparestruct5 = Nothing
            oem_rsm = Nothing
        End If
        ' Reached after each successful Send, and also when the Tag matched none of the five reply
        ' types. For a child, the whole parent subtree is removed; for a root, the node itself.
        ' Nodes whose text starts with XML stay in the tree.
        If Not IsNothing(TreeView1.SelectedNode) Then
            If Not IsNothing(TreeView1.SelectedNode.Parent) Then
                If Not TreeView1.SelectedNode.Parent.Text.StartsWith("XML") Then
                    TreeView1.SelectedNode.Parent.Remove()
                End If
            Else
                If Not TreeView1.SelectedNode.Text.StartsWith("XML") Then
                    TreeView1.SelectedNode.Remove()
                End If
            End If
        End If
        TreeView1.Enabled = True
        ' Cleared as on each failure exit, so another restore needs btn_restore_clickevent set to
        ' True again.
        btn_restore_clickevent = False
        daw_XML = Nothing
        dimm_XML = Nothing
        WS_XML = Nothing
        DALDAREL_XML = Nothing
    End Sub

    ''' <summary>
    ''' Returns at once while messagelock is positive. Takes LocalIP from the ArtReply on the
    ''' device's root node, asks for confirmation and runs Run_Timesync. It then paints the root
    ''' DarkRed, which makes Btn_Restore_Click report the device as not online until its color is
    ''' Black again.
    ''' </summary>
    Private Sub ToolStripMenuItemTimesync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nodeselected As Boolean = False
        Dim localIP As Net.IPAddress
        If messagelock > 0 Then Exit Sub
        ' Compares the selected node's Index, its position among its own siblings, with each root
        ' index. A null selection throws NullReferenceException, which is caught and treated as no
        ' selection. A child whose index is below the root count also passes. With no root nodes
        ' the loop never runs and nodeselected stays False.
        For c As Short = 0 To TreeView1.Nodes.Count - 1 Step 1
            Try
                If TreeView1.SelectedNode.Index = c Then nodeselected = True : Exit For
            Catch ex As NullReferenceException
                Helper.CCoreHelper.DebugPrint("NullReferenceException 0x10121: " + ex.ToString)
                nodeselected = False
                Exit For
            Catch ex As Exception
                Helper.CCoreHelper.DebugPrint("Exception 0x10122: " + ex.ToString)
                nodeselected = False
                Exit For
            End Try
        Next
        If nodeselected = False Then
            Helper.CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt + "!!", 1000, Color.LightPink)
            ' Toggling TopMost brings the form to the front after the message without leaving it
            ' on top.
            Me.TopMost = True
            Me.TopMost = False
            nodeselected = False
            Exit Sub
        End If
        ' The root's Tag, which is the parent's for a child selection, must be an ArtReply or
        ' DirectCast throws; its LocalIP goes to Run_Timesync.
        If Not TreeView1.SelectedNode.Parent Is Nothing Then
            localIP = DirectCast(TreeView1.SelectedNode.Parent.Tag, Protocol.ArtReply).LocalIP
        Else
            localIP = DirectCast(TreeView1.SelectedNode.Tag, Protocol.ArtReply).LocalIP
        End If
        ' Only an Ok answer runs the sync; StrNode_IP is passed both to Ackn and to Run_Timesync.
        If Helper.CCoreHelper.Ackn(My.Resources.Strings.Str_Soll_fuer_das_ausgewaehlte_Geraet_jetzt_die_Zeit_synchronisiert_werden, StrNode_IP, False, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Run_Timesync(StrNode_IP, localIP)
            TreeView1.Enabled = False
            ' DarkRed is not Black, so the restore handler's online check now rejects this device.
            If Not TreeView1.SelectedNode.Parent Is Nothing Then
                TreeView1.SelectedNode.Parent.ForeColor = Color.DarkRed
            Else
                TreeView1.SelectedNode.ForeColor = Color.DarkRed
            End If
            TreeView1.Enabled = True
        End If
        ' The selection, Picture1 and PropertyGrid1 are cleared whether or not the user confirmed.
        TreeView1.SelectedNode = Nothing
        Picture1.Visible = False
        PropertyGrid1.SelectedObject = Nothing
        nodeselected = False
    End Sub

    ''' <summary>
    ''' Each change of the selected entry re-runs Init_Statepanel with True.
    ''' </summary>
    Private Sub Dev_Choice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dev_Choice.SelectedIndexChanged
        Init_Statepanel(True)
    End Sub

    Private Sub Dev_Choice_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dev_Choice.TextChanged
        ' Text changes trigger a refresh through AktualisierenToolStripMenuItem_Click only while
        ' choiceevent is True; otherwise they do nothing here.
        If choiceevent = True Then
            AktualisierenToolStripMenuItem_Click(sender, e)
        End If
    End Sub

End Class
