' Reads and writes rows of the BOXES table, keyed by MacNum, over the shared OleDb connection held
' in dbConn. Each query is built as SQL text: string values go through FixString, and numbers and
' booleans go through CStr. Single values are read with ExecuteScalar, and single-row updates use
' ExecuteNonQuery. GetBoxes reads through a DataSet filled by an OleDbDataAdapter, and
' SetBoxesUpdateRequired writes back through one. Every method catches its exceptions, logs them
' through ErrorLog.WriteException and returns a default value instead of throwing.
Option Explicit On 
Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    ''' <summary>
    ''' Builds a SELECT on BOXES from whichever filters BoxCond switches on and fills BoxRecs with
    ''' one dbBox per row, with NumRecs set to the row count. Returns True even when no rows match,
    ''' so the caller decides whether an empty result is valid. For example, with UseUpdateRequired
    ''' and UseScanState set, the text becomes "SELECT * FROM BOXES WHERE (UpdateRequired=True) AND
    ''' (ScanState=n) ORDER BY BoxName, MacNum". CStr turns a Boolean into "True" or "False".
    ''' </summary>
    Public Function GetBoxes(ByRef BoxRecs() As DataItems.dbBox, ByRef NumRecs As Integer, ByVal BoxCond As DataItems.BoxConditions) As Boolean

        Dim DA As OleDbDataAdapter
        Dim dsData As DataSet
        Dim BoxRow As DataRow
        Dim sSQL As String
        Dim bAcceptable As Boolean
        Dim idx As Integer
        Dim iNumRecs As Integer
        Dim sTable As String
        Dim bHasCond As Boolean
        Dim StateCond As String
        Dim DevCond As String

        'set defaults:
        Try
            ' bHasCond records whether a clause has been added yet, so the first filter opens with
            ' WHERE and every later one with AND; each filter block below repeats this pattern.
            bHasCond = False
            sTable = "BOXES"
            sSQL = "SELECT * FROM BOXES "
            If BoxCond.UseUpdateRequired Then
                sSQL &= IIf(bHasCond, "AND ", "WHERE ")
                sSQL &= "(UpdateRequired=" & CStr(BoxCond.UpdateRequired) & ") "
                bHasCond = True
            End If
            If BoxCond.UseResetRequired Then
                sSQL &= IIf(bHasCond, "AND ", "WHERE ")
                sSQL &= "(ResetRequired=" & CStr(BoxCond.ResetRequired) & ") "
                bHasCond = True
            End If
            If BoxCond.UseScanState Then
                sSQL &= IIf(bHasCond, "AND ", "WHERE ")
                sSQL &= "(ScanState=" & CStr(BoxCond.ScanState) & ") "
                bHasCond = True
            End If
            ' The device and state filters are skipped when set to their "any" values. They are
            ' also skipped when the builder returns an empty string, so no bare WHERE or AND is
            ' left in the text.
            If BoxCond.DevCondition <> DevConditionTypes.AnyDevice Then
                DevCond = BuildDevCondition("DevType", BoxCond.DevCondition)
                If Len(DevCond) > 0 Then
                    sSQL &= IIf(bHasCond, "AND ", "WHERE ")
                    sSQL &= DevCond & " "
                    bHasCond = True
                End If
            End If
            ' This filter and UseScanState both test the ScanState column; when both are set, the
            ' two clauses are ANDed together.
            If BoxCond.StateCondition <> StateConditionTypes.StateForAny Then
                StateCond = BuildStateCondition("ScanState", BoxCond.StateCondition)
                If Len(StateCond) > 0 Then
                    sSQL &= IIf(bHasCond, "AND ", "WHERE ")
                    sSQL &= StateCond & " "
                    bHasCond = True
                End If
            End If
            ' Rows come back sorted by name, then by MAC, and BoxRecs keeps that order.
            sSQL &= "ORDER BY BoxName, MacNum"
            DA = New OleDbDataAdapter(sSQL, dbConn)
            dsData = New DataSet
            DA.Fill(dsData, sTable)
            iNumRecs = dsData.Tables(sTable).Rows.Count
            ' Erase leaves BoxRecs as Nothing rather than an empty array, so callers must check
            ' NumRecs, which the Finally block sets to 0 here.
            If iNumRecs = 0 Then
                Erase BoxRecs
                'if 0 records returned then let client determine if valid or not
                bAcceptable = True
            Else
                ' The upper bound is the count minus one, so the array length equals the row
                ' count; for example, 3 rows give indexes 0 to 2.
                ReDim BoxRecs(iNumRecs - 1)
                For idx = 0 To iNumRecs - 1
                    BoxRow = dsData.Tables(sTable).Rows(idx)
                    BoxRecs(idx) = New DataItems.dbBox
                    BoxRecs(idx).MacNum = CStr(BoxRow.Item("MacNum"))
                    ' With FillMacOnly set, only MacNum is copied, and every other field keeps the
                    ' default of a new dbBox.
                    If Not BoxCond.FillMacOnly Then
                        ' CStr and CInt raise an exception on a DBNull column value, so a null in
                        ' any of these columns sends control to the Catch block. The call then
                        ' returns False with no records.
                        BoxRecs(idx).IPAddr = CStr(BoxRow.Item("IPAddress"))
                        BoxRecs(idx).BoxName = CStr(BoxRow.Item("BoxName"))
                        BoxRecs(idx).Model = CStr(BoxRow.Item("Model"))
                        BoxRecs(idx).DevType = CInt(BoxRow.Item("DevType"))
                        BoxRecs(idx).Channels = CInt(BoxRow.Item("Channels"))
                        BoxRecs(idx).Inputs = CInt(BoxRow.Item("Inputs"))
                        BoxRecs(idx).Relays = CInt(BoxRow.Item("Relays"))
                        BoxRecs(idx).SoftwareMajor = CInt(BoxRow.Item("SoftwareMajor"))
                        BoxRecs(idx).SoftwareMinor = CInt(BoxRow.Item("SoftwareMinor"))
                        BoxRecs(idx).ToolVersMajor = CInt(BoxRow.Item("ToolVersMajor"))
                        BoxRecs(idx).ToolVersMinor = CInt(BoxRow.Item("ToolVersMinor"))
                        BoxRecs(idx).ScanState = CInt(BoxRow.Item("ScanState"))
                        BoxRecs(idx).UpdateRequired = CBool(BoxRow.Item("UpdateRequired"))
                        BoxRecs(idx).ResetRequired = CBool(BoxRow.Item("ResetRequired"))
                        BoxRecs(idx).LastUpdateName = CStr(BoxRow.Item("LastUpdateName"))
                        BoxRecs(idx).LastUpdateTime = CStr(BoxRow.Item("LastUpdateTime"))
                        BoxRecs(idx).LogLevel = CInt(BoxRow.Item("loglevel"))
                        BoxRecs(idx).DialCodeLength = CInt(BoxRow.Item("dialcodelength"))
                        BoxRecs(idx).BoxTimeZone = CInt(BoxRow.Item("boxtimezone"))
                        BoxRecs(idx).StartupRev = CStr(BoxRow.Item("StartupRev"))
                    End If
                Next idx
                bAcceptable = True
            End If

            dsData.Dispose()
            DA.Dispose()
            dsData = Nothing
            DA = Nothing
            GetBoxes = bAcceptable

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetBoxes = bAcceptable
        Finally
            ' Finally runs on both the normal path and the error path. When the result is not
            ' acceptable, it clears the array so that NumRecs and BoxRecs never disagree.
            If bAcceptable = False Then
                'empty any record set and zero count:
                Erase BoxRecs
                iNumRecs = 0
            End If
            NumRecs = iNumRecs
        End Try

    End Function

    ''' <summary>
    ''' Returns the IPAddress stored for MacNum, or an empty string when no row matches or the query
    ''' fails.
    ''' </summary>
    Public Function GetBoxIPAddress(ByVal MacNum As String) As String

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim sIPAddr As String

        Try
            szCmd = "SELECT IPAddress FROM BOXES WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            ' ExecuteScalar gives Nothing when no row matches, and CStr passes Nothing through,
            ' which the next line turns into an empty string.
            sIPAddr = CStr(CmdSQL.ExecuteScalar)
            If sIPAddr Is Nothing Then sIPAddr = ""
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetBoxIPAddress = sIPAddr

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetBoxIPAddress = ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the BoxName stored for MacNum, or an empty string when no row matches or the query
    ''' fails.
    ''' </summary>
    Public Function GetBoxName(ByVal MacNum As String) As String

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim sBoxName As String

        Try
            szCmd = "SELECT BoxName FROM BOXES WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            sBoxName = CStr(CmdSQL.ExecuteScalar)
            If sBoxName Is Nothing Then sBoxName = ""
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetBoxName = sBoxName

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetBoxName = ""
        End Try

    End Function

    ''' <summary>
    ''' Returns the DevType for MacNum, or -1 when no row matches or the query fails. Because Dev is
    ''' set before the query, the Catch block also returns -1.
    ''' </summary>
    Public Function GetDeviceType(ByVal MacNum As String) As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim Dev As Integer
        Dim oDev As Object

        'set defaults:
        Try
            Dev = -1
            szCmd = "SELECT DevType FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            oDev = CmdSQL.ExecuteScalar
            ' The Nothing check covers an unknown MAC. A DBNull value would make CInt throw, which
            ' the Catch block turns into -1.
            If oDev IsNot Nothing Then Dev = CInt(oDev)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetDeviceType = Dev

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetDeviceType = Dev
        End Try

    End Function

    ''' <summary>
    ''' Collects the distinct DialCodeLength values among boxes in the ScanStates.StateLoaded state,
    ''' and NumValues receives how many distinct values there are. DialCodeLength is filled only
    ''' when exactly one value exists; otherwise it stays 0. For example, loaded boxes with lengths
    ''' 4, 4 and 6 give NumValues = 2 and DialCodeLength = 0. Returns True when the query runs; on
    ''' error it returns False and both outputs are 0.
    ''' </summary>
    Public Function GetDialCodeLength(ByRef DialCodeLength As Integer, ByRef NumValues As Integer) As Boolean

        Dim DA As OleDbDataAdapter
        Dim dsData As DataSet
        Dim sSQL As String
        Dim bAcceptable As Boolean
        Dim sTable As String

        Try
            'set defaults:
            bAcceptable = False
            NumValues = 0
            DialCodeLength = 0

            sTable = "BOXES"
            sSQL = "SELECT DISTINCT DialCodeLength FROM BOXES " & _
                   "WHERE ScanState=" & CStr(ScanStates.StateLoaded)

            DA = New OleDbDataAdapter(sSQL, dbConn)
            dsData = New DataSet

            DA.Fill(dsData, sTable)

            NumValues = dsData.Tables(sTable).Rows.Count
            If NumValues = 0 Then
                bAcceptable = True
            Else
                ' With several differing values, no single length applies, so the output is left
                ' at 0 and the caller reads NumValues to tell this apart from an empty result.
                If NumValues = 1 Then
                    DialCodeLength = CInt(dsData.Tables(sTable).Rows(0)("DialCodeLength"))
                End If
                bAcceptable = True
            End If

            dsData.Dispose()
            DA.Dispose()

            dsData = Nothing
            DA = Nothing

            GetDialCodeLength = bAcceptable

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            NumValues = 0
            DialCodeLength = 0
            GetDialCodeLength = bAcceptable
        End Try

    End Function

    ''' <summary>
    ''' Returns the largest Channels value in BOXES, or 0 when the table is empty or the query
    ''' fails.
    ''' </summary>
    Public Function GetMaxNumChannels() As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim Channels As Integer
        Dim oChn As Object

        'set defaults:
        Try
            Channels = 0
            szCmd = "SELECT MAX(Channels) FROM BOXES"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            oChn = CmdSQL.ExecuteScalar
            ' MAX over an empty table returns one row holding NULL, which arrives as DBNull rather
            ' than Nothing, so both checks are needed before CInt.
            If oChn IsNot Nothing AndAlso Not IsDBNull(oChn) Then Channels = CInt(oChn)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetMaxNumChannels = Channels

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetMaxNumChannels = Channels
        End Try

    End Function

    ''' <summary>
    ''' Counts all rows in BOXES, returning 0 on error. COUNT always yields one numeric row, so
    ''' ExecuteScalar returns a number even for an empty table.
    ''' </summary>
    Public Function GetNumBoxes() As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim iNumBoxes As Integer

        'set defaults:
        Try
            iNumBoxes = 0
            szCmd = "SELECT COUNT(*) FROM BOXES"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            iNumBoxes = CInt(CmdSQL.ExecuteScalar)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetNumBoxes = iNumBoxes

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetNumBoxes = iNumBoxes
        End Try

    End Function

    ''' <summary>
    ''' Counts the boxes whose ScanState equals the given value, returning 0 on error.
    ''' </summary>
    Public Function GetNumBoxes(ByVal ScanState As Integer) As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim iNumBoxes As Integer

        'set defaults:
        Try
            iNumBoxes = 0
            szCmd = "SELECT COUNT(*) FROM BOXES WHERE ScanState=" & CStr(ScanState)
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            iNumBoxes = CInt(CmdSQL.ExecuteScalar)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetNumBoxes = iNumBoxes

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetNumBoxes = iNumBoxes
        End Try

    End Function

    ''' <summary>
    ''' Returns the Channels value for MacNum. For an unknown MAC, ExecuteScalar gives Nothing and
    ''' CInt(Nothing) is 0. A failed query also returns 0.
    ''' </summary>
    Public Function GetNumChannels(ByVal MacNum As String) As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim iNumChnls As Integer

        'set defaults:
        Try
            iNumChnls = 0
            szCmd = "SELECT Channels FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            iNumChnls = CInt(CmdSQL.ExecuteScalar)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetNumChannels = iNumChnls

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetNumChannels = iNumChnls
        End Try

    End Function

    ''' <summary>
    ''' Returns the Inputs value for MacNum; it gives 0 for an unknown MAC or a failed query, the
    ''' same way as GetNumChannels.
    ''' </summary>
    Public Function GetNumInputs(ByVal MacNum As String) As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim iNumInps As Integer

        'set defaults:
        Try
            iNumInps = 0
            szCmd = "SELECT Inputs FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            iNumInps = CInt(CmdSQL.ExecuteScalar)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetNumInputs = iNumInps

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetNumInputs = iNumInps
        End Try

    End Function

    ''' <summary>
    ''' Returns the Relays value for MacNum; it gives 0 for an unknown MAC or a failed query, the
    ''' same way as GetNumChannels.
    ''' </summary>
    Public Function GetNumRelays(ByVal MacNum As String) As Integer

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim iNumRelays As Integer

        'set defaults:
        Try
            iNumRelays = 0
            szCmd = "SELECT Relays FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            iNumRelays = CInt(CmdSQL.ExecuteScalar)
            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetNumRelays = iNumRelays

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetNumRelays = iNumRelays
        End Try

    End Function

    ''' <summary>
    ''' Puts the ScanState for MacNum into ScanState and returns True when the query runs. For an
    ''' unknown MAC, CInt(Nothing) gives 0 and the result is still True, so True alone does not
    ''' prove that the box exists.
    ''' </summary>
    Public Function GetScanState(ByVal MacNum As String, ByRef ScanState As Integer) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim bGotState As Boolean

        'set defaults:
        Try
            bGotState = False
            ScanState = 0

            szCmd = "SELECT ScanState FROM BOXES WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            Dim IState As Integer = CInt(CmdSQL.ExecuteScalar)
            ScanState = IState

            bGotState = True

            CmdSQL.Dispose()
            CmdSQL = Nothing

            GetScanState = bGotState

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetScanState = bGotState
        End Try

    End Function

    ''' <summary>
    ''' Reports whether IPAddr is already held by a box other than MacNum. The BOXES table is
    ''' checked first, then the EditIP column of the NETWORK table. Excluding MacNum means a box's
    ''' own current address never counts as in use.
    ''' </summary>
    Public Function IPAddressInUse(ByVal IPAddr As String, ByVal MacNum As String) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szCmd As String
        Dim sIPAddr As String
        Dim bIsInUse As Boolean

        Try
            'set defaults:
            bIsInUse = False

            'First, check for use in the BOXES table:
            szCmd = "SELECT MacNum FROM BOXES WHERE (IPAddress='" & FixString(IPAddr) & _
                    "') AND (MacNum <> '" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szCmd, dbConn)
            sIPAddr = CStr(CmdSQL.ExecuteScalar)
            ' Len treats Nothing as length 0, so a missing row leaves bIsInUse False without a
            ' separate null check.
            If Len(sIPAddr) > 0 Then bIsInUse = True
            ' The NETWORK query runs only when BOXES found no conflict. It reuses the same command
            ' object by replacing its CommandText.
            If bIsInUse = False Then
                ' if not found in BOXES table then check NETWORK table:
                szCmd = "SELECT MacNum FROM NETWORK WHERE (EditIP='" & FixString(IPAddr) & _
                        "') AND (MacNum <> '" & FixString(MacNum) & "')"
                CmdSQL.CommandText = szCmd
                sIPAddr = ""
                sIPAddr = CStr(CmdSQL.ExecuteScalar)
                If Len(sIPAddr) > 0 Then bIsInUse = True
            End If
            CmdSQL.Dispose()
            CmdSQL = Nothing

            IPAddressInUse = bIsInUse

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            IPAddressInUse = bIsInUse
        End Try

    End Function

    ''' <summary>
    ''' Writes dialcodelength for one box. Returns True only when exactly one row was changed, so an
    ''' unknown MAC gives 0 hits and False.
    ''' </summary>
    Public Function SetBoxDialCodeLength(ByVal MacNum As String, ByVal DialCodeLength As Integer) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET dialcodelength=" & CStr(DialCodeLength) & _
                    " WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxDialCodeLength = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxDialCodeLength = bSet
        End Try

    End Function

    ''' <summary>
    ''' Sets UpdateRequired to IsRequired for each MAC in MacsToSet through an in-memory DataSet.
    ''' Only rows whose flag differs are loaded. When setting the flag, rows are further limited to
    ''' the scan states from BuildStateCondition with StateForUpdate. MACs outside that set are
    ''' skipped silently, and the result is still True. For example, with MacsToSet = {A, B} where
    ''' only A is loaded, A is changed and True is returned.
    ''' </summary>
    Public Function SetBoxesUpdateRequired(ByVal IsRequired As Boolean, _
                                           ByVal MacsToSet As ArrayList) As Boolean

        Dim DA As OleDbDataAdapter
        Dim Bldr As OleDbCommandBuilder
        Dim dsData As DataSet
        Dim MRow As DataRow
        Dim Rows() As DataRow
        Dim sSQL As String
        Dim bUpdated As Boolean
        Dim idx As Integer
        Dim bSet As Boolean
        Dim sTable As String
        Dim StateCond As String

        Try
            'set defaults:
            bSet = False
            ' A missing list and an empty list are both treated as done, so the result is True and
            ' the database is not touched.
            If MacsToSet Is Nothing Then
                bSet = True 'no action since no macs to set
            ElseIf MacsToSet.Count = 0 Then
                bSet = True 'no action since no macs to set
            Else
                sTable = "BOXES"
                sSQL = "SELECT MacNum, UpdateRequired FROM BOXES " & _
                       "WHERE (UpdateRequired <> " & CStr(IsRequired) & ") "
                If IsRequired Then
                    'If setting the update required flag then only choose boxes in proper scanstate
                    StateCond = BuildStateCondition("ScanState", StateConditionTypes.StateForUpdate)
                    If Len(StateCond) > 0 Then
                        sSQL &= "AND (" & StateCond & ") "
                    End If
                End If
                sSQL &= "ORDER BY MacNum"

                DA = New OleDbDataAdapter(sSQL, dbConn)
                dsData = New DataSet

                ' FillSchema loads the column and key information from the source into the table
                ' before the rows are filled.
                DA.FillSchema(dsData, SchemaType.Source, sTable)
                DA.Fill(dsData, sTable)
                If dsData.Tables(sTable).Rows.Count = 0 Then
                    bSet = True 'no updates were required
                Else
                    bUpdated = False
                    For idx = 0 To MacsToSet.Count - 1
                        Rows = Nothing
                        ' Select filters the rows already in memory using DataTable expression
                        ' syntax. Only the first match is changed.
                        sSQL = "MacNum='" & MacsToSet(idx) & "'"
                        Rows = dsData.Tables(sTable).Select(sSQL)
                        If Rows.Length > 0 Then
                            MRow = Rows(0)
                            MRow("UpdateRequired") = IsRequired
                            bUpdated = True
                        End If
                    Next idx
                    ' The command builder and Update run only when at least one row changed.
                    ' Update writes the modified rows back to BOXES, and AcceptChanges then marks
                    ' them unchanged in the DataSet.
                    If bUpdated Then
                        Bldr = New OleDbCommandBuilder(DA)
                        DA.UpdateCommand = Bldr.GetUpdateCommand
                        DA.Update(dsData, sTable)
                        dsData.AcceptChanges()
                        Bldr.Dispose()
                        Bldr = Nothing
                    End If
                    ' True here means the pass completed; it does not mean any row was actually
                    ' written.
                    bSet = True
                End If

                dsData.Dispose()
                DA.Dispose()
                dsData = Nothing
                DA = Nothing
            End If

            SetBoxesUpdateRequired = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxesUpdateRequired = bSet
        End Try
    End Function

    ''' <summary>
    ''' Writes Model, Channels, Inputs and Relays for one box in a single UPDATE. Returns True only
    ''' when exactly one row was changed.
    ''' </summary>
    Public Function SetBoxFactoryInfo(ByVal MacNum As String, ByVal Model As String, _
                                      ByVal Channels As Integer, ByVal Inputs As Integer, _
                                      ByVal Relays As Integer) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET Model='" & FixString(Model) & _
                       "', Channels=" & CStr(Channels) & _
                       ", Inputs=" & CStr(Inputs) & _
                       ", Relays=" & CStr(Relays) & " WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxFactoryInfo = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxFactoryInfo = bSet
        End Try

    End Function

    ''' <summary>
    ''' Stores the last update name and time for one box. The time is written as text, exactly as
    ''' passed. Returns True only when exactly one row was changed.
    ''' </summary>
    Public Function SetBoxLastUpdate(ByVal MacNum As String, ByVal LastUpdateName As String, _
                                     ByVal LastUpdateTime As String) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET lastupdatename='" & FixString(LastUpdateName) & _
                       "', lastupdatetime='" & FixString(LastUpdateTime) & _
                       "' WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxLastUpdate = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxLastUpdate = bSet
        End Try

    End Function

    ''' <summary>
    ''' Writes loglevel for one box. Returns True only when exactly one row was changed.
    ''' </summary>
    Public Function SetBoxLogLevel(ByVal MacNum As String, ByVal LogLevel As Integer) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET loglevel=" & CStr(LogLevel) & _
                       " WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxLogLevel = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxLogLevel = bSet
        End Try

    End Function

    ''' <summary>
    ''' Renames one box. Returns True only when exactly one row was changed.
    ''' </summary>
    Public Function SetBoxName(ByVal MacNum As String, ByVal BoxName As String) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET BoxName='" & FixString(BoxName) & _
                       "' WHERE (MacNum='" & FixString(MacNum) & "')"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxName = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxName = bSet
        End Try

    End Function

    ''' <summary>
    ''' Writes ResetRequired for one box, with CStr putting "True" or "False" into the SQL. Returns
    ''' True only when exactly one row was changed.
    ''' </summary>
    Public Function SetBoxResetRequired(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET ResetRequired=" & CStr(IsRequired) & _
                                         " WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxResetRequired = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxResetRequired = bSet
        End Try

    End Function

    ''' <summary>
    ''' Writes ScanState for one box. Returns True only when exactly one row was changed, so an
    ''' unknown MAC gives False.
    ''' </summary>
    Public Function SetBoxScanState(ByVal MacNum As String, ByVal ScanState As Integer) As Boolean

        Dim CmdSQL As OleDbCommand
        Dim szSQL As String
        Dim iHits As Integer
        Dim bSet As Boolean

        Try
            'set defaults:
            bSet = False

            szSQL = "UPDATE BOXES SET ScanState=" & CStr(ScanState) & _
                                         " WHERE MacNum='" & FixString(MacNum) & "'"
            CmdSQL = New OleDbCommand(szSQL, dbConn)
            iHits = CmdSQL.ExecuteNonQuery
            If iHits = 1 Then bSet = True
            CmdSQL.Dispose()
            CmdSQL = Nothing

            SetBoxScanState = bSet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetBoxScanState = bSet
        End Try

    End Function


End Class
