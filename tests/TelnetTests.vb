' Tests clsTelnet against the page1 and trunk1 devices of a DeviceStandIn created for each test
' instance. Each test checks the result through files in the devices' run folder. A restart must
' change page1's state.txt and clear resetrequired in its tooldata.ini. ProgramFirmware reports
' through two ByRef flags whether programming ran and whether a reset was sent.
Imports System.IO

''' <summary>
''' clsTelnet against the stand-in devices: restart, firmware programming and its failure path.
''' </summary>
<Collection("Devices")>
Public Class TelnetTests
    Implements IDisposable

    Private ReadOnly Devices As New DeviceStandIn
    ''' <summary>
    ''' The initializer reads Devices, so it must stay below that field.
    ''' </summary>
    Private ReadOnly RunDir As String = Devices.RunDir

    Public Sub New()
        ErrorLog = New clsLogWriter
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Devices.Dispose()
    End Sub

    <Fact>
    Public Sub ResetBoxRestartsTheDevice()
        ' Only a change in state.txt is asserted, so its earlier content is saved first.
        Dim Before As String = File.ReadAllText(Path.Combine(RunDir, "page1", "state.txt"))
        File.WriteAllText(Path.Combine(RunDir, "page1", "mnt", "tooldata.ini"), "lastupdatename=local" & vbCrLf & "resetrequired=1" & vbCrLf)
        Assert.True(New clsTelnet().ResetBox("127.0.0.2"))
        Assert.NotEqual(Before, File.ReadAllText(Path.Combine(RunDir, "page1", "state.txt")))
        ' The reset must turn resetrequired to 0 and keep the other line and the CrLf endings.
        Assert.Equal("lastupdatename=local" & vbCrLf & "resetrequired=0" & vbCrLf, File.ReadAllText(Path.Combine(RunDir, "page1", "mnt", "tooldata.ini")))
    End Sub

    <Fact>
    Public Sub ProgramFirmwareProgramsAndRestarts()
        Dim ProgProcessed As Boolean
        Dim ResetSent As Boolean
        ' The image is placed in trunk1's tmp folder, where WriteFirmwareToBox stores it;
        ' ProgramFirmware gets only the file name.
        File.WriteAllText(Path.Combine(RunDir, "trunk1", "tmp", "fw.bin"), "image")
        Assert.True(New clsTelnet().ProgramFirmware("127.0.0.3", "fw.bin", ProgProcessed, ResetSent))
        Assert.True(ProgProcessed)
        Assert.True(ResetSent)
    End Sub

    <Fact>
    Public Sub ProgramFirmwareFailsWithoutTheFile()
        Dim ProgProcessed As Boolean
        Dim ResetSent As Boolean
        ' page1 holds no missing.bin, so both flags must stay False.
        Assert.False(New clsTelnet().ProgramFirmware("127.0.0.2", "missing.bin", ProgProcessed, ResetSent))
        Assert.False(ProgProcessed)
        Assert.False(ResetSent)
    End Sub

End Class
