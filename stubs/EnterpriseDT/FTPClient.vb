' STAND-IN: the FTPClient class of a commercial FTP client library's API (EnterpriseDT.Net.Ftp),
' with only the members this program calls, handing the FTP work on to the FluentFTP package.
' Connect checks that the host takes a connection on port 21; Login opens the FluentFTP session;
' every command and reply FluentFTP logs is passed on as CommandSent / ReplyReceived.

Namespace Global.EnterpriseDT.Net.Ftp

    Public Class FTPClient

        Public Event CommandSent(ByVal sender As Object, ByVal e As FTPMessageEventArgs)
        Public Event ReplyReceived(ByVal sender As Object, ByVal e As FTPMessageEventArgs)

        Private Const FTPPort As Integer = 21

        Private myClient As FluentFTP.FtpClient

#Region "Settings"
        Public RemoteHost As String
        ''' <summary>
        ''' Milliseconds for connecting and for each read on the control and data connections.
        ''' </summary>
        Public Timeout As Integer
        ''' <summary>
        ''' Read at each transfer, so it may be set after Login.
        ''' </summary>
        Public ConnectMode As FTPConnectMode = FTPConnectMode.PASV
        Public TransferType As FTPTransferType = FTPTransferType.ASCII
#End Region

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return (myClient IsNot Nothing) AndAlso myClient.IsConnected
            End Get
        End Property

        Public ReadOnly Property Connected() As Boolean
            Get
                Return IsConnected
            End Get
        End Property

#Region "Session"
        ''' <summary>
        ''' Fails with a SocketException when nothing takes a connection on the host's port 21.
        ''' </summary>
        Public Sub Connect()
            Using Probe As New System.Net.Sockets.TcpClient(System.Net.Sockets.AddressFamily.InterNetwork)
                Dim Pending As IAsyncResult = Probe.BeginConnect(HostAddress(), FTPPort, Nothing, Nothing)
                If Not Pending.AsyncWaitHandle.WaitOne(Timeout) Then
                    Throw New System.Net.Sockets.SocketException(10060)
                End If
                Probe.EndConnect(Pending)
            End Using
        End Sub

        Public Sub Login(ByVal User As String, ByVal Password As String)
            If myClient IsNot Nothing Then myClient.Dispose()
            myClient = New FluentFTP.FtpClient(HostAddress(), User, Password, FTPPort)
            With myClient.Config
                .InternetProtocolVersions = FluentFTP.FtpIpVersion.IPv4
                .ConnectTimeout = Timeout
                .ReadTimeout = Timeout
                .DataConnectionConnectTimeout = Timeout
                .DataConnectionReadTimeout = Timeout
                .LogDurations = False
                .LogUserName = True
            End With
            myClient.LegacyLogger = AddressOf PassOnLogLine
            Run(Sub() myClient.Connect())
        End Sub

        Public Sub ChDir(ByVal RemotePath As String)
            Run(Sub() myClient.SetWorkingDirectory(RemotePath))
        End Sub

        Public Sub Quit()
            Try
                Run(Sub() myClient.Disconnect())
            Finally
                myClient.Dispose()
                myClient = Nothing
            End Try
        End Sub
#End Region

#Region "Transfers"
        ''' <summary>
        ''' Downloads RemoteFile into LocalPath byte for byte as it comes over the wire (in ASCII
        ''' type with the server's CRLF line ends). The local file is written only once the server
        ''' has accepted RETR.
        ''' </summary>
        Public Sub [Get](ByVal LocalPath As String, ByVal RemoteFile As String)
            Run(Sub()
                    SetDataConnection()
                    Using Remote As IO.Stream = myClient.OpenRead(RemoteFile, DataType(), 0, False)
                        Using Local As IO.FileStream = IO.File.Create(LocalPath)
                            Remote.CopyTo(Local)
                        End Using
                    End Using
                    CheckReply(myClient.GetReply())
                End Sub)
        End Sub

        ''' <summary>
        ''' Uploads LocalPath as RemoteFile. In ASCII type a lone LF goes over the wire as CRLF.
        ''' </summary>
        Public Sub Put(ByVal LocalPath As String, ByVal RemoteFile As String)
            Dim Bytes() As Byte = IO.File.ReadAllBytes(LocalPath)
            If TransferType = FTPTransferType.ASCII Then
                Dim Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
                Bytes = Latin1.GetBytes(Latin1.GetString(Bytes).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
            End If
            Run(Sub()
                    SetDataConnection()
                    Using Remote As IO.Stream = myClient.OpenWrite(RemoteFile, DataType(), False)
                        Remote.Write(Bytes, 0, Bytes.Length)
                    End Using
                    CheckReply(myClient.GetReply())
                End Sub)
        End Sub

        ''' <summary>
        ''' PASV, or PORT with the local address of the control connection (loopback here).
        ''' </summary>
        Private Sub SetDataConnection()
            If ConnectMode = FTPConnectMode.ACTIVE Then
                myClient.Config.DataConnectionType = FluentFTP.FtpDataConnectionType.PORT
            Else
                myClient.Config.DataConnectionType = FluentFTP.FtpDataConnectionType.PASV
            End If
        End Sub

        Private Function DataType() As FluentFTP.FtpDataType
            If TransferType = FTPTransferType.BINARY Then Return FluentFTP.FtpDataType.Binary
            Return FluentFTP.FtpDataType.ASCII
        End Function
#End Region

#Region "Helpers"
        Private Function HostAddress() As String
            If String.Equals(RemoteHost, "localhost", StringComparison.OrdinalIgnoreCase) Then Return "127.0.0.1"
            Return RemoteHost
        End Function

        Private Shared Sub CheckReply(ByVal Reply As FluentFTP.FtpReply)
            If Not Reply.Success Then
                Throw New FTPException(Reply.Code & " " & Reply.Message, CInt(Val(Reply.Code)), Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Runs a FluentFTP call: a negative reply becomes FTPException with its code, and a
        ''' failure whose cause is a socket error reaches the caller as that SocketException.
        ''' </summary>
        Private Shared Sub Run(ByVal Work As Action)
            Try
                Work()
            Catch ex As FluentFTP.Exceptions.FtpCommandException
                Throw New FTPException(ex.Message, CInt(Val(ex.CompletionCode)), ex)
            Catch ex As Exception
                Dim Cause As Exception = ex
                Do Until (Cause Is Nothing) OrElse (TypeOf Cause Is System.Net.Sockets.SocketException)
                    Cause = Cause.InnerException
                Loop
                If Cause IsNot Nothing Then Throw Cause
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' FluentFTP logs "Command:  X" for each command sent and "Response: X" for each reply.
        ''' </summary>
        Private Sub PassOnLogLine(ByVal Level As FluentFTP.FtpTraceLevel, ByVal Line As String)
            If Line.StartsWith("Command:") Then
                RaiseEvent CommandSent(Me, New FTPMessageEventArgs(Line.Substring(8).Trim()))
            ElseIf Line.StartsWith("Response:") Then
                RaiseEvent ReplyReceived(Me, New FTPMessageEventArgs(Line.Substring(9).Trim()))
            End If
        End Sub
#End Region

    End Class

End Namespace
