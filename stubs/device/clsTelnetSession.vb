' STAND-IN: the telnet shell of a simulated paging device: login, reboot, program /tmp/<file>,
' exit, as the shared wire protocol sets out. Plain text, no option negotiation. Loopback only.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class clsTelnetSession

    Private myClient As TcpClient
    Private myBox As clsBox
    Private Stream As NetworkStream

    Public Sub New(ByVal Client As TcpClient, ByVal Box As clsBox)
        myClient = Client
        myBox = Box
    End Sub

    Public Sub Run()
        Dim Reboot As Boolean = False
        Try
            Stream = myClient.GetStream()
            Send("login: ")
            Dim User As String = ReadLine()
            Send("Password: ")
            Dim Pass As String = ReadLine()
            If User <> DeviceUser Or Pass <> DevicePassword Then
                Send("Login incorrect" & vbCrLf)
                Return
            End If
            Send(vbCrLf & "# ")
            Do
                Dim Line As String = ReadLine()
                If Line Is Nothing Then Exit Do
                Line = Line.Trim()
                Console.WriteLine(myBox.IP & " telnet " & Line)
                If Line = "exit" Then
                    Exit Do
                ElseIf Line = "reboot" Then
                    Send("Restarting system..." & vbCrLf)
                    Reboot = True
                    Exit Do
                ElseIf Line.StartsWith("program ") Then
                    Dim FileArg As String = Line.Substring(8).Trim()
                    Send("Programming " & FileArg & vbCrLf)
                    Dim Local As String = myBox.LocalPath(clsBox.JoinPath("/", FileArg))
                    If Not clsBox.JoinPath("/", FileArg).StartsWith("/tmp/") OrElse Not File.Exists(Local) Then
                        Send("PROGRAM FAILED: " & FileArg & " not found" & vbCrLf & "# ")
                    ElseIf New FileInfo(Local).Length = 0 Then
                        Send("PROGRAM FAILED: " & FileArg & " is empty" & vbCrLf & "# ")
                    ElseIf File.Exists(Path.Combine(myBox.RunDir, "failprogram")) Then
                        Send("PROGRAM FAILED: flash write error" & vbCrLf & "# ")
                    Else
                        Send("PROGRAM OK" & vbCrLf & "# ")
                    End If
                ElseIf Line = "" Then
                    Send("# ")
                Else
                    Send("sh: " & Line.Split(" "c)(0) & ": not found" & vbCrLf & "# ")
                End If
            Loop
        Catch ex As Exception
            Console.WriteLine(myBox.IP & " telnet: " & ex.Message)
        Finally
            If Reboot Then myBox.Reboot()
            myClient.Close()
        End Try
    End Sub

    Private Sub Send(ByVal Text As String)
        Dim Data() As Byte = Encoding.ASCII.GetBytes(Text)
        Stream.Write(Data, 0, Data.Length)
    End Sub

    ''' <summary>
    ''' One line up to LF, without CR, NUL or telnet command bytes; Nothing when the peer closed.
    ''' </summary>
    Private Function ReadLine() As String
        Dim Line As New StringBuilder
        Do
            Dim B As Integer = Stream.ReadByte()
            If B < 0 Then Return If(Line.Length > 0, Line.ToString(), Nothing)
            If B = 10 Then Return Line.ToString()
            If B = 255 Then
                Stream.ReadByte()
                Stream.ReadByte()
            ElseIf B >= 32 And B < 127 Then
                Line.Append(ChrW(B))
            End If
        Loop
    End Function

End Class
