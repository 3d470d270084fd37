<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ComponentModel.Editor(GetType(RMMergeTypeEditor), GetType(Drawing.Design.UITypeEditor))> _
Partial Class RMMergeEditor
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
    Me.SuspendLayout()
    '
    'CheckedListBox1
    '
    Me.CheckedListBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.CheckedListBox1.CheckOnClick = True
    Me.CheckedListBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.CheckedListBox1.FormattingEnabled = True
    Me.CheckedListBox1.HorizontalScrollbar = True
    Me.CheckedListBox1.IntegralHeight = False
    Me.CheckedListBox1.Location = New System.Drawing.Point(0, 0)
    Me.CheckedListBox1.Margin = New System.Windows.Forms.Padding(0)
    Me.CheckedListBox1.Name = "CheckedListBox1"
    Me.CheckedListBox1.Size = New System.Drawing.Size(150, 150)
    Me.CheckedListBox1.TabIndex = 0
    '
    'RMMergeEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.CheckedListBox1)
    Me.Name = "RMMergeEditor"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox

End Class
