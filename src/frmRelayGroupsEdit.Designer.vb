Option Strict Off
Option Explicit On
Partial Class frmRelayGroupsEdit
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.gbGroup = New System.Windows.Forms.GroupBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtDialCode = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblDialCode = New System.Windows.Forms.Label
        Me.gbMembers = New System.Windows.Forms.GroupBox
        Me.lvMembers = New System.Windows.Forms.ListView
        Me.colCode = New System.Windows.Forms.ColumnHeader
        Me.colRelay = New System.Windows.Forms.ColumnHeader
        Me.cmdAddMem = New System.Windows.Forms.Button
        Me.cmdRemoveMem = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.gbGroup.SuspendLayout()
        Me.gbMembers.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbGroup
        '
        Me.gbGroup.Controls.Add(Me.txtName)
        Me.gbGroup.Controls.Add(Me.txtDialCode)
        Me.gbGroup.Controls.Add(Me.lblName)
        Me.gbGroup.Controls.Add(Me.lblDialCode)
        Me.gbGroup.Location = New System.Drawing.Point(13, 12)
        Me.gbGroup.Name = "gbGroup"
        Me.gbGroup.Size = New System.Drawing.Size(320, 88)
        Me.gbGroup.TabIndex = 0
        Me.gbGroup.TabStop = False
        Me.gbGroup.Text = "Group"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(112, 52)
        Me.txtName.MaxLength = 30
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(192, 20)
        Me.txtName.TabIndex = 1
        '
        'txtDialCode
        '
        Me.txtDialCode.Location = New System.Drawing.Point(112, 22)
        Me.txtDialCode.MaxLength = 11
        Me.txtDialCode.Name = "txtDialCode"
        Me.txtDialCode.Size = New System.Drawing.Size(96, 20)
        Me.txtDialCode.TabIndex = 0
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(16, 52)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(90, 20)
        Me.lblName.TabIndex = 3
        Me.lblName.Text = "Group Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDialCode
        '
        Me.lblDialCode.Location = New System.Drawing.Point(16, 22)
        Me.lblDialCode.Name = "lblDialCode"
        Me.lblDialCode.Size = New System.Drawing.Size(90, 20)
        Me.lblDialCode.TabIndex = 2
        Me.lblDialCode.Text = "Dial Code:"
        Me.lblDialCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gbMembers
        '
        Me.gbMembers.Controls.Add(Me.lvMembers)
        Me.gbMembers.Controls.Add(Me.cmdAddMem)
        Me.gbMembers.Controls.Add(Me.cmdRemoveMem)
        Me.gbMembers.Location = New System.Drawing.Point(13, 108)
        Me.gbMembers.Name = "gbMembers"
        Me.gbMembers.Size = New System.Drawing.Size(320, 216)
        Me.gbMembers.TabIndex = 1
        Me.gbMembers.TabStop = False
        Me.gbMembers.Text = "Member Relays"
        '
        'lvMembers
        '
        Me.lvMembers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCode, Me.colRelay})
        Me.lvMembers.FullRowSelect = True
        Me.lvMembers.HideSelection = False
        Me.lvMembers.Location = New System.Drawing.Point(16, 22)
        Me.lvMembers.Name = "lvMembers"
        Me.lvMembers.Size = New System.Drawing.Size(192, 178)
        Me.lvMembers.TabIndex = 0
        Me.lvMembers.View = System.Windows.Forms.View.Details
        '
        'colCode
        '
        Me.colCode.Text = "Dial Code"
        Me.colCode.Width = 100
        '
        'colRelay
        '
        Me.colRelay.Text = "Relay"
        Me.colRelay.Width = 70
        '
        'cmdAddMem
        '
        Me.cmdAddMem.Location = New System.Drawing.Point(224, 22)
        Me.cmdAddMem.Name = "cmdAddMem"
        Me.cmdAddMem.Size = New System.Drawing.Size(80, 23)
        Me.cmdAddMem.TabIndex = 1
        Me.cmdAddMem.Text = "&Add..."
        '
        'cmdRemoveMem
        '
        Me.cmdRemoveMem.Location = New System.Drawing.Point(224, 54)
        Me.cmdRemoveMem.Name = "cmdRemoveMem"
        Me.cmdRemoveMem.Size = New System.Drawing.Size(80, 23)
        Me.cmdRemoveMem.TabIndex = 2
        Me.cmdRemoveMem.Text = "&Remove"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(180, 336)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(92, 336)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'frmRelayGroupsEdit
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(346, 372)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.gbMembers)
        Me.Controls.Add(Me.gbGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelayGroupsEdit"
        Me.ShowInTaskbar = False
        Me.Text = "Relay Group"
        Me.gbGroup.ResumeLayout(False)
        Me.gbMembers.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbGroup As System.Windows.Forms.GroupBox
    Friend WithEvents lblDialCode As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents gbMembers As System.Windows.Forms.GroupBox
    Friend WithEvents lvMembers As System.Windows.Forms.ListView
    Friend WithEvents colCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRelay As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdAddMem As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveMem As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
#End Region
End Class
