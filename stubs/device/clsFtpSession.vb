' STAND-IN: the FTP server of a simulated paging device (its /mnt and /tmp), or, with no box, the
' FTP host on 127.0.0.1 that takes Send Monitor Data into <run>/monitor/. Loopback only.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class clsFtpSession

    Private myClient As TcpClient
    Private myBox As clsBox
    Private Reader As StreamReader
    Private Writer As StreamWriter
    Private LocalIP As IPAddress
    Private UserName As String = ""
    Private LoggedIn As Boolean
    Private Cwd As String = "/"
    Private AsciiType As Boolean = True
    Private PasvListener As TcpListener
    Private PortTarget As IPEndPoint

    ''' <summary>
    ''' Box Nothing makes this the monitor data host: any user and password, any directory.
    ''' </summary>
    Public Sub New(ByVal Client As TcpClient, ByVal Box As clsBox)
        myClient = Client
        myBox = Box
        LocalIP = CType(Client.Client.LocalEndPoint, IPEndPoint).Address
    End Sub

    Public Sub Run()
        Try
            Dim Stream As NetworkStream = myClient.GetStream()
            Reader = New StreamReader(Stream, Latin1)
            Writer = New StreamWriter(Stream, Latin1)
            Writer.NewLine = vbCrLf
            Writer.AutoFlush = True
            Reply("220 " & LocalIP.ToString() & " FTP server ready")
            Do
                Dim Line As String = Reader.ReadLine()
                If Line Is Nothing Then Exit Do
                Dim Space As Integer = Line.IndexOf(" "c)
                Dim Cmd As String = If(Space < 0, Line, Line.Substring(0, Space)).ToUpperInvariant()
                Dim Arg As String = If(Space < 0, "", Line.Substring(Space + 1))
                Console.WriteLine(LocalIP.ToString() & " ftp " & If(Cmd = "PASS", "PASS ***", Line))
                If Not HandleCommand(Cmd, Arg) Then Exit Do
            Loop
        Catch ex As Exception
            Console.WriteLine(LocalIP.ToString() & " ftp: " & ex.Message)
        Finally
            If PasvListener IsNot Nothing Then PasvListener.Stop()
            myClient.Close()
        End Try
    End Sub

    Private Sub Reply(ByVal Text As String)
        Writer.WriteLine(Text)
    End Sub

    ''' <summary>
    ''' Returns False after QUIT.
    ''' </summary>
    Private Function HandleCommand(ByVal Cmd As String, ByVal Arg As String) As Boolean
        Select Case Cmd
            Case "USER"
                UserName = Arg
                LoggedIn = False
                Reply("331 Password required for " & Arg)
                Return True
            Case "PASS"
                LoggedIn = (myBox Is Nothing) OrElse (UserName = DeviceUser And Arg = DevicePassword)
                Reply(If(LoggedIn, "230 User logged in", "530 Login incorrect"))
                Return True
            Case "QUIT"
                Reply("221 Goodbye")
                Return False
            Case "SYST" : Reply("215 UNIX Type: L8")
            Case "FEAT" : Reply("211 No features")
            Case "OPTS" : Reply("200 OK")
            Case "NOOP" : Reply("200 NOOP ok")
            Case "EPSV", "EPRT" : Reply("500 Command not understood")
            Case Else
                If Not LoggedIn Then
                    Reply("530 Please login with USER and PASS")
                Else
                    HandleFileCommand(Cmd, Arg)
                End If
        End Select
        Return True
    End Function

    Private Sub HandleFileCommand(ByVal Cmd As String, ByVal Arg As String)
        Dim Local As String
        Select Case Cmd
            Case "PWD", "XPWD"
                Reply("257 """ & Cwd & """ is the current directory")
            Case "CWD", "CDUP"
                Dim Target As String = clsBox.JoinPath(Cwd, If(Cmd = "CDUP", "..", Arg))
                If myBox Is Nothing OrElse Target = "/" OrElse (myBox.LocalPath(Target) <> "" AndAlso Directory.Exists(myBox.LocalPath(Target))) Then
                    Cwd = Target
                    Reply("250 CWD command successful")
                Else
                    Reply("550 " & Arg & ": No such file or directory")
                End If
            Case "TYPE"
                Select Case Arg.ToUpperInvariant().Split(" "c)(0)
                    Case "A" : AsciiType = True : Reply("200 Type set to A")
                    Case "I", "L" : AsciiType = False : Reply("200 Type set to I")
                    Case Else : Reply("504 Type not supported")
                End Select
            Case "MODE", "STRU"
                Reply("200 OK")
            Case "PASV"
                If PasvListener IsNot Nothing Then PasvListener.Stop()
                PortTarget = Nothing
                PasvListener = New TcpListener(LocalIP, 0)
                PasvListener.Start()
                Dim P As Integer = CType(PasvListener.LocalEndpoint, IPEndPoint).Port
                Reply("227 Entering Passive Mode (" & LocalIP.ToString().Replace(".", ",") & "," & (P \ 256) & "," & (P Mod 256) & ")")
            Case "PORT"
                Dim N() As String = Arg.Split(","c)
                Dim Addr As IPAddress = Nothing
                ' Active mode may only connect back to a loopback address.
                If N.Length = 6 AndAlso IPAddress.TryParse(String.Join(".", N, 0, 4), Addr) AndAlso IPAddress.IsLoopback(Addr) Then
                    If PasvListener IsNot Nothing Then PasvListener.Stop()
                    PasvListener = Nothing
                    PortTarget = New IPEndPoint(Addr, CInt(N(4)) * 256 + CInt(N(5)))
                    Reply("200 PORT command successful")
                Else
                    Reply("501 Illegal PORT command")
                End If
            Case "SIZE"
                Local = LocalFile(Arg)
                If File.Exists(Local) Then
                    Reply("213 " & ForSending(File.ReadAllBytes(Local)).Length)
                Else
                    Reply("550 " & Arg & ": No such file or directory")
                End If
            Case "DELE"
                Local = LocalFile(Arg)
                If File.Exists(Local) Then
                    File.Delete(Local)
                    Reply("250 DELE command successful")
                Else
                    Reply("550 " & Arg & ": No such file or directory")
                End If
            Case "RETR"
                Local = LocalFile(Arg)
                If Not File.Exists(Local) Then
                    Reply("550 " & Arg & ": No such file or directory")
                Else
                    Transfer(Sub(Data)
                                 Dim Bytes() As Byte = ForSending(File.ReadAllBytes(Local))
                                 Data.Write(Bytes, 0, Bytes.Length)
                             End Sub)
                End If
            Case "STOR"
                Local = LocalFile(Arg)
                If Local = "" OrElse Not Directory.Exists(Path.GetDirectoryName(Local)) Then
                    Reply("553 " & Arg & ": Cannot create file")
                Else
                    Transfer(Sub(Data)
                                 Dim Buffer As New MemoryStream
                                 Data.CopyTo(Buffer)
                                 Dim Bytes() As Byte = Buffer.ToArray()
                                 If AsciiType Then Bytes = Latin1.GetBytes(Latin1.GetString(Bytes).Replace(vbCrLf, vbLf))
                                 File.WriteAllBytes(Local, Bytes)
                             End Sub)
                End If
            Case "NLST", "LIST"
                Dim Dir As String = If(myBox Is Nothing, MonitorDir, myBox.LocalPath(clsBox.JoinPath(Cwd, If(Arg.StartsWith("-"), "", Arg))))
                If Dir = "" OrElse Not Directory.Exists(Dir) Then
                    Reply("550 No such directory")
                Else
                    Transfer(Sub(Data)
                                 Dim Text As String = ""
                                 For Each F As String In Directory.GetFiles(Dir)
                                     ' Each file gets the same fixed permissions, owner and date,
                                     ' and subdirectories are left out, so only the names and
                                     ' sizes in this listing are real; a Unix FTP server's LIST
                                     ' shows each entry's own mode, owner and modification time.
                                     If Cmd = "LIST" Then Text &= "-rw-r--r-- 1 root root " & New FileInfo(F).Length & " Jan  1 00:00 "
                                     Text &= Path.GetFileName(F) & vbCrLf
                                 Next
                                 Dim Bytes() As Byte = Latin1.GetBytes(Text)
                                 Data.Write(Bytes, 0, Bytes.Length)
                             End Sub)
                End If
            Case Else
                Reply("502 Command not implemented")
        End Select
    End Sub

    ''' <summary>
    ''' Local file for a device path; the monitor host keeps only the file name.
    ''' </summary>
    Private Function LocalFile(ByVal Arg As String) As String
        If myBox Is Nothing Then Return Path.Combine(MonitorDir, Path.GetFileName(Arg.Replace("\", "/")))
        Return myBox.LocalPath(clsBox.JoinPath(Cwd, Arg))
    End Function

    ''' <summary>
    ''' TYPE A sends text with CRLF line ends (the box keeps LF); TYPE I sends bytes as stored.
    ''' </summary>
    Private Function ForSending(ByVal Bytes() As Byte) As Byte()
        If Not AsciiType Then Return Bytes
        Return Latin1.GetBytes(Latin1.GetString(Bytes).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
    End Function

    ''' <summary>
    ''' Opens the data connection (passive or active), runs Work on it and closes it.
    ''' </summary>
    Private Sub Transfer(ByVal Work As Action(Of NetworkStream))
        Dim Data As TcpClient = Nothing
        Try
            If PasvListener IsNot Nothing Then
                Dim Waited As Integer = 0
                Do While Not PasvListener.Pending() And Waited < 10000
                    Threading.Thread.Sleep(10)
                    Waited += 10
                Loop
                If PasvListener.Pending() Then Data = PasvListener.AcceptTcpClient()
                PasvListener.Stop()
                PasvListener = Nothing
            ElseIf PortTarget IsNot Nothing Then
                Data = New TcpClient(New IPEndPoint(LocalIP, 0))
                Data.Connect(PortTarget)
                PortTarget = Nothing
            End If
        Catch ex As Exception
            Data = Nothing
        End Try
        If Data Is Nothing Then
            Reply("425 Can't open data connection")
            Return
        End If
        Try
            Reply("150 Opening " & If(AsciiType, "ASCII", "BINARY") & " mode data connection")
            Work(Data.GetStream())
            Data.Close()
            Reply("226 Transfer complete")
        Catch ex As Exception
            Data.Close()
            Reply("451 Transfer aborted: " & ex.Message)
        End Try
    End Sub

End Class
