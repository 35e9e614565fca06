Partial Class frmNetworkGlobal
#Region "Windows Form Designer generated code "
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
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents txtV2AudioMcast As System.Windows.Forms.TextBox
	Friend WithEvents lblV2AudioMcast As System.Windows.Forms.Label
	Friend WithEvents txtV2AudioPort As System.Windows.Forms.TextBox
	Friend WithEvents txtV2CtlMcast As System.Windows.Forms.TextBox
	Friend WithEvents txtV1CtlPort As System.Windows.Forms.TextBox
	Friend WithEvents txtV2CtlPort As System.Windows.Forms.TextBox
	Friend WithEvents txtV1Mcast As System.Windows.Forms.TextBox
	Friend WithEvents lblV2AudioPort As System.Windows.Forms.Label
	Friend WithEvents lblV2CtlMcast As System.Windows.Forms.Label
	Friend WithEvents lblV2CtlPort As System.Windows.Forms.Label
	Friend WithEvents lblV1Mcast As System.Windows.Forms.Label
	Friend WithEvents lblV1CtlPort As System.Windows.Forms.Label
	Public WithEvents cmdSelect As System.Windows.Forms.Button
	Friend WithEvents lblConflicts As System.Windows.Forms.Label
	Friend WithEvents lvConflicts As System.Windows.Forms.ListView
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdDefaults As System.Windows.Forms.Button
	Friend WithEvents ColDevice As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV1CtlPort As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV1Mcast As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV2CtlPort As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV2CtlMcast As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV2AudioPort As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColV2AudioMcast As System.Windows.Forms.ColumnHeader
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtV2AudioMcast = New System.Windows.Forms.TextBox
        Me.lblV2AudioMcast = New System.Windows.Forms.Label
        Me.txtV2AudioPort = New System.Windows.Forms.TextBox
        Me.txtV2CtlMcast = New System.Windows.Forms.TextBox
        Me.txtV1CtlPort = New System.Windows.Forms.TextBox
        Me.txtV2CtlPort = New System.Windows.Forms.TextBox
        Me.txtV1Mcast = New System.Windows.Forms.TextBox
        Me.lblV2AudioPort = New System.Windows.Forms.Label
        Me.lblV2CtlMcast = New System.Windows.Forms.Label
        Me.lblV2CtlPort = New System.Windows.Forms.Label
        Me.lblV1Mcast = New System.Windows.Forms.Label
        Me.lblV1CtlPort = New System.Windows.Forms.Label
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.lblConflicts = New System.Windows.Forms.Label
        Me.lvConflicts = New System.Windows.Forms.ListView
        Me.ColDevice = New System.Windows.Forms.ColumnHeader
        Me.ColV1CtlPort = New System.Windows.Forms.ColumnHeader
        Me.ColV1Mcast = New System.Windows.Forms.ColumnHeader
        Me.ColV2CtlPort = New System.Windows.Forms.ColumnHeader
        Me.ColV2CtlMcast = New System.Windows.Forms.ColumnHeader
        Me.ColV2AudioPort = New System.Windows.Forms.ColumnHeader
        Me.ColV2AudioMcast = New System.Windows.Forms.ColumnHeader
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdDefaults = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtV2AudioMcast)
        Me.GroupBox1.Controls.Add(Me.lblV2AudioMcast)
        Me.GroupBox1.Controls.Add(Me.txtV2AudioPort)
        Me.GroupBox1.Controls.Add(Me.txtV2CtlMcast)
        Me.GroupBox1.Controls.Add(Me.txtV1CtlPort)
        Me.GroupBox1.Controls.Add(Me.txtV2CtlPort)
        Me.GroupBox1.Controls.Add(Me.txtV1Mcast)
        Me.GroupBox1.Controls.Add(Me.lblV2AudioPort)
        Me.GroupBox1.Controls.Add(Me.lblV2CtlMcast)
        Me.GroupBox1.Controls.Add(Me.lblV2CtlPort)
        Me.GroupBox1.Controls.Add(Me.lblV1Mcast)
        Me.GroupBox1.Controls.Add(Me.lblV1CtlPort)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(17, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 216)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtV2AudioMcast
        '
        Me.txtV2AudioMcast.Location = New System.Drawing.Point(192, 176)
        Me.txtV2AudioMcast.MaxLength = 15
        Me.txtV2AudioMcast.Name = "txtV2AudioMcast"
        Me.txtV2AudioMcast.Size = New System.Drawing.Size(288, 20)
        Me.txtV2AudioMcast.TabIndex = 5
        Me.txtV2AudioMcast.Text = ""
        '
        'lblV2AudioMcast
        '
        Me.lblV2AudioMcast.Location = New System.Drawing.Point(16, 178)
        Me.lblV2AudioMcast.Name = "lblV2AudioMcast"
        Me.lblV2AudioMcast.Size = New System.Drawing.Size(168, 16)
        Me.lblV2AudioMcast.TabIndex = 11
        Me.lblV2AudioMcast.Text = "V2 Audio Multicast Address:"
        Me.lblV2AudioMcast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtV2AudioPort
        '
        Me.txtV2AudioPort.Location = New System.Drawing.Point(192, 152)
        Me.txtV2AudioPort.MaxLength = 5
        Me.txtV2AudioPort.Name = "txtV2AudioPort"
        Me.txtV2AudioPort.Size = New System.Drawing.Size(288, 20)
        Me.txtV2AudioPort.TabIndex = 4
        Me.txtV2AudioPort.Text = ""
        '
        'txtV2CtlMcast
        '
        Me.txtV2CtlMcast.Location = New System.Drawing.Point(192, 112)
        Me.txtV2CtlMcast.MaxLength = 15
        Me.txtV2CtlMcast.Name = "txtV2CtlMcast"
        Me.txtV2CtlMcast.Size = New System.Drawing.Size(288, 20)
        Me.txtV2CtlMcast.TabIndex = 3
        Me.txtV2CtlMcast.Text = ""
        '
        'txtV1CtlPort
        '
        Me.txtV1CtlPort.Location = New System.Drawing.Point(192, 24)
        Me.txtV1CtlPort.MaxLength = 5
        Me.txtV1CtlPort.Name = "txtV1CtlPort"
        Me.txtV1CtlPort.Size = New System.Drawing.Size(288, 20)
        Me.txtV1CtlPort.TabIndex = 0
        Me.txtV1CtlPort.Text = ""
        '
        'txtV2CtlPort
        '
        Me.txtV2CtlPort.Location = New System.Drawing.Point(192, 88)
        Me.txtV2CtlPort.MaxLength = 5
        Me.txtV2CtlPort.Name = "txtV2CtlPort"
        Me.txtV2CtlPort.Size = New System.Drawing.Size(288, 20)
        Me.txtV2CtlPort.TabIndex = 2
        Me.txtV2CtlPort.Text = ""
        '
        'txtV1Mcast
        '
        Me.txtV1Mcast.Location = New System.Drawing.Point(192, 48)
        Me.txtV1Mcast.MaxLength = 15
        Me.txtV1Mcast.Name = "txtV1Mcast"
        Me.txtV1Mcast.Size = New System.Drawing.Size(288, 20)
        Me.txtV1Mcast.TabIndex = 1
        Me.txtV1Mcast.Text = ""
        '
        'lblV2AudioPort
        '
        Me.lblV2AudioPort.Location = New System.Drawing.Point(16, 154)
        Me.lblV2AudioPort.Name = "lblV2AudioPort"
        Me.lblV2AudioPort.Size = New System.Drawing.Size(168, 16)
        Me.lblV2AudioPort.TabIndex = 10
        Me.lblV2AudioPort.Text = "V2 Audio Port:"
        Me.lblV2AudioPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblV2CtlMcast
        '
        Me.lblV2CtlMcast.Location = New System.Drawing.Point(16, 114)
        Me.lblV2CtlMcast.Name = "lblV2CtlMcast"
        Me.lblV2CtlMcast.Size = New System.Drawing.Size(168, 16)
        Me.lblV2CtlMcast.TabIndex = 9
        Me.lblV2CtlMcast.Text = "V2 Control Multicast Address:"
        Me.lblV2CtlMcast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblV2CtlPort
        '
        Me.lblV2CtlPort.Location = New System.Drawing.Point(16, 90)
        Me.lblV2CtlPort.Name = "lblV2CtlPort"
        Me.lblV2CtlPort.Size = New System.Drawing.Size(168, 16)
        Me.lblV2CtlPort.TabIndex = 8
        Me.lblV2CtlPort.Text = "V2 Control Port:"
        Me.lblV2CtlPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblV1Mcast
        '
        Me.lblV1Mcast.Location = New System.Drawing.Point(16, 50)
        Me.lblV1Mcast.Name = "lblV1Mcast"
        Me.lblV1Mcast.Size = New System.Drawing.Size(168, 16)
        Me.lblV1Mcast.TabIndex = 7
        Me.lblV1Mcast.Text = "V1 Multicast Address:"
        Me.lblV1Mcast.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblV1CtlPort
        '
        Me.lblV1CtlPort.Location = New System.Drawing.Point(16, 26)
        Me.lblV1CtlPort.Name = "lblV1CtlPort"
        Me.lblV1CtlPort.Size = New System.Drawing.Size(168, 16)
        Me.lblV1CtlPort.TabIndex = 6
        Me.lblV1CtlPort.Text = "V1 Control Port:"
        Me.lblV1CtlPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdSelect
        '
        Me.cmdSelect.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelect.Location = New System.Drawing.Point(529, 256)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelect.Size = New System.Drawing.Size(80, 25)
        Me.cmdSelect.TabIndex = 5
        Me.cmdSelect.Text = "&Select"
        '
        'lblConflicts
        '
        Me.lblConflicts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblConflicts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConflicts.ForeColor = System.Drawing.Color.Firebrick
        Me.lblConflicts.Location = New System.Drawing.Point(17, 248)
        Me.lblConflicts.Name = "lblConflicts"
        Me.lblConflicts.Size = New System.Drawing.Size(496, 48)
        Me.lblConflicts.TabIndex = 6
        Me.lblConflicts.Text = "The following conflicting network settings were found.  Please select or enter th" & _
            "e values that should be used to resolve the conflicts."
        Me.lblConflicts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvConflicts
        '
        Me.lvConflicts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColDevice, Me.ColV1CtlPort, Me.ColV1Mcast, Me.ColV2CtlPort, Me.ColV2CtlMcast, Me.ColV2AudioPort, Me.ColV2AudioMcast})
        Me.lvConflicts.FullRowSelect = True
        Me.lvConflicts.HideSelection = False
        Me.lvConflicts.Location = New System.Drawing.Point(17, 312)
        Me.lvConflicts.MultiSelect = False
        Me.lvConflicts.Name = "lvConflicts"
        Me.lvConflicts.Size = New System.Drawing.Size(592, 168)
        Me.lvConflicts.TabIndex = 4
        Me.lvConflicts.View = System.Windows.Forms.View.Details
        '
        'ColDevice
        '
        Me.ColDevice.Text = "Device"
        Me.ColDevice.Width = 84
        '
        'ColV1CtlPort
        '
        Me.ColV1CtlPort.Text = "V1 Ctl Port"
        Me.ColV1CtlPort.Width = 84
        '
        'ColV1Mcast
        '
        Me.ColV1Mcast.Text = "V1 Addr"
        Me.ColV1Mcast.Width = 84
        '
        'ColV2CtlPort
        '
        Me.ColV2CtlPort.Text = "V2 Ctl Port"
        Me.ColV2CtlPort.Width = 84
        '
        'ColV2CtlMcast
        '
        Me.ColV2CtlMcast.Text = "V2 Ctl Addr"
        Me.ColV2CtlMcast.Width = 84
        '
        'ColV2AudioPort
        '
        Me.ColV2AudioPort.Text = "V2 Aud Port"
        Me.ColV2AudioPort.Width = 84
        '
        'ColV2AudioMcast
        '
        Me.ColV2AudioMcast.Text = "V2 Aud Addr"
        Me.ColV2AudioMcast.Width = 84
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(529, 72)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(529, 112)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 25)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdDefaults
        '
        Me.cmdDefaults.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDefaults.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDefaults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDefaults.Location = New System.Drawing.Point(529, 152)
        Me.cmdDefaults.Name = "cmdDefaults"
        Me.cmdDefaults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDefaults.Size = New System.Drawing.Size(80, 25)
        Me.cmdDefaults.TabIndex = 3
        Me.cmdDefaults.Text = "&Defaults"
        '
        'frmNetworkGlobal
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(626, 495)
        Me.Controls.Add(Me.cmdDefaults)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.lblConflicts)
        Me.Controls.Add(Me.lvConflicts)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNetworkGlobal"
        Me.ShowInTaskbar = False
        Me.Text = "Network Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
