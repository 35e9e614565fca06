' STAND-IN: this program stands in for the networked paging devices (and for the FTP host that
' takes Send Monitor Data), for running and testing VIP102Tool on one machine. Loopback only: every
' socket it opens is bound to a 127.0.0.x address and it only ever answers local senders.
' Each box is a folder boxes/<name>/ (box.ini plus mnt/); at start the folder is copied to the
' runtime folder <run>/<name>/ (with mnt/ and tmp/) so the repository is never written to.
'   mono VIP102Device.exe [--boxes DIR] [--run DIR] [--port 4097] [--reboot-seconds 5] [--factory-ip 127.0.0.x]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module modMain

    ''' <summary>
    ''' Password the program sends (a placeholder string, configured in clsBoxFTP; never decoded).
    ''' </summary>
    Public Const DevicePassword As String = "<device-password>"
    Public Const DeviceUser As String = "root"

    Public RebootSeconds As Integer = 5
    ''' <summary>
    ''' With --factory-ip, every box answers scans with this shared loopback address, as boxes
    ''' fresh from the factory do, until Assign IP has given it one; then with its own address.
    ''' </summary>
    Public FactoryIP As String = ""
    Public Boxes As New List(Of clsBox)
    Public MonitorDir As String

    ''' <summary>
    ''' Byte-for-byte text encoding, so files and commands pass through unchanged.
    ''' </summary>
    Public ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Public Function Main(ByVal Args() As String) As Integer
        Dim BoxesDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "boxes")
        Dim RunDir As String = Path.Combine(Path.GetTempPath(), "vip102-device")
        Dim Port As Integer = 4097
        Dim i As Integer
        Try
            For i = 0 To Args.Length - 2 Step 2
                Select Case Args(i)
                    Case "--boxes" : BoxesDir = Args(i + 1)
                    Case "--run" : RunDir = Args(i + 1)
                    Case "--port" : Port = CInt(Args(i + 1))
                    Case "--reboot-seconds" : RebootSeconds = CInt(Args(i + 1))
                    Case "--factory-ip" : FactoryIP = IPAddress.Parse(Args(i + 1)).ToString()
                    Case Else
                        Console.Error.WriteLine("usage: mono VIP102Device.exe [--boxes DIR] [--run DIR] [--port 4097] [--reboot-seconds 5] [--factory-ip 127.0.0.x]")
                        Return 2
                End Select
            Next
            If FactoryIP <> "" AndAlso Not IPAddress.IsLoopback(IPAddress.Parse(FactoryIP)) Then
                Console.Error.WriteLine("--factory-ip must be a loopback address")
                Return 2
            End If
            BoxesDir = Path.GetFullPath(BoxesDir)
            RunDir = Path.GetFullPath(RunDir)

            For Each BoxDir As String In Directory.GetDirectories(BoxesDir)
                If File.Exists(Path.Combine(BoxDir, "box.ini")) Then
                    Boxes.Add(New clsBox(BoxDir, Path.Combine(RunDir, Path.GetFileName(BoxDir))))
                End If
            Next
            MonitorDir = Path.Combine(RunDir, "monitor")
            Directory.CreateDirectory(MonitorDir)

            ' Bind everything first, so "ready" means every socket listens.
            Dim Udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, Port))
            StartThread(Sub() UdpLoop(Udp))
            StartListener(IPAddress.Loopback, 21, Nothing, False)
            For Each Box As clsBox In Boxes
                StartListener(Box.Address, 21, Box, False)
                StartListener(Box.Address, 23, Box, True)
            Next

            Console.WriteLine("VIP102Device ready: " & Boxes.Count & " boxes, UDP 127.0.0.1:" & Port & ", run folder " & RunDir)
            Thread.Sleep(Timeout.Infinite)
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("VIP102Device failed: " & ex.ToString())
            Return 1
        End Try
    End Function

    Private Sub StartThread(ByVal Work As ThreadStart)
        Dim T As New Thread(Work)
        T.IsBackground = True
        T.Start()
    End Sub

    ''' <summary>
    ''' One listener thread per socket and one thread per connection. A rebooting box takes the
    ''' connection and closes it at once.
    ''' </summary>
    Private Sub StartListener(ByVal Address As IPAddress, ByVal Port As Integer, ByVal Box As clsBox, ByVal IsTelnet As Boolean)
        Dim Listener As New TcpListener(Address, Port)
        Listener.Start()
        StartThread(Sub()
                        Do
                            Try
                                Dim Client As TcpClient = Listener.AcceptTcpClient()
                                If Box IsNot Nothing AndAlso Box.Rebooting Then
                                    Client.Close()
                                ElseIf IsTelnet Then
                                    Dim Telnet As New clsTelnetSession(Client, Box)
                                    StartThread(AddressOf Telnet.Run)
                                Else
                                    Dim Ftp As New clsFtpSession(Client, Box)
                                    StartThread(AddressOf Ftp.Run)
                                End If
                            Catch ex As Exception
                                Console.WriteLine("accept: " & ex.Message)
                            End Try
                        Loop
                    End Sub)
    End Sub

    ''' <summary>
    ''' Control datagrams of the shared wire protocol: VIP102SCAN and VIP102SETIP. Replies go back
    ''' to the sender's endpoint from a socket bound to the box's own loopback address.
    ''' </summary>
    Private Sub UdpLoop(ByVal Udp As UdpClient)
        Do
            Try
                Dim From As New IPEndPoint(IPAddress.Any, 0)
                Dim Parts() As String = Encoding.ASCII.GetString(Udp.Receive(From)).Split("|"c)
                If Not IPAddress.IsLoopback(From.Address) Then Continue Do
                For Each Box As clsBox In Boxes
                    If Box.Rebooting Then Continue For
                    If Parts(0) = "VIP102SCAN" AndAlso Parts.Length >= 3 Then
                        If Parts(2) = "" OrElse Box.SameMac(Parts(2)) Then
                            Dim ReplyIP As String = Box.IP
                            If FactoryIP <> "" AndAlso Not File.Exists(Path.Combine(Box.RunDir, "ipset.txt")) Then ReplyIP = FactoryIP
                            Box.SendUdp("VIP102HERE|" & Parts(1) & "|" & Box.Mac & "|" & ReplyIP & "|" & Box.DevType & "|" & _
                                        Box.Firmware & "|" & Box.ToolVersion & "|" & Box.StartupRev & "|" & Box.Model, From)
                        End If
                    ElseIf Parts(0) = "VIP102SETIP" AndAlso Parts.Length >= 5 AndAlso Box.SameMac(Parts(1)) Then
                        File.WriteAllText(Path.Combine(Box.RunDir, "ipset.txt"), _
                                          "ip=" & Parts(2) & vbLf & "netmask=" & Parts(3) & vbLf & "gateway=" & Parts(4) & vbLf)
                        Box.SendUdp("VIP102IPSET|" & Box.Mac & "|" & Parts(2), From)
                    End If
                Next
                Console.WriteLine("udp " & Parts(0) & " from " & From.ToString())
            Catch ex As Exception
                Console.WriteLine("udp: " & ex.Message)
            End Try
        Loop
    End Sub

End Module
