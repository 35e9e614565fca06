' Keeps the relay group tables (RELAYGROUP, RELAYGROUPENTRY, RELAYGROUPMEMS) and the static cache
' tables (STATICCACHE, STATICENTRY) in step with box data over the shared connection dbConn. The
' on-load and rebuild methods read the whole target table into a DataSet, match incoming records
' against it in memory with DataTable.Select, add or change rows, and then write back through
' commands made by OleDbCommandBuilder. The smaller methods each run one command. When a load adds
' relay group rows, the loaded boxes that match BuildDevCondition are marked UpdateRequired. Every
' method logs exceptions through ErrorLog.WriteException and reports failure through its return
' value instead of rethrowing.
Imports System.Data.OleDb
Imports VIP102Tool.DataItems

Partial Public Class clsDataAccess
    Implements IDisposable
#Region "Fields"
#End Region

#Region "Relay Group Entry Table Functions"
    ''' <summary>
    ''' [BOX_RELAYGROUPS] 'RelayGroups' {uses BOXES, RELAYGROUPS & RELAYGROUPENTRY tables}
    ''' Add RelayGroupEntries for a specific Box when Boxes are Loaded from file; 
    '''   By Default ALL of the RELAYGROUP DIAL CODES are added to the Box's RELAYGROUPENTRY table 
    '''   if ANY of the BOX ChanDial Codes are referenced
    ''' There is nothing in [BOXRLYGRPS.HTM] that would cause the list of Dial Codes to change
    ''' The 'GroupName' for each TableCode can be changed in the BoxRelayGroups Frame (or via a File or URL load)
    ''' </summary>
    ''' <param name="EntryRecs">List of defined RelayGroup Entries</param>
    ''' <param name="NeedsUpdate">TRUE if a [RELAYGROUP] table Entry is changed/added, or if any of our default BOX RelayGroupEntries are missing</param>
    Public Function AddRelayGroupEntriesForBoxOnLoad(ByVal EntryRecs() As dbRelayGroupEntry, ByRef NeedsUpdate As Boolean) As Boolean
        Dim bSkip As Boolean
        Try
            ' NeedsUpdate is cleared first, so the caller sees True only when a condition below
            ' sets it.
            NeedsUpdate = False
            Dim NumAddedGroup As Integer = 0
            Dim NumAddedEntry As Integer = 0
            Dim TblNameGroup As String = "RELAYGROUP"
            Dim SQLGroup As String = "SELECT * FROM RELAYGROUP ORDER BY DialCode"
            Dim daGroup As New OleDbDataAdapter(SQLGroup, dbConn)
            Dim dsGroup As New DataSet
            ' FillSchema gives the DataTable the stored columns and keys before any rows are
            ' loaded, so new rows built with NewRow match the table.
            daGroup.FillSchema(dsGroup, SchemaType.Mapped, TblNameGroup)
            daGroup.Fill(dsGroup, TblNameGroup)
            Dim NumExistGroup As Integer = dsGroup.Tables(TblNameGroup).Rows.Count

            If EntryRecs Is Nothing Then
                bSkip = True
            ElseIf EntryRecs.Length = 0 Then
                bSkip = True
            End If

            ' For an empty or Nothing list nothing is written and the function returns True, but
            ' if groups already exist NeedsUpdate is raised, since the box's list no longer
            ' matches what is stored.
            If bSkip Then
                If NumExistGroup > 0 Then
                    NeedsUpdate = True
                End If
            Else
                Dim TblNameEntry As String = "RELAYGROUPENTRY"
                ' WHERE 1=2 returns no rows, so dsEntry holds only the table structure, ready for
                ' new entry rows to be appended and inserted.
                Dim SQLEntry As String = "SELECT * FROM RELAYGROUPENTRY WHERE 1=2"
                Dim daEntry As New OleDbDataAdapter(SQLEntry, dbConn)
                Dim dsEntry As New DataSet
                daEntry.FillSchema(dsEntry, SchemaType.Mapped, TblNameEntry)
                daEntry.Fill(dsEntry, TblNameEntry)

                For eCtr As Integer = 0 To EntryRecs.Length - 1
                    Dim EntryRec As dbRelayGroupEntry = EntryRecs(eCtr)
                    Dim sDialCode As String = EntryRec.DialCode
                    Dim sGroupName As String = EntryRec.GroupName
                    Dim FoundRows() As DataRow = Nothing
                    ' Rows added earlier in this loop are still visible to Select, so a DialCode
                    ' that appears twice in EntryRecs creates only one RELAYGROUP row; the second
                    ' copy is then compared by name.
                    SQLGroup = "DialCode='" & sDialCode & "'"
                    FoundRows = dsGroup.Tables(TblNameGroup).Select(SQLGroup)
                    ' An unknown dial code becomes a new RELAYGROUP row named by this box. No
                    ' entry row is needed because the group name already equals the box's name.
                    If FoundRows.Length = 0 Then
                        Dim NewRowGr As DataRow = dsGroup.Tables(TblNameGroup).NewRow
                        NewRowGr.Item("DialCode") = sDialCode
                        NewRowGr.Item("GroupName") = sGroupName
                        dsGroup.Tables(TblNameGroup).Rows.Add(NewRowGr)
                        NumAddedGroup += 1
                    Else
                        Dim CurRow As DataRow = FoundRows(0)
                        ' A known dial code with a different name is stored as a per-box
                        ' RELAYGROUPENTRY row (MacNum, DialCode, GroupName), and the shared group
                        ' row is left unchanged. The same name produces no write.
                        If CurRow.Item("GroupName") <> sGroupName Then
                            Dim NewRowEn As DataRow = dsEntry.Tables(TblNameEntry).NewRow
                            NewRowEn.Item("MacNum") = EntryRec.MacNum
                            NewRowEn.Item("DialCode") = sDialCode
                            NewRowEn.Item("GroupName") = sGroupName
                            dsEntry.Tables(TblNameEntry).Rows.Add(NewRowEn)
                            NumAddedEntry += 1
                            NeedsUpdate = True
                        End If
                    End If
                Next

                If NumAddedGroup > 0 Then
                    ' Only inserts are generated, because this path adds rows and never changes or
                    ' deletes existing group rows.
                    Dim cbGrp As New OleDbCommandBuilder(daGroup)
                    daGroup.InsertCommand = cbGrp.GetInsertCommand
                    daGroup.Update(dsGroup, TblNameGroup)
                    ' AcceptChanges marks the inserted rows as unchanged in memory after Update
                    ' has written them.
                    dsGroup.AcceptChanges()
                    cbGrp.Dispose()
                    cbGrp = Nothing
                End If

                If NumAddedEntry > 0 Then
                    Dim cbEntry As New OleDbCommandBuilder(daEntry)
                    daEntry.InsertCommand = cbEntry.GetInsertCommand
                    daEntry.Update(dsEntry, TblNameEntry)
                    dsEntry.AcceptChanges()
                    cbEntry.Dispose()
                    cbEntry = Nothing
                End If

                ' For example, 5 stored groups and a box listing 4 with none new gives 5+0≠4, so
                ' NeedsUpdate is set. A box listing 6 with one new code gives 5+1=6, so no flag.
                ' When the table starts empty this check never fires.
                If NumExistGroup > 0 AndAlso (NumExistGroup + NumAddedGroup) <> EntryRecs.Length Then
                    NeedsUpdate = True
                End If

                ' From here on the function returns True even if the BOXES update below throws,
                ' because the catch returns bSkip.
                bSkip = True    'Success indicator

                If NumAddedGroup > 0 Then   'At least one group gets *re-added* after Box Load
                    ' New group rows affect every loaded box of the relay-group device types, so
                    ' all of them are flagged UpdateRequired. If BuildDevCondition returns an
                    ' empty string, no boxes are flagged.
                    Dim DevCond As String = BuildDevCondition("DevType", DevConditionTypes.RelayGroups)
                    If DevCond.Length > 0 Then
                        Dim SqlRSSU As String = "UPDATE BOXES SET UpdateRequired=True WHERE (ScanState=" & ScanStates.StateLoaded & ") AND " & DevCond
                        Dim cmdRSSU As New OleDbCommand(SqlRSSU, dbConn)
                        Dim NumRecUpd As Integer = cmdRSSU.ExecuteNonQuery()
                        cmdRSSU.Dispose()
                        cmdRSSU = Nothing
                    End If
                End If

                dsEntry.Dispose()
                daEntry.Dispose()
                dsEntry = Nothing
                daEntry = Nothing
            End If

            dsGroup.Dispose()
            daGroup.Dispose()
            dsGroup = Nothing
            daGroup = Nothing

            Return bSkip
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return bSkip
        End Try
    End Function

    ''' <summary>
    ''' All Entries are deleted when a Box is Ariadne Scanned
    ''' </summary>
    Public Function DeleteRelayGroupEntryByBox(ByVal MacNum As String) As Boolean
        Try
            ' Removes every relay group entry row for one box, identified by MacNum passed through
            ' FixString. Returns True even when no rows matched.
            Dim SQL As String = "DELETE * FROM RELAYGROUPENTRY WHERE (MacNum='" & FixString(MacNum) & "')"
            Dim cmdDel As New OleDbCommand(SQL, dbConn)
            Dim RecsDeleted As Integer = cmdDel.ExecuteNonQuery()
            cmdDel.Dispose()
            cmdDel = Nothing
            Return True
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return False
        End Try 'Function failed
    End Function

    Public Function DeleteRelayGroupEntryByID(ByVal DialCode As String) As Boolean
        Try
            ' Deletes the entries for this dial code across all boxes. A Nothing DialCode is sent
            ' as an empty string.
            Dim SQL As String = "DELETE * FROM RELAYGROUPENTRY WHERE (DialCode=?)"
            Dim cmdDel As New OleDbCommand(SQL, dbConn)
            cmdDel.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            Dim RecsDeleted As Integer = cmdDel.ExecuteNonQuery()
            cmdDel.Dispose()
            cmdDel = Nothing
            Return True
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return False
        End Try 'Function failed
    End Function

    ''' <summary>
    ''' Returns the entry rows for one dial code, ordered by MacNum. When no rows are found,
    ''' EntryRecs is Nothing, NumRecs is 0 and the result is True, so callers must check NumRecs or
    ''' Nothing rather than the return value alone.
    ''' </summary>
    Public Function GetRelayGroupEntryByID(ByRef EntryRecs() As dbRelayGroupEntry, ByRef NumRecs As Integer, ByVal DialCode As String) As Boolean
        Dim dar As DataRow, ds As DataSet, da As OleDbDataAdapter
        Dim NumEntries As Integer, sCmd As String, TableName As String, FuncRetVal As Boolean
        Try
            TableName = "RELAYGROUPENTRY"
            sCmd = "SELECT * FROM RELAYGROUPENTRY WHERE DialCode=? ORDER BY MacNum"
            da = New OleDbDataAdapter(sCmd, dbConn)
            da.SelectCommand.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            ds = New DataSet
            da.Fill(ds, TableName)
            NumEntries = ds.Tables(TableName).Rows.Count
            If NumEntries = 0 Then
                EntryRecs = Nothing
                FuncRetVal = True
            Else
                ' The array is sized to the row count, so EntryRecs(0) to EntryRecs(NumEntries-1)
                ' correspond one-to-one with the rows in MacNum order.
                ReDim EntryRecs(NumEntries - 1)
                For eCtr As Integer = 0 To NumEntries - 1
                    dar = ds.Tables(TableName).Rows(eCtr)
                    EntryRecs(eCtr) = New dbRelayGroupEntry
                    EntryRecs(eCtr).MacNum = dar.Item("MacNum")
                    EntryRecs(eCtr).DialCode = dar.Item("DialCode")
                    EntryRecs(eCtr).GroupName = dar.Item("GroupName")
                Next
                FuncRetVal = True
            End If
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing
            Return FuncRetVal
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return FuncRetVal
        Finally
            ' Finally runs after both Return statements. If an exception left FuncRetVal False, a
            ' partly filled array is discarded and NumRecs is forced to 0; otherwise NumRecs
            ' receives the row count.
            If Not FuncRetVal Then
                EntryRecs = Nothing
                NumEntries = 0
            End If
            NumRecs = NumEntries
        End Try 'Function failed
    End Function
