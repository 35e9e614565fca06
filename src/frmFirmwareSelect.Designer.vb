<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFirmwareSelect
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFirmwareSelect))
		Me.OFD1 = New System.Windows.Forms.OpenFileDialog
		Me.GroupBoxFile = New System.Windows.Forms.GroupBox
		Me.lblFileMsg = New System.Windows.Forms.Label
		Me.cmdBrowse = New System.Windows.Forms.Button
		Me.txtFile = New System.Windows.Forms.TextBox
		Me.GroupBoxDevices = New System.Windows.Forms.GroupBox
		Me.cmdProgramDevice = New System.Windows.Forms.Button
		Me.cmdNone = New System.Windows.Forms.Button
		Me.cmdAll = New System.Windows.Forms.Button
		Me.lblDevicesMsg = New System.Windows.Forms.Label
		Me.lv1 = New System.Windows.Forms.ListView
		Me.chName = New System.Windows.Forms.ColumnHeader
		Me.chMac = New System.Windows.Forms.ColumnHeader
		Me.chType = New System.Windows.Forms.ColumnHeader
		Me.chRev = New System.Windows.Forms.ColumnHeader
		Me.GroupBoxIP = New System.Windows.Forms.GroupBox
		Me.cmdProgramIP = New System.Windows.Forms.Button
		Me.txtIP = New System.Windows.Forms.TextBox
		Me.lblIPMsg = New System.Windows.Forms.Label
		Me.cmdClose = New System.Windows.Forms.Button
		Me.GroupBoxFile.SuspendLayout()
		Me.GroupBoxDevices.SuspendLayout()
		Me.GroupBoxIP.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBoxFile
		'
		Me.GroupBoxFile.Controls.Add(Me.lblFileMsg)
		Me.GroupBoxFile.Controls.Add(Me.cmdBrowse)
		Me.GroupBoxFile.Controls.Add(Me.txtFile)
		Me.GroupBoxFile.Location = New System.Drawing.Point(13, 8)
		Me.GroupBoxFile.Name = "GroupBoxFile"
		Me.GroupBoxFile.Size = New System.Drawing.Size(536, 96)
		Me.GroupBoxFile.TabIndex = 0
		Me.GroupBoxFile.TabStop = False
		'
		'lblFileMsg
		'
		Me.lblFileMsg.Location = New System.Drawing.Point(16, 16)
		Me.lblFileMsg.Name = "lblFileMsg"
		Me.lblFileMsg.Size = New System.Drawing.Size(504, 32)
		Me.lblFileMsg.TabIndex = 2
		Me.lblFileMsg.Text = "Select the file that contains the firmware that will be used:"
		Me.lblFileMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cmdBrowse
		'
		Me.cmdBrowse.Image = CType(resources.GetObject("cmdBrowse.Image"), System.Drawing.Image)
		Me.cmdBrowse.Location = New System.Drawing.Point(494, 51)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.Size = New System.Drawing.Size(30, 30)
		Me.cmdBrowse.TabIndex = 1
		'
		'txtFile
		'
		Me.txtFile.Location = New System.Drawing.Point(16, 56)
		Me.txtFile.Name = "txtFile"
		Me.txtFile.Size = New System.Drawing.Size(472, 20)
		Me.txtFile.TabIndex = 0
		Me.txtFile.Text = ""
		'
		'GroupBoxDevices
		'
		Me.GroupBoxDevices.Controls.Add(Me.cmdProgramDevice)
		Me.GroupBoxDevices.Controls.Add(Me.cmdNone)
		Me.GroupBoxDevices.Controls.Add(Me.cmdAll)
		Me.GroupBoxDevices.Controls.Add(Me.lblDevicesMsg)
		Me.GroupBoxDevices.Controls.Add(Me.lv1)
		Me.GroupBoxDevices.Location = New System.Drawing.Point(13, 112)
		Me.GroupBoxDevices.Name = "GroupBoxDevices"
		Me.GroupBoxDevices.Size = New System.Drawing.Size(536, 240)
		Me.GroupBoxDevices.TabIndex = 1
		Me.GroupBoxDevices.TabStop = False
		'
		'cmdProgramDevice
		'
		Me.cmdProgramDevice.Location = New System.Drawing.Point(320, 56)
		Me.cmdProgramDevice.Name = "cmdProgramDevice"
		Me.cmdProgramDevice.TabIndex = 3
		Me.cmdProgramDevice.Text = "&Program"
		'
		'cmdNone
		'
		Me.cmdNone.Location = New System.Drawing.Point(232, 56)
		Me.cmdNone.Name = "cmdNone"
		Me.cmdNone.TabIndex = 1
		Me.cmdNone.Text = "&None"
		'
		'cmdAll
		'
		Me.cmdAll.Location = New System.Drawing.Point(144, 56)
		Me.cmdAll.Name = "cmdAll"
		Me.cmdAll.TabIndex = 0
		Me.cmdAll.Text = "&All"
		'
		'lblDevicesMsg
		'
		Me.lblDevicesMsg.Location = New System.Drawing.Point(16, 16)
		Me.lblDevicesMsg.Name = "lblDevicesMsg"
		Me.lblDevicesMsg.Size = New System.Drawing.Size(504, 32)
		Me.lblDevicesMsg.TabIndex = 4
		Me.lblDevicesMsg.Text = "Select all available devices that should be programmed with this firmware:"
		Me.lblDevicesMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lv1
		'
		Me.lv1.CheckBoxes = True
		Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chName, Me.chMac, Me.chType, Me.chRev})
		Me.lv1.FullRowSelect = True
		Me.lv1.Location = New System.Drawing.Point(16, 96)
		Me.lv1.Name = "lv1"
		Me.lv1.Size = New System.Drawing.Size(504, 128)
		Me.lv1.TabIndex = 2
		Me.lv1.View = System.Windows.Forms.View.Details
		'
		'chName
		'
		Me.chName.Text = "Name"
		Me.chName.Width = 176
		'
		'chMac
		'
		Me.chMac.Text = "Mac Number"
		Me.chMac.Width = 134
		'
		'chType
		'
		Me.chType.Text = "Type"
		Me.chType.Width = 112
		'
		'chRev
		'
		Me.chRev.Text = "Revision"
		Me.chRev.Width = 78
		'
		'GroupBoxIP
		'
		Me.GroupBoxIP.Controls.Add(Me.cmdProgramIP)
		Me.GroupBoxIP.Controls.Add(Me.txtIP)
		Me.GroupBoxIP.Controls.Add(Me.lblIPMsg)
		Me.GroupBoxIP.Location = New System.Drawing.Point(13, 360)
		Me.GroupBoxIP.Name = "GroupBoxIP"
		Me.GroupBoxIP.Size = New System.Drawing.Size(536, 112)
		Me.GroupBoxIP.TabIndex = 2
		Me.GroupBoxIP.TabStop = False
		'
		'cmdProgramIP
		'
		Me.cmdProgramIP.Location = New System.Drawing.Point(440, 72)
		Me.cmdProgramIP.Name = "cmdProgramIP"
		Me.cmdProgramIP.TabIndex = 1
		Me.cmdProgramIP.Text = "P&rogram"
		'
		'txtIP
		'
		Me.txtIP.Location = New System.Drawing.Point(16, 72)
		Me.txtIP.MaxLength = 15
		Me.txtIP.Name = "txtIP"
		Me.txtIP.Size = New System.Drawing.Size(416, 20)
		Me.txtIP.TabIndex = 0
		Me.txtIP.Text = ""
		'
		'lblIPMsg
		'
		Me.lblIPMsg.Location = New System.Drawing.Point(16, 16)
		Me.lblIPMsg.Name = "lblIPMsg"
		Me.lblIPMsg.Size = New System.Drawing.Size(504, 40)
		Me.lblIPMsg.TabIndex = 2
		Me.lblIPMsg.Text = "If the device you want to program is not available, but you know its IP address, " & _
		"you may enter it below and program the single device."
		Me.lblIPMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'cmdClose
		'
		Me.cmdClose.Location = New System.Drawing.Point(244, 488)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.TabIndex = 3
		Me.cmdClose.Text = "&Close"
		'
		'frmFirmwareSelect
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(562, 527)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.GroupBoxIP)
		Me.Controls.Add(Me.GroupBoxDevices)
		Me.Controls.Add(Me.GroupBoxFile)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFirmwareSelect"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Program Firmware"
		Me.GroupBoxFile.ResumeLayout(False)
		Me.GroupBoxDevices.ResumeLayout(False)
		Me.GroupBoxIP.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Friend WithEvents txtFile As System.Windows.Forms.TextBox
	Friend WithEvents cmdBrowse As System.Windows.Forms.Button
	Friend WithEvents GroupBoxFile As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBoxDevices As System.Windows.Forms.GroupBox
	Friend WithEvents lv1 As System.Windows.Forms.ListView
	Friend WithEvents lblFileMsg As System.Windows.Forms.Label
	Friend WithEvents lblDevicesMsg As System.Windows.Forms.Label
	Friend WithEvents GroupBoxIP As System.Windows.Forms.GroupBox
	Friend WithEvents lblIPMsg As System.Windows.Forms.Label
	Friend WithEvents txtIP As System.Windows.Forms.TextBox
	Friend WithEvents cmdClose As System.Windows.Forms.Button
	Friend WithEvents cmdAll As System.Windows.Forms.Button
	Friend WithEvents cmdNone As System.Windows.Forms.Button
	Friend WithEvents chName As System.Windows.Forms.ColumnHeader
	Friend WithEvents chMac As System.Windows.Forms.ColumnHeader
	Friend WithEvents chType As System.Windows.Forms.ColumnHeader
	Friend WithEvents chRev As System.Windows.Forms.ColumnHeader
	Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents cmdProgramDevice As System.Windows.Forms.Button
	Friend WithEvents cmdProgramIP As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.

#End Region 
End Class
