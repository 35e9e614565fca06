Imports System.IO
Imports VIP102Tool.DataItems

''' <summary>
''' clsUDPComm against the stand-in devices, with frmScan's database steps around it, on a copy of
''' the default database connected as the program's dbAccess.
''' </summary>
<Collection("Devices")>
Public Class DeviceTests
    Implements IDisposable

    Private Const PageMac As String = "02-56-49-50-00-02"
    Private Const TrunkMac As String = "02-56-49-50-00-03"
    Private ReadOnly Devices As New DeviceStandIn

    Public Sub New()
        ErrorLog = New clsLogWriter
        ' Tool version 7.0, compared with the version each device needs; one test lowers the major
        ' version to 0.
        WhoAmIVersMajor = 7
        WhoAmIVersMinor = 0
        SYSTEM_DB = Path.GetTempFileName()
        File.Copy(DatabaseTests.DefaultDB(), SYSTEM_DB, True)
        dbAccess = New clsDataAccess(BuildConnectString(SYSTEM_DB, "<DB_PASSWORD>"))
        Assert.True(dbAccess.Connect())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dbAccess.Disconnect()
        File.Delete(SYSTEM_DB)
        Devices.Dispose()
    End Sub

    ''' <summary>
    ''' frmScan's scan step: a new scan count, then ScanForDevices.
    ''' </summary>
    Private Shared Function Scan(ByVal MacNum As String, ByVal ScanMissing As Boolean) As Boolean
        Using Scanner As New clsUDPComm
            ' SCAN_COUNT is shared and nothing here resets it, so each scan in a run gets a higher
            ' number than the last.
            SCAN_COUNT += 1
            Return Scanner.ScanForDevices(MacNum, ScanMissing, SCAN_COUNT)
        End Using
    End Function

    Private Shared Function GetBox(ByVal MacNum As String) As dbBox
        Dim Box As dbBox = Nothing
        ' The return value is ignored: a MAC with no row leaves Box as Nothing, which the
        ' Assert.Null checks rely on.
        dbAccess.GetBox(Box, MacNum)
        Return Box
    End Function

    ''' <summary>
    ''' A box loaded by an earlier scan, then at another address.
    ''' </summary>
    Private Shared Sub AddLoadedBox(ByVal MacNum As String)
        Dim Box As New dbBox
        Box.MacNum = MacNum
        Box.IPAddr = "127.0.0.9"
        Box.BoxName = "LOBBY"
        Box.ScanState = ScanStates.StateLoaded
        Assert.True(dbAccess.AddBox(Box))
    End Sub

    <Fact>
    Public Sub ScanAllFindsEveryDevice()
        ' frmScan's order for scanning all: drop rows of unknown state, then mark every box for
        ' the scan.
        Assert.True(dbAccess.DeleteAllBoxesByState(ScanStates.StateUnknown))
        Assert.True(dbAccess.PrepareAllBoxesForScan())
        Assert.True(Scan("", False))
        With GetBox(PageMac)
            Assert.Equal("127.0.0.2", .IPAddr)
            Assert.Equal("VIP-102", .Model)
            Assert.Equal(10, .SoftwareMinor)
            Assert.Equal(CInt(ScanStates.StateVersOK), .ScanState)
        End With
        Assert.Equal(CInt(DeviceTypes.DevTrunk), GetBox(TrunkMac).DevType)
    End Sub

    <Fact>
    Public Sub ScanSingleUpdatesOnlyThatDevice()
        AddLoadedBox(PageMac)
        Assert.True(dbAccess.PrepareBoxForScan(PageMac))
        Assert.True(Scan(PageMac, False))
        With GetBox(PageMac)
            Assert.Equal("127.0.0.2", .IPAddr)
            Assert.Equal("LOBBY", .BoxName)
            Assert.Equal(CInt(ScanStates.StateVersOK), .ScanState)
        End With
        ' Only PageMac was asked for, so no row was made for the trunk box.
        Assert.Null(GetBox(TrunkMac))
    End Sub

    <Fact>
    Public Sub ScanMissingLeavesLoadedDevices()
        AddLoadedBox(PageMac)
        Assert.True(dbAccess.PrepareAllMissingBoxesForScan())
        Assert.True(Scan("", True))
        Assert.Equal("127.0.0.9", GetBox(PageMac).IPAddr)
        Assert.Equal(CInt(ScanStates.StateLoaded), GetBox(PageMac).ScanState)
        Assert.Equal(CInt(ScanStates.StateVersOK), GetBox(TrunkMac).ScanState)
    End Sub

    ''' <summary>
    ''' The tool's own version against the one a device needs, DEVTYPES against the firmware, and
    ''' the ignore list.
    ''' </summary>
    <Fact>
    Public Sub ScanStatesFollowVersionsAndIgnoreList()
        Dim Ignore As New dbIgnoreList
        Ignore.MacNum = TrunkMac
        Ignore.BoxName = ""
        Assert.True(dbAccess.AddEditIgnoreList(Ignore))
        ' No clsDataAccess call edits DEVTYPES, so the required firmware is raised in the file.
        dbAccess.Disconnect()
        ' Run while disconnected; the page box's firmware fails the raised requirement, so the
        ' next scan gives StateFirmOld.
        Process.Start("sqlite3", SYSTEM_DB & " ""UPDATE DEVTYPES SET ReqVersMajor=5, ReqVersMinor=11 WHERE DevType=0""").WaitForExit()
        Assert.True(dbAccess.Connect())

        Assert.True(Scan("", False))
        Assert.Equal(CInt(ScanStates.StateFirmOld), GetBox(PageMac).ScanState)
        Assert.Null(GetBox(TrunkMac))

        ' Firmware still fails the requirement, yet the expected state is StateToolOld, so the
        ' tool check comes first.
        WhoAmIVersMajor = 0
        Assert.True(Scan("", False))
        Assert.Equal(CInt(ScanStates.StateToolOld), GetBox(PageMac).ScanState)
    End Sub

    <Fact>
    Public Sub AssignIPSetsEveryDeviceWithAnAddress()
        Dim Items() As IPDataItem = {New IPDataItem, New IPDataItem}
        Dim Processed As Integer
        Items(0).MacNum = PageMac
        Items(0).IPAddr = "127.0.0.12"
        Items(0).NetMask = "255.0.0.0"
        Items(0).Gateway = "127.0.0.1"
        Items(1).MacNum = TrunkMac
        ' This item has no usable address: it is still reported processed but not set, and
        ' SetDeviceIPData returns False.
        Items(1).IPAddr = "0.0.0.0"
        Using Comm As New clsUDPComm
            AddHandler Comm.IPDataItemProcessed, Sub(s, e) Processed += 1
            Assert.False(Comm.SetDeviceIPData(Items))
        End Using
        Assert.Equal(2, Processed)
        Assert.True(Items(0).DataWasSet)
        Assert.False(Items(1).DataWasSet)
        Assert.Contains("ip=127.0.0.12", File.ReadAllText(Path.Combine(Devices.RunDir, "page1", "ipset.txt")))
        Assert.False(File.Exists(Path.Combine(Devices.RunDir, "trunk1", "ipset.txt")))
    End Sub

End Class
