Imports System.Diagnostics
Imports System.IO
Imports System.Threading

''' <summary>
''' Runs the device stand-in (stubs/device, built by .ci/run before the tests) for a test: starts
''' it with a fresh run folder under the temp folder and the given UDP port, waits until every
''' socket listens, and on Dispose kills it and deletes the run folder. The boxes keep FTP port
''' 21 and telnet port 23, so only one stand-in can run at a time.
''' </summary>
Friend Class DeviceStandIn
    Implements IDisposable

    Private myProcess As Process
    Private Ready As New ManualResetEventSlim(False)

    ''' <summary>
    ''' The stand-in's runtime folder: one folder per box (mnt/, tmp/, state.txt, ipset.txt) and
    ''' monitor/.
    ''' </summary>
    Public ReadOnly RunDir As String

    Public Sub New(Optional ByVal Port As Integer = 4097, Optional ByVal RebootSeconds As Integer = 5)
        Dim Root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(Root, ".git")) OrElse Directory.Exists(Path.Combine(Root, "stubs"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
            If Root Is Nothing Then Throw New DirectoryNotFoundException("repository root not found")
        Loop
        RunDir = Path.Combine(Path.GetTempPath(), "vip102-device-" & Guid.NewGuid().ToString("N"))
        Dim Info As New ProcessStartInfo("mono", String.Format("""{0}"" --run ""{1}"" --port {2} --reboot-seconds {3}", _
            Path.Combine(Root, "stubs", "device", "bin", "Debug", "net48", "VIP102Device.exe"), RunDir, Port, RebootSeconds))
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        myProcess = New Process()
        myProcess.StartInfo = Info
        AddHandler myProcess.OutputDataReceived, Sub(s, e)
                                                     If e.Data IsNot Nothing AndAlso e.Data.StartsWith("VIP102Device ready") Then Ready.Set()
                                                 End Sub
        myProcess.Start()
        myProcess.BeginOutputReadLine()
        myProcess.BeginErrorReadLine()
        Dim Deadline As DateTime = DateTime.Now.AddSeconds(30)
        Do Until Ready.Wait(100)
            If myProcess.HasExited OrElse DateTime.Now > Deadline Then
                Dispose()
                Throw New InvalidOperationException("device stand-in did not start (is another one running?)")
            End If
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not myProcess.HasExited Then myProcess.Kill()
            myProcess.WaitForExit(5000)
            Directory.Delete(RunDir, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
