<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MergeEnumEditor
	Inherits System.Windows.Forms.UserControl

	'UserControl 重写 Dispose，以清理组件列表。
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

	'Windows 窗体设计器所必需的
	Private components As System.ComponentModel.IContainer

	'注意: 以下过程是 Windows 窗体设计器所必需的
	'可以使用 Windows 窗体设计器修改它。
	'不要使用代码编辑器修改它。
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
		'EnumEditor
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.CheckedListBox1)
		Me.Name = "EnumEditor"
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox

End Class
