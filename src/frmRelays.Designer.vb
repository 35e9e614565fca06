Partial Class frmRelays
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtMins As TextBox
    Friend WithEvents HScrollBar1 As HScrollBar
    Friend WithEvents Panel848 As Panel
    Friend WithEvents lblFollowRelay As Label
    Friend WithEvents PanelStandard As Panel
    Friend WithEvents cboFollowRelay As ComboBox
    Friend WithEvents lblScroll As Label
    Friend WithEvents cboDefState As ComboBox
    Friend WithEvents lblFunction As Label
    Friend WithEvents lblDefState As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents lblName As Label
    Friend WithEvents txtSecs As TextBox
    Friend WithEvents txtHours As TextBox
    Friend WithEvents cboMS As ComboBox
    Friend WithEvents lblMaxMonitor As Label
    Friend WithEvents lblMS As Label
    Friend WithEvents cmdAddRelay As Button
    Friend WithEvents lblSecs As Label
    Friend WithEvents GroupBoxRelay As GroupBox
    Friend WithEvents lblMins As Label
    Friend WithEvents lblHours As Label
    Friend WithEvents lblMonitor As Label
    Friend WithEvents cboChannel As ComboBox
    Friend WithEvents lblChannel As Label
    Friend WithEvents cboFunction As ComboBox
    Friend WithEvents cmdCancel As Button
    Friend WithEvents ToolTip1 As ToolTip
    '+----------------------------------------------+
    '+Designer Persisted Items: Do Not Modify !!!!+
    '+----------------------------------------------+
    Private components As System.ComponentModel.IContainer
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmRelays))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBoxRelay = New System.Windows.Forms.GroupBox()
        Me.lblScroll = New System.Windows.Forms.Label()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.Panel848 = New System.Windows.Forms.Panel()
        Me.cmdAddRelay = New System.Windows.Forms.Button()
        Me.lblMaxMonitor = New System.Windows.Forms.Label()
        Me.cboMS = New System.Windows.Forms.ComboBox()
        Me.txtHours = New System.Windows.Forms.TextBox()
        Me.txtSecs = New System.Windows.Forms.TextBox()
        Me.txtMins = New System.Windows.Forms.TextBox()
        Me.lblMS = New System.Windows.Forms.Label()
        Me.lblSecs = New System.Windows.Forms.Label()
        Me.lblMins = New System.Windows.Forms.Label()
        Me.lblHours = New System.Windows.Forms.Label()
        Me.lblMonitor = New System.Windows.Forms.Label()
        Me.cboFollowRelay = New System.Windows.Forms.ComboBox()
        Me.lblFollowRelay = New System.Windows.Forms.Label()
        Me.cboDefState = New System.Windows.Forms.ComboBox()
        Me.lblDefState = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.PanelStandard = New System.Windows.Forms.Panel()
        Me.cboFunction = New System.Windows.Forms.ComboBox()
        Me.cboChannel = New System.Windows.Forms.ComboBox()
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBoxRelay.SuspendLayout()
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
        'GroupBoxRelay
        '
        Me.GroupBoxRelay.Controls.Add(Me.lblScroll)
        Me.GroupBoxRelay.Controls.Add(Me.HScrollBar1)
        Me.GroupBoxRelay.Controls.Add(Me.Panel848)
        Me.GroupBoxRelay.Controls.Add(Me.PanelStandard)
        Me.GroupBoxRelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxRelay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBoxRelay.Location = New System.Drawing.Point(16, 16)
        Me.GroupBoxRelay.Name = "GroupBoxRelay"
        Me.GroupBoxRelay.Size = New System.Drawing.Size(480, 232)
        Me.GroupBoxRelay.TabIndex = 0
        Me.GroupBoxRelay.TabStop = False
        Me.GroupBoxRelay.Text = "Relay"
        '
        'lblScroll
        '
        Me.lblScroll.Location = New System.Drawing.Point(192, 192)
        Me.lblScroll.Name = "lblScroll"
        Me.lblScroll.Size = New System.Drawing.Size(96, 16)
        Me.lblScroll.TabIndex = 3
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
        Me.HScrollBar1.TabIndex = 2
        '
        'Panel848
        '
        Me.Panel848.Controls.Add(Me.cmdAddRelay)
        Me.Panel848.Controls.Add(Me.lblMaxMonitor)
        Me.Panel848.Controls.Add(Me.cboMS)
        Me.Panel848.Controls.Add(Me.txtHours)
        Me.Panel848.Controls.Add(Me.txtSecs)
        Me.Panel848.Controls.Add(Me.txtMins)
        Me.Panel848.Controls.Add(Me.lblMS)
        Me.Panel848.Controls.Add(Me.lblSecs)
        Me.Panel848.Controls.Add(Me.lblMins)
        Me.Panel848.Controls.Add(Me.lblHours)
        Me.Panel848.Controls.Add(Me.lblMonitor)
        Me.Panel848.Controls.Add(Me.cboFollowRelay)
        Me.Panel848.Controls.Add(Me.lblFollowRelay)
        Me.Panel848.Controls.Add(Me.cboDefState)
        Me.Panel848.Controls.Add(Me.lblDefState)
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
        Me.cmdAddRelay.Location = New System.Drawing.Point(430, 69)
        Me.cmdAddRelay.Name = "cmdAddRelay"
        Me.cmdAddRelay.Size = New System.Drawing.Size(26, 26)
        Me.cmdAddRelay.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmdAddRelay, "Add a relay that does not currently exist")
        '
        'lblMaxMonitor
        '
        Me.lblMaxMonitor.Location = New System.Drawing.Point(32, 129)
        Me.lblMaxMonitor.Name = "lblMaxMonitor"
        Me.lblMaxMonitor.Size = New System.Drawing.Size(112, 16)
        Me.lblMaxMonitor.TabIndex = 12
        Me.lblMaxMonitor.Text = "( 24 hours max )"
        Me.lblMaxMonitor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboMS
        '
        Me.cboMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMS.Location = New System.Drawing.Point(392, 104)
        Me.cboMS.Name = "cboMS"
        Me.cboMS.Size = New System.Drawing.Size(64, 21)
        Me.cboMS.TabIndex = 7
        '
        'txtHours
        '
        Me.txtHours.Location = New System.Drawing.Point(152, 104)
        Me.txtHours.MaxLength = 2
        Me.txtHours.Name = "txtHours"
        Me.txtHours.Size = New System.Drawing.Size(64, 20)
        Me.txtHours.TabIndex = 4
        Me.txtHours.Text = ""
        '
        'txtSecs
        '
        Me.txtSecs.Location = New System.Drawing.Point(312, 104)
        Me.txtSecs.MaxLength = 2
        Me.txtSecs.Name = "txtSecs"
        Me.txtSecs.Size = New System.Drawing.Size(64, 20)
        Me.txtSecs.TabIndex = 6
        Me.txtSecs.Text = ""
        '
        'txtMins
        '
        Me.txtMins.Location = New System.Drawing.Point(232, 104)
        Me.txtMins.MaxLength = 2
        Me.txtMins.Name = "txtMins"
        Me.txtMins.Size = New System.Drawing.Size(64, 20)
        Me.txtMins.TabIndex = 5
        Me.txtMins.Text = ""
        '
        'lblMS
        '
        Me.lblMS.Location = New System.Drawing.Point(392, 129)
        Me.lblMS.Name = "lblMS"
        Me.lblMS.Size = New System.Drawing.Size(64, 16)
        Me.lblMS.TabIndex = 16
        Me.lblMS.Text = "( ms )"
        Me.lblMS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSecs
        '
        Me.lblSecs.Location = New System.Drawing.Point(312, 129)
        Me.lblSecs.Name = "lblSecs"
        Me.lblSecs.Size = New System.Drawing.Size(64, 16)
        Me.lblSecs.TabIndex = 15
        Me.lblSecs.Text = "( Secs )"
        Me.lblSecs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMins
        '
        Me.lblMins.Location = New System.Drawing.Point(232, 129)
        Me.lblMins.Name = "lblMins"
        Me.lblMins.Size = New System.Drawing.Size(64, 16)
        Me.lblMins.TabIndex = 14
        Me.lblMins.Text = "( Mins )"
        Me.lblMins.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHours
        '
        Me.lblHours.Location = New System.Drawing.Point(152, 129)
        Me.lblHours.Name = "lblHours"
        Me.lblHours.Size = New System.Drawing.Size(64, 16)
        Me.lblHours.TabIndex = 13
        Me.lblHours.Text = "( Hours )"
        Me.lblHours.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMonitor
        '
        Me.lblMonitor.Location = New System.Drawing.Point(8, 106)
        Me.lblMonitor.Name = "lblMonitor"
        Me.lblMonitor.Size = New System.Drawing.Size(136, 16)
        Me.lblMonitor.TabIndex = 11
        Me.lblMonitor.Text = "Monitor Interval:"
        Me.lblMonitor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboFollowRelay
        '
        Me.cboFollowRelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFollowRelay.Location = New System.Drawing.Point(152, 72)
        Me.cboFollowRelay.MaxDropDownItems = 9
        Me.cboFollowRelay.Name = "cboFollowRelay"
        Me.cboFollowRelay.Size = New System.Drawing.Size(272, 21)
        Me.cboFollowRelay.TabIndex = 2
        '
        'lblFollowRelay
        '
        Me.lblFollowRelay.Location = New System.Drawing.Point(8, 74)
        Me.lblFollowRelay.Name = "lblFollowRelay"
        Me.lblFollowRelay.Size = New System.Drawing.Size(136, 16)
        Me.lblFollowRelay.TabIndex = 10
        Me.lblFollowRelay.Text = "Follow Relay:"
        Me.lblFollowRelay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboDefState
        '
        Me.cboDefState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefState.Location = New System.Drawing.Point(152, 40)
        Me.cboDefState.Name = "cboDefState"
        Me.cboDefState.Size = New System.Drawing.Size(304, 21)
        Me.cboDefState.TabIndex = 1
        '
        'lblDefState
        '
        Me.lblDefState.Location = New System.Drawing.Point(8, 42)
        Me.lblDefState.Name = "lblDefState"
        Me.lblDefState.Size = New System.Drawing.Size(136, 16)
        Me.lblDefState.TabIndex = 9
        Me.lblDefState.Text = "Default State:"
        Me.lblDefState.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelStandard
        '
        Me.PanelStandard.Controls.Add(Me.cboFunction)
        Me.PanelStandard.Controls.Add(Me.cboChannel)
        Me.PanelStandard.Controls.Add(Me.lblFunction)
        Me.PanelStandard.Controls.Add(Me.lblChannel)
        Me.PanelStandard.Location = New System.Drawing.Point(8, 16)
        Me.PanelStandard.Name = "PanelStandard"
        Me.PanelStandard.Size = New System.Drawing.Size(464, 80)
        Me.PanelStandard.TabIndex = 0
        Me.PanelStandard.Visible = False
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
        Me.lblFunction.TabIndex = 3
        Me.lblFunction.Text = "Relay Function:"
        Me.lblFunction.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblChannel
        '
        Me.lblChannel.Location = New System.Drawing.Point(8, 10)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(136, 16)
        Me.lblChannel.TabIndex = 2
        Me.lblChannel.Text = "Channel Mapping:"
        Me.lblChannel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmRelays
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(512, 304)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBoxRelay)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelays"
        Me.ShowInTaskbar = False
        Me.Text = "frmRelays"
        Me.GroupBoxRelay.ResumeLayout(False)
        Me.Panel848.ResumeLayout(False)
        Me.PanelStandard.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
