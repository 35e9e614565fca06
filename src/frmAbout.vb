Option Strict Off
Option Explicit On
Public Class frmAbout
	Inherits System.Windows.Forms.Form

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim oSystemVersion As Version
        Dim sFullVersion As String
        Dim oBaseKey As Microsoft.Win32.RegistryKey

        Try
            Dim sSPLevel As String
            Dim iSPLevel As Integer

            Me.Icon = frmMaine.DefInstance.Icon
            Me.Text = "About " & WhoAmITitle
            lblTitle.Text = WhoAmITitle
            lblVersion.Text = "Version: " & WhoAmIVersion
            lblCopyright.Text = WhoAmICopyRight
            lblDisclaimer.Text = "Warning:  This computer program is protected by copyright law and international treaties.  Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent possible under the law."
            ' The label is cleared first, so if anything below throws, it stays blank instead of
            ' keeping its designer text.
            lblFramework.Text = ""

            oSystemVersion = System.Environment.Version
            sFullVersion = "Microsoft .NET Framework " & oSystemVersion.Major & "." & oSystemVersion.Minor & "." & oSystemVersion.Build
            oBaseKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\NET Framework Setup\NDP\v" & oSystemVersion.Major & "." & oSystemVersion.Minor & "." & oSystemVersion.Build)
            If Not oBaseKey Is Nothing Then
                sSPLevel = "SP"
                ' GetValue returns the default 0 when the SP value is missing, so no suffix is
                ' added; a stored 2 appends " SP2".
                iSPLevel = CInt(oBaseKey.GetValue(sSPLevel, 0))
                If iSPLevel > 0 Then
                    sFullVersion &= " " & sSPLevel & iSPLevel
                End If
            End If
            lblFramework.Text = sFullVersion

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' oBaseKey is declared outside the Try so this block can close it; it is still Nothing
            ' when the registry key does not exist or an earlier step threw.
            If Not oBaseKey Is Nothing Then
                oBaseKey.Close()
            End If
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

End Class
