<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIgnoreList
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label

    Friend WithEvents lv1 As System.Windows.Forms.ListView
    Friend WithEvents chMac As System.Windows.Forms.ColumnHeader
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteAll As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMsg = New System.Windows.Forms.Label
        Me.lv1 = New System.Windows.Forms.ListView
        Me.chMac = New System.Windows.Forms.ColumnHeader
        Me.chName = New System.Windows.Forms.ColumnHeader
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdDeleteAll = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblMsg.Location = New System.Drawing.Point(16, 16)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(467, 56)
        Me.lblMsg.TabIndex = 6
        Me.lblMsg.Text = "Any device that is listed here will be ignored during a scan."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lv1
        '
        Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMac, Me.chName})
        Me.lv1.FullRowSelect = True
        Me.lv1.HideSelection = False
        Me.lv1.Location = New System.Drawing.Point(16, 88)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(467, 216)
        Me.lv1.TabIndex = 0
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'chMac
        '
        Me.chMac.Text = "Mac Number"
        Me.chMac.Width = 230
        '
        'chName
        '
        Me.chName.Text = "Name"
        Me.chName.Width = 233
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(212, 320)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdDeleteAll
        '
        Me.cmdDeleteAll.Location = New System.Drawing.Point(300, 320)
        Me.cmdDeleteAll.Name = "cmdDeleteAll"
        Me.cmdDeleteAll.TabIndex = 4
        Me.cmdDeleteAll.Text = "Delete A&ll"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(388, 320)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(36, 320)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "&Add"
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(124, 320)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Edit"
        '
        'frmIgnoreList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 359)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdDeleteAll)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.lblMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIgnoreList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ignore List"
        Me.ResumeLayout(False)

    End Sub

End Class
