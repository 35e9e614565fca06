' Resets scan state in the BOXES table and deletes per-box rows from the related tables of an
' OleDb database, and lists stored dial codes whose length breaks a rule. Every method runs SQL on
' the shared connection dbConn. Exceptions are logged through modVIP102.ErrorLog and reported as a
' False result rather than thrown. The scan-preparation methods first clear dependent rows with
' RemoveAllBoxData, RemoveAllUnloadedBoxData or RemoveBoxData and then reset or delete BOXES rows.
' The unloaded-data removal keys on ScanState, so whatever state a box holds when it runs decides
' whether its rows survive.
Option Strict On
Option Explicit On 

Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

#Region "Member Variables"
#End Region

#Region "Sort Order Enum"
    Public Enum SortOrder
        SortAscending = 0
        SortDescending = 1
    End Enum
#End Region

#Region "Item List Query Functions"


    ''' <summary>
    ''' Fills InvalidCodes with a clsCodeItem for each non-empty value of FieldName in TableName
    ''' whose length breaks the rule from GetCodeLengthCondition, optionally limited to boxes
    ''' matching CondType. Returns True only when a query was actually run and read. A True result
    ''' with an empty list means no offending codes were found.
    ''' </summary>
    Private Function CheckItemCodeLengths(ByRef InvalidCodes As ArrayList, _
                                        ByVal CodeLength As Integer, _
                                        ByVal MustEqualLength As Boolean, _
                                        ByVal TableName As String, _
                                        ByVal FieldName As String, _
                                        ByVal CodeType As CodeTypes, _
                                        ByVal CondType As DevConditionTypes) As Boolean

        Dim SQLStmt As String
        Dim SQLCond As String
        Dim fld As String
        Dim NewCode As clsCodeItem
        Dim chkBox As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim tmpDS As DataSet
        Dim tmpRow As DataRow
        Dim tmpCode As String
        Dim DevType As Integer
        Dim Channel As Integer
        Dim ListOK As Boolean

        Dim QueryOK As Boolean
        Dim ReadOK As Boolean

        Try

            ReadOK = False
            QueryOK = False
            ' The caller always receives a new list. If an exception occurs partway through the
            ' row loop, the list keeps the items added before it.
            InvalidCodes = New ArrayList
            InvalidCodes.Clear()

            ' Only these code types belong to a specific channel of a box, so only they need the
            ' join to BOXES for MacNum, Channel and DevType. All other types read distinct code
            ' values alone.
            Select Case CodeType
                Case CodeTypes.ChannelCode, _
                        CodeTypes.AutoDestCode, _
                            CodeTypes.FwdBusyCode, _
                                CodeTypes.FwdNoAnswerCode
                    chkBox = True
                Case Else
                    chkBox = False
            End Select

            ' The field is qualified with alias A so it stays unambiguous when BOXES is joined as
            ' B.
            fld = "A." & FieldName

            If chkBox Then
                SQLStmt = "SELECT A.MacNum, A.Channel, " & fld & ", B.DevType FROM " & TableName & " AS A INNER JOIN BOXES AS B ON A.MacNum=B.MacNum "
            Else
                SQLStmt = "SELECT DISTINCT " & fld & " FROM " & TableName & " AS A "
            End If

            ' Rows with an empty or Null value are skipped here, since a Null fails the <>
            ' comparison.
            SQLStmt &= "WHERE (" & fld & "<>'') "

            ' For example, FieldName Code with CodeLength 3 and MustEqualLength False yields three
            ' NOT LIKE tests for lengths 1 to 3, so only codes of 4 or more characters are
            ' selected.
            SQLCond = GetCodeLengthCondition(fld, CodeLength, MustEqualLength)
            ' An empty condition (CodeLength of zero or less, or an error) leaves QueryOK False,
            ' so no SQL runs and the function returns False with an empty list.
            If Len(SQLCond) > 0 Then
                QueryOK = True
                SQLStmt &= "AND " & SQLCond & " "
                If chkBox Then
                    ' CondType only applies to the joined query; for code types without a box, the
                    ' device filter is ignored.
                    If CondType <> DevConditionTypes.AnyDevice Then
                        SQLCond = ""
                        SQLCond = BuildDevCondition("B.DevType", CondType)
                        ' If BuildDevCondition produces nothing, the whole query is abandoned
                        ' rather than run without the device filter.
                        If Len(SQLCond) = 0 Then
                            QueryOK = False
                        Else
                            SQLStmt &= "AND " & SQLCond & " "
                        End If
                    End If
                End If
                SQLStmt &= "ORDER BY " & fld
            End If

            If QueryOK Then

                dbAdapter = New OleDbDataAdapter(SQLStmt, dbConn)

                tmpDS = New DataSet
                dbAdapter.Fill(tmpDS, TableName)

                For Each tmpRow In tmpDS.Tables(TableName).Rows

                    ' Auto-destination codes are kept only when the device type's channel table
                    ' says that channel supports auto-destination. Other code types keep every row
                    ' returned.
                    If CodeType = CodeTypes.AutoDestCode Then
                        Channel = CType(tmpRow("Channel"), Integer)
                        DevType = CType(tmpRow("DevType"), Integer)
                        ListOK = modDeviceInfo.DEVINFO(DevType).ChannelHasAutoDest(Channel)
                    Else
                        ListOK = True
                    End If

                    If ListOK Then

                        NewCode = New clsCodeItem
                        ' The cast to String cannot meet a Null, because the WHERE clause already
                        ' excluded Null values.
                        tmpCode = CType(tmpRow.Item(FieldName), String)

                        NewCode.CodeType = CodeType
                        NewCode.DialCode = tmpCode
                        NewCode.CurrentCode = tmpCode

                        ' On the DISTINCT path MacNum and Channel are left at their defaults,
                        ' since one code value may stand for many boxes.
                        If chkBox Then
                            NewCode.MacNum = CType(tmpRow("MacNum"), String)
                            NewCode.Channel = CType(tmpRow("Channel"), Integer)
                        End If

                        InvalidCodes.Add(NewCode)

                    End If

                Next

                ReadOK = True

                tmpDS.Dispose()
                dbAdapter.Dispose()

                tmpDS = Nothing
                dbAdapter = Nothing

            End If

            Return ReadOK

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return ReadOK

        End Try

    End Function

    ''' <summary>
    ''' Builds a SQL condition that rejects codes of the lengths treated as valid. With
    ''' MustEqualLength True and CodeLength 4, only "(F NOT LIKE '____')" is produced, so codes of
    ''' any length other than 4 match. With MustEqualLength False, lengths 1 through CodeLength are
    ''' all excluded, so only longer codes match.
    ''' </summary>
    Private Function GetCodeLengthCondition(ByVal FieldName As String, _
                                            ByVal CodeLength As Integer, _
                                            ByVal MustEqualLength As Boolean) As String

        Dim i As Integer
        Dim CondStr As String
        Dim LenStr As String
        Dim FldLen As Integer

        Try

            CondStr = ""

            ' A CodeLength of zero or less returns an empty string, which CheckItemCodeLengths
            ' treats as "no query".
            If CodeLength > 0 Then

                If MustEqualLength Then
                    FldLen = CodeLength
                Else
                    FldLen = 1
                End If

                For i = FldLen To CodeLength
                    If CondStr.Length > 0 Then
                        CondStr &= " AND "
                    End If
                    ' Each underscore is the single-character wildcard of OleDb LIKE, so a string
                    ' of i underscores matches values of exactly i characters.
                    LenStr = New String("_"c, i)
                    CondStr &= "(" & FieldName & " NOT LIKE '" & LenStr & "')"
                Next

            End If

            Return CondStr

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return ""

        End Try

    End Function

