' Follows the steps for adding a sample paging box on the global dbAccess, connected to a
' temporary copy of the default database. The test picks the first paging model from
' GetAllModelInfo and inserts a box with that model's channel, input and relay counts. It then
' loads the default device files with ReadAllFiles, sets the network data and marks the box
' loaded. The Finally block closes the connection and deletes the copy even when an assertion
' fails.
Imports System.IO
Imports VIP102Tool.DataItems

''' <summary>
''' Add Sample Devices: a paging box of the MODELINFO model is read from the Defaults\VIPDevices
''' folder beside the program, with the steps of frmAddSampleDevices.AddSingleDevice.
''' </summary>
Public Class SampleDeviceTests

    <Fact>
    Public Sub PagingSampleLoadsFromTheDefaultFiles()
        Dim DbPath As String = Path.GetTempFileName()
        Dim Models() As dbModelInfo = Nothing, NumModels As Integer
        Dim Rec As New dbBox, Box As dbBox = Nothing, Chan As dbChannel = Nothing, IsUpdate As Boolean
        ' The defaults folder is looked up beside the default database file and passed through
        ' FixPath.
        Dim DefFilePath As String = FixPath(Path.GetDirectoryName(DatabaseTests.DefaultDB()) & "\Defaults\VIPDevices")
        ErrorLog = New clsLogWriter
        ' VB's And, unlike AndAlso, evaluates both calls, so both initializations run even if the
        ' first returns False.
        Assert.True(InitFileNames() And InitDeviceInfo())
        File.Copy(DatabaseTests.DefaultDB(), DbPath, True)
        dbAccess = New clsDataAccess(BuildConnectString(DbPath, "<DB_PASSWORD>"))
        Try
            Assert.True(dbAccess.Connect())
            Assert.True(dbAccess.GetAllModelInfo(Models, NumModels))
            ' Entries may be Nothing, so they are skipped; if no paging model exists, Model is
            ' Nothing and the next lines throw.
            Dim Model As dbModelInfo = Array.Find(Models, Function(m) m IsNot Nothing AndAlso m.DevType = DeviceTypes.DevPage)
            Rec.MacNum = "FF-FF-FF-00-00-01" : Rec.IPAddr = "127.0.0.21" : Rec.BoxName = "FACTORY DEFAULT"
            ' The box starts in StateGotFiles and is moved to StateLoaded once the files are read.
            Rec.ScanState = ScanStates.StateGotFiles : Rec.LastUpdateName = "local" : Rec.LastUpdateTime = "" : Rec.StartupRev = "1.00"
            Rec.Model = Model.Model : Rec.DevType = Model.DevType
            Rec.Channels = Model.Channels : Rec.Inputs = Model.Inputs : Rec.Relays = Model.Relays
            Assert.True(dbAccess.AddBox(Rec))

            ' IsUpdate is set by ReadAllFiles and checked below.
            Assert.True(ReadAllFiles(Rec.MacNum, DefFilePath, Rec.DevType, False, False, IsUpdate))
            Assert.True(dbAccess.UpdateNetworkSampleData(Rec.MacNum, Rec.IPAddr, "255.0.0.0", "127.0.0.1"))
            Assert.True(dbAccess.SetBoxScanState(Rec.MacNum, ScanStates.StateLoaded))

            Assert.False(IsUpdate)
            Assert.True(dbAccess.GetBox(Box, Rec.MacNum))
            Assert.Equal(4, Box.ScanState)
            Assert.Equal("FACTORY DEFAULT", Box.BoxName)
            Assert.True(dbAccess.GetChannel(Chan, Rec.MacNum, 0))
            ' After the defaults are loaded, channel 0 is expected to have an empty dial code.
            Assert.Equal("", Chan.DialCode)
        Finally
            dbAccess.Dispose()
            File.Delete(DbPath)
        End Try
    End Sub

End Class
