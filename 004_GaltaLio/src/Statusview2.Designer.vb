<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Statusview2
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TLP_Basis = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_BasisLinks = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_Combo = New System.Windows.Forms.TableLayoutPanel
        Me.portbox = New System.Windows.Forms.ComboBox
        Me.TLP_Ports = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_TempBasis = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_MGParams = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_MGParams_links = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_MGParams_rechts = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_Temp = New System.Windows.Forms.TableLayoutPanel
        Me.TLP_TempOben = New System.Windows.Forms.TableLayoutPanel
        Me.MaxLabel = New System.Windows.Forms.Label
        Me.Templabel = New System.Windows.Forms.Label
        Me.MinLabel = New System.Windows.Forms.Label
        Me.TLP_TempUnten = New System.Windows.Forms.TableLayoutPanel
        Me.TimeLabel = New System.Windows.Forms.Label
        Me.cb_logdat = New System.Windows.Forms.CheckBox
        Me.TLP_Diagramm = New System.Windows.Forms.TableLayoutPanel
        Me.zeige_an = New System.Windows.Forms.Timer(Me.components)
        Me.jetzt = New System.Windows.Forms.Timer(Me.components)
        Me.zeige_status_an = New System.Windows.Forms.Timer(Me.components)
        Me.TLP_Basis.SuspendLayout()
        Me.TLP_BasisLinks.SuspendLayout()
        Me.TLP_Combo.SuspendLayout()
        Me.TLP_TempBasis.SuspendLayout()
        Me.TLP_MGParams.SuspendLayout()
        Me.TLP_Temp.SuspendLayout()
        Me.TLP_TempOben.SuspendLayout()
        Me.TLP_TempUnten.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLP_Basis
        '
        Me.TLP_Basis.ColumnCount = 2
        Me.TLP_Basis.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.4!))
        Me.TLP_Basis.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 66.6!))
        Me.TLP_Basis.Controls.Add(Me.TLP_BasisLinks, 0, 0)
        Me.TLP_Basis.Controls.Add(Me.TLP_TempBasis, 1, 0)
        Me.TLP_Basis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Basis.Location = New System.Drawing.Point(0, 0)
        Me.TLP_Basis.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Basis.Name = "TLP_Basis"
        Me.TLP_Basis.RowCount = 1
        Me.TLP_Basis.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_Basis.Size = New System.Drawing.Size(784, 531)
        Me.TLP_Basis.TabIndex = 0
        '
        'TLP_BasisLinks
        '
        Me.TLP_BasisLinks.ColumnCount = 1
        Me.TLP_BasisLinks.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_BasisLinks.Controls.Add(Me.TLP_Combo, 0, 0)
        Me.TLP_BasisLinks.Controls.Add(Me.TLP_Ports, 0, 1)
        Me.TLP_BasisLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_BasisLinks.Location = New System.Drawing.Point(0, 0)
        Me.TLP_BasisLinks.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_BasisLinks.Name = "TLP_BasisLinks"
        Me.TLP_BasisLinks.RowCount = 2
        Me.TLP_BasisLinks.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.0!))
        Me.TLP_BasisLinks.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 94.0!))
        Me.TLP_BasisLinks.Size = New System.Drawing.Size(261, 531)
        Me.TLP_BasisLinks.TabIndex = 0
        '
        'TLP_Combo
        '
        Me.TLP_Combo.ColumnCount = 1
        Me.TLP_Combo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Combo.Controls.Add(Me.portbox, 0, 0)
        Me.TLP_Combo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Combo.Location = New System.Drawing.Point(0, 0)
        Me.TLP_Combo.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Combo.Name = "TLP_Combo"
        Me.TLP_Combo.RowCount = 1
        Me.TLP_Combo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Combo.Size = New System.Drawing.Size(261, 31)
        Me.TLP_Combo.TabIndex = 0
        '
        'portbox
        '
        Me.portbox.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.portbox.FormattingEnabled = True
        Me.portbox.Location = New System.Drawing.Point(3, 3)
        Me.portbox.Name = "portbox"
        Me.portbox.Size = New System.Drawing.Size(251, 24)
        Me.portbox.TabIndex = 0
        '
        'TLP_Ports
        '
        Me.TLP_Ports.ColumnCount = 1
        Me.TLP_Ports.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Ports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Ports.Location = New System.Drawing.Point(0, 31)
        Me.TLP_Ports.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Ports.Name = "TLP_Ports"
        Me.TLP_Ports.RowCount = 1
        Me.TLP_Ports.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Ports.Size = New System.Drawing.Size(261, 500)
        Me.TLP_Ports.TabIndex = 1
        '
        'TLP_TempBasis
        '
        Me.TLP_TempBasis.ColumnCount = 1
        Me.TLP_TempBasis.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_TempBasis.Controls.Add(Me.TLP_MGParams, 0, 1)
        Me.TLP_TempBasis.Controls.Add(Me.TLP_Temp, 0, 0)
        Me.TLP_TempBasis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_TempBasis.Location = New System.Drawing.Point(261, 0)
        Me.TLP_TempBasis.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_TempBasis.Name = "TLP_TempBasis"
        Me.TLP_TempBasis.RowCount = 2
        Me.TLP_TempBasis.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 230.0!))
        Me.TLP_TempBasis.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_TempBasis.Size = New System.Drawing.Size(523, 531)
        Me.TLP_TempBasis.TabIndex = 1
        '
        'TLP_MGParams
        '
        Me.TLP_MGParams.ColumnCount = 2
        Me.TLP_MGParams.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_MGParams.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_MGParams.Controls.Add(Me.TLP_MGParams_links, 0, 0)
        Me.TLP_MGParams.Controls.Add(Me.TLP_MGParams_rechts, 1, 0)
        Me.TLP_MGParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_MGParams.Location = New System.Drawing.Point(0, 230)
        Me.TLP_MGParams.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_MGParams.Name = "TLP_MGParams"
        Me.TLP_MGParams.RowCount = 1
        Me.TLP_MGParams.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_MGParams.Size = New System.Drawing.Size(523, 301)
        Me.TLP_MGParams.TabIndex = 0
        '
        'TLP_MGParams_links
        '
        Me.TLP_MGParams_links.ColumnCount = 1
        Me.TLP_MGParams_links.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_MGParams_links.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_MGParams_links.Location = New System.Drawing.Point(0, 0)
        Me.TLP_MGParams_links.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_MGParams_links.Name = "TLP_MGParams_links"
        Me.TLP_MGParams_links.RowCount = 1
        Me.TLP_MGParams_links.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_MGParams_links.Size = New System.Drawing.Size(261, 301)
        Me.TLP_MGParams_links.TabIndex = 0
        '
        'TLP_MGParams_rechts
        '
        Me.TLP_MGParams_rechts.ColumnCount = 1
        Me.TLP_MGParams_rechts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_MGParams_rechts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_MGParams_rechts.Location = New System.Drawing.Point(261, 0)
        Me.TLP_MGParams_rechts.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_MGParams_rechts.Name = "TLP_MGParams_rechts"
        Me.TLP_MGParams_rechts.RowCount = 1
        Me.TLP_MGParams_rechts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_MGParams_rechts.Size = New System.Drawing.Size(262, 301)
        Me.TLP_MGParams_rechts.TabIndex = 1
        '
        'TLP_Temp
        '
        Me.TLP_Temp.ColumnCount = 1
        Me.TLP_Temp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_Temp.Controls.Add(Me.TLP_TempOben, 0, 0)
        Me.TLP_Temp.Controls.Add(Me.TLP_TempUnten, 0, 2)
        Me.TLP_Temp.Controls.Add(Me.TLP_Diagramm, 0, 1)
        Me.TLP_Temp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Temp.Location = New System.Drawing.Point(0, 0)
        Me.TLP_Temp.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Temp.Name = "TLP_Temp"
        Me.TLP_Temp.RowCount = 3
        Me.TLP_Temp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Temp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 168.0!))
        Me.TLP_Temp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Temp.Size = New System.Drawing.Size(523, 230)
        Me.TLP_Temp.TabIndex = 1
        '
        'TLP_TempOben
        '
        Me.TLP_TempOben.ColumnCount = 3
        Me.TLP_TempOben.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TLP_TempOben.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TLP_TempOben.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.4!))
        Me.TLP_TempOben.Controls.Add(Me.MaxLabel, 2, 0)
        Me.TLP_TempOben.Controls.Add(Me.Templabel, 0, 0)
        Me.TLP_TempOben.Controls.Add(Me.MinLabel, 1, 0)
        Me.TLP_TempOben.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_TempOben.Location = New System.Drawing.Point(0, 0)
        Me.TLP_TempOben.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_TempOben.Name = "TLP_TempOben"
        Me.TLP_TempOben.RowCount = 1
        Me.TLP_TempOben.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_TempOben.Size = New System.Drawing.Size(523, 31)
        Me.TLP_TempOben.TabIndex = 0
        '
        'MaxLabel
        '
        Me.MaxLabel.AutoSize = True
        Me.MaxLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaxLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxLabel.Location = New System.Drawing.Point(353, 5)
        Me.MaxLabel.Margin = New System.Windows.Forms.Padding(5)
        Me.MaxLabel.Name = "MaxLabel"
        Me.MaxLabel.Size = New System.Drawing.Size(165, 21)
        Me.MaxLabel.TabIndex = 2
        Me.MaxLabel.Text = "Max:"
        '
        'Templabel
        '
        Me.Templabel.AutoSize = True
        Me.Templabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Templabel.Font = New System.Drawing.Font("Times New Roman", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Templabel.Location = New System.Drawing.Point(5, 5)
        Me.Templabel.Margin = New System.Windows.Forms.Padding(5)
        Me.Templabel.Name = "Templabel"
        Me.Templabel.Size = New System.Drawing.Size(164, 21)
        Me.Templabel.TabIndex = 0
        Me.Templabel.Text = "50°C"
        '
        'MinLabel
        '
        Me.MinLabel.AutoSize = True
        Me.MinLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MinLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinLabel.Location = New System.Drawing.Point(179, 5)
        Me.MinLabel.Margin = New System.Windows.Forms.Padding(5)
        Me.MinLabel.Name = "MinLabel"
        Me.MinLabel.Size = New System.Drawing.Size(164, 21)
        Me.MinLabel.TabIndex = 1
        Me.MinLabel.Text = "Min:"
        '
        'TLP_TempUnten
        '
        Me.TLP_TempUnten.ColumnCount = 2
        Me.TLP_TempUnten.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TLP_TempUnten.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TLP_TempUnten.Controls.Add(Me.TimeLabel, 0, 0)
        Me.TLP_TempUnten.Controls.Add(Me.cb_logdat, 1, 0)
        Me.TLP_TempUnten.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_TempUnten.Location = New System.Drawing.Point(0, 199)
        Me.TLP_TempUnten.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_TempUnten.Name = "TLP_TempUnten"
        Me.TLP_TempUnten.RowCount = 1
        Me.TLP_TempUnten.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_TempUnten.Size = New System.Drawing.Size(523, 31)
        Me.TLP_TempUnten.TabIndex = 1
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeLabel.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(5, 5)
        Me.TimeLabel.Margin = New System.Windows.Forms.Padding(5)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(408, 21)
        Me.TimeLabel.TabIndex = 0
        Me.TimeLabel.Text = "00:00:00,0"
        '
        'cb_logdat
        '
        Me.cb_logdat.AutoSize = True
        Me.cb_logdat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cb_logdat.Location = New System.Drawing.Point(418, 0)
        Me.cb_logdat.Margin = New System.Windows.Forms.Padding(0)
        Me.cb_logdat.Name = "cb_logdat"
        Me.cb_logdat.Size = New System.Drawing.Size(105, 31)
        Me.cb_logdat.TabIndex = 1
        Me.cb_logdat.Text = "Logdatei"
        Me.cb_logdat.UseVisualStyleBackColor = True
        '
        'TLP_Diagramm
        '
        Me.TLP_Diagramm.ColumnCount = 1
        Me.TLP_Diagramm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Diagramm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Diagramm.Location = New System.Drawing.Point(0, 31)
        Me.TLP_Diagramm.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Diagramm.Name = "TLP_Diagramm"
        Me.TLP_Diagramm.RowCount = 1
        Me.TLP_Diagramm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TLP_Diagramm.Size = New System.Drawing.Size(523, 168)
        Me.TLP_Diagramm.TabIndex = 2
        '
        'zeige_an
        '
        Me.zeige_an.Enabled = True
        Me.zeige_an.Interval = 3000
        '
        'jetzt
        '
        Me.jetzt.Enabled = True
        '
        'zeige_status_an
        '
        Me.zeige_status_an.Enabled = True
        Me.zeige_status_an.Interval = 500
        '
        'Statusview2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 531)
        Me.Controls.Add(Me.TLP_Basis)
        Me.Name = "Statusview2"
        Me.Text = "Statusübersicht"
        Me.TLP_Basis.ResumeLayout(False)
        Me.TLP_BasisLinks.ResumeLayout(False)
        Me.TLP_Combo.ResumeLayout(False)
        Me.TLP_TempBasis.ResumeLayout(False)
        Me.TLP_MGParams.ResumeLayout(False)
        Me.TLP_Temp.ResumeLayout(False)
        Me.TLP_TempOben.ResumeLayout(False)
        Me.TLP_TempOben.PerformLayout()
        Me.TLP_TempUnten.ResumeLayout(False)
        Me.TLP_TempUnten.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TLP_Basis As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_BasisLinks As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_TempBasis As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_MGParams As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents zeige_an As System.Windows.Forms.Timer
    Friend WithEvents portbox As System.Windows.Forms.ComboBox
    Friend WithEvents TLP_Temp As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_TempOben As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Templabel As System.Windows.Forms.Label
    Friend WithEvents TLP_TempUnten As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_Diagramm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents MinLabel As System.Windows.Forms.Label
    Friend WithEvents MaxLabel As System.Windows.Forms.Label
    Friend WithEvents cb_logdat As System.Windows.Forms.CheckBox
    Friend WithEvents jetzt As System.Windows.Forms.Timer
    Friend WithEvents TLP_Combo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_Ports As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents zeige_status_an As System.Windows.Forms.Timer
    Friend WithEvents TLP_MGParams_links As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TLP_MGParams_rechts As System.Windows.Forms.TableLayoutPanel
End Class
