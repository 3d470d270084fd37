Imports GaltaLio.Protocol


Partial Public Class Mainform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Masterport with second argument "6": all four ports are RDM outputs and none are inputs. The
    ''' label and Tag arguments match the 2in2out handler, so the two entries differ only in their
    ''' port settings.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport1_4out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        ' Checked before anything touches TreeView1, so a repeated click leaves the tree
        ' unchanged. The node already created in the declaration above is simply dropped.
        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        ' The parent's ArtReply and the child's DALDARELReply are built from the same two
        ' arguments. Keep both in step when adding or changing a model.
        tnd.Tag = New ArtReply(&H851, "6")
        ' The cast relies on the ArtReply stored one line above. Shortname repeats the name that
        ' follows the padded "XML-Datei" prefix in the label, so change the two together.
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        ' The With block below writes into this object, so this assignment has to stay ahead of
        ' it.
        tnd2.Tag = New DALDARELReply(&H851, "6")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            ' In the four-port layouts each port is used in one direction only: where an input is
            ' 1 the matching output is 0, and the reverse.
            .DMX_Input_1.valDMXInProp.Config = 0 'kein In
            .DMX_Input_2.valDMXInProp.Config = 0 'kein In
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        ' The child is attached before the top node enters TreeView1, so the view receives the
        ' finished subtree in a single Add.
        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "6": ports 1 and 2 are RDM inputs, ports 3 and 4 are RDM outputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport1_2in2out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "6")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "6")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_2.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "13": all four ports are RDM inputs and none are outputs. Its label and Shortname
    ''' read "Masterport" without the "DALDAREL" prefix that the other Masterport handlers use.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport2_4in_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "13")
        CType(tnd.Tag, ArtReply).Shortname = "Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "13")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_4.valDMXInProp.Config = 1 'In mit RDM

            .DMX_Output_1.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_2.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_3.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_4.valDMX_Outputs.Config = 0 'kein Out

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "13": all four ports are RDM outputs and none are inputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport2_4out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "13")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "13")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 0 'Kein In, kein RDM
            .DMX_Input_2.valDMXInProp.Config = 0 'Kein In, kein RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'Kein In, kein RDM
            .DMX_Input_4.valDMXInProp.Config = 0 'Kein In, kein RDM

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "13": ports 1 and 2 are RDM inputs, ports 3 and 4 are RDM outputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport2_2in2out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "13")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "13")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'Kein In, kein RDM
            .DMX_Input_4.valDMXInProp.Config = 0 'Kein In, kein RDM

            .DMX_Output_1.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_2.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "14": all four ports are RDM inputs and none are outputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport3_4in_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "14")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "14")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_4.valDMXInProp.Config = 1 'In mit RDM

            .DMX_Output_1.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_2.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_3.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_4.valDMX_Outputs.Config = 0 'kein Out

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "14": all four ports are RDM outputs and none are inputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport3_4out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "14")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "14")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 0 'kein In
            .DMX_Input_2.valDMXInProp.Config = 0 'kein In
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' Masterport "14": ports 1 and 2 are RDM inputs, ports 3 and 4 are RDM outputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Masterport3_2in2out_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL Masterport"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H851, "14")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL Masterport"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H851, "14")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_2.valDMX_Outputs.Config = 0 'kein Out
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterGate with &amp;H472 and "1": an eight-port layout, and the only handlers here that set
    ''' ports 5 to 8.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Mastergate_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterGate"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H472, "1")
        CType(tnd.Tag, ArtReply).Shortname = "MasterGate"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H472, "1")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            ' Unlike the four-port models, ports 1 and 2 are configured both as RDM inputs and as
            ' RDM outputs. Ports 3 to 8 have no input.
            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In
            .DMX_Input_5.valDMXInProp.Config = 0 'kein In
            .DMX_Input_6.valDMXInProp.Config = 0 'kein In
            .DMX_Input_7.valDMXInProp.Config = 0 'kein In
            .DMX_Input_8.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM
            ' Value 2 appears only here: outputs 5 to 8 run without RDM. The +4 handler sets the
            ' same ports to 1.
            .DMX_Output_5.valDMX_Outputs.Config = 2 'Out ohne RDM
            .DMX_Output_6.valDMX_Outputs.Config = 2 'Out ohne RDM
            .DMX_Output_7.valDMX_Outputs.Config = 2 'Out ohne RDM
            .DMX_Output_8.valDMX_Outputs.Config = 2 'Out ohne RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterGate +4: same Tag arguments as the MasterGate handler. It differs only in its label
    ''' and in outputs 5 to 8, which run with RDM.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_MastergateP4_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterGate +4"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H472, "1")
        CType(tnd.Tag, ArtReply).Shortname = "MasterGate +4"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H472, "1")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_2.valDMXInProp.Config = 1 'In mit RDM
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In
            .DMX_Input_5.valDMXInProp.Config = 0 'kein In
            .DMX_Input_6.valDMXInProp.Config = 0 'kein In
            .DMX_Input_7.valDMXInProp.Config = 0 'kein In
            .DMX_Input_8.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_5.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_6.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_7.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_8.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterGate 2 with &amp;H472 and "4": no port values are written, so the DALDARELReply keeps
    ''' whatever its constructor sets. A second child carries the MPRM parameters.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_Mastergate2_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          DALDAREL MasterGate 2"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H472, "4")
        CType(tnd.Tag, ArtReply).Shortname = "DALDAREL MasterGate 2"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon

        'DALDAREL spezifische Eigenschaften
        tnd2.Tag = New DALDARELReply(&H472, 4)

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        'MPRM Daten
        tnd2 = New TreeNode
        ' tnd2 is reused for the second child. The first child stays in tnd.Nodes, because Add
        ' already holds a reference to that node.
        tnd2.Text = My.Resources.Strings.Str_MPRMparameter_props
        tnd2.ForeColor = Drawing.Color.Maroon

        ' Gets the same two leading arguments as the other Tags in this entry. The third argument
        ' is &H10 here and 1 in the MasterPortRM handler.
        tnd2.Tag = New LSSMPRMReply(&H472, 4, &H10)

        ' Added after the DALDAREL child, so the MPRM node is always the second child of this
        ' entry.
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterPort PSU with &amp;H852 and "6": all four ports are RDM outputs and none are inputs.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_MasterportPSU_Typ1_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterPort PSU"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H852, "6")
        CType(tnd.Tag, ArtReply).Shortname = "MasterPort PSU"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H852, "6")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 0 'kein In
            .DMX_Input_2.valDMXInProp.Config = 0 'kein In
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterPort2 PSU with &amp;H852 and "13": four RDM outputs. The label matches the Typ3
    ''' handler, so only the Tag's second argument tells the two entries apart.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_MasterportPSU_Typ2_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterPort2 PSU"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H852, "13")
        CType(tnd.Tag, ArtReply).Shortname = "MasterPort2 PSU"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H852, "13")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 0 'kein In
            .DMX_Input_2.valDMXInProp.Config = 0 'kein In
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub

    ''' <summary>
    ''' MasterPort2 PSU with &amp;H852 and "14": four RDM outputs, same label as Typ2.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_MasterportPSU_Typ3_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterPort2 PSU"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&H852, "14")
        CType(tnd.Tag, ArtReply).Shortname = "MasterPort2 PSU"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&H852, "14")

        'DALDAREL spezifische Eigenschaften
        With CType(tnd2.Tag, DALDARELReply)

            .DMX_Input_1.valDMXInProp.Config = 0 'kein In
            .DMX_Input_2.valDMXInProp.Config = 0 'kein In
            .DMX_Input_3.valDMXInProp.Config = 0 'kein In
            .DMX_Input_4.valDMXInProp.Config = 0 'kein In

            .DMX_Output_1.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_2.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_3.valDMX_Outputs.Config = 1 'Out mit RDM
            .DMX_Output_4.valDMX_Outputs.Config = 1 'Out mit RDM

        End With

        'fertigen Child Node vorbereiten und TopLevel Node hinzufügen
        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)

    End Sub

    ''' <summary>
    ''' MasterPortRM with &amp;HF40 and "2": no port values are written. Like MasterGate 2, it gets
    ''' a DALDAREL child followed by an MPRM child.
    ''' </summary>
    Private Sub btn_neue_Parameterdatei_MasterPortRM_Click(sender As System.Object, e As System.EventArgs)
        Dim tnd As New System.Windows.Forms.TreeNode
        Dim tnd2 As System.Windows.Forms.TreeNode

        If clicked2 Then Exit Sub
        clicked2 = True

        'neuer Knoten mit Standardparametern ohne gesendete Artnetpakete
        tnd.Text = "XML-Datei          MasterPortRM"
        tnd.ForeColor = Drawing.Color.DarkGreen
        tnd.Tag = New ArtReply(&HF40, "2")
        CType(tnd.Tag, ArtReply).Shortname = "MasterPortRM"

        'Child Node erzeugen, um DALDAREL spezifische Parameter zu aktivieren
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_Erweiterte_DALDAREL_Device_Features
        tnd2.ForeColor = Drawing.Color.Maroon
        tnd2.Tag = New DALDARELReply(&HF40, 2)

        ' Must be added before tnd2 is reassigned below. After that, the local variable no longer
        ' refers to this node.
        tnd.Nodes.Add(tnd2)

        'MPRM Daten
        tnd2 = New TreeNode
        tnd2.Text = My.Resources.Strings.Str_MPRMparameter_props
        tnd2.ForeColor = Drawing.Color.Maroon

        tnd2.Tag = New LSSMPRMReply(&HF40, 2, 1)

        tnd.Nodes.Add(tnd2)

        TreeView1.Nodes.Add(tnd)
    End Sub


End Class
