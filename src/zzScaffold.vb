' TEMPORARY build scaffold: each class here is replaced by its real file, then this file is deleted.
Namespace Global.EnterpriseDT.Net.Ftp
    Public Enum FTPConnectMode
        PASV = 0
        ACTIVE = 1
    End Enum
    Public Enum FTPTransferType
        ASCII
        BINARY
    End Enum
    Public Class FTPMessageEventArgs
        Inherits System.EventArgs
        Public ReadOnly Property Message As String
            Get
                Return ""
            End Get
        End Property
    End Class
    Public Class FTPException
        Inherits System.Exception
        Public ReadOnly Property ReplyCode As Integer
            Get
                Return 0
            End Get
        End Property
    End Class
    Public Class FTPClient
        Public Event CommandSent(ByVal sender As Object, ByVal e As FTPMessageEventArgs)
        Public Event ReplyReceived(ByVal sender As Object, ByVal e As FTPMessageEventArgs)
        Public RemoteHost As String
        Public Timeout As Integer
        Public ConnectMode As FTPConnectMode
        Public TransferType As FTPTransferType
        Public IsConnected As Boolean
        Public Connected As Boolean
        Public Sub Connect()
        End Sub
        Public Sub Login(ByVal u As String, ByVal p As String)
        End Sub
        Public Sub ChDir(ByVal d As String)
        End Sub
        Public Sub [Get](ByVal l As String, ByVal r As String)
        End Sub
        Public Sub Put(ByVal l As String, ByVal r As String)
        End Sub
        Public Sub Quit()
        End Sub
    End Class
End Namespace
Public Class clsUDPComm
    Implements System.IDisposable
    Public Event ScanStatusChanged(ByVal sender As Object, ByVal e As ScanEventArgs)
    Public Event IPDataItemProcessed(ByVal sender As Object, ByVal e As IPDataItem)
    Public Function ScanForDevices(ByVal MacNum As String, ByVal ScanMissing As Boolean, ByVal ScanCount As Integer) As Boolean
    End Function
    Public Function SetDeviceIPData(ByVal Items() As IPDataItem) As Boolean
    End Function
    Public Sub CancelCommand()
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub
End Class
Public Class clsTelnet
    Public Delegate Function ResetBoxDelegate(ByVal IPAddr As String) As Boolean
    Public Function ResetBox(ByVal IPAddr As String) As Boolean
    End Function
    Public Function ProgramFirmware(ByVal IPAddr As String, ByVal FileName As String, ByRef ProgProcessed As Boolean, ByRef ResetSent As Boolean) As Boolean
    End Function
End Class
Partial Public Class frmMaine
    Friend Sub mnuNetworks_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuAssignIP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuGroupCache_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuGroupMember_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuCIDRinging_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuCodeTranslation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuRelayGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuAllConflicts_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuLoadSnapshot_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Friend Sub mnuAddSampleDevices_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
Partial Public Class frmLoadSnapshot
    Private Sub cmdLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
Public Class frmRelayGroupsEdit
    Inherits System.Windows.Forms.Form
    Public CurrCode As String
    Public CurrName As String
    Public GroupChanged As Boolean
End Class
