' Reads and writes network options, relay records, VIP848 relay records and relay groups through
' the class-wide OleDb connection dbConn. Inserts build rows in a DataSet and send them with an
' OleDbCommandBuilder, reads fill a DataSet through OleDbDataAdapter, and updates and deletes run
' an OleDbCommand and check the rows-affected count. Each method catches any exception, writes it
' to ErrorLog and reports failure as False, or zero for the group count, instead of throwing. The
' ExecuteNonQuery and ExecuteScalar paths need dbConn already open, while Fill and Update open and
' close a closed connection themselves. OleDb binds ? placeholders by position in the order
' parameters are added, not by name.
Imports System.Data.OleDb

Partial Public Class clsDataAccess : Implements IDisposable

#Region "FIELDS"

    ' active connection object

#End Region

#Region "NET METHODS"

    ''' <summary>
    ''' Writes the option columns with no WHERE clause, so every row of NETOPTIONS takes the same
    ''' values; the result is True when at least one row was affected, so an empty table gives
    ''' False.
    ''' </summary>
    Public Function UpdateNetOptions(ByVal NetRec As DataItems.dbNetOption) As Boolean
        Try
            UpdateNetOptions = False
            Dim Cmd As OleDbCommand
            Dim Sql As String
            Dim NumRows As Integer
            ' Numeric options go in through CStr with no quotes; only ControlAddress is quoted,
            ' after passing through FixString.
            Sql = "UPDATE NETOPTIONS SET " & _
                "NetworkPort=" & CStr(NetRec.NetworkPort) & _
                ", ControlAddress='" & FixString(NetRec.ControlAddress) & _
                "', TTL=" & CStr(NetRec.TTL) & _
                ", MulticastScan=" & CStr(NetRec.MulticastScan) & _
                ", MaxThreads=" & CStr(NetRec.MaxThreads) & _
                ", FTPMode=" & CStr(NetRec.FTPMode)
            Cmd = New OleDbCommand(Sql, dbConn)
            NumRows = Cmd.ExecuteNonQuery()
            If NumRows > 0 Then
                UpdateNetOptions = True
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

#End Region

#Region "RELAY METHODS"

    ''' <summary>
    ''' Inserts every record in the array into RELAYS in one adapter update and returns True once
    ''' the update finishes.
    ''' </summary>
    Public Function AddRelays(ByVal RelayRecs() As DataItems.dbRelay) As Boolean
        Try
            ' A Nothing or empty array counts as success and never touches the database.
            If RelayRecs Is Nothing Then
                Return True
            End If
            If RelayRecs.Length = 0 Then Return True
            Dim Sql As String
            Dim TableName As String
            Dim i As Integer
            Dim Adapt As OleDbDataAdapter
            Dim Build As OleDbCommandBuilder
            Dim Row As DataRow
            Dim Ds As DataSet
            Dim RelRec As DataItems.dbRelay
            TableName = "RELAYS"
            ' WHERE 1=2 matches no row, so the adapter gives the RELAYS column layout with an
            ' empty table to append the new rows to.
            Sql = "SELECT * FROM RELAYS WHERE 1=2"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            ' FillSchema runs before Fill so the table has the source column types and key, and
            ' NewRow produces rows that match the database columns.
            Adapt.FillSchema(Ds, SchemaType.Source, TableName)
            Adapt.Fill(Ds, TableName)
            For i = 0 To RelayRecs.Length - 1
                RelRec = RelayRecs(i)
                Row = Ds.Tables(TableName).NewRow()
                Row.Item("MacNum") = RelRec.MacNum
                Row.Item("RelayNum") = RelRec.RelayNum
                Row.Item("channel") = RelRec.Channel
                Row.Item("type") = RelRec.RelayType
                Row.Item("function") = RelRec.RelayFunction
                ' Rows.Add leaves each row in the Added state, which is what Update turns into an
                ' INSERT.
                Ds.Tables(TableName).Rows.Add(Row)
            Next
            ' update the database
            Build = New OleDbCommandBuilder(Adapt)
            ' The builder derives the INSERT from the SELECT text, and Update runs it once per
            ' added row; no transaction is opened here, so if a later row fails, rows already
            ' inserted stay in the table.
            Adapt.InsertCommand = Build.GetInsertCommand()
            Adapt.Update(Ds, TableName)
            Ds.AcceptChanges()
            ' all done
            AddRelays = True
            Build.Dispose()
            Ds.Dispose()
            Adapt.Dispose()
            Build = Nothing
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up one relay by unit and relay number and copies the first matching row into RelayRec;
    ''' when nothing matches, RelayRec is left as the caller passed it and the result is False, the
    ''' same as on an error.
    ''' </summary>
    Public Function GetRelay(ByRef RelayRec As DataItems.dbRelay, ByVal MacNum As String, ByVal RelayNum As Integer) As Boolean
        Try
            Dim Sql As String
            Dim TableName As String
            Dim Adapt As OleDbDataAdapter
            Dim Row As DataRow
            Dim Ds As DataSet
            GetRelay = False
            TableName = "RELAYS"
            Sql = "SELECT * FROM RELAYS " & _
                "WHERE (MacNum='" & FixString(MacNum) & "') AND " & _
                "(RelayNum=" & CStr(RelayNum) & ")"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.Fill(Ds, TableName)
            If Ds.Tables(TableName).Rows.Count > 0 Then
                Row = Ds.Tables(TableName).Rows(0)
                ' The record is created before the conversions, so if a column holds DBNull the
                ' CType throws, the catch logs it, and the caller gets False with a partly filled
                ' record.
                RelayRec = New DataItems.dbRelay()
                RelayRec.MacNum = CType(Row.Item("MacNum"), String)
                RelayRec.RelayNum = CType(Row.Item("RelayNum"), Integer)
                RelayRec.Channel = CType(Row.Item("channel"), Integer)
                RelayRec.RelayType = CType(Row.Item("type"), Integer)
                RelayRec.RelayFunction = CType(Row.Item("function"), Integer)
                GetRelay = True
            End If
            Ds.Dispose()
            Adapt.Dispose()
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Writes only channel and function; MacNum and RelayNum pick the row and type is never changed
    ''' here. True only when exactly one row was affected, so no match gives False.
    ''' </summary>
    Public Function UpdateRelay(ByVal RelayRec As DataItems.dbRelay) As Boolean
        Try
            UpdateRelay = False
            Dim Cmd As OleDbCommand
            Dim Sql As String
            Dim NumRows As Integer
            Sql = "UPDATE RELAYS SET " & _
                "channel=" & CStr(RelayRec.Channel) & ", " & _
                "function=" & CStr(RelayRec.RelayFunction) & " " & _
                "WHERE (MacNum='" & FixString(RelayRec.MacNum) & "') AND " & _
                "(RelayNum=" & CStr(RelayRec.RelayNum) & ")"
            Cmd = New OleDbCommand(Sql, dbConn)
            NumRows = Cmd.ExecuteNonQuery()
            If NumRows = 1 Then
                UpdateRelay = True
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

