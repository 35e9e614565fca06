Partial Class frmStartup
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
    Friend WithEvents gb1 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents rbScan As System.Windows.Forms.RadioButton
    Friend WithEvents rbNetworks As System.Windows.Forms.RadioButton
    Friend WithEvents lbSubnets As System.Windows.Forms.ListBox
    Friend WithEvents rbSnapshot As System.Windows.Forms.RadioButton
    Friend WithEvents chkHide As System.Windows.Forms.CheckBox
    Friend WithEvents pbNetworks As System.Windows.Forms.PictureBox
    Friend WithEvents pbScan As System.Windows.Forms.PictureBox
    Friend WithEvents pbSnapshot As System.Windows.Forms.PictureBox
    Friend WithEvents rbLoad As System.Windows.Forms.RadioButton
    Friend WithEvents pbLoad As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStartup))
        Me.gb1 = New System.Windows.Forms.GroupBox
        Me.pbLoad = New System.Windows.Forms.PictureBox
        Me.rbLoad = New System.Windows.Forms.RadioButton
        Me.pbSnapshot = New System.Windows.Forms.PictureBox
        Me.rbSnapshot = New System.Windows.Forms.RadioButton
        Me.pbNetworks = New System.Windows.Forms.PictureBox
        Me.pbScan = New System.Windows.Forms.PictureBox
        Me.lbSubnets = New System.Windows.Forms.ListBox
        Me.rbNetworks = New System.Windows.Forms.RadioButton
        Me.rbScan = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkHide = New System.Windows.Forms.CheckBox
        Me.gb1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb1
        '
        Me.gb1.Controls.Add(Me.pbLoad)
        Me.gb1.Controls.Add(Me.rbLoad)
        Me.gb1.Controls.Add(Me.pbSnapshot)
        Me.gb1.Controls.Add(Me.rbSnapshot)
        Me.gb1.Controls.Add(Me.pbNetworks)
        Me.gb1.Controls.Add(Me.pbScan)
        Me.gb1.Controls.Add(Me.lbSubnets)
        Me.gb1.Controls.Add(Me.rbNetworks)
        Me.gb1.Controls.Add(Me.rbScan)
        Me.gb1.Location = New System.Drawing.Point(13, 16)
        Me.gb1.Name = "gb1"
        Me.gb1.Size = New System.Drawing.Size(400, 328)
        Me.gb1.TabIndex = 0
        Me.gb1.TabStop = False
        Me.gb1.Text = "Please select a task to perform"
        '
        'pbLoad
        '
        Me.pbLoad.Image = CType(resources.GetObject("pbLoad.Image"), System.Drawing.Image)
        Me.pbLoad.Location = New System.Drawing.Point(24, 224)
        Me.pbLoad.Name = "pbLoad"
        Me.pbLoad.Size = New System.Drawing.Size(32, 32)
        Me.pbLoad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbLoad.TabIndex = 9
        Me.pbLoad.TabStop = False
        '
        'rbLoad
        '
        Me.rbLoad.Location = New System.Drawing.Point(80, 228)
        Me.rbLoad.Name = "rbLoad"
        Me.rbLoad.Size = New System.Drawing.Size(304, 24)
        Me.rbLoad.TabIndex = 3
        Me.rbLoad.Text = "Load and view a saved snapshot file"
        '
        'pbSnapshot
        '
        Me.pbSnapshot.Image = CType(resources.GetObject("pbSnapshot.Image"), System.Drawing.Image)
        Me.pbSnapshot.Location = New System.Drawing.Point(24, 272)
        Me.pbSnapshot.Name = "pbSnapshot"
        Me.pbSnapshot.Size = New System.Drawing.Size(32, 32)
        Me.pbSnapshot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbSnapshot.TabIndex = 7
        Me.pbSnapshot.TabStop = False
        '
        'rbSnapshot
        '
        Me.rbSnapshot.Location = New System.Drawing.Point(80, 280)
        Me.rbSnapshot.Name = "rbSnapshot"
        Me.rbSnapshot.Size = New System.Drawing.Size(304, 24)
        Me.rbSnapshot.TabIndex = 4
        Me.rbSnapshot.Text = "Enter Snapshot Mode and add sample devices"
        '
        'pbNetworks
        '
        Me.pbNetworks.Image = CType(resources.GetObject("pbNetworks.Image"), System.Drawing.Image)
        Me.pbNetworks.Location = New System.Drawing.Point(24, 172)
        Me.pbNetworks.Name = "pbNetworks"
        Me.pbNetworks.Size = New System.Drawing.Size(32, 32)
        Me.pbNetworks.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbNetworks.TabIndex = 4
        Me.pbNetworks.TabStop = False
        '
        'pbScan
        '
        Me.pbScan.Image = CType(resources.GetObject("pbScan.Image"), System.Drawing.Image)
        Me.pbScan.Location = New System.Drawing.Point(24, 28)
        Me.pbScan.Name = "pbScan"
        Me.pbScan.Size = New System.Drawing.Size(32, 32)
        Me.pbScan.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbScan.TabIndex = 3
        Me.pbScan.TabStop = False
        '
        'lbSubnets
        '
        Me.lbSubnets.Location = New System.Drawing.Point(88, 64)
        Me.lbSubnets.Name = "lbSubnets"
        Me.lbSubnets.Size = New System.Drawing.Size(288, 95)
        Me.lbSubnets.TabIndex = 1
        '
        'rbNetworks
        '
        Me.rbNetworks.Location = New System.Drawing.Point(80, 176)
        Me.rbNetworks.Name = "rbNetworks"
        Me.rbNetworks.Size = New System.Drawing.Size(304, 24)
        Me.rbNetworks.TabIndex = 2
        Me.rbNetworks.Text = "Modify network settings before scanning"
        '
        'rbScan
        '
        Me.rbScan.Checked = True
        Me.rbScan.Location = New System.Drawing.Point(80, 32)
        Me.rbScan.Name = "rbScan"
        Me.rbScan.Size = New System.Drawing.Size(304, 24)
        Me.rbScan.TabIndex = 0
        Me.rbScan.TabStop = True
        Me.rbScan.Text = "Scan using the current network settings"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(132, 400)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(220, 400)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'chkHide
        '
        Me.chkHide.Location = New System.Drawing.Point(29, 360)
        Me.chkHide.Name = "chkHide"
        Me.chkHide.Size = New System.Drawing.Size(368, 24)
        Me.chkHide.TabIndex = 1
        Me.chkHide.Text = "Don't show this dialog in the future"
        '
        'frmStartup
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(426, 439)
        Me.Controls.Add(Me.chkHide)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gb1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStartup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welcome"
        Me.gb1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
