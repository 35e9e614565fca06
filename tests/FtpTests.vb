' Tests clsBoxFTP's scan, update and firmware uploads and modMonitorFile's SendMonitorFile against
' the devices a DeviceStandIn hosts. Each test checks the outcome through files on both sides: the
' device folders under Devices.RunDir, and a local folder that is unique to each test instance.
' The constructor sets the global ErrorLog and runs InitFileNames and InitDeviceInfo before any
' transfer starts. Dispose shuts the devices down and deletes the local folder. The shared
' "Devices" collection keeps these tests from running at the same time as TelnetTests, which uses
' the same device addresses.
Imports System.IO

''' <summary>
''' clsBoxFTP and modMonitorFile against the stand-in devices (page1 at 127.0.0.2, trunk1 at
''' 127.0.0.3, the monitor host at 127.0.0.1), in passive and active mode.
''' </summary>
<Collection("Devices")>
Public Class FtpTests
    Implements IDisposable

    Private Const PageIP As String = "127.0.0.2"
    Private Const PageMac As String = "02-56-49-50-00-02"
    ''' <summary>
    ''' Field initializers run in declaration order, so Devices must stay above PageMnt, which reads
    ''' its RunDir.
    ''' </summary>
    Private ReadOnly Devices As New DeviceStandIn
    ''' <summary>
    ''' This is page1's file area; tests edit and read it directly to see what the device holds.
    ''' </summary>
    Private ReadOnly PageMnt As String = Path.Combine(Devices.RunDir, "page1", "mnt")
    ''' <summary>
    ''' The trailing "/" is needed because tests append file names straight onto LocalDir, and
    ''' clsBoxFTP gets the same string as its target folder.
    ''' </summary>
    Private ReadOnly LocalDir As String = Path.Combine(Path.GetTempPath(), "vip102-ftp-" & Guid.NewGuid().ToString("N")) & "/"

    Public Sub New()
        ErrorLog = New clsLogWriter
        InitFileNames()
        InitDeviceInfo()
        Directory.CreateDirectory(LocalDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Devices.Dispose()
        Directory.Delete(LocalDir, True)
    End Sub

    ''' <summary>
    ''' The Using block disposes the clsBoxFTP even when the scan returns False.
    ''' </summary>
    Private Function Scan(ByVal FTPMode As Integer) As Boolean
        Using Ftp As New clsBoxFTP
            Return Ftp.GetAllFilesFromBox(PageIP, LocalDir, PageMac, DeviceTypes.DevPage, FTPMode)
        End Using
    End Function

    <Fact>
    Public Sub ScanDownloadsTheFilesWithCrLf()
        Assert.True(Scan(FTP_PASSIVE))
        ' The device's address is expected colon-separated, although PageMac is passed hyphenated,
        ' and each downloaded line is expected to end in CrLf.
        Assert.StartsWith("macaddr=02:56:49:50:00:02" & vbCrLf, File.ReadAllText(LocalDir & "factory.ini"))
        Assert.Contains("boxname=Page Box 1" & vbCrLf, File.ReadAllText(LocalDir & "system.ini"))
        Assert.True(File.Exists(LocalDir & "relay1.ini"))
        ' scan.log in the local folder records the FTP commands, so tests can count retrievals.
        Assert.Contains("RETR factory.ini", File.ReadAllText(LocalDir & "scan.log"))
    End Sub

    ''' <summary>
    ''' A 550 ends the file's attempts at once (no reconnect): tooldata.ini (absent on page1) is
    ''' skipped, a missing network.ini fails the scan and nothing after it is fetched.
    ''' </summary>
    <Fact>
    Public Sub ScanSkipsMissingOptionalFileButFailsOnRequiredOne()
        File.Delete(Path.Combine(PageMnt, "network.ini"))
        Assert.False(Scan(FTP_PASSIVE))
        Dim Log As String = File.ReadAllText(LocalDir & "scan.log")
        Assert.Contains("RETR tooldata.ini", Log)
        Assert.True(File.Exists(LocalDir & "cache.ini"))
        ' Splitting on the command gives one more piece than it has occurrences, so Length - 1 = 1
        ' means a single attempt and no retry.
        Assert.Equal(1, Log.Split(New String() {"RETR network.ini"}, StringSplitOptions.None).Length - 1)
        Assert.False(File.Exists(LocalDir & "system.ini"))
    End Sub

    <Fact>
    Public Sub UpdateUploadsTheFilesInActiveMode()
        Dim WroteNetwork As Boolean
        ' The first scan fills LocalDir with the device's files, which WriteAllFilesToBox then
        ' sends back.
        Assert.True(Scan(FTP_ACTIVE))
        ' The content ends in LF only, and the device is expected to store it unchanged.
        File.WriteAllText(LocalDir & "tooldata.ini", "lastupdatename=test" & vbLf)
        Using Ftp As New clsBoxFTP
            Assert.True(Ftp.WriteAllFilesToBox(PageIP, LocalDir, PageMac, DeviceTypes.DevPage, FTP_ACTIVE, 2, 1, 1, WroteNetwork))
        End Using
        Assert.True(WroteNetwork)
        Assert.Equal("lastupdatename=test" & vbLf, File.ReadAllText(Path.Combine(PageMnt, "tooldata.ini")))
        Assert.Contains("STOR comments.ini", File.ReadAllText(LocalDir & "update.log"))
    End Sub

    <Fact>
    Public Sub FirmwareArrivesByteForByte()
        ' A VB array bound of 70000 gives 70001 bytes; seed 7 makes the image the same on every
        ' run.
        Dim Image() As Byte = New Byte(70000) {}
        Call New Random(7).NextBytes(Image)
        ' A CR LF pair and a lone LF are planted so that any newline translation in the transfer
        ' would change the bytes.
        Image(10) = 13 : Image(11) = 10 : Image(20) = 10
        File.WriteAllBytes(LocalDir & "fw.bin", Image)
        Using Ftp As New clsBoxFTP
            Assert.True(Ftp.WriteFirmwareToBox("127.0.0.3", LocalDir & "fw.bin", "fw.bin", FTP_PASSIVE))
        End Using
        Assert.Equal(Image, File.ReadAllBytes(Path.Combine(Devices.RunDir, "trunk1", "tmp", "fw.bin")))
    End Sub

    <Fact>
    Public Sub SendMonitorFileStoresVipdata()
        Dim ErrorString As String = Nothing
        File.WriteAllText(LocalDir & "mon.csv", "[VERSION]" & vbCrLf & "1" & vbCrLf)
        Assert.Equal(MON_SEND_SUCCESS, SendMonitorFile(LocalDir & "mon.csv", "localhost", "", "monitor", "pw", FTP_ACTIVE, ErrorString))
        ' The local file is written with CrLf, and the copy on the monitor host is expected with
        ' LF endings.
        Assert.Equal("[VERSION]" & vbLf & "1" & vbLf, File.ReadAllText(Path.Combine(Devices.RunDir, "monitor", MonitorFile)))
    End Sub

End Class
