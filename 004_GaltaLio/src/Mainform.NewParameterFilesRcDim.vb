' Builds new, empty parameter-file trees in TreeView1 for a RailController and for DALDAREL
' PowerDim devices, and saves the selected tree. Each new-file handler returns at once if clicked2
' is already set, then sets it, so only one such tree is created until clicked2 is cleared again.
' Each tree has a dark-green root tagged with an ArtReply and maroon child nodes tagged with reply
' objects that carry the same numeric pair. The key handlers ignore input while messagelock is
' above zero. Btn_save_Click picks a save routine from the selected node's tag type and child
' count, then clears btn_save_clickevent.
Imports GaltaLio.Protocol
Imports GaltaLio.Helper

Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    Private Sub btn_neue_Parameterdatei_Railcontroller_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' clicked2 is shared by all four new-file handlers, so after any one of them runs, none of
        ' them runs again until the flag is reset.
        If clicked2 Then
            Return
        End If
        clicked2 = True
        Dim ParameterNode As New TreeNode("XML-Datei          RailController")
            ParameterNode.ForeColor = Color.DarkGreen
            ' The root's text code "3" matches the numeric 3 passed to DALDARELReply below, and
            ' 1139 appears in the ArtReply, the DALDARELReply and the LSSRCReply of this tree.
            ParameterNode.Tag = New ArtReply(1139,"3")
            DirectCast(ParameterNode.Tag,ArtReply).Shortname = "RailController"

            Dim DALDARELNode As New TreeNode(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features)
            DALDARELNode.ForeColor = Color.Maroon
            DALDARELNode.Tag = New DALDARELReply(1139,3)
            ParameterNode.Nodes.Add(DALDARELNode)


            Dim RcDALDARELNode As New TreeNode(My.Resources.Strings.Str_Rangierung_props)
            RcDALDARELNode.ForeColor = Color.Maroon
            RcDALDARELNode.Tag = New LSSRCReply(1139, 2, 1)
            ' RCParameter is built from this child's LSSRCReply tag, and clicked2 keeps a second
            ' click from assigning it again.
            RCParameter = New Protocol.Uebernahme(DirectCast(RcDALDARELNode.Tag,LSSRCReply))
            ParameterNode.Nodes.Add(RcDALDARELNode)

            ' The root is added to the view only after both children are attached.
            TreeView1.Nodes.Add(ParameterNode)
    End Sub
    Private Sub btn_neue_Parameterdatei_Powerdim2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If clicked2 Then
            Return
        End If
        clicked2 = True
        Dim ParameterNode As New TreeNode("XML-Datei          DALDAREL PowerDim")
            ParameterNode.ForeColor = Color.DarkGreen
            ParameterNode.Tag = New ArtReply(1141,"22")
            DirectCast(ParameterNode.Tag,ArtReply).Shortname = "DALDAREL PowerDim"

            Dim DALDARELNode As New TreeNode(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features)
            DALDARELNode.ForeColor = Color.Maroon
            DALDARELNode.Tag = New DALDARELReply(1141,22)
            ParameterNode.Nodes.Add(DALDARELNode)


            Dim DimmerNode As New TreeNode(My.Resources.Strings.Str_Dimmerparameter_props)
            DimmerNode.ForeColor = Color.Maroon
            ' DALDARELDimReply takes OEM.OemDALDARELPowerDim in the first argument where the other
            ' tags take 1141, with the same 22.
            DimmerNode.Tag = New DALDARELDimReply(OEM.OemDALDARELPowerDim,22)
            ParameterNode.Nodes.Add(DimmerNode)
            TreeView1.Nodes.Add(ParameterNode)
    End Sub
    ''' <summary>
    ''' Builds the same tree as the Powerdim2 handler, with the same codes 1141 and 22.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Powerdim3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If clicked2 Then
            Return
        End If
        clicked2 = True
        Dim ParameterNode As New TreeNode("XML-Datei          DALDAREL PowerDim")
            ParameterNode.ForeColor = Color.DarkGreen
            ParameterNode.Tag = New ArtReply(1141,"22")
            DirectCast(ParameterNode.Tag,ArtReply).Shortname = "DALDAREL PowerDim"

            Dim DALDARELNode As New TreeNode(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features)
            DALDARELNode.ForeColor = Color.Maroon
            DALDARELNode.Tag = New DALDARELReply(1141,22)
            ParameterNode.Nodes.Add(DALDARELNode)
            Dim DimmerNode As New TreeNode(My.Resources.Strings.Str_Dimmerparameter_props)
            DimmerNode.ForeColor = Color.Maroon
            DimmerNode.Tag = New DALDARELDimReply(OEM.OemDALDARELPowerDim,22)
            ParameterNode.Nodes.Add(DimmerNode)
            TreeView1.Nodes.Add(ParameterNode)
    End Sub
    ''' <summary>
    ''' Same structure as the other PowerDim handlers, but with code 23 in place of 22.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_PowerdimWM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If clicked2 Then
            Return
        End If
        clicked2 = True
        Dim ParameterNode As New TreeNode("XML-Datei          DALDAREL PowerDim")
        ParameterNode.ForeColor = Color.DarkGreen
        ' Code 23 is used for the ArtReply text, the DALDARELReply and the DALDARELDimReply alike.
        ParameterNode.Tag = New ArtReply(1141,"23")
        DirectCast(ParameterNode.Tag,ArtReply).Shortname = "DALDAREL PowerDim"
        Dim DALDARELNode As New TreeNode(My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features)
        DALDARELNode.ForeColor = Color.Maroon
        DALDARELNode.Tag = New DALDARELReply(1141,23)
        ParameterNode.Nodes.Add(DALDARELNode)


        Dim DimmerNode As New TreeNode(My.Resources.Strings.Str_Dimmerparameter_props)
        DimmerNode.ForeColor = Color.Maroon
        DimmerNode.Tag = New DALDARELDimReply(OEM.OemDALDARELPowerDim,23)
        ParameterNode.Nodes.Add(DimmerNode)
        TreeView1.Nodes.Add(ParameterNode)
    End Sub
    Private Sub tbnews_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' While messagelock is above zero, key presses are ignored; zero or below lets them
        ' through.
        If messagelock > 0 Then
            Return    
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enter acts like a click on Btn_news, with Nothing as the event arguments, then hides
            ' CMenu.
            Btn_news_Click(sender, Nothing)
            CMenu.Visible = false
        End If
    End Sub
    Private Sub tbset_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If messagelock > 0 Then
            Return    
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' In this box Enter only hides CMenu and triggers no other action.
            CMenu.Visible = false
        End If
    End Sub
    Private Sub Btn_save_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' btn_save_clickevent gates saving; it is cleared at the end, so a second click does
        ' nothing until the flag is set again.
        If btn_save_clickevent = False Then Return
        If TreeView1.SelectedNode Is Nothing Then
            CCoreHelper.Info(My.Resources.Strings.Str_Kein_Geraet_ausgewaehlt,2000,Color.LightPink)	
            Return
        End If
        
        If TypeOf TreeView1.SelectedNode.Tag Is ArtReply Then
            ' For an ArtReply root the child count picks the routine: two or more children go to
            ' XMLSave_2, exactly one goes to XMLSave_1, and none goes to XMLSave with the tag. For
            ' example, a RailController tree from above has two children and goes to XMLSave_2.
            If TreeView1.SelectedNode.Nodes.Count > 0 Then
                If TreeView1.SelectedNode.Nodes.Count > 1 Then
                    XMLSave_2(TreeView1.SelectedNode, Nothing)
                Else
                    XMLSave_1(TreeView1.SelectedNode, Nothing)
                End If
            Else
                XMLSave(TreeView1.SelectedNode.Tag, Nothing)
            End If
        Else
            ' Any other tag, such as a child node's reply object, is passed straight to XMLSave.
            XMLSave(TreeView1.SelectedNode.Tag, Nothing)
        End If
        ' This line is reached only after a save call returns; the early return for no selection
        ' leaves the flag set.
        btn_save_clickevent = False
    End Sub
End Class
