' STAND-IN: the connect-mode and transfer-type enums, the message event arguments and the exception
' of a commercial FTP client library's API (EnterpriseDT.Net.Ftp), with only the members this
' program uses. The FTP work itself is handed on to FluentFTP by FTPClient.vb.

Namespace Global.EnterpriseDT.Net.Ftp

    ''' <summary>
    ''' The program stores these values as 0/1 and compares them (FTP_PASSIVE, FTP_ACTIVE).
    ''' </summary>
    Public Enum FTPConnectMode As Integer
        PASV = 0
        ACTIVE = 1
    End Enum

    Public Enum FTPTransferType As Integer
        ASCII = 0
        BINARY = 1
    End Enum

    ''' <summary>
    ''' One command sent or one reply received on the control connection.
    ''' </summary>
    Public Class FTPMessageEventArgs
        Inherits System.EventArgs

        Private myMessage As String

        Public Sub New(ByVal Message As String)
            myMessage = Message
        End Sub

        Public ReadOnly Property Message() As String
            Get
                Return myMessage
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A negative reply from the server; ReplyCode is its three-digit code (550: no such file).
    ''' </summary>
    Public Class FTPException
        Inherits System.Exception

        Private myReplyCode As Integer

        Public Sub New(ByVal Message As String, ByVal ReplyCode As Integer, ByVal Inner As System.Exception)
            MyBase.New(Message, Inner)
            myReplyCode = ReplyCode
        End Sub

        Public ReadOnly Property ReplyCode() As Integer
            Get
                Return myReplyCode
            End Get
        End Property
    End Class

End Namespace
