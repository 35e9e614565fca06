' Reads and writes the GROUPS and IGNORELIST tables through the class's shared OleDb connection
' dbConn, which none of these methods opens or closes. Reads fill a DataSet through an
' OleDbDataAdapter and copy each row into DataItems records, arrays, Hashtables or ArrayLists that
' go back through ByRef parameters. Writes either run a direct SQL command or add and edit rows in
' a schema-filled DataTable, then push them with commands built by OleDbCommandBuilder. Every
' method catches its own exceptions, logs them with ErrorLog.WriteException and reports the
' outcome only as a Boolean.
Option Strict On
Option Explicit On 
Imports System.Data
Imports System.Data.OleDb

Partial Public Class clsDataAccess : Implements IDisposable


    '----------GROUPS-----------------------------
    Public Function AddGroups(ByVal GroupRecs() As DataItems.dbGroup) As Boolean
        ' TempReturn starts False so the Catch path reports failure; it becomes True only after
        ' Update has written every row.
        Dim TempReturn As Boolean = False
        Try
            ' A Nothing or empty array counts as success with nothing written, and the database is
            ' never touched.
            If GroupRecs Is Nothing Then Return True
            If GroupRecs.Length = 0 Then Return True

            Dim dbCtrl As OleDbCommandBuilder
            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            Dim TempSQL As String
            Dim TempTable As String
            'Ready Needed Rows And Objects
            TempTable = "GROUPS"
            ' WHERE 1=2 matches no rows, so the table holds only the columns; the rows added below
            ' are then the only Added rows, and Update inserts exactly those.
            TempSQL = "SELECT * FROM GROUPS WHERE 1=2"
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            ' FillSchema runs before Fill so the empty table gets the GROUPS columns, which NewRow
            ' needs for the Item assignments below.
            myAdapter.FillSchema(myDataSet, SchemaType.Mapped, TempTable)
            myAdapter.Fill(myDataSet, TempTable)
            Dim x As Integer
            Dim TempGr As DataItems.dbGroup
            'Add Rows With Data To DataTable
            For x = 0 To GroupRecs.Length - 1
                TempGr = GroupRecs(x)
                ' Each input record becomes one Added row with MacNum, GroupID, Priority and
                ' GroupData copied across; for example, three records give three rows and three
                ' INSERT statements from the single Update call.
                myRow = myDataSet.Tables(TempTable).NewRow
                myRow.Item("MacNum") = TempGr.MacNum
                myRow.Item("GroupID") = TempGr.GroupID
                myRow.Item("Priority") = TempGr.Priority
                myRow.Item("GroupData") = TempGr.GroupData
                myDataSet.Tables(TempTable).Rows.Add(myRow)
            Next
            'Update Modified DataTable
            dbCtrl = New OleDbCommandBuilder(myAdapter)
            ' Only an insert command is needed here because every row in the table is new; the
            ' builder derives it from the adapter's SELECT.
            myAdapter.InsertCommand = dbCtrl.GetInsertCommand
            ' Update sends one INSERT per Added row; if any insert throws, for example on a
            ' duplicate key, control goes to Catch and the method returns False.
            myAdapter.Update(myDataSet, TempTable)
            myDataSet.AcceptChanges()
            TempReturn = True
            dbCtrl.Dispose()
            myDataSet.Dispose()
            myAdapter.Dispose()
            dbCtrl = Nothing
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' No row count is checked, so the result is True whenever the statement runs, even when
    ''' nothing was deleted.
    ''' </summary>
    Public Function DeleteGroupEntries(ByVal GroupID As String) As Boolean
        Try
            Dim TempSQL As String
            TempSQL = "DELETE * FROM GROUPS"
            ' Len returns 0 for both Nothing and an empty string, so either one leaves off the
            ' WHERE clause and the call clears the whole GROUPS table.
            If Len(GroupID) > 0 Then TempSQL &= " WHERE GroupID=?"
            Dim Dbcom As OleDbCommand
            Dbcom = New OleDbCommand(TempSQL, dbConn)
            ' OleDb binds parameters by position, so the name is only a label; the value fills the
            ' single ? placeholder, which exists only when a GroupID was given.
            If Len(GroupID) > 0 Then Dbcom.Parameters.AddWithValue("@GroupID", GroupID)
            Dim RecsEffected As Integer
            RecsEffected = Dbcom.ExecuteNonQuery()
            Dbcom.Dispose()
            Dbcom = Nothing
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns each distinct GroupID once, sorted ascending, along with how many there are.
    ''' </summary>
    Public Function GetAllGroupCodes(ByRef GroupCodes() As String, ByRef NumRecs As Integer) As Boolean
        Dim TempReturn As Boolean = False
        Try
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            TempSQL = "SELECT DISTINCT GroupID FROM GROUPS ORDER BY GroupID"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            NumRecs = myDataSet.Tables(TempTable).Rows.Count
            ' No groups gives GroupCodes = Nothing and NumRecs = 0 but still returns True, so
            ' callers must test NumRecs before indexing the array.
            If NumRecs = 0 Then
                GroupCodes = Nothing
                TempReturn = True
            Else
                ' The array is sized to the row count exactly; for example, four distinct IDs give
                ' indexes 0 to 3.
                ReDim GroupCodes(NumRecs - 1)
                Dim x As Integer
                For x = 0 To NumRecs - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    ' CStr throws on a DBNull value, so a null GroupID sends the call to Catch,
                    ' and the Finally block then clears both outputs.
                    GroupCodes(x) = CStr(myRow.Item("GroupID"))
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        Finally
            ' Finally runs after either Return, so on any failure the caller gets Nothing and 0
            ' rather than a half-filled array.
            If TempReturn = False Then
                GroupCodes = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' With an empty GroupID the query returns every distinct MacNum across all groups; otherwise
    ''' it returns only that group's members, sorted.
    ''' </summary>
    Public Function GetAllGroupMacs(ByVal GroupID As String, ByRef MacNums As ArrayList) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False
            ' The caller's list is replaced before the query runs, so on failure MacNums is an
            ' empty or partly filled list, never Nothing.
            MacNums = New ArrayList
            MacNums.Clear()

            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            If Len(GroupID) > 0 Then
                TempSQL = "SELECT DISTINCT MacNum FROM GROUPS WHERE GroupID=? ORDER BY MacNum"
            Else
                TempSQL = "SELECT DISTINCT MacNum FROM GROUPS ORDER BY MacNum"
            End If

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            ' The parameter is added only in the branch whose SQL has a ? placeholder, which keeps
            ' the placeholders and parameters matched.
            If Len(GroupID) > 0 Then myAdapter.SelectCommand.Parameters.AddWithValue("@GroupID", GroupID)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            For Each myRow In myDataSet.Tables(TempTable).Rows
                ' The raw column value is added as an Object with no CStr, so the list holds
                ' whatever type the provider returns for MacNum.
                MacNums.Add(myRow.Item("MacNum"))
            Next
            TempReturn = True
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored query AllGroupsQuery rather than the GROUPS table; the name "GROUPS" is
    ''' used only as the DataSet table name.
    ''' </summary>
    Public Function GetAllGroupsQuery(ByRef GroupRecs() As DataItems.dbGroup, ByRef NumRecs As Integer) As Boolean
        Dim TempReturn As Boolean = False
        Try
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            TempSQL = "SELECT * FROM AllGroupsQuery"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            NumRecs = myDataSet.Tables(TempTable).Rows.Count
            If NumRecs = 0 Then
                GroupRecs = Nothing
                TempReturn = True
            Else
                ReDim GroupRecs(NumRecs - 1)
                Dim x As Integer
                For x = 0 To NumRecs - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    GroupRecs(x) = New DataItems.dbGroup
                    ' Only GroupID and Priority are copied into each record; MacNum and GroupData
                    ' are left unassigned.
                    GroupRecs(x).GroupID = CStr(myRow.Item("GroupID"))
                    ' CInt throws on a null Priority, which fails the whole call, and the Finally
                    ' block then clears GroupRecs and NumRecs.
                    GroupRecs(x).Priority = CInt(myRow.Item("Priority"))
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        Finally
            If TempReturn = False Then
                GroupRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    Public Function GetGroupMembers(ByRef GroupRecs() As DataItems.dbGroupMember, ByRef NumRecs As Integer, ByVal GroupID As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            Dim TempTable As String
            Dim TempSQL As String
            ' BuildDevCondition supplies the device-type test on B.DevType; when it returns an
            ' empty string, no query runs, TempReturn stays False, and Finally clears the outputs,
            ' so the call returns False.
            Dim TempDevCheck As String = BuildDevCondition("B.DevType", DevConditionTypes.GroupMembers)
            If TempDevCheck.Length > 0 Then
                TempTable = "GROUPS"
                ' The joins pair each GROUPS row for a box with every CHANNELS row of that box,
                ' giving one record per channel; for example, a box with four channels in the
                ' group yields four records that share the same GroupData. Only boxes whose
                ' ScanState equals StateLoaded qualify, and the GroupID goes into a quoted literal
                ' after passing through FixString.
                TempSQL = "SELECT B.BoxName, B.DevType, C.MacNum, C.Channel, C.dialcode, C.cidname, G.GroupID, G.GroupData " & _
                    "FROM (BOXES AS B INNER JOIN CHANNELS AS C ON B.MacNum=C.MacNum) INNER JOIN GROUPS AS G ON C.MacNum=G.MacNum " & _
                    "WHERE (" & TempDevCheck & " AND (B.ScanState=" & CStr(ScanStates.StateLoaded) & ") AND (G.GroupID='" & FixString(GroupID) & "')) " & _
                    "ORDER BY B.BoxName, C.MacNum, C.Channel"

                Dim myAdapter As OleDbDataAdapter
                Dim myDataSet As DataSet
                Dim myRow As DataRow
                myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
                myDataSet = New DataSet
                myAdapter.Fill(myDataSet, TempTable)

                ' Rows arrive ordered by BoxName, MacNum and Channel, so the channels of each box
                ' are next to each other in the array.
                NumRecs = myDataSet.Tables(TempTable).Rows.Count
                If NumRecs = 0 Then
                    GroupRecs = Nothing
                    TempReturn = True
                Else
                    ReDim GroupRecs(NumRecs - 1)
                    Dim x As Integer
                    For x = 0 To NumRecs - 1
                        myRow = myDataSet.Tables(TempTable).Rows(x)
                        GroupRecs(x) = New DataItems.dbGroupMember
                        ' Every field goes through CStr or CInt, so a null in any selected column,
                        ' such as dialcode or cidname, throws and the call returns False with
                        ' cleared outputs.
                        GroupRecs(x).BoxName = CStr(myRow.Item("BoxName"))
                        GroupRecs(x).MacNum = CStr(myRow.Item("MacNum"))
                        GroupRecs(x).DevType = CInt(myRow.Item("DevType"))
                        GroupRecs(x).Channel = CInt(myRow.Item("Channel"))
                        GroupRecs(x).GroupID = CStr(myRow.Item("GroupID"))
                        GroupRecs(x).DialCode = CStr(myRow.Item("dialcode"))
                        GroupRecs(x).CIDName = CStr(myRow.Item("cidname"))
                        GroupRecs(x).GroupData = CStr(myRow.Item("GroupData"))
                    Next
                    TempReturn = True
                End If
                myDataSet.Dispose()
                myAdapter.Dispose()
                myDataSet = Nothing
                myAdapter = Nothing
            End If
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        Finally
            If TempReturn = False Then
                GroupRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the box's group memberships as an array sorted by GroupID; no memberships gives
    ''' Nothing and 0 with a True result.
    ''' </summary>
    Public Function GetGroupsByBox(ByRef GroupRecs() As DataItems.dbGroup, ByRef NumRecs As Integer, ByVal MacNum As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            ' MacNum is embedded as a quoted literal after FixString rather than passed as a
            ' parameter.
            TempSQL = "SELECT * FROM GROUPS WHERE MacNum='" & FixString(MacNum) & "' ORDER BY GroupID"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            NumRecs = myDataSet.Tables(TempTable).Rows.Count
            If NumRecs = 0 Then
                GroupRecs = Nothing
                TempReturn = True
            Else
                ReDim GroupRecs(NumRecs - 1)
                Dim x As Integer
                For x = 0 To NumRecs - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    GroupRecs(x) = New DataItems.dbGroup
                    ' The MacNum argument is stored in every record instead of the column value,
                    ' because the WHERE clause already limits the rows to that MacNum.
                    GroupRecs(x).MacNum = MacNum
                    GroupRecs(x).GroupID = CStr(myRow.Item("GroupID"))
                    GroupRecs(x).Priority = CInt(myRow.Item("Priority"))
                    GroupRecs(x).GroupData = CStr(myRow.Item("GroupData"))
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        Finally
            If TempReturn = False Then
                GroupRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' This overload returns the same rows as a Hashtable keyed by GroupID, with a dbGroup as each
    ''' value.
    ''' </summary>
    Public Function GetGroupsByBox(ByRef GroupHT As Hashtable, ByVal MacNum As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            ' A fresh table replaces the caller's before the query runs, so a box with no groups
            ' gets an empty table and True, and a failure leaves a table rather than Nothing.
            GroupHT = New Hashtable
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            TempSQL = "SELECT * FROM GROUPS WHERE MacNum='" & FixString(MacNum) & "' ORDER BY GroupID"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            Dim TempCount As Integer
            TempCount = myDataSet.Tables(TempTable).Rows.Count
            If TempCount = 0 Then
                TempReturn = True
            Else
                Dim TempGR As DataItems.dbGroup, x As Integer
                Dim TempGID As String
                For x = 0 To TempCount - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    TempGR = New DataItems.dbGroup
                    TempGID = CStr(myRow.Item("GroupID"))
                    TempGR.MacNum = MacNum
                    TempGR.GroupID = TempGID
                    TempGR.Priority = CInt(myRow.Item("Priority"))
                    TempGR.GroupData = CStr(myRow.Item("GroupData"))
                    ' Hashtable.Add throws on a duplicate key, so two rows with the same GroupID
                    ' for this box end the call in Catch with False; the table then holds only the
                    ' entries added before the duplicate.
                    GroupHT.Add(TempGID, TempGR)
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Returns every membership row of one group as a Hashtable keyed by MacNum with a dbGroup as
    ''' each value; a group with no members gives an empty table and True.
    ''' </summary>
    Public Function GetGroupsByID(ByRef GroupHT As Hashtable, ByVal GroupID As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            GroupHT = New Hashtable
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "GROUPS"
            TempSQL = "SELECT * FROM GROUPS WHERE GroupID='" & FixString(GroupID) & "' ORDER BY MacNum"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            Dim TempCount As Integer
            TempCount = myDataSet.Tables(TempTable).Rows.Count
            If TempCount = 0 Then
                TempReturn = True
            Else
                Dim TempGR As DataItems.dbGroup, x As Integer
                Dim TempMacNum As String
                For x = 0 To TempCount - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    TempGR = New DataItems.dbGroup
                    TempMacNum = CStr(myRow.Item("MacNum"))
                    TempGR.MacNum = TempMacNum
                    TempGR.GroupID = CStr(myRow.Item("GroupID"))
                    TempGR.Priority = CInt(myRow.Item("Priority"))
                    TempGR.GroupData = CStr(myRow.Item("GroupData"))
                    ' Add throws if a MacNum appears twice in the group, which returns False and
                    ' leaves the entries added before it in the table.
                    GroupHT.Add(TempMacNum, TempGR)
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Replaces GroupData on the GROUPS row that matches both MacNum and GroupID, with every value
    ''' embedded as a quoted literal after FixString.
    ''' </summary>
    Public Function UpdateGroupData(ByVal GroupID As String, ByVal MacNum As String, ByVal GroupData As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False

            Dim TempSQL As String
            TempSQL = "UPDATE GROUPS SET GroupData='" & FixString(GroupData) & "' " & _
                "WHERE (MacNum='" & FixString(MacNum) & "') AND (GroupID='" & FixString(GroupID) & "')"
            Dim Dbcom As OleDbCommand
            Dbcom = New OleDbCommand(TempSQL, dbConn)
            Dim RecsEffected As Integer
            RecsEffected = Dbcom.ExecuteNonQuery()
            ' Success means exactly one row changed; a missing pair gives 0 rows and False, and
            ' duplicate pairs give two or more rows that are still updated but also report False.
            If RecsEffected = 1 Then TempReturn = True
            Dbcom.Dispose()
            Dbcom = Nothing

            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    '----------IGNORELIST-----------------------------
    Public Function AddEditIgnoreList(ByVal IgnoreRec As DataItems.dbIgnoreList) As Boolean
        ' Works as an insert-or-update keyed by MacNum: if the MAC has no entry, one is added, and
        ' otherwise the BoxName on its existing entry is replaced.
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False
            Dim dbCtrl As OleDbCommandBuilder
            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "IGNORELIST"
            ' Loads any existing entries for this MAC; the row count then decides between the
            ' insert and update paths.
            TempSQL = "SELECT * FROM IGNORELIST WHERE MacNum='" & FixString(IgnoreRec.MacNum) & "'"
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            ' FillSchema supplies the column and key information that the command builder needs to
            ' generate the UPDATE command.
            myAdapter.FillSchema(myDataSet, SchemaType.Mapped, TempTable)
            myAdapter.Fill(myDataSet, TempTable)
            ' No existing row means a new Added row carrying both MacNum and BoxName; otherwise
            ' only the first matching row's BoxName is changed, and any other rows with the same
            ' MacNum stay as they are.
            If myDataSet.Tables(TempTable).Rows.Count = 0 Then
                myRow = myDataSet.Tables(TempTable).NewRow
                myRow.Item("MacNum") = IgnoreRec.MacNum
                myRow.Item("BoxName") = IgnoreRec.BoxName
                myDataSet.Tables(TempTable).Rows.Add(myRow)
            Else
                myRow = myDataSet.Tables(TempTable).Rows(0)
                myRow.Item("BoxName") = IgnoreRec.BoxName
            End If

            ' Both commands are generated because either path may have run; Update uses the INSERT
            ' for an Added row and the UPDATE for a Modified one.
            dbCtrl = New OleDbCommandBuilder(myAdapter)
            myAdapter.InsertCommand = dbCtrl.GetInsertCommand
            myAdapter.UpdateCommand = dbCtrl.GetUpdateCommand
            myAdapter.Update(myDataSet, TempTable)
            myDataSet.AcceptChanges()
            TempReturn = True
            dbCtrl.Dispose()
            myDataSet.Dispose()
            myAdapter.Dispose()
            dbCtrl = Nothing
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Empties IGNORELIST in one statement and returns True whenever the statement runs, even when
    ''' the table was already empty.
    ''' </summary>
    Public Function DeleteAllIgnoreList() As Boolean
        Try
            Dim TempSQL As String
            TempSQL = "DELETE * FROM IGNORELIST"
            Dim Dbcom As OleDbCommand
            Dbcom = New OleDbCommand(TempSQL, dbConn)
            Dim RecsEffected As Integer
            RecsEffected = Dbcom.ExecuteNonQuery()
            Dbcom.Dispose()
            Dbcom = Nothing
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the entry for one MAC, embedded as a quoted literal after FixString.
    ''' </summary>
    Public Function DeleteIgnoreListEntry(ByVal MacNum As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False

            Dim TempSQL As String
            TempSQL = "DELETE * FROM IGNORELIST WHERE MacNum='" & FixString(MacNum) & "'"
            Dim Dbcom As OleDbCommand
            Dbcom = New OleDbCommand(TempSQL, dbConn)
            Dim RecsEffected As Integer
            RecsEffected = Dbcom.ExecuteNonQuery()
            ' Success means exactly one row was deleted; a MAC that is not listed gives False even
            ' though no error occurred, and the error log stays empty.
            If RecsEffected = 1 Then TempReturn = True
            Dbcom.Dispose()
            Dbcom = Nothing

            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Returns every ignore-list entry sorted by BoxName and then MacNum, along with the entry
    ''' count.
    ''' </summary>
    Public Function GetAllIgnoreList(ByRef IgnoreRecs() As DataItems.dbIgnoreList, ByRef NumRecs As Integer) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False

            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "IGNORELIST"
            TempSQL = "SELECT * FROM IGNORELIST ORDER BY BoxName, MacNum"

            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            ' An empty list gives IgnoreRecs = Nothing and NumRecs = 0 with a True result, so
            ' callers must check NumRecs before indexing.
            NumRecs = myDataSet.Tables(TempTable).Rows.Count
            If NumRecs = 0 Then
                IgnoreRecs = Nothing
                TempReturn = True
            Else
                ReDim IgnoreRecs(NumRecs - 1)
                Dim x As Integer
                For x = 0 To NumRecs - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)
                    IgnoreRecs(x) = New DataItems.dbIgnoreList
                    IgnoreRecs(x).MacNum = CStr(myRow.Item("MacNum"))
                    ' CStr throws on a null BoxName or MacNum, which fails the call, and the
                    ' Finally block then clears both outputs.
                    IgnoreRecs(x).BoxName = CStr(myRow.Item("BoxName"))
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        Finally
            ' Finally resets both ByRef outputs on failure so the caller never sees a half-filled
            ' array.
            If TempReturn = False Then
                IgnoreRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns only the MacNum of each entry, sorted ascending, as strings; the other columns
    ''' fetched by SELECT * are not used.
    ''' </summary>
    Public Function GetIgnoreListMacs(ByRef IgnoreMacs As ArrayList) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False
            ' The list is created before the query, so an empty table gives an empty list with
            ' True, and a failure returns an empty or partly filled list.
            IgnoreMacs = New ArrayList
            Dim TempSQL As String
            Dim TempTable As String
            TempTable = "IGNORELIST"
            TempSQL = "SELECT * FROM IGNORELIST ORDER BY MacNum"
            Dim myAdapter As OleDbDataAdapter
            Dim myDataSet As DataSet
            Dim myRow As DataRow
            myAdapter = New OleDbDataAdapter(TempSQL, dbConn)
            myDataSet = New DataSet
            myAdapter.Fill(myDataSet, TempTable)
            Dim TempCount As Integer
            TempCount = myDataSet.Tables(TempTable).Rows.Count
            If TempCount = 0 Then
                TempReturn = True
            Else
                Dim TempMacNum As String, x As Integer
                For x = 0 To TempCount - 1
                    myRow = myDataSet.Tables(TempTable).Rows(x)

                    TempMacNum = CStr(myRow.Item("MacNum"))
                    IgnoreMacs.Add(TempMacNum)
                Next
                TempReturn = True
            End If
            myDataSet.Dispose()
            myAdapter.Dispose()
            myDataSet = Nothing
            myAdapter = Nothing
            Return TempReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

    ''' <summary>
    ''' Reports whether a MAC is on the ignore list by counting its matching rows.
    ''' </summary>
    Public Function GetIgnoreMacState(ByVal MacNum As String) As Boolean
        Dim TempReturn As Boolean = False
        Try
            TempReturn = False
            Dim TempSQL As String
            TempSQL = "SELECT COUNT(*) FROM IGNORELIST WHERE (MacNum='" & FixString(MacNum) & "')"
            Dim MyCom As New OleDbCommand(TempSQL, dbConn)
            Dim TempCount As Integer
            ' ExecuteScalar returns the single COUNT value, which CInt turns into an Integer; any
            ' count above zero, including duplicates, gives True.
            TempCount = CInt(MyCom.ExecuteScalar)
            If TempCount > 0 Then TempReturn = True
            MyCom.Dispose()
            MyCom = Nothing
            Return TempReturn
        Catch ex As Exception
            ' A database error also returns False, so False can mean either that the MAC is not
            ' listed or that the lookup failed and was logged.
            ErrorLog.WriteException(ex)
            Return TempReturn
        End Try
    End Function

End Class
