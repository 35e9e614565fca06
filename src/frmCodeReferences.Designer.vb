<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCodeReferences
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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdModify As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdPreserve As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCodeReferences))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cmdModify = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdPreserve = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(20, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(68, 8)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(370, 40)
        Me.lblMsg.TabIndex = 4
        Me.lblMsg.Text = "System features exist that reference the existing dial code.  What would you like " & _
            "to do with these references?"
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdModify
        '
        Me.cmdModify.Location = New System.Drawing.Point(22, 64)
        Me.cmdModify.Name = "cmdModify"
        Me.cmdModify.Size = New System.Drawing.Size(136, 24)
        Me.cmdModify.TabIndex = 0
        Me.cmdModify.Text = "&Modify to New Code"
        Me.ToolTip1.SetToolTip(Me.cmdModify, "References to the old code will be modified to use the new code.")
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(170, 64)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(80, 24)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Cl&ear"
        Me.ToolTip1.SetToolTip(Me.cmdClear, "References to the old code will be removed from the system.")
        '
        'cmdPreserve
        '
        Me.cmdPreserve.Location = New System.Drawing.Point(262, 64)
        Me.cmdPreserve.Name = "cmdPreserve"
        Me.cmdPreserve.Size = New System.Drawing.Size(80, 24)
        Me.cmdPreserve.TabIndex = 2
        Me.cmdPreserve.Text = "&Preserve"
        Me.ToolTip1.SetToolTip(Me.cmdPreserve, "References to the old code will not be changed.")
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(356, 64)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "The dial code will not be changed.")
        '
        'frmCodeReferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 103)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdPreserve)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdModify)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCodeReferences"
        Me.ShowInTaskbar = False
        Me.Text = "Dial Code References"
        Me.ResumeLayout(False)

    End Sub

End Class
