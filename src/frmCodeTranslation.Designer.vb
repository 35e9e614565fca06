Partial Class frmCodeTranslation
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblConflicts = New System.Windows.Forms.Label
        Me.lvConflicts = New System.Windows.Forms.ListView
        Me.ColumnConfBox = New System.Windows.Forms.ColumnHeader
        Me.ColumnConfDest = New System.Windows.Forms.ColumnHeader
        Me.lblDest = New System.Windows.Forms.Label
        Me.txtDialCode = New System.Windows.Forms.TextBox
        Me.lblDialCode = New System.Windows.Forms.Label
        Me.cmdDeleteAll = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.lvCodes = New System.Windows.Forms.ListView
        Me.ColumnDialCode = New System.Windows.Forms.ColumnHeader
        Me.ColumnDest = New System.Windows.Forms.ColumnHeader
        Me.txtDest = New System.Windows.Forms.TextBox
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.SuspendLayout()
        '
        'lblConflicts
        '
        Me.lblConflicts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConflicts.ForeColor = System.Drawing.Color.Firebrick
        Me.lblConflicts.Location = New System.Drawing.Point(16, 256)
        Me.lblConflicts.Name = "lblConflicts"
        Me.lblConflicts.Size = New System.Drawing.Size(464, 40)
        Me.lblConflicts.TabIndex = 12
        Me.lblConflicts.Text = "The following conflicting values for this entry were found.  Please select or ent" & _
            "er the values that should be used to resolve the conflicts."
        Me.lblConflicts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvConflicts
        '
        Me.lvConflicts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnConfBox, Me.ColumnConfDest})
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
        'ColumnConfDest
        '
        Me.ColumnConfDest.Text = "Destination"
        Me.ColumnConfDest.Width = 228
        '
        'lblDest
        '
        Me.lblDest.Location = New System.Drawing.Point(248, 20)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(80, 16)
        Me.lblDest.TabIndex = 11
        Me.lblDest.Text = "Destination:"
        Me.lblDest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'lvCodes
        '
        Me.lvCodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnDialCode, Me.ColumnDest})
        Me.lvCodes.FullRowSelect = True
        Me.lvCodes.HideSelection = False
        Me.ErrorProvider1.SetIconAlignment(Me.lvCodes, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.ErrorProvider1.SetIconPadding(Me.lvCodes, 2)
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
        'ColumnDest
        '
        Me.ColumnDest.Text = "Destination"
        Me.ColumnDest.Width = 227
        '
        'txtDest
        '
        Me.txtDest.Location = New System.Drawing.Point(339, 18)
        Me.txtDest.MaxLength = 11
        Me.txtDest.Name = "txtDest"
        Me.txtDest.Size = New System.Drawing.Size(143, 20)
        Me.txtDest.TabIndex = 1
        Me.txtDest.Text = ""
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
        'ErrorProvider1
        '
        Me.ErrorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider1.ContainerControl = Me
        '
        'frmCodeTranslation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 463)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.txtDest)
        Me.Controls.Add(Me.txtDialCode)
        Me.Controls.Add(Me.lblConflicts)
        Me.Controls.Add(Me.lvConflicts)
        Me.Controls.Add(Me.lblDest)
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
        Me.Name = "frmCodeTranslation"
        Me.ShowInTaskbar = False
        Me.Text = "Code Translation"
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents cmdDeleteAll As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdUpdate As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Friend WithEvents lblConflicts As System.Windows.Forms.Label
	Friend WithEvents lvConflicts As System.Windows.Forms.ListView
	Friend WithEvents ColumnConfBox As System.Windows.Forms.ColumnHeader
	Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
	Friend WithEvents lblDialCode As System.Windows.Forms.Label
	Friend WithEvents lvCodes As System.Windows.Forms.ListView
	Friend WithEvents ColumnDialCode As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnConfDest As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnDest As System.Windows.Forms.ColumnHeader
	Friend WithEvents lblDest As System.Windows.Forms.Label
	Friend WithEvents txtDest As System.Windows.Forms.TextBox
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
#End Region
End Class
