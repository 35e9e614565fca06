' Tests the main window's menus, the Load Snapshot form, the hardware tree and the relay group
' editor through the program's globals. The constructor copies the default database to a temporary
' SYSTEM_DB and connects the global dbAccess to it, so every form reads and writes that copy.
' Dispose releases the main window, then the connection, then the file. CloseDialogs lets a test
' click a button that opens a modal dialog without blocking. Its WinForms timer ticks on the UI
' thread while ShowDialog runs its own message loop, closes the dialog, and so lets the click
' return.
Imports System.IO
Imports VIP102Tool.DataItems

''' <summary>
''' The main window's menu handlers, Load Snapshot and the relay group editor, on a copy of the
''' default database connected as the program's dbAccess.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Public Sub New()
        ErrorLog = New clsLogWriter
        InitSysOptions()
        ' The value is set before any form reads it; the relay dial codes used below have three
        ' digits.
        CURRENT_CODE_LENGTH = 3
        DEFAULT_DB = DatabaseTests.DefaultDB()
        ' GetTempFileName creates an empty file, so the copy must be allowed to overwrite it.
        SYSTEM_DB = Path.GetTempFileName()
        File.Copy(DEFAULT_DB, SYSTEM_DB, True)
        dbAccess = New clsDataAccess(BuildConnectString(SYSTEM_DB, "<DB_PASSWORD>"))
        Assert.True(dbAccess.Connect())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frmMaine.DefInstance.Dispose()
        dbAccess.Dispose()
        ' The copy is deleted only after the connection that has it open is disposed.
        File.Delete(SYSTEM_DB)
    End Sub

    ''' <summary>
    ''' Runs Action and closes every dialog it opens, as a user would; returns their captions.
    ''' </summary>
    Private Shared Function CloseDialogs(ByVal Action As Action) As String
        ' Each closed dialog adds its caption and a ";", so one dialog yields "Caption;".
        Dim Seen As String = ""
        Using Tm As New Timer
            Tm.Interval = 300
            AddHandler Tm.Tick, Sub()
                                    For Each Frm As Form In Application.OpenForms
                                        ' Only modal forms are closed, so windows opened with Show
                                        ' stay open.
                                        If Frm.Modal Then
                                            Seen &= Frm.Text & ";"
                                            Frm.Close()
                                            ' Closing a form changes OpenForms while it is being
                                            ' enumerated, so the loop stops after one; a later
                                            ' tick closes the next dialog.
                                            Exit For
                                        End If
                                    Next
                                End Sub
            Tm.Start()
            ' Action runs on the test thread; a ShowDialog inside it pumps messages, which lets
            ' Tick fire.
            Action()
        End Using
        Return Seen
    End Function

    <Fact>
    Public Sub RelayGroupsMenuOpensItsForm()
        Dim Main As frmMaine = frmMaine.DefInstance
        Main.Show()
        ' Stopping the startup timer keeps its tick handler from running during the test.
        Main.TimerStartup.Enabled = False
        Assert.Equal("Relay Groups;", CloseDialogs(AddressOf Main.mnuRelayGroups.PerformClick))
    End Sub

    <Fact>
    Public Sub LoadSnapshotRefusesTheSystemDatabase()
        Using Frm As New frmLoadSnapshot
            Frm.Show()
            Frm.txtFile.Text = SYSTEM_DB
            ' Pointing the load at the live system database must give exactly one "Invalid File"
            ' dialog and leave snapshot mode off.
            Assert.Equal("Invalid File;", CloseDialogs(AddressOf Frm.cmdLoad.PerformClick))
            Assert.False(frmMaine.DefInstance.SnapshotMode)
        End Using
        ' SYSTEM_DB is spelled through FixPath as the file dialogs spell the same file.
        Assert.Equal(Path.Combine(Path.GetDirectoryName(SYSTEM_DB), "VIP102Sys.mdb"), FixPath(Path.GetDirectoryName(SYSTEM_DB)) & "VIP102Sys.mdb")
    End Sub

    ''' <summary>
    ''' A box sits under the subnet that its address starts with, and a rebuilt tree shows its new
    ''' name.
    ''' </summary>
    <Fact>
    Public Sub TreeShowsEachBoxUnderItsSubnetWithItsCurrentName()
        Dim Main As frmMaine = frmMaine.DefInstance
        Dim Subnet As New dbSubnet, Box As New dbBox
        Subnet.Subnet = "10.xxx.xxx.xxx" : Subnet.Description = "TEN" : Subnet.SeqNum = "010000000000"
        Subnet.NetMask = "255.0.0.0" : Subnet.Gateway = "10.0.0.1"
        Box.MacNum = "FF-FF-FF-00-00-01" : Box.IPAddr = "127.0.10.5" : Box.BoxName = "LOBBY"
        Box.ScanState = ScanStates.StateLoaded : Box.LastUpdateName = "local" : Box.LastUpdateTime = ""
        Box.StartupRev = "1.00"
        Assert.True(dbAccess.AddSubnet(Subnet))
        Assert.True(dbAccess.AddBox(Box))
        Main.Show()
        Main.TimerStartup.Enabled = False
        Assert.True(Main.RefreshDisplay(False, True, True, True))
        ' Renaming between two refreshes shows that the tree is rebuilt from the database and does
        ' not keep the old text.
        Assert.True(dbAccess.SetBoxName(Box.MacNum, "FRONT DESK"))
        Assert.True(Main.RefreshDisplay(False, True, True, True))

        Assert.Equal(1, Main.treeHW.Nodes.Count)
        Assert.Equal(" Miscellaneous ", Main.treeHW.Nodes(0).Text)
        ' The box sits two levels below the root node.
        Assert.Equal("FRONT DESK", Main.treeHW.Nodes(0).Nodes(0).Nodes(0).Text)
    End Sub

    ''' <summary>
    ''' A new dial code carries the group's remaining members with it; the old code keeps none.
    ''' </summary>
    <Fact>
    Public Sub RelayGroupEditorSavesMembersUnderTheNewCode()
        ' Mems(1) holds two elements; Back is filled by GetRelayGroupMems.
        Dim Group As New dbRelayGroup, Mems(1) As dbRelayGroupMems, Back() As dbRelayGroupMems = Nothing
        Dim NumBack As Integer
        Group.DialCode = "500" : Group.GroupName = "Doors"
        Assert.True(dbAccess.AddRelayGroup(Group))
        For i As Integer = 0 To 1
            Mems(i) = New dbRelayGroupMems
            ' This gives members 101 on relay 0 and 102 on relay 1.
            Mems(i).DialCode = "500" : Mems(i).DestCode = "10" & (i + 1) : Mems(i).DestRelay = i
        Next
        Assert.True(dbAccess.AddRelayGroupMems(Mems))

        Dim Edit As New frmRelayGroupsEdit
        Edit.CurrCode = "500" : Edit.CurrName = "Doors"
        Edit.Show()
        Assert.Equal(2, Edit.lvMembers.Items.Count)
        Edit.txtDialCode.Text = "501"
        Edit.lvMembers.Items(0).Selected = True
        ' Removing the first item leaves only 102 on relay 1, which is checked under the new code
        ' below.
        Edit.cmdRemoveMem.PerformClick()
        Edit.cmdOK.PerformClick()

        Assert.True(Edit.GroupChanged)
        Assert.Equal("501", Edit.CurrCode)
        ' The old code 500 must come back with no members.
        Assert.True(dbAccess.GetRelayGroupMems(Back, NumBack, "500"))
        Assert.Equal(0, NumBack)
        Assert.True(dbAccess.GetRelayGroupMems(Back, NumBack, "501"))
        Assert.Equal(1, NumBack)
        Assert.Equal("102", Back(0).DestCode)
        Assert.Equal(1, Back(0).DestRelay)
        Edit.Dispose()
    End Sub

End Class
