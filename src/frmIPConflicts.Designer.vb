<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmIPConflicts
    Inherits System.Windows.Forms.Form

    'Form-Überschreibungen bereinigen den Komponentenliste.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ColumnDevice As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvConflicts As System.Windows.Forms.ListView
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit dem Windows Form-Designer Reformat Form möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lvConflicts = New System.Windows.Forms.ListView
        Me.ColumnDevice = New System.Windows.Forms.ColumnHeader
        Me.ColumnIP = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMsg.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.Firebrick
        Me.lblMsg.Location = New System.Drawing.Point(14, 16)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(495, 64)
        Me.lblMsg.TabIndex = 5
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(224, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "&OK"
        '
        'lvConflicts
        '
        Me.lvConflicts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnDevice, Me.ColumnIP})
        Me.lvConflicts.FullRowSelect = True
        Me.lvConflicts.Location = New System.Drawing.Point(14, 96)
        Me.lvConflicts.MultiSelect = False
        Me.lvConflicts.Name = "lvConflicts"
        Me.lvConflicts.Size = New System.Drawing.Size(495, 208)
        Me.lvConflicts.TabIndex = 4
        Me.lvConflicts.View = System.Windows.Forms.View.Details
        '
        'ColumnDevice
        '
        Me.ColumnDevice.Text = "Device"
        Me.ColumnDevice.Width = 247
        '
        'ColumnIP
        '
        Me.ColumnIP.Text = "IP Address"
        Me.ColumnIP.Width = 244
        '
        'frmIPConflicts
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 343)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lvConflicts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIPConflicts"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "IP Address Conflicts"
        Me.ResumeLayout(False)

    End Sub

End Class
