Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    'the OLE connection to the database

#Region "Sync Methods"

    'synchronizes the GROUPS table to the group cache codes
    '[Atomicity?  This method may need to be used inside the Atomic boundaries]
    Private Function SyncGroups() As Boolean

        ' Copies every GroupID found on any box to each enabled box (ScanState 4) of a supported
        ' device type that lacks it, then flags those boxes for update. Returns True when there is
        ' nothing to copy or the copy and flagging both succeed. Returns False when the device
        ' condition is empty, on any logged exception, or when flagging fails.
        Dim bCheck As Boolean, daBoxes As OleDbDataAdapter, daExpected As OleDbDataAdapter
        Dim daInsert As OleDbDataAdapter, Command As OleDbCommand
        Dim cb As OleDbCommandBuilder
        Dim rowBoxes As DataRow, rowGroup As DataRow, rowChangedMAC As DataRow
        Dim dsBoxes As DataSet, dsExpected As DataSet, dsInsert As DataSet
        Dim strTable As String, strQuery As String, strGroupID As String, strGroupData As String
        Dim strCondition As String, strExpected As String, strMacNum As String
        Dim strInsTable As String, strExpTable As String
        Dim alChangedMACs As ArrayList, iNumGroups As Integer, iNumEntries As Integer
        Dim bRetVal As Boolean

        Try

            bRetVal = False

            'get the number of group cache codes we expect
            strQuery = "SELECT COUNT(*) FROM (SELECT DISTINCT GroupID FROM GROUPS)"
            ' The number of distinct GroupIDs across all boxes is the number of entries each box
            ' is expected to hold.
            Command = New OleDbCommand(strQuery, dbConn)
            iNumGroups = Command.ExecuteScalar()
            Command.Dispose()
            Command = Nothing

            ' With no groups anywhere, no box is read or changed.
            If iNumGroups = 0 Then

                bRetVal = True

            Else
                'build the dev. condition
                strCondition = BuildDevCondition("B.DevType", DevConditionTypes.GroupCache)

                'if device type is supported (i.e. group cache is doable)
                If strCondition.Length > 0 Then

                    'set the table to be filled with the query
                    strTable = "BOXES"

                    'get the number of group entries of enabled boxes
                    strQuery = "SELECT B.MacNum, COUNT(G.GroupID) AS NumEntries FROM " & _
                                "BOXES AS B LEFT JOIN GROUPS AS G ON B.MacNum=G.MacNum " & _
                                "WHERE (B.ScanState=" & ScanStates.StateLoaded & ") AND " & strCondition & " " & _
                                "GROUP BY B.MacNum ORDER BY B.MacNum"

                    'fill the dataset with the adapter
                    daBoxes = New OleDbDataAdapter(strQuery, dbConn)
                    dsBoxes = New DataSet
                    'fill the dataset
                    daBoxes.Fill(dsBoxes, strTable)

                    'if there are no rows
                    If dsBoxes.Tables(strTable).Rows.Count = 0 Then
                        'nothing to sync!
                        bRetVal = True
                    Else

                        'set the array list
                        alChangedMACs = New ArrayList
                        strInsTable = "GROUPS"

                        'create a dataset for inserting elements into the 'groups' table
                        strQuery = "SELECT * FROM GROUPS WHERE 1=2"
                        ' The 1=2 condition returns no rows. The adapter only supplies the column
                        ' layout and the select statement from which the command builder derives
                        ' the INSERT.
                        daInsert = New OleDbDataAdapter(strQuery, dbConn)
                        dsInsert = New DataSet
                        ' FillSchema loads the key and column constraints, so adding the same
                        ' MacNum/GroupID twice fails in memory, before the database is touched.
                        daInsert.FillSchema(dsInsert, SchemaType.Source, strInsTable)
                        'now 'get' the schema
                        daInsert.Fill(dsInsert, strInsTable)

                        'get the default 'groupdata'
                        strGroupData = GetDefaultGroupData()

                        'go through the group information for each box
                        For Each rowBoxes In dsBoxes.Tables(strTable).Rows

                            'get the info for this row
                            strMacNum = rowBoxes.Item("MacNum")
                            ' COUNT over the LEFT JOIN counts only matched GROUPS rows, so a box
                            ' with no groups still appears with 0.
                            iNumEntries = rowBoxes.Item("NumEntries")

                            ' Only the row count is compared, so a box whose count equals the
                            ' expected count is not examined further. A box whose count differs
                            ' but lacks no GroupID returns no rows below and is not flagged.
                            If iNumEntries <> iNumGroups Then

                                'now generate the missing group settings for this box
                                strExpTable = "GROUPS"
                                ' This selects the entries of every GroupID this box does not have
                                ' yet. The MAC value is passed through FixString before it is
                                ' quoted into the SQL.
                                strQuery = "SELECT A.* FROM AllGroupsQuery AS A WHERE " & _
                                            "A.GroupID NOT IN (SELECT B.GroupID FROM GROUPS AS B WHERE B.MacNum='" & FixString(strMacNum) & "')"

                                'create the 'expected' adapter and use it to fill the dataset
                                daExpected = New OleDbDataAdapter(strQuery, dbConn)
                                dsExpected = New DataSet
                                daExpected.Fill(dsExpected, strExpTable)

                                'if there is anything returned
                                If dsExpected.Tables(strExpTable).Rows.Count > 0 Then

                                    'reset the last group id
                                    strExpected = ""

                                    'go through the list of cache entries in the groups
                                    '(this should be in GroupID order)
                                    For Each rowChangedMAC In dsExpected.Tables(strExpTable).Rows

                                        'get the group id
                                        strGroupID = rowChangedMAC("GroupID")

                                        'if the group id has not already been used
                                        If strGroupID <> strExpected Then

                                            'create a new row
                                            rowGroup = dsInsert.Tables(strInsTable).NewRow()

                                            'set the values of the row
                                            rowGroup("MacNum") = strMacNum
                                            ' One row is written per missing GroupID. Duplicates
                                            ' are skipped only when they are adjacent, so this
                                            ' relies on AllGroupsQuery returning rows grouped by
                                            ' GroupID. Priority comes from the first row of each
                                            ' GroupID.
                                            rowGroup("GroupID") = strGroupID
                                            rowGroup("Priority") = rowChangedMAC("Priority")
                                            ' Every copied group gets the default GroupData, not
                                            ' the data held by the other boxes.
                                            rowGroup("GroupData") = strGroupData

                                            'add the row
                                            dsInsert.Tables(strInsTable).Rows.Add(rowGroup)

                                        End If

                                        'remember this group id
                                        strExpected = strGroupID

                                    Next

                                    'add this box to the array of changed boxes
                                    alChangedMACs.Add(strMacNum)

                                End If

                                'get rid of expected dataset
                                dsExpected.Dispose()
                                daExpected.Dispose()
                                dsExpected = Nothing
                                daExpected = Nothing

                            End If

                        Next

                        'if we have no boxes to update
                        If alChangedMACs.Count = 0 Then
                            'nothing to sync
                            bRetVal = True
                        Else

                            'create the insert command
                            cb = New OleDbCommandBuilder(daInsert)

                            'assign the insert command
                            daInsert.InsertCommand = cb.GetInsertCommand()
                            'update the database
                            daInsert.Update(dsInsert, strInsTable)
                            'accept the inserted rows
                            dsInsert.AcceptChanges()
                            'dispose of the Oledb Command Builder
                            cb.Dispose()
                            cb = Nothing

                            'now set those boxes as updates requiring
                            '(if this fails this box cannot be updated anyway, so then
                            'it's not a critical error - just return false)
                            bCheck = False
                            ' The rows are already written at this point. A failed flag leaves
                            ' them in place and only turns the result into False.
                            If SetBoxesUpdateRequired(True, alChangedMACs) = False Then bCheck = True

                            'success is now based on them having set the MACS for update
                            bRetVal = Not bCheck

                        End If

                        'get rid of the insert dataset
                        dsInsert.Dispose()
                        daInsert.Dispose()
                        dsInsert = Nothing
                        daInsert = Nothing

                    End If

                    'dispose of the datasets
                    dsBoxes.Dispose()
                    daBoxes.Dispose()
                    dsBoxes = Nothing
                    daBoxes = Nothing

                End If

            End If

            ' When BuildDevCondition gives an empty string, no box is checked and the result stays
            ' False.
            Return bRetVal

        Catch ex As Exception

            ' bRetVal is still False for any failure before the result is decided, so an exception
            ' reports failure.
            ErrorLog.WriteException(ex)
            Return bRetVal

        End Try

    End Function

    'synchronizes the CIDRINGING table to the caller id ringing ranges
    '[Atomicity?  This method may need to be used inside the Atomic boundaries]
    Private Function SyncCIDRinging() As Boolean

        ' Same pattern as SyncGroups for CIDRINGING. A range is identified by its FromMin and
        ' FromMax pair, and its Destination is copied from the source rows.
        Dim bCheck As Boolean, daBoxes As OleDbDataAdapter, daExpected As OleDbDataAdapter
        Dim daInsert As OleDbDataAdapter, Command As OleDbCommand
        Dim cb As OleDbCommandBuilder
        Dim rowBoxes As DataRow, rowCID As DataRow, rowChangedMAC As DataRow
        Dim dsBoxes As DataSet, dsExpected As DataSet, dsInsert As DataSet
        Dim strTable As String, strQuery As String, strNumEntries As String
        Dim strCondition As String, strExpected As String, strMacNum As String
        Dim strInsTable As String, strExpTable As String
        Dim alChangedMACs As ArrayList, strFromMin As String, strFromMax As String
        Dim iNumEntries As Integer, iNumCIDRingings As Integer, bRetVal As Boolean

        Try

            bRetVal = False

            'get the number of CIDRINGING ranges we expect
            strQuery = "SELECT COUNT(*) FROM (SELECT DISTINCT FromMin, FromMax FROM CIDRINGING)"
            ' The expected count is the number of distinct (FromMin, FromMax) pairs, so two ranges
            ' sharing FromMin but not FromMax count separately.
            Command = New OleDbCommand(strQuery, dbConn)
            iNumCIDRingings = Command.ExecuteScalar()
            Command.Dispose()
            Command = Nothing

            If iNumCIDRingings = 0 Then

                bRetVal = True

            Else
                'build the dev. condition
                strCondition = BuildDevCondition("B.DevType", DevConditionTypes.CIDRinging)

                'if device type is supported (i.e. cid ringing is doable)
                If strCondition.Length > 0 Then

                    'set the table to be filled with the query
                    strTable = "BOXES"

                    'get the number of cid ringing entries of enabled boxes
                    strQuery = "SELECT B.MacNum, COUNT(C.FromMin) AS NumEntries FROM " & _
                                "BOXES AS B LEFT JOIN CIDRINGING AS C ON B.MacNum=C.MacNum " & _
                                "WHERE (B.ScanState=" & ScanStates.StateLoaded & ") AND " & strCondition & " " & _
                                "GROUP BY B.MacNum ORDER BY B.MacNum"

                    'fill the dataset with the adapter
                    daBoxes = New OleDbDataAdapter(strQuery, dbConn)
                    dsBoxes = New DataSet
                    'fill the dataset
                    daBoxes.Fill(dsBoxes, strTable)

                    'if there are no rows
                    If dsBoxes.Tables(strTable).Rows.Count = 0 Then
                        'nothing to sync!
                        bRetVal = True
                    Else

                        'set the array list
                        alChangedMACs = New ArrayList
                        strInsTable = "CIDRINGING"

                        'create adapter and dataset for updating 'cidringing' table
                        strQuery = "SELECT * FROM CIDRINGING WHERE 1=2"
                        daInsert = New OleDbDataAdapter(strQuery, dbConn)
                        dsInsert = New DataSet
                        daInsert.FillSchema(dsInsert, SchemaType.Source, strInsTable)
                        'now 'get' the schema
                        daInsert.Fill(dsInsert, strInsTable)


                        'go through the cid ringing information for each box
                        For Each rowBoxes In dsBoxes.Tables(strTable).Rows

                            'get the info for this row
                            strMacNum = rowBoxes.Item("MacNum")
                            ' NumEntries counts every matched CIDRINGING row of the box, 0 when it
                            ' has none.
                            iNumEntries = rowBoxes.Item("NumEntries")

                            If iNumEntries <> iNumCIDRingings Then

                                'now generate the missing cid ringing settings for this box
                                strExpTable = "CIDRINGING"
                                ' A source row is missing for this box unless the box already has
                                ' that FromMin together with the same FromMax. The correlated
                                ' B.FromMax=A.FromMax test makes this a pair comparison.
                                strQuery = "SELECT A.* FROM AllCIDRingingQuery AS A WHERE " & _
                                            "A.FromMin NOT IN (SELECT B.FromMin FROM CIDRINGING AS B " & _
                                            "WHERE (B.MacNum='" & FixString(strMacNum) & "') AND (B.FromMax=A.FromMax))"

                                'create the 'expected' adapter and use it to fill the dataset
                                daExpected = New OleDbDataAdapter(strQuery, dbConn)
                                dsExpected = New DataSet
                                daExpected.Fill(dsExpected, strExpTable)

                                'if there is anything returned
                                If dsExpected.Tables(strExpTable).Rows.Count > 0 Then

                                    'reset the last from min/max
                                    strFromMin = ""
                                    strFromMax = ""

                                    'go through the list of cid ringing entries
                                    '(this should be in FromMin (primary key) order)
                                    For Each rowChangedMAC In dsExpected.Tables(strExpTable).Rows

                                        'get the from min/max
                                        strExpected = rowChangedMAC("FromMin")
                                        ' Here strExpected holds FromMin and strNumEntries holds
                                        ' FromMax. The rows are compared with the previous ones as
                                        ' a pair, so only adjacent repeats of the same range are
                                        ' skipped.
                                        strNumEntries = rowChangedMAC("FromMax")

                                        'if the range has not already been used
                                        If strExpected <> strFromMin Or strNumEntries <> strFromMax Then

                                            'enter the FROMMIN/FROMMAX/DESTINATION from the allcidringing query
                                            'to the cidringing table
                                            rowCID = dsInsert.Tables(strInsTable).NewRow()

                                            'set the values of the row
                                            rowCID("MacNum") = strMacNum
                                            rowCID("FromMin") = strExpected
                                            rowCID("FromMax") = strNumEntries
                                            ' Destination is taken from the first row of each
                                            ' range.
                                            rowCID("Destination") = rowChangedMAC("Destination")

                                            'add the row
                                            dsInsert.Tables(strInsTable).Rows.Add(rowCID)

                                        End If

                                        'remember this range
                                        strFromMin = strExpected
                                        strFromMax = strNumEntries

                                    Next

                                    'add this box to the array of changed boxes
                                    alChangedMACs.Add(strMacNum)

                                End If

                                'get rid of expected dataset
                                dsExpected.Dispose()
                                daExpected.Dispose()
                                dsExpected = Nothing
                                daExpected = Nothing

                            End If

                        Next

                        'if we have no boxes to update
                        If alChangedMACs.Count = 0 Then
                            'nothing to sync
                            bRetVal = True
                        Else

                            'create the insert command
                            cb = New OleDbCommandBuilder(daInsert)

                            'assign the insert command
                            daInsert.InsertCommand = cb.GetInsertCommand()
                            'update the database
                            daInsert.Update(dsInsert, strInsTable)
                            'accept the inserted rows
                            dsInsert.AcceptChanges()
                            'dispose of the Oledb Command Builder
                            cb.Dispose()
                            cb = Nothing

                            'now set those boxes as updates requiring
                            '(if this fails this box cannot be updated anyway, so then
                            'it's not a critical error - just return false)
                            bCheck = False
                            ' Rows are inserted before the flag is set. A failed flag is reported
                            ' as False without undoing the insert.
                            If SetBoxesUpdateRequired(True, alChangedMACs) = False Then bCheck = True
                            'success is now based on them having set the MACS for update
                            bRetVal = Not bCheck

                        End If

                        'get rid of the insert dataset
                        dsInsert.Dispose()
                        daInsert.Dispose()
                        dsInsert = Nothing
                        daInsert = Nothing

                    End If

                    'dispose of the datasets
                    dsBoxes.Dispose()
                    daBoxes.Dispose()
                    dsBoxes = Nothing
                    daBoxes = Nothing

                End If

            End If

            Return bRetVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return bRetVal

        End Try

    End Function


    'synchronizes the CODETRANS table to the dial prefixes
    '[Atomicity?  This method may need to be used inside the Atomic boundaries]
    Private Function SyncCodeTrans() As Boolean

        ' Same pattern as SyncGroups for CODETRANS, keyed by DialCode, with Destination copied
        ' from the source rows.
        Dim bCheck As Boolean, daBoxes As OleDbDataAdapter, daExpected As OleDbDataAdapter
        Dim daInsert As OleDbDataAdapter, Command As OleDbCommand
        Dim cb As OleDbCommandBuilder
        Dim rowBoxes As DataRow, rowCT As DataRow, rowChangedMAC As DataRow
        Dim dsBoxes As DataSet, dsExpected As DataSet, dsInsert As DataSet
        Dim strTable As String, strQuery As String, strDialCode As String
        Dim strCondition As String, strExpected As String, strMacNum As String
        Dim strInsTable As String, strExpTable As String
        Dim alChangedMACs As ArrayList, iNumEntries As Integer, iNumCodeTrans As Integer
        Dim bRetVal As Boolean

        Try

            bRetVal = False

            'get the number of CODETRANS codes we expect
            strQuery = "SELECT COUNT(*) FROM (SELECT DISTINCT DialCode FROM CODETRANS)"
            ' The number of distinct DialCodes across all boxes is the expected entry count per
            ' box.
            Command = New OleDbCommand(strQuery, dbConn)
            iNumCodeTrans = Command.ExecuteScalar()
            Command.Dispose()
            Command = Nothing

            If iNumCodeTrans = 0 Then

                bRetVal = True

            Else

                'build the dev. condition
                strCondition = BuildDevCondition("B.DevType", DevConditionTypes.CodeTranslation)

                'if device type is supported (i.e. code translation is doable)
                If strCondition.Length > 0 Then

                    'set the table to be filled with the query
                    strTable = "BOXES"

                    'get the number of code translation entries of enabled boxes
                    strQuery = "SELECT B.MacNum, COUNT(C.DialCode) AS NumEntries FROM " & _
                                "BOXES AS B LEFT JOIN CODETRANS AS C ON B.MacNum=C.MacNum " & _
                                "WHERE (B.ScanState=" & ScanStates.StateLoaded & ") AND " & strCondition & " " & _
                                "GROUP BY B.MacNum ORDER BY B.MacNum"

                    'fill the dataset with the adapter
                    daBoxes = New OleDbDataAdapter(strQuery, dbConn)
                    dsBoxes = New DataSet
                    'fill the dataset
                    daBoxes.Fill(dsBoxes, strTable)

                    'if there are no rows
                    If dsBoxes.Tables(strTable).Rows.Count = 0 Then
                        'nothing to sync!
                        bRetVal = True
                    Else

                        'set the array list
                        alChangedMACs = New ArrayList
                        strInsTable = "CODETRANS"

                        'create adapter and dataset for updating 'codetrans' table
                        strQuery = "SELECT * FROM CODETRANS WHERE 1=2"
                        daInsert = New OleDbDataAdapter(strQuery, dbConn)
                        dsInsert = New DataSet
                        daInsert.FillSchema(dsInsert, SchemaType.Source, strInsTable)
                        'now 'get' the schema
                        daInsert.Fill(dsInsert, strInsTable)


                        'go through the code translation information for each box
                        For Each rowBoxes In dsBoxes.Tables(strTable).Rows

                            'get the info for this row
                            strMacNum = rowBoxes.Item("MacNum")
                            iNumEntries = rowBoxes.Item("NumEntries")

                            If iNumEntries <> iNumCodeTrans Then

                                'now generate the missing code translations for this box
                                strExpTable = "CODETRANS"
                                ' This selects the entries of every DialCode this box does not
                                ' have yet.
                                strQuery = "SELECT A.* FROM AllCodeTransQuery AS A WHERE " & _
                                            "A.DialCode NOT IN (SELECT B.DialCode FROM CODETRANS AS B " & _
                                            "WHERE B.MacNum='" & FixString(strMacNum) & "')"

                                'create the 'expected' adapter and use it to fill the dataset
                                daExpected = New OleDbDataAdapter(strQuery, dbConn)
                                dsExpected = New DataSet
                                daExpected.Fill(dsExpected, strExpTable)

                                'if there is anything returned
                                If dsExpected.Tables(strExpTable).Rows.Count > 0 Then

                                    'reset the last dial code
                                    strExpected = ""

                                    'go through the list of code translation entries
                                    '(this should be in DialCode (primary key) order)
                                    For Each rowChangedMAC In dsExpected.Tables(strExpTable).Rows

                                        'get the dial code
                                        strDialCode = rowChangedMAC("DialCode")

                                        'if the dial code has not already been used
                                        If strDialCode <> strExpected Then

                                            'enter the DIALCODE/DESTINATION from the allcodetrans querry
                                            'to the codetrans table
                                            rowCT = dsInsert.Tables(strInsTable).NewRow()

                                            'set the values of the row
                                            rowCT("MacNum") = strMacNum
                                            ' Only the first row for each DialCode is inserted,
                                            ' which relies on rows for the same code arriving next
                                            ' to each other.
                                            rowCT("DialCode") = strDialCode
                                            rowCT("Destination") = rowChangedMAC("Destination")

                                            'add the row
                                            dsInsert.Tables(strInsTable).Rows.Add(rowCT)

                                        End If

                                        'remember this dial code
                                        strExpected = strDialCode

                                    Next

                                    'add this box to the array of changed boxes
                                    alChangedMACs.Add(strMacNum)

                                End If

                                'get rid of expected dataset
                                dsExpected.Dispose()
                                daExpected.Dispose()
                                dsExpected = Nothing
                                daExpected = Nothing

                            End If

                        Next

                        'if we have no boxes to update
                        If alChangedMACs.Count = 0 Then
                            'nothing to sync
                            bRetVal = True
                        Else

                            'create the insert command
                            cb = New OleDbCommandBuilder(daInsert)

                            'assign the insert command
                            daInsert.InsertCommand = cb.GetInsertCommand()
                            'update the database
                            daInsert.Update(dsInsert, strInsTable)
                            'accept the inserted rows
                            dsInsert.AcceptChanges()
                            'dispose of the Oledb Command Builder
                            cb.Dispose()
                            cb = Nothing

                            'now set those boxes as updates requiring
                            '(if this fails this box cannot be updated anyway, so then
                            'it's not a critical error - just return false)
                            bCheck = False
                            If SetBoxesUpdateRequired(True, alChangedMACs) = False Then bCheck = True
                            'success is now based on them having set the MACS for update
                            bRetVal = Not bCheck

                        End If

                        'get rid of the insert dataset
                        dsInsert.Dispose()
                        daInsert.Dispose()
                        dsInsert = Nothing
                        daInsert = Nothing

                    End If

                    'dispose of the datasets
                    dsBoxes.Dispose()
                    daBoxes.Dispose()
                    dsBoxes = Nothing
                    daBoxes = Nothing

                End If

            End If

            Return bRetVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return bRetVal

        End Try

    End Function

