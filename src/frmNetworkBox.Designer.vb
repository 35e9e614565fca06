<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNetworkBox
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.chkDHCP = New System.Windows.Forms.CheckBox
		Me.txtGateway = New System.Windows.Forms.TextBox
		Me.txtNetMask = New System.Windows.Forms.TextBox
		Me.txtIPAddr = New System.Windows.Forms.TextBox
		Me.lblGateway = New System.Windows.Forms.Label
		Me.lblNetMask = New System.Windows.Forms.Label
		Me.lblIPAddr = New System.Windows.Forms.Label
		Me.PanelSyslogExt = New System.Windows.Forms.Panel
		Me.chkSendTerminal = New System.Windows.Forms.CheckBox
		Me.lblUnicastPort = New System.Windows.Forms.Label
		Me.lblTTL = New System.Windows.Forms.Label
		Me.txtTTL = New System.Windows.Forms.TextBox
		Me.lblMulticastPort = New System.Windows.Forms.Label
		Me.txtMulticastPort = New System.Windows.Forms.TextBox
		Me.lblMulticastIP = New System.Windows.Forms.Label
		Me.txtMulticastIP = New System.Windows.Forms.TextBox
		Me.chkSendMulticast = New System.Windows.Forms.CheckBox
		Me.lblUnicastIP = New System.Windows.Forms.Label
		Me.txtUnicastIP = New System.Windows.Forms.TextBox
		Me.chkSendUnicast = New System.Windows.Forms.CheckBox
		Me.PanelSyslogNorm = New System.Windows.Forms.Panel
		Me.txtSysLogDIP = New System.Windows.Forms.TextBox
		Me.chkSysLogD = New System.Windows.Forms.CheckBox
		Me.lblSysLogDIP = New System.Windows.Forms.Label
		Me.cmdAdvanced = New System.Windows.Forms.Button
		Me.cmdCopy = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.PanelSyslogExt.SuspendLayout()
		Me.PanelSyslogNorm.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.Location = New System.Drawing.Point(328, 408)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "&Cancel"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.chkDHCP)
		Me.GroupBox1.Controls.Add(Me.txtGateway)
		Me.GroupBox1.Controls.Add(Me.txtNetMask)
		Me.GroupBox1.Controls.Add(Me.txtIPAddr)
		Me.GroupBox1.Controls.Add(Me.lblGateway)
		Me.GroupBox1.Controls.Add(Me.lblNetMask)
		Me.GroupBox1.Controls.Add(Me.lblIPAddr)
		Me.GroupBox1.Controls.Add(Me.PanelSyslogExt)
		Me.GroupBox1.Controls.Add(Me.PanelSyslogNorm)
		Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(384, 376)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		'
		'chkDHCP
		'
		Me.chkDHCP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkDHCP.Location = New System.Drawing.Point(16, 26)
		Me.chkDHCP.Name = "chkDHCP"
		Me.chkDHCP.Size = New System.Drawing.Size(192, 16)
		Me.chkDHCP.TabIndex = 0
		Me.chkDHCP.Text = "Use DHCP:"
		'
		'txtGateway
		'
		Me.txtGateway.Location = New System.Drawing.Point(192, 96)
		Me.txtGateway.MaxLength = 15
		Me.txtGateway.Name = "txtGateway"
		Me.txtGateway.Size = New System.Drawing.Size(176, 20)
		Me.txtGateway.TabIndex = 3
		Me.txtGateway.Text = ""
		'
		'txtNetMask
		'
		Me.txtNetMask.Location = New System.Drawing.Point(192, 72)
		Me.txtNetMask.MaxLength = 15
		Me.txtNetMask.Name = "txtNetMask"
		Me.txtNetMask.Size = New System.Drawing.Size(176, 20)
		Me.txtNetMask.TabIndex = 2
		Me.txtNetMask.Text = ""
		'
		'txtIPAddr
		'
		Me.txtIPAddr.Location = New System.Drawing.Point(192, 48)
		Me.txtIPAddr.MaxLength = 15
		Me.txtIPAddr.Name = "txtIPAddr"
		Me.txtIPAddr.Size = New System.Drawing.Size(176, 20)
		Me.txtIPAddr.TabIndex = 1
		Me.txtIPAddr.Text = ""
		'
		'lblGateway
		'
		Me.lblGateway.Location = New System.Drawing.Point(16, 98)
		Me.lblGateway.Name = "lblGateway"
		Me.lblGateway.Size = New System.Drawing.Size(168, 16)
		Me.lblGateway.TabIndex = 6
		Me.lblGateway.Text = "Gateway IP Address:"
		Me.lblGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblNetMask
		'
		Me.lblNetMask.Location = New System.Drawing.Point(16, 74)
		Me.lblNetMask.Name = "lblNetMask"
		Me.lblNetMask.Size = New System.Drawing.Size(168, 16)
		Me.lblNetMask.TabIndex = 5
		Me.lblNetMask.Text = "Subnet Mask:"
		Me.lblNetMask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblIPAddr
		'
		Me.lblIPAddr.Location = New System.Drawing.Point(16, 50)
		Me.lblIPAddr.Name = "lblIPAddr"
		Me.lblIPAddr.Size = New System.Drawing.Size(168, 16)
		Me.lblIPAddr.TabIndex = 4
		Me.lblIPAddr.Text = "Static IP Address:"
		Me.lblIPAddr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'PanelSyslogExt
		'
		Me.PanelSyslogExt.Controls.Add(Me.chkSendTerminal)
		Me.PanelSyslogExt.Controls.Add(Me.lblUnicastPort)
		Me.PanelSyslogExt.Controls.Add(Me.lblTTL)
		Me.PanelSyslogExt.Controls.Add(Me.txtTTL)
		Me.PanelSyslogExt.Controls.Add(Me.lblMulticastPort)
		Me.PanelSyslogExt.Controls.Add(Me.txtMulticastPort)
		Me.PanelSyslogExt.Controls.Add(Me.lblMulticastIP)
		Me.PanelSyslogExt.Controls.Add(Me.txtMulticastIP)
		Me.PanelSyslogExt.Controls.Add(Me.chkSendMulticast)
		Me.PanelSyslogExt.Controls.Add(Me.lblUnicastIP)
		Me.PanelSyslogExt.Controls.Add(Me.txtUnicastIP)
		Me.PanelSyslogExt.Controls.Add(Me.chkSendUnicast)
		Me.PanelSyslogExt.Location = New System.Drawing.Point(8, 128)
		Me.PanelSyslogExt.Name = "PanelSyslogExt"
		Me.PanelSyslogExt.Size = New System.Drawing.Size(368, 240)
		Me.PanelSyslogExt.TabIndex = 8
		Me.PanelSyslogExt.Visible = False
		'
		'chkSendTerminal
		'
		Me.chkSendTerminal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkSendTerminal.Location = New System.Drawing.Point(8, 208)
		Me.chkSendTerminal.Name = "chkSendTerminal"
		Me.chkSendTerminal.Size = New System.Drawing.Size(192, 16)
		Me.chkSendTerminal.TabIndex = 6
		Me.chkSendTerminal.Text = "Send Syslog to Terminal:"
		'
		'lblUnicastPort
		'
		Me.lblUnicastPort.Location = New System.Drawing.Point(216, 14)
		Me.lblUnicastPort.Name = "lblUnicastPort"
		Me.lblUnicastPort.Size = New System.Drawing.Size(112, 16)
		Me.lblUnicastPort.TabIndex = 7
		Me.lblUnicastPort.Text = "(Port 514)"
		Me.lblUnicastPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblTTL
		'
		Me.lblTTL.Location = New System.Drawing.Point(8, 168)
		Me.lblTTL.Name = "lblTTL"
		Me.lblTTL.Size = New System.Drawing.Size(136, 16)
		Me.lblTTL.TabIndex = 11
		Me.lblTTL.Text = "Time To Live (1-255):"
		Me.lblTTL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtTTL
		'
		Me.txtTTL.Location = New System.Drawing.Point(184, 168)
		Me.txtTTL.MaxLength = 3
		Me.txtTTL.Name = "txtTTL"
		Me.txtTTL.Size = New System.Drawing.Size(176, 20)
		Me.txtTTL.TabIndex = 5
		Me.txtTTL.Text = ""
		'
		'lblMulticastPort
		'
		Me.lblMulticastPort.Location = New System.Drawing.Point(32, 128)
		Me.lblMulticastPort.Name = "lblMulticastPort"
		Me.lblMulticastPort.Size = New System.Drawing.Size(136, 16)
		Me.lblMulticastPort.TabIndex = 10
		Me.lblMulticastPort.Text = "Multicast Port:"
		Me.lblMulticastPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtMulticastPort
		'
		Me.txtMulticastPort.Location = New System.Drawing.Point(184, 128)
		Me.txtMulticastPort.MaxLength = 5
		Me.txtMulticastPort.Name = "txtMulticastPort"
		Me.txtMulticastPort.Size = New System.Drawing.Size(176, 20)
		Me.txtMulticastPort.TabIndex = 4
		Me.txtMulticastPort.Text = ""
		'
		'lblMulticastIP
		'
		Me.lblMulticastIP.Location = New System.Drawing.Point(32, 104)
		Me.lblMulticastIP.Name = "lblMulticastIP"
		Me.lblMulticastIP.Size = New System.Drawing.Size(136, 16)
		Me.lblMulticastIP.TabIndex = 9
		Me.lblMulticastIP.Text = "Multicast Address:"
		Me.lblMulticastIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtMulticastIP
		'
		Me.txtMulticastIP.Location = New System.Drawing.Point(184, 104)
		Me.txtMulticastIP.MaxLength = 15
		Me.txtMulticastIP.Name = "txtMulticastIP"
		Me.txtMulticastIP.Size = New System.Drawing.Size(176, 20)
		Me.txtMulticastIP.TabIndex = 3
		Me.txtMulticastIP.Text = ""
		'
		'chkSendMulticast
		'
		Me.chkSendMulticast.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkSendMulticast.Location = New System.Drawing.Point(8, 80)
		Me.chkSendMulticast.Name = "chkSendMulticast"
		Me.chkSendMulticast.Size = New System.Drawing.Size(192, 16)
		Me.chkSendMulticast.TabIndex = 2
		Me.chkSendMulticast.Text = "Send Syslog via Multicast:"
		'
		'lblUnicastIP
		'
		Me.lblUnicastIP.Location = New System.Drawing.Point(32, 42)
		Me.lblUnicastIP.Name = "lblUnicastIP"
		Me.lblUnicastIP.Size = New System.Drawing.Size(136, 16)
		Me.lblUnicastIP.TabIndex = 8
		Me.lblUnicastIP.Text = "Unicast IP Address:"
		Me.lblUnicastIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtUnicastIP
		'
		Me.txtUnicastIP.Location = New System.Drawing.Point(184, 40)
		Me.txtUnicastIP.MaxLength = 15
		Me.txtUnicastIP.Name = "txtUnicastIP"
		Me.txtUnicastIP.Size = New System.Drawing.Size(176, 20)
		Me.txtUnicastIP.TabIndex = 1
		Me.txtUnicastIP.Text = ""
		'
		'chkSendUnicast
		'
		Me.chkSendUnicast.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkSendUnicast.Location = New System.Drawing.Point(8, 14)
		Me.chkSendUnicast.Name = "chkSendUnicast"
		Me.chkSendUnicast.Size = New System.Drawing.Size(192, 16)
		Me.chkSendUnicast.TabIndex = 0
		Me.chkSendUnicast.Text = "Send Syslog via Unicast:"
		'
		'PanelSyslogNorm
		'
		Me.PanelSyslogNorm.Controls.Add(Me.txtSysLogDIP)
		Me.PanelSyslogNorm.Controls.Add(Me.chkSysLogD)
		Me.PanelSyslogNorm.Controls.Add(Me.lblSysLogDIP)
		Me.PanelSyslogNorm.Location = New System.Drawing.Point(8, 128)
		Me.PanelSyslogNorm.Name = "PanelSyslogNorm"
		Me.PanelSyslogNorm.Size = New System.Drawing.Size(368, 72)
		Me.PanelSyslogNorm.TabIndex = 7
		Me.PanelSyslogNorm.Visible = False
		'
		'txtSysLogDIP
		'
		Me.txtSysLogDIP.Location = New System.Drawing.Point(184, 40)
		Me.txtSysLogDIP.MaxLength = 15
		Me.txtSysLogDIP.Name = "txtSysLogDIP"
		Me.txtSysLogDIP.Size = New System.Drawing.Size(176, 20)
		Me.txtSysLogDIP.TabIndex = 1
		Me.txtSysLogDIP.Text = ""
		'
		'chkSysLogD
		'
		Me.chkSysLogD.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkSysLogD.Location = New System.Drawing.Point(8, 14)
		Me.chkSysLogD.Name = "chkSysLogD"
		Me.chkSysLogD.Size = New System.Drawing.Size(192, 16)
		Me.chkSysLogD.TabIndex = 0
		Me.chkSysLogD.Text = "Use Syslog Daemon:"
		'
		'lblSysLogDIP
		'
		Me.lblSysLogDIP.Location = New System.Drawing.Point(8, 42)
		Me.lblSysLogDIP.Name = "lblSysLogDIP"
		Me.lblSysLogDIP.Size = New System.Drawing.Size(168, 16)
		Me.lblSysLogDIP.TabIndex = 2
		Me.lblSysLogDIP.Text = "Syslog Daemon IP Address:"
		Me.lblSysLogDIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cmdAdvanced
		'
		Me.cmdAdvanced.Location = New System.Drawing.Point(16, 408)
		Me.cmdAdvanced.Name = "cmdAdvanced"
		Me.cmdAdvanced.Size = New System.Drawing.Size(96, 23)
		Me.cmdAdvanced.TabIndex = 1
		Me.cmdAdvanced.Text = "&Advanced"
		Me.cmdAdvanced.Visible = False
		'
		'cmdCopy
		'
		Me.cmdCopy.Location = New System.Drawing.Point(248, 408)
		Me.cmdCopy.Name = "cmdCopy"
		Me.cmdCopy.Size = New System.Drawing.Size(72, 24)
		Me.cmdCopy.TabIndex = 2
		Me.cmdCopy.Text = "C&opy"
		'
		'frmNetworkBox
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(416, 448)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdCopy)
		Me.Controls.Add(Me.cmdAdvanced)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmNetworkBox"
		Me.ShowInTaskbar = False
		Me.Text = "frmNetworkBox"
		Me.GroupBox1.ResumeLayout(False)
		Me.PanelSyslogExt.ResumeLayout(False)
		Me.PanelSyslogNorm.ResumeLayout(False)
		Me.ResumeLayout(False)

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
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents lblNetMask As System.Windows.Forms.Label
	Friend WithEvents lblIPAddr As System.Windows.Forms.Label
	Friend WithEvents lblGateway As System.Windows.Forms.Label
	Friend WithEvents chkDHCP As System.Windows.Forms.CheckBox
	Friend WithEvents txtGateway As System.Windows.Forms.TextBox
	Friend WithEvents txtIPAddr As System.Windows.Forms.TextBox
	Friend WithEvents lblUnicastIP As System.Windows.Forms.Label
	Friend WithEvents txtUnicastIP As System.Windows.Forms.TextBox
	Friend WithEvents txtNetMask As System.Windows.Forms.TextBox
	Friend WithEvents txtSysLogDIP As System.Windows.Forms.TextBox
	Friend WithEvents chkSysLogD As System.Windows.Forms.CheckBox
	Friend WithEvents lblSysLogDIP As System.Windows.Forms.Label
	Friend WithEvents PanelSyslogNorm As System.Windows.Forms.Panel
	Friend WithEvents PanelSyslogExt As System.Windows.Forms.Panel
	Friend WithEvents chkSendUnicast As System.Windows.Forms.CheckBox
	Friend WithEvents lblMulticastIP As System.Windows.Forms.Label
	Friend WithEvents txtMulticastIP As System.Windows.Forms.TextBox
	Friend WithEvents chkSendMulticast As System.Windows.Forms.CheckBox
	Friend WithEvents lblMulticastPort As System.Windows.Forms.Label
	Friend WithEvents txtMulticastPort As System.Windows.Forms.TextBox
	Friend WithEvents lblTTL As System.Windows.Forms.Label
	Friend WithEvents txtTTL As System.Windows.Forms.TextBox
	Friend WithEvents lblUnicastPort As System.Windows.Forms.Label
	Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
	Friend WithEvents cmdCopy As System.Windows.Forms.Button
	Friend WithEvents chkSendTerminal As System.Windows.Forms.CheckBox
#End Region 
End Class
