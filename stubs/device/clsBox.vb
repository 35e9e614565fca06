' STAND-IN: one simulated paging device (see modMain.vb), read from boxes/<name>/box.ini and run
' from its runtime folder copy. Loopback only.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class clsBox

    Public Mac As String
    Public IP As String
    Public DevType As String
    Public Firmware As String
    Public ToolVersion As String
    Public StartupRev As String
    Public Model As String
    Public RunDir As String
    Public Address As IPAddress

    Private ResetCount As Integer
    Private RebootUntil As DateTime = DateTime.MinValue
    Private Sender As UdpClient

    ''' <summary>
    ''' Reads box.ini (key=value lines) and copies the box folder afresh into RunDir, with an empty
    ''' tmp/ folder and state.txt holding a reset count of 0.
    ''' </summary>
    Public Sub New(ByVal BoxDir As String, ByVal BoxRunDir As String)
        Dim Ini As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Line As String In File.ReadAllLines(Path.Combine(BoxDir, "box.ini"))
            Dim Eq As Integer = Line.IndexOf("="c)
            If Eq > 0 Then Ini(Line.Substring(0, Eq).Trim()) = Line.Substring(Eq + 1).Trim()
        Next
        Mac = Ini("mac").ToUpper()
        IP = Ini("ip")
        DevType = Ini("devtype")
        Firmware = Ini("firmware")
        ToolVersion = Ini("toolversion")
        StartupRev = Ini("startuprev")
        Model = Ini("model")
        Address = IPAddress.Parse(IP)
        If Not IPAddress.IsLoopback(Address) Then Throw New ArgumentException(BoxDir & ": ip must be a 127.0.0.x address")

        RunDir = BoxRunDir
        If Directory.Exists(RunDir) Then Directory.Delete(RunDir, True)
        CopyDir(BoxDir, RunDir)
        Directory.CreateDirectory(Path.Combine(RunDir, "mnt"))
        Directory.CreateDirectory(Path.Combine(RunDir, "tmp"))
        WriteState()
        Sender = New UdpClient(New IPEndPoint(Address, 0))
    End Sub

    Private Shared Sub CopyDir(ByVal Source As String, ByVal Target As String)
        Directory.CreateDirectory(Target)
        For Each F As String In Directory.GetFiles(Source)
            File.Copy(F, Path.Combine(Target, Path.GetFileName(F)))
        Next
        For Each D As String In Directory.GetDirectories(Source)
            CopyDir(D, Path.Combine(Target, Path.GetFileName(D)))
        Next
    End Sub

    Public Function SameMac(ByVal Other As String) As Boolean
        Return String.Equals(Other.Replace("-", ":"), Mac, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub SendUdp(ByVal Text As String, ByVal Target As IPEndPoint)
        Dim Data() As Byte = Encoding.ASCII.GetBytes(Text)
        Sender.Send(Data, Data.Length, Target)
    End Sub

    Public ReadOnly Property Rebooting As Boolean
        Get
            Return DateTime.Now < RebootUntil
        End Get
    End Property

    ''' <summary>
    ''' Goes offline for RebootSeconds; when it is back, running its new settings, mnt/tooldata.ini
    ''' reads resetrequired=0 and state.txt shows one more reset.
    ''' </summary>
    Public Sub Reboot()
        RebootUntil = DateTime.Now.AddSeconds(RebootSeconds)
        Dim T As New Thread(Sub()
                                Thread.Sleep(RebootSeconds * 1000)
                                Dim ToolData As String = Path.Combine(RunDir, "mnt", "tooldata.ini")
                                If File.Exists(ToolData) Then File.WriteAllText(ToolData, File.ReadAllText(ToolData).Replace("resetrequired=1", "resetrequired=0"))
                                ResetCount += 1
                                WriteState()
                                Console.WriteLine(IP & " back after reboot " & ResetCount)
                            End Sub)
        T.IsBackground = True
        T.Start()
    End Sub

    Private Sub WriteState()
        File.WriteAllText(Path.Combine(RunDir, "state.txt"), "resets=" & ResetCount & vbLf)
    End Sub

    ''' <summary>
    ''' Joins a device path to the current directory and resolves "." and "..": ("/mnt", "a.ini")
    ''' gives "/mnt/a.ini".
    ''' </summary>
    Public Shared Function JoinPath(ByVal Cwd As String, ByVal Arg As String) As String
        Dim Full As String = If(Arg.StartsWith("/"), Arg, Cwd.TrimEnd("/"c) & "/" & Arg)
        Dim Parts As New List(Of String)
        For Each P As String In Full.Split("/"c)
            If P = ".." Then
                If Parts.Count > 0 Then Parts.RemoveAt(Parts.Count - 1)
            ElseIf P <> "" And P <> "." Then
                Parts.Add(P)
            End If
        Next
        Return "/" & String.Join("/", Parts)
    End Function

    ''' <summary>
    ''' Local path for a device path under /mnt or /tmp, or "" for anything else.
    ''' </summary>
    Public Function LocalPath(ByVal DevicePath As String) As String
        Dim Parts() As String = DevicePath.TrimStart("/"c).Split("/"c)
        If Parts(0) <> "mnt" And Parts(0) <> "tmp" Then Return ""
        Return Path.Combine(RunDir, String.Join(Path.DirectorySeparatorChar, Parts))
    End Function

End Class
