' Checks a dial code being edited against codes already stored in the CHANNELS, STATICCACHE,
' GROUPS, CODETRANS and RELAYGROUP tables, and runs whole-table checks for inconsistent data. Each
' private Get...Conflicts function builds an SQL string from the clsCodeItem's CodeType, DialCode
' and related fields, fills a DataSet over the shared dbConn, and returns the matching codes as
' new clsCodeItem objects in the ArrayList passed ByRef, with a Boolean telling whether the lookup
' finished. Translation codes are matched by prefix in both directions, using GetCodeCondition to
' list every leading substring of the code. The public ...Exist checks compare COUNT(*) results of
' DISTINCT queries or test for any rows, and CheckDialCodeLengths merges the results of ten
' CheckItemCodeLengths calls. Every function catches its own exceptions, logs them through
' ErrorLog and returns a fixed fallback value instead of throwing.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    ''' <summary>
    ''' Finds CHANNELS rows whose dial code clashes with CodeItem and returns them as ChannelCode
    ''' items carrying MacNum and Channel. The query depends on the kind of code being edited:
    ''' channel codes exclude the edited channel itself, translation codes use a two-way prefix
    ''' match, static cache codes join the box and network data so the owning channel can be
    ''' skipped, and every other type uses an exact match. It returns False, with Conflicts possibly
    ''' holding only part of the rows, if anything throws.
    ''' </summary>
    Private Function GetChannelCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean
        Dim sSql As String
        Dim CurrentItem As clsCodeItem
        Dim dba As OleDbDataAdapter
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim lPri As Integer
        Dim sCode As String
        Dim Success As Boolean
        Dim sIP As String
        Dim sTableName As String
        Dim AddToItems As Boolean

        Try
            Success = False
            ' Conflicts is replaced rather than reused, so the caller never gets entries from an
            ' earlier lookup.
            Conflicts = New ArrayList
            Conflicts.Clear()
            ' The same name is used for Fill and for Tables(), so the two have to match.
            sTableName = "CHANNELS"

            Select Case CodeItem.CodeType
                Case CodeTypes.ChannelCode
                    ' A row only conflicts if it has the same code on a different box or a
                    ' different channel, so the channel that already owns the code is not reported
                    ' against itself.
                    sSql = "SELECT * FROM CHANNELS WHERE (dialcode='" & FixString(CodeItem.DialCode) & _
                           "') AND ((MacNum <> '" & FixString(CodeItem.MacNum) & _
                           "') OR (Channel <> " & CodeItem.Channel & "))"
                Case CodeTypes.TranslateCode
                    ' Finds codes that start with the new code or that are a prefix of it; for
                    ' DialCode "12" this gives dialcode LIKE '12%' OR (dialcode='1') OR
                    ' (dialcode='12').
                    sSql = "SELECT * FROM CHANNELS WHERE (dialcode LIKE '" & FixString(CodeItem.DialCode) & _
                           "%') OR " & GetCodeCondition("dialcode", CodeItem.DialCode)
                Case CodeTypes.StaticCacheCode
                    ' The joins supply the IP, DevType and DHCP columns read in the loop below, so
                    ' any column added to the reads must also be added to this column list.
                    sSql = "SELECT C.MacNum, C.Channel, C.DialCode, B.IPAddress, B.DevType, N.EditDHCP, N.EditIP FROM " & _
                            "(CHANNELS AS C INNER JOIN BOXES AS B ON C.MacNum=B.MacNum) INNER JOIN NETWORK AS N ON B.MacNum=N.MacNum " & _
                            "WHERE (C.DialCode='" & FixString(CodeItem.DialCode) & "')"
                Case Else
                    sSql = "SELECT * FROM CHANNELS WHERE (dialcode='" & FixString(CodeItem.DialCode) & "')"
            End Select

            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            For Each dRow In dSet.Tables(sTableName).Rows
                AddToItems = True
                ' Every query above returns a Channel column, so this read works for all code
                ' types.
                lPri = CInt(dRow("Channel"))
                If CodeItem.CodeType = CodeTypes.StaticCacheCode Then
                    'Check if we're adding the static cache entry for the specific channel we're editing
                    Dim chType As Integer = CInt(dRow("DevType"))
                    ' The address that counts is the box's stored IPAddress when EditDHCP is set,
                    ' and EditIP otherwise.
                    If CBool(dRow("EditDHCP")) Then
                        sIP = CStr(dRow("IPAddress"))
                    Else
                        sIP = CStr(dRow("EditIP"))
                    End If
                    ' A row is dropped only when IP, channel and device type all match the edited
                    ' static cache entry, since that row is the entry's own channel and not a
                    ' clash.
                    If sIP = CodeItem.IPAddr And lPri = CodeItem.Channel And chType = CodeItem.DevType Then AddToItems = False
                End If

                If AddToItems Then
                    sCode = CStr(dRow("DialCode"))
                    CurrentItem = New clsCodeItem
                    With CurrentItem
                        .DialCode = sCode
                        ' Whatever CodeType was asked about, each result is a channel code,
                        ' identified by MacNum and Channel.
                        .CodeType = CodeTypes.ChannelCode
                        .CurrentCode = sCode
                        .MacNum = CStr(dRow("MacNum"))
                        .Channel = lPri
                    End With
                    Conflicts.Add(CurrentItem)
                End If
            Next dRow

            ' Success is set only after every row has been read, so a failure partway through
            ' returns False.
            Success = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

    ''' <summary>
    ''' Finds STATICCACHE codes that clash with CodeItem. Each clashing code appears once because of
    ''' DISTINCT. When the item being edited is itself a static cache code, its own current code is
    ''' filtered out.
    ''' </summary>
    Private Function GetStaticCacheCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean
        Dim sSql As String
        Dim CurrentItem As clsCodeItem
        Dim dba As OleDbDataAdapter
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim sCode As String
        Dim Success As Boolean
        Dim sTableName As String

        Try
            Success = False
            Conflicts = New ArrayList
            Conflicts.Clear()
            sTableName = "STATICCACHE"
            Select Case CodeItem.CodeType
                Case CodeTypes.TranslateCode
                    sSql = "SELECT DISTINCT DialCode FROM STATICCACHE WHERE (DialCode LIKE '" & _
                           FixString(CodeItem.DialCode) & "%') OR " & GetCodeCondition("DialCode", CodeItem.DialCode)
                Case CodeTypes.ChannelCode
                    ' This mirrors the static cache check in GetChannelCodeConflicts: a cache
                    ' entry with the same IP, channel and device type as the edited channel
                    ' belongs to it and is not reported.
                    sSql = "SELECT DISTINCT DialCode FROM STATICCACHE WHERE (DialCode='" & _
                           FixString(CodeItem.DialCode) & "') AND ((IPAddress <> '" & FixString(CodeItem.IPAddr) & _
                            "') OR (Channel <> " & CodeItem.Channel & ") OR (DevType <> " & CodeItem.DevType & "))"
                Case Else
                    sSql = "SELECT DISTINCT DialCode FROM STATICCACHE WHERE (DialCode='" & FixString(CodeItem.DialCode) & "')"
            End Select

            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            For Each dRow In dSet.Tables(sTableName).Rows
                sCode = CStr(dRow("DialCode"))
                ' Example: an entry whose CurrentCode is "55" is saved again as "55"; the query
                ' returns "55", it equals CurrentCode and is skipped. If it is renamed to "56"
                ' while another entry already holds "56", that row differs from "55" and is
                ' reported. Other code types keep every row.
                If (CodeItem.CodeType <> CodeTypes.StaticCacheCode) Or (CodeItem.CodeType = CodeTypes.StaticCacheCode And sCode <> CodeItem.CurrentCode) Then
                    CurrentItem = New clsCodeItem
                    With CurrentItem
                        .DialCode = sCode
                        .CodeType = CodeTypes.StaticCacheCode
                        .CurrentCode = sCode
                    End With
                    Conflicts.Add(CurrentItem)
                End If
            Next dRow

            Success = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

    ''' <summary>
    ''' Finds GROUPS rows whose GroupID, which is the column holding the group's dial code, clashes
    ''' with CodeItem. Only translation codes get the prefix match; all other types use an exact
    ''' match. When the item is itself a group code, its own current ID is filtered out.
    ''' </summary>
    Private Function GetGroupCacheCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean
        Dim sSql As String
        Dim CurrentItem As clsCodeItem
        Dim dba As OleDbDataAdapter
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim sCode As String
        Dim Success As Boolean
        Dim sTableName As String

        Try
            Success = False
            Conflicts = New ArrayList
            Conflicts.Clear()
            sTableName = "GROUPS"
            Select Case CodeItem.CodeType
                Case CodeTypes.TranslateCode
                    sSql = "SELECT DISTINCT GroupID FROM GROUPS WHERE (GroupID LIKE '" & _
                           FixString(CodeItem.DialCode) & "%') OR " & GetCodeCondition("GroupID", CodeItem.DialCode)
                Case Else
                    sSql = "SELECT DISTINCT GroupID FROM GROUPS WHERE (GroupID='" & FixString(CodeItem.DialCode) & "')"
            End Select

            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            For Each dRow In dSet.Tables(sTableName).Rows

                sCode = CStr(dRow("GroupID"))
                ' The self-filter applies only when editing a group code. A channel or other code
                ' that equals a GroupID is always a clash.
                If (CodeItem.CodeType <> CodeTypes.GroupCacheCode) Or (CodeItem.CodeType = CodeTypes.GroupCacheCode And sCode <> CodeItem.CurrentCode) Then
                    CurrentItem = New clsCodeItem
                    With CurrentItem
                        .DialCode = sCode
                        .CodeType = CodeTypes.GroupCacheCode
                        .CurrentCode = sCode
                    End With
                    Conflicts.Add(CurrentItem)
                End If
            Next dRow

            Success = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

    ''' <summary>
    ''' Finds CODETRANS codes that clash with CodeItem. Unlike the other lookups, the prefix match
    ''' is used for every CodeType, so a channel code "123" also clashes with a stored translation
    ''' "12" or "1234".
    ''' </summary>
    Private Function GetCodeTransCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean
        Dim sSql As String
        Dim CurrentItem As clsCodeItem
        Dim dba As OleDbDataAdapter
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim sCode As String
        Dim Success As Boolean
        Dim sTableName As String

        Try
            Success = False
            Conflicts = New ArrayList
            Conflicts.Clear()
            sTableName = "CODETRANS"

            sSql = "SELECT DISTINCT DialCode FROM CODETRANS WHERE (DialCode LIKE '" & _
                   FixString(CodeItem.DialCode) & "%') OR " & GetCodeCondition("DialCode", CodeItem.DialCode)

            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            For Each dRow In dSet.Tables(sTableName).Rows
                sCode = CStr(dRow("DialCode"))
                ' Only when the edited item is itself a translation code is its own current code
                ' left out of the results.
                If (CodeItem.CodeType <> CodeTypes.TranslateCode) Or (CodeItem.CodeType = CodeTypes.TranslateCode And sCode <> CodeItem.CurrentCode) Then
                    CurrentItem = New clsCodeItem
                    With CurrentItem
                        .DialCode = sCode
                        .CodeType = CodeTypes.TranslateCode
                        .CurrentCode = sCode
                    End With
                    Conflicts.Add(CurrentItem)
                End If
            Next dRow

            Success = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

    ''' <summary>
    ''' Finds RELAYGROUP codes that clash with CodeItem. Translation codes get the two-way prefix
    ''' match and all other types an exact match, and an edited relay group code does not conflict
    ''' with its own current code.
    ''' </summary>
    Private Function GetRelayGroupCodeConflicts(ByRef Conflicts As ArrayList, ByVal CodeItem As clsCodeItem) As Boolean
        Dim sSql As String
        Dim CurrentItem As clsCodeItem
        Dim dba As OleDbDataAdapter
        Dim dRow As DataRow
        Dim dSet As DataSet
        Dim sCode As String
        Dim Success As Boolean
        Dim sTableName As String

        Try
            Success = False
            Conflicts = New ArrayList
            Conflicts.Clear()
            sTableName = "RELAYGROUP"
            Select Case CodeItem.CodeType
                Case CodeTypes.TranslateCode
                    sSql = "SELECT DISTINCT DialCode FROM RELAYGROUP WHERE (DialCode LIKE '" & _
                           FixString(CodeItem.DialCode) & "%') OR " & GetCodeCondition("DialCode", CodeItem.DialCode)
                Case Else
                    sSql = "SELECT DISTINCT DialCode FROM RELAYGROUP WHERE (DialCode='" & FixString(CodeItem.DialCode) & "')"
            End Select

            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            For Each dRow In dSet.Tables(sTableName).Rows

                sCode = CStr(dRow("DialCode"))
                ' Only when the edited item is a relay group code is its own current code skipped.
                If (CodeItem.CodeType <> CodeTypes.RelayGroupCode) Or (CodeItem.CodeType = CodeTypes.RelayGroupCode And sCode <> CodeItem.CurrentCode) Then
                    CurrentItem = New clsCodeItem
                    With CurrentItem
                        .DialCode = sCode
                        .CodeType = CodeTypes.RelayGroupCode
                        .CurrentCode = sCode
                    End With
                    Conflicts.Add(CurrentItem)
                End If
            Next dRow

            Success = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function

    ''' <summary>
    ''' Create equal condition substrings for use in relay group code existance/conflict check, and the relay switch check
    ''' </summary>
    ''' <param name="FieldName">Database field name to be used in condition</param>
    ''' <param name="DialCode">DialCode to create conditions for</param>
    ''' <remarks></remarks>
    Private Function GetCodeCondition(ByVal FieldName As String, ByVal DialCode As String) As String
        'Create equal condition substrings for use in relay group code existance/conflict check, and the relay switch check
        Dim index As Integer
        Dim sCode, sCond As String

        Try
            sCond = ""
            ' An empty DialCode produces an empty string.
            If DialCode.Length > 0 Then
                ' Mid is 1-based, so this takes each prefix from one character up to the whole
                ' code; for FieldName "DialCode" and "123" the result is (DialCode='1') OR
                ' (DialCode='12') OR (DialCode='123').
                For index = 1 To DialCode.Length
                    sCode = Mid(DialCode, 1, index)
                    If sCond.Length > 0 Then
                        sCond &= " OR "
                    End If
                    sCond &= "(" & FieldName & "='" & FixString(sCode) & "')"
                Next index
            End If
            Return sCond
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' An empty string is also returned on error, the same as for an empty DialCode.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reports True when some FromMin/FromMax range in CIDRINGING has more than one Destination. It
    ''' counts the distinct ranges, then the distinct range-plus-destination triples, and the two
    ''' counts differ only in that case. Example: rows (100,199,A), (100,199,B) and (200,299,A) give
    ''' 2 ranges against 3 triples, so it returns True.
    ''' </summary>
    Public Function CIDDataConflictsExist() As Boolean
        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim ccUnique As Integer
            Dim dbCmd As OleDbCommand
            Dim Conflict As Boolean

            Conflict = False
            sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT FromMin, FromMax FROM CIDRINGING)"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccUnique = CInt(dbCmd.ExecuteScalar())
            dbCmd.Dispose()
            dbCmd = Nothing
            ' An empty table cannot conflict, so the second query is skipped when there are no
            ' ranges.
            If ccUnique > 0 Then
                sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT FromMin, FromMax, Destination FROM CIDRINGING)"
                dbCmd = New OleDbCommand(sSql, dbConn)
                ccTot = CInt(dbCmd.ExecuteScalar())
                dbCmd.Dispose()
                dbCmd = Nothing
                If ccUnique <> ccTot Then
                    Conflict = True
                End If
            End If
            Return Conflict
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' An error is reported as "no conflict", the same value as for clean data.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports True when a CODETRANS DialCode maps to more than one Destination. It uses the same
    ''' count comparison as CIDDataConflictsExist: rows (12,A) and (12,B) give 1 distinct code
    ''' against 2 pairs.
    ''' </summary>
    Public Function CodeTransDataConflictsExist() As Boolean
        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim ccUnique As Integer
            Dim dbCmd As OleDbCommand
            Dim Conflict As Boolean

            Conflict = False
            sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT DialCode FROM CODETRANS)"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccUnique = CInt(dbCmd.ExecuteScalar())
            dbCmd.Dispose()
            dbCmd = Nothing
            If ccUnique > 0 Then
                sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT DialCode, Destination FROM CODETRANS)"
                dbCmd = New OleDbCommand(sSql, dbConn)
                ccTot = CInt(dbCmd.ExecuteScalar())
                dbCmd.Dispose()
                dbCmd = Nothing
                If ccUnique <> ccTot Then Conflict = True
            End If
            Return Conflict
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports True when any translation's DialCode is also some row's Destination, or its
    ''' Destination is also some row's DialCode, which means translations are chained. Example: rows
    ''' 12→34 and 34→56 both match, so the count is 2 and the result is True.
    ''' </summary>
    Public Function CodeTransDataEqualErrors() As Boolean
        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim dbCmd As OleDbCommand
            Dim Conflict As Boolean

            Conflict = False
            sSql = "SELECT COUNT(*) FROM CODETRANS AS A WHERE (A.DialCode IN " & _
                   "(SELECT DISTINCT B.Destination FROM CODETRANS AS B)) OR (A.Destination IN " & _
                   "(SELECT DISTINCT C.DialCode FROM CODETRANS AS C))"

            dbCmd = New OleDbCommand(sSql, dbConn)
            ccTot = CInt(dbCmd.ExecuteScalar())
            If ccTot > 0 Then Conflict = True
            dbCmd.Dispose()
            dbCmd = Nothing
            Return Conflict
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports True when a GroupID appears with more than one Priority. It compares the count of
    ''' distinct IDs with the count of distinct ID/Priority pairs, and skips the second query when
    ''' GROUPS is empty.
    ''' </summary>
    Public Function GroupDataConflictsExist() As Boolean
        Dim dbCmd As OleDbCommand

        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim ccUnique As Integer
            Dim Conflict As Boolean

            Conflict = False
            sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT GroupID FROM GROUPS)"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccUnique = CInt(dbCmd.ExecuteScalar())
            dbCmd.Dispose()
            dbCmd = Nothing
            If ccUnique > 0 Then
                sSql = "SELECT COUNT(*) FROM (SELECT DISTINCT GroupID, Priority FROM GROUPS)"
                dbCmd = New OleDbCommand(sSql, dbConn)
                ccTot = CInt(dbCmd.ExecuteScalar())
                dbCmd.Dispose()
                dbCmd = Nothing
                If ccUnique <> ccTot Then
                    Conflict = True
                End If
            End If
            Return Conflict
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The NETWORK rows are expected to share one set of the six port and multicast settings. More
    ''' than one distinct combination is a conflict, while zero or one row returns False.
    ''' </summary>
    Public Function NetworkDataConflictsExist() As Boolean
        Try
            Dim sSql As String
            Dim sTableName As String
            Dim dba As OleDbDataAdapter
            Dim dSet As DataSet
            Dim ConflictsExist As Boolean

            ConflictsExist = False
            sTableName = "NETWORK"
            sSql = "SELECT DISTINCT v1ctlport, v1mcast, v2ctlport, v2ctlmcast, v2audioport, v2audiomcast FROM NETWORK"
            dba = New OleDbDataAdapter(sSql, dbConn)
            dSet = New DataSet
            dba.Fill(dSet, sTableName)
            If dSet.Tables(sTableName).Rows.Count() > 1 Then ConflictsExist = True
            dSet.Dispose()
            dba.Dispose()
            dSet = Nothing
            dba = Nothing
            Return ConflictsExist
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever RELAYGROUPENTRY holds any row at all; the contents of the rows are not
    ''' examined.
    ''' </summary>
    Public Function RelayGroupDataConflictsExist() As Boolean
        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim dbCmd As OleDbCommand
            Dim ConflictsExist As Boolean

            ConflictsExist = False
            sSql = "SELECT COUNT(*) FROM RELAYGROUPENTRY"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccTot = CInt(dbCmd.ExecuteScalar())
            If ccTot > 0 Then ConflictsExist = True
            dbCmd.Dispose()
            dbCmd = Nothing
            Return ConflictsExist
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts the relay groups in RELAYGROUPMEMS, grouped by DialCode, that have more than
    ''' MAX_RELAY_GROUP_ITEMS members, and returns True if there is at least one. A group with
    ''' exactly the maximum is allowed.
    ''' </summary>
    Public Function RelayGroupMemsExceeded() As Boolean
        Dim MaxValue As Boolean = False

        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim dbCmd As OleDbCommand

            MaxValue = False
            ' The limit is joined into the SQL text, so it has to format as a plain number.
            sSql = "SELECT COUNT(*) FROM (SELECT DialCode, COUNT(*) AS NumMems FROM RELAYGROUPMEMS " & _
                   "GROUP BY DialCode) AS A WHERE (A.NumMems > " & MAX_RELAY_GROUP_ITEMS & ")"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccTot = CInt(dbCmd.ExecuteScalar())
            If ccTot > 0 Then MaxValue = True
            dbCmd.Dispose()
            dbCmd = Nothing
            Return MaxValue
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' On error MaxValue is still False, unless the exception came after it was set.
            Return MaxValue
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever STATICENTRY holds any row; only the row count is checked.
    ''' </summary>
    Public Function StaticDataConflictsExist() As Boolean
        Try
            Dim sSql As String
            Dim ccTot As Integer
            Dim dbCmd As OleDbCommand
            Dim ConflictsExist As Boolean

            ConflictsExist = False
            sSql = "SELECT COUNT(*) FROM STATICENTRY"
            dbCmd = New OleDbCommand(sSql, dbConn)
            ccTot = CInt(dbCmd.ExecuteScalar())
            If ccTot > 0 Then ConflictsExist = True
            dbCmd.Dispose()
            dbCmd = Nothing
            Return ConflictsExist
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Collects the codes that fail the CodeLength check from ten table and column pairs into
    ''' InvalidCodes. The pairs are channel dial codes, auto destinations, both forward targets,
    ''' static cache codes, group IDs, CID destinations, translation codes and their destinations,
    ''' and relay group codes. Each pair is checked even when an earlier one fails, and the function
    ''' returns True only if every call succeeded.
    ''' </summary>
    Public Function CheckDialCodeLengths(ByRef InvalidCodes As ArrayList, ByVal CodeLength As Integer) As Boolean
        Try
            Dim HadException As Boolean = False
            Dim InvalidList As ArrayList

            InvalidCodes = New ArrayList
            ' InvalidList is read only when the call reports success, so a failed check adds
            ' nothing to InvalidCodes. The first call's list is the one CheckItemCodeLengths
            ' supplies.
            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CHANNELS", "DialCode", CodeTypes.ChannelCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            ' Auto destinations and forward targets pass their own DevConditionTypes values
            ' instead of AnyDevice.
            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CHANNELS", "AutoDestination", CodeTypes.AutoDestCode, DevConditionTypes.ChannelAutoDest) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CHANNELS", "FwdBusy", CodeTypes.FwdBusyCode, DevConditionTypes.ChannelCallFwd) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CHANNELS", "FwdNoAnswer", CodeTypes.FwdNoAnswerCode, DevConditionTypes.ChannelCallFwd) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "STATICCACHE", "DialCode", CodeTypes.StaticCacheCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "GROUPS", "GroupID", CodeTypes.GroupCacheCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CIDRINGING", "Destination", CodeTypes.CIDDestCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            ' The CODETRANS DialCode check is the only one that passes False as the third
            ' argument.
            If Not CheckItemCodeLengths(InvalidList, CodeLength, False, "CODETRANS", "DialCode", CodeTypes.TranslateCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "CODETRANS", "Destination", CodeTypes.TranslateDestCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            If Not CheckItemCodeLengths(InvalidList, CodeLength, True, "RELAYGROUP", "DialCode", CodeTypes.RelayGroupCode, DevConditionTypes.AnyDevice) Then
                HadException = True
            Else
                If InvalidList.Count > 0 Then InvalidCodes.AddRange(InvalidList)
            End If

            ' HadException means only that some CheckItemCodeLengths call returned False; the
            ' codes collected from the checks that succeeded are still returned.
            Return Not HadException
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Class
