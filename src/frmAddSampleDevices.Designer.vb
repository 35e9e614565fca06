<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddSampleDevices
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents gbSubnet As System.Windows.Forms.GroupBox
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents lblGateway As System.Windows.Forms.Label
    Friend WithEvents lblMask As System.Windows.Forms.Label
    Friend WithEvents cboSubnet As System.Windows.Forms.ComboBox
    Friend WithEvents grdDevices As System.Windows.Forms.DataGrid
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdContinue As System.Windows.Forms.Button
    Friend WithEvents PanelMsg As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.gbSubnet = New System.Windows.Forms.GroupBox
        Me.cmdNew = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.lblGateway = New System.Windows.Forms.Label
        Me.lblMask = New System.Windows.Forms.Label
        Me.cboSubnet = New System.Windows.Forms.ComboBox
        Me.grdDevices = New System.Windows.Forms.DataGrid
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdContinue = New System.Windows.Forms.Button
        Me.PanelMsg = New System.Windows.Forms.Panel
        Me.lblMsg = New System.Windows.Forms.Label
        Me.gbSubnet.SuspendLayout()
        CType(Me.grdDevices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(216, 392)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "&Add"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(304, 392)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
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
        Me.gbSubnet.Text = "Subnet To Use For Added Devices"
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
        Me.lblGateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGateway.Location = New System.Drawing.Point(360, 56)
        Me.lblGateway.Name = "lblGateway"
        Me.lblGateway.Size = New System.Drawing.Size(192, 24)
        Me.lblGateway.TabIndex = 4
        Me.lblGateway.Text = "Gateway:"
        Me.lblGateway.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMask
        '
        Me.lblMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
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
        'grdDevices
        '
        Me.grdDevices.CaptionVisible = False
        Me.grdDevices.DataMember = ""
        Me.grdDevices.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdDevices.Location = New System.Drawing.Point(13, 128)
        Me.grdDevices.Name = "grdDevices"
        Me.grdDevices.Size = New System.Drawing.Size(568, 248)
        Me.grdDevices.TabIndex = 1
        '
        'cmdStop
        '
        Me.cmdStop.Location = New System.Drawing.Point(216, 392)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.TabIndex = 3
        Me.cmdStop.Text = "&Stop"
        Me.cmdStop.Visible = False
        '
        'cmdContinue
        '
        Me.cmdContinue.Location = New System.Drawing.Point(216, 392)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.TabIndex = 4
        Me.cmdContinue.Text = "C&ontinue"
        Me.cmdContinue.Visible = False
        '
        'PanelMsg
        '
        Me.PanelMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelMsg.Controls.Add(Me.lblMsg)
        Me.PanelMsg.Location = New System.Drawing.Point(13, 16)
        Me.PanelMsg.Name = "PanelMsg"
        Me.PanelMsg.Size = New System.Drawing.Size(568, 96)
        Me.PanelMsg.TabIndex = 6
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
        Me.lblMsg.Text = "Please wait while devices are added to the system..."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAddSampleDevices
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(594, 431)
        Me.Controls.Add(Me.grdDevices)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.gbSubnet)
        Me.Controls.Add(Me.PanelMsg)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddSampleDevices"
        Me.ShowInTaskbar = False
        Me.Text = "Add Sample Devices"
        Me.gbSubnet.ResumeLayout(False)
        CType(Me.grdDevices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMsg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
