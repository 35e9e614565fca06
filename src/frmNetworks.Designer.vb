Partial Class frmNetworks
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Public WithEvents cmdDefaults As System.Windows.Forms.Button
	Public WithEvents cboMulticast As System.Windows.Forms.ComboBox
	Public WithEvents txtNetworkPort As System.Windows.Forms.TextBox
	Public WithEvents txtTTL As System.Windows.Forms.TextBox
	Public WithEvents txtControlAddress As System.Windows.Forms.TextBox
	Public WithEvents lblMulticast As System.Windows.Forms.Label
	Public WithEvents lblNetworkPort As System.Windows.Forms.Label
	Public WithEvents lblTTL As System.Windows.Forms.Label
	Public WithEvents lblControlAddress As System.Windows.Forms.Label
	Public WithEvents frameMulticast As System.Windows.Forms.GroupBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdDelete As System.Windows.Forms.Button
	Public WithEvents cmdDeleteAll As System.Windows.Forms.Button
	Friend WithEvents grdSubnets As System.Windows.Forms.DataGrid
	Public WithEvents cboMaxThreads As System.Windows.Forms.ComboBox
	Public WithEvents lblMaxThreads As System.Windows.Forms.Label
	Public WithEvents cboFTPMode As System.Windows.Forms.ComboBox
	Public WithEvents lblFTPMode As System.Windows.Forms.Label
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNetworks))
        Me.frameMulticast = New System.Windows.Forms.GroupBox
        Me.cboFTPMode = New System.Windows.Forms.ComboBox
        Me.lblFTPMode = New System.Windows.Forms.Label
        Me.cboMaxThreads = New System.Windows.Forms.ComboBox
        Me.lblMaxThreads = New System.Windows.Forms.Label
        Me.cmdDefaults = New System.Windows.Forms.Button
        Me.cboMulticast = New System.Windows.Forms.ComboBox
        Me.txtNetworkPort = New System.Windows.Forms.TextBox
        Me.txtTTL = New System.Windows.Forms.TextBox
        Me.txtControlAddress = New System.Windows.Forms.TextBox
        Me.lblMulticast = New System.Windows.Forms.Label
        Me.lblNetworkPort = New System.Windows.Forms.Label
        Me.lblTTL = New System.Windows.Forms.Label
        Me.lblControlAddress = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdDeleteAll = New System.Windows.Forms.Button
        Me.grdSubnets = New System.Windows.Forms.DataGrid
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frameMulticast.SuspendLayout()
        CType(Me.grdSubnets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'frameMulticast
        '
        Me.frameMulticast.BackColor = System.Drawing.SystemColors.Control
        Me.frameMulticast.Controls.Add(Me.cboFTPMode)
        Me.frameMulticast.Controls.Add(Me.lblFTPMode)
        Me.frameMulticast.Controls.Add(Me.cboMaxThreads)
        Me.frameMulticast.Controls.Add(Me.lblMaxThreads)
        Me.frameMulticast.Controls.Add(Me.cmdDefaults)
        Me.frameMulticast.Controls.Add(Me.cboMulticast)
        Me.frameMulticast.Controls.Add(Me.txtNetworkPort)
        Me.frameMulticast.Controls.Add(Me.txtTTL)
        Me.frameMulticast.Controls.Add(Me.txtControlAddress)
        Me.frameMulticast.Controls.Add(Me.lblMulticast)
        Me.frameMulticast.Controls.Add(Me.lblNetworkPort)
        Me.frameMulticast.Controls.Add(Me.lblTTL)
        Me.frameMulticast.Controls.Add(Me.lblControlAddress)
        Me.frameMulticast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameMulticast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameMulticast.Location = New System.Drawing.Point(17, 16)
        Me.frameMulticast.Name = "frameMulticast"
        Me.frameMulticast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameMulticast.Size = New System.Drawing.Size(512, 184)
        Me.frameMulticast.TabIndex = 0
        Me.frameMulticast.TabStop = False
        Me.frameMulticast.Text = "Local Network Settings"
        '
        'cboFTPMode
        '
        Me.cboFTPMode.BackColor = System.Drawing.SystemColors.Window
        Me.cboFTPMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFTPMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFTPMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFTPMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFTPMode.Location = New System.Drawing.Point(216, 144)
        Me.cboFTPMode.Name = "cboFTPMode"
        Me.cboFTPMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFTPMode.Size = New System.Drawing.Size(184, 21)
        Me.cboFTPMode.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cboFTPMode, "Passive mode is recommended if your PC has a firewall enabled.")
        '
        'lblFTPMode
        '
        Me.lblFTPMode.BackColor = System.Drawing.SystemColors.Control
        Me.lblFTPMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFTPMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFTPMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFTPMode.Location = New System.Drawing.Point(16, 146)
        Me.lblFTPMode.Name = "lblFTPMode"
        Me.lblFTPMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFTPMode.Size = New System.Drawing.Size(185, 17)
        Me.lblFTPMode.TabIndex = 12
        Me.lblFTPMode.Text = "FTP Mode:"
        Me.lblFTPMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboMaxThreads
        '
        Me.cboMaxThreads.BackColor = System.Drawing.SystemColors.Window
        Me.cboMaxThreads.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMaxThreads.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMaxThreads.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMaxThreads.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMaxThreads.Location = New System.Drawing.Point(216, 120)
        Me.cboMaxThreads.Name = "cboMaxThreads"
        Me.cboMaxThreads.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboMaxThreads.Size = New System.Drawing.Size(184, 21)
        Me.cboMaxThreads.TabIndex = 4
        '
        'lblMaxThreads
        '
        Me.lblMaxThreads.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxThreads.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaxThreads.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxThreads.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxThreads.Location = New System.Drawing.Point(16, 122)
        Me.lblMaxThreads.Name = "lblMaxThreads"
        Me.lblMaxThreads.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaxThreads.Size = New System.Drawing.Size(185, 17)
        Me.lblMaxThreads.TabIndex = 11
        Me.lblMaxThreads.Text = "Simultaneous Threads:"
        Me.lblMaxThreads.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDefaults
        '
        Me.cmdDefaults.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDefaults.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDefaults.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDefaults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDefaults.Location = New System.Drawing.Point(416, 80)
        Me.cmdDefaults.Name = "cmdDefaults"
        Me.cmdDefaults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDefaults.Size = New System.Drawing.Size(73, 25)
        Me.cmdDefaults.TabIndex = 6
        Me.cmdDefaults.Text = "&Defaults"
        '
        'cboMulticast
        '
        Me.cboMulticast.BackColor = System.Drawing.SystemColors.Window
        Me.cboMulticast.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboMulticast.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMulticast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMulticast.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboMulticast.Location = New System.Drawing.Point(216, 96)
        Me.cboMulticast.Name = "cboMulticast"
        Me.cboMulticast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboMulticast.Size = New System.Drawing.Size(184, 21)
        Me.cboMulticast.TabIndex = 3
        '
        'txtNetworkPort
        '
        Me.txtNetworkPort.AcceptsReturn = True
        Me.txtNetworkPort.AutoSize = False
        Me.txtNetworkPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtNetworkPort.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNetworkPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNetworkPort.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNetworkPort.Location = New System.Drawing.Point(216, 24)
        Me.txtNetworkPort.MaxLength = 5
        Me.txtNetworkPort.Name = "txtNetworkPort"
        Me.txtNetworkPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNetworkPort.Size = New System.Drawing.Size(184, 19)
        Me.txtNetworkPort.TabIndex = 0
        Me.txtNetworkPort.Text = ""
        '
        'txtTTL
        '
        Me.txtTTL.AcceptsReturn = True
        Me.txtTTL.AutoSize = False
        Me.txtTTL.BackColor = System.Drawing.SystemColors.Window
        Me.txtTTL.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTTL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTTL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTTL.Location = New System.Drawing.Point(216, 72)
        Me.txtTTL.MaxLength = 3
        Me.txtTTL.Name = "txtTTL"
        Me.txtTTL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTTL.Size = New System.Drawing.Size(184, 19)
        Me.txtTTL.TabIndex = 2
        Me.txtTTL.Text = ""
        '
        'txtControlAddress
        '
        Me.txtControlAddress.AcceptsReturn = True
        Me.txtControlAddress.AutoSize = False
        Me.txtControlAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtControlAddress.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtControlAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtControlAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtControlAddress.Location = New System.Drawing.Point(216, 48)
        Me.txtControlAddress.MaxLength = 15
        Me.txtControlAddress.Name = "txtControlAddress"
        Me.txtControlAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtControlAddress.Size = New System.Drawing.Size(184, 19)
        Me.txtControlAddress.TabIndex = 1
        Me.txtControlAddress.Text = ""
        '
        'lblMulticast
        '
        Me.lblMulticast.BackColor = System.Drawing.SystemColors.Control
        Me.lblMulticast.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMulticast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMulticast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMulticast.Location = New System.Drawing.Point(16, 98)
        Me.lblMulticast.Name = "lblMulticast"
        Me.lblMulticast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMulticast.Size = New System.Drawing.Size(185, 17)
        Me.lblMulticast.TabIndex = 10
        Me.lblMulticast.Text = "Multicast Communications:"
        Me.lblMulticast.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNetworkPort
        '
        Me.lblNetworkPort.BackColor = System.Drawing.SystemColors.Control
        Me.lblNetworkPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNetworkPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetworkPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNetworkPort.Location = New System.Drawing.Point(16, 25)
        Me.lblNetworkPort.Name = "lblNetworkPort"
        Me.lblNetworkPort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNetworkPort.Size = New System.Drawing.Size(185, 17)
        Me.lblNetworkPort.TabIndex = 7
        Me.lblNetworkPort.Text = "Network Port:"
        Me.lblNetworkPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTTL
        '
        Me.lblTTL.BackColor = System.Drawing.SystemColors.Control
        Me.lblTTL.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTTL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTTL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTTL.Location = New System.Drawing.Point(16, 73)
        Me.lblTTL.Name = "lblTTL"
        Me.lblTTL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTTL.Size = New System.Drawing.Size(185, 17)
        Me.lblTTL.TabIndex = 9
        Me.lblTTL.Text = "Time To Live (1 - 255):"
        Me.lblTTL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblControlAddress
        '
        Me.lblControlAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblControlAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblControlAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControlAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControlAddress.Location = New System.Drawing.Point(16, 49)
        Me.lblControlAddress.Name = "lblControlAddress"
        Me.lblControlAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblControlAddress.Size = New System.Drawing.Size(185, 17)
        Me.lblControlAddress.TabIndex = 8
        Me.lblControlAddress.Text = "Control Group Multicast Address:"
        Me.lblControlAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(401, 384)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(73, 25)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "&Close"
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(73, 384)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(73, 25)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "&Add"
        '
        'cmdEdit
        '
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(155, 384)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(73, 25)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "&Edit"
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(237, 384)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(73, 25)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdDeleteAll
        '
        Me.cmdDeleteAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteAll.Location = New System.Drawing.Point(319, 384)
        Me.cmdDeleteAll.Name = "cmdDeleteAll"
        Me.cmdDeleteAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteAll.Size = New System.Drawing.Size(73, 25)
        Me.cmdDeleteAll.TabIndex = 5
        Me.cmdDeleteAll.Text = "Delete A&ll"
        '
        'grdSubnets
        '
        Me.grdSubnets.CaptionVisible = False
        Me.grdSubnets.DataMember = ""
        Me.grdSubnets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdSubnets.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdSubnets.Location = New System.Drawing.Point(17, 216)
        Me.grdSubnets.Name = "grdSubnets"
        Me.grdSubnets.ReadOnly = True
        Me.grdSubnets.Size = New System.Drawing.Size(512, 152)
        Me.grdSubnets.TabIndex = 1
        '
        'frmNetworks
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(546, 423)
        Me.Controls.Add(Me.grdSubnets)
        Me.Controls.Add(Me.frameMulticast)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdDeleteAll)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNetworks"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Networks"
        Me.frameMulticast.ResumeLayout(False)
        CType(Me.grdSubnets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
