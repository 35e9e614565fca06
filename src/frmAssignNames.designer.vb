<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAssignNames
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents chMac As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdAssign As System.Windows.Forms.Button
    Friend WithEvents gbFormat As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtStartNum As System.Windows.Forms.TextBox
    Friend WithEvents lblPrefix As System.Windows.Forms.Label
    Friend WithEvents lblStartNum As System.Windows.Forms.Label
    Friend WithEvents chType As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cboMinNumberLen As System.Windows.Forms.ComboBox
    Friend WithEvents lblMinNumberLen As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdAll = New System.Windows.Forms.Button
        Me.cmdNone = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lv1 = New System.Windows.Forms.ListView
        Me.chMac = New System.Windows.Forms.ColumnHeader
        Me.chType = New System.Windows.Forms.ColumnHeader
        Me.chName = New System.Windows.Forms.ColumnHeader
        Me.gbFormat = New System.Windows.Forms.GroupBox
        Me.cboMinNumberLen = New System.Windows.Forms.ComboBox
        Me.lblMinNumberLen = New System.Windows.Forms.Label
        Me.lblExample = New System.Windows.Forms.Label
        Me.lblStartNum = New System.Windows.Forms.Label
        Me.lblPrefix = New System.Windows.Forms.Label
        Me.txtStartNum = New System.Windows.Forms.TextBox
        Me.txtPrefix = New System.Windows.Forms.TextBox
        Me.cmdAssign = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.gbFormat.SuspendLayout()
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
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
        '
        'lv1
        '
        Me.lv1.CheckBoxes = True
        Me.lv1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chMac, Me.chType, Me.chName})
        Me.lv1.FullRowSelect = True
        Me.lv1.Location = New System.Drawing.Point(13, 128)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(568, 256)
        Me.lv1.TabIndex = 1
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'chMac
        '
        Me.chMac.Text = "Mac Number"
        Me.chMac.Width = 141
        '
        'chType
        '
        Me.chType.Text = "Type"
        Me.chType.Width = 128
        '
        'chName
        '
        Me.chName.Text = "Name"
        Me.chName.Width = 295
        '
        'gbFormat
        '
        Me.gbFormat.Controls.Add(Me.cboMinNumberLen)
        Me.gbFormat.Controls.Add(Me.lblMinNumberLen)
        Me.gbFormat.Controls.Add(Me.lblExample)
        Me.gbFormat.Controls.Add(Me.lblStartNum)
        Me.gbFormat.Controls.Add(Me.lblPrefix)
        Me.gbFormat.Controls.Add(Me.txtStartNum)
        Me.gbFormat.Controls.Add(Me.txtPrefix)
        Me.gbFormat.Location = New System.Drawing.Point(13, 16)
        Me.gbFormat.Name = "gbFormat"
        Me.gbFormat.Size = New System.Drawing.Size(568, 96)
        Me.gbFormat.TabIndex = 0
        Me.gbFormat.TabStop = False
        Me.gbFormat.Text = "Format To Use For Assignments"
        '
        'cboMinNumberLen
        '
        Me.cboMinNumberLen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMinNumberLen.Location = New System.Drawing.Point(424, 62)
        Me.cboMinNumberLen.Name = "cboMinNumberLen"
        Me.cboMinNumberLen.Size = New System.Drawing.Size(128, 21)
        Me.cboMinNumberLen.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.cboMinNumberLen, "Adds leading zeros to numbers as necessary for sorting purposes")
        '
        'lblMinNumberLen
        '
        Me.lblMinNumberLen.Location = New System.Drawing.Point(288, 64)
        Me.lblMinNumberLen.Name = "lblMinNumberLen"
        Me.lblMinNumberLen.Size = New System.Drawing.Size(120, 16)
        Me.lblMinNumberLen.TabIndex = 6
        Me.lblMinNumberLen.Text = "Min Number Length:"
        Me.lblMinNumberLen.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExample
        '
        Me.lblExample.Location = New System.Drawing.Point(72, 64)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(200, 16)
        Me.lblExample.TabIndex = 5
        Me.lblExample.Text = "( ex. - Speaker 1, Speaker 2... )"
        Me.lblExample.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStartNum
        '
        Me.lblStartNum.Location = New System.Drawing.Point(288, 32)
        Me.lblStartNum.Name = "lblStartNum"
        Me.lblStartNum.Size = New System.Drawing.Size(120, 20)
        Me.lblStartNum.TabIndex = 4
        Me.lblStartNum.Text = "Starting Number:"
        Me.lblStartNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPrefix
        '
        Me.lblPrefix.Location = New System.Drawing.Point(16, 32)
        Me.lblPrefix.Name = "lblPrefix"
        Me.lblPrefix.Size = New System.Drawing.Size(48, 20)
        Me.lblPrefix.TabIndex = 3
        Me.lblPrefix.Text = "Prefix:"
        Me.lblPrefix.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStartNum
        '
        Me.txtStartNum.Location = New System.Drawing.Point(424, 32)
        Me.txtStartNum.MaxLength = 4
        Me.txtStartNum.Name = "txtStartNum"
        Me.txtStartNum.Size = New System.Drawing.Size(128, 20)
        Me.txtStartNum.TabIndex = 1
        Me.txtStartNum.Text = ""
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(72, 32)
        Me.txtPrefix.MaxLength = 15
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(200, 20)
        Me.txtPrefix.TabIndex = 0
        Me.txtPrefix.Text = ""
        '
        'cmdAssign
        '
        Me.cmdAssign.Location = New System.Drawing.Point(382, 400)
        Me.cmdAssign.Name = "cmdAssign"
        Me.cmdAssign.TabIndex = 4
        Me.cmdAssign.Text = "&Assign"
        '
        'frmAssignNames
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 439)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdNone)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lv1)
        Me.Controls.Add(Me.gbFormat)
        Me.Controls.Add(Me.cmdAssign)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAssignNames"
        Me.ShowInTaskbar = False
        Me.Text = "Assign Device Names"
        Me.gbFormat.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
