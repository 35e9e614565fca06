Partial Class frmAssignDialCodes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdAll As System.Windows.Forms.Button
    Friend WithEvents cmdNone As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lv1 As System.Windows.Forms.ListView
    Friend WithEvents cmdAssign As System.Windows.Forms.Button
    Friend WithEvents gbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDialCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblDialCode As System.Windows.Forms.Label
    Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
    Friend WithEvents chkCIDName As System.Windows.Forms.CheckBox
    Friend WithEvents chkCIDNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chCID As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelMsg As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdContinue As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdAll = New System.Windows.Forms.Button
        Me.cmdNone = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lv1 = New System.Windows.Forms.ListView
        Me.chDevice = New System.Windows.Forms.ColumnHeader
        Me.chChannel = New System.Windows.Forms.ColumnHeader
        Me.chCID = New System.Windows.Forms.ColumnHeader
        Me.chDialCode = New System.Windows.Forms.ColumnHeader
        Me.gbSettings = New System.Windows.Forms.GroupBox
        Me.chkCIDNumber = New System.Windows.Forms.CheckBox
        Me.chkCIDName = New System.Windows.Forms.CheckBox
        Me.txtDialCode = New System.Windows.Forms.TextBox
        Me.lblDialCode = New System.Windows.Forms.Label
        Me.cmdAssign = New System.Windows.Forms.Button
        Me.PanelMsg = New System.Windows.Forms.Panel
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdContinue = New System.Windows.Forms.Button
        Me.gbSettings.SuspendLayout()
        Me.PanelMsg.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAll
        '
        Me.cmdAll.Location = New System.Drawing.Point(54, 400)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.TabIndex = 2
        Me.cmdAll.Text = "A&ll"
        '
        'cmdNone
        '
        Me.cmdNone.Location = New System.Drawing.Point(142, 400)
        Me.cmdNone.Name = "cmdNone"
        Me.cmdNone.TabIndex = 3
        Me.cmdNone.Text = "&None"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(466, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Text = "&Close"
        '
        'lv1
        '
        Me.lv1.CheckBoxes = True
        Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chDevice, Me.chChannel, Me.chCID, Me.chDialCode})
        Me.lv1.FullRowSelect = True
        Me.lv1.Location = New System.Drawing.Point(13, 128)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(568, 256)
        Me.lv1.TabIndex = 1
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'chDevice
        '
        Me.chDevice.Text = "Device"
        Me.chDevice.Width = 188
        '
        'chChannel
        '
        Me.chChannel.Text = "Channel"
        Me.chChannel.Width = 63
        '
        'chCID
        '
        Me.chCID.Text = "Caller ID"
        Me.chCID.Width = 183
        '
        'chDialCode
        '
        Me.chDialCode.Text = "Dial Code"
        Me.chDialCode.Width = 130
        '
        'gbSettings
        '
        Me.gbSettings.Controls.Add(Me.chkCIDNumber)
        Me.gbSettings.Controls.Add(Me.chkCIDName)
        Me.gbSettings.Controls.Add(Me.txtDialCode)
        Me.gbSettings.Controls.Add(Me.lblDialCode)
        Me.gbSettings.Location = New System.Drawing.Point(13, 16)
        Me.gbSettings.Name = "gbSettings"
        Me.gbSettings.Size = New System.Drawing.Size(568, 96)
        Me.gbSettings.TabIndex = 0
        Me.gbSettings.TabStop = False
        Me.gbSettings.Text = "Assignment Settings"
        '
        'chkCIDNumber
        '
        Me.chkCIDNumber.Location = New System.Drawing.Point(312, 56)
        Me.chkCIDNumber.Name = "chkCIDNumber"
        Me.chkCIDNumber.Size = New System.Drawing.Size(240, 20)
        Me.chkCIDNumber.TabIndex = 2
        Me.chkCIDNumber.Text = "Use Dial Code for CID Number"
        '
        'chkCIDName
        '
        Me.chkCIDName.Location = New System.Drawing.Point(312, 24)
        Me.chkCIDName.Name = "chkCIDName"
        Me.chkCIDName.Size = New System.Drawing.Size(240, 20)
        Me.chkCIDName.TabIndex = 1
        Me.chkCIDName.Text = "Use Dial Code for CID Name"
        '
        'txtDialCode
        '
        Me.txtDialCode.Location = New System.Drawing.Point(128, 40)
        Me.txtDialCode.MaxLength = 11
        Me.txtDialCode.Name = "txtDialCode"
        Me.txtDialCode.Size = New System.Drawing.Size(136, 20)
        Me.txtDialCode.TabIndex = 0
        Me.txtDialCode.Text = ""
        '
        'lblDialCode
        '
        Me.lblDialCode.Location = New System.Drawing.Point(16, 40)
        Me.lblDialCode.Name = "lblDialCode"
        Me.lblDialCode.Size = New System.Drawing.Size(96, 20)
        Me.lblDialCode.TabIndex = 3
        Me.lblDialCode.Text = "First Dial Code:"
        Me.lblDialCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdAssign
        '
        Me.cmdAssign.Location = New System.Drawing.Point(382, 400)
        Me.cmdAssign.Name = "cmdAssign"
        Me.cmdAssign.TabIndex = 4
        Me.cmdAssign.Text = "&Assign"
        '
        'PanelMsg
        '
        Me.PanelMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelMsg.Controls.Add(Me.lblMsg)
        Me.PanelMsg.Location = New System.Drawing.Point(13, 16)
        Me.PanelMsg.Name = "PanelMsg"
        Me.PanelMsg.Size = New System.Drawing.Size(568, 96)
        Me.PanelMsg.TabIndex = 8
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
        Me.lblMsg.Text = "Please wait while dial codes are assigned to channels..."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdStop
        '
        Me.cmdStop.Location = New System.Drawing.Point(382, 400)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.TabIndex = 5
        Me.cmdStop.Text = "&Stop"
        Me.cmdStop.Visible = False
        '
        'cmdContinue
        '
        Me.cmdContinue.Location = New System.Drawing.Point(382, 400)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.TabIndex = 6
        Me.cmdContinue.Text = "C&ontinue"
        Me.cmdContinue.Visible = False
        '
        'frmAssignDialCodes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 439)
        Me.Controls.Add(Me.gbSettings)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdNone)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.cmdAssign)
        Me.Controls.Add(Me.PanelMsg)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAssignDialCodes"
        Me.ShowInTaskbar = False
        Me.Text = "Assign Dial Codes"
        Me.gbSettings.ResumeLayout(False)
        Me.PanelMsg.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