#End Region 'Relay Group Entry Table Functions

#Region "Related to Relay Group Members Tables"
    ''' <summary>
    ''' Inserts every record in MemRecs with no duplicate check, unlike
    ''' AddRelayGroupMemsForBoxOnLoad. A Nothing or empty array returns True without touching the
    ''' database.
    ''' </summary>
    Public Function AddRelayGroupMems(ByVal MemRecs() As dbRelayGroupMems) As Boolean
        Dim FuncRetVal As Boolean
        Try
            If MemRecs Is Nothing Then
                FuncRetVal = True
            ElseIf MemRecs.Length = 0 Then
                FuncRetVal = True
            Else
                Dim TableName As String = "RELAYGROUPMEMS"
                ' The empty result (1=2) supplies only the structure needed to append rows and
                ' build the insert command.
                Dim sCmd As String = "SELECT * FROM RELAYGROUPMEMS WHERE 1=2"
                Dim da As New OleDbDataAdapter(sCmd, dbConn)
                Dim ds As New DataSet
                da.FillSchema(ds, SchemaType.Mapped, TableName)
                da.Fill(ds, TableName)

                For n As Integer = 0 To MemRecs.Length - 1
                    Dim MemRec As dbRelayGroupMems = MemRecs(n)
                    Dim ndr As DataRow = ds.Tables(TableName).NewRow
                    ndr.Item("DialCode") = MemRec.DialCode
                    ndr.Item("DestCode") = MemRec.DestCode
                    ndr.Item("DestRelay") = MemRec.DestRelay
                    ds.Tables(TableName).Rows.Add(ndr)
                Next
                ' The insert command is built from the adapter's SELECT, so the DialCode, DestCode
                ' and DestRelay columns must exist exactly as selected.
                Dim cmb As New OleDbCommandBuilder(da)
                da.InsertCommand = cmb.GetInsertCommand
                da.Update(ds, TableName)
                ds.AcceptChanges()
                FuncRetVal = True
                cmb.Dispose()
                ds.Dispose()
                da.Dispose()
                cmb = Nothing
                ds = Nothing
                da = Nothing
            End If
            Return FuncRetVal
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return FuncRetVal
        End Try
    End Function

    ''' <summary>
    ''' [BOX_RELAYGROUPS] 'RelayGroups'
    ''' Add RelayGroupMems for a specific Box when Boxes are Loaded from file; 
    ''' Preserve ALL the Entries found in MemRecs, including REDUNDANT ENTRIES
    ''' </summary>
    ''' <param name="MemRecs">List of defined Relay Group *Member* Entries</param>
    ''' <param name="NeedsUpdate">TRUE if a [RELAYGROUPMEMS] table Entry is added</param>
    Public Function AddRelayGroupMemsForBoxOnLoad(ByVal MemRecs() As dbRelayGroupMems, ByRef NeedsUpdate As Boolean) As Boolean
        ' bSkip follows the same pattern as in AddRelayGroupEntriesForBoxOnLoad: it is the
        ' empty-input flag and then the success result.
        Dim bSkip As Boolean
        Try
            NeedsUpdate = False
            Dim NumAdded As Integer = 0
            Dim TableName As String = "RELAYGROUPMEMS"
            Dim SQL As String = "SELECT * FROM RELAYGROUPMEMS ORDER BY DialCode, DestCode, DestRelay"
            Dim da As New OleDbDataAdapter(SQL, dbConn)
            Dim ds As New DataSet
            da.FillSchema(ds, SchemaType.Mapped, TableName)
            da.Fill(ds, TableName)
            Dim NumRecs As Integer = ds.Tables(TableName).Rows.Count

            If MemRecs Is Nothing Then
                bSkip = True
            ElseIf MemRecs.Length = 0 Then
                bSkip = True
            End If

            If bSkip Then
                ' An empty member list for a box while members are stored sets NeedsUpdate, and
                ' nothing is written.
                If NumRecs > 0 Then
                    NeedsUpdate = True
                End If
            Else
                For mCtr As Integer = 0 To MemRecs.Length - 1
                    Dim MemRec As dbRelayGroupMems = MemRecs(mCtr)
                    Dim sDialCode As String = MemRec.DialCode
                    Dim sDestCode As String = MemRec.DestCode
                    Dim iDestRelay As Integer = MemRec.DestRelay
                    Dim FoundRows() As DataRow = Nothing
                    ' A member matches only on all three of DialCode, DestCode and DestRelay. A
                    ' triple already stored, or added earlier in this loop, is not inserted again.
                    SQL = "DialCode='" & sDialCode & "' AND DestCode='" & sDestCode & "' AND DestRelay=" & iDestRelay
                    FoundRows = ds.Tables(TableName).Select(SQL)
                    If FoundRows.Length = 0 Then
                        Dim NewRow As DataRow = ds.Tables(TableName).NewRow
                        NewRow.Item("DialCode") = sDialCode
                        NewRow.Item("DestCode") = sDestCode
                        NewRow.Item("DestRelay") = iDestRelay
                        ds.Tables(TableName).Rows.Add(NewRow)
                        NumAdded += 1
                    End If
                Next

                If NumAdded > 0 Then
                    Dim cbEntry As New OleDbCommandBuilder(da)
                    da.InsertCommand = cbEntry.GetInsertCommand
                    da.Update(ds, TableName)
                    ds.AcceptChanges()
                    cbEntry.Dispose()
                    cbEntry = Nothing
                End If

                ' For example, 8 stored members and 10 incoming with 2 new gives 8+2=10, so no
                ' flag. If 1 is new, 8+1≠10, so NeedsUpdate is set. An initially empty table never
                ' sets it here.
                If NumRecs > 0 AndAlso (NumRecs + NumAdded) <> MemRecs.Length Then
                    NeedsUpdate = True
                End If

                bSkip = True    'Success indicator

                ' Any new member row flags all loaded relay-group boxes as UpdateRequired,
                ' matching the entry/group load above.
                If NumAdded > 0 Then   'One+ New Entry is *added* after Box Load
                    Dim DevCond As String = BuildDevCondition("DevType", DevConditionTypes.RelayGroups)
                    If DevCond.Length > 0 Then
                        Dim SqlRSSU As String = "UPDATE BOXES SET UpdateRequired=True WHERE (ScanState=" & ScanStates.StateLoaded & ") AND " & DevCond
                        Dim cmdRSSU As New OleDbCommand(SqlRSSU, dbConn)
                        Dim NumRecUpd As Integer = cmdRSSU.ExecuteNonQuery()
                        cmdRSSU.Dispose()
                        cmdRSSU = Nothing
                    End If
                End If
            End If

            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

            Return bSkip
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return bSkip
        End Try
    End Function

    Public Function DeleteRelayGroupMems(ByVal DialCode As String) As Boolean
        Try
            ' Removes all member rows of one relay group. A Nothing DialCode is sent as an empty
            ' string, and zero deleted rows still returns True.
            Dim SQL As String = "DELETE * FROM RELAYGROUPMEMS WHERE (DialCode=?)"
            Dim cmdDel As New OleDbCommand(SQL, dbConn)
            cmdDel.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            Dim RecsDeleted As Integer = cmdDel.ExecuteNonQuery()
            cmdDel.Dispose()
            cmdDel = Nothing
            Return True
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return False
        End Try 'Function failed
    End Function

    Public Function GetNumRelayGroupMems() As Integer
        Dim NumRecs As Integer = 0
        Try
            Dim SQL As String = "SELECT COUNT(*) FROM RELAYGROUPMEMS"
            Dim cmdNum As New OleDbCommand(SQL, dbConn)
            ' ExecuteScalar returns an Object that is converted implicitly to Integer. On any
            ' error the function returns 0, which callers cannot tell apart from an empty table.
            NumRecs = cmdNum.ExecuteScalar()
            cmdNum.Dispose()
            cmdNum = Nothing
            Return NumRecs
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return NumRecs
        End Try 'Function had an Error
    End Function

    ''' <summary>
    ''' This overload counts only the members of one dial code, with Nothing treated as an empty
    ''' string.
    ''' </summary>
    Public Function GetNumRelayGroupMems(ByVal DialCode As String) As Integer
        Dim NumRecs As Integer = 0
        Try
            Dim SQL As String = "SELECT COUNT(*) FROM RELAYGROUPMEMS WHERE (DialCode=?)"
            Dim cmdNum As New OleDbCommand(SQL, dbConn)
            cmdNum.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            NumRecs = cmdNum.ExecuteScalar()
            cmdNum.Dispose()
            cmdNum = Nothing
            Return NumRecs
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return NumRecs
        End Try 'Function had an Error
    End Function

    ''' <summary>
    ''' Returns the members of one dial code, sorted by DestCode and then DestRelay. It follows the
    ''' same Nothing/NumRecs conventions as GetRelayGroupEntryByID.
    ''' </summary>
    Public Function GetRelayGroupMems(ByRef MemRecs() As dbRelayGroupMems, ByRef NumRecs As Integer, ByVal DialCode As String) As Boolean
        Dim dar As DataRow, ds As DataSet, da As OleDbDataAdapter
        Dim NumMems As Integer, sCmd As String, TableName As String, FuncRetVal As Boolean
        Try
            TableName = "RELAYGROUPMEMS"
            sCmd = "SELECT * FROM RELAYGROUPMEMS WHERE (DialCode=?) ORDER BY DestCode, DestRelay"
            da = New OleDbDataAdapter(sCmd, dbConn)
            da.SelectCommand.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            ds = New DataSet
            da.Fill(ds, TableName)
            NumMems = ds.Tables(TableName).Rows.Count
            If NumMems = 0 Then
                MemRecs = Nothing
                FuncRetVal = True
            Else
                ReDim MemRecs(NumMems - 1)
                For mCtr As Integer = 0 To NumMems - 1
                    dar = ds.Tables(TableName).Rows(mCtr)
                    MemRecs(mCtr) = New dbRelayGroupMems
                    MemRecs(mCtr).DialCode = dar.Item("DialCode")
                    MemRecs(mCtr).DestCode = dar.Item("DestCode")
                    MemRecs(mCtr).DestRelay = dar.Item("DestRelay")
                Next
                FuncRetVal = True
            End If
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing
            Return FuncRetVal
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return FuncRetVal
        Finally
            ' If the read failed, any partial array is cleared and the count is zeroed before
            ' NumRecs is set.
            If Not FuncRetVal Then
                MemRecs = Nothing
                NumMems = 0
            End If
            NumRecs = NumMems
        End Try 'Function failed
    End Function
