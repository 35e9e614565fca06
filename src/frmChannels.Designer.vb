<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChannels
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBoxChannel = New System.Windows.Forms.GroupBox
        Me.lblScroll = New System.Windows.Forms.Label
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.cboNumRings = New System.Windows.Forms.ComboBox
        Me.cboTransmitVol = New System.Windows.Forms.ComboBox
        Me.cboRecordVol = New System.Windows.Forms.ComboBox
        Me.cboCodecType = New System.Windows.Forms.ComboBox
        Me.txtFwdNoAnswer = New System.Windows.Forms.TextBox
        Me.txtFwdBusy = New System.Windows.Forms.TextBox
        Me.txtCIDNumber = New System.Windows.Forms.TextBox
        Me.txtCIDName = New System.Windows.Forms.TextBox
        Me.txtAutoDest = New System.Windows.Forms.TextBox
        Me.txtDialCode = New System.Windows.Forms.TextBox
        Me.chkVOX = New System.Windows.Forms.CheckBox
        Me.lblTransmitVol = New System.Windows.Forms.Label
        Me.lblRecordVol = New System.Windows.Forms.Label
        Me.lblNumRings = New System.Windows.Forms.Label
        Me.lblFwdNoAnswer = New System.Windows.Forms.Label
        Me.lblFwdBusy = New System.Windows.Forms.Label
        Me.lblCodecType = New System.Windows.Forms.Label
        Me.lblCIDNumber = New System.Windows.Forms.Label
        Me.lblCIDName = New System.Windows.Forms.Label
        Me.lblAutoDest = New System.Windows.Forms.Label
        Me.lblDialCode = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBoxChannel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxChannel
        '
        Me.GroupBoxChannel.Controls.Add(Me.lblScroll)
        Me.GroupBoxChannel.Controls.Add(Me.HScrollBar1)
        Me.GroupBoxChannel.Controls.Add(Me.cboNumRings)
        Me.GroupBoxChannel.Controls.Add(Me.cboTransmitVol)
        Me.GroupBoxChannel.Controls.Add(Me.cboRecordVol)
        Me.GroupBoxChannel.Controls.Add(Me.cboCodecType)
        Me.GroupBoxChannel.Controls.Add(Me.txtFwdNoAnswer)
        Me.GroupBoxChannel.Controls.Add(Me.txtFwdBusy)
        Me.GroupBoxChannel.Controls.Add(Me.txtCIDNumber)
        Me.GroupBoxChannel.Controls.Add(Me.txtCIDName)
        Me.GroupBoxChannel.Controls.Add(Me.txtAutoDest)
        Me.GroupBoxChannel.Controls.Add(Me.txtDialCode)
        Me.GroupBoxChannel.Controls.Add(Me.chkVOX)
        Me.GroupBoxChannel.Controls.Add(Me.lblTransmitVol)
        Me.GroupBoxChannel.Controls.Add(Me.lblRecordVol)
        Me.GroupBoxChannel.Controls.Add(Me.lblNumRings)
        Me.GroupBoxChannel.Controls.Add(Me.lblFwdNoAnswer)
        Me.GroupBoxChannel.Controls.Add(Me.lblFwdBusy)
        Me.GroupBoxChannel.Controls.Add(Me.lblCodecType)
        Me.GroupBoxChannel.Controls.Add(Me.lblCIDNumber)
        Me.GroupBoxChannel.Controls.Add(Me.lblCIDName)
        Me.GroupBoxChannel.Controls.Add(Me.lblAutoDest)
        Me.GroupBoxChannel.Controls.Add(Me.lblDialCode)
        Me.GroupBoxChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxChannel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBoxChannel.Location = New System.Drawing.Point(16, 16)
        Me.GroupBoxChannel.Name = "GroupBoxChannel"
        Me.GroupBoxChannel.Size = New System.Drawing.Size(384, 416)
        Me.GroupBoxChannel.TabIndex = 0
        Me.GroupBoxChannel.TabStop = False
        Me.GroupBoxChannel.Text = "Channel"
        '
        'lblScroll
        '
        Me.lblScroll.Location = New System.Drawing.Point(144, 376)
        Me.lblScroll.Name = "lblScroll"
        Me.lblScroll.Size = New System.Drawing.Size(96, 16)
        Me.lblScroll.TabIndex = 22
        Me.lblScroll.Text = "1 of 4"
        Me.lblScroll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(3, 397)
        Me.HScrollBar1.Maximum = 3
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(378, 16)
        Me.HScrollBar1.TabIndex = 11
        '
        'cboNumRings
        '
        Me.cboNumRings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNumRings.Location = New System.Drawing.Point(160, 248)
        Me.cboNumRings.Name = "cboNumRings"
        Me.cboNumRings.Size = New System.Drawing.Size(48, 21)
        Me.cboNumRings.TabIndex = 7
        Me.cboNumRings.Visible = False
        '
        'cboTransmitVol
        '
        Me.cboTransmitVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTransmitVol.Location = New System.Drawing.Point(160, 310)
        Me.cboTransmitVol.MaxDropDownItems = 11
        Me.cboTransmitVol.Name = "cboTransmitVol"
        Me.cboTransmitVol.Size = New System.Drawing.Size(208, 21)
        Me.cboTransmitVol.TabIndex = 9
        Me.cboTransmitVol.Visible = False
        '
        'cboRecordVol
        '
        Me.cboRecordVol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecordVol.Location = New System.Drawing.Point(160, 278)
        Me.cboRecordVol.MaxDropDownItems = 11
        Me.cboRecordVol.Name = "cboRecordVol"
        Me.cboRecordVol.Size = New System.Drawing.Size(208, 21)
        Me.cboRecordVol.TabIndex = 8
        Me.cboRecordVol.Visible = False
        '
        'cboCodecType
        '
        Me.cboCodecType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCodecType.Location = New System.Drawing.Point(160, 152)
        Me.cboCodecType.Name = "cboCodecType"
        Me.cboCodecType.Size = New System.Drawing.Size(208, 21)
        Me.cboCodecType.TabIndex = 4
        Me.cboCodecType.Visible = False
        '
        'txtFwdNoAnswer
        '
        Me.txtFwdNoAnswer.Location = New System.Drawing.Point(160, 216)
        Me.txtFwdNoAnswer.MaxLength = 11
        Me.txtFwdNoAnswer.Name = "txtFwdNoAnswer"
        Me.txtFwdNoAnswer.Size = New System.Drawing.Size(208, 20)
        Me.txtFwdNoAnswer.TabIndex = 6
        Me.txtFwdNoAnswer.Text = ""
        Me.txtFwdNoAnswer.Visible = False
        '
        'txtFwdBusy
        '
        Me.txtFwdBusy.Location = New System.Drawing.Point(160, 184)
        Me.txtFwdBusy.MaxLength = 11
        Me.txtFwdBusy.Name = "txtFwdBusy"
        Me.txtFwdBusy.Size = New System.Drawing.Size(208, 20)
        Me.txtFwdBusy.TabIndex = 5
        Me.txtFwdBusy.Text = ""
        Me.txtFwdBusy.Visible = False
        '
        'txtCIDNumber
        '
        Me.txtCIDNumber.Location = New System.Drawing.Point(160, 120)
        Me.txtCIDNumber.MaxLength = 10
        Me.txtCIDNumber.Name = "txtCIDNumber"
        Me.txtCIDNumber.Size = New System.Drawing.Size(208, 20)
        Me.txtCIDNumber.TabIndex = 3
        Me.txtCIDNumber.Text = ""
        Me.txtCIDNumber.Visible = False
        '
        'txtCIDName
        '
        Me.txtCIDName.Location = New System.Drawing.Point(160, 88)
        Me.txtCIDName.MaxLength = 15
        Me.txtCIDName.Name = "txtCIDName"
        Me.txtCIDName.Size = New System.Drawing.Size(208, 20)
        Me.txtCIDName.TabIndex = 2
        Me.txtCIDName.Text = ""
        Me.txtCIDName.Visible = False
        '
        'txtAutoDest
        '
        Me.txtAutoDest.Location = New System.Drawing.Point(160, 56)
        Me.txtAutoDest.MaxLength = 11
        Me.txtAutoDest.Name = "txtAutoDest"
        Me.txtAutoDest.Size = New System.Drawing.Size(208, 20)
        Me.txtAutoDest.TabIndex = 1
        Me.txtAutoDest.Text = ""
        Me.txtAutoDest.Visible = False
        '
        'txtDialCode
        '
        Me.txtDialCode.Location = New System.Drawing.Point(160, 24)
        Me.txtDialCode.MaxLength = 11
        Me.txtDialCode.Name = "txtDialCode"
        Me.txtDialCode.Size = New System.Drawing.Size(208, 20)
        Me.txtDialCode.TabIndex = 0
        Me.txtDialCode.Text = ""
        '
        'chkVOX
        '
        Me.chkVOX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkVOX.Location = New System.Drawing.Point(16, 344)
        Me.chkVOX.Name = "chkVOX"
        Me.chkVOX.Size = New System.Drawing.Size(160, 16)
        Me.chkVOX.TabIndex = 10
        Me.chkVOX.Text = "Use VOX Activation:"
        Me.chkVOX.Visible = False
        '
        'lblTransmitVol
        '
        Me.lblTransmitVol.Location = New System.Drawing.Point(16, 312)
        Me.lblTransmitVol.Name = "lblTransmitVol"
        Me.lblTransmitVol.Size = New System.Drawing.Size(136, 16)
        Me.lblTransmitVol.TabIndex = 21
        Me.lblTransmitVol.Text = "Audio Output Volume:"
        Me.lblTransmitVol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTransmitVol.Visible = False
        '
        'lblRecordVol
        '
        Me.lblRecordVol.Location = New System.Drawing.Point(16, 280)
        Me.lblRecordVol.Name = "lblRecordVol"
        Me.lblRecordVol.Size = New System.Drawing.Size(136, 16)
        Me.lblRecordVol.TabIndex = 20
        Me.lblRecordVol.Text = "Audio Input Volume:"
        Me.lblRecordVol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRecordVol.Visible = False
        '
        'lblNumRings
        '
        Me.lblNumRings.Location = New System.Drawing.Point(216, 250)
        Me.lblNumRings.Name = "lblNumRings"
        Me.lblNumRings.Size = New System.Drawing.Size(56, 16)
        Me.lblNumRings.TabIndex = 19
        Me.lblNumRings.Text = "Rings"
        Me.lblNumRings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNumRings.Visible = False
        '
        'lblFwdNoAnswer
        '
        Me.lblFwdNoAnswer.Location = New System.Drawing.Point(16, 218)
        Me.lblFwdNoAnswer.Name = "lblFwdNoAnswer"
        Me.lblFwdNoAnswer.Size = New System.Drawing.Size(136, 16)
        Me.lblFwdNoAnswer.TabIndex = 18
        Me.lblFwdNoAnswer.Text = "Call Fwd No Answer:"
        Me.lblFwdNoAnswer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFwdNoAnswer.Visible = False
        '
        'lblFwdBusy
        '
        Me.lblFwdBusy.Location = New System.Drawing.Point(16, 186)
        Me.lblFwdBusy.Name = "lblFwdBusy"
        Me.lblFwdBusy.Size = New System.Drawing.Size(136, 16)
        Me.lblFwdBusy.TabIndex = 17
        Me.lblFwdBusy.Text = "Call Fwd Busy:"
        Me.lblFwdBusy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFwdBusy.Visible = False
        '
        'lblCodecType
        '
        Me.lblCodecType.Location = New System.Drawing.Point(16, 154)
        Me.lblCodecType.Name = "lblCodecType"
        Me.lblCodecType.Size = New System.Drawing.Size(136, 16)
        Me.lblCodecType.TabIndex = 16
        Me.lblCodecType.Text = "Codec Type:"
        Me.lblCodecType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCodecType.Visible = False
        '
        'lblCIDNumber
        '
        Me.lblCIDNumber.Location = New System.Drawing.Point(16, 122)
        Me.lblCIDNumber.Name = "lblCIDNumber"
        Me.lblCIDNumber.Size = New System.Drawing.Size(136, 16)
        Me.lblCIDNumber.TabIndex = 15
        Me.lblCIDNumber.Text = "CID Number:"
        Me.lblCIDNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCIDNumber.Visible = False
        '
        'lblCIDName
        '
        Me.lblCIDName.Location = New System.Drawing.Point(16, 90)
        Me.lblCIDName.Name = "lblCIDName"
        Me.lblCIDName.Size = New System.Drawing.Size(136, 16)
        Me.lblCIDName.TabIndex = 14
        Me.lblCIDName.Text = "CID Name:"
        Me.lblCIDName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCIDName.Visible = False
        '
        'lblAutoDest
        '
        Me.lblAutoDest.Location = New System.Drawing.Point(16, 58)
        Me.lblAutoDest.Name = "lblAutoDest"
        Me.lblAutoDest.Size = New System.Drawing.Size(136, 16)
        Me.lblAutoDest.TabIndex = 13
        Me.lblAutoDest.Text = "Auto Destination:"
        Me.lblAutoDest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAutoDest.Visible = False
        '
        'lblDialCode
        '
        Me.lblDialCode.Location = New System.Drawing.Point(16, 26)
        Me.lblDialCode.Name = "lblDialCode"
        Me.lblDialCode.Size = New System.Drawing.Size(136, 16)
        Me.lblDialCode.TabIndex = 12
        Me.lblDialCode.Text = "Dial Code:"
        Me.lblDialCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(328, 448)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'frmChannels
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 488)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBoxChannel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChannels"
        Me.ShowInTaskbar = False
        Me.Text = "frmChannels"
        Me.GroupBoxChannel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBoxChannel As System.Windows.Forms.GroupBox
    Friend WithEvents lblDialCode As System.Windows.Forms.Label
    Friend WithEvents lblAutoDest As System.Windows.Forms.Label
    Friend WithEvents lblCIDName As System.Windows.Forms.Label
    Friend WithEvents lblCIDNumber As System.Windows.Forms.Label
    Friend WithEvents lblCodecType As System.Windows.Forms.Label
    Friend WithEvents lblTransmitVol As System.Windows.Forms.Label
    Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
    Friend WithEvents txtAutoDest As System.Windows.Forms.TextBox
    Friend WithEvents txtCIDName As System.Windows.Forms.TextBox
    Friend WithEvents txtCIDNumber As System.Windows.Forms.TextBox
    Friend WithEvents cboCodecType As System.Windows.Forms.ComboBox
    Friend WithEvents cboTransmitVol As System.Windows.Forms.ComboBox
    Friend WithEvents txtFwdNoAnswer As System.Windows.Forms.TextBox
    Friend WithEvents txtFwdBusy As System.Windows.Forms.TextBox
    Friend WithEvents lblFwdNoAnswer As System.Windows.Forms.Label
    Friend WithEvents lblFwdBusy As System.Windows.Forms.Label
    Friend WithEvents cboNumRings As System.Windows.Forms.ComboBox
    Friend WithEvents lblNumRings As System.Windows.Forms.Label
    Friend WithEvents cboRecordVol As System.Windows.Forms.ComboBox
    Friend WithEvents lblRecordVol As System.Windows.Forms.Label
    Friend WithEvents chkVOX As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblScroll As System.Windows.Forms.Label
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
#End Region
End Class
