' Tests the SQL that clsDataAccess sends to Jet. Each test runs on its own temporary copy of the
' default database through a private clsDataAccess, not the global dbAccess. AddBox inserts a
' minimal box record. StateOf turns GetScanState's ByRef result into a return value. The tests
' cover three things: apostrophes in names surviving a round trip, RemoveConflictingUnknownBoxes,
' and FlagBoxesWithIPConflict.
Imports System.IO
Imports VIP102Tool.DataItems

''' <summary>
''' The Jet SQL clsDataAccess writes, run through the OleDb stand-in on a copy of the default
''' database: FixString's chr(39) joins and aliased DELETE and UPDATE.
''' </summary>
Public Class OleDbJetTests
    Implements IDisposable

    Private ReadOnly m_Path As String
    Private ReadOnly m_Db As clsDataAccess

    Public Sub New()
        ErrorLog = New clsLogWriter
        m_Path = Path.GetTempFileName()
        File.Copy(DatabaseTests.DefaultDB(), m_Path, True)
        m_Db = New clsDataAccess(BuildConnectString(m_Path, "<DB_PASSWORD>"))
        Assert.True(m_Db.Connect())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Db.Dispose()
        File.Delete(m_Path)
    End Sub

    Private Sub AddBox(ByVal MacNum As String, ByVal IPAddr As String, ByVal State As ScanStates, Optional ByVal BoxName As String = "")
        Dim Box As New dbBox
        Box.MacNum = MacNum
        Box.IPAddr = IPAddr
        Box.ScanState = State
        Box.BoxName = BoxName
        Box.UpdateRequired = True
        Assert.True(m_Db.AddBox(Box))
    End Sub

    Private Function StateOf(ByVal MacNum As String) As Integer
        ' The function's own return variable is passed ByRef, so GetScanState writes the result
        ' straight into it.
        Assert.True(m_Db.GetScanState(MacNum, StateOf))
    End Function

    <Fact>
    Public Sub NameWithApostropheIsStoredAndFoundAgain()
        Dim Box As dbBox = Nothing
        AddBox("00:11:22:33:44:55", "127.0.0.2", ScanStates.StateLoaded, "Bob's|Box")
        ' The first name already holds an apostrophe and a pipe; the rename adds two more
        ' apostrophes, and each must survive quoting into the SQL literal.
        Assert.True(m_Db.SetBoxName("00:11:22:33:44:55", "O'Hara's Hall"))
        Assert.True(m_Db.GetBox(Box, "00:11:22:33:44:55"))
        Assert.Equal("O'Hara's Hall", Box.BoxName)
    End Sub

    <Fact>
    Public Sub AliasedDeleteRemovesOnlyUnknownBoxesOnASharedAddress()
        ' Traced: 01 is unknown and shares .5 with the loaded 02, so it is deleted. 02 stays
        ' because it is loaded. 03 is unknown but alone on .6, so it stays.
        AddBox("00:00:00:00:00:01", "127.0.0.5", ScanStates.StateUnknown)
        AddBox("00:00:00:00:00:02", "127.0.0.5", ScanStates.StateLoaded)
        AddBox("00:00:00:00:00:03", "127.0.0.6", ScanStates.StateUnknown)
        Assert.True(m_Db.RemoveConflictingUnknownBoxes())
        Assert.False(m_Db.BoxExists("00:00:00:00:00:01"))
        Assert.True(m_Db.BoxExists("00:00:00:00:00:02"))
        Assert.True(m_Db.BoxExists("00:00:00:00:00:03"))
    End Sub

    <Fact>
    Public Sub AliasedUpdateFlagsEveryBoxOnASharedAddress()
        ' Traced: 01 and 02 share .5, so both become StateIPConflict. 03 is alone on .6 and keeps
        ' StateLoaded.
        AddBox("00:00:00:00:00:01", "127.0.0.5", ScanStates.StateLoaded)
        AddBox("00:00:00:00:00:02", "127.0.0.5", ScanStates.StateLoaded)
        AddBox("00:00:00:00:00:03", "127.0.0.6", ScanStates.StateLoaded)
        Assert.True(m_Db.FlagBoxesWithIPConflict())
        ' StateOf returns an Integer, so it is cast back to the enum for the comparison.
        Assert.Equal(ScanStates.StateIPConflict, CType(StateOf("00:00:00:00:00:01"), ScanStates))
        Assert.Equal(ScanStates.StateIPConflict, CType(StateOf("00:00:00:00:00:02"), ScanStates))
        Assert.Equal(ScanStates.StateLoaded, CType(StateOf("00:00:00:00:00:03"), ScanStates))
    End Sub

End Class
