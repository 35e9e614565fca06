' Stores and reads box records in the BOXES table through the class's shared OleDb connection
' dbConn, which these methods use as given and never open or close. Each box is found by its
' MacNum text, and dbBox carries one box's fields in and out: AddBox inserts one, AddEditBoxes
' merges a Hashtable of them in one adapter update, and GetBox reads one back. The yes/no checks
' run SELECT COUNT(*) or a single-value select and test the result, some with WHERE clauses built
' by BuildStateCondition or BuildDevCondition. The delete methods call the matching Remove...Data
' routine after the table delete. Every method catches its exceptions, logs them through
' ErrorLog.WriteException and returns a Boolean result instead of throwing.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VIP102Tool.DataItems

Partial Public Class clsDataAccess
    Implements IDisposable

    '******************************************************************************

#Region "public functions"

    '******************************************************************************
    'Adds a new box record to the Boxes table.
    'Do not call with an existing box.
    '******************************************************************************
    Public Function AddBox(ByVal BoxRec As dbBox) As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim ok As Boolean = False
        Dim sql As String

        Try

            ' Text fields go through FixString and are wrapped in single quotes, while numeric and
            ' Boolean fields are inserted bare through CStr, so Booleans become True or False
            ' literals; the column list and VALUES list must stay in the same order, with 21
            ' entries each.
            sql = "INSERT INTO BOXES " _
                & "([MacNum], [IPAddress], [BoxName], [Model], [DevType], [Channels], [Inputs], [Relays], [SoftwareMajor], " _
                & "[SoftwareMinor], [ToolVersMajor], [ToolVersMinor], [ScanState], [UpdateRequired], [ResetRequired], " _
                & "[lastupdatename], [lastupdatetime], [loglevel], [dialcodelength], [boxtimezone], [StartupRev]) " _
                & "VALUES ('" _
                & FixString(BoxRec.MacNum) & "', '" _
                & FixString(BoxRec.IPAddr) & "', '" _
                & FixString(BoxRec.BoxName) & "', '" _
                & FixString(BoxRec.Model) & "', " _
                & CStr(BoxRec.DevType) & ", " _
                & CStr(BoxRec.Channels) & ", " _
                & CStr(BoxRec.Inputs) & ", " _
                & CStr(BoxRec.Relays) & ", " _
                & CStr(BoxRec.SoftwareMajor) & ", " _
                & CStr(BoxRec.SoftwareMinor) & ", " _
                & CStr(BoxRec.ToolVersMajor) & ", " _
                & CStr(BoxRec.ToolVersMinor) & ", " _
                & CStr(BoxRec.ScanState) & ", " _
                & CStr(BoxRec.UpdateRequired) & ", " _
                & CStr(BoxRec.ResetRequired) & ", '" _
                & FixString(BoxRec.LastUpdateName) & "', '" _
                & FixString(BoxRec.LastUpdateTime) & "', " _
                & CStr(BoxRec.LogLevel) & ", " _
                & CStr(BoxRec.DialCodeLength) & ", " _
                & CStr(BoxRec.BoxTimeZone) & ", '" _
                & FixString(BoxRec.StartupRev) _
                & "')"

            cmd = New OleDbCommand(sql, dbConn)

            ' ExecuteNonQuery returns the rows affected, so a single-row insert is expected to
            ' give 1.
            cnt = cmd.ExecuteNonQuery()

            ' Any count other than exactly 1 leaves ok False; an insert the database rejects (for
            ' example a duplicate key) throws instead and reaches the Catch.
            If cnt = 1 Then
                ok = True
            End If

            cmd.Dispose()
            cmd = Nothing

            Return ok

        Catch ex As Exception
            ' The command is not disposed on this path; the method only logs and reports False.
            Call ErrorLog.WriteException(ex)
            Return ok
        End Try
    End Function

    '******************************************************************************
    'Add or edit box records from the hash table to the BOXES table.
    '******************************************************************************
    Public Function AddEditBoxes(ByVal BoxHT As Hashtable) As Boolean
        Const TName As String = "BOXES"
        Dim DA As OleDbDataAdapter
        Dim DSet As DataSet
        Dim BoxRec As DataRow
        Dim Rows() As DataRow
        Dim DRE As System.Collections.IDictionaryEnumerator
        Dim DBox As dbBox
        Dim CB As OleDbCommandBuilder
        Dim Cmd As String
        Dim Crit As String
        Dim Exists As Boolean
        Dim MacNum As String
        Dim AllOK As Boolean = False

        Try

            ' An empty table of boxes needs no database work and counts as success.
            If BoxHT.Count = 0 Then
                AllOK = True
                Return AllOK
            End If

            ' The whole table is loaded so each box can be matched locally before a single batched
            ' update.
            Cmd = "SELECT * FROM BOXES"
            DA = New OleDbDataAdapter(Cmd, dbConn)

            DSet = New DataSet
            ' FillSchema brings the source's key information into the DataTable, which the command
            ' builder needs to generate an update command for existing rows.
            DA.FillSchema(DSet, Data.SchemaType.Source, TName)
            DA.Fill(DSet, TName)

            ' Only the Hashtable's values are used; its keys are ignored, and each value is
            ' late-bound to dbBox under Option Strict Off.
            DRE = BoxHT.GetEnumerator()
            Do While DRE.MoveNext
                Exists = False
                DBox = DRE.Value
                MacNum = DBox.MacNum
                ' DataTable.Select filter syntax, so MacNum goes through FixString before being
                ' quoted.
                Crit = "MacNum='" & FixString(MacNum) & "'"
                Rows = DSet.Tables(TName).Select(Crit)
                ' No match means a new row. Exists is set True here, so below it marks a row that
                ' still has to be added to the table, not one already present.
                If Rows.Length = 0 Then
                    Exists = True
                    BoxRec = DSet.Tables(TName).NewRow
                    BoxRec("MacNum") = DBox.MacNum
                Else
                    ' With more than one match only the first row is updated. If two values share
                    ' a MacNum, the second finds the row added for the first and its fields win.
                    BoxRec = Rows(0)
                End If

                ' All fields except MacNum are overwritten for both new and existing rows. Column
                ' names must match the BOXES schema, and the row indexer falls back to a
                ' case-insensitive lookup.
                BoxRec("IPAddress") = DBox.IPAddr
                BoxRec("BoxName") = DBox.BoxName
                BoxRec("Model") = DBox.Model
                BoxRec("DevType") = DBox.DevType
                BoxRec("Channels") = DBox.Channels
                BoxRec("Inputs") = DBox.Inputs
                BoxRec("Relays") = DBox.Relays
                BoxRec("SoftwareMajor") = DBox.SoftwareMajor
                BoxRec("SoftwareMinor") = DBox.SoftwareMinor
                BoxRec("ToolVersMajor") = DBox.ToolVersMajor
                BoxRec("ToolVersMinor") = DBox.ToolVersMinor
                BoxRec("ScanState") = DBox.ScanState
                BoxRec("UpdateRequired") = DBox.UpdateRequired
                BoxRec("ResetRequired") = DBox.ResetRequired
                BoxRec("lastupdatename") = DBox.LastUpdateName
                BoxRec("lastupdatetime") = DBox.LastUpdateTime
                BoxRec("loglevel") = DBox.LogLevel
                BoxRec("dialcodelength") = DBox.DialCodeLength
                BoxRec("boxtimezone") = DBox.BoxTimeZone
                BoxRec("StartupRev") = DBox.StartupRev

                ' A new row is added only after its fields are set, so it enters the table
                ' complete.
                If Exists Then
                    DSet.Tables(TName).Rows.Add(BoxRec)
                End If

            Loop

            ' The builder derives INSERT and UPDATE from the SELECT * command. No delete command
            ' is set, and none is needed because rows are never removed from this DataSet.
            CB = New OleDbCommandBuilder(DA)
            DA.InsertCommand = CB.GetInsertCommand()
            DA.UpdateCommand = CB.GetUpdateCommand()
            ' Update sends only the rows marked Added or Modified. For example, 3 boxes where 1 is
            ' new and 2 exist give one INSERT and two UPDATEs.
            DA.Update(DSet, TName)
            ' AcceptChanges resets the row states after the write; AllOK is True only if Update
            ' did not throw.
            DSet.AcceptChanges()
            AllOK = True

            CB.Dispose()
            DSet.Dispose()
            DA.Dispose()
            CB = Nothing
            DSet = Nothing
            DA = Nothing

            Return AllOK

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return AllOK
        End Try
    End Function

    '******************************************************************************
    'Returns true if any box require a reset, false if none.
    '******************************************************************************
    Public Function AnyBoxesRequireReset() As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim ok As Boolean = False
        Dim sql As String
        Dim condition As String

        Try
            ' The condition text comes from BuildStateCondition for the reset case; an empty
            ' result means no query is run and the answer stays False.
            condition = BuildStateCondition("ScanState", StateConditionTypes.StateForReset)
            If condition.Length > 0 Then
                ' The state condition is appended after AND, so it has to be a complete boolean
                ' expression on its own.
                sql = "SELECT COUNT(*) FROM BOXES WHERE (ResetRequired=True) AND " & condition
                cmd = New OleDbCommand(sql, dbConn)
                cnt = CInt(cmd.ExecuteScalar())
                If cnt > 0 Then ok = True
                cmd.Dispose()
                cmd = Nothing
            End If

            Return ok

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return ok
        End Try
    End Function

    '******************************************************************************
    'Returns true if any Loaded boxes require update, false if none.
    '******************************************************************************
    Public Function AnyBoxesRequireUpdate() As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim ok As Boolean = False
        Dim sql As String

        Try
            ' Only boxes in the Loaded scan state count. A box flagged for update in any other
            ' state does not make this True.
            sql = "SELECT COUNT(*) FROM BOXES WHERE (UpdateRequired=True) AND (ScanState=" & CStr(ScanStates.StateLoaded) & ")"
            cmd = New OleDbCommand(sql, dbConn)
            cnt = CInt(cmd.ExecuteScalar())
            If cnt > 0 Then ok = True
            cmd.Dispose()
            cmd = Nothing

            Return ok

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    '******************************************************************************
    'Returns True if there are any boxes of the specified DevType that are loaded.
    '******************************************************************************
    Public Function BoxesExistForDevCondition(ByVal CondType As DevConditionTypes) As Boolean
        Dim cmd As OleDbCommand
        Dim D As String
        Dim cnt As Integer
        Dim exists As Boolean = False
        Dim sql As String

        Try
            ' BuildDevCondition gives the DevType clause for the requested condition type; an
            ' empty string skips the query and returns False.
            D = BuildDevCondition("DevType", CondType)
            If D.Length > 0 Then
                ' The box must be Loaded and also match the device condition.
                sql = "SELECT COUNT(*) FROM BOXES WHERE (ScanState=" & CStr(ScanStates.StateLoaded) & ") AND " & D
                cmd = New OleDbCommand(sql, dbConn)
                cnt = CInt(cmd.ExecuteScalar())
                If cnt > 0 Then exists = True
                cmd.Dispose()
                cmd = Nothing
            End If

            Return exists

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return exists
        End Try
    End Function

    '******************************************************************************
    'Returns True if there are any boxes with the specified ScanState.
    '******************************************************************************
    Public Function BoxesExistForStateCondition(ByVal CondType As StateConditionTypes) As Boolean
        Dim cmd As OleDbCommand
        Dim S As String
        Dim cnt As Integer
        Dim exists As Boolean = False
        Dim sql As String

        Try
            ' Same pattern as the reset check, but the state condition alone forms the WHERE
            ' clause.
            S = BuildStateCondition("ScanState", CondType)
            If S.Length > 0 Then
                sql = "SELECT COUNT(*) FROM BOXES WHERE " & S
                cmd = New OleDbCommand(sql, dbConn)
                cnt = CInt(cmd.ExecuteScalar())
                If cnt > 0 Then exists = True
                cmd.Dispose()
                cmd = Nothing
            End If

            Return exists

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return exists
        End Try
    End Function

    '******************************************************************************
    'Returns True if there are any conflicting boxes with the same IP address.
    '******************************************************************************
    Public Function BoxesExistWithIPConflict(ByVal IPAddr As String) As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim exists As Boolean = False
        Dim sql As String

        Try
            ' The box only counts when it has this IP address and its ScanState is the IP-conflict
            ' state. Another box with the same address in a different state is not counted.
            sql = "SELECT COUNT(*) FROM BOXES WHERE (IPAddress='" & FixString(IPAddr) & "') AND (ScanState=" & CStr(ScanStates.StateIPConflict) & ")"
            cmd = New OleDbCommand(sql, dbConn)
            cnt = CInt(cmd.ExecuteScalar())
            If cnt > 0 Then exists = True
            cmd.Dispose()
            cmd = Nothing

            Return exists

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return exists
        End Try
    End Function

    '******************************************************************************
    'Returns true if the specified box exists in the database.
    '******************************************************************************
    Public Function BoxExists(ByVal MacNum As String) As Boolean
        Dim cmd As OleDbCommand
        Dim ER As String = ""
        Dim sql As String

        Try
            sql = "SELECT MacNum FROM BOXES WHERE (MacNum='" & FixString(MacNum) & "')"
            cmd = New OleDbCommand(sql, dbConn)
            ' ExecuteScalar returns Nothing when no row matches, and CStr of Nothing has length 0,
            ' so an absent box reads as False.
            ER = CStr(cmd.ExecuteScalar())
            cmd.Dispose()
            cmd = Nothing
            ' Any non-empty MacNum value means the box was found.
            If Len(ER) = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    '******************************************************************************
    'Returns true if the specified box requires an update.
    '******************************************************************************
    Public Function CanUpdateBox(ByVal MacNum As String) As Boolean
        Dim cmd As OleDbCommand
        Dim Exists As Boolean = False
        Dim ER As String
        Dim sql As String

        Try
            ' All three conditions must hold: matching MacNum, UpdateRequired set, and Loaded scan
            ' state. A known box in another state returns False.
            sql = "SELECT MacNum FROM BOXES WHERE (MacNum='" & FixString(MacNum) & "') AND (UpdateRequired=True) AND (ScanState=" & CStr(ScanStates.StateLoaded) & ")"
            cmd = New OleDbCommand(sql, dbConn)
            ' An empty result means no matching row, using the same Nothing-to-empty conversion as
            ' BoxExists.
            ER = CStr(cmd.ExecuteScalar())
            If Len(ER) > 0 Then Exists = True
            cmd.Dispose()
            cmd = Nothing

            Return Exists

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return Exists
        End Try
    End Function

    '******************************************************************************
    'ClearAllUpdateRequired
    '   Clears the UpdateRequired flag for all boxes.
    '******************************************************************************
    Public Function ClearAllUpdateRequired() As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim sql As String

        Try
            ' No WHERE clause, so every row is cleared whatever its state.
            sql = "UPDATE BOXES SET UpdateRequired=False"
            cmd = New OleDbCommand(sql, dbConn)
            cnt = cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            ' The affected count is not checked, so an empty table still returns True.
            Return True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    '******************************************************************************
    'Deletes all box records from the database.
    '******************************************************************************
    Public Function DeleteAllBoxes() As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim sql As String

        Try
            ' Removes every row. RemoveAllBoxData runs only after this statement succeeds, because
            ' a failure jumps to the Catch first.
            sql = "DELETE * FROM BOXES"
            cmd = New OleDbCommand(sql, dbConn)
            cnt = cmd.ExecuteNonQuery()
            ' Runs even when the table was already empty, since the count is not checked.
            RemoveAllBoxData()
            cmd.Dispose()
            cmd = Nothing
            Return True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    '******************************************************************************
    'Deletes all box records with the specified scanstate from the database.
    '******************************************************************************
    Public Function DeleteAllBoxesByState(ByVal ScanState As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim sql As String

        Try
            ' ScanState is an Integer, so it is inserted directly without quoting.
            sql = "DELETE * FROM BOXES WHERE ScanState=" & CStr(ScanState)
            cmd = New OleDbCommand(sql, dbConn)
            cnt = cmd.ExecuteNonQuery()
            ' RemoveAllUnloadedBoxData is called whatever state value was passed and however many
            ' rows were deleted.
            RemoveAllUnloadedBoxData()
            cmd.Dispose()
            cmd = Nothing
            Return True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    '******************************************************************************
    'Deletes a specific box from the database.
    '******************************************************************************
    Public Function DeleteBox(ByVal MacNum As String) As Boolean
        Dim cmd As OleDbCommand
        Dim cnt As Integer
        Dim ok As Boolean = False
        Dim sql As String

        Try
            sql = "DELETE * FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            cmd = New OleDbCommand(sql, dbConn)
            ' The count decides whether the box was actually present.
            cnt = cmd.ExecuteNonQuery()
            ' RemoveBoxData is called only when a row was deleted. An unknown MacNum returns False
            ' and leaves other data untouched.
            If cnt > 0 Then
                RemoveBoxData(MacNum)
                ok = True
            End If

            cmd.Dispose()
            cmd = Nothing

            Return ok

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return ok
        End Try
    End Function

    '******************************************************************************
    'Gets a hash table of all Mac/name pairs in the BOXES table.
    '******************************************************************************
    Public Function GetAllBoxNames(ByRef NamesHT As Hashtable) As Boolean
        Const TName As String = "BOXES"
        Dim DA As OleDbDataAdapter
        Dim DSet As DataSet
        Dim BoxRec As DataRow
        Dim BoxName As String
        Dim MacNum As String
        Dim cnt As Integer
        Dim A As Integer
        Dim sql As String
        Dim AllOK As Boolean = False

        Try
            ' The caller's reference is replaced with a new Hashtable before the query, so an
            ' earlier table passed in is not reused.
            NamesHT = New Hashtable

            ' Only the two needed columns are read; DA.Fill creates the BOXES table in the
            ' DataSet.
            sql = "SELECT MacNum, BoxName FROM BOXES"
            DA = New OleDbDataAdapter(sql, dbConn)
            DSet = New DataSet
            DA.Fill(DSet, TName)
            cnt = DSet.Tables(TName).Rows.Count
            ' An empty table is success, and the caller receives an empty Hashtable.
            If cnt = 0 Then
                AllOK = True
            Else
                For A = 0 To cnt - 1
                    BoxRec = DSet.Tables(TName).Rows(A)
                    MacNum = CStr(BoxRec("MacNum"))
                    BoxName = CStr(BoxRec("BoxName"))
                    ' MacNum is the key, so a repeated MacNum makes Add throw. A null value also
                    ' makes CStr throw. Either way the Catch returns False with NamesHT partly
                    ' filled.
                    NamesHT.Add(MacNum, BoxName)
                Next
                AllOK = True
            End If
            DSet.Dispose()
            DA.Dispose()
            DSet = Nothing
            DA = Nothing

            Return AllOK

        Catch ex As Exception
            ' On failure NamesHT keeps any pairs added before the error.
            Call ErrorLog.WriteException(ex)
            Return AllOK
        End Try
    End Function

    '******************************************************************************
    'Gets a list of all Mac addresses in the BOXES table. If LoadedOnly, then returns only loaded boxes.
    '******************************************************************************
    Public Function GetAllMacs(ByRef MacNums As ArrayList, ByVal LoadedOnly As Boolean) As Boolean
        Dim DA As OleDbDataAdapter
        Dim DSet As DataSet
        Dim BoxRec As DataRow
        Dim sql As String
        Const TName As String = "BOXES"
        Dim AllOK As Boolean = False

        Try
            ' A new list replaces whatever the caller passed in, so results never append to an
            ' earlier list.
            MacNums = New ArrayList
            MacNums.Clear()

            ' LoadedOnly restricts the rows to the Loaded scan state; both queries sort by MacNum,
            ' so the list comes back in ascending order.
            If LoadedOnly Then
                sql = "SELECT MacNum FROM BOXES WHERE ScanState=" & CStr(ScanStates.StateLoaded) & " ORDER BY MacNum"
            Else
                sql = "SELECT MacNum FROM BOXES ORDER BY MacNum"
            End If

            DA = New OleDbDataAdapter(sql, dbConn)
            DSet = New DataSet
            DA.Fill(DSet, TName)

            For Each BoxRec In DSet.Tables(TName).Rows
                ' The raw column value is added without conversion, so callers get whatever type
                ' the provider returns for MacNum.
                MacNums.Add(BoxRec("MacNum"))
            Next

            AllOK = True
            DSet.Dispose()
            DA.Dispose()
            DSet = Nothing
            DA = Nothing
            Return AllOK

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return AllOK
        End Try
    End Function

    '******************************************************************************
    'Fills in the BoxRec with data for the box specified by MacNum.
    '******************************************************************************
    Public Function GetBox(ByRef BoxRec As dbBox, ByVal MacNum As String) As Boolean
        Const TName As String = "BOXES"
        Dim DA As OleDbDataAdapter
        Dim DSet As DataSet
        Dim DR As DataRow
        Dim sql As String
        Dim Ok As Boolean = False

        Try
            ' SELECT * so every column mapped below is available; MacNum goes through FixString
            ' before quoting.
            sql = "SELECT * FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            DA = New OleDbDataAdapter(sql, dbConn)
            DSet = New DataSet
            DA.Fill(DSet, TName)
            ' No matching row leaves BoxRec as the caller passed it and returns False.
            If DSet.Tables(TName).Rows.Count > 0 Then
                DR = DSet.Tables(TName).Rows(0)
                ' A fresh dbBox replaces the caller's object before any field is copied, so the
                ' caller's original instance is never changed.
                BoxRec = New dbBox()
                BoxRec.MacNum = CStr(DR("MacNum"))
                BoxRec.IPAddr = CStr(DR("IPAddress"))
                BoxRec.BoxName = CStr(DR("BoxName"))
                BoxRec.Model = CStr(DR("Model"))
                BoxRec.DevType = CInt(DR("DevType"))
                BoxRec.Channels = CInt(DR("Channels"))
                BoxRec.Inputs = CInt(DR("Inputs"))
                BoxRec.Relays = CInt(DR("Relays"))
                BoxRec.SoftwareMajor = CInt(DR("SoftwareMajor"))
                BoxRec.SoftwareMinor = CInt(DR("SoftwareMinor"))
                BoxRec.ToolVersMajor = CInt(DR("ToolVersMajor"))
                BoxRec.ToolVersMinor = CInt(DR("ToolVersMinor"))
                BoxRec.ScanState = CInt(DR("ScanState"))
                ' Boolean and integer columns are converted with CBool and CInt. A null in any
                ' column makes its conversion throw, so the method logs the error and returns
                ' False, with BoxRec already replaced and only partly filled.
                BoxRec.UpdateRequired = CBool(DR("UpdateRequired"))
                BoxRec.ResetRequired = CBool(DR("ResetRequired"))
                BoxRec.LastUpdateName = CStr(DR("LastUpdateName"))
                BoxRec.LastUpdateTime = CStr(DR("LastUpdateTime"))
                BoxRec.LogLevel = CInt(DR("loglevel"))
                BoxRec.DialCodeLength = CInt(DR("dialcodelength"))
                BoxRec.BoxTimeZone = CInt(DR("boxtimezone"))
                BoxRec.StartupRev = CStr(DR("StartupRev"))
                Ok = True
            End If

            DSet.Dispose()
            DA.Dispose()
            DSet = Nothing
            DA = Nothing
            ' Ok is True only when a row was found and every field converted.
            Return Ok

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            Return Ok
        End Try
    End Function

#End Region

End Class
