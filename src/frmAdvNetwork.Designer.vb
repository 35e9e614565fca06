<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvNetwork
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMultiCtl As System.Windows.Forms.Label
    Friend WithEvents txtBroadAddr As System.Windows.Forms.TextBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkMulticastArps As System.Windows.Forms.CheckBox
    Friend WithEvents chkBroadcastArps As System.Windows.Forms.CheckBox
    Friend WithEvents lblBroadAddr As System.Windows.Forms.Label
    Friend WithEvents lbBroadAddr As System.Windows.Forms.ListBox
    Friend WithEvents cboMultiCtl As System.Windows.Forms.ComboBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.txtBroadAddr = New System.Windows.Forms.TextBox
        Me.lbBroadAddr = New System.Windows.Forms.ListBox
        Me.lblBroadAddr = New System.Windows.Forms.Label
        Me.chkBroadcastArps = New System.Windows.Forms.CheckBox
        Me.chkMulticastArps = New System.Windows.Forms.CheckBox
        Me.cboMultiCtl = New System.Windows.Forms.ComboBox
        Me.lblMultiCtl = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdDelete)
        Me.GroupBox1.Controls.Add(Me.cmdAdd)
        Me.GroupBox1.Controls.Add(Me.txtBroadAddr)
        Me.GroupBox1.Controls.Add(Me.lbBroadAddr)
        Me.GroupBox1.Controls.Add(Me.lblBroadAddr)
        Me.GroupBox1.Controls.Add(Me.chkBroadcastArps)
        Me.GroupBox1.Controls.Add(Me.chkMulticastArps)
        Me.GroupBox1.Controls.Add(Me.cboMultiCtl)
        Me.GroupBox1.Controls.Add(Me.lblMultiCtl)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 360)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(296, 318)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(72, 24)
        Me.cmdDelete.TabIndex = 6
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(216, 318)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(72, 24)
        Me.cmdAdd.TabIndex = 5
        Me.cmdAdd.Text = "&Add"
        '
        'txtBroadAddr
        '
        Me.txtBroadAddr.Location = New System.Drawing.Point(40, 320)
        Me.txtBroadAddr.MaxLength = 15
        Me.txtBroadAddr.Name = "txtBroadAddr"
        Me.txtBroadAddr.Size = New System.Drawing.Size(160, 20)
        Me.txtBroadAddr.TabIndex = 4
        Me.txtBroadAddr.Text = ""
        '
        'lbBroadAddr
        '
        Me.lbBroadAddr.Location = New System.Drawing.Point(40, 152)
        Me.lbBroadAddr.Name = "lbBroadAddr"
        Me.lbBroadAddr.Size = New System.Drawing.Size(328, 147)
        Me.lbBroadAddr.TabIndex = 3
        '
        'lblBroadAddr
        '
        Me.lblBroadAddr.Location = New System.Drawing.Point(16, 120)
        Me.lblBroadAddr.Name = "lblBroadAddr"
        Me.lblBroadAddr.Size = New System.Drawing.Size(368, 16)
        Me.lblBroadAddr.TabIndex = 8
        Me.lblBroadAddr.Text = "Subnet Broadcast Addresses:  (example: 192.168.11.255)"
        '
        'chkBroadcastArps
        '
        Me.chkBroadcastArps.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkBroadcastArps.Location = New System.Drawing.Point(16, 88)
        Me.chkBroadcastArps.Name = "chkBroadcastArps"
        Me.chkBroadcastArps.Size = New System.Drawing.Size(184, 16)
        Me.chkBroadcastArps.TabIndex = 2
        Me.chkBroadcastArps.Text = "Send Broadcast Arps:"
        '
        'chkMulticastArps
        '
        Me.chkMulticastArps.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMulticastArps.Location = New System.Drawing.Point(16, 56)
        Me.chkMulticastArps.Name = "chkMulticastArps"
        Me.chkMulticastArps.Size = New System.Drawing.Size(184, 16)
        Me.chkMulticastArps.TabIndex = 1
        Me.chkMulticastArps.Text = "Send Multicast Arps:"
        '
        'cboMultiCtl
        '
        Me.cboMultiCtl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMultiCtl.Location = New System.Drawing.Point(184, 22)
        Me.cboMultiCtl.Name = "cboMultiCtl"
        Me.cboMultiCtl.Size = New System.Drawing.Size(208, 21)
        Me.cboMultiCtl.TabIndex = 0
        '
        'lblMultiCtl
        '
        Me.lblMultiCtl.Location = New System.Drawing.Point(16, 24)
        Me.lblMultiCtl.Name = "lblMultiCtl"
        Me.lblMultiCtl.Size = New System.Drawing.Size(160, 16)
        Me.lblMultiCtl.TabIndex = 7
        Me.lblMultiCtl.Text = "Multiple Control Method:"
        Me.lblMultiCtl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(228, 392)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(140, 392)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'frmAdvNetwork
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(442, 431)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvNetwork"
        Me.ShowInTaskbar = False
        Me.Text = "Advanced Network Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
