<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLoadSnapshot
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkDeviceData As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkNetSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreList As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubnets As System.Windows.Forms.CheckBox
    Friend WithEvents gbFile As System.Windows.Forms.GroupBox
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents OFD1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdAll As System.Windows.Forms.Button
    Friend WithEvents chkAddressBook As System.Windows.Forms.CheckBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLoadSnapshot))
        Me.gbOptions = New System.Windows.Forms.GroupBox
        Me.chkAddressBook = New System.Windows.Forms.CheckBox
        Me.cmdAll = New System.Windows.Forms.Button
        Me.chkNetSettings = New System.Windows.Forms.CheckBox
        Me.chkIgnoreList = New System.Windows.Forms.CheckBox
        Me.chkSubnets = New System.Windows.Forms.CheckBox
        Me.chkDeviceData = New System.Windows.Forms.CheckBox
        Me.cmdLoad = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.gbFile = New System.Windows.Forms.GroupBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.OFD1 = New System.Windows.Forms.OpenFileDialog
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.gbOptions.SuspendLayout()
        Me.gbFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.chkAddressBook)
        Me.gbOptions.Controls.Add(Me.cmdAll)
        Me.gbOptions.Controls.Add(Me.chkNetSettings)
        Me.gbOptions.Controls.Add(Me.chkIgnoreList)
        Me.gbOptions.Controls.Add(Me.chkSubnets)
        Me.gbOptions.Controls.Add(Me.chkDeviceData)
        Me.gbOptions.Location = New System.Drawing.Point(13, 184)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(488, 120)
        Me.gbOptions.TabIndex = 1
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Items to Load"
        '
        'chkAddressBook
        '
        Me.chkAddressBook.Location = New System.Drawing.Point(224, 32)
        Me.chkAddressBook.Name = "chkAddressBook"
        Me.chkAddressBook.Size = New System.Drawing.Size(168, 16)
        Me.chkAddressBook.TabIndex = 3
        Me.chkAddressBook.Text = "Monitor Address Book"
        '
        'cmdAll
        '
        Me.cmdAll.Location = New System.Drawing.Point(408, 53)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(64, 23)
        Me.cmdAll.TabIndex = 5
        Me.cmdAll.Text = "&All"
        '
        'chkNetSettings
        '
        Me.chkNetSettings.Location = New System.Drawing.Point(24, 80)
        Me.chkNetSettings.Name = "chkNetSettings"
        Me.chkNetSettings.Size = New System.Drawing.Size(184, 16)
        Me.chkNetSettings.TabIndex = 2
        Me.chkNetSettings.Text = "Local Network Settings"
        '
        'chkIgnoreList
        '
        Me.chkIgnoreList.Location = New System.Drawing.Point(224, 56)
        Me.chkIgnoreList.Name = "chkIgnoreList"
        Me.chkIgnoreList.Size = New System.Drawing.Size(168, 16)
        Me.chkIgnoreList.TabIndex = 4
        Me.chkIgnoreList.Text = "Ignore List"
        '
        'chkSubnets
        '
        Me.chkSubnets.Location = New System.Drawing.Point(24, 56)
        Me.chkSubnets.Name = "chkSubnets"
        Me.chkSubnets.Size = New System.Drawing.Size(184, 16)
        Me.chkSubnets.TabIndex = 1
        Me.chkSubnets.Text = "Networks and Subnets"
        '
        'chkDeviceData
        '
        Me.chkDeviceData.Location = New System.Drawing.Point(24, 32)
        Me.chkDeviceData.Name = "chkDeviceData"
        Me.chkDeviceData.Size = New System.Drawing.Size(184, 16)
        Me.chkDeviceData.TabIndex = 0
        Me.chkDeviceData.Text = "Device Data:"
        '
        'cmdLoad
        '
        Me.cmdLoad.Location = New System.Drawing.Point(176, 360)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.TabIndex = 2
        Me.cmdLoad.Text = "&Load"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(264, 360)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'gbFile
        '
        Me.gbFile.Controls.Add(Me.cmdBrowse)
        Me.gbFile.Controls.Add(Me.txtFile)
        Me.gbFile.Location = New System.Drawing.Point(13, 96)
        Me.gbFile.Name = "gbFile"
        Me.gbFile.Size = New System.Drawing.Size(488, 72)
        Me.gbFile.TabIndex = 0
        Me.gbFile.TabStop = False
        Me.gbFile.Text = "Snapshot File"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Image = CType(resources.GetObject("cmdBrowse.Image"), System.Drawing.Image)
        Me.cmdBrowse.Location = New System.Drawing.Point(440, 24)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(30, 30)
        Me.cmdBrowse.TabIndex = 1
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(16, 29)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(408, 20)
        Me.txtFile.TabIndex = 0
        Me.txtFile.Text = ""
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblMsg.Location = New System.Drawing.Point(13, 16)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(488, 64)
        Me.lblMsg.TabIndex = 4
        Me.lblMsg.Text = "Loaded snapshots are for viewing purposes only.  In order to update devices, a fu" & _
            "ll system scan must first be performed to retreive the current data."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OFD1
        '
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 332)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(488, 12)
        Me.ProgressBar1.TabIndex = 6
        Me.ProgressBar1.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(13, 312)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(488, 16)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblStatus.Visible = False
        '
        'frmLoadSnapshot
        '
        Me.AcceptButton = Me.cmdLoad
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(514, 399)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.gbOptions)
        Me.Controls.Add(Me.gbFile)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoadSnapshot"
        Me.ShowInTaskbar = False
        Me.Text = "Load Snapshot"
        Me.gbOptions.ResumeLayout(False)
        Me.gbFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
