<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDialCodeLength
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cboLength = New System.Windows.Forms.ComboBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(76, 184)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(164, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg.Location = New System.Drawing.Point(13, 16)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(288, 56)
        Me.lblMsg.TabIndex = 3
        Me.lblMsg.Text = "Please select the dial code length that should be used by all devices in this sys" & _
        "tem."
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboLength
        '
        Me.cboLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLength.Location = New System.Drawing.Point(53, 144)
        Me.cboLength.MaxDropDownItems = 15
        Me.cboLength.Name = "cboLength"
        Me.cboLength.Size = New System.Drawing.Size(208, 21)
        Me.cboLength.TabIndex = 0
        '
        'lblNote
        '
        Me.lblNote.ForeColor = System.Drawing.Color.Firebrick
        Me.lblNote.Location = New System.Drawing.Point(13, 80)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(288, 56)
        Me.lblNote.TabIndex = 4
        Me.lblNote.Text = "Note:  Changing the dial code length may cause current dial codes to become inval" & _
        "id.  All invalid dial codes should be modified and adjusted to the new length."
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmDialCodeLength
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(314, 223)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.cboLength)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialCodeLength"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dial Code Length"
        Me.ResumeLayout(False)

    End Sub
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents lblMsg As System.Windows.Forms.Label
	Friend WithEvents cboLength As System.Windows.Forms.ComboBox
	Friend WithEvents lblNote As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
#End Region 
End Class