#End Region

#Region "Conflict Algorithm Methods"

#Region "General IP Conflicts"

    'gets all the ip conflicts in the system
    Public Function GetAllIPConflicts(ByRef IPConflicts As ArrayList) As Boolean

        ' Returns the MacNum/IPAddr rows of AllIPSettings whose IP address occurs more than once,
        ' plus every row of a box with ScanState 6. Every member of a duplicate is listed, ordered
        ' by MacNum. Returns False only on a logged exception, and the list may then be partly
        ' filled.
        Dim da As OleDbDataAdapter, ds As DataSet
        Dim ConflictItem As clsIPItem
        Dim rowSingle As DataRow, bRetVal As Boolean
        Dim strTable As String, strQuery As String

        Try

            bRetVal = False

            'set the array list
            IPConflicts = New ArrayList
            ' The caller's list is replaced with a new one, never appended to.
            IPConflicts.Clear()

            'get a table of values from ipsettings that are either conflicted or matching
            'with boxes scheduled for an ip number update or have been updated
            strTable = "ALLIPSETTINGS"
            ' A box with ScanState 6 is listed even when its address is unique, so the result is
            ' not only duplicates.
            strQuery = "SELECT A.* FROM AllIPSettings AS A WHERE " & _
                        "(A.IPAddr IN " & _
                        "(SELECT B.IPAddr FROM AllIPSettings AS B GROUP BY B.IPAddr HAVING COUNT(B.IPAddr) > 1)) OR " & _
                        "(A.MacNum IN " & _
                        "(SELECT C.MacNum FROM BOXES AS C WHERE C.ScanState=" & ScanStates.StateIPConflict & ")) " & _
                        "ORDER BY A.MacNum"

            'create the adapter and dataset, and fill the dataset
            da = New OleDbDataAdapter(strQuery, dbConn)
            ds = New DataSet
            da.Fill(ds, strTable)

            'go through the table
            For Each rowSingle In ds.Tables(strTable).Rows

                ConflictItem = New clsIPItem

                'copy the data over
                ConflictItem.MacNum = rowSingle.Item("MacNum")
                ConflictItem.IPAddr = rowSingle.Item("IPAddr")

                'add the conflict
                IPConflicts.Add(ConflictItem)

            Next

            'the rest will succeed based on the query above
            'unless there are solid db errors
            bRetVal = True

            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

            Return bRetVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return bRetVal

        End Try

    End Function


