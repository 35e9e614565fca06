Option Strict Off
Option Explicit On
Partial Class frmAddRelayEntry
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
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtRelayNum = New System.Windows.Forms.TextBox
		Me.txtDialCode = New System.Windows.Forms.TextBox
		Me.lblRelayNum = New System.Windows.Forms.Label
		Me.lblDialCode = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtRelayNum)
		Me.GroupBox1.Controls.Add(Me.txtDialCode)
		Me.GroupBox1.Controls.Add(Me.lblRelayNum)
		Me.GroupBox1.Controls.Add(Me.lblDialCode)
		Me.GroupBox1.Location = New System.Drawing.Point(13, 16)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(288, 96)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		'
		'txtRelayNum
		'
		Me.txtRelayNum.Location = New System.Drawing.Point(128, 56)
		Me.txtRelayNum.MaxLength = 1
		Me.txtRelayNum.Name = "txtRelayNum"
		Me.txtRelayNum.Size = New System.Drawing.Size(144, 20)
		Me.txtRelayNum.TabIndex = 1
		Me.txtRelayNum.Text = ""
		'
		'txtDialCode
		'
		Me.txtDialCode.Location = New System.Drawing.Point(128, 24)
		Me.txtDialCode.MaxLength = 11
		Me.txtDialCode.Name = "txtDialCode"
		Me.txtDialCode.Size = New System.Drawing.Size(144, 20)
		Me.txtDialCode.TabIndex = 0
		Me.txtDialCode.Text = ""
		'
		'lblRelayNum
		'
		Me.lblRelayNum.Location = New System.Drawing.Point(16, 56)
		Me.lblRelayNum.Name = "lblRelayNum"
		Me.lblRelayNum.Size = New System.Drawing.Size(100, 20)
		Me.lblRelayNum.TabIndex = 3
		Me.lblRelayNum.Text = "Relay Number:"
		Me.lblRelayNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblDialCode
		'
		Me.lblDialCode.Location = New System.Drawing.Point(16, 24)
		Me.lblDialCode.Name = "lblDialCode"
		Me.lblDialCode.Size = New System.Drawing.Size(100, 20)
		Me.lblDialCode.TabIndex = 2
		Me.lblDialCode.Text = "Dial Code:"
		Me.lblDialCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(164, 128)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "&Cancel"
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(76, 128)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.TabIndex = 1
		Me.cmdOK.Text = "&OK"
		'
		'frmAddRelayEntry
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(314, 167)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAddRelayEntry"
		Me.ShowInTaskbar = False
		Me.Text = "Add Relay Entry"
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents lblDialCode As System.Windows.Forms.Label
	Friend WithEvents lblRelayNum As System.Windows.Forms.Label
	Friend WithEvents txtDialCode As System.Windows.Forms.TextBox
	Friend WithEvents txtRelayNum As System.Windows.Forms.TextBox
#End Region 
End Class