#End Region

#Region "VIP848 RELAY METHODS"

    ''' <summary>
    ''' Same insert pattern as AddRelays, against RELAYS848 with the description, default state,
    ''' follow and monitor columns.
    ''' </summary>
    Public Function AddRelays848(ByVal RelayRecs() As DataItems.dbRelay848) As Boolean
        Try
            If RelayRecs Is Nothing Then
                Return True
            End If
            If RelayRecs.Length = 0 Then Return True
            Dim Sql As String
            Dim TableName As String
            Dim i As Integer
            Dim Adapt As OleDbDataAdapter
            Dim Build As OleDbCommandBuilder
            Dim Row As DataRow
            Dim Ds As DataSet
            Dim RelRec As DataItems.dbRelay848
            TableName = "RELAYS848"
            ' No row matches, so only the RELAYS848 layout is loaded and the table starts empty.
            Sql = "SELECT * FROM RELAYS848 WHERE 1=2"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.FillSchema(Ds, SchemaType.Source, TableName)
            Adapt.Fill(Ds, TableName)
            For i = 0 To RelayRecs.Length - 1
                RelRec = RelayRecs(i)
                Row = Ds.Tables(TableName).NewRow()
                Row.Item("MacNum") = RelRec.MacNum
                Row.Item("RelayNum") = RelRec.RelayNum
                Row.Item("Description") = RelRec.Description
                Row.Item("DefState") = RelRec.DefState
                Row.Item("FollowCode") = RelRec.FollowCode
                Row.Item("FollowRelay") = RelRec.FollowRelay
                Row.Item("MonitorInterval") = RelRec.MonitorInterval
                Ds.Tables(TableName).Rows.Add(Row)
            Next
            ' update the database
            Build = New OleDbCommandBuilder(Adapt)
            ' One INSERT per added row, with no transaction around them, as in AddRelays.
            Adapt.InsertCommand = Build.GetInsertCommand()
            Adapt.Update(Ds, TableName)
            Ds.AcceptChanges()
            ' all done
            AddRelays848 = True
            Build.Dispose()
            Ds.Dispose()
            Adapt.Dispose()
            Build = Nothing
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads every VIP848 relay of one unit into a Hashtable keyed by relay number.
    ''' </summary>
    Public Function GetAllRelays848(ByRef RelaysHT As Collections.Hashtable, ByVal MacNum As String) As Boolean
        Try
            Dim Sql As String
            Dim TableName As String
            Dim Adapt As OleDbDataAdapter
            Dim Row As DataRow
            Dim Ds As DataSet
            Dim i, NumRecs As Integer
            Dim RelRec As DataItems.dbRelay848
            Dim RelayNum As Integer
            GetAllRelays848 = False
            ' RelaysHT is replaced before the query runs, so on error the caller gets a new table
            ' rather than the one it passed in, holding any rows added before the failure.
            RelaysHT = New Collections.Hashtable()
            TableName = "RELAYS848"
            ' ORDER BY fixes the order rows are read, but a Hashtable does not keep insertion
            ' order, so callers must sort the keys themselves.
            Sql = "SELECT * FROM RELAYS848 " & _
                "WHERE (MacNum='" & FixString(MacNum) & "') " & _
                "ORDER BY RelayNum"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.Fill(Ds, TableName)
            NumRecs = Ds.Tables(TableName).Rows.Count
            ' No relays for the unit is a success with an empty table.
            If NumRecs = 0 Then
                GetAllRelays848 = True
            Else
                For i = 0 To NumRecs - 1
                    Row = Ds.Tables(TableName).Rows(i)
                    RelRec = New DataItems.dbRelay848()
                    RelayNum = CType(Row.Item("RelayNum"), Integer)
                    RelRec.MacNum = CType(Row.Item("MacNum"), String)
                    RelRec.RelayNum = RelayNum
                    RelRec.Description = CType(Row.Item("Description"), String)
                    RelRec.DefState = CType(Row.Item("DefState"), String)
                    RelRec.FollowCode = CType(Row.Item("FollowCode"), String)
                    RelRec.FollowRelay = CType(Row.Item("FollowRelay"), Integer)
                    RelRec.MonitorInterval = CType(Row.Item("MonitorInterval"), Integer)
                    ' Hashtable.Add throws on a duplicate key, so two rows with the same RelayNum
                    ' for this MacNum end in the catch, a logged error and a False result.
                    RelaysHT.Add(RelayNum, RelRec)
                Next
                GetAllRelays848 = True
            End If
            Ds.Dispose()
            Adapt.Dispose()
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns every VIP848 relay across all units, each tagged with the dial code of its unit, and
    ''' sets NumRecs to the array length.
    ''' </summary>
    Public Function GetAllRelays848Ext(ByRef RelayRecs() As DataItems.dbRelay848Ext, ByRef NumRecs As Integer) As Boolean
        Try
            Dim Sql As String
            Dim TableName As String
            Dim Adapt As OleDbDataAdapter
            Dim Row As DataRow
            Dim Ds As DataSet
            Dim i As Integer
            GetAllRelays848Ext = False
            TableName = "RELAYS848"
            ' The join pairs each relay with the CHANNELS row of the same MacNum whose Channel is
            ' 0; a unit with no such row contributes no relays, and a unit with two such rows
            ' lists each relay twice. Sorting is by dial code, then relay number, then
            ' description.
            Sql = "SELECT R.*, C.dialcode " & _
                "FROM RELAYS848 AS R INNER JOIN CHANNELS AS C ON R.MacNum=C.MacNum " & _
                "WHERE (C.Channel=0) " & _
                "ORDER BY C.dialcode, R.RelayNum, R.Description"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.Fill(Ds, TableName)
            NumRecs = Ds.Tables(TableName).Rows.Count
            ' An empty result is a success with RelayRecs Nothing and NumRecs 0.
            If NumRecs = 0 Then
                RelayRecs = Nothing
                GetAllRelays848Ext = True
            Else
                ReDim RelayRecs(NumRecs - 1)
                For i = 0 To NumRecs - 1
                    Row = Ds.Tables(TableName).Rows(i)
                    RelayRecs(i) = New DataItems.dbRelay848Ext
                    RelayRecs(i).MacNum = CType(Row.Item("MacNum"), String)
                    RelayRecs(i).RelayNum = CType(Row.Item("RelayNum"), Integer)
                    RelayRecs(i).Description = CType(Row.Item("Description"), String)
                    RelayRecs(i).ParentCode = CType(Row.Item("dialcode"), String)
                Next
                GetAllRelays848Ext = True
            End If
            Ds.Dispose()
            Adapt.Dispose()
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' Finally runs on both paths but only clears the outputs when the function did not
            ' succeed, so a caller never sees a half-built array with a nonzero count.
            If Not GetAllRelays848Ext Then
                RelayRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as GetRelay but against RELAYS848; RelayRec is untouched when no row matches,
    ''' and a DBNull column ends in the catch with a partly filled record.
    ''' </summary>
    Public Function GetRelay848(ByRef RelayRec As DataItems.dbRelay848, ByVal MacNum As String, ByVal RelayNum As Integer) As Boolean
        Try
            Dim Sql As String
            Dim TableName As String
            Dim Adapt As OleDbDataAdapter
            Dim Row As DataRow
            Dim Ds As DataSet
            GetRelay848 = False
            TableName = "RELAYS848"
            Sql = "SELECT * FROM RELAYS848 " & _
                "WHERE (MacNum='" & FixString(MacNum) & "') AND " & _
                "(RelayNum=" & CStr(RelayNum) & ")"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.Fill(Ds, TableName)
            If Ds.Tables(TableName).Rows.Count > 0 Then
                Row = Ds.Tables(TableName).Rows(0)
                RelayRec = New DataItems.dbRelay848()
                RelayRec.MacNum = CType(Row.Item("MacNum"), String)
                RelayRec.RelayNum = CType(Row.Item("RelayNum"), Integer)
                RelayRec.Description = CType(Row.Item("Description"), String)
                RelayRec.DefState = CType(Row.Item("DefState"), String)
                RelayRec.FollowCode = CType(Row.Item("FollowCode"), String)
                RelayRec.FollowRelay = CType(Row.Item("FollowRelay"), Integer)
                RelayRec.MonitorInterval = CType(Row.Item("MonitorInterval"), Integer)
                GetRelay848 = True
            End If
            Ds.Dispose()
            Adapt.Dispose()
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Writes all editable VIP848 fields for one relay; True only when exactly one row changed.
    ''' </summary>
    Public Function UpdateRelay848(ByVal RelayRec As DataItems.dbRelay848) As Boolean
        Try
            UpdateRelay848 = False
            Dim Cmd As OleDbCommand
            Dim Sql As String
            Dim NumRows As Integer
            Sql = "UPDATE RELAYS848 SET " & _
                "Description='" & FixString(RelayRec.Description) & "', " & _
                "DefState=?, " & _
                "FollowCode=?, " & _
                "FollowRelay=" & CStr(RelayRec.FollowRelay) & ", " & _
                "MonitorInterval=" & CStr(RelayRec.MonitorInterval) & " " & _
                "WHERE (MacNum='" & FixString(RelayRec.MacNum) & "') AND " & _
                "(RelayNum=" & CStr(RelayRec.RelayNum) & ")"
            Cmd = New OleDbCommand(Sql, dbConn)
            ' These two AddWithValue calls must stay in this order because DefState's ? comes
            ' before FollowCode's in the SQL; a Nothing value is sent as an empty string.
            Cmd.Parameters.AddWithValue("DefState", If(RelayRec.DefState, String.Empty))
            Cmd.Parameters.AddWithValue("FollowCode", If(RelayRec.FollowCode, String.Empty))
            NumRows = Cmd.ExecuteNonQuery()
            If NumRows = 1 Then
                UpdateRelay848 = True
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

