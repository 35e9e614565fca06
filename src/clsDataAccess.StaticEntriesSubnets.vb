' Reads and writes the STATICCACHE, STATICENTRY and SUBNETS tables over the shared OleDb
' connection dbConn. STATICCACHE keeps one row per dial code. STATICENTRY keeps per-box (MacNum)
' rows for a dial code whose address, channel or device type differ from the cache row, and these
' are reported as NumConflicts whenever cache rows are read. AddStaticEntriesForBoxOnLoad merges a
' box's entries into the cache and diverts differing ones into STATICENTRY. UpdateStaticCacheCode
' renames a cache row's dial code, then clears the entries filed under the old code. Every method
' catches its own exceptions, logs them through ErrorLog, and reports failure as False, zero or an
' empty string instead of throwing.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    ''' <summary>
    ''' Fills CacheRecs with every cache row in dial-code order, each carrying the number of
    ''' STATICENTRY rows with the same dial code. For example, a cache row for code "12" with two
    ''' matching entry rows gets NumConflicts 2.
    ''' </summary>
    Public Function GetAllStaticCache(ByRef CacheRecs() As DataItems.dbStaticCache, ByRef NumRecs As Integer) As Boolean

        Dim StrSQL As String
        Dim RecCount As Integer
        Dim Adp As OleDbDataAdapter
        Dim Ds As DataSet
        Dim ThisRec As DataRow
        Dim i As Integer
        Dim TableName As String
        Dim Successful As Boolean

        Try

            TableName = "STATICCACHE"
            ' The correlated subquery counts conflicts per cache row in one round trip, so no
            ' separate query per dial code is needed.
            StrSQL = "SELECT S.*, (SELECT COUNT(*) FROM STATICENTRY AS E WHERE (E.DialCode=S.DialCode)) AS NumConflicts" & _
                     " FROM STATICCACHE AS S ORDER BY S.DialCode"
            Adp = New OleDbDataAdapter(StrSQL, dbConn)
            Ds = New DataSet
            Adp.Fill(Ds, TableName)
            RecCount = Ds.Tables(TableName).Rows.Count
            ' An empty table returns True with CacheRecs set to Nothing rather than an empty
            ' array, so callers must test NumRecs or Nothing before indexing.
            If RecCount = 0 Then
                CacheRecs = Nothing
                Successful = True
            Else
                ReDim CacheRecs(RecCount - 1)
                For i = 0 To RecCount - 1
                    ThisRec = Ds.Tables(TableName).Rows(i)
                    CacheRecs(i) = New DataItems.dbStaticCache
                    ' A Null value in any of these columns makes CType throw. The Catch then logs
                    ' it, and the Finally block discards the partly filled array.
                    CacheRecs(i).DialCode = CType(ThisRec("DialCode"), String)
                    CacheRecs(i).IPAddr = CType(ThisRec("IPAddress"), String)
                    CacheRecs(i).Channel = CType(ThisRec("Channel"), Integer)
                    CacheRecs(i).DevType = CType(ThisRec("DevType"), Integer)
                    CacheRecs(i).NumConflicts = CType(ThisRec("NumConflicts"), Integer)
                Next i
                Successful = True
            End If

            Ds.Dispose()
            Adp.Dispose()
            Ds = Nothing
            Adp = Nothing
            GetAllStaticCache = Successful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetAllStaticCache = Successful
        Finally
            ' Finally runs on both paths. After any failure, CacheRecs is Nothing and NumRecs is
            ' 0; after success, NumRecs equals the number of rows read.
            If Successful = False Then
                CacheRecs = Nothing
                RecCount = 0
            End If
            NumRecs = RecCount
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest channel in use across both tables. For example, a cache maximum of 5 and
    ''' an entry maximum of 8 returns 8. Empty tables count as 0, so with no rows at all the result
    ''' is 0.
    ''' </summary>
    Public Function GetMaxStaticChannel() As Integer

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim TempVal As Object
        Dim MaxCache As Integer
        Dim MaxEntry As Integer

        Try

            GetMaxStaticChannel = 0
            MaxCache = 0
            MaxEntry = 0

            StrSQL = "SELECT MAX(Channel) FROM STATICCACHE"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            TempVal = Cmd.ExecuteScalar
            ' MAX over an empty table comes back as DBNull rather than Nothing, so both checks are
            ' needed before converting.
            If TempVal IsNot Nothing Then
                If IsDBNull(TempVal) = False Then
                    MaxCache = CType(TempVal, Integer)
                End If
            End If
            Cmd.Dispose()
            Cmd = Nothing

            StrSQL = "SELECT MAX(Channel) FROM STATICENTRY"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            TempVal = Cmd.ExecuteScalar
            If TempVal IsNot Nothing Then
                If IsDBNull(TempVal) = False Then
                    MaxEntry = CType(TempVal, Integer)
                End If
            End If
            Cmd.Dispose()
            Cmd = Nothing

            ' On a tie either value is correct, so the cache value is taken.
            If MaxCache >= MaxEntry Then
                GetMaxStaticChannel = MaxCache
            Else
                GetMaxStaticChannel = MaxEntry
            End If

        Catch ex As Exception
            ' The function value is set to 0 first and only changed at the end, so an exception
            ' part way through returns 0.
            ErrorLog.WriteException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Returns the number of cache rows, or 0 if the query fails.
    ''' </summary>
    Public Function GetNumStaticCache() As Integer

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim Count As Integer

        Try

            GetNumStaticCache = 0
            Count = 0

            StrSQL = "SELECT COUNT(*) FROM STATICCACHE"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            Count = CType(Cmd.ExecuteScalar, Integer)
            Cmd.Dispose()
            Cmd = Nothing

            GetNumStaticCache = Count

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Looks up one cache row by dial code. The Boolean result reports whether the query ran, while
    ''' RecordExists reports whether a row was found. When no row matches, CacheRec is left as the
    ''' caller passed it.
    ''' </summary>
    Public Function GetStaticCacheByID(ByVal DialCode As String, ByRef CacheRec As DataItems.dbStaticCache, ByRef RecordExists As Boolean) As Boolean

        Dim StrSQL As String
        Dim Adp As OleDbDataAdapter
        Dim Ds As DataSet
        Dim ThisRec As DataRow
        Dim TableName As String
        Dim Successful As Boolean

        Try

            Successful = False
            RecordExists = False

            TableName = "STATICCACHE"
            StrSQL = "SELECT S.*, (SELECT COUNT(*) FROM STATICENTRY AS E WHERE (E.DialCode=S.DialCode)) AS NumConflicts" & _
                     " FROM STATICCACHE AS S WHERE S.DialCode=?"
            Adp = New OleDbDataAdapter(StrSQL, dbConn)
            ' A Nothing dial code is searched as an empty string instead of raising an error.
            Adp.SelectCommand.Parameters.AddWithValue("@DialCode", If(DialCode, ""))
            Ds = New DataSet
            Adp.Fill(Ds, TableName)
            ' If several rows share the dial code, only the first one returned is used.
            If Ds.Tables(TableName).Rows.Count > 0 Then
                RecordExists = True
                ThisRec = Ds.Tables(TableName).Rows(0)
                CacheRec = New DataItems.dbStaticCache
                CacheRec.DialCode = CType(ThisRec("DialCode"), String)
                CacheRec.IPAddr = CType(ThisRec("IPAddress"), String)
                CacheRec.Channel = CType(ThisRec("Channel"), Integer)
                CacheRec.DevType = CType(ThisRec("DevType"), Integer)
                CacheRec.NumConflicts = CType(ThisRec("NumConflicts"), Integer)
            End If
            Successful = True

            Ds.Dispose()
            Adp.Dispose()
            Ds = Nothing
            Adp = Nothing
            GetStaticCacheByID = Successful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetStaticCacheByID = Successful
        End Try

    End Function

    ''' <summary>
    ''' Rewrites all four columns of the cache row currently keyed by CurrentCode. It succeeds only
    ''' when exactly one row changes, so a missing code or a duplicated one returns False.
    ''' </summary>
    Public Function UpdateStaticCache(ByVal CurrentCode As String, ByVal CacheRec As DataItems.dbStaticCache) As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim UpdateCount As Integer
        Dim UpdateSuccessful As Boolean

        Try

            UpdateSuccessful = False
            StrSQL = "UPDATE STATICCACHE SET DialCode=?, IPAddress=?, Channel=?, DevType=?" & _
                     " WHERE (DialCode=?)"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            ' OleDb binds ? placeholders by position, not by name, so these must be added in SQL
            ' order with CurrentCode last for the WHERE clause.
            Cmd.Parameters.AddWithValue("@DialCode", If(CacheRec.DialCode, ""))
            Cmd.Parameters.AddWithValue("@IPAddress", If(CacheRec.IPAddr, ""))
            Cmd.Parameters.AddWithValue("@Channel", CacheRec.Channel)
            Cmd.Parameters.AddWithValue("@DevType", CacheRec.DevType)
            Cmd.Parameters.AddWithValue("@CurrentCode", If(CurrentCode, ""))
            UpdateCount = Cmd.ExecuteNonQuery
            If UpdateCount = 1 Then
                UpdateSuccessful = True
            End If
            Cmd.Dispose()
            Cmd = Nothing

            UpdateStaticCache = UpdateSuccessful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            UpdateStaticCache = UpdateSuccessful
        End Try

    End Function

    Public Function UpdateStaticCacheCode(ByVal NewCode As String, ByVal CacheRec As DataItems.dbStaticCache, _
                                          ByRef CacheChanged As Boolean) As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim ValidData As Boolean
        Dim CacheDeleted As Boolean
        Dim UpdateCode As Integer
        Dim WhereClause As String

        Try

            ValidData = True
            CacheChanged = False

            If CacheRec.DialCode.Length > 0 And CacheRec.DialCode <> NewCode Then
                If CacheRec.IPAddr <> "0.0.0.0" And CacheRec.IPAddr.Length > 0 Then

                    ' The WHERE clause matches all four stored fields, so the rename goes ahead
                    ' only if the database row still equals CacheRec exactly and is the single
                    ' such row.
                    WhereClause = "(DialCode=?) AND (IPAddress=?) AND (Channel=?) AND (DevType=?)"
                    StrSQL = "SELECT COUNT(*) FROM STATICCACHE WHERE " & WhereClause
                    Cmd = New OleDbCommand(StrSQL, dbConn)
                    Cmd.Parameters.AddWithValue("@DialCode", CacheRec.DialCode)
                    Cmd.Parameters.AddWithValue("@IPAddress", CacheRec.IPAddr)
                    Cmd.Parameters.AddWithValue("@Channel", CacheRec.Channel)
                    Cmd.Parameters.AddWithValue("@DevType", CacheRec.DevType)
                    UpdateCode = CType(Cmd.ExecuteScalar, Integer)
                    ' Before renaming, DeleteStaticCache is called for NewCode. Its False result
                    ' aborts with False, and its CacheDeleted flag marks the cache as changed.
                    If UpdateCode = 1 Then

                        'Check if new code already exists. If it does, we will overwrite the old remote entry
                        If DeleteStaticCache(NewCode, CacheDeleted) = False Then
                            ValidData = False
                        Else
                            If CacheDeleted Then
                                CacheChanged = True
                            End If

                            ' Update the static cache by changing the dial code
                            StrSQL = "UPDATE STATICCACHE SET DialCode=? WHERE " & WhereClause
                            ' The same command is reused. Inserting NewCode at position 0 lines it
                            ' up with the SET placeholder and shifts the four existing values onto
                            ' the WHERE placeholders, giving the order NewCode, DialCode,
                            ' IPAddress, Channel, DevType.
                            Cmd.CommandText = StrSQL
                            Cmd.Parameters.Insert(0, New OleDbParameter("@NewCode", If(NewCode, "")))
                            UpdateCode = Cmd.ExecuteNonQuery
                            If UpdateCode = 1 Then
                                ' After a successful rename, STATICENTRY rows under the old code
                                ' are deleted, and the result of that delete is not checked.
                                CacheChanged = True

                                ' Make sure there are no static entries that match this dial code
                                DeleteStaticEntryByID(CacheRec.DialCode)
                            Else
                                ValidData = False
                            End If

                        End If

                    End If
                    Cmd.Dispose()
                    Cmd = Nothing

                End If
            End If

            ' True is also returned when nothing was renamed, because the preconditions failed or
            ' the match count was not 1. CacheChanged is what tells the caller whether anything
            ' changed.
            UpdateStaticCacheCode = ValidData

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            UpdateStaticCacheCode = False
        End Try

    End Function

    ''' <summary>
    ''' Merges a loaded box's static entries into the cache. Unknown dial codes become new cache
    ''' rows, and codes whose stored values differ become STATICENTRY rows for that box. Boxes are
    ''' flagged for update when new cache rows appear. Returns True only if processing reaches its
    ''' end or the input is empty, and NeedsUpdate reports whether the box's own list is out of
    ''' step.
    ''' </summary>
    Public Function AddStaticEntriesForBoxOnLoad(ByVal EntryRecs() As DataItems.dbStaticEntry, ByRef NeedsUpdate As Boolean) As Boolean

        Dim StrSQL As String
        Dim MatchRecs() As DataRow
        Dim ThisRec As DataRow
        Dim EntryRec As DataItems.dbStaticEntry
        Dim DevCondition As String
        Dim CpuUpdateStatus As Integer
        Dim Cmd As OleDbCommand
        Dim i As Integer
        Dim NumLoaded As Integer
        Dim NumAdded As Integer
        Dim CacheRecCount As Integer
        Dim TableName As String
        Dim CacheTable As String
        Dim AllRecords As Boolean
        Dim CacheAdapter As OleDbDataAdapter
        Dim CacheBuilder As OleDbCommandBuilder
        Dim CacheDS As DataSet
        Dim EntriesAdapter As OleDbDataAdapter
        Dim EntriesBuilder As OleDbCommandBuilder
        Dim EntriesDS As DataSet

        Try

            NeedsUpdate = False

            NumLoaded = 0
            NumAdded = 0

            ' Get the cache records
            CacheTable = "STATICCACHE"
            StrSQL = "SELECT * FROM STATICCACHE ORDER BY DialCode"
            CacheAdapter = New OleDbDataAdapter(StrSQL, dbConn)
            CacheDS = New DataSet
            ' FillSchema loads the column and key metadata. NewRow needs it for the right columns,
            ' and OleDbCommandBuilder needs it to generate the INSERT later.
            CacheAdapter.FillSchema(CacheDS, SchemaType.Source, CacheTable)
            CacheAdapter.Fill(CacheDS, CacheTable)
            CacheRecCount = CacheDS.Tables(CacheTable).Rows.Count
            ' Nothing and a zero-length array are treated alike, as a box with no entries.
            If EntryRecs Is Nothing Then
                AllRecords = True
            ElseIf EntryRecs.Length = 0 Then
                AllRecords = True
            End If

            If AllRecords Then
                If CacheRecCount > 0 Then
                    ' A box with no entries while the cache holds rows is out of step, so it needs
                    ' an update.
                    NeedsUpdate = True
                End If
            Else
                ' Get the static entry records
                TableName = "STATICENTRY"
                ' WHERE 1=2 returns no rows and only the table structure, giving an empty table to
                ' add the new rows to.
                StrSQL = "SELECT * FROM STATICENTRY WHERE 1=2"
                EntriesAdapter = New OleDbDataAdapter(StrSQL, dbConn)
                EntriesDS = New DataSet
                EntriesAdapter.FillSchema(EntriesDS, SchemaType.Source, TableName)
                EntriesAdapter.Fill(EntriesDS, TableName)

                ' Add the static entries
                For i = 0 To EntryRecs.Length - 1
                    EntryRec = EntryRecs(i)
                    MatchRecs = Nothing

                    ' Check if cache record exists where entry was found
                    StrSQL = "DialCode='" & EntryRec.DialCode & "'"
                    ' The filter runs against the in-memory table, which includes rows added
                    ' earlier in this loop. A dial code repeated in EntryRecs is therefore
                    ' compared with its first occurrence instead of being added to the cache
                    ' twice.
                    MatchRecs = CacheDS.Tables(CacheTable).Select(StrSQL)
                    If MatchRecs.Length = 0 Then
                        ' Does not exist in cache, so add a cache record
                        ThisRec = CacheDS.Tables(CacheTable).NewRow

                        ThisRec("DialCode") = EntryRec.DialCode
                        ThisRec("IPAddress") = EntryRec.IPAddr
                        ThisRec("Channel") = EntryRec.Channel
                        ThisRec("DevType") = EntryRec.DevType
                        CacheDS.Tables(CacheTable).Rows.Add(ThisRec)
                        NumLoaded += 1
                    Else
                        ' Dial string already exists in cache, so check to see if we should add to the entry table
                        ThisRec = MatchRecs(0)
                        ' An entry identical to its cache row is skipped. Any difference in
                        ' address, channel or device type is recorded against this box's MacNum,
                        ' and the box is marked as needing an update.
                        If (ThisRec("IPAddress") <> EntryRec.IPAddr) Or (ThisRec("Channel") <> EntryRec.Channel) Or _
                          (ThisRec("DevType") <> EntryRec.DevType) Then

                            ThisRec = EntriesDS.Tables(TableName).NewRow
                            ThisRec("MacNum") = EntryRec.MacNum
                            ThisRec("DialCode") = EntryRec.DialCode
                            ThisRec("IPAddress") = EntryRec.IPAddr
                            ThisRec("Channel") = EntryRec.Channel
                            ThisRec("DevType") = EntryRec.DevType
                            EntriesDS.Tables(TableName).Rows.Add(ThisRec)
                            NumAdded += 1

                            NeedsUpdate = True
                        End If
                    End If
                Next i

                If NumLoaded > 0 Then
                    ' The builder derives the INSERT from the SELECT, and Update sends only the
                    ' rows added here. The builder is created only when there is something to
                    ' insert.
                    CacheBuilder = New OleDbCommandBuilder(CacheAdapter)
                    CacheAdapter.InsertCommand = CacheBuilder.GetInsertCommand
                    CacheAdapter.Update(CacheDS, CacheTable)
                    CacheDS.AcceptChanges()
                    CacheBuilder.Dispose()
                    CacheBuilder = Nothing
                End If
                If NumAdded > 0 Then
                    EntriesBuilder = New OleDbCommandBuilder(EntriesAdapter)
                    EntriesAdapter.InsertCommand = EntriesBuilder.GetInsertCommand
                    EntriesAdapter.Update(EntriesDS, TableName)
                    EntriesDS.AcceptChanges()

                    EntriesBuilder.Dispose()
                    EntriesBuilder = Nothing
                End If

                ' When the cache already had rows, the box is treated as in step only if its entry
                ' count equals the cache size after loading. For example, 10 existing plus 2
                ' loaded against 12 sent needs no update, while 11 sent sets NeedsUpdate.
                If CacheRecCount > 0 Then
                    If (CacheRecCount + NumLoaded) <> EntryRecs.Length Then
                        NeedsUpdate = True
                    End If
                End If

                ' Set only after both inserts succeed, so an exception earlier in this branch
                ' returns False.
                AllRecords = True

                ' Update the "update required" field in the box records for all new cache entries
                If NumLoaded > 0 Then
                    ' New cache rows concern every box already loaded that matches the device-type
                    ' condition from BuildDevCondition. Those boxes get UpdateRequired set, and
                    ' nothing is flagged if the condition is empty.
                    DevCondition = BuildDevCondition("DevType", DevConditionTypes.StaticCache)
                    If DevCondition.Length > 0 Then
                        StrSQL = "UPDATE BOXES SET UpdateRequired=True WHERE (ScanState=" & CStr(ScanStates.StateLoaded) & _
                                 ") AND " & DevCondition
                        Cmd = New OleDbCommand(StrSQL, dbConn)
                        CpuUpdateStatus = Cmd.ExecuteNonQuery
                        Cmd.Dispose()
                        Cmd = Nothing
                    End If
                End If

                EntriesDS.Dispose()
                EntriesAdapter.Dispose()
                EntriesDS = Nothing
                EntriesAdapter = Nothing

            End If

            CacheDS.Dispose()
            CacheAdapter.Dispose()
            CacheDS = Nothing
            CacheAdapter = Nothing
            AddStaticEntriesForBoxOnLoad = AllRecords

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddStaticEntriesForBoxOnLoad = AllRecords
        End Try

    End Function

    ''' <summary>
    ''' Removes every STATICENTRY row for the given box and returns True even when none existed.
    ''' MacNum is placed in the SQL text through FixString rather than a parameter.
    ''' </summary>
    Public Function DeleteStaticEntryByBox(ByVal MacNum As String) As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim DelCount As Integer

        Try

            StrSQL = "DELETE * FROM STATICENTRY WHERE (MacNum='" & FixString(MacNum) & "')"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            DelCount = Cmd.ExecuteNonQuery
            Cmd.Dispose()
            Cmd = Nothing
            DeleteStaticEntryByBox = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            DeleteStaticEntryByBox = False
        End Try

    End Function

    ''' <summary>
    ''' Removes every STATICENTRY row with this dial code, returning True whether zero or many rows
    ''' were deleted.
    ''' </summary>
    Public Function DeleteStaticEntryByID(ByVal DialCode As String) As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim DelCount As Integer

        Try

            StrSQL = "DELETE * FROM STATICENTRY WHERE (DialCode=?)"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            Cmd.Parameters.AddWithValue("@DialCode", If(DialCode, ""))
            DelCount = Cmd.ExecuteNonQuery
            Cmd.Dispose()
            Cmd = Nothing
            DeleteStaticEntryByID = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            DeleteStaticEntryByID = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the entry rows for one dial code in MacNum order. It follows the same contract as
    ''' GetAllStaticCache: Nothing with NumRecs 0 when there are no rows or on failure.
    ''' </summary>
    Public Function GetStaticEntryByID(ByRef EntryRecs() As DataItems.dbStaticEntry, ByRef NumRecs As Integer, _
                                      ByVal DialCode As String) As Boolean

        Dim StrSQL As String
        Dim RecCount As Integer
        Dim Adp As OleDbDataAdapter
        Dim Ds As DataSet
        Dim ThisRec As DataRow
        Dim i As Integer
        Dim TableName As String
        Dim Successful As Boolean

        Try

            TableName = "STATICENTRY"
            StrSQL = "SELECT * FROM STATICENTRY WHERE DialCode=? ORDER BY MacNum"
            Adp = New OleDbDataAdapter(StrSQL, dbConn)
            Adp.SelectCommand.Parameters.AddWithValue("@DialCode", If(DialCode, ""))
            Ds = New DataSet
            Adp.Fill(Ds, TableName)
            RecCount = Ds.Tables(TableName).Rows.Count
            If RecCount = 0 Then
                EntryRecs = Nothing
                Successful = True
            Else
                ReDim EntryRecs(RecCount - 1)
                For i = 0 To RecCount - 1
                    ThisRec = Ds.Tables(TableName).Rows(i)
                    EntryRecs(i) = New DataItems.dbStaticEntry
                    EntryRecs(i).MacNum = CType(ThisRec("MacNum"), String)
                    EntryRecs(i).DialCode = CType(ThisRec("DialCode"), String)
                    EntryRecs(i).IPAddr = CType(ThisRec("IPAddress"), String)
                    EntryRecs(i).Channel = CType(ThisRec("Channel"), Integer)
                    EntryRecs(i).DevType = CType(ThisRec("DevType"), Integer)
                Next i
                Successful = True
            End If

            Ds.Dispose()
            Adp.Dispose()
            Ds = Nothing
            Adp = Nothing
            GetStaticEntryByID = Successful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetStaticEntryByID = Successful
        Finally
            ' Runs on both paths, so a conversion failure part way through never leaves a partial
            ' array with a nonzero count.
            If Successful = False Then
                EntryRecs = Nothing
                RecCount = 0
            End If
            NumRecs = RecCount
        End Try

    End Function

    ''' <summary>
    ''' Inserts one subnet row and returns True only when exactly one row was inserted. Column names
    ''' are bracketed in the SQL, and Nothing fields are stored as empty strings.
    ''' </summary>
    Public Function AddSubnet(ByVal SubnetRec As DataItems.dbSubnet) As Boolean

        Dim StrSQL As String
        Dim RecCount As Integer
        Dim Cmd As OleDbCommand
        Dim InsertSuccessful As Boolean

        Try

            InsertSuccessful = False
            StrSQL = "INSERT INTO SUBNETS ([Subnet], [Description], [SeqNum], [NetMask], [Gateway]) VALUES (?, ?, ?, ?, ?)"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            Cmd.Parameters.AddWithValue("@Subnet", If(SubnetRec.Subnet, ""))
            Cmd.Parameters.AddWithValue("@Description", If(SubnetRec.Description, ""))
            Cmd.Parameters.AddWithValue("@SeqNum", If(SubnetRec.SeqNum, ""))
            Cmd.Parameters.AddWithValue("@NetMask", If(SubnetRec.NetMask, ""))
            Cmd.Parameters.AddWithValue("@Gateway", If(SubnetRec.Gateway, ""))
            RecCount = Cmd.ExecuteNonQuery
            If RecCount = 1 Then
                InsertSuccessful = True
            End If
            Cmd.Dispose()
            Cmd = Nothing

            AddSubnet = InsertSuccessful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddSubnet = InsertSuccessful
        End Try

    End Function

    ''' <summary>
    ''' Builds a SQL fragment selecting FieldName values that begin with this subnet's prefix but
    ''' not with the prefix of any other stored subnet nested under it. With prefix P here and Q
    ''' from another subnet whose text starts with P, the result is "(F LIKE 'P%') AND (F NOT LIKE
    ''' 'Q%')". An empty subnet or an error gives "".
    ''' </summary>
    Private Function BuildSubnetIPCondition(ByVal [Subnet] As String, ByVal FieldName As String) As String

        Dim StrSQL As String
        Dim Adp As OleDbDataAdapter
        Dim Ds As DataSet
        Dim ThisRec As DataRow
        Dim TableName As String
        Dim SubnetData1 As String
        Dim SubnetData2 As String
        Dim WhereSub As String

        Try

            WhereSub = ""

            If Len([Subnet]) > 0 Then
                SubnetData1 = GetSubnetData([Subnet])
                TableName = "SUBNETS"
                ' Subnet <> ? excludes the subnet itself, so its own prefix is not also added as a
                ' NOT LIKE that would cancel the LIKE.
                StrSQL = "SELECT * FROM SUBNETS WHERE (Subnet LIKE ?) AND (Subnet <> ?) ORDER BY SeqNum"
                Adp = New OleDbDataAdapter(StrSQL, dbConn)
                Adp.SelectCommand.Parameters.AddWithValue("@SubnetLike", SubnetData1 & "%")
                Adp.SelectCommand.Parameters.AddWithValue("@Subnet", [Subnet])
                Ds = New DataSet
                Adp.Fill(Ds, TableName)

                ' The fragment is returned as text to be spliced into other queries, so values are
                ' embedded as literals through FixString instead of as parameters.
                WhereSub = "(" & FieldName & " LIKE '" & FixString(SubnetData1) & "%')"

                For Each ThisRec In Ds.Tables(TableName).Rows
                    SubnetData2 = GetSubnetData(CType(ThisRec("Subnet"), String))
                    WhereSub &= " AND (" & FieldName & " NOT LIKE '" & FixString(SubnetData2) & "%')"
                Next

                Ds.Dispose()
                Adp.Dispose()
                Ds = Nothing
                Adp = Nothing
            End If

            BuildSubnetIPCondition = WhereSub

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildSubnetIPCondition = ""
        End Try

    End Function

    ''' <summary>
    ''' Empties SUBNETS and returns True whether or not any rows existed.
    ''' </summary>
    Public Function DeleteAllSubnets() As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim DelCount As Integer

        Try

            StrSQL = "DELETE * FROM SUBNETS"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            DelCount = Cmd.ExecuteNonQuery
            Cmd.Dispose()
            Cmd = Nothing
            DeleteAllSubnets = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            DeleteAllSubnets = False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the matching subnet row, returning True even when no row matched. A Nothing subnet
    ''' is matched as an empty string.
    ''' </summary>
    Public Function DeleteSubnet(ByVal Subnet As String) As Boolean

        Dim StrSQL As String
        Dim Cmd As OleDbCommand
        Dim DelCount As Integer

        Try

            StrSQL = "DELETE * FROM SUBNETS WHERE (Subnet=?)"
            Cmd = New OleDbCommand(StrSQL, dbConn)
            Cmd.Parameters.AddWithValue("@Subnet", If(Subnet, ""))
            DelCount = Cmd.ExecuteNonQuery
            Cmd.Dispose()
            Cmd = Nothing
            DeleteSubnet = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            DeleteSubnet = False
        End Try

    End Function

    ''' <summary>
    ''' Loads one subnet row and returns True only when it exists, leaving SubnetRec untouched
    ''' otherwise. SubnetData is not read from a column; it is recomputed from the Subnet text by
    ''' GetSubnetData.
    ''' </summary>
    Public Function GetSubnet(ByRef SubnetRec As DataItems.dbSubnet, ByVal Subnet As String) As Boolean

        Dim StrSQL As String
        Dim Adp As OleDbDataAdapter
        Dim Ds As DataSet
        Dim ThisRec As DataRow
        Dim TableName As String
        Dim Successful As Boolean

        Try

            TableName = "SUBNETS"
            StrSQL = "SELECT * FROM SUBNETS WHERE (Subnet=?)"
            Adp = New OleDbDataAdapter(StrSQL, dbConn)
            Adp.SelectCommand.Parameters.AddWithValue("@Subnet", If(Subnet, ""))
            Ds = New DataSet
            Adp.Fill(Ds, TableName)
            If Ds.Tables(TableName).Rows.Count > 0 Then
                ThisRec = Ds.Tables(TableName).Rows(0)
                SubnetRec = New DataItems.dbSubnet
                SubnetRec.Subnet = CType(ThisRec("Subnet"), String)
                SubnetRec.Description = CType(ThisRec("Description"), String)
                SubnetRec.SeqNum = CType(ThisRec("SeqNum"), String)
                SubnetRec.SubnetData = GetSubnetData(CType(ThisRec("Subnet"), String))
                SubnetRec.NetMask = CType(ThisRec("NetMask"), String)
                SubnetRec.Gateway = CType(ThisRec("Gateway"), String)
                Successful = True
            End If

            Ds.Dispose()
            Adp.Dispose()
            Ds = Nothing
            Adp = Nothing

            GetSubnet = Successful

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetSubnet = Successful
        End Try

    End Function

End Class
