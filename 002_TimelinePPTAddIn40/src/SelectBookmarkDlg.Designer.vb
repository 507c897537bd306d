Partial Class SelectBookmarkDlg
#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents cboBookmarkList As System.Windows.Forms.ComboBox
    Public WithEvents rdoSelectPlayList As System.Windows.Forms.RadioButton
    Public WithEvents rdoSelectBookmark As System.Windows.Forms.RadioButton
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents InsertButton As System.Windows.Forms.Button
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cboBookmarkList = New System.Windows.Forms.ComboBox()
        Me.rdoSelectPlayList = New System.Windows.Forms.RadioButton()
        Me.rdoSelectBookmark = New System.Windows.Forms.RadioButton()
        Me.InsertButton = New System.Windows.Forms.Button()
        Me.CancelButton_Renamed = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cboBookmarkList
        '
        Me.cboBookmarkList.BackColor = System.Drawing.SystemColors.Window
        Me.cboBookmarkList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboBookmarkList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBookmarkList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboBookmarkList.Location = New System.Drawing.Point(12, 40)
        Me.cboBookmarkList.Name = "cboBookmarkList"
        Me.cboBookmarkList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboBookmarkList.Size = New System.Drawing.Size(400, 21)
        Me.cboBookmarkList.TabIndex = 1
        '
        'rdoSelectPlayList
        '
        Me.rdoSelectPlayList.BackColor = System.Drawing.SystemColors.Control
        Me.rdoSelectPlayList.Cursor = System.Windows.Forms.Cursors.Default
        Me.rdoSelectPlayList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectPlayList.Location = New System.Drawing.Point(12, 67)
        Me.rdoSelectPlayList.Name = "rdoSelectPlayList"
        Me.rdoSelectPlayList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoSelectPlayList.Size = New System.Drawing.Size(153, 26)
        Me.rdoSelectPlayList.TabIndex = 2
        Me.rdoSelectPlayList.TabStop = True
        Me.rdoSelectPlayList.Text = "Entire Presentation"
        Me.rdoSelectPlayList.UseVisualStyleBackColor = False
        '
        'rdoSelectBookmark
        '
        Me.rdoSelectBookmark.BackColor = System.Drawing.SystemColors.Control
        Me.rdoSelectBookmark.Cursor = System.Windows.Forms.Cursors.Default
        Me.rdoSelectBookmark.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectBookmark.Location = New System.Drawing.Point(12, 17)
        Me.rdoSelectBookmark.Name = "rdoSelectBookmark"
        Me.rdoSelectBookmark.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rdoSelectBookmark.Size = New System.Drawing.Size(89, 17)
        Me.rdoSelectBookmark.TabIndex = 0
        Me.rdoSelectBookmark.TabStop = True
        Me.rdoSelectBookmark.Text = "Single Chart"
        Me.rdoSelectBookmark.UseVisualStyleBackColor = False
        '
        'InsertButton
        '
        Me.InsertButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsertButton.BackColor = System.Drawing.SystemColors.Control
        Me.InsertButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.InsertButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InsertButton.Location = New System.Drawing.Point(244, 135)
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
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(331, 135)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(81, 25)
        Me.CancelButton_Renamed.TabIndex = 4
        Me.CancelButton_Renamed.Text = "Cancel"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'SelectBookmarkDlg
        '
        Me.ClientSize = New System.Drawing.Size(426, 174)
        Me.Controls.Add(Me.cboBookmarkList)
        Me.Controls.Add(Me.rdoSelectPlayList)
        Me.Controls.Add(Me.rdoSelectBookmark)
        Me.Controls.Add(Me.InsertButton)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectBookmarkDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Insert Timeline Chart"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
