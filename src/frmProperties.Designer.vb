Partial Class frmProperties
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cboLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents lblLogLevel As System.Windows.Forms.Label
    Friend WithEvents lblBoxName As System.Windows.Forms.Label
    Friend WithEvents txtBoxName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxProps As System.Windows.Forms.GroupBox
    Friend WithEvents cboBoxTimeZone As System.Windows.Forms.ComboBox
    Friend WithEvents lblBoxTimeZone As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxComments As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBoxProps = New System.Windows.Forms.GroupBox
        Me.cboBoxTimeZone = New System.Windows.Forms.ComboBox
        Me.lblBoxTimeZone = New System.Windows.Forms.Label
        Me.txtBoxName = New System.Windows.Forms.TextBox
        Me.cboLogLevel = New System.Windows.Forms.ComboBox
        Me.lblLogLevel = New System.Windows.Forms.Label
        Me.lblBoxName = New System.Windows.Forms.Label
        Me.GroupBoxComments = New System.Windows.Forms.GroupBox
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.GroupBoxProps.SuspendLayout()
        Me.GroupBoxComments.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(328, 392)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'GroupBoxProps
        '
        Me.GroupBoxProps.Controls.Add(Me.cboBoxTimeZone)
        Me.GroupBoxProps.Controls.Add(Me.lblBoxTimeZone)
        Me.GroupBoxProps.Controls.Add(Me.txtBoxName)
        Me.GroupBoxProps.Controls.Add(Me.cboLogLevel)
        Me.GroupBoxProps.Controls.Add(Me.lblLogLevel)
        Me.GroupBoxProps.Controls.Add(Me.lblBoxName)
        Me.GroupBoxProps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxProps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBoxProps.Location = New System.Drawing.Point(16, 16)
        Me.GroupBoxProps.Name = "GroupBoxProps"
        Me.GroupBoxProps.Size = New System.Drawing.Size(384, 128)
        Me.GroupBoxProps.TabIndex = 0
        Me.GroupBoxProps.TabStop = False
        Me.GroupBoxProps.Text = "Properties"
        '
        'cboBoxTimeZone
        '
        Me.cboBoxTimeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBoxTimeZone.ItemHeight = 13
        Me.cboBoxTimeZone.Location = New System.Drawing.Point(160, 88)
        Me.cboBoxTimeZone.Name = "cboBoxTimeZone"
        Me.cboBoxTimeZone.Size = New System.Drawing.Size(208, 21)
        Me.cboBoxTimeZone.TabIndex = 2
        '
        'lblBoxTimeZone
        '
        Me.lblBoxTimeZone.Location = New System.Drawing.Point(16, 90)
        Me.lblBoxTimeZone.Name = "lblBoxTimeZone"
        Me.lblBoxTimeZone.Size = New System.Drawing.Size(136, 16)
        Me.lblBoxTimeZone.TabIndex = 5
        Me.lblBoxTimeZone.Text = "Time Zone:"
        Me.lblBoxTimeZone.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBoxName
        '
        Me.txtBoxName.Location = New System.Drawing.Point(160, 24)
        Me.txtBoxName.MaxLength = 19
        Me.txtBoxName.Name = "txtBoxName"
        Me.txtBoxName.Size = New System.Drawing.Size(208, 20)
        Me.txtBoxName.TabIndex = 0
        Me.txtBoxName.Text = ""
        '
        'cboLogLevel
        '
        Me.cboLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLogLevel.ItemHeight = 13
        Me.cboLogLevel.Location = New System.Drawing.Point(160, 56)
        Me.cboLogLevel.Name = "cboLogLevel"
        Me.cboLogLevel.Size = New System.Drawing.Size(208, 21)
        Me.cboLogLevel.TabIndex = 1
        '
        'lblLogLevel
        '
        Me.lblLogLevel.Location = New System.Drawing.Point(16, 58)
        Me.lblLogLevel.Name = "lblLogLevel"
        Me.lblLogLevel.Size = New System.Drawing.Size(136, 16)
        Me.lblLogLevel.TabIndex = 4
        Me.lblLogLevel.Text = "Log Level:"
        Me.lblLogLevel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBoxName
        '
        Me.lblBoxName.Location = New System.Drawing.Point(16, 26)
        Me.lblBoxName.Name = "lblBoxName"
        Me.lblBoxName.Size = New System.Drawing.Size(136, 16)
        Me.lblBoxName.TabIndex = 3
        Me.lblBoxName.Text = "Device Name:"
        Me.lblBoxName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBoxComments
        '
        Me.GroupBoxComments.Controls.Add(Me.txtComments)
        Me.GroupBoxComments.Location = New System.Drawing.Point(16, 160)
        Me.GroupBoxComments.Name = "GroupBoxComments"
        Me.GroupBoxComments.Size = New System.Drawing.Size(384, 216)
        Me.GroupBoxComments.TabIndex = 1
        Me.GroupBoxComments.TabStop = False
        Me.GroupBoxComments.Text = "Comments"
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(16, 24)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(352, 176)
        Me.txtComments.TabIndex = 0
        Me.txtComments.Text = ""
        '
        'frmProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 432)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBoxComments)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.GroupBoxProps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProperties"
        Me.ShowInTaskbar = False
        Me.Text = "frmProperties"
        Me.GroupBoxProps.ResumeLayout(False)
        Me.GroupBoxComments.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
