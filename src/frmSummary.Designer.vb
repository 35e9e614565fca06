<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSummary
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
    Friend WithEvents GroupBoxProps As System.Windows.Forms.GroupBox
    Friend WithEvents txtSoftwareRev As System.Windows.Forms.TextBox
    Friend WithEvents lblSoftwareRev As System.Windows.Forms.Label
    Friend WithEvents txtMacNum As System.Windows.Forms.TextBox
    Friend WithEvents lblMacNum As System.Windows.Forms.Label
    Friend WithEvents LinkConfigure As System.Windows.Forms.LinkLabel
    Friend WithEvents txtChannels As System.Windows.Forms.TextBox
    Friend WithEvents txtBoxType As System.Windows.Forms.TextBox
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblChannels As System.Windows.Forms.Label
    Friend WithEvents lblBoxType As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents txtStartupRev As System.Windows.Forms.TextBox
    Friend WithEvents lblStartupRev As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxProps = New System.Windows.Forms.GroupBox
        Me.txtStartupRev = New System.Windows.Forms.TextBox
        Me.lblStartupRev = New System.Windows.Forms.Label
        Me.txtSoftwareRev = New System.Windows.Forms.TextBox
        Me.lblSoftwareRev = New System.Windows.Forms.Label
        Me.txtMacNum = New System.Windows.Forms.TextBox
        Me.lblMacNum = New System.Windows.Forms.Label
        Me.LinkConfigure = New System.Windows.Forms.LinkLabel
        Me.txtChannels = New System.Windows.Forms.TextBox
        Me.txtBoxType = New System.Windows.Forms.TextBox
        Me.txtIP = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblChannels = New System.Windows.Forms.Label
        Me.lblBoxType = New System.Windows.Forms.Label
        Me.lblIP = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblMsg = New System.Windows.Forms.Label
        Me.GroupBoxProps.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxProps
        '
        Me.GroupBoxProps.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxProps.Controls.Add(Me.txtStartupRev)
        Me.GroupBoxProps.Controls.Add(Me.lblStartupRev)
        Me.GroupBoxProps.Controls.Add(Me.txtSoftwareRev)
        Me.GroupBoxProps.Controls.Add(Me.lblSoftwareRev)
        Me.GroupBoxProps.Controls.Add(Me.txtMacNum)
        Me.GroupBoxProps.Controls.Add(Me.lblMacNum)
        Me.GroupBoxProps.Controls.Add(Me.LinkConfigure)
        Me.GroupBoxProps.Controls.Add(Me.txtChannels)
        Me.GroupBoxProps.Controls.Add(Me.txtBoxType)
        Me.GroupBoxProps.Controls.Add(Me.txtIP)
        Me.GroupBoxProps.Controls.Add(Me.txtName)
        Me.GroupBoxProps.Controls.Add(Me.lblChannels)
        Me.GroupBoxProps.Controls.Add(Me.lblBoxType)
        Me.GroupBoxProps.Controls.Add(Me.lblIP)
        Me.GroupBoxProps.Controls.Add(Me.lblName)
        Me.GroupBoxProps.Location = New System.Drawing.Point(16, 16)
        Me.GroupBoxProps.Name = "GroupBoxProps"
        Me.GroupBoxProps.Size = New System.Drawing.Size(384, 288)
        Me.GroupBoxProps.TabIndex = 0
        Me.GroupBoxProps.TabStop = False
        '
        'txtStartupRev
        '
        Me.txtStartupRev.BackColor = System.Drawing.SystemColors.Control
        Me.txtStartupRev.Location = New System.Drawing.Point(136, 216)
        Me.txtStartupRev.Name = "txtStartupRev"
        Me.txtStartupRev.ReadOnly = True
        Me.txtStartupRev.Size = New System.Drawing.Size(232, 20)
        Me.txtStartupRev.TabIndex = 6
        Me.txtStartupRev.Text = ""
        '
        'lblStartupRev
        '
        Me.lblStartupRev.Location = New System.Drawing.Point(16, 218)
        Me.lblStartupRev.Name = "lblStartupRev"
        Me.lblStartupRev.Size = New System.Drawing.Size(88, 16)
        Me.lblStartupRev.TabIndex = 14
        Me.lblStartupRev.Text = "Startup Rev:"
        Me.lblStartupRev.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSoftwareRev
        '
        Me.txtSoftwareRev.BackColor = System.Drawing.SystemColors.Control
        Me.txtSoftwareRev.Location = New System.Drawing.Point(136, 184)
        Me.txtSoftwareRev.Name = "txtSoftwareRev"
        Me.txtSoftwareRev.ReadOnly = True
        Me.txtSoftwareRev.Size = New System.Drawing.Size(232, 20)
        Me.txtSoftwareRev.TabIndex = 5
        Me.txtSoftwareRev.Text = ""
        '
        'lblSoftwareRev
        '
        Me.lblSoftwareRev.Location = New System.Drawing.Point(16, 186)
        Me.lblSoftwareRev.Name = "lblSoftwareRev"
        Me.lblSoftwareRev.Size = New System.Drawing.Size(88, 16)
        Me.lblSoftwareRev.TabIndex = 13
        Me.lblSoftwareRev.Text = "Software Rev:"
        Me.lblSoftwareRev.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMacNum
        '
        Me.txtMacNum.BackColor = System.Drawing.SystemColors.Control
        Me.txtMacNum.Location = New System.Drawing.Point(136, 56)
        Me.txtMacNum.Name = "txtMacNum"
        Me.txtMacNum.ReadOnly = True
        Me.txtMacNum.Size = New System.Drawing.Size(232, 20)
        Me.txtMacNum.TabIndex = 1
        Me.txtMacNum.Text = ""
        '
        'lblMacNum
        '
        Me.lblMacNum.Location = New System.Drawing.Point(16, 58)
        Me.lblMacNum.Name = "lblMacNum"
        Me.lblMacNum.Size = New System.Drawing.Size(88, 16)
        Me.lblMacNum.TabIndex = 9
        Me.lblMacNum.Text = "Mac Number:"
        Me.lblMacNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LinkConfigure
        '
        Me.LinkConfigure.Location = New System.Drawing.Point(136, 256)
        Me.LinkConfigure.Name = "LinkConfigure"
        Me.LinkConfigure.Size = New System.Drawing.Size(224, 16)
        Me.LinkConfigure.TabIndex = 7
        Me.LinkConfigure.TabStop = True
        Me.LinkConfigure.Text = "Configure Device Manually"
        Me.LinkConfigure.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'txtChannels
        '
        Me.txtChannels.BackColor = System.Drawing.SystemColors.Control
        Me.txtChannels.Location = New System.Drawing.Point(136, 152)
        Me.txtChannels.Name = "txtChannels"
        Me.txtChannels.ReadOnly = True
        Me.txtChannels.Size = New System.Drawing.Size(232, 20)
        Me.txtChannels.TabIndex = 4
        Me.txtChannels.Text = ""
        '
        'txtBoxType
        '
        Me.txtBoxType.BackColor = System.Drawing.SystemColors.Control
        Me.txtBoxType.Location = New System.Drawing.Point(136, 120)
        Me.txtBoxType.Name = "txtBoxType"
        Me.txtBoxType.ReadOnly = True
        Me.txtBoxType.Size = New System.Drawing.Size(232, 20)
        Me.txtBoxType.TabIndex = 3
        Me.txtBoxType.Text = ""
        '
        'txtIP
        '
        Me.txtIP.BackColor = System.Drawing.SystemColors.Control
        Me.txtIP.Location = New System.Drawing.Point(136, 88)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.ReadOnly = True
        Me.txtIP.Size = New System.Drawing.Size(232, 20)
        Me.txtIP.TabIndex = 2
        Me.txtIP.Text = ""
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.SystemColors.Control
        Me.txtName.Location = New System.Drawing.Point(136, 24)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(232, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lblChannels
        '
        Me.lblChannels.Location = New System.Drawing.Point(16, 154)
        Me.lblChannels.Name = "lblChannels"
        Me.lblChannels.Size = New System.Drawing.Size(88, 16)
        Me.lblChannels.TabIndex = 12
        Me.lblChannels.Text = "Channels:"
        Me.lblChannels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBoxType
        '
        Me.lblBoxType.Location = New System.Drawing.Point(16, 122)
        Me.lblBoxType.Name = "lblBoxType"
        Me.lblBoxType.Size = New System.Drawing.Size(88, 16)
        Me.lblBoxType.TabIndex = 11
        Me.lblBoxType.Text = "Device Type:"
        Me.lblBoxType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(16, 90)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(88, 16)
        Me.lblIP.TabIndex = 10
        Me.lblIP.Text = "IP Address:"
        Me.lblIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(16, 26)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(88, 16)
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg.ForeColor = System.Drawing.Color.Firebrick
        Me.lblMsg.Location = New System.Drawing.Point(16, 320)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(384, 80)
        Me.lblMsg.TabIndex = 1
        Me.lblMsg.Text = "This device requires version 1.00 or greater of the tool for configuration."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMsg.Visible = False
        '
        'frmSummary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 416)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.GroupBoxProps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSummary"
        Me.ShowInTaskbar = False
        Me.Text = "frmSummary"
        Me.GroupBoxProps.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
