Imports VIP102Tool.DataItems

Partial Class frmAssignIP
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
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
	Friend WithEvents cboSubnet As System.Windows.Forms.ComboBox
	Friend WithEvents lblMask As System.Windows.Forms.Label
	Friend WithEvents lblGateway As System.Windows.Forms.Label
	Friend WithEvents cmdStop As System.Windows.Forms.Button
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdAll As System.Windows.Forms.Button
	Friend WithEvents cmdNone As System.Windows.Forms.Button
	Friend WithEvents cmdAssign As System.Windows.Forms.Button
	Friend WithEvents lblMsg As System.Windows.Forms.Label
	Friend WithEvents gbSubnet As System.Windows.Forms.GroupBox
	Friend WithEvents PanelMsg As System.Windows.Forms.Panel
	Friend WithEvents cmdEdit As System.Windows.Forms.Button
	Friend WithEvents cmdContinue As System.Windows.Forms.Button
	Friend WithEvents lv1 As System.Windows.Forms.ListView
	Friend WithEvents chMac As System.Windows.Forms.ColumnHeader
	Friend WithEvents chName As System.Windows.Forms.ColumnHeader
	Friend WithEvents chCurrAddr As System.Windows.Forms.ColumnHeader
	Friend WithEvents chAssignAddr As System.Windows.Forms.ColumnHeader
	Friend WithEvents TimerFlash As System.Windows.Forms.Timer
	Friend WithEvents cmdNew As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.gbSubnet = New System.Windows.Forms.GroupBox
		Me.cmdNew = New System.Windows.Forms.Button
		Me.cmdEdit = New System.Windows.Forms.Button
		Me.lblGateway = New System.Windows.Forms.Label
		Me.lblMask = New System.Windows.Forms.Label
		Me.cboSubnet = New System.Windows.Forms.ComboBox
		Me.cmdStop = New System.Windows.Forms.Button
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdAll = New System.Windows.Forms.Button
		Me.cmdNone = New System.Windows.Forms.Button
		Me.cmdAssign = New System.Windows.Forms.Button
		Me.PanelMsg = New System.Windows.Forms.Panel
		Me.lblMsg = New System.Windows.Forms.Label
		Me.lv1 = New System.Windows.Forms.ListView
		Me.chMac = New System.Windows.Forms.ColumnHeader
		Me.chName = New System.Windows.Forms.ColumnHeader
		Me.chCurrAddr = New System.Windows.Forms.ColumnHeader
		Me.chAssignAddr = New System.Windows.Forms.ColumnHeader
		Me.cmdContinue = New System.Windows.Forms.Button
		Me.TimerFlash = New System.Windows.Forms.Timer(Me.components)
		Me.gbSubnet.SuspendLayout()
		Me.PanelMsg.SuspendLayout()
		Me.SuspendLayout()
		'
		'gbSubnet
		'
		Me.gbSubnet.Controls.Add(Me.cmdNew)
		Me.gbSubnet.Controls.Add(Me.cmdEdit)
		Me.gbSubnet.Controls.Add(Me.lblGateway)
		Me.gbSubnet.Controls.Add(Me.lblMask)
		Me.gbSubnet.Controls.Add(Me.cboSubnet)
		Me.gbSubnet.Location = New System.Drawing.Point(13, 16)
		Me.gbSubnet.Name = "gbSubnet"
		Me.gbSubnet.Size = New System.Drawing.Size(568, 96)
		Me.gbSubnet.TabIndex = 0
		Me.gbSubnet.TabStop = False
		Me.gbSubnet.Text = "Subnet to Assign IP Addresses From"
		'
		'cmdNew
		'
		Me.cmdNew.Location = New System.Drawing.Point(96, 56)
		Me.cmdNew.Name = "cmdNew"
		Me.cmdNew.TabIndex = 1
		Me.cmdNew.Text = "Ne&w"
		'
		'cmdEdit
		'
		Me.cmdEdit.Location = New System.Drawing.Point(192, 56)
		Me.cmdEdit.Name = "cmdEdit"
		Me.cmdEdit.TabIndex = 2
		Me.cmdEdit.Text = "&Edit"
		'
		'lblGateway
		'
		Me.lblGateway.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblGateway.Location = New System.Drawing.Point(360, 56)
		Me.lblGateway.Name = "lblGateway"
		Me.lblGateway.Size = New System.Drawing.Size(192, 24)
		Me.lblGateway.TabIndex = 4
		Me.lblGateway.Text = "Gateway:"
		Me.lblGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblMask
		'
		Me.lblMask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblMask.Location = New System.Drawing.Point(360, 24)
		Me.lblMask.Name = "lblMask"
		Me.lblMask.Size = New System.Drawing.Size(192, 24)
		Me.lblMask.TabIndex = 3
		Me.lblMask.Text = "Mask:"
		Me.lblMask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cboSubnet
		'
		Me.cboSubnet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSubnet.Location = New System.Drawing.Point(24, 26)
		Me.cboSubnet.Name = "cboSubnet"
		Me.cboSubnet.Size = New System.Drawing.Size(312, 21)
		Me.cboSubnet.TabIndex = 0
		'
		'cmdStop
		'
		Me.cmdStop.Location = New System.Drawing.Point(382, 400)
		Me.cmdStop.Name = "cmdStop"
		Me.cmdStop.TabIndex = 5
		Me.cmdStop.Text = "&Stop"
		Me.cmdStop.Visible = False
		'
		'cmdClose
		'
		Me.cmdClose.Location = New System.Drawing.Point(466, 400)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.TabIndex = 7
		Me.cmdClose.Text = "&Close"
		'
		'cmdAll
		'
		Me.cmdAll.Location = New System.Drawing.Point(54, 400)
		Me.cmdAll.Name = "cmdAll"
		Me.cmdAll.TabIndex = 2
		Me.cmdAll.Text = "A&ll"
		'
		'cmdNone
		'
		Me.cmdNone.Location = New System.Drawing.Point(142, 400)
		Me.cmdNone.Name = "cmdNone"
		Me.cmdNone.TabIndex = 3
		Me.cmdNone.Text = "&None"
		'
		'cmdAssign
		'
		Me.cmdAssign.Location = New System.Drawing.Point(382, 400)
		Me.cmdAssign.Name = "cmdAssign"
		Me.cmdAssign.TabIndex = 4
		Me.cmdAssign.Text = "&Assign"
		'
		'PanelMsg
		'
		Me.PanelMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelMsg.Controls.Add(Me.lblMsg)
		Me.PanelMsg.Location = New System.Drawing.Point(13, 16)
		Me.PanelMsg.Name = "PanelMsg"
		Me.PanelMsg.Size = New System.Drawing.Size(568, 96)
		Me.PanelMsg.TabIndex = 8
		Me.PanelMsg.Visible = False
		'
		'lblMsg
		'
		Me.lblMsg.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblMsg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMsg.ForeColor = System.Drawing.Color.RoyalBlue
		Me.lblMsg.Location = New System.Drawing.Point(0, 0)
		Me.lblMsg.Name = "lblMsg"
		Me.lblMsg.Size = New System.Drawing.Size(564, 92)
		Me.lblMsg.TabIndex = 0
		Me.lblMsg.Text = "Assigning IP addresses to selected devices.  Please wait..."
		Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lv1
		'
		Me.lv1.CheckBoxes = True
		Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMac, Me.chName, Me.chCurrAddr, Me.chAssignAddr})
		Me.lv1.FullRowSelect = True
		Me.lv1.Location = New System.Drawing.Point(13, 128)
		Me.lv1.Name = "lv1"
		Me.lv1.Size = New System.Drawing.Size(568, 256)
		Me.lv1.TabIndex = 1
		Me.lv1.View = System.Windows.Forms.View.Details
		'
		'chMac
		'
		Me.chMac.Text = "Mac Number"
		Me.chMac.Width = 148
		'
		'chName
		'
		Me.chName.Text = "Name"
		Me.chName.Width = 170
		'
		'chCurrAddr
		'
		Me.chCurrAddr.Text = "Current Address"
		Me.chCurrAddr.Width = 119
		'
		'chAssignAddr
		'
		Me.chAssignAddr.Text = "Assigned Address"
		Me.chAssignAddr.Width = 127
		'
		'cmdContinue
		'
		Me.cmdContinue.Location = New System.Drawing.Point(382, 400)
		Me.cmdContinue.Name = "cmdContinue"
		Me.cmdContinue.TabIndex = 6
		Me.cmdContinue.Text = "C&ontinue"
		Me.cmdContinue.Visible = False
		'
		'TimerFlash
		'
		Me.TimerFlash.Interval = 3000
		'
		'frmAssignIP
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(594, 439)
		Me.Controls.Add(Me.cmdAll)
		Me.Controls.Add(Me.cmdNone)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.lv1)
		Me.Controls.Add(Me.gbSubnet)
		Me.Controls.Add(Me.PanelMsg)
		Me.Controls.Add(Me.cmdAssign)
		Me.Controls.Add(Me.cmdStop)
		Me.Controls.Add(Me.cmdContinue)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAssignIP"
		Me.ShowInTaskbar = False
		Me.Text = "Assign IP Addresses"
		Me.gbSubnet.ResumeLayout(False)
		Me.PanelMsg.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
