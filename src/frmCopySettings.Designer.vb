Partial Class frmCopySettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents cmdAll As System.Windows.Forms.Button
    Friend WithEvents cmdNone As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdContinue As System.Windows.Forms.Button
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents gbFrom As System.Windows.Forms.GroupBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clbFrom As System.Windows.Forms.CheckedListBox
    Friend WithEvents PanelMsg As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents lv1 As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdAll = New System.Windows.Forms.Button
        Me.cmdNone = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdCopy = New System.Windows.Forms.Button
        Me.cmdStop = New System.Windows.Forms.Button
        Me.cmdContinue = New System.Windows.Forms.Button
        Me.PanelMsg = New System.Windows.Forms.Panel
        Me.lblMsg = New System.Windows.Forms.Label
        Me.gbFrom = New System.Windows.Forms.GroupBox
        Me.clbFrom = New System.Windows.Forms.CheckedListBox
        Me.lblFrom = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lv1 = New System.Windows.Forms.ListView
        Me.PanelMsg.SuspendLayout()
        Me.gbFrom.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAll
        '
        Me.cmdAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAll.Location = New System.Drawing.Point(52, 400)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.TabIndex = 3
        Me.cmdAll.Text = "&All"
        '
        'cmdNone
        '
        Me.cmdNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNone.Location = New System.Drawing.Point(140, 400)
        Me.cmdNone.Name = "cmdNone"
        Me.cmdNone.TabIndex = 4
        Me.cmdNone.Text = "&None"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(468, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "&Close"
        '
        'cmdCopy
        '
        Me.cmdCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.Location = New System.Drawing.Point(380, 400)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.TabIndex = 5
        Me.cmdCopy.Text = "Co&py"
        '
        'cmdStop
        '
        Me.cmdStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStop.Location = New System.Drawing.Point(380, 400)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.TabIndex = 6
        Me.cmdStop.Text = "&Stop"
        Me.cmdStop.Visible = False
        '
        'cmdContinue
        '
        Me.cmdContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdContinue.Location = New System.Drawing.Point(380, 400)
        Me.cmdContinue.Name = "cmdContinue"
        Me.cmdContinue.TabIndex = 7
        Me.cmdContinue.Text = "C&ontinue"
        Me.cmdContinue.Visible = False
        '
        'PanelMsg
        '
        Me.PanelMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelMsg.Controls.Add(Me.lblMsg)
        Me.PanelMsg.Location = New System.Drawing.Point(13, 16)
        Me.PanelMsg.Name = "PanelMsg"
        Me.PanelMsg.Size = New System.Drawing.Size(568, 112)
        Me.PanelMsg.TabIndex = 1
        Me.PanelMsg.Visible = False
        '
        'lblMsg
        '
        Me.lblMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMsg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblMsg.Location = New System.Drawing.Point(0, 0)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(564, 108)
        Me.lblMsg.TabIndex = 0
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbFrom
        '
        Me.gbFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFrom.Controls.Add(Me.clbFrom)
        Me.gbFrom.Controls.Add(Me.lblFrom)
        Me.gbFrom.Location = New System.Drawing.Point(13, 16)
        Me.gbFrom.Name = "gbFrom"
        Me.gbFrom.Size = New System.Drawing.Size(568, 112)
        Me.gbFrom.TabIndex = 0
        Me.gbFrom.TabStop = False
        Me.gbFrom.Text = "Copy From"
        '
        'clbFrom
        '
        Me.clbFrom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbFrom.CheckOnClick = True
        Me.clbFrom.Location = New System.Drawing.Point(280, 24)
        Me.clbFrom.Name = "clbFrom"
        Me.clbFrom.Size = New System.Drawing.Size(272, 64)
        Me.clbFrom.TabIndex = 1
        '
        'lblFrom
        '
        Me.lblFrom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFrom.Location = New System.Drawing.Point(16, 44)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(248, 24)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lv1)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(568, 240)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Copy To"
        '
        'lv1
        '
        Me.lv1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lv1.CheckBoxes = True
        Me.lv1.FullRowSelect = True
        Me.lv1.Location = New System.Drawing.Point(16, 24)
        Me.lv1.Name = "lv1"
        Me.lv1.Size = New System.Drawing.Size(536, 200)
        Me.lv1.TabIndex = 0
        Me.lv1.View = System.Windows.Forms.View.Details
        '
        'frmCopySettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 439)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdAll)
        Me.Controls.Add(Me.cmdNone)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.gbFrom)
        Me.Controls.Add(Me.PanelMsg)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopySettings"
        Me.ShowInTaskbar = False
        Me.Text = "Copy Settings"
        Me.PanelMsg.ResumeLayout(False)
        Me.gbFrom.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