#End Region 'Related to Relay Group Members Tables

#Region "Related to Static-Cross-Connect Tables"
    Public Function AddStaticCache(ByVal CacheRec As dbStaticCache) As Boolean
        Dim bSuccess As Boolean = False
        Try
            ' OleDb binds ? placeholders by position, not by name, so the AddWithValue calls below
            ' must stay in the same order as the column list.
            Dim sCmd As String = "INSERT INTO STATICCACHE ([DialCode], [IPAddress], [Channel], [DevType]) VALUES (?, ?, ?, ?)"
            Dim cmdAdd As New OleDbCommand(sCmd, dbConn)
            cmdAdd.Parameters.AddWithValue("DialCode", If(CacheRec.DialCode, ""))
            cmdAdd.Parameters.AddWithValue("IPAddress", If(CacheRec.IPAddr, ""))
            cmdAdd.Parameters.AddWithValue("Channel", CacheRec.Channel)
            cmdAdd.Parameters.AddWithValue("DevType", CacheRec.DevType)
            Dim NumRecs As Integer = cmdAdd.ExecuteNonQuery()
            ' Success requires exactly one inserted row.
            If NumRecs = 1 Then bSuccess = True
            cmdAdd.Dispose()
            cmdAdd = Nothing
            Return bSuccess
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return bSuccess
        End Try 'Function failed
    End Function

    ''' <summary>
    ''' Rebuilds STATICCACHE from the channels of loaded boxes with a fixed IP. AnyChanged reports
    ''' whether cache rows were removed, added or altered. ClearFirst empties both static tables
    ''' before the rebuild.
    ''' </summary>
    Public Function BuildStaticCache(ByRef AnyChanged As Boolean, ByVal ClearFirst As Boolean) As Boolean
        Dim FuncRetVal As Boolean, bNeedUpd As Boolean, sDialCode As String, sIPAddress As String, ID As Integer, devType As Integer
        Try
            FuncRetVal = True
            AnyChanged = False
            bNeedUpd = False
            ' When no box matches the StaticCache device condition, nothing is read or written,
            ' and the function returns True with AnyChanged False.
            If dbAccess.BoxesExistForDevCondition(DevConditionTypes.StaticCache) Then
                Dim cmdDel As New OleDbCommand, sCmd As String, RecsDeleted As Integer
                cmdDel.Connection = dbConn
                If ClearFirst Then
                    sCmd = "DELETE * FROM STATICCACHE"
                    cmdDel.CommandText = sCmd
                    RecsDeleted = cmdDel.ExecuteNonQuery()
                    ' Only STATICCACHE deletions count as a change. Removed STATICENTRY rows do
                    ' not set AnyChanged.
                    If RecsDeleted > 0 Then AnyChanged = True
                    sCmd = "DELETE * FROM STATICENTRY"
                    cmdDel.CommandText = sCmd
                    RecsDeleted = cmdDel.ExecuteNonQuery()
                End If

                Dim TblCache As String = "STATICCACHE"
                ' The current cache is loaded with its schema because the command builder needs
                ' the table's key to generate the UpdateCommand used for changed rows.
                sCmd = "SELECT * FROM STATICCACHE ORDER BY DialCode"
                Dim daGetCache As New OleDbDataAdapter(sCmd, dbConn)
                Dim dsCache As New DataSet
                daGetCache.FillSchema(dsCache, SchemaType.Mapped, TblCache)
                daGetCache.Fill(dsCache, TblCache)

                'Make sure the cache agrees with the current CHANNELS information
                Dim TblChan As String = "CHANNELS"
                Dim sqlCh As String = "SELECT C.MacNum, C.Channel, C.DialCode, B.DevType, N.EditIP FROM (Channels" &
                    " AS C INNER JOIN BOXES" &
                    " AS B ON C.MacNum=B.MacNum) INNER JOIN NETWORK" &
                    " AS N ON B.MacNum=N.MacNum WHERE (N.EditDHCP=False) AND (N.EditIP <> '0.0.0.0" &
                    "') AND (B.ScanState=" & ScanStates.StateLoaded & ") ORDER BY C.MacNum, C.Channel"
                Dim daGet As New OleDbDataAdapter(sqlCh, dbConn)
                Dim dsGet As New DataSet
                daGet.Fill(dsGet, TblChan)
                For Each dr As DataRow In dsGet.Tables(TblChan).Rows
                    sDialCode = dr.Item("DialCode")
                    ' Channels without a dial code are skipped.
                    If sDialCode.Length > 0 Then
                        sIPAddress = dr.Item("EditIP")
                        ID = dr.Item("Channel")
                        devType = dr.Item("DevType")
                        Dim FoundRows() As DataRow = Nothing
                        sCmd = "DialCode='" & sDialCode & "'"
                        ' Rows added earlier in this loop are found again by Select. With the
                        ' MacNum, Channel ordering, if two channels share a DialCode, the later
                        ' one overwrites the IP, Channel and DevType of the first, so one cache
                        ' row per dial code holds the last values.
                        FoundRows = dsCache.Tables(TblCache).Select(sCmd)
                        If FoundRows.Length = 0 Then 'Add New
                            Dim drNew As DataRow = dsCache.Tables(TblCache).NewRow
                            drNew.Item("DialCode") = sDialCode
                            drNew.Item("IPAddress") = sIPAddress
                            drNew.Item("Channel") = ID
                            drNew.Item("DevType") = devType
                            dsCache.Tables(TblCache).Rows.Add(drNew)
                            bNeedUpd = True
                        Else
                            'Compare for any changed information
                            Dim drCh As DataRow = FoundRows(0)
                            ' Any one of IP, channel or device type differing marks the row
                            ' modified. If all three are identical, nothing is written.
                            If CStr(drCh.Item("IPAddress")) <> sIPAddress Or CInt(drCh.Item("Channel")) <> ID Or CInt(drCh.Item("DevType")) <> devType Then
                                drCh.Item("IPAddress") = sIPAddress
                                drCh.Item("Channel") = ID
                                drCh.Item("DevType") = devType
                                bNeedUpd = True
                            End If
                        End If
                    End If
                Next
                ' Cache rows whose dial code no longer appears in the query are not removed here;
                ' only ClearFirst or the delete methods remove them.
                If bNeedUpd Then
                    Dim cmb As New OleDbCommandBuilder(daGetCache)
                    daGetCache.InsertCommand = cmb.GetInsertCommand
                    daGetCache.UpdateCommand = cmb.GetUpdateCommand
                    daGetCache.Update(dsCache, TblCache)
                    dsCache.AcceptChanges()
                    cmb.Dispose()
                    cmb = Nothing
                    AnyChanged = True
                End If
                If AnyChanged Then
                    'UpdateRequired to TRUE
                    If Not SetUpdateRequiredForStaticCache() Then FuncRetVal = False
                End If
                If Not ClearFirst Then
                    'STATICENTRY: Remove it for any dial code present at BuildStaticCache run
                    Dim sqlEnt As String = "DELETE E.* FROM STATICENTRY" &
                        " AS E WHERE E.DialCode IN (SELECT C.DialCode FROM (Channels" &
                        " AS C INNER JOIN BOXES" &
                        " AS B ON C.MacNum=B.MacNum) INNER JOIN NETWORK" &
                        " AS N ON B.MacNum=N.MacNum WHERE (N.EditDHCP=False) AND (N.EditIP <> '0.0.0.0" &
                        "') AND (B.ScanState=" & ScanStates.StateLoaded & "))"
                    cmdDel.CommandText = sqlEnt
                    RecsDeleted = cmdDel.ExecuteNonQuery()
                End If
                cmdDel.Dispose()
                dsGet.Dispose()
                dsCache.Dispose()
                daGet.Dispose()
                daGetCache.Dispose()
                cmdDel = Nothing
                dsGet = Nothing
                dsCache = Nothing
                daGet = Nothing
                daGetCache = Nothing
            End If
            Return FuncRetVal
        Catch ex As Exception : ErrorLog.WriteException(ex)
            ' Any exception returns False, although AnyChanged may already be True and some writes
            ' may already have been made.
            Return False
        End Try 'Function failed
    End Function

    Public Function DeleteAllStaticCache(ByRef NumRemoved As Integer) As Boolean
        Dim cmdDel As OleDbCommand
        Try
            NumRemoved = 0
            'Capture change (NumRemoved>0)
            Dim RecsDeleted As Integer
            ' STATICENTRY is emptied before STATICCACHE. If that first delete throws, NumRemoved
            ' stays 0 and the cache is untouched.
            Dim sCmd As String = "DELETE * FROM STATICENTRY"
            cmdDel = New OleDbCommand(sCmd, dbConn)
            RecsDeleted = cmdDel.ExecuteNonQuery()
            sCmd = "DELETE * FROM STATICCACHE"
            cmdDel.CommandText = sCmd
            ' NumRemoved counts only the STATICCACHE rows, so a positive value means the cache
            ' itself changed.
            NumRemoved = cmdDel.ExecuteNonQuery()
            cmdDel.Dispose()
            cmdDel = Nothing
            Return True
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Public Function DeleteStaticCache(ByVal DialCode As String, ByRef CacheChanged As Boolean) As Boolean
        Dim cmdDel As OleDbCommand
        Dim RecsDeleted As Integer
        Dim FuncRetVal As Boolean
        Try
            FuncRetVal = False
            CacheChanged = False
            ' The entry rows for the dial code are removed first. If DeleteStaticEntryByID returns
            ' False, the cache row is kept, CacheChanged stays False and the result is False.
            If DeleteStaticEntryByID(DialCode) Then
                Dim sCmd As String = "DELETE * FROM STATICCACHE WHERE (DialCode=?)"
                cmdDel = New OleDbCommand(sCmd, dbConn)
                cmdDel.Parameters.AddWithValue("DialCode", If(DialCode, ""))
                RecsDeleted = cmdDel.ExecuteNonQuery()
                'Capture change (NumRemoved>0)
                If RecsDeleted > 0 Then CacheChanged = True
                ' The result is True even when no cache row matched; CacheChanged tells the caller
                ' whether a row was actually removed.
                FuncRetVal = True
                cmdDel.Dispose()
                cmdDel = Nothing
            End If
            Return FuncRetVal
        Catch ex As Exception : ErrorLog.WriteException(ex)
            Return FuncRetVal
        End Try 'Function failed
    End Function

#End Region 'Related to Static-Cross-Connect Tables

End Class
