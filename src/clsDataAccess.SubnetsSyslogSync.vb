Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    ''' <summary>
    ''' Returns True with SubnetRecs Nothing and NumRecs 0 when the table is empty, so callers
    ''' should test NumRecs rather than the array. A NULL in any read column makes CStr throw, and
    ''' the whole call then fails.
    ''' </summary>
    Public Function GetSubnets(ByRef SubnetRecs() As DataItems.dbSubnet, ByRef NumRecs As Integer, ByVal MySortOrder As SortOrder) As Boolean
        Dim x, NumFound As Integer
        Dim TableName, sqlString As String
        Dim daMain As OleDbDataAdapter
        Dim dsMain As DataSet
        Dim OK As Boolean
        Dim drCurrent As DataRow

        Try
            TableName = "SUBNETS"
            ' Appending " DESC" turns this into "ORDER BY SeqNum DESC", so the ORDER BY clause
            ' must stay last in the string.
            sqlString = "SELECT * FROM SUBNETS ORDER BY SeqNum"

            'Add sort if needed
            If MySortOrder = SortOrder.SortDescending Then sqlString = sqlString & " DESC"

            'Create data adapter and dataset
            daMain = New OleDbDataAdapter(sqlString, dbConn)
            dsMain = New DataSet

            daMain.Fill(dsMain, TableName)
            NumFound = dsMain.Tables(TableName).Rows.Count()

            If (NumFound = 0) Then
                SubnetRecs = Nothing
                OK = True
            Else
                ReDim SubnetRecs(NumFound - 1)
                For x = 0 To NumFound - 1
                    drCurrent = dsMain.Tables(TableName).Rows(x)

                    SubnetRecs(x) = New DataItems.dbSubnet
                    SubnetRecs(x).Subnet = CStr(drCurrent("Subnet"))
                    SubnetRecs(x).Description = CStr(drCurrent("Description"))
                    SubnetRecs(x).SeqNum = CStr(drCurrent("SeqNum"))
                    SubnetRecs(x).SubnetData = GetSubnetData(CStr(drCurrent("Subnet")))
                    SubnetRecs(x).NetMask = CStr(drCurrent("NetMask"))
                    SubnetRecs(x).Gateway = CStr(drCurrent("Gateway"))
                Next x

                OK = True
            End If

            dsMain.Dispose()
            daMain.Dispose()
            dsMain = Nothing
            daMain = Nothing

            GetSubnets = OK
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            GetSubnets = OK
        Finally
            If OK = False Then
                SubnetRecs = Nothing
                NumFound = 0
            End If
            ' This is set in Finally so that NumRecs is written on every path. After an exception
            ' OK is False, giving NumRecs 0 and SubnetRecs Nothing.
            NumRecs = NumFound
        End Try

    End Function

    ''' <summary>
    ''' Rows are scanned by SeqNum descending and the first match wins, so the highest SeqNum
    ''' decides when entries overlap. InStr returns the match position, and only a match at
    ''' position 1 (the start of the address) counts. With no match, SubnetMask and Gateway are
    ''' left unchanged and False is returned.
    ''' </summary>
    Public Function GetSubnetSettingsForIP(ByVal IPAddr As String, ByRef SubnetMask As String, ByRef Gateway As String) As Boolean
        Dim x, NumFound As Integer
        Dim SubnetAddr, SubnetData, TableName, sqlString As String
        Dim daMain As OleDbDataAdapter
        Dim dsMain As DataSet
        Dim OK As Boolean
        Dim drCurrent As DataRow

        Try
            OK = False
            TableName = "SUBNETS"
            sqlString = "SELECT * FROM SUBNETS ORDER BY SeqNum DESC"
            daMain = New OleDbDataAdapter(sqlString, dbConn)
            dsMain = New DataSet

            daMain.Fill(dsMain, TableName)
            NumFound = dsMain.Tables(TableName).Rows.Count()

            If (NumFound > 0) Then
                For x = 0 To NumFound - 1
                    drCurrent = dsMain.Tables(TableName).Rows(x)
                    SubnetAddr = CStr(drCurrent("Subnet"))
                    SubnetData = GetSubnetData(SubnetAddr)
                    If InStr(1, IPAddr, SubnetData) = 1 Then
                        SubnetMask = CStr(drCurrent("NetMask"))
                        Gateway = CStr(drCurrent("Gateway"))
                        OK = True
                        Exit For
                    End If
                Next x
            End If

            dsMain.Dispose()
            daMain.Dispose()
            dsMain = Nothing
            daMain = Nothing

            GetSubnetSettingsForIP = OK
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            GetSubnetSettingsForIP = OK
        End Try

    End Function

    Public Function GetSubnetsViewForGrid(ByRef RetDataView As DataView) As Boolean
        Dim sqlString, TableName As String
        Dim daMain As OleDbDataAdapter
        Dim dsMain As DataSet

        Try
            'Create data adapter and dataset
            TableName = "SUBNETS"
            sqlString = "SELECT * FROM SUBNETS ORDER BY SeqNum"
            daMain = New OleDbDataAdapter(sqlString, dbConn)
            dsMain = New DataSet

            ' FillSchema runs first so the table carries the source's key and column constraints,
            ' which the grid then enforces on edits.
            daMain.FillSchema(dsMain, SchemaType.Source, TableName)
            daMain.Fill(dsMain, TableName)

            ' The view holds its own reference to the table, so it stays usable after the DataSet
            ' is disposed below.
            RetDataView = New DataView(dsMain.Tables(TableName))

            dsMain.Dispose()
            daMain.Dispose()
            dsMain = Nothing
            daMain = Nothing

            GetSubnetsViewForGrid = True
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            GetSubnetsViewForGrid = False
        End Try
    End Function

    ''' <summary>
    ''' The current subnet is excluded so that a record keeping its own description is not reported
    ''' as a duplicate. ExecuteScalar gives Nothing when no row matches, and CStr(Nothing) is "",
    ''' which reads as unique. An error also returns False, the same answer as a duplicate.
    ''' </summary>
    Public Function SubnetDescUnique(ByVal Description As String, ByVal CurrSubnet As String) As Boolean
        Dim DBComm As OleDbCommand
        Dim sqlString, RetString As String

        Try
            RetString = ""
            sqlString = "SELECT Subnet FROM SUBNETS WHERE (Subnet <> ?) AND (Description='" & FixString(Description) & "')"
            DBComm = New OleDbCommand(sqlString, dbConn)
            DBComm.Parameters.AddWithValue("?", If(CurrSubnet, ""))
            RetString = CStr(DBComm.ExecuteScalar())
            DBComm.Dispose()
            DBComm = Nothing

            If (Len(RetString) = 0) Then
                SubnetDescUnique = True
            Else
                SubnetDescUnique = False
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SubnetDescUnique = False
        End Try

    End Function

    ''' <summary>
    ''' An error returns False, the same answer as a missing subnet.
    ''' </summary>
    Public Function SubnetExists(ByVal Subnet As String) As Boolean
        Dim DBComm As OleDbCommand
        Dim sqlString, RetString As String

        Try
            RetString = ""
            sqlString = "SELECT Subnet FROM SUBNETS WHERE (Subnet=?)"
            DBComm = New OleDbCommand(sqlString, dbConn)
            DBComm.Parameters.AddWithValue("?", If(Subnet, ""))
            RetString = CStr(DBComm.ExecuteScalar())
            DBComm.Dispose()
            DBComm = Nothing

            If (Len(RetString) = 0) Then
                SubnetExists = False
            Else
                SubnetExists = True
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SubnetExists = False
        End Try

    End Function

    Public Function UpdateSubnetSettings(ByVal Subnet As String, ByVal Description As String, ByVal NetMask As String, ByVal Gateway As String) As Boolean
        Dim DBComm As OleDbCommand
        Dim NumRecs As Integer
        Dim sqlString As String
        Dim ErrFlag As Boolean

        Try
            ErrFlag = False
            sqlString = "UPDATE SUBNETS SET Description='" & FixString(Description) & "', NetMask=?, Gateway=? WHERE Subnet=?"
            DBComm = New OleDbCommand(sqlString, dbConn)
            DBComm.Parameters.AddWithValue("?", If(NetMask, ""))
            DBComm.Parameters.AddWithValue("?", If(Gateway, ""))
            DBComm.Parameters.AddWithValue("?", If(Subnet, ""))
            NumRecs = DBComm.ExecuteNonQuery()

            ' True only when exactly one row was updated, so ErrFlag means success here. An
            ' unknown subnet updates 0 rows and gives False.
            If (NumRecs = 1) Then ErrFlag = True
            DBComm.Dispose()
            DBComm = Nothing

            UpdateSubnetSettings = ErrFlag
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            UpdateSubnetSettings = ErrFlag
        End Try

    End Function

    Public Function AddSyslog(ByVal SysRec As DataItems.dbSyslog) As Boolean
        Dim DBComm As OleDbCommand
        Dim NumRecs As Integer
        Dim sqlString As String
        Dim ErrFlag As Boolean

        Try
            ErrFlag = False
            ' CStr of a Boolean yields True or False, which Access SQL reads as boolean literals.
            ' The numeric fields go in unquoted.
            sqlString = "INSERT INTO SYSLOG ([MacNum], [TerminalCtl], [UnicastCtl], [MulticastCtl], [UnicastIP], [MulticastIP], [MulticastPort], [TTL]) " & _
                "VALUES ('" & FixString(SysRec.MacNum) & "', " & CStr(SysRec.TerminalCtl) & ", " & CStr(SysRec.UnicastCtl) & ", " & CStr(SysRec.MulticastCtl) & ", " & _
                "'" & EnsureIPData(SysRec.UnicastIP) & "', '" & EnsureIPData(SysRec.MulticastIP) & "', " & CStr(SysRec.MulticastPort) & ", " & CStr(SysRec.TTL) & ")"
            DBComm = New OleDbCommand(sqlString, dbConn)
            NumRecs = DBComm.ExecuteNonQuery()

            If (NumRecs = 1) Then ErrFlag = True
            DBComm.Dispose()
            DBComm = Nothing

            AddSyslog = ErrFlag
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            AddSyslog = ErrFlag
        End Try

    End Function


    ''' <summary>
    ''' Only the first row for MacNum is read. When there is none, SysRec is left as passed in and
    ''' False is returned.
    ''' </summary>
    Public Function GetSyslog(ByRef SysRec As DataItems.dbSyslog, ByVal MacNum As String) As Boolean
        Dim TableName, sqlString As String
        Dim daMain As OleDbDataAdapter
        Dim dsMain As DataSet
        Dim OK As Boolean
        Dim drCurrent As DataRow

        Try
            TableName = "SYSLOG"
            sqlString = "SELECT * FROM SYSLOG WHERE (MacNum='" & FixString(MacNum) & "')"
            daMain = New OleDbDataAdapter(sqlString, dbConn)
            dsMain = New DataSet

            daMain.Fill(dsMain, TableName)

            If (dsMain.Tables(TableName).Rows.Count() > 0) Then
                drCurrent = dsMain.Tables(TableName).Rows(0)

                SysRec = New DataItems.dbSyslog
                SysRec.MacNum = CStr(drCurrent("MacNum"))
                SysRec.TerminalCtl = CBool(drCurrent("TerminalCtl"))
                SysRec.UnicastCtl = CBool(drCurrent("UnicastCtl"))
                SysRec.MulticastCtl = CBool(drCurrent("MulticastCtl"))
                SysRec.UnicastIP = CStr(drCurrent("UnicastIP"))
                SysRec.MulticastIP = CStr(drCurrent("MulticastIP"))
                SysRec.MulticastPort = CInt(drCurrent("MulticastPort"))
                SysRec.TTL = CInt(drCurrent("TTL"))

                OK = True
            End If

            dsMain.Dispose()
            daMain.Dispose()
            dsMain = Nothing
            daMain = Nothing

            GetSyslog = OK
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            GetSyslog = OK
        End Try

    End Function

    ''' <summary>
    ''' Updates an existing row only. A MacNum with no SYSLOG row gives 0 rows and False, and
    ''' nothing is inserted.
    ''' </summary>
    Public Function UpdateSyslog(ByVal SysRec As DataItems.dbSyslog) As Boolean
        Dim DBComm As OleDbCommand
        Dim NumRecs As Integer
        Dim sqlString As String
        Dim ErrFlag As Boolean

        Try
            ErrFlag = False
            sqlString = "UPDATE SYSLOG SET TerminalCtl=" & CStr(SysRec.TerminalCtl) & ", UnicastCtl=" & CStr(SysRec.UnicastCtl) & ", " & _
                "MulticastCtl=" & CStr(SysRec.MulticastCtl) & ", UnicastIP='" & EnsureIPData(SysRec.UnicastIP) & "', " & _
                "MulticastIP='" & EnsureIPData(SysRec.MulticastIP) & "', MulticastPort=" & CStr(SysRec.MulticastPort) & ", " & _
                "TTL=" & CStr(SysRec.TTL) & " WHERE (MacNum='" & FixString(SysRec.MacNum) & "')"
            DBComm = GetOleDbCommand(sqlString)
            NumRecs = DBComm.ExecuteNonQuery()

            If (NumRecs = 1) Then ErrFlag = True
            DBComm.Dispose()
            DBComm = Nothing

            UpdateSyslog = ErrFlag
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            UpdateSyslog = ErrFlag
        End Try

    End Function

    ''' <summary>
    ''' A zero-length or Nothing DialCode returns False without querying. The checks stop at the
    ''' first table holding a reference. The tables and conditions are the ones
    ''' SyncAfterChannelChange rewrites. An error during a query returns False.
    ''' </summary>
    Public Function ChannelCodeMappingsExist(ByVal DialCode As String) As Boolean
        Dim RefsExist As Boolean
        Dim DBComm As OleDbCommand
        Dim Count As Integer
        Dim sqlString As String

        Try
            RefsExist = False
            If (Len(DialCode) > 0) Then
                DBComm = New OleDbCommand
                DBComm.Connection = dbConn

                If (RefsExist = False) Then
                    'Check "Channels" table
                    sqlString = "SELECT COUNT(*) FROM CHANNELS WHERE (autodestination=?) OR (fwdbusy=?) or (fwdnoanswer=?)"
                    DBComm.CommandText = sqlString
                    ' Parameters are cleared before each reuse of the command, otherwise values
                    ' from the previous query would be bound as well.
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    Count = CInt(DBComm.ExecuteScalar())
                    If (Count > 0) Then RefsExist = True
                End If

                If (RefsExist = False) Then
                    'Check "RelayGroupMems" table
                    sqlString = "SELECT COUNT(*) FROM RELAYGROUPMEMS WHERE (DestCode=?)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    Count = CInt(DBComm.ExecuteScalar())
                    If (Count > 0) Then RefsExist = True
                End If

                If (RefsExist = False) Then
                    'Check "Relays848" table
                    sqlString = "SELECT COUNT(*) FROM RELAYS848 WHERE (FollowCode=?)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    Count = CInt(DBComm.ExecuteScalar())
                    If (Count > 0) Then RefsExist = True
                End If

                If (RefsExist = False) Then
                    'Check "Inputs848" table
                    sqlString = "SELECT COUNT(*) FROM INPUTS848 WHERE (DestCode=?) AND (DestGroup=False)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", DialCode)
                    Count = CInt(DBComm.ExecuteScalar())
                    If (Count > 0) Then RefsExist = True
                End If

                DBComm.Dispose()
                DBComm = Nothing
            End If

            ChannelCodeMappingsExist = RefsExist
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            ChannelCodeMappingsExist = RefsExist
        End Try

    End Function

    ''' <summary>
    ''' Rewrites every reference to OldCode in CHANNELS, RELAYGROUPMEMS, RELAYS848 and INPUTS848 to
    ''' NewCode, or clears or removes it when NewCode is empty, and flags the affected boxes. It
    ''' returns False only on an exception, an empty state condition or a failed relay group flag.
    ''' </summary>
    Public Function SyncAfterChannelChange(ByVal OldCode As String, ByVal NewCode As String, ByRef AnyChanged As Boolean) As Boolean
        Dim DBComm As OleDbCommand
        Dim NumRecs As Integer
        Dim sqlString, StateCondition As String
        Dim ErrFlag As Boolean

        Try
            'Call this function after making changes in the Channels logical form if and 
            'only if auto-dest codes, forwarding codes, relay group mappings, etc. may 
            'have changed for any boxes.  This function assumes that the Channels records 
            'have been changed to contain the Old and New values, and it changes all related
            'records to the New value.
            '
            'For example, if an existing auto-dest code of 131 was changed to 71 in at least 
            'one Channel record, then we need to find all other Channel records, Relay Group 
            'Mapping records, Relay records, and Input records with 131 in them, and update 
            'them to 71.  UCLogic will generate a new config file to the Box based on the
            'new values in the database.
            '
            'We need to be mindful of the boxes that are in an updateable scan state, and
            'we only make changes to records of boxes with an updateable scan state.  We 
            'flag all of these boxes to update.  If a box is not updateable, then any records 
            'of this box should not be changed regardless of whether or not the update might 
            'be successful.  Once the update is successful, then the box will be resynchronized
            'at that time, and the above process will be repeated for that box.  In this way,
            'the database is always kept in sync with both the Viper boxes, and the config files
            'that are generated to be sent to the boxes.
            '
            'Hence:
            '  (1) If something changes in the database that affects the sending of Viper commands to
            '      the Boxes, make the change to the database, set the Update Required flag for
            '      all affected boxes, and ALWAYS call the UCLogic function to send the changed commands
            '      to the Boxes.
            '
            '  (2) Everytime UCLogic constructs and sends commands to all Boxes, it NEVER sends ANY 
            '      changes to a Box unless the Update Required flag is set for that Box.  The 
            '      Update Required flag for a Box is ALWAYS cleared when an update is successfully
            '      sent to a Box, REGARDLESS of whether or not there were any changes to send.
            '      (note: UCLogic will try to get the Box into an updateable scan state before
            '      attempting to update the Box.)
            '
            '  (3) When a box is resynchronized, the UCLogic function is temporarily
            '      switched to a special "resync" mode, in which commands may be constructed 
            '      for the entire box and returned OR changes may be made to the Box as needed,
            '      and the Update Required flag is always cleared.  Note if the UCLogic 
            '      function is operating in "resync" mode, it does not need to write to the 
            '      Update log since the Update Required flag is always cleared, so only the
            '      commands of a "true" update that actually send changes to a Box are logged.  
            '      This is consistent with (2) above in that the log contains every update sent to the Box.

            'Changes to the BOXES table always will have the UpdateRequired flag to True.

            'First determine what scan states are considered updateable for when we set 
            'the Update Required flag to true.
            '
            'Cases where AnyChanged may be set to False are not error conditions; it just indicates 
            'that no changes were found in the database for the specified criteria.

            ErrFlag = True
            ' AnyChanged turns True if any single statement below touches a row, including the box
            ' flag updates. For example, changing 131 to 71 where only one RELAYS848 row follows
            ' 131 still sets it, even though no CHANNELS row changes.
            AnyChanged = False
            ' An empty or Nothing OldCode does nothing and returns True with AnyChanged False.
            If (Len(OldCode) > 0) Then
                ' StateCondition is a SQL fragment over the alias B, so every BOXES update below
                ' must keep "BOXES AS B". An empty fragment returns False before any change is
                ' made.
                StateCondition = BuildStateCondition("B.ScanState", StateConditionTypes.StateForUpdate)
                If (Len(StateCondition) = 0) Then
                    ErrFlag = False
                Else
                    DBComm = New OleDbCommand
                    DBComm.Connection = dbConn

                    'Update Boxes table based on Channels table changes
                    sqlString = "UPDATE BOXES AS B " & _
                        "SET B.UpdateRequired=True " & _
                        "WHERE " & StateCondition & " AND " & _
                            "(B.MacNum IN (SELECT C.MacNum FROM CHANNELS AS C WHERE (C.autodestination=?) " & _
                                "OR (C.fwdbusy=?) OR (C.fwdnoanswer=?)))"
                    ' Boxes are flagged before the CHANNELS rows are rewritten because the
                    ' subquery finds them by OldCode. Once the updates below run, no row holds
                    ' OldCode and no box would be flagged. Only boxes whose ScanState meets
                    ' StateCondition are flagged.
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    ' OleDb binds "?" placeholders by position, not by name. The AddWithValue
                    ' calls must match the placeholders in order and count, and here all three
                    ' carry OldCode.
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Channels table
                    sqlString = "UPDATE CHANNELS SET autodestination=? WHERE (autodestination=?)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    ' A Nothing NewCode is bound as an empty string, so the field is cleared
                    ' rather than set to NULL.
                    DBComm.Parameters.AddWithValue("?", If(NewCode, ""))
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Channels table
                    sqlString = "UPDATE CHANNELS SET fwdbusy=? WHERE (fwdbusy=?)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", If(NewCode, ""))
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Channels table
                    sqlString = "UPDATE CHANNELS SET fwdnoanswer=? WHERE (fwdnoanswer=?)"
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", If(NewCode, ""))
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update RelayGroupMems table
                    DBComm.Parameters.Clear()
                    ' With no new code the members are deleted rather than given an empty
                    ' DestCode. Parameters were cleared just above because each branch binds a
                    ' different number of values.
                    If (Len(NewCode) = 0) Then
                        'Older boxes do not support Relay Groups.  This should never happen for older boxes.
                        'This case can occur when transforming a 1-Way or 9x8 SNB to a Basic or Pro SNB.
                        'In such cases, the Relay Group Mappings should be deleted first before doing this step.
                        sqlString = "DELETE * FROM RELAYGROUPMEMS WHERE (DestCode=?)"
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    Else
                        sqlString = "UPDATE RELAYGROUPMEMS SET DestCode=? WHERE (DestCode=?)"
                        DBComm.Parameters.AddWithValue("?", NewCode)
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    End If
                    DBComm.CommandText = sqlString
                    NumRecs = DBComm.ExecuteNonQuery()
                    ' Relay group changes reach boxes through SetUpdateRequiredForRelayGroups
                    ' rather than a MacNum subquery. If that call fails, the remaining steps still
                    ' run but the method returns False.
                    If (NumRecs > 0) Then
                        AnyChanged = True
                        If Not SetUpdateRequiredForRelayGroups() Then ErrFlag = False    'Apply to all boxes with specified state
                    End If

                    'Update Boxes table based on Relays848 table changes
                    sqlString = "UPDATE BOXES AS B " & _
                        "SET B.UpdateRequired=True " & _
                        "WHERE " & StateCondition & " AND " & _
                            "(B.MacNum IN (SELECT R.MacNum FROM RELAYS848 AS R WHERE (R.FollowCode=?)))"
                    ' The flag runs before RELAYS848 is rewritten so that the subquery still sees
                    ' rows with FollowCode equal to OldCode.
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Relays848 table
                    DBComm.Parameters.Clear()
                    If (Len(NewCode) = 0) Then
                        ' With no new code the relay stops following: FollowCode becomes the
                        ' literal 'OFF' and FollowRelay becomes 0, not an empty string.
                        sqlString = "UPDATE RELAYS848 SET FollowCode='OFF', FollowRelay=0 WHERE (FollowCode=?)"
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    Else
                        sqlString = "UPDATE RELAYS848 SET FollowCode=? WHERE (FollowCode=?)"
                        DBComm.Parameters.AddWithValue("?", NewCode)
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    End If
                    DBComm.CommandText = sqlString
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Boxes table based on Inputs848 table changes
                    sqlString = "UPDATE BOXES AS B " & _
                        "SET B.UpdateRequired=True " & _
                        "WHERE " & StateCondition & " AND " & _
                            "(B.MacNum IN (SELECT I.MacNum FROM INPUTS848 AS I WHERE (I.DestCode=?) AND (I.DestGroup=False)))"
                    ' The flag runs before INPUTS848 is rewritten so that the subquery still sees
                    ' rows with DestCode equal to OldCode.
                    DBComm.CommandText = sqlString
                    DBComm.Parameters.Clear()
                    DBComm.Parameters.AddWithValue("?", OldCode)
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Inputs848 table
                    DBComm.Parameters.Clear()
                    ' Only direct destinations (DestGroup=False) are touched. Inputs aimed at a
                    ' relay group are handled by SyncAfterRelayGroupChange. Clearing also resets
                    ' DestRelay to 0.
                    If (Len(NewCode) = 0) Then
                        sqlString = "UPDATE INPUTS848 SET DestCode='', DestRelay=0, DestGroup=False WHERE (DestCode=?) AND (DestGroup=False)"
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    Else
                        sqlString = "UPDATE INPUTS848 SET DestCode=? WHERE (DestCode=?) AND (DestGroup=False)"
                        DBComm.Parameters.AddWithValue("?", NewCode)
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    End If
                    DBComm.CommandText = sqlString
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    DBComm.Dispose()
                    DBComm = Nothing
                End If
            End If

            SyncAfterChannelChange = ErrFlag
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SyncAfterChannelChange = False
        End Try

    End Function

    Public Function SyncAfterRelayGroupChange(ByVal RemoveAll As Boolean, ByVal OldCode As String, ByVal NewCode As String, ByRef AnyChanged As Boolean) As Boolean
        Dim DBComm As OleDbCommand
        Dim NumRecs As Integer
        Dim sqlString, StateCondition As String
        Dim ErrFlag As Boolean

        Try
            'Call this function after making changes in the Relay Groups logical form if and 
            'only if auto-dest codes, forwarding codes, relay group mappings, etc. may 
            'have changed for any boxes.  This function assumes that the Relay Groups records 
            'have been changed to contain the Old and New values (if not deleted), and it changes 
            'all related records to the New value (or empty if the Relay Group was deleted).
            '
            'For example, if an existing auto-dest code of 131 was changed to 71 in at least 
            'one Relay Group record, then we need to change all records with 131 in either auto-dest,
            'fwd-nan, or fwd-busy fields to 71.  Also of we assign a relay group to a relay in a Basic
            'or Pro box, then we need to find all other records with that relay group assigned, and
            'delete that group code in those other records.  UCLogic will generate a new config file
            'to the Box based on the new values in the database.
            '
            'We need to be mindful of the boxes that are in an updateable scan state, and
            'we only make changes to records of boxes with an updateable scan state.  We 
            'flag all of these boxes to update.  If a box is not updateable, then any records 
            'of this box should not be changed regardless of whether or not the update might 
            'be successful.  Once the update is successful, then the box will be resynchronized
            'at that time, and the above process will be repeated for that box.  In this way,
            'the database is always kept in sync with both the Viper boxes, and the config files
            'that are generated to be sent to the boxes.
            '
            'Hence:
            '  (1) If something changes in the database that affects the sending of Viper commands to
            '      the Boxes, make the change to the database, set the Update Required flag for
            '      all affected boxes, and ALWAYS call the UCLogic function to send the changed commands
            '      to the Boxes.
            '
            '  (2) Everytime UCLogic constructs and sends commands to all Boxes, it NEVER sends ANY 
            '      changes to a Box unless the Update Required flag is set for that Box.  The 
            '      Update Required flag for a Box is ALWAYS cleared when an update is successfully
            '      sent to a Box, REGARDLESS of whether or not there were any changes to send.
            '      (note: UCLogic will try to get the Box into an updateable scan state before
            '      attempting to update the Box.)
            '
            '  (3) When a box is resynchronized, the UCLogic function is temporarily
            '      switched to a special "resync" mode, in which commands may be constructed 
            '      for the entire box and returned OR changes may be made to the Box as needed,
            '      and the Update Required flag is always cleared.  Note if the UCLogic 
            '      function is operating in "resync" mode, it does not need to write to the 
            '      Update log since the Update Required flag is always cleared, so only the
            '      commands of a "true" update that actually send changes to a Box are logged.  
            '      This is consistent with (2) above in that the log contains every update sent to the Box.

            'Changes to the BOXES table always will have the UpdateRequired flag to True.

            'First determine what scan states are considered updateable for when we set 
            'the Update Required flag to true.
            '
            'Cases where AnyChanged may be set to False are not error conditions; it just indicates 
            'that no changes were found in the database for the specified criteria.

            ErrFlag = True
            AnyChanged = False
            ' RemoveAll works even with an empty OldCode. With RemoveAll set, OldCode and NewCode
            ' are ignored and every group destination is cleared.
            If (Len(OldCode) > 0) Or RemoveAll Then
                StateCondition = BuildStateCondition("B.ScanState", StateConditionTypes.StateForUpdate)
                If (Len(StateCondition) = 0) Then
                    ErrFlag = False
                Else
                    DBComm = New OleDbCommand
                    DBComm.Connection = dbConn

                    'Update Boxes table based on Pro Inputs table changes
                    DBComm.Parameters.Clear()
                    ' The flag runs before INPUTS848 is rewritten because its subquery matches
                    ' rows that still hold OldCode with DestGroup=True.
                    sqlString = "UPDATE BOXES AS B " & _
                        "SET B.UpdateRequired=True " & _
                        "WHERE " & StateCondition & " AND " & _
                            "(B.MacNum IN (SELECT I.MacNum FROM INPUTS848 AS I WHERE (I.DestGroup=True)"
                    ' The parameter is added only when its "?" is appended, keeping the counts
                    ' equal. With RemoveAll, every box holding any group destination is flagged.
                    If (Not RemoveAll) Then
                        sqlString = sqlString & " AND (I.DestCode=?)"
                        DBComm.Parameters.AddWithValue("?", OldCode)
                    End If
                    sqlString = sqlString & "))"
                    DBComm.CommandText = sqlString
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    'Update Inputs848 table
                    DBComm.Parameters.Clear()
                    If (RemoveAll) Then
                        ' Clearing an input also resets DestRelay to 0 and DestGroup to False, so
                        ' it no longer counts as a group destination.
                        sqlString = "UPDATE INPUTS848 SET DestCode='', DestRelay=0, DestGroup=False WHERE (DestGroup=True)"
                    Else
                        If (Len(NewCode) = 0) Then
                            sqlString = "UPDATE INPUTS848 SET DestCode='', DestRelay=0, DestGroup=False WHERE (DestGroup=True) AND (DestCode=?)"
                            DBComm.Parameters.AddWithValue("?", OldCode)
                        Else
                            sqlString = "UPDATE INPUTS848 SET DestCode=? WHERE (DestGroup=True) AND (DestCode=?)"
                            DBComm.Parameters.AddWithValue("?", NewCode)
                            DBComm.Parameters.AddWithValue("?", OldCode)
                        End If
                    End If
                    DBComm.CommandText = sqlString
                    NumRecs = DBComm.ExecuteNonQuery()
                    If (NumRecs > 0) Then AnyChanged = True

                    DBComm.Dispose()
                    DBComm = Nothing
                End If
            End If

            SyncAfterRelayGroupChange = ErrFlag
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SyncAfterRelayGroupChange = False
        End Try

    End Function

    Public Function SynchronizeData() As Boolean
        Dim SomeFailure, OK As Boolean

        Try
            SomeFailure = False

            'Sync Relay Group Mappings
            OK = SyncGroups()
            ' Each sync step runs even if an earlier one fails, and the result is False if any of
            ' them failed.
            If (Not OK) Then SomeFailure = True

            'Sync CID/Ringing relays in the Voice table
            'This must occur AFTER sync of Relay Group Mappings in case any CID/ringing relays
            'are assigned to Relay Groups.
            OK = SyncCIDRinging()
            If (Not OK) Then SomeFailure = True

            'Sync Dial Codes (Pro boxes, V2.70+ firmware)
            'This allows Code Translations, Feature Activation Codes, and POTS Auto-Dest
            'to co-exist on Analog Relays 3-22, while also enabling UCLogic to keep them in sync (Relays 1-2 handle POTS Auto-Dest only).
            OK = SyncCodeTrans()
            If (Not OK) Then SomeFailure = True

            SynchronizeData = (Not SomeFailure)
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SynchronizeData = False
        End Try

    End Function

End Class