#End Region

#Region "General Code Conflicts"

    'gets all the code conflicts in the system
    Public Function GetAllCodeConflicts(ByRef Conflicts As ArrayList) As Boolean

        ' Collects every dial code in use from CHANNELS, STATICCACHE, GROUPS, CODETRANS and
        ' RELAYGROUP, then reports codes that clash. Two codes clash when one starts with the
        ' other, so an equal code in two tables is a clash too. Returns False only when an
        ' exception is logged, and Conflicts may then be partly filled.
        Dim da As OleDbDataAdapter, ds As DataSet, rowSingle As DataRow
        Dim rowConflicts() As DataRow, strTable As String, strQuery As String
        Dim i As Integer, strCode As String, codeitem As clsCodeItem
        Dim alCodeItems As ArrayList, bFound As Boolean, CodeType As CodeTypes
        Dim strExpr As String, strCodeField As String
        Dim codeExpected As clsCodeItem, Expected As clsCodeItem
        Dim strDialCode As String, bMatchFound As Boolean
        Dim iChannelCodes As Integer, iStaticCodes As Integer, j As Integer
        Dim strCompare As String, alConflictedInfo As ArrayList
        Dim iLastNonConflicted As Integer, iDevTypeExpected As Integer, iChannelExpected As Integer
        Dim strIPAddrExpected As String, iEndIndex As Integer

        Try

            'set the array listto look for matches
            Conflicts = New ArrayList
            Conflicts.Clear()

            'in the loop below, populate this with 'expected' codes
            alCodeItems = New ArrayList
            alCodeItems.Clear()

            'set the array list to add conflicted entries to
            alConflictedInfo = New ArrayList
            alConflictedInfo.Clear()

            'get the channel code and cache codes that can exist with codes that match
            For i = 1 To 5

                'determine the table based on the counter
                Select Case i
                    ' Only channel codes carry MacNum, Channel, DevType and IP address. The other
                    ' four sources give one item per distinct code, with no owner.
                    Case 1
                        strTable = "CHANNELS"
                        strCodeField = "DialCode"
                        ' Inner joins mean a channel whose box has no BOXES or NETWORK row is left
                        ' out of the check.
                        strQuery = "SELECT C.MacNum, C.Channel, C.DialCode, B.IPAddress, " & _
                                    "B.DevType, N.EditDHCP, N.EditIP FROM " & _
                                    "(CHANNELS AS C INNER JOIN BOXES AS B ON C.MacNum=B.MacNum) " & _
                                    "INNER JOIN NETWORK AS N ON B.MacNum=N.MacNum"
                        CodeType = CodeTypes.ChannelCode
                    Case 2
                        strTable = "STATICCACHE"
                        strCodeField = "DialCode"
                        strQuery = "SELECT DISTINCT DialCode FROM STATICCACHE"
                        CodeType = CodeTypes.StaticCacheCode
                    Case 3
                        strTable = "GROUPS"
                        strCodeField = "GroupID"
                        strQuery = "SELECT DISTINCT GroupID FROM GROUPS"
                        CodeType = CodeTypes.GroupCacheCode
                    Case 4
                        strTable = "CODETRANS"
                        strCodeField = "DialCode"
                        strQuery = "SELECT DISTINCT DialCode FROM CODETRANS"
                        CodeType = CodeTypes.TranslateCode
                    Case 5
                        strTable = "RELAYGROUP"
                        strCodeField = "DialCode"
                        strQuery = "SELECT DISTINCT DialCode FROM RELAYGROUP"
                        CodeType = CodeTypes.RelayGroupCode
                End Select

                'create the adapter and dataset, and fill the dataset
                da = New OleDbDataAdapter(strQuery, dbConn)
                ds = New DataSet
                da.Fill(ds, strTable)

                'go through the table
                For Each rowSingle In ds.Tables(strTable).Rows

                    'use the code entered as an 'Expected' code
                    strCode = rowSingle.Item(strCodeField)

                    codeitem = New clsCodeItem

                    'enter the info
                    codeitem.DialCode = strCode
                    codeitem.CodeType = CodeType
                    codeitem.CurrentCode = strCode

                    'if this is the channel code, get the IP address, channel,
                    'expected dev type, and edit/dhcp flag
                    If CodeType = CodeTypes.ChannelCode Then
                        codeitem.MacNum = rowSingle.Item("MacNum")
                        codeitem.Channel = rowSingle.Item("Channel")
                        codeitem.DevType = rowSingle.Item("DevType")
                        'if it's dhcp
                        If rowSingle.Item("EditDHCP") Then
                            codeitem.IPAddr = rowSingle.Item("IPAddress")
                        Else
                            codeitem.IPAddr = rowSingle.Item("EditIP")
                        End If
                    End If

                    'add the item
                    alCodeItems.Add(codeitem)

                Next

                'dispose of vars
                ds.Dispose()
                da.Dispose()

            Next

            ds = Nothing
            da = Nothing

            'if we have any, go through codeitems collection
            If alCodeItems.Count > 0 Then

                'sort the adpplicable dial codes
                alCodeItems.Sort()

                'set the index to begin working on
                iLastNonConflicted = 0
                ' The prefix scan below needs every code that starts with a given code to sit
                ' directly after it in the sorted list, as plain string order of DialCode gives
                ' ("1", "12", "13", "2").
                iEndIndex = alCodeItems.Count - 1

                'create the adapter and dataset for static cache codes (for checking
                'against overlapped channel codes)
                strTable = "STATICCACHE"
                ' The full rows are loaded once here and queried in memory for each channel/static
                ' pair below.
                strQuery = "SELECT * FROM STATICCACHE ORDER BY DialCode"
                da = New OleDbDataAdapter(strQuery, dbConn)
                ds = New DataSet
                'fill the dataset
                da.Fill(ds, strTable)

                'go through the alCodeItems objects and compare the next ones;
                '(only need to loop the number of items - 1 because we are comparing to
                'the next one below
                For i = 0 To iEndIndex

                    'reset the expected
                    alConflictedInfo.Clear()

                    ' Entries before iLastNonConflicted already belong to a reported group, so
                    ' they do not start a new scan. Example with "1","12","13","2": i=0 matches
                    ' j=1 and j=2, stops at j=3 and sets the index to 3, so i=1 and i=2 are
                    ' skipped. This is enough because anything starting with "12" also starts with
                    ' "1". The last index never starts a scan because it has nothing after it.
                    iChannelCodes = 0
                    iStaticCodes = 0

                    'if we are beyond the last conflict
                    If i >= iLastNonConflicted And i < iEndIndex Then

                        'reset the flag
                        bFound = False

                        'get the current
                        codeExpected = alCodeItems(i)
                        'get the current dial code
                        strDialCode = codeExpected.DialCode

                        'compare the next codes
                        For j = i + 1 To iEndIndex

                            'reset the match
                            bMatchFound = False

                            'get the next code
                            Expected = alCodeItems(j)
                            'get the string to compare
                            strCompare = Expected.DialCode

                            'if we start with we have a match
                            If strDialCode.Length > 0 And strCompare.Length > 0 Then
                                ' InStr is 1-based, so a result of 1 means strCompare begins with
                                ' strDialCode. "12" against "123" matches, "12" against "312" does
                                ' not. An empty code never matches, so it ends the scan for that
                                ' entry.
                                If InStr(strCompare, strDialCode) = 1 Then bMatchFound = True
                            End If

                            'if we have a match
                            If bMatchFound Then

                                'if the found flag is not set yet, then we need to add
                                'the first item to the conflict pair
                                If bFound = False Then

                                    'set the flag
                                    bFound = True

                                    'add it to the collection
                                    alConflictedInfo.Add(codeExpected)

                                    'increment the 'type' counter
                                    Select Case codeExpected.CodeType
                                        Case CodeTypes.ChannelCode
                                            ' The first member is added only once, when its first
                                            ' match is found, and the type counters feed the
                                            ' channel/static check below.
                                            iChannelCodes = iChannelCodes + 1
                                        Case CodeTypes.StaticCacheCode
                                            iStaticCodes = iStaticCodes + 1
                                    End Select

                                End If

                                'add the subsequent expected value
                                alConflictedInfo.Add(Expected)
                                'increment the 'type' counter
                                Select Case Expected.CodeType
                                    Case CodeTypes.ChannelCode
                                        iChannelCodes = iChannelCodes + 1
                                    Case CodeTypes.StaticCacheCode
                                        iStaticCodes = iStaticCodes + 1
                                End Select

                                'if on the last one, then set the last nonconflicted item
                                'to this one
                                If j = iEndIndex Then
                                    'now set the index counter to that value and exit
                                    iLastNonConflicted = j
                                End If

                            Else

                                'the rest that follow are garaunteed not to match (sort)
                                iLastNonConflicted = j
                                'busy work is done for this one
                                Exit For

                            End If

                        Next

                        'check and remove any false cas with only one channel code and one
                        'static cache code in the alconflictinfo array list for this
                        If alConflictedInfo.Count = 2 AndAlso (iChannelCodes = 1 And iStaticCodes = 1) Then
                            'get the codes
                            codeExpected = alConflictedInfo(0)
                            ' A group of exactly one channel code and one static cache code with
                            ' the same DialCode is kept only if some STATICCACHE row for that code
                            ' points elsewhere. If every row agrees on IP address, channel and
                            ' device type, the group is dropped. Codes that differ in length still
                            ' count as a clash even in this case.
                            Expected = alConflictedInfo(1)

                            'now check if they are dialcode and cache code.
                            If codeExpected.DialCode = Expected.DialCode Then
                                'set the channel info bases on the type
                                If codeExpected.CodeType = CodeTypes.ChannelCode Then
                                    ' Static cache items were read with DISTINCT DialCode only and
                                    ' carry no IP address, channel or device type. The expected
                                    ' values must come from whichever of the two items is the
                                    ' channel code.
                                    strIPAddrExpected = codeExpected.IPAddr
                                    iChannelExpected = codeExpected.Channel
                                    iDevTypeExpected = codeExpected.DevType
                                Else
                                    strIPAddrExpected = Expected.IPAddr
                                    iChannelExpected = Expected.Channel
                                    iDevTypeExpected = Expected.DevType
                                End If

                                'reset the had a match flag
                                bMatchFound = False

                                'now select the row in the staticcache table
                                strExpr = "DialCode='" & FixString(codeExpected.DialCode) & "'"
                                ' This filters the full STATICCACHE table loaded before the loop.
                                ' FixString is applied to the dial code inside the quoted filter
                                ' value.
                                rowConflicts = ds.Tables(strTable).Select(strExpr)

                                'if there is a match
                                For Each rowSingle In rowConflicts
                                    '>>Check for various conditions going wrong to make a conflict
                                    '1) ip address
                                    '2) channel number
                                    '3) devtype
                                    If rowSingle.Item("IPAddress") <> strIPAddrExpected _
                                        Or rowSingle.Item("Channel") <> iChannelExpected _
                                        Or rowSingle.Item("DevType") <> iDevTypeExpected Then
                                        ' One differing row is enough to keep the conflict. If no
                                        ' rows are selected, bMatchFound stays False and the pair
                                        ' is dropped.
                                        bMatchFound = True
                                        'only adding one row from static cache anyway
                                        Exit For
                                    End If
                                Next

                                'reset the array list
                                If Not bMatchFound Then
                                    'reset again
                                    alConflictedInfo.Clear()
                                End If

                            End If
                        End If

                        'go through the array list and add the items to the master conflict collection
                        If alConflictedInfo.Count > 0 Then
                            ' Groups are added back to back with no marker between them. Each
                            ' group starts with the code that is a prefix of all the following
                            ' members.
                            For j = 0 To alConflictedInfo.Count - 1
                                Conflicts.Add(alConflictedInfo(j))
                            Next
                            alConflictedInfo.Clear()
                        End If

                    End If

                Next

                ds.Dispose()
                da.Dispose()
                ds = Nothing
                da = Nothing

            End If

            'success!
            Return True

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    'this gets conflicts with a particular dial code
    Public Function GetDialCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean

        ' Runs all five per-table checks for one code and merges their results. A failing check
        ' does not stop the others. Its results are left out and the function returns False, while
        ' the results of the successful checks are still returned in Conflicts.
        Dim alPartialConflicts As ArrayList, bRetVal As Boolean

        Try

            'assume no failure
            bRetVal = False

            'set the array list
            Conflicts = New ArrayList

            'see if there are channel code conflicts
            If Not GetChannelCodeConflicts(alPartialConflicts, CodeItem) Then
                ' bRetVal is a failure flag here, despite its initial comment. True means at least
                ' one check failed.
                bRetVal = True
            Else
                If alPartialConflicts.Count > 0 Then Conflicts.AddRange(alPartialConflicts)
            End If

            'see if there are static cache code conflicts
            If Not GetStaticCacheCodeConflicts(alPartialConflicts, CodeItem) Then
                bRetVal = True
            Else
                If alPartialConflicts.Count > 0 Then Conflicts.AddRange(alPartialConflicts)
            End If

            'see if there are group cache code conflicts
            If Not GetGroupCacheCodeConflicts(alPartialConflicts, CodeItem) Then
                bRetVal = True
            Else
                If alPartialConflicts.Count > 0 Then Conflicts.AddRange(alPartialConflicts)
            End If

            'see if there are code translate conflicts
            If Not GetCodeTransCodeConflicts(alPartialConflicts, CodeItem) Then
                bRetVal = True
            Else
                If alPartialConflicts.Count > 0 Then Conflicts.AddRange(alPartialConflicts)
            End If

            'see if there are relay group conflicts
            If Not GetRelayGroupCodeConflicts(alPartialConflicts, CodeItem) Then
                bRetVal = True
            Else
                If alPartialConflicts.Count > 0 Then Conflicts.AddRange(alPartialConflicts)
            End If

            ' The flag is inverted so that True means every check succeeded.
            Return Not bRetVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

#End Region

#End Region


End Class
