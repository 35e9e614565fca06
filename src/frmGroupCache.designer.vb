<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroupCache
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Friend WithEvents ColumnPriority As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnDialCode As System.Windows.Forms.ColumnHeader
	Public WithEvents cmdDeleteAll As System.Windows.Forms.Button
	Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
	Friend WithEvents lblPriority As System.Windows.Forms.Label
	Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
	Friend WithEvents lblDialCode As System.Windows.Forms.Label
	Friend WithEvents lvConflicts As System.Windows.Forms.ListView
	Friend WithEvents ColumnConfBox As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnConfPriority As System.Windows.Forms.ColumnHeader
	Friend WithEvents lblConflicts As System.Windows.Forms.Label
	Public WithEvents cmdUpdate As System.Windows.Forms.Button
	Friend WithEvents lvCodes As System.Windows.Forms.ListView
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.lvCodes = New System.Windows.Forms.ListView
		Me.ColumnDialCode = New System.Windows.Forms.ColumnHeader
		Me.ColumnPriority = New System.Windows.Forms.ColumnHeader
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdAdd = New System.Windows.Forms.Button
		Me.cmdUpdate = New System.Windows.Forms.Button
		Me.cmdDelete = New System.Windows.Forms.Button
		Me.cmdDeleteAll = New System.Windows.Forms.Button
		Me.cboPriority = New System.Windows.Forms.ComboBox
		Me.lblPriority = New System.Windows.Forms.Label
		Me.txtDialCode = New System.Windows.Forms.TextBox
		Me.lblDialCode = New System.Windows.Forms.Label
		Me.lvConflicts = New System.Windows.Forms.ListView
		Me.ColumnConfBox = New System.Windows.Forms.ColumnHeader
		Me.ColumnConfPriority = New System.Windows.Forms.ColumnHeader
		Me.lblConflicts = New System.Windows.Forms.Label
		Me.cmdSelect = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'lvCodes
		'
		Me.lvCodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnDialCode, Me.ColumnPriority})
		Me.lvCodes.FullRowSelect = True
		Me.lvCodes.HideSelection = False
		Me.lvCodes.Location = New System.Drawing.Point(18, 56)
		Me.lvCodes.MultiSelect = False
		Me.lvCodes.Name = "lvCodes"
		Me.lvCodes.Size = New System.Drawing.Size(464, 192)
		Me.lvCodes.TabIndex = 3
		Me.lvCodes.View = System.Windows.Forms.View.Details
		'
		'ColumnDialCode
		'
		Me.ColumnDialCode.Text = "Dial Code"
		Me.ColumnDialCode.Width = 232
		'
		'ColumnPriority
		'
		Me.ColumnPriority.Text = "Priority"
		Me.ColumnPriority.Width = 227
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(496, 224)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(73, 25)
		Me.cmdClose.TabIndex = 7
		Me.cmdClose.Text = "&Close"
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Location = New System.Drawing.Point(497, 16)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(73, 25)
		Me.cmdAdd.TabIndex = 2
		Me.cmdAdd.Text = "&Add"
		'
		'cmdUpdate
		'
		Me.cmdUpdate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUpdate.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUpdate.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUpdate.Location = New System.Drawing.Point(497, 56)
		Me.cmdUpdate.Name = "cmdUpdate"
		Me.cmdUpdate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUpdate.Size = New System.Drawing.Size(73, 25)
		Me.cmdUpdate.TabIndex = 4
		Me.cmdUpdate.Text = "&Update"
		'
		'cmdDelete
		'
		Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDelete.Location = New System.Drawing.Point(497, 96)
		Me.cmdDelete.Name = "cmdDelete"
		Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDelete.Size = New System.Drawing.Size(73, 25)
		Me.cmdDelete.TabIndex = 5
		Me.cmdDelete.Text = "&Delete"
		'
		'cmdDeleteAll
		'
		Me.cmdDeleteAll.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDeleteAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDeleteAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDeleteAll.Location = New System.Drawing.Point(497, 136)
		Me.cmdDeleteAll.Name = "cmdDeleteAll"
		Me.cmdDeleteAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDeleteAll.Size = New System.Drawing.Size(73, 25)
		Me.cmdDeleteAll.TabIndex = 6
		Me.cmdDeleteAll.Text = "Delete A&ll"
		'
		'cboPriority
		'
		Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPriority.Location = New System.Drawing.Point(320, 18)
		Me.cboPriority.Name = "cboPriority"
		Me.cboPriority.Size = New System.Drawing.Size(160, 21)
		Me.cboPriority.TabIndex = 1
		'
		'lblPriority
		'
		Me.lblPriority.Location = New System.Drawing.Point(256, 20)
		Me.lblPriority.Name = "lblPriority"
		Me.lblPriority.Size = New System.Drawing.Size(56, 16)
		Me.lblPriority.TabIndex = 11
		Me.lblPriority.Text = "Priority:"
		Me.lblPriority.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtDialCode
		'
		Me.txtDialCode.Location = New System.Drawing.Point(97, 18)
		Me.txtDialCode.MaxLength = 11
		Me.txtDialCode.Name = "txtDialCode"
		Me.txtDialCode.Size = New System.Drawing.Size(143, 20)
		Me.txtDialCode.TabIndex = 0
		Me.txtDialCode.Text = ""
		'
		'lblDialCode
		'
		Me.lblDialCode.Location = New System.Drawing.Point(17, 18)
		Me.lblDialCode.Name = "lblDialCode"
		Me.lblDialCode.Size = New System.Drawing.Size(71, 20)
		Me.lblDialCode.TabIndex = 10
		Me.lblDialCode.Text = "Dial Code:"
		Me.lblDialCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lvConflicts
		'
		Me.lvConflicts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnConfBox, Me.ColumnConfPriority})
		Me.lvConflicts.FullRowSelect = True
		Me.lvConflicts.HideSelection = False
		Me.lvConflicts.Location = New System.Drawing.Point(16, 304)
		Me.lvConflicts.MultiSelect = False
		Me.lvConflicts.Name = "lvConflicts"
		Me.lvConflicts.Size = New System.Drawing.Size(464, 144)
		Me.lvConflicts.TabIndex = 8
		Me.lvConflicts.View = System.Windows.Forms.View.Details
		'
		'ColumnConfBox
		'
		Me.ColumnConfBox.Text = "Device"
		Me.ColumnConfBox.Width = 232
		'
		'ColumnConfPriority
		'
		Me.ColumnConfPriority.Text = "Priority"
		Me.ColumnConfPriority.Width = 228
		'
		'lblConflicts
		'
		Me.lblConflicts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblConflicts.ForeColor = System.Drawing.Color.Firebrick
		Me.lblConflicts.Location = New System.Drawing.Point(16, 256)
		Me.lblConflicts.Name = "lblConflicts"
		Me.lblConflicts.Size = New System.Drawing.Size(464, 40)
		Me.lblConflicts.TabIndex = 12
		Me.lblConflicts.Text = "The following conflicting values for this group were found.  Please select or ent" & _
		"er the values that should be used to resolve the conflicts."
		Me.lblConflicts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cmdSelect
		'
		Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSelect.Location = New System.Drawing.Point(496, 352)
		Me.cmdSelect.Name = "cmdSelect"
		Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSelect.Size = New System.Drawing.Size(73, 25)
		Me.cmdSelect.TabIndex = 9
		Me.cmdSelect.Text = "&Select"
		'
		'frmGroupCache
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(586, 463)
		Me.Controls.Add(Me.cmdSelect)
		Me.Controls.Add(Me.lblConflicts)
		Me.Controls.Add(Me.lvConflicts)
		Me.Controls.Add(Me.cboPriority)
		Me.Controls.Add(Me.lblPriority)
		Me.Controls.Add(Me.txtDialCode)
		Me.Controls.Add(Me.lblDialCode)
		Me.Controls.Add(Me.cmdDeleteAll)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdAdd)
		Me.Controls.Add(Me.cmdUpdate)
		Me.Controls.Add(Me.cmdDelete)
		Me.Controls.Add(Me.lvCodes)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmGroupCache"
		Me.ShowInTaskbar = False
		Me.Text = "Audio Groups"
		Me.ResumeLayout(False)

	End Sub
End Class