#End Region

#Region "VIP848 GROUP METHODS"

    ''' <summary>
    ''' Inserts one group row; True only when exactly one row was inserted.
    ''' </summary>
    Public Function AddRelayGroup(ByVal GroupRec As DataItems.dbRelayGroup) As Boolean
        Try
            AddRelayGroup = False
            Dim Cmd As OleDbCommand
            Dim Sql As String
            Dim NumRows As Integer
            Sql = "INSERT INTO RELAYGROUP ([DialCode], [GroupName]) " & _
                "VALUES (?, '" & FixString(GroupRec.GroupName) & "')"
            Cmd = New OleDbCommand(Sql, dbConn)
            ' DialCode is the only ? in the statement, and a Nothing code is stored as an empty
            ' string.
            Cmd.Parameters.AddWithValue("DialCode", If(GroupRec.DialCode, String.Empty))
            NumRows = Cmd.ExecuteNonQuery()
            If NumRows = 1 Then
                AddRelayGroup = True
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Clears RELAYGROUPENTRY, RELAYGROUPMEMS and RELAYGROUP in that order and returns True when
    ''' all three deletes run, even if the tables were already empty.
    ''' </summary>
    Public Function DeleteAllRelayGroups(ByRef AnyRemoved As Boolean) As Boolean
        Try
            AnyRemoved = False
            Dim Sql As String
            Dim Command As OleDbCommand
            Dim NumRows As Integer
            ' delete the group and then any conflicts that might be
            ' attached to the group and then any group members attached
            ' to the group.
            Command = New OleDbCommand()
            Command.Connection = dbConn
            Sql = "DELETE * FROM RELAYGROUPENTRY"
            Command.CommandText = Sql
            NumRows = Command.ExecuteNonQuery()
            Sql = "DELETE * FROM RELAYGROUPMEMS"
            Command.CommandText = Sql
            ' NumRows from the RELAYGROUPENTRY delete is overwritten here, so AnyRemoved reflects
            ' only member and group rows.
            NumRows = Command.ExecuteNonQuery()
            If NumRows > 0 Then AnyRemoved = True
            Sql = "DELETE * FROM RELAYGROUP"
            Command.CommandText = Sql
            NumRows = Command.ExecuteNonQuery()
            If NumRows > 0 Then AnyRemoved = True
            Command.Dispose()
            Command = Nothing
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes one group's rows from RELAYGROUPENTRY, RELAYGROUPMEMS and RELAYGROUP in that order;
    ''' True means all three deletes ran, not that the group existed, and AnyRemoved tells whether
    ''' member or group rows went.
    ''' </summary>
    Public Function DeleteRelayGroup(ByVal DialCode As String, ByRef AnyRemoved As Boolean) As Boolean
        Try
            AnyRemoved = False
            Dim Sql As String
            Dim Command As OleDbCommand
            Dim NumRows As Integer
            ' delete the group and then any conflicts that might be
            ' attached to the group and then any group members attached
            ' to the group.
            Command = New OleDbCommand()
            Command.Connection = dbConn
            ' The parameter is added once and stays in the collection while CommandText changes,
            ' so each of the three DELETE statements must keep exactly one ?.
            Command.Parameters.AddWithValue("DialCode", If(DialCode, String.Empty))
            Sql = "DELETE * FROM RELAYGROUPENTRY WHERE (DialCode=?)"
            Command.CommandText = Sql
            NumRows = Command.ExecuteNonQuery()
            Sql = "DELETE * FROM RELAYGROUPMEMS WHERE (DialCode=?)"
            Command.CommandText = Sql
            NumRows = Command.ExecuteNonQuery()
            If NumRows > 0 Then AnyRemoved = True
            Sql = "DELETE * FROM RELAYGROUP WHERE (DialCode=?)"
            Command.CommandText = Sql
            NumRows = Command.ExecuteNonQuery()
            If NumRows > 0 Then AnyRemoved = True
            Command.Dispose()
            Command = Nothing
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists every group ordered by dial code, each with its member and conflict counts, and sets
    ''' NumRecs to the array length.
    ''' </summary>
    Public Function GetAllRelayGroups(ByRef GroupRecs() As DataItems.dbRelayGroup, ByRef NumRecs As Integer) As Boolean
        Try
            Dim Sql As String
            Dim TableName As String
            Dim Adapt As OleDbDataAdapter
            Dim Row As DataRow
            Dim Ds As DataSet
            Dim i As Integer
            GetAllRelayGroups = False
            TableName = "RELAYGROUP"
            ' The correlated subqueries count rows per group, so a group with 3 RELAYGROUPMEMS
            ' rows and no RELAYGROUPENTRY rows gets NumMembers 3 and NumConflicts 0.
            Sql = "SELECT R.*, " & _
                "(SELECT COUNT(*) FROM RELAYGROUPENTRY AS E WHERE (E.DialCode=R.DialCode)) AS NumConflicts, " & _
                "(SELECT COUNT(*) FROM RELAYGROUPMEMS AS M WHERE (M.DialCode=R.DialCode)) AS NumMembers " & _
                "FROM RELAYGROUP AS R ORDER BY R.DialCode"
            Adapt = New OleDbDataAdapter(Sql, dbConn)
            Ds = New DataSet()
            Adapt.Fill(Ds, TableName)
            NumRecs = Ds.Tables(TableName).Rows.Count
            ' No groups is a success with GroupRecs Nothing and NumRecs 0.
            If NumRecs = 0 Then
                GroupRecs = Nothing
                GetAllRelayGroups = True
            Else
                ReDim GroupRecs(NumRecs - 1)
                For i = 0 To NumRecs - 1
                    Row = Ds.Tables(TableName).Rows(i)
                    GroupRecs(i) = New DataItems.dbRelayGroup()
                    GroupRecs(i).DialCode = CType(Row.Item("DialCode"), String)
                    GroupRecs(i).GroupName = CType(Row.Item("GroupName"), String)
                    GroupRecs(i).NumMembers = CType(Row.Item("NumMembers"), Integer)
                    GroupRecs(i).NumConflicts = CType(Row.Item("NumConflicts"), Integer)
                Next
                GetAllRelayGroups = True
            End If
            Ds.Dispose()
            Adapt.Dispose()
            Ds = Nothing
            Adapt = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' On failure the outputs are cleared so the caller never keeps a partial array with a
            ' nonzero count.
            If Not GetAllRelayGroups Then
                GroupRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of rows in RELAYGROUP; an empty table and a failed query both give 0.
    ''' </summary>
    Public Function GetNumRelayGroups() As Integer
        Try
            Dim Sql As String
            Dim Cmd As OleDbCommand
            GetNumRelayGroups = 0
            Sql = "SELECT COUNT(*) FROM RELAYGROUP"
            Cmd = New OleDbCommand(Sql, dbConn)
            ' ExecuteScalar returns the COUNT as a boxed number in the single result cell, and
            ' CType converts it to Integer.
            GetNumRelayGroups = CType(Cmd.ExecuteScalar(), Integer)
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Renames a group and sets its name, finding it by CurrentCode; only RELAYGROUP changes, so
    ''' RELAYGROUPENTRY and RELAYGROUPMEMS rows keyed by the old code are left as they are. True
    ''' only when exactly one row changed.
    ''' </summary>
    Public Function UpdateRelayGroup(ByVal CurrentCode As String, ByVal GroupRec As DataItems.dbRelayGroup) As Boolean
        Try
            UpdateRelayGroup = False
            Dim Cmd As OleDbCommand
            Dim Sql As String
            Dim NumRows As Integer
            Sql = "UPDATE RELAYGROUP SET " & _
                "DialCode=?, " & _
                "GroupName='" & FixString(GroupRec.GroupName) & "' " & _
                "WHERE (DialCode=?)"
            Cmd = New OleDbCommand(Sql, dbConn)
            ' The new code must be added before the current code because the SET clause's ? comes
            ' before the WHERE clause's; swapping them would look up the new code and write the
            ' old one.
            Cmd.Parameters.AddWithValue("NewDialCode", If(GroupRec.DialCode, String.Empty))
            Cmd.Parameters.AddWithValue("CurrentCode", If(CurrentCode, String.Empty))
            NumRows = Cmd.ExecuteNonQuery()
            If NumRows = 1 Then
                UpdateRelayGroup = True
            End If
            Cmd.Dispose()
            Cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

#End Region

End Class
