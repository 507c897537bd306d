Partial Class SelectChartDlg
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents rdoBarChart As System.Windows.Forms.RadioButton
	Public WithEvents rdoFlagChart As System.Windows.Forms.RadioButton
	Public WithEvents InsertButton As System.Windows.Forms.Button
	Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.rdoBarChart = New System.Windows.Forms.RadioButton()
		Me.rdoFlagChart = New System.Windows.Forms.RadioButton()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.InsertButton = New System.Windows.Forms.Button()
		Me.CancelButton_Renamed = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'rdoBarChart
		'
		Me.rdoBarChart.BackColor = System.Drawing.SystemColors.Control
		Me.rdoBarChart.Cursor = System.Windows.Forms.Cursors.Default
		Me.rdoBarChart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.rdoBarChart.Location = New System.Drawing.Point(46, 61)
		Me.rdoBarChart.Name = "rdoBarChart"
		Me.rdoBarChart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.rdoBarChart.Size = New System.Drawing.Size(145, 17)
		Me.rdoBarChart.TabIndex = 1
		Me.rdoBarChart.TabStop = True
		Me.rdoBarChart.Text = "Bar Chart"
		Me.rdoBarChart.UseVisualStyleBackColor = False
		'
		'rdoFlagChart
		'
		Me.rdoFlagChart.BackColor = System.Drawing.SystemColors.Control
		Me.rdoFlagChart.Cursor = System.Windows.Forms.Cursors.Default
		Me.rdoFlagChart.ForeColor = System.Drawing.SystemColors.ControlText
		Me.rdoFlagChart.Location = New System.Drawing.Point(46, 27)
		Me.rdoFlagChart.Name = "rdoFlagChart"
		Me.rdoFlagChart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.rdoFlagChart.Size = New System.Drawing.Size(145, 17)
		Me.rdoFlagChart.TabIndex = 0
		Me.rdoFlagChart.TabStop = True
		Me.rdoFlagChart.Text = "Flag Chart"
		Me.rdoFlagChart.UseVisualStyleBackColor = False
		'
		'InsertButton
		'
		Me.InsertButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.InsertButton.BackColor = System.Drawing.SystemColors.Control
		Me.InsertButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.InsertButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InsertButton.Location = New System.Drawing.Point(133, 134)
		Me.InsertButton.Name = "InsertButton"
		Me.InsertButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InsertButton.Size = New System.Drawing.Size(81, 25)
		Me.InsertButton.TabIndex = 3
		Me.InsertButton.Text = "Insert"
		Me.InsertButton.UseVisualStyleBackColor = False
		'
		'CancelButton_Renamed
		'
		Me.CancelButton_Renamed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelButton_Renamed.Location = New System.Drawing.Point(46, 134)
		Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
		Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
		Me.CancelButton_Renamed.TabIndex = 2
		Me.CancelButton_Renamed.Text = "Cancel"
		Me.CancelButton_Renamed.UseVisualStyleBackColor = False
		'
		'SelectChartDlg
		'
		Me.ClientSize = New System.Drawing.Size(256, 171)
		Me.Controls.Add(Me.rdoBarChart)
		Me.Controls.Add(Me.rdoFlagChart)
		Me.Controls.Add(Me.InsertButton)
		Me.Controls.Add(Me.CancelButton_Renamed)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SelectChartDlg"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Insert Timeline"
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
