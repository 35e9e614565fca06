' A modal dialog for editing one address-book entry. The caller fills the public Entry fields
' before showing it, and Load copies them into the text boxes. On OK, the trimmed input is checked
' in order: the description must be non-empty and not already in use, the host must be non-empty
' and a valid IP if it looks numeric, and the user name must be non-empty. Only then are the
' fields overwritten and DialogResult set to OK. Errors in any handler are logged rather than
' raised.
Option Strict On
Option Explicit On 

Public Class frmAddressEntry
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' EntryIDNum is never edited here; it is passed with the description to the uniqueness check.
    ''' </summary>
    Public EntryIDNum As Integer, EntryDescription As String, EntryHost As String
    Public EntryRemotePath As String, EntryUserName As String

    ''' <summary>
    ''' The Entry fields must be set before the form loads, because they are read only here.
    ''' </summary>
    Private Sub frmAddressEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = VIP102Tool.frmMaine.DefInstance.Icon
            txtDescription.Text = Me.EntryDescription
            txtHost.Text = Me.EntryHost
            txtRemotePath.Text = Me.EntryRemotePath
            txtUserName.Text = Me.EntryUserName
        Catch ex As Exception
            Call VIP102Tool.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Setting DialogResult closes the form when it was shown with ShowDialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            Call VIP102Tool.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim MsgValue As String, Desc As String, Host As String, RemotePath As String
            Dim UserName As String, goodEntry As Boolean = True
            ' Besides trimming, the description is also passed through removeSpace before every
            ' check.
            Desc = modUtility.removeSpace(Trim(txtDescription.Text))
            Host = Trim(txtHost.Text)
            RemotePath = Trim(txtRemotePath.Text)
            UserName = Trim(txtUserName.Text)
            ' The cleaned values are written back so the user sees exactly what was validated.
            txtDescription.Text = Desc
            txtHost.Text = Host
            txtRemotePath.Text = RemotePath
            txtUserName.Text = UserName
            ' Each check runs only while goodEntry is still True, so only the first failure is
            ' reported and focused.
            If goodEntry Then
                If (Desc.Length = 0) Then
                    goodEntry = False
                    MsgValue = "A valid description is required for this entry."
                    MsgBox(MsgValue, MsgBoxStyle.Exclamation, "Description Required")
                    txtDescription.Focus()
                Else
                    'This is very important.  Is the description already being used?
                    If dbAccess.AddressBookDescUsed(Desc, EntryIDNum) Then
                        goodEntry = False
                        MsgValue = "A unique description is required for this entry."
                        MsgBox(MsgValue, MsgBoxStyle.Exclamation, "Description In Use")
                        txtDescription.Focus()
                    End If
                End If
            End If
            If goodEntry Then
                If (Host.Length = 0) Then
                    goodEntry = False
                Else
                    ' Only hosts that AllIPDigits accepts must pass ValidIP and are rewritten by
                    ' FixIP; any other non-empty host is kept as typed.
                    If modUtility.AllIPDigits(Host) Then
                        If Not modUtility.ValidIP(Host, False) Then
                            goodEntry = False
                        Else
                            'Change all leading zeros to the preferred format:
                            Host = modUtility.FixIP(Host)
                            txtHost.Text = Host
                        End If
                    End If
                End If
                ' A single message covers both an empty host and a rejected IP.
                If Not goodEntry Then
                    MsgValue = "A valid FTP host name or IP address is required for this entry."
                    MsgBox(MsgValue, MsgBoxStyle.Exclamation, "Valid Host Required")
                    txtHost.Focus()
                End If
            End If
            If goodEntry Then
                If (UserName.Length = 0) Then
                    goodEntry = False
                    MsgValue = "A valid user name is required for this entry."
                    MsgBox(MsgValue, MsgBoxStyle.Exclamation, "User Name Required")
                    txtUserName.Focus()
                End If
            End If
            ' On any failure the fields stay unchanged and DialogResult is left unset, so the
            ' dialog stays open.
            If goodEntry Then
                Me.EntryDescription = Desc
                Me.EntryHost = Host
                Me.EntryRemotePath = RemotePath
                Me.EntryUserName = UserName
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            Call VIP102Tool.ErrorLog.WriteException(ex)
        End Try
    End Sub
End Class