#End Region

#Region "Box Removal Functions"

    ''' <summary>
    ''' Marks every box that shares its IPAddress with a box of another MacNum as being in IP
    ''' conflict, clears its update and reset flags, then removes data for all boxes that are not
    ''' loaded. Only the removal step decides the result; the number of rows flagged is not checked.
    ''' </summary>
    Public Function FlagBoxesWithIPConflict() As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Dim Bad As Boolean

        Try

            Bad = False

            ' The correlated subquery finds another box with the same address; boxes with a Null
            ' address never match it.
            SQLStmt = "UPDATE BOXES AS A SET A.UpdateRequired=False, A.ResetRequired=False, A.ScanState=" & CStr(ScanStates.StateIPConflict) _
                    & " WHERE A.IPAddress IN (SELECT B.IPAddress FROM BOXES AS B WHERE (B.IPAddress=A.IPAddress) AND (B.MacNum <> A.MacNum))"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            ' This runs after the flagging, so boxes just set to StateIPConflict are no longer
            ' loaded and lose their dependent rows too.
            If Not RemoveAllUnloadedBoxData() Then
                Bad = True
            End If

            Return (Not Bad)

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Full rescan setup: wipes all dependent tables, sets every box to StateUnknown with flags
    ''' cleared, then drops boxes listed in IGNORELIST.
    ''' </summary>
    Public Function PrepareAllBoxesForScan() As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Dim Bad As Boolean

        Try

            Bad = False

            ' A failed wipe only marks the result bad; the BOXES reset below still runs.
            If Not RemoveAllBoxData() Then
                Bad = True
            End If

            SQLStmt = "UPDATE BOXES SET UpdateRequired=False, ResetRequired=False, ScanState=" & CStr(ScanStates.StateUnknown)
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            ' This runs after the reset, so ignored boxes are deleted outright rather than left in
            ' StateUnknown.
            SQLStmt = "DELETE * FROM BOXES WHERE MacNum IN (SELECT MacNum FROM IGNORELIST)"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            cmd.Dispose()
            cmd = Nothing

            Return (Not Bad)

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Partial rescan setup that leaves loaded boxes and their data untouched. Only non-loaded
    ''' boxes lose their data, are reset to StateUnknown, and are dropped if listed in IGNORELIST.
    ''' </summary>
    Public Function PrepareAllMissingBoxesForScan() As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Dim Bad As Boolean

        Try

            Bad = False

            If Not RemoveAllUnloadedBoxData() Then
                Bad = True
            End If

            SQLStmt = "UPDATE BOXES SET UpdateRequired=False, ResetRequired=False, ScanState=" & CStr(ScanStates.StateUnknown) _
                    & " WHERE (ScanState <> " & CStr(ScanStates.StateLoaded) & ")"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            ' Ignored boxes that are currently loaded are kept by the ScanState test.
            SQLStmt = "DELETE * FROM BOXES WHERE MacNum IN (SELECT MacNum FROM IGNORELIST) AND (ScanState <> " & CStr(ScanStates.StateLoaded) & ")"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            cmd.Dispose()
            cmd = Nothing

            Return (Not Bad)

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Resets one box to StateUnknown and deletes its dependent rows. The result is False if the
    ''' update did not touch exactly one BOXES row, for example when MacNum is absent, but the data
    ''' removal still runs in that case.
    ''' </summary>
    Public Function PrepareBoxForScan(ByVal MacNum As String) As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Dim Bad As Boolean

        Try

            Bad = False

            SQLStmt = "UPDATE BOXES SET UpdateRequired=False, ResetRequired=False, ScanState=" & CStr(ScanStates.StateUnknown) _
                    & " WHERE (MacNum='" & FixString(MacNum) & "')"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            If LastCount <> 1 Then
                Bad = True
            End If

            cmd.Dispose()
            cmd = Nothing

            If Not RemoveBoxData(MacNum) Then
                Bad = True
            End If

            Return (Not Bad)

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Stores a new IP address for one box, marks it for rescan and deletes its dependent rows.
    ''' Then it releases any box left alone on the box's previous address, CurrentIP.
    ''' </summary>
    Public Function RefreshBoxAfterIPAssign(ByVal MacNum As String, ByVal IPAddr As String, ByVal CurrentIP As String) As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Dim Bad As Boolean
        Dim Fixed As Boolean

        Try

            Bad = False

            SQLStmt = "UPDATE BOXES SET IPAddress=?, UpdateRequired=False, ResetRequired=False, ScanState=" & CStr(ScanStates.StateRescan) _
                    & " WHERE MacNum='" & FixString(MacNum) & "'"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            ' A Nothing address is stored as an empty string; the single positional ? placeholder
            ' takes this value.
            cmd.Parameters.AddWithValue("IPAddr", If(IPAddr, ""))
            LastCount = cmd.ExecuteNonQuery()

            If LastCount <> 1 Then
                Bad = True
            End If

            cmd.Dispose()
            cmd = Nothing

            ' As in PrepareBoxForScan, a failed update does not stop the data removal.
            If Not RemoveBoxData(MacNum) Then
                Bad = True
            End If

            ' Example: boxes X and Y both at address P are in IP conflict. After X is moved off P
            ' above, Y is the only box left at P, so it is set to StateRescan. This must run after
            ' the first update, or X would still hold P in the subquery. Its row count does not
            ' affect the result.
            SQLStmt = "UPDATE BOXES AS A SET A.UpdateRequired=False, A.ResetRequired=False, A.ScanState=" & CStr(ScanStates.StateRescan) _
                    & " WHERE (A.ScanState=" & CStr(ScanStates.StateIPConflict) & ") AND (A.IPAddress=?" _
                    & ") AND (A.IPAddress NOT IN (SELECT B.IPAddress FROM BOXES AS B WHERE (B.MacNum <> A.MacNum)))"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            cmd.Parameters.AddWithValue("CurrentIP", If(CurrentIP, ""))
            LastCount = cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            Fixed = (Not Bad)

            Return Fixed

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deletes every row from each dependent table, including the tables not keyed by MacNum.
    ''' </summary>
    Public Function RemoveAllBoxData() As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Try

            ' One command object is reused by swapping CommandText. There is no transaction, so an
            ' exception partway leaves the earlier tables emptied and returns False.
            SQLStmt = "DELETE * FROM CHANNELS"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM INPUTS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM NETWORK"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM GROUPS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM STATICENTRY"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CIDRINGING"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CODETRANS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM COMMENTS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            'new VIP848 code
            SQLStmt = "DELETE * FROM INPUTS848"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS848"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM SYSLOG"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM ADVNETWORK"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM BROADSUBNETS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYGROUPENTRY"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM STATICCACHE"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYGROUPMEMS"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYGROUP"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deletes dependent rows belonging to any MacNum that is not a loaded box, which also removes
    ''' rows whose MacNum no longer exists in BOXES.
    ''' </summary>
    Public Function RemoveAllUnloadedBoxData() As Boolean

        Dim SQLCond As String
        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Try

            ' The subquery is re-evaluated in each DELETE, so it reflects ScanState at the moment
            ' each statement runs.
            SQLCond = "WHERE MacNum NOT IN (SELECT MacNum FROM BOXES WHERE ScanState=" & CStr(ScanStates.StateLoaded) & ")"

            SQLStmt = "DELETE * FROM CHANNELS " & SQLCond
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM INPUTS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM NETWORK " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM GROUPS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM STATICENTRY " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CIDRINGING " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CODETRANS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM COMMENTS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            'new VIP848 code
            SQLStmt = "DELETE * FROM INPUTS848 " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS848 " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM SYSLOG " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM ADVNETWORK " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM BROADSUBNETS " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYGROUPENTRY " & SQLCond
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            'static cache handled separately since there is no MacNum
            If Not BoxesExistForDevCondition(DevConditionTypes.StaticCache) Then
                ' The whole table is wiped only when no box matches the static-cache device
                ' condition. While any box matches, every row stays, even those left by unloaded
                ' boxes.
                SQLStmt = "DELETE * FROM STATICCACHE"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
            End If

            'relay groups and relay group members handled separately too
            If Not BoxesExistForDevCondition(DevConditionTypes.RelayGroups) Then
                ' Both relay group tables follow the same rule, with members deleted before the
                ' groups.
                SQLStmt = "DELETE * FROM RELAYGROUPMEMS"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
                SQLStmt = "DELETE * FROM RELAYGROUP"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
            End If

            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deletes one box's rows from every MacNum-keyed table and returns True even when none
    ''' existed. The shared tables are cleared only if no remaining box needs them.
    ''' </summary>
    Public Function RemoveBoxData(ByVal MacNum As String) As Boolean

        Dim Key As String
        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Try

            ' The key is passed through FixString once and reused in every statement below.
            Key = FixString(MacNum)

            SQLStmt = "DELETE * FROM CHANNELS WHERE MacNum='" & Key & "'"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM INPUTS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM NETWORK WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM GROUPS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM STATICENTRY WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CIDRINGING WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM CODETRANS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM COMMENTS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            'new VIP848 code
            SQLStmt = "DELETE * FROM INPUTS848 WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYS848 WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM SYSLOG WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM ADVNETWORK WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM BROADSUBNETS WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            SQLStmt = "DELETE * FROM RELAYGROUPENTRY WHERE MacNum='" & Key & "'"
            cmd.CommandText = SQLStmt
            LastCount = cmd.ExecuteNonQuery()

            'static cache handled separately
            If Not BoxesExistForDevCondition(DevConditionTypes.StaticCache) Then
                ' The check runs after this box's rows are gone, using whatever
                ' BoxesExistForDevCondition reports at that point.
                SQLStmt = "DELETE * FROM STATICCACHE"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
            End If

            'relay groups and relay group members handled separately too
            If Not BoxesExistForDevCondition(DevConditionTypes.RelayGroups) Then
                SQLStmt = "DELETE * FROM RELAYGROUPMEMS"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
                SQLStmt = "DELETE * FROM RELAYGROUP"
                cmd.CommandText = SQLStmt
                LastCount = cmd.ExecuteNonQuery()
            End If

            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deletes BOXES rows in StateUnknown whose address is shared with any other box. Two unknown
    ''' boxes on one address are both removed, but a loaded box sharing the address is kept.
    ''' Dependent tables are not touched here.
    ''' </summary>
    Public Function RemoveConflictingUnknownBoxes() As Boolean

        Dim SQLStmt As String
        Dim cmd As OleDbCommand
        Dim LastCount As Integer

        Try

            SQLStmt = "DELETE A.* FROM BOXES AS A WHERE (A.ScanState=" & CStr(ScanStates.StateUnknown) _
                    & ") AND (A.IPAddress IN (SELECT B.IPAddress FROM BOXES AS B WHERE (B.IPAddress=A.IPAddress) AND (B.MacNum <> A.MacNum)))"
            cmd = New OleDbCommand(SQLStmt, dbConn)
            LastCount = cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing

            ' The result reports only that no exception occurred; zero deletions still return
            ' True.
            Return True

        Catch ex As Exception

            Call modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

#End Region

End Class
