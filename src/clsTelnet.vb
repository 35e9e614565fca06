Option Strict On
Option Explicit On

Imports System.Net.Sockets

''' <summary>
''' Restarts and reprograms devices through their telnet service. Every call opens, uses and
''' closes its own connection and keeps nothing in fields, so one instance may run several calls
''' at once on different threads.
''' </summary>
Public Class clsTelnet

    ''' <summary>
    ''' Matches the signature of ResetBox, so resets can run through BeginInvoke.
    ''' </summary>
    Public Delegate Function ResetBoxDelegate(ByVal IPAddr As String) As Boolean

#Region "Members"

    Private Const TelnetPort As Integer = 23
    ''' <summary>
    ''' Limits for the connect and for each awaited answer, in milliseconds. Programming writes
    ''' the flash and may take minutes before the box answers.
    ''' </summary>
    Private Const ConnectTimeout As Integer = 5000
    Private Const ReplyTimeout As Integer = 5000
    Private Const ProgramTimeout As Integer = 300000

    Private Const UserName As String = "root"
    Private Const Passwd As String = "<device-password>"
    Private Const Prompt As String = "# "
    Private Const RestartReply As String = "Restarting system"
    Private Const ProgramOK As String = "PROGRAM OK"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Logs in and restarts the device. Returns True once the device has taken the command and
    ''' the restart time has passed, so callers find the device back online.
    ''' </summary>
    Public Function ResetBox(ByVal IPAddr As String) As Boolean
        Dim Client As TcpClient
        Dim Stream As NetworkStream
        Dim Success As Boolean
        Try
            Success = False
            Client = Connect(IPAddr)
            If Not Client Is Nothing Then
                Try
                    Stream = Client.GetStream()
                    If Login(Stream) Then
                        Success = RunCommand(Stream, "reboot", ReplyTimeout, RestartReply).Contains(RestartReply)
                    End If
                Finally
                    Client.Close()
                End Try
            End If
            ' frmReset does not wait for the restart, and the scan that may follow an update
            ' needs the devices answering again.
            If Success Then
                Threading.Thread.Sleep(TIME_FOR_RESET)
            End If
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Programs the device from /tmp/FileName, which the FTP step has put there, and restarts it.
    ''' ProgProcessed is True once the device reports PROGRAM OK, ResetSent once the restart
    ''' command was sent. The caller waits for the device to come back.
    ''' </summary>
    Public Function ProgramFirmware(ByVal IPAddr As String, _
                                    ByVal FileName As String, _
                                    ByRef ProgProcessed As Boolean, _
                                    ByRef ResetSent As Boolean) _
                                As Boolean
        Dim Client As TcpClient
        Dim Stream As NetworkStream
        Dim Answer As String
        Dim Success As Boolean
        Try
            Success = False
            ProgProcessed = False
            ResetSent = False
            Client = Connect(IPAddr)
            If Not Client Is Nothing Then
                Try
                    Stream = Client.GetStream()
                    If Login(Stream) Then
                        Answer = RunCommand(Stream, "program /tmp/" & FileName, ProgramTimeout, Prompt)
                        If Answer.Contains(ProgramOK) Then
                            ProgProcessed = True
                            Send(Stream, "reboot")
                            ResetSent = True
                            Success = ReadUntil(Stream, ReplyTimeout, RestartReply).Contains(RestartReply)
                        Else
                            ErrorLog.WriteMessage("Programming " & IPAddr & " failed: " & Answer.Trim())
                        End If
                    End If
                Finally
                    Client.Close()
                End Try
            End If
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Opens the telnet connection, or returns Nothing when the device does not accept it within
    ''' ConnectTimeout.
    ''' </summary>
    Private Function Connect(ByVal IPAddr As String) As TcpClient
        Dim Client As TcpClient
        Dim Result As IAsyncResult
        Try
            Client = New TcpClient
            Result = Client.BeginConnect(IPAddr, TelnetPort, Nothing, Nothing)
            If Not Result.AsyncWaitHandle.WaitOne(ConnectTimeout) Then
                Client.Close()
                ErrorLog.WriteMessage("No telnet connection to " & IPAddr)
                Return Nothing
            End If
            Client.EndConnect(Result)
            Return Client
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Answers the login and password prompts. True when the shell prompt follows.
    ''' </summary>
    Private Function Login(ByVal Stream As NetworkStream) As Boolean
        Dim Answer As String
        If Not ReadUntil(Stream, ReplyTimeout, "login:").Contains("login:") Then
            Return False
        End If
        If Not RunCommand(Stream, UserName, ReplyTimeout, "Password:").Contains("Password:") Then
            Return False
        End If
        Answer = RunCommand(Stream, Passwd, ReplyTimeout, Prompt, "incorrect")
        If Answer.EndsWith(Prompt) Then
            Return True
        End If
        ErrorLog.WriteMessage("Telnet login refused: " & Answer.Trim())
        Return False
    End Function

    ''' <summary>
    ''' Sends one command line and returns what the device answers up to one of Expected.
    ''' </summary>
    Private Function RunCommand(ByVal Stream As NetworkStream, ByVal Command As String, _
                                ByVal Timeout As Integer, ByVal ParamArray Expected() As String) As String
        Send(Stream, Command)
        Return ReadUntil(Stream, Timeout, Expected)
    End Function

    Private Sub Send(ByVal Stream As NetworkStream, ByVal Command As String)
        Dim Data() As Byte
        Data = System.Text.Encoding.ASCII.GetBytes(Command & vbCrLf)
        Stream.Write(Data, 0, Data.Length)
    End Sub

    ''' <summary>
    ''' Reads until the text holds one of Expected, the device closes, or Timeout milliseconds
    ''' pass, and returns the text read. Telnet IAC sequences (255 and the two bytes after it)
    ''' are dropped.
    ''' </summary>
    Private Function ReadUntil(ByVal Stream As NetworkStream, ByVal Timeout As Integer, _
                               ByVal ParamArray Expected() As String) As String
        Dim Text As New System.Text.StringBuilder
        Dim Buffer(1023) As Byte
        Dim Count As Integer
        Dim i As Integer
        Dim Skip As Integer
        Dim Timer As New clsTimer
        Dim Word As String
        Try
            Timer.StartTimer()
            Do While Timer.Elapsed < Timeout
                Stream.ReadTimeout = Math.Max(1, Timeout - Timer.Elapsed)
                Count = Stream.Read(Buffer, 0, Buffer.Length)
                If Count = 0 Then
                    Exit Do
                End If
                For i = 0 To Count - 1
                    If Skip > 0 Then
                        Skip -= 1
                    ElseIf Buffer(i) = 255 Then
                        Skip = 2
                    Else
                        Text.Append(ChrW(Buffer(i)))
                    End If
                Next
                For Each Word In Expected
                    If Text.ToString().Contains(Word) Then
                        Return Text.ToString()
                    End If
                Next
            Loop
        Catch ex As System.IO.IOException
            ' The read timed out or the device dropped the connection; the text so far is the
            ' answer.
        End Try
        Return Text.ToString()
    End Function

#End Region

End Class
