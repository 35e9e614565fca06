Option Strict Off
Option Explicit On
Partial Class frmCIDRinging
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        IgnoreClicks = False
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblConflicts As System.Windows.Forms.Label
    Friend WithEvents lvConflicts As System.Windows.Forms.ListView
    Friend WithEvents ColumnConfBox As System.Windows.Forms.ColumnHeader
    Public WithEvents cmdDeleteAll As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdUpdate As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Friend WithEvents lvCodes As System.Windows.Forms.ListView
	Friend WithEvents txtDest As System.Windows.Forms.TextBox
	Friend WithEvents lblDest As System.Windows.Forms.Label
	Friend WithEvents txtFromMin As System.Windows.Forms.TextBox
	Friend WithEvents lblFromMin As System.Windows.Forms.Label
	Friend WithEvents txtFromMax As System.Windows.Forms.TextBox
    Friend WithEvents lblFromMax As System.Windows.Forms.Label
    Friend WithEvents ColumnFromMin As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnFromMax As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnDest As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnConfDest As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblRangeMsg As System.Windows.Forms.Label
    Public WithEvents cmdSelect As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtDest = New System.Windows.Forms.TextBox
        Me.txtFromMin = New System.Windows.Forms.TextBox
        Me.lblConflicts = New System.Windows.Forms.Label
        Me.lvConflicts = New System.Windows.Forms.ListView
        Me.ColumnConfBox = New System.Windows.Forms.ColumnHeader
        Me.ColumnConfDest = New System.Windows.Forms.ColumnHeader
        Me.lblDest = New System.Windows.Forms.Label
        Me.lblFromMin = New System.Windows.Forms.Label
        Me.cmdDeleteAll = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.lvCodes = New System.Windows.Forms.ListView
        Me.ColumnFromMin = New System.Windows.Forms.ColumnHeader
        Me.ColumnFromMax = New System.Windows.Forms.ColumnHeader
        Me.ColumnDest = New System.Windows.Forms.ColumnHeader
        Me.txtFromMax = New System.Windows.Forms.TextBox
        Me.lblFromMax = New System.Windows.Forms.Label
        Me.lblRangeMsg = New System.Windows.Forms.Label
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtDest
        '
        Me.txtDest.Location = New System.Drawing.Point(336, 48)
        Me.txtDest.MaxLength = 11
        Me.txtDest.Name = "txtDest"
        Me.txtDest.Size = New System.Drawing.Size(143, 20)
        Me.txtDest.TabIndex = 2
        Me.txtDest.Text = ""
        '
        'txtFromMin
        '
        Me.txtFromMin.Location = New System.Drawing.Point(97, 18)
        Me.txtFromMin.MaxLength = 12
        Me.txtFromMin.Name = "txtFromMin"
        Me.txtFromMin.Size = New System.Drawing.Size(135, 20)
        Me.txtFromMin.TabIndex = 0
        Me.txtFromMin.Text = ""
        '
        'lblConflicts
        '
        Me.lblConflicts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConflicts.ForeColor = System.Drawing.Color.Firebrick
        Me.lblConflicts.Location = New System.Drawing.Point(16, 256)
        Me.lblConflicts.Name = "lblConflicts"
        Me.lblConflicts.Size = New System.Drawing.Size(464, 40)
        Me.lblConflicts.TabIndex = 15
        Me.lblConflicts.Text = "The following conflicting values for this range were found.  Please select or ent" & _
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
        Me.lvConflicts.TabIndex = 9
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
        Me.lblDest.Location = New System.Drawing.Point(248, 50)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(80, 16)
        Me.lblDest.TabIndex = 14
        Me.lblDest.Text = "Destination:"
        Me.lblDest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFromMin
        '
        Me.lblFromMin.Location = New System.Drawing.Point(17, 18)
        Me.lblFromMin.Name = "lblFromMin"
        Me.lblFromMin.Size = New System.Drawing.Size(71, 20)
        Me.lblFromMin.TabIndex = 11
        Me.lblFromMin.Text = "From Min:"
        Me.lblFromMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.cmdDeleteAll.TabIndex = 7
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
        Me.cmdClose.TabIndex = 8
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
        Me.cmdAdd.TabIndex = 3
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
        Me.cmdUpdate.TabIndex = 5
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
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "&Delete"
        '
        'lvCodes
        '
        Me.lvCodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnFromMin, Me.ColumnFromMax, Me.ColumnDest})
        Me.lvCodes.FullRowSelect = True
        Me.lvCodes.HideSelection = False
        Me.lvCodes.Location = New System.Drawing.Point(18, 88)
        Me.lvCodes.MultiSelect = False
        Me.lvCodes.Name = "lvCodes"
        Me.lvCodes.Size = New System.Drawing.Size(464, 160)
        Me.lvCodes.TabIndex = 4
        Me.lvCodes.View = System.Windows.Forms.View.Details
        '
        'ColumnFromMin
        '
        Me.ColumnFromMin.Text = "From Min"
        Me.ColumnFromMin.Width = 154
        '
        'ColumnFromMax
        '
        Me.ColumnFromMax.Text = "From Max"
        Me.ColumnFromMax.Width = 154
        '
        'ColumnDest
        '
        Me.ColumnDest.Text = "Destination"
        Me.ColumnDest.Width = 152
        '
        'txtFromMax
        '
        Me.txtFromMax.Location = New System.Drawing.Point(97, 48)
        Me.txtFromMax.MaxLength = 12
        Me.txtFromMax.Name = "txtFromMax"
        Me.txtFromMax.Size = New System.Drawing.Size(135, 20)
        Me.txtFromMax.TabIndex = 1
        Me.txtFromMax.Text = ""
        '
        'lblFromMax
        '
        Me.lblFromMax.Location = New System.Drawing.Point(17, 48)
        Me.lblFromMax.Name = "lblFromMax"
        Me.lblFromMax.Size = New System.Drawing.Size(71, 20)
        Me.lblFromMax.TabIndex = 13
        Me.lblFromMax.Text = "From Max:"
        Me.lblFromMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRangeMsg
        '
        Me.lblRangeMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRangeMsg.Location = New System.Drawing.Point(248, 20)
        Me.lblRangeMsg.Name = "lblRangeMsg"
        Me.lblRangeMsg.Size = New System.Drawing.Size(232, 16)
        Me.lblRangeMsg.TabIndex = 12
        Me.lblRangeMsg.Text = "Format for ranges = xxx-xxx-xxxx"
        Me.lblRangeMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.cmdSelect.TabIndex = 10
        Me.cmdSelect.Text = "&Select"
        '
        'frmCIDRinging
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 463)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.lblRangeMsg)
        Me.Controls.Add(Me.txtFromMax)
        Me.Controls.Add(Me.txtDest)
        Me.Controls.Add(Me.txtFromMin)
        Me.Controls.Add(Me.lblFromMax)
        Me.Controls.Add(Me.lblConflicts)
        Me.Controls.Add(Me.lvConflicts)
        Me.Controls.Add(Me.lblDest)
        Me.Controls.Add(Me.lblFromMin)
        Me.Controls.Add(Me.cmdDeleteAll)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.lvCodes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCIDRinging"
        Me.ShowInTaskbar = False
        Me.Text = "CID Ringing"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
