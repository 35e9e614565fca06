' Checks that rows written through clsDataAccess read back unchanged from a copy of the default
' database, and that clsImportDB upgrades a version 6 file. xUnit makes a new instance for each
' test. The constructor copies the default file to a new temp file and connects, and Dispose
' releases the connection before deleting that copy, so no test sees another's rows. NewBox fixes
' every box field but MAC and address, so tests differ only where they mean to. The upgrade test
' edits the copy with the sqlite3 command-line tool, then disconnects, upgrades and reconnects the
' same clsDataAccess, which Dispose still releases.
Imports System.IO
Imports VIP102Tool.DataItems

''' <summary>
''' The default database (built from src/VIP102Default.sql) through clsDataAccess and clsImportDB.
''' Each test works on its own copy.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Used for the copy's connection and passed again to UpgradeDatabase alongside both file
    ''' paths.
    ''' </summary>
    Private Const PASSWD As String = "<DB_PASSWORD>"
    Private ReadOnly m_Path As String
    Private ReadOnly m_Db As clsDataAccess

    ''' <summary>
    ''' The file the program's build step writes beside VIP102Tool.exe.
    ''' </summary>
    Friend Shared Function DefaultDB() As String
        ' Four folders up from the test output folder, then into the program's Debug net48 output;
        ' if the program was not built there first, File.Copy in the constructor throws and every
        ' test fails.
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _
            "..", "..", "..", "..", "src", "bin", "Debug", "net48", "VIP102Default.mdb"))
    End Function

    Public Sub New()
        ErrorLog = New clsLogWriter
        ' GetTempFileName creates an empty file with a unique name, and the copy overwrites it,
        ' which is why the overwrite flag is True.
        m_Path = Path.GetTempFileName()
        File.Copy(DefaultDB(), m_Path, True)
        m_Db = New clsDataAccess(BuildConnectString(m_Path, PASSWD))
        ' A failed connection fails the constructor, so no test body runs without a connected
        ' database.
        Assert.True(m_Db.Connect())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Db.Dispose()
        File.Delete(m_Path)
    End Sub

    ''' <summary>
    ''' Name, model, one channel, StateLoaded and startup revision 1.00 are fixed, so only the MAC
    ''' and address vary between boxes; BoxesAndChannelsReadBack reads the revision back.
    ''' </summary>
    Private Shared Function NewBox(ByVal MacNum As String, ByVal IPAddr As String) As dbBox
        Dim Box As New dbBox
        Box.MacNum = MacNum
        Box.IPAddr = IPAddr
        Box.BoxName = "LOBBY"
        Box.Model = "VIP-PAGE"
        Box.Channels = 1
        Box.ScanState = ScanStates.StateLoaded
        Box.LastUpdateName = "local"
        Box.LastUpdateTime = ""
        Box.StartupRev = "1.00"
        Return Box
    End Function

    <Fact>
    Public Sub BoxesAndChannelsReadBack()
        Dim Box As dbBox = Nothing
        Dim Chan As New dbChannel
        Dim ChanBack As dbChannel = Nothing
        Dim Conflicts As ArrayList = Nothing
        ' The channel belongs to the first box; VOX True and RecVol -6 check that a flag and a
        ' negative number survive the round trip.
        Chan.MacNum = "FF-FF-FF-00-00-01"
        Chan.DialCode = "101"
        Chan.AutoDestination = "" : Chan.CIDName = "LOBBY" : Chan.CIDNumber = "101"
        Chan.FwdBusy = "" : Chan.FwdNoAnswer = "" : Chan.VOX = True : Chan.RecVol = -6

        Assert.True(m_Db.AddBox(NewBox("FF-FF-FF-00-00-01", "127.0.0.11")))
        ' A second MAC at the same address as the first, which sets up the two conflicts checked
        ' below.
        Assert.True(m_Db.AddBox(NewBox("FF-FF-FF-00-00-02", "127.0.0.11")))
        Assert.True(m_Db.AddChannels(New dbChannel() {Chan}))

        Assert.True(m_Db.GetBox(Box, "FF-FF-FF-00-00-01"))
        Assert.Equal("127.0.0.11", Box.IPAddr)
        Assert.Equal("1.00", Box.StartupRev)
        Assert.True(m_Db.GetChannel(ChanBack, "FF-FF-FF-00-00-01", 0))
        Assert.Equal("101", ChanBack.DialCode)
        Assert.True(ChanBack.VOX)
        Assert.Equal(-6, ChanBack.RecVol)
        ' AllIPSettings: both boxes use the same address, so both are IP conflicts.
        Assert.True(m_Db.GetAllIPConflicts(Conflicts))
        Assert.Equal(2, Conflicts.Count)
    End Sub

    <Fact>
    Public Sub GroupsCodeTranslationAndCIDRingingListUniqueEntries()
        Dim Groups() As dbGroup = Nothing, Trans() As dbCodeTrans = Nothing, CID() As dbCIDRinging = Nothing
        Dim NumRecs As Integer
        Dim Mac As String
        ' The same group, code translation and CID ringing entry is added for two MACs, so each
        ' table gets two rows that differ only in MacNum.
        For Each Mac In New String() {"FF-FF-FF-00-00-01", "FF-FF-FF-00-00-02"}
            Dim Grp As New dbGroup, CT As New dbCodeTrans, CR As New dbCIDRinging
            Grp.MacNum = Mac : Grp.GroupID = "500" : Grp.Priority = PriHigh : Grp.GroupData = "0,0,0,0"
            CT.MacNum = Mac : CT.DialCode = "9" : CT.Destination = "200"
            CR.MacNum = Mac : CR.FromMin = "100" : CR.FromMax = "199" : CR.Destination = "300"
            Assert.True(m_Db.AddGroups(New dbGroup() {Grp}))
            Assert.True(m_Db.AddCodeTrans(New dbCodeTrans() {CT}))
            Assert.True(m_Db.AddCIDRinging(New dbCIDRinging() {CR}))
        Next

        ' Two rows went into each table, yet each read (the last two with the True argument) must
        ' give NumRecs 1: one result for two rows that differ only by MAC.
        Assert.True(m_Db.GetAllGroupsQuery(Groups, NumRecs))
        Assert.Equal(1, NumRecs)
        Assert.Equal(PriHigh, Groups(0).Priority)
        Assert.True(m_Db.GetAllCodeTrans(Trans, NumRecs, True))
        Assert.Equal(1, NumRecs)
        Assert.Equal("200", Trans(0).Destination)
        Assert.True(m_Db.GetAllCIDRinging(CID, NumRecs, True))
        Assert.Equal(1, NumRecs)
        Assert.Equal("199", CID(0).FromMax)
    End Sub

    <Fact>
    Public Sub RelayGroupCountsItsMembers()
        Dim Grp As New dbRelayGroup, Mem As New dbRelayGroupMems
        Dim Groups() As dbRelayGroup = Nothing
        Dim NumRecs As Integer
        Grp.DialCode = "700" : Grp.GroupName = "DOORS"
        ' The member is tied to the group only by the shared DialCode 700.
        Mem.DialCode = "700" : Mem.DestCode = "101" : Mem.DestRelay = 2

        Assert.True(m_Db.AddRelayGroup(Grp))
        Assert.True(m_Db.AddRelayGroupMems(New dbRelayGroupMems() {Mem}))
        Assert.True(m_Db.GetAllRelayGroups(Groups, NumRecs))
        Assert.Equal(1, NumRecs)
        Assert.Equal("DOORS", Groups(0).GroupName)
        ' One member row with dial code 700 gives NumMembers 1.
        Assert.Equal(1, Groups(0).NumMembers)
    End Sub

    <Fact>
    Public Sub SubnetsAddressBookAndIgnoreListReadBack()
        Dim Subnet As New dbSubnet, SubBack As dbSubnet = Nothing
        Dim Addr As New dbAddressBook, AddrBack As dbAddressBook = Nothing
        Dim Ignore As New dbIgnoreList, Ignored() As dbIgnoreList = Nothing
        Dim NumRecs As Integer
        Subnet.Subnet = "127.0.0.0" : Subnet.Description = "LOOPBACK" : Subnet.SeqNum = "127000000000"
        Subnet.NetMask = "255.255.255.0" : Subnet.Gateway = "127.0.0.1"
        Addr.IDNum = 1 : Addr.Description = "MONITOR" : Addr.Host = "127.0.0.1"
        ' IsDefault is set True so the read-back below shows the flag is stored.
        Addr.RemotePath = "/logs" : Addr.UserName = "user" : Addr.IsDefault = True
        Ignore.MacNum = "FF-FF-FF-00-00-09" : Ignore.BoxName = "SPARE"

        Assert.True(m_Db.AddSubnet(Subnet))
        Assert.True(m_Db.AddAddressBookEntry(Addr))
        Assert.True(m_Db.AddEditIgnoreList(Ignore))

        Assert.True(m_Db.GetSubnet(SubBack, "127.0.0.0"))
        Assert.Equal("255.255.255.0", SubBack.NetMask)
        Assert.True(m_Db.GetAddressBookEntry(AddrBack, 1))
        Assert.True(AddrBack.IsDefault)
        Assert.True(m_Db.GetAllIgnoreList(Ignored, NumRecs))
        Assert.Equal("SPARE", Ignored(0).BoxName)
    End Sub

    ''' <summary>
    ''' A subnet's address text must start the box address: "10." inside 127.0.10.5 is no match.
    ''' </summary>
    <Fact>
    Public Sub SubnetMatchesOnlyTheStartOfAnAddress()
        Dim Subnet As New dbSubnet, Mask As String = "", Gateway As String = ""
        Subnet.Subnet = "10.xxx.xxx.xxx" : Subnet.Description = "TEN" : Subnet.SeqNum = "010000000000"
        Subnet.NetMask = "255.0.0.0" : Subnet.Gateway = "10.0.0.1"
        Assert.True(m_Db.AddSubnet(Subnet))
        Assert.True(m_Db.AddBox(NewBox("FF-FF-FF-00-00-01", "127.0.10.5")))
        Assert.True(m_Db.AddBox(NewBox("FF-FF-FF-00-00-02", "10.0.0.7")))

        Assert.Equal(1, m_Db.AddFoundAddressesToPool())
        ' No subnet settings for the address that only contains "10."; the mask is checked only
        ' after the matching call.
        Assert.False(m_Db.GetSubnetSettingsForIP("127.0.10.5", Mask, Gateway))
        Assert.True(m_Db.GetSubnetSettingsForIP("10.0.0.7", Mask, Gateway))
        ' The mask comes from the subnet row, not from the box.
        Assert.Equal("255.0.0.0", Mask)
    End Sub

    <Fact>
    Public Sub NetOptionsStartOnThisMachineAndUpdate()
        Dim Opts As dbNetOption = Nothing
        Assert.True(m_Db.GetNetOptions(Opts))
        Assert.Equal("127.0.0.1", Opts.ControlAddress)
        Assert.Equal(4097, Opts.NetworkPort)

        Opts.TTL = 4
        Opts.MaxThreads = 5
        Assert.True(m_Db.UpdateNetOptions(Opts))
        Assert.True(m_Db.GetNetOptions(Opts))
        ' The expected 4 is given as a Byte so Assert.Equal compares two values of the same type.
        Assert.Equal(CByte(4), Opts.TTL)
        Assert.Equal(5, Opts.MaxThreads)
    End Sub

    <Fact>
    Public Sub UpgradeFromVersion6KeepsSubnetsAddressBookAndIgnoreList()
        Dim Subnet As New dbSubnet, Addr As New dbAddressBook, Ignore As New dbIgnoreList
        Dim Box As dbBox = Nothing, AddrBack As dbAddressBook = Nothing
        Dim Version As Integer
        ' Subnet, address book entry and ignore entry go into tables the upgrade must keep; the
        ' box added below must not survive it.
        Subnet.Subnet = "127.0.0.0" : Subnet.Description = "LOOPBACK" : Subnet.SeqNum = "127000000000"
        Subnet.NetMask = "255.255.255.0" : Subnet.Gateway = "127.0.0.1"
        Addr.IDNum = 3 : Addr.Description = "MONITOR" : Addr.Host = "127.0.0.1"
        Addr.RemotePath = "" : Addr.UserName = "" : Addr.IsDefault = False
        Ignore.MacNum = "FF-FF-FF-00-00-09" : Ignore.BoxName = "SPARE"

        ' A version 6 database has the version 7 layout with DBVersion 6.
        Using Sqlite As Process = Process.Start("sqlite3", """" & m_Path & """ ""UPDATE DBVERSION SET DBVersion=6""")
            ' Waits for sqlite3 and checks its exit code, so a failed edit stops the test before
            ' the upgrade runs on a file still marked version 7.
            Sqlite.WaitForExit()
            Assert.Equal(0, Sqlite.ExitCode)
        End Using
        Assert.True(m_Db.AddSubnet(Subnet))
        Assert.True(m_Db.AddAddressBookEntry(Addr))
        Assert.True(m_Db.AddEditIgnoreList(Ignore))
        Assert.True(m_Db.AddBox(NewBox("FF-FF-FF-00-00-01", "127.0.0.11")))
        ' Disconnects so m_Db holds no open connection to the copy while clsImportDB works on the
        ' file.
        m_Db.Disconnect()

        Using Import As New clsImportDB
            ' Arguments: the file to upgrade, its version 6, the default database file,
            ' CURR_DB_VERSION and the one password.
            Assert.True(Import.UpgradeDatabase(m_Path, 6, DefaultDB(), CURR_DB_VERSION, PASSWD))
        End Using

        ' The same m_Db reconnects to the upgraded file, so Dispose still has a connection to
        ' release.
        Assert.True(m_Db.Connect())
        Assert.True(m_Db.GetDBVersion(Version))
        ' The stored version is now 7, no longer the 6 written above.
        Assert.Equal(7, Version)
        Assert.True(m_Db.SubnetExists("127.0.0.0"))
        Assert.True(m_Db.GetAddressBookEntry(AddrBack, 3))
        Assert.True(m_Db.GetIgnoreMacState("FF-FF-FF-00-00-09"))
        ' Only the listed tables are carried over; devices are not.
        Assert.False(m_Db.GetBox(Box, "FF-FF-FF-00-00-01"))
    End Sub

End Class
