Partial Class frmSubnet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents cmdDelete As System.Windows.Forms.Button
    Public WithEvents cmdDeleteAll As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public WithEvents imgUpperDot2 As System.Windows.Forms.PictureBox
    Public WithEvents imgUpperDot1 As System.Windows.Forms.PictureBox
    Public WithEvents imgLowerDot2 As System.Windows.Forms.PictureBox
    Public WithEvents imgLowerDot1 As System.Windows.Forms.PictureBox
    Public WithEvents lblUpper As System.Windows.Forms.Label
    Public WithEvents lblLower As System.Windows.Forms.Label
    Public WithEvents frameIPPool As System.Windows.Forms.GroupBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cboSubnetType As System.Windows.Forms.ComboBox
    Public WithEvents txtDesc As System.Windows.Forms.TextBox
    Public WithEvents lblSubnetType As System.Windows.Forms.Label
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Public WithEvents lblSubnet As System.Windows.Forms.Label
    Public WithEvents imgSubDot1 As System.Windows.Forms.PictureBox
    Public WithEvents imgSubDot2 As System.Windows.Forms.PictureBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents grdIP As System.Windows.Forms.DataGrid
    Public WithEvents txtUpper2 As System.Windows.Forms.TextBox
    Public WithEvents txtUpper1 As System.Windows.Forms.TextBox
    Public WithEvents txtLower2 As System.Windows.Forms.TextBox
    Public WithEvents txtLower1 As System.Windows.Forms.TextBox
    Public WithEvents txtUpper0 As System.Windows.Forms.TextBox
    Public WithEvents txtLower0 As System.Windows.Forms.TextBox
    Public WithEvents txtSubnet0 As System.Windows.Forms.TextBox
    Public WithEvents txtSubnet1 As System.Windows.Forms.TextBox
    Public WithEvents txtSubnet2 As System.Windows.Forms.TextBox
    Public WithEvents lblNetMask As System.Windows.Forms.Label
    Friend WithEvents lblGateway As System.Windows.Forms.Label
    Public WithEvents txtMask0 As System.Windows.Forms.TextBox
    Public WithEvents txtMask1 As System.Windows.Forms.TextBox
    Public WithEvents txtMask2 As System.Windows.Forms.TextBox
    Public WithEvents imgMaskDot1 As System.Windows.Forms.PictureBox
    Public WithEvents imgMaskDot2 As System.Windows.Forms.PictureBox
    Public WithEvents txtGateway0 As System.Windows.Forms.TextBox
    Public WithEvents txtGateway1 As System.Windows.Forms.TextBox
    Public WithEvents txtGateway2 As System.Windows.Forms.TextBox
    Public WithEvents imgGWDot1 As System.Windows.Forms.PictureBox
    Public WithEvents imgGWDot2 As System.Windows.Forms.PictureBox
    Public WithEvents txtGateway3 As System.Windows.Forms.TextBox
    Public WithEvents imgGWDot3 As System.Windows.Forms.PictureBox
    Public WithEvents txtMask3 As System.Windows.Forms.TextBox
    Public WithEvents imgMaskDot3 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSubnet))
        Me.frameIPPool = New System.Windows.Forms.GroupBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdDeleteAll = New System.Windows.Forms.Button
        Me.txtUpper2 = New System.Windows.Forms.TextBox
        Me.txtUpper1 = New System.Windows.Forms.TextBox
        Me.txtLower2 = New System.Windows.Forms.TextBox
        Me.txtLower1 = New System.Windows.Forms.TextBox
        Me.txtUpper0 = New System.Windows.Forms.TextBox
        Me.txtLower0 = New System.Windows.Forms.TextBox
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.imgUpperDot2 = New System.Windows.Forms.PictureBox
        Me.imgUpperDot1 = New System.Windows.Forms.PictureBox
        Me.imgLowerDot2 = New System.Windows.Forms.PictureBox
        Me.imgLowerDot1 = New System.Windows.Forms.PictureBox
        Me.lblUpper = New System.Windows.Forms.Label
        Me.lblLower = New System.Windows.Forms.Label
        Me.grdIP = New System.Windows.Forms.DataGrid
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtGateway3 = New System.Windows.Forms.TextBox
        Me.imgGWDot3 = New System.Windows.Forms.PictureBox
        Me.txtMask3 = New System.Windows.Forms.TextBox
        Me.imgMaskDot3 = New System.Windows.Forms.PictureBox
        Me.txtGateway0 = New System.Windows.Forms.TextBox
        Me.txtGateway1 = New System.Windows.Forms.TextBox
        Me.txtGateway2 = New System.Windows.Forms.TextBox
        Me.imgGWDot1 = New System.Windows.Forms.PictureBox
        Me.imgGWDot2 = New System.Windows.Forms.PictureBox
        Me.txtMask0 = New System.Windows.Forms.TextBox
        Me.txtMask1 = New System.Windows.Forms.TextBox
        Me.txtMask2 = New System.Windows.Forms.TextBox
        Me.imgMaskDot1 = New System.Windows.Forms.PictureBox
        Me.imgMaskDot2 = New System.Windows.Forms.PictureBox
        Me.lblGateway = New System.Windows.Forms.Label
        Me.lblNetMask = New System.Windows.Forms.Label
        Me.cboSubnetType = New System.Windows.Forms.ComboBox
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.txtSubnet0 = New System.Windows.Forms.TextBox
        Me.txtSubnet1 = New System.Windows.Forms.TextBox
        Me.txtSubnet2 = New System.Windows.Forms.TextBox
        Me.lblSubnetType = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblSubnet = New System.Windows.Forms.Label
        Me.imgSubDot1 = New System.Windows.Forms.PictureBox
        Me.imgSubDot2 = New System.Windows.Forms.PictureBox
        Me.frameIPPool.SuspendLayout()
        CType(Me.grdIP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'frameIPPool
        '
        Me.frameIPPool.BackColor = System.Drawing.SystemColors.Control
        Me.frameIPPool.Controls.Add(Me.cmdDelete)
        Me.frameIPPool.Controls.Add(Me.cmdDeleteAll)
        Me.frameIPPool.Controls.Add(Me.txtUpper2)
        Me.frameIPPool.Controls.Add(Me.txtUpper1)
        Me.frameIPPool.Controls.Add(Me.txtLower2)
        Me.frameIPPool.Controls.Add(Me.txtLower1)
        Me.frameIPPool.Controls.Add(Me.txtUpper0)
        Me.frameIPPool.Controls.Add(Me.txtLower0)
        Me.frameIPPool.Controls.Add(Me.cmdAdd)
        Me.frameIPPool.Controls.Add(Me.imgUpperDot2)
        Me.frameIPPool.Controls.Add(Me.imgUpperDot1)
        Me.frameIPPool.Controls.Add(Me.imgLowerDot2)
        Me.frameIPPool.Controls.Add(Me.imgLowerDot1)
        Me.frameIPPool.Controls.Add(Me.lblUpper)
        Me.frameIPPool.Controls.Add(Me.lblLower)
        Me.frameIPPool.Controls.Add(Me.grdIP)
        Me.frameIPPool.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameIPPool.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frameIPPool.Location = New System.Drawing.Point(16, 216)
        Me.frameIPPool.Name = "frameIPPool"
        Me.frameIPPool.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameIPPool.Size = New System.Drawing.Size(402, 241)
        Me.frameIPPool.TabIndex = 1
        Me.frameIPPool.TabStop = False
        Me.frameIPPool.Text = "IP Addresses"
        '
        'cmdDelete
        '
        Me.cmdDelete.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDelete.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDelete.Location = New System.Drawing.Point(164, 88)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(73, 25)
        Me.cmdDelete.TabIndex = 8
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdDeleteAll
        '
        Me.cmdDeleteAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDeleteAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDeleteAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDeleteAll.Location = New System.Drawing.Point(248, 88)
        Me.cmdDeleteAll.Name = "cmdDeleteAll"
        Me.cmdDeleteAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDeleteAll.Size = New System.Drawing.Size(73, 25)
        Me.cmdDeleteAll.TabIndex = 9
        Me.cmdDeleteAll.Text = "Delete A&ll"
        '
        'txtUpper2
        '
        Me.txtUpper2.AcceptsReturn = True
        Me.txtUpper2.AutoSize = False
        Me.txtUpper2.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpper2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUpper2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpper2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUpper2.Location = New System.Drawing.Point(264, 56)
        Me.txtUpper2.MaxLength = 3
        Me.txtUpper2.Name = "txtUpper2"
        Me.txtUpper2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUpper2.Size = New System.Drawing.Size(33, 20)
        Me.txtUpper2.TabIndex = 5
        Me.txtUpper2.Tag = "2"
        Me.txtUpper2.Text = ""
        '
        'txtUpper1
        '
        Me.txtUpper1.AcceptsReturn = True
        Me.txtUpper1.AutoSize = False
        Me.txtUpper1.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpper1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUpper1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpper1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUpper1.Location = New System.Drawing.Point(208, 56)
        Me.txtUpper1.MaxLength = 3
        Me.txtUpper1.Name = "txtUpper1"
        Me.txtUpper1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUpper1.Size = New System.Drawing.Size(33, 20)
        Me.txtUpper1.TabIndex = 4
        Me.txtUpper1.Tag = "1"
        Me.txtUpper1.Text = ""
        '
        'txtLower2
        '
        Me.txtLower2.AcceptsReturn = True
        Me.txtLower2.AutoSize = False
        Me.txtLower2.BackColor = System.Drawing.SystemColors.Window
        Me.txtLower2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLower2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLower2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLower2.Location = New System.Drawing.Point(264, 24)
        Me.txtLower2.MaxLength = 3
        Me.txtLower2.Name = "txtLower2"
        Me.txtLower2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLower2.Size = New System.Drawing.Size(33, 20)
        Me.txtLower2.TabIndex = 2
        Me.txtLower2.Tag = "2"
        Me.txtLower2.Text = ""
        '
        'txtLower1
        '
        Me.txtLower1.AcceptsReturn = True
        Me.txtLower1.AutoSize = False
        Me.txtLower1.BackColor = System.Drawing.SystemColors.Window
        Me.txtLower1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLower1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLower1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLower1.Location = New System.Drawing.Point(208, 24)
        Me.txtLower1.MaxLength = 3
        Me.txtLower1.Name = "txtLower1"
        Me.txtLower1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLower1.Size = New System.Drawing.Size(33, 20)
        Me.txtLower1.TabIndex = 1
        Me.txtLower1.Tag = "1"
        Me.txtLower1.Text = ""
        '
        'txtUpper0
        '
        Me.txtUpper0.AcceptsReturn = True
        Me.txtUpper0.AutoSize = False
        Me.txtUpper0.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpper0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUpper0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpper0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUpper0.Location = New System.Drawing.Point(152, 56)
        Me.txtUpper0.MaxLength = 3
        Me.txtUpper0.Name = "txtUpper0"
        Me.txtUpper0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUpper0.Size = New System.Drawing.Size(33, 20)
        Me.txtUpper0.TabIndex = 3
        Me.txtUpper0.Tag = "0"
        Me.txtUpper0.Text = ""
        '
        'txtLower0
        '
        Me.txtLower0.AcceptsReturn = True
        Me.txtLower0.AutoSize = False
        Me.txtLower0.BackColor = System.Drawing.SystemColors.Window
        Me.txtLower0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLower0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLower0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLower0.Location = New System.Drawing.Point(152, 24)
        Me.txtLower0.MaxLength = 3
        Me.txtLower0.Name = "txtLower0"
        Me.txtLower0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLower0.Size = New System.Drawing.Size(33, 20)
        Me.txtLower0.TabIndex = 0
        Me.txtLower0.Tag = "0"
        Me.txtLower0.Text = ""
        '
        'cmdAdd
        '
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(80, 88)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(73, 25)
        Me.cmdAdd.TabIndex = 6
        Me.cmdAdd.Text = "&Add"
        '
        'imgUpperDot2
        '
        Me.imgUpperDot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgUpperDot2.Image = CType(resources.GetObject("imgUpperDot2.Image"), System.Drawing.Image)
        Me.imgUpperDot2.Location = New System.Drawing.Point(248, 65)
        Me.imgUpperDot2.Name = "imgUpperDot2"
        Me.imgUpperDot2.Size = New System.Drawing.Size(11, 11)
        Me.imgUpperDot2.TabIndex = 15
        Me.imgUpperDot2.TabStop = False
        '
        'imgUpperDot1
        '
        Me.imgUpperDot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgUpperDot1.Image = CType(resources.GetObject("imgUpperDot1.Image"), System.Drawing.Image)
        Me.imgUpperDot1.Location = New System.Drawing.Point(192, 65)
        Me.imgUpperDot1.Name = "imgUpperDot1"
        Me.imgUpperDot1.Size = New System.Drawing.Size(11, 11)
        Me.imgUpperDot1.TabIndex = 16
        Me.imgUpperDot1.TabStop = False
        '
        'imgLowerDot2
        '
        Me.imgLowerDot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLowerDot2.Image = CType(resources.GetObject("imgLowerDot2.Image"), System.Drawing.Image)
        Me.imgLowerDot2.Location = New System.Drawing.Point(248, 33)
        Me.imgLowerDot2.Name = "imgLowerDot2"
        Me.imgLowerDot2.Size = New System.Drawing.Size(11, 11)
        Me.imgLowerDot2.TabIndex = 17
        Me.imgLowerDot2.TabStop = False
        '
        'imgLowerDot1
        '
        Me.imgLowerDot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgLowerDot1.Image = CType(resources.GetObject("imgLowerDot1.Image"), System.Drawing.Image)
        Me.imgLowerDot1.Location = New System.Drawing.Point(192, 33)
        Me.imgLowerDot1.Name = "imgLowerDot1"
        Me.imgLowerDot1.Size = New System.Drawing.Size(11, 11)
        Me.imgLowerDot1.TabIndex = 18
        Me.imgLowerDot1.TabStop = False
        '
        'lblUpper
        '
        Me.lblUpper.BackColor = System.Drawing.SystemColors.Control
        Me.lblUpper.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUpper.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpper.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUpper.Location = New System.Drawing.Point(16, 58)
        Me.lblUpper.Name = "lblUpper"
        Me.lblUpper.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUpper.Size = New System.Drawing.Size(120, 17)
        Me.lblUpper.TabIndex = 11
        Me.lblUpper.Text = "Upper Host ID:"
        Me.lblUpper.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLower
        '
        Me.lblLower.BackColor = System.Drawing.SystemColors.Control
        Me.lblLower.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLower.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLower.Location = New System.Drawing.Point(16, 26)
        Me.lblLower.Name = "lblLower"
        Me.lblLower.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLower.Size = New System.Drawing.Size(120, 17)
        Me.lblLower.TabIndex = 10
        Me.lblLower.Text = "Lower Host ID:"
        Me.lblLower.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grdIP
        '
        Me.grdIP.CaptionVisible = False
        Me.grdIP.DataMember = ""
        Me.grdIP.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdIP.Location = New System.Drawing.Point(16, 128)
        Me.grdIP.Name = "grdIP"
        Me.grdIP.ReadOnly = True
        Me.grdIP.Size = New System.Drawing.Size(368, 96)
        Me.grdIP.TabIndex = 7
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(225, 472)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(65, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(145, 472)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(65, 25)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtGateway3)
        Me.Frame1.Controls.Add(Me.imgGWDot3)
        Me.Frame1.Controls.Add(Me.txtMask3)
        Me.Frame1.Controls.Add(Me.imgMaskDot3)
        Me.Frame1.Controls.Add(Me.txtGateway0)
        Me.Frame1.Controls.Add(Me.txtGateway1)
        Me.Frame1.Controls.Add(Me.txtGateway2)
        Me.Frame1.Controls.Add(Me.imgGWDot1)
        Me.Frame1.Controls.Add(Me.imgGWDot2)
        Me.Frame1.Controls.Add(Me.txtMask0)
        Me.Frame1.Controls.Add(Me.txtMask1)
        Me.Frame1.Controls.Add(Me.txtMask2)
        Me.Frame1.Controls.Add(Me.imgMaskDot1)
        Me.Frame1.Controls.Add(Me.imgMaskDot2)
        Me.Frame1.Controls.Add(Me.lblGateway)
        Me.Frame1.Controls.Add(Me.lblNetMask)
        Me.Frame1.Controls.Add(Me.cboSubnetType)
        Me.Frame1.Controls.Add(Me.txtDesc)
        Me.Frame1.Controls.Add(Me.txtSubnet0)
        Me.Frame1.Controls.Add(Me.txtSubnet1)
        Me.Frame1.Controls.Add(Me.txtSubnet2)
        Me.Frame1.Controls.Add(Me.lblSubnetType)
        Me.Frame1.Controls.Add(Me.lblDesc)
        Me.Frame1.Controls.Add(Me.lblSubnet)
        Me.Frame1.Controls.Add(Me.imgSubDot1)
        Me.Frame1.Controls.Add(Me.imgSubDot2)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 16)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(402, 184)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Subnet Information"
        '
        'txtGateway3
        '
        Me.txtGateway3.AcceptsReturn = True
        Me.txtGateway3.AutoSize = False
        Me.txtGateway3.BackColor = System.Drawing.SystemColors.Window
        Me.txtGateway3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGateway3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGateway3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGateway3.Location = New System.Drawing.Point(320, 144)
        Me.txtGateway3.MaxLength = 3
        Me.txtGateway3.Name = "txtGateway3"
        Me.txtGateway3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGateway3.Size = New System.Drawing.Size(33, 20)
        Me.txtGateway3.TabIndex = 12
        Me.txtGateway3.Tag = "3"
        Me.txtGateway3.Text = ""
        '
        'imgGWDot3
        '
        Me.imgGWDot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgGWDot3.Image = CType(resources.GetObject("imgGWDot3.Image"), System.Drawing.Image)
        Me.imgGWDot3.Location = New System.Drawing.Point(304, 153)
        Me.imgGWDot3.Name = "imgGWDot3"
        Me.imgGWDot3.Size = New System.Drawing.Size(11, 11)
        Me.imgGWDot3.TabIndex = 39
        Me.imgGWDot3.TabStop = False
        '
        'txtMask3
        '
        Me.txtMask3.AcceptsReturn = True
        Me.txtMask3.AutoSize = False
        Me.txtMask3.BackColor = System.Drawing.SystemColors.Window
        Me.txtMask3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMask3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMask3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMask3.Location = New System.Drawing.Point(320, 114)
        Me.txtMask3.MaxLength = 3
        Me.txtMask3.Name = "txtMask3"
        Me.txtMask3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMask3.Size = New System.Drawing.Size(33, 20)
        Me.txtMask3.TabIndex = 8
        Me.txtMask3.Tag = "3"
        Me.txtMask3.Text = ""
        '
        'imgMaskDot3
        '
        Me.imgMaskDot3.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgMaskDot3.Image = CType(resources.GetObject("imgMaskDot3.Image"), System.Drawing.Image)
        Me.imgMaskDot3.Location = New System.Drawing.Point(304, 123)
        Me.imgMaskDot3.Name = "imgMaskDot3"
        Me.imgMaskDot3.Size = New System.Drawing.Size(11, 11)
        Me.imgMaskDot3.TabIndex = 37
        Me.imgMaskDot3.TabStop = False
        '
        'txtGateway0
        '
        Me.txtGateway0.AcceptsReturn = True
        Me.txtGateway0.AutoSize = False
        Me.txtGateway0.BackColor = System.Drawing.SystemColors.Window
        Me.txtGateway0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGateway0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGateway0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGateway0.Location = New System.Drawing.Point(152, 144)
        Me.txtGateway0.MaxLength = 3
        Me.txtGateway0.Name = "txtGateway0"
        Me.txtGateway0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGateway0.Size = New System.Drawing.Size(33, 20)
        Me.txtGateway0.TabIndex = 9
        Me.txtGateway0.Tag = "0"
        Me.txtGateway0.Text = ""
        '
        'txtGateway1
        '
        Me.txtGateway1.AcceptsReturn = True
        Me.txtGateway1.AutoSize = False
        Me.txtGateway1.BackColor = System.Drawing.SystemColors.Window
        Me.txtGateway1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGateway1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGateway1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGateway1.Location = New System.Drawing.Point(208, 144)
        Me.txtGateway1.MaxLength = 3
        Me.txtGateway1.Name = "txtGateway1"
        Me.txtGateway1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGateway1.Size = New System.Drawing.Size(33, 20)
        Me.txtGateway1.TabIndex = 10
        Me.txtGateway1.Tag = "1"
        Me.txtGateway1.Text = ""
        '
        'txtGateway2
        '
        Me.txtGateway2.AcceptsReturn = True
        Me.txtGateway2.AutoSize = False
        Me.txtGateway2.BackColor = System.Drawing.SystemColors.Window
        Me.txtGateway2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGateway2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGateway2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGateway2.Location = New System.Drawing.Point(264, 144)
        Me.txtGateway2.MaxLength = 3
        Me.txtGateway2.Name = "txtGateway2"
        Me.txtGateway2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGateway2.Size = New System.Drawing.Size(33, 20)
        Me.txtGateway2.TabIndex = 11
        Me.txtGateway2.Tag = "2"
        Me.txtGateway2.Text = ""
        '
        'imgGWDot1
        '
        Me.imgGWDot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgGWDot1.Image = CType(resources.GetObject("imgGWDot1.Image"), System.Drawing.Image)
        Me.imgGWDot1.Location = New System.Drawing.Point(192, 153)
        Me.imgGWDot1.Name = "imgGWDot1"
        Me.imgGWDot1.Size = New System.Drawing.Size(11, 11)
        Me.imgGWDot1.TabIndex = 34
        Me.imgGWDot1.TabStop = False
        '
        'imgGWDot2
        '
        Me.imgGWDot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgGWDot2.Image = CType(resources.GetObject("imgGWDot2.Image"), System.Drawing.Image)
        Me.imgGWDot2.Location = New System.Drawing.Point(248, 153)
        Me.imgGWDot2.Name = "imgGWDot2"
        Me.imgGWDot2.Size = New System.Drawing.Size(11, 11)
        Me.imgGWDot2.TabIndex = 35
        Me.imgGWDot2.TabStop = False
        '
        'txtMask0
        '
        Me.txtMask0.AcceptsReturn = True
        Me.txtMask0.AutoSize = False
        Me.txtMask0.BackColor = System.Drawing.SystemColors.Window
        Me.txtMask0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMask0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMask0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMask0.Location = New System.Drawing.Point(152, 114)
        Me.txtMask0.MaxLength = 3
        Me.txtMask0.Name = "txtMask0"
        Me.txtMask0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMask0.Size = New System.Drawing.Size(33, 20)
        Me.txtMask0.TabIndex = 5
        Me.txtMask0.Tag = "0"
        Me.txtMask0.Text = ""
        '
        'txtMask1
        '
        Me.txtMask1.AcceptsReturn = True
        Me.txtMask1.AutoSize = False
        Me.txtMask1.BackColor = System.Drawing.SystemColors.Window
        Me.txtMask1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMask1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMask1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMask1.Location = New System.Drawing.Point(208, 114)
        Me.txtMask1.MaxLength = 3
        Me.txtMask1.Name = "txtMask1"
        Me.txtMask1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMask1.Size = New System.Drawing.Size(33, 20)
        Me.txtMask1.TabIndex = 6
        Me.txtMask1.Tag = "1"
        Me.txtMask1.Text = ""
        '
        'txtMask2
        '
        Me.txtMask2.AcceptsReturn = True
        Me.txtMask2.AutoSize = False
        Me.txtMask2.BackColor = System.Drawing.SystemColors.Window
        Me.txtMask2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtMask2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMask2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMask2.Location = New System.Drawing.Point(264, 114)
        Me.txtMask2.MaxLength = 3
        Me.txtMask2.Name = "txtMask2"
        Me.txtMask2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMask2.Size = New System.Drawing.Size(33, 20)
        Me.txtMask2.TabIndex = 7
        Me.txtMask2.Tag = "2"
        Me.txtMask2.Text = ""
        '
        'imgMaskDot1
        '
        Me.imgMaskDot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgMaskDot1.Image = CType(resources.GetObject("imgMaskDot1.Image"), System.Drawing.Image)
        Me.imgMaskDot1.Location = New System.Drawing.Point(192, 123)
        Me.imgMaskDot1.Name = "imgMaskDot1"
        Me.imgMaskDot1.Size = New System.Drawing.Size(11, 11)
        Me.imgMaskDot1.TabIndex = 29
        Me.imgMaskDot1.TabStop = False
        '
        'imgMaskDot2
        '
        Me.imgMaskDot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgMaskDot2.Image = CType(resources.GetObject("imgMaskDot2.Image"), System.Drawing.Image)
        Me.imgMaskDot2.Location = New System.Drawing.Point(248, 123)
        Me.imgMaskDot2.Name = "imgMaskDot2"
        Me.imgMaskDot2.Size = New System.Drawing.Size(11, 11)
        Me.imgMaskDot2.TabIndex = 30
        Me.imgMaskDot2.TabStop = False
        '
        'lblGateway
        '
        Me.lblGateway.Location = New System.Drawing.Point(16, 146)
        Me.lblGateway.Name = "lblGateway"
        Me.lblGateway.Size = New System.Drawing.Size(120, 17)
        Me.lblGateway.TabIndex = 17
        Me.lblGateway.Text = "Gateway IP Address:"
        Me.lblGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNetMask
        '
        Me.lblNetMask.BackColor = System.Drawing.SystemColors.Control
        Me.lblNetMask.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNetMask.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetMask.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNetMask.Location = New System.Drawing.Point(16, 116)
        Me.lblNetMask.Name = "lblNetMask"
        Me.lblNetMask.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNetMask.Size = New System.Drawing.Size(120, 17)
        Me.lblNetMask.TabIndex = 16
        Me.lblNetMask.Text = "Subnet Mask:"
        Me.lblNetMask.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSubnetType
        '
        Me.cboSubnetType.BackColor = System.Drawing.SystemColors.Window
        Me.cboSubnetType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSubnetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubnetType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSubnetType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSubnetType.Location = New System.Drawing.Point(152, 53)
        Me.cboSubnetType.Name = "cboSubnetType"
        Me.cboSubnetType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSubnetType.Size = New System.Drawing.Size(232, 21)
        Me.cboSubnetType.TabIndex = 1
        '
        'txtDesc
        '
        Me.txtDesc.AcceptsReturn = True
        Me.txtDesc.AutoSize = False
        Me.txtDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDesc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDesc.Location = New System.Drawing.Point(152, 23)
        Me.txtDesc.MaxLength = 20
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDesc.Size = New System.Drawing.Size(232, 20)
        Me.txtDesc.TabIndex = 0
        Me.txtDesc.Text = ""
        '
        'txtSubnet0
        '
        Me.txtSubnet0.AcceptsReturn = True
        Me.txtSubnet0.AutoSize = False
        Me.txtSubnet0.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubnet0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubnet0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubnet0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubnet0.Location = New System.Drawing.Point(152, 84)
        Me.txtSubnet0.MaxLength = 3
        Me.txtSubnet0.Name = "txtSubnet0"
        Me.txtSubnet0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubnet0.Size = New System.Drawing.Size(33, 20)
        Me.txtSubnet0.TabIndex = 2
        Me.txtSubnet0.Tag = "0"
        Me.txtSubnet0.Text = ""
        '
        'txtSubnet1
        '
        Me.txtSubnet1.AcceptsReturn = True
        Me.txtSubnet1.AutoSize = False
        Me.txtSubnet1.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubnet1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubnet1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubnet1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubnet1.Location = New System.Drawing.Point(208, 84)
        Me.txtSubnet1.MaxLength = 3
        Me.txtSubnet1.Name = "txtSubnet1"
        Me.txtSubnet1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubnet1.Size = New System.Drawing.Size(33, 20)
        Me.txtSubnet1.TabIndex = 3
        Me.txtSubnet1.Tag = "1"
        Me.txtSubnet1.Text = ""
        '
        'txtSubnet2
        '
        Me.txtSubnet2.AcceptsReturn = True
        Me.txtSubnet2.AutoSize = False
        Me.txtSubnet2.BackColor = System.Drawing.SystemColors.Window
        Me.txtSubnet2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSubnet2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubnet2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSubnet2.Location = New System.Drawing.Point(264, 84)
        Me.txtSubnet2.MaxLength = 3
        Me.txtSubnet2.Name = "txtSubnet2"
        Me.txtSubnet2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSubnet2.Size = New System.Drawing.Size(33, 20)
        Me.txtSubnet2.TabIndex = 4
        Me.txtSubnet2.Tag = "2"
        Me.txtSubnet2.Text = ""
        '
        'lblSubnetType
        '
        Me.lblSubnetType.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubnetType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubnetType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubnetType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubnetType.Location = New System.Drawing.Point(16, 55)
        Me.lblSubnetType.Name = "lblSubnetType"
        Me.lblSubnetType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubnetType.Size = New System.Drawing.Size(120, 17)
        Me.lblSubnetType.TabIndex = 14
        Me.lblSubnetType.Text = "Subnet Type:"
        Me.lblSubnetType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDesc
        '
        Me.lblDesc.BackColor = System.Drawing.SystemColors.Control
        Me.lblDesc.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDesc.Location = New System.Drawing.Point(16, 25)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDesc.Size = New System.Drawing.Size(120, 17)
        Me.lblDesc.TabIndex = 13
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubnet
        '
        Me.lblSubnet.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubnet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubnet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubnet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubnet.Location = New System.Drawing.Point(16, 86)
        Me.lblSubnet.Name = "lblSubnet"
        Me.lblSubnet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSubnet.Size = New System.Drawing.Size(120, 17)
        Me.lblSubnet.TabIndex = 15
        Me.lblSubnet.Text = "Subnet Address:"
        Me.lblSubnet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'imgSubDot1
        '
        Me.imgSubDot1.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgSubDot1.Image = CType(resources.GetObject("imgSubDot1.Image"), System.Drawing.Image)
        Me.imgSubDot1.Location = New System.Drawing.Point(192, 93)
        Me.imgSubDot1.Name = "imgSubDot1"
        Me.imgSubDot1.Size = New System.Drawing.Size(11, 11)
        Me.imgSubDot1.TabIndex = 24
        Me.imgSubDot1.TabStop = False
        '
        'imgSubDot2
        '
        Me.imgSubDot2.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgSubDot2.Image = CType(resources.GetObject("imgSubDot2.Image"), System.Drawing.Image)
        Me.imgSubDot2.Location = New System.Drawing.Point(248, 93)
        Me.imgSubDot2.Name = "imgSubDot2"
        Me.imgSubDot2.Size = New System.Drawing.Size(11, 11)
        Me.imgSubDot2.TabIndex = 25
        Me.imgSubDot2.TabStop = False
        '
        'frmSubnet
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(434, 511)
        Me.Controls.Add(Me.frameIPPool)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubnet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subnet Configuration"
        Me.frameIPPool.ResumeLayout(False)
        CType(Me.grdIP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
