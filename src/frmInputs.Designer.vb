Partial Class frmInputs
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInputs))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cboFunction = New System.Windows.Forms.ComboBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.cboChannel = New System.Windows.Forms.ComboBox
        Me.lblFunction = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblChannel = New System.Windows.Forms.Label
        Me.GroupBoxInput = New System.Windows.Forms.GroupBox
        Me.lblScroll = New System.Windows.Forms.Label
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.Panel848 = New System.Windows.Forms.Panel
        Me.cmdAddRelay = New System.Windows.Forms.Button
        Me.chkGroupHandshake = New System.Windows.Forms.CheckBox
        Me.cboControl = New System.Windows.Forms.ComboBox
        Me.lblControl = New System.Windows.Forms.Label
        Me.cboSendState = New System.Windows.Forms.ComboBox
        Me.lblSendState = New System.Windows.Forms.Label
        Me.cboPriority = New System.Windows.Forms.ComboBox
        Me.lblPriority = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.PanelStandard = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBoxInput.SuspendLayout()
        Me.Panel848.SuspendLayout()
        Me.PanelStandard.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(424, 264)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cboFunction
        '
        Me.cboFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFunction.ItemHeight = 13
        Me.cboFunction.Location = New System.Drawing.Point(152, 40)
        Me.cboFunction.Name = "cboFunction"
        Me.cboFunction.Size = New System.Drawing.Size(304, 21)
        Me.cboFunction.TabIndex = 1
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.ItemHeight = 13
        Me.cboType.Location = New System.Drawing.Point(152, 72)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(304, 21)
        Me.cboType.TabIndex = 2
        '
        'cboChannel
        '
        Me.cboChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel.ItemHeight = 13
        Me.cboChannel.Location = New System.Drawing.Point(152, 8)
        Me.cboChannel.Name = "cboChannel"
        Me.cboChannel.Size = New System.Drawing.Size(304, 21)
        Me.cboChannel.TabIndex = 0
        '
        'lblFunction
        '
        Me.lblFunction.Location = New System.Drawing.Point(8, 42)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(136, 16)
        Me.lblFunction.TabIndex = 4
        Me.lblFunction.Text = "Input Function:"
        Me.lblFunction.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(8, 74)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(136, 16)
        Me.lblType.TabIndex = 5
        Me.lblType.Text = "Activate On:"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblChannel
        '
        Me.lblChannel.Location = New System.Drawing.Point(8, 10)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(136, 16)
        Me.lblChannel.TabIndex = 3
        Me.lblChannel.Text = "Channel Mapping:"
        Me.lblChannel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBoxInput
        '
        Me.GroupBoxInput.Controls.Add(Me.lblScroll)
        Me.GroupBoxInput.Controls.Add(Me.HScrollBar1)
        Me.GroupBoxInput.Controls.Add(Me.Panel848)
        Me.GroupBoxInput.Controls.Add(Me.PanelStandard)
        Me.GroupBoxInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBoxInput.Location = New System.Drawing.Point(16, 16)
        Me.GroupBoxInput.Name = "GroupBoxInput"
        Me.GroupBoxInput.Size = New System.Drawing.Size(480, 232)
        Me.GroupBoxInput.TabIndex = 0
        Me.GroupBoxInput.TabStop = False
        Me.GroupBoxInput.Text = "Input"
        '
        'lblScroll
        '
        Me.lblScroll.Location = New System.Drawing.Point(192, 192)
        Me.lblScroll.Name = "lblScroll"
        Me.lblScroll.Size = New System.Drawing.Size(96, 16)
        Me.lblScroll.TabIndex = 2
        Me.lblScroll.Text = "1 of 4"
        Me.lblScroll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(3, 213)
        Me.HScrollBar1.Maximum = 3
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(474, 16)
        Me.HScrollBar1.TabIndex = 3
        '
        'Panel848
        '
        Me.Panel848.Controls.Add(Me.cmdAddRelay)
        Me.Panel848.Controls.Add(Me.chkGroupHandshake)
        Me.Panel848.Controls.Add(Me.cboControl)
        Me.Panel848.Controls.Add(Me.lblControl)
        Me.Panel848.Controls.Add(Me.cboSendState)
        Me.Panel848.Controls.Add(Me.lblSendState)
        Me.Panel848.Controls.Add(Me.cboPriority)
        Me.Panel848.Controls.Add(Me.lblPriority)
        Me.Panel848.Controls.Add(Me.txtName)
        Me.Panel848.Controls.Add(Me.lblName)
        Me.Panel848.Location = New System.Drawing.Point(8, 16)
        Me.Panel848.Name = "Panel848"
        Me.Panel848.Size = New System.Drawing.Size(464, 168)
        Me.Panel848.TabIndex = 1
        Me.Panel848.Visible = False
        '
        'cmdAddRelay
        '
        Me.cmdAddRelay.Image = CType(resources.GetObject("cmdAddRelay.Image"), System.Drawing.Image)
        Me.cmdAddRelay.Location = New System.Drawing.Point(430, 101)
        Me.cmdAddRelay.Name = "cmdAddRelay"
        Me.cmdAddRelay.Size = New System.Drawing.Size(26, 26)
        Me.cmdAddRelay.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cmdAddRelay, "Add a relay that does not currently exist")
        '
        'chkGroupHandshake
        '
        Me.chkGroupHandshake.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGroupHandshake.Location = New System.Drawing.Point(8, 138)
        Me.chkGroupHandshake.Name = "chkGroupHandshake"
        Me.chkGroupHandshake.Size = New System.Drawing.Size(160, 16)
        Me.chkGroupHandshake.TabIndex = 5
        Me.chkGroupHandshake.Text = "Group Handshaking:"
        '
        'cboControl
        '
        Me.cboControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboControl.Location = New System.Drawing.Point(152, 104)
        Me.cboControl.MaxDropDownItems = 9
        Me.cboControl.Name = "cboControl"
        Me.cboControl.Size = New System.Drawing.Size(272, 21)
        Me.cboControl.TabIndex = 3
        '
        'lblControl
        '
        Me.lblControl.Location = New System.Drawing.Point(8, 106)
        Me.lblControl.Name = "lblControl"
        Me.lblControl.Size = New System.Drawing.Size(136, 16)
        Me.lblControl.TabIndex = 9
        Me.lblControl.Text = "Control Relay:"
        Me.lblControl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSendState
        '
        Me.cboSendState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSendState.Location = New System.Drawing.Point(152, 72)
        Me.cboSendState.MaxDropDownItems = 9
        Me.cboSendState.Name = "cboSendState"
        Me.cboSendState.Size = New System.Drawing.Size(304, 21)
        Me.cboSendState.TabIndex = 2
        '
        'lblSendState
        '
        Me.lblSendState.Location = New System.Drawing.Point(8, 74)
        Me.lblSendState.Name = "lblSendState"
        Me.lblSendState.Size = New System.Drawing.Size(136, 16)
        Me.lblSendState.TabIndex = 8
        Me.lblSendState.Text = "Activate On:"
        Me.lblSendState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPriority
        '
        Me.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriority.Location = New System.Drawing.Point(152, 40)
        Me.cboPriority.Name = "cboPriority"
        Me.cboPriority.Size = New System.Drawing.Size(304, 21)
        Me.cboPriority.TabIndex = 1
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(8, 42)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(136, 16)
        Me.lblPriority.TabIndex = 7
        Me.lblPriority.Text = "Priority:"
        Me.lblPriority.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(152, 8)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(304, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(8, 10)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(136, 16)
        Me.lblName.TabIndex = 6
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelStandard
        '
        Me.PanelStandard.Controls.Add(Me.cboType)
        Me.PanelStandard.Controls.Add(Me.cboChannel)
        Me.PanelStandard.Controls.Add(Me.lblChannel)
        Me.PanelStandard.Controls.Add(Me.cboFunction)
        Me.PanelStandard.Controls.Add(Me.lblFunction)
        Me.PanelStandard.Controls.Add(Me.lblType)
        Me.PanelStandard.Location = New System.Drawing.Point(8, 16)
        Me.PanelStandard.Name = "PanelStandard"
        Me.PanelStandard.Size = New System.Drawing.Size(464, 104)
        Me.PanelStandard.TabIndex = 0
        Me.PanelStandard.Visible = False
        '
        'frmInputs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(512, 304)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBoxInput)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInputs"
        Me.ShowInTaskbar = False
        Me.Text = "frmInputs"
        Me.GroupBoxInput.ResumeLayout(False)
        Me.Panel848.ResumeLayout(False)
        Me.PanelStandard.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents GroupBoxInput As System.Windows.Forms.GroupBox
	Friend WithEvents cboFunction As System.Windows.Forms.ComboBox
	Friend WithEvents cboType As System.Windows.Forms.ComboBox
	Friend WithEvents cboControl As System.Windows.Forms.ComboBox
	Friend WithEvents lblControl As System.Windows.Forms.Label
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkGroupHandshake As System.Windows.Forms.CheckBox
    Friend WithEvents lblFunction As System.Windows.Forms.Label
    Friend WithEvents cmdAddRelay As System.Windows.Forms.Button
    Friend WithEvents lblSendState As System.Windows.Forms.Label
    Friend WithEvents cboSendState As System.Windows.Forms.ComboBox
    Friend WithEvents cboChannel As System.Windows.Forms.ComboBox
    Friend WithEvents Panel848 As System.Windows.Forms.Panel
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents lblScroll As System.Windows.Forms.Label
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents PanelStandard As System.Windows.Forms.Panel
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboPriority As System.Windows.Forms.ComboBox
    Friend WithEvents lblPriority As System.Windows.Forms.Label
#End Region 
End Class
