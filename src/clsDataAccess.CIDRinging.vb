Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VIP102Tool.DataItems

Partial Public Class clsDataAccess
    Implements IDisposable

#Region " Private Member Vars"
#End Region

    ''' <summary>
    ''' Sets the dial code of one channel row identified by MacNum and Channel, optionally copying
    ''' it to the CID name and number columns. Returns True only if exactly one row was updated.
    ''' </summary>
    Public Function UpdateChannelCode( _
        ByVal MacNum As String, _
        ByVal Channel As Integer, _
        ByVal DialCode As String, _
        ByVal UseForCIDName As Boolean, _
        ByVal UseForCIDNumber As Boolean) As Boolean

        Dim cmd As OleDbCommand
        Dim RecsAffected As Integer
        Dim Success As Boolean = False
        Dim fixedDialCode As String
        Dim fixedMacNum As String
        Dim sql As String

        Try
            fixedDialCode = FixString(DialCode)
            fixedMacNum = FixString(MacNum)
            ' When requested, the CID name and number columns get the same dial-code text as the
            ' dialcode column.
            sql = "UPDATE CHANNELS SET dialcode='" & fixedDialCode & "'"
            If UseForCIDName Then
                sql = sql & ", cidname='" & fixedDialCode & "'"
            End If
            If UseForCIDNumber Then
                sql = sql & ", cidnumber='" & fixedDialCode & "'"
            End If
            sql = sql & " WHERE (MacNum='" & fixedMacNum & "') AND " & _
                "(Channel=" & CStr(Channel) & ")"

            cmd = New OleDbCommand(sql, dbConn)
            RecsAffected = cmd.ExecuteNonQuery()
            ' If no row matches, or more than one does, Success stays False and the cleanup below
            ' is skipped. When several rows match, all of them have still received the new dial
            ' code.
            If RecsAffected = 1 Then Success = True

            'Also remove references to this DialCode in the Channels 
            'Auto-Destination, Fwd-on-Busy and Fwd-on-Noanswer columns. 

            If Success Then
                ' Each cleanup statement touches only the row just updated. It clears a column
                ' whose value now equals that row's own dial code, storing an empty string rather
                ' than NULL.
                sql = "UPDATE CHANNELS SET autodestination='' " & _
                    "WHERE (MacNum='" & fixedMacNum & "') AND " & _
                    "(Channel=" & CStr(Channel) & ") AND " & _
                    "(autodestination='" & fixedDialCode & "')"
                cmd.CommandText = sql
                ' A count of zero is normal for the cleanup statements, so their counts are not
                ' checked.
                RecsAffected = cmd.ExecuteNonQuery()

                sql = "UPDATE CHANNELS SET fwdbusy='' " & _
                    "WHERE (MacNum='" & fixedMacNum & "') AND " & _
                    "(Channel=" & CStr(Channel) & ") AND " & _
                    "(fwdbusy='" & fixedDialCode & "')"
                cmd.CommandText = sql
                RecsAffected = cmd.ExecuteNonQuery()

                sql = "UPDATE CHANNELS SET fwdnoanswer='' " & _
                    "WHERE (MacNum='" & fixedMacNum & "') AND " & _
                    "(Channel=" & CStr(Channel) & ") AND " & _
                    "(fwdnoanswer='" & fixedDialCode & "')"
                cmd.CommandText = sql
                RecsAffected = cmd.ExecuteNonQuery()
            End If

            cmd.Dispose()
            cmd = Nothing
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            ' The result reflects only the first UPDATE. An error in one of the cleanup statements
            ' is logged, but True is still returned.
            Return Success
        End Try
    End Function

#Region " CIDRINGING Table Methods"
    ''' <summary>
    ''' Inserts one CIDRINGING row per element as given. It does not check for existing rows and
    ''' does not flag boxes. Nothing or an empty array returns True without touching the database.
    ''' </summary>
    Public Function AddCIDRinging( _
        ByVal CIDRecs() As dbCIDRinging) As Boolean

        Dim adp As OleDbDataAdapter
        Dim cmdB As OleDbCommandBuilder
        Dim dr As DataRow
        Dim ds As DataSet
        Dim i As Integer
        Dim Success As Boolean
        Dim sql As String
        Dim TableName As String

        Try
            If CIDRecs Is Nothing Then
                Success = True
            ElseIf CIDRecs.Length = 0 Then
                Success = True
            Else
                TableName = "CIDRINGING"
                ' WHERE 1=2 returns no rows. This select only gives NewRow the table's columns and
                ' gives the command builder a source for the INSERT.
                sql = "SELECT * FROM CIDRINGING WHERE 1=2"
                adp = New OleDbDataAdapter(sql, dbConn)
                ds = New DataSet
                adp.FillSchema(ds, SchemaType.Source, TableName)
                adp.Fill(ds, TableName)
                For i = 0 To CIDRecs.Length - 1
                    dr = ds.Tables(TableName).NewRow
                    dr.Item("MacNum") = CIDRecs(i).MacNum
                    dr.Item("FromMin") = CIDRecs(i).FromMin
                    dr.Item("FromMax") = CIDRecs(i).FromMax
                    dr.Item("Destination") = CIDRecs(i).Destination
                    ds.Tables(TableName).Rows.Add(dr)
                Next i
                cmdB = New OleDbCommandBuilder(adp)
                adp.InsertCommand = cmdB.GetInsertCommand
                adp.Update(ds, TableName)
                ds.AcceptChanges()
                Success = True

                cmdB.Dispose()
                ds.Dispose()
                adp.Dispose()
                cmdB = Nothing
                ds = Nothing
                adp = Nothing
            End If
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return Success
        End Try
    End Function

    Public Function AddEditCIDRinging( _
        ByVal CIDRec As dbCIDRinging, _
        ByVal FromMin As String, _
        ByVal FromMax As String) As Boolean

        'Returns True if CIDRINGING table was updated with no errors, False otherwise.
        'The affected boxes are determined by the DevType and ScanState conditions.
        'If FromMin is non-blank, FromMin and FromMax identify the existing range
        'entry of each affected box; that entry is updated with the FromMin, FromMax
        'and Destination values in CIDRec, and boxes without it get a new entry.
        'If FromMin is blank, a new entry built from CIDRec is added for every
        'affected box.

        Dim boxFound As Boolean
        Dim boxRec As DataRow
        Dim boxTable As String
        Dim boxAdp As OleDbDataAdapter
        Dim boxDS As DataSet

        Dim cidringingRec As DataRow
        Dim cidringingTable As String
        Dim cidringingAdp As OleDbDataAdapter
        Dim cidringingDS As DataSet

        Dim cmdB As OleDbCommandBuilder
        Dim foundRecs() As DataRow
        Dim DevCondition As String
        Dim i As Integer
        Dim isDifferent As Boolean
        Dim MacNum As String
        Dim StateCondition As String
        Dim sql As String
        Dim UpdateRequired As Boolean

        Dim Destination As String
        Dim recFromMax As String
        Dim recFromMin As String
        Dim NumRecs As Integer
        Dim Success As Boolean

        Try
            Success = False
            UpdateRequired = False
            boxFound = False
            recFromMin = CIDRec.FromMin
            recFromMax = CIDRec.FromMax
            Destination = CIDRec.Destination
            DevCondition = BuildDevCondition("DevType", DevConditionTypes.CIDRinging)
            StateCondition = BuildStateCondition("ScanState", StateConditionTypes.StateForUpdate)
            ' If either condition comes back empty, nothing is read or written and False is
            ' returned.
            If Len(DevCondition) > 0 And Len(StateCondition) > 0 Then

                'Grab the relevant Box information.
                boxTable = "BOXES"
                ' The command builder derives the BOXES UPDATE from this SELECT, so the table's
                ' key must stay among the selected columns. Only UpdateRequired is changed.
                sql = "SELECT MacNum, UpdateRequired FROM BOXES WHERE (" & _
                    DevCondition & ") AND (" & StateCondition & ") " & _
                    "ORDER BY MacNum"
                boxAdp = New OleDbDataAdapter(sql, dbConn)
                boxDS = New DataSet
                boxAdp.FillSchema(boxDS, SchemaType.Source, boxTable)
                boxAdp.Fill(boxDS, boxTable)
                NumRecs = boxDS.Tables(boxTable).Rows.Count
                If NumRecs > 0 Then

                    'Grab the existing CIDRinging info for these boxes.
                    'If FromMin is specified, grab info only for records
                    'where the range defined by FromMin, and FromMax matches
                    'the values passed in; otherwise, grab only the table schema.
                    If Len(FromMin) > 0 Then
                        ' Rows are read for every box holding this range and matched per box
                        ' below. Rows of boxes outside the device and state conditions are never
                        ' changed.
                        sql = "SELECT * FROM CIDRINGING WHERE (FromMin='" & _
                            FixString(FromMin) & "') AND (FromMax='" & _
                            FixString(FromMax) & "') ORDER BY MacNum"
                    Else
                        ' With no rows loaded, every affected box gets a new entry. The schema
                        ' alone is enough for NewRow and for the command builder.
                        sql = "SELECT * FROM CIDRINGING WHERE 1=2"
                    End If
                    cidringingTable = "CIDRINGING"
                    cidringingAdp = New OleDbDataAdapter(sql, dbConn)
                    cidringingDS = New DataSet
                    cidringingAdp.FillSchema(cidringingDS, SchemaType.Source, cidringingTable)
                    cidringingAdp.Fill(cidringingDS, cidringingTable)

                    For i = 0 To NumRecs - 1
                        isDifferent = False
                        cidringingRec = Nothing
                        boxRec = boxDS.Tables(boxTable).Rows(i)
                        MacNum = CStr(boxRec.Item("MacNum"))

                        'Only look for existing CIDRinging entries if FromMin is specified... 
                        If Len(FromMin) > 0 Then
                            foundRecs = Nothing
                            ' This is a DataTable.Select filter over the rows already loaded, not
                            ' SQL sent to the database.
                            sql = "MacNum='" & MacNum & "'"
                            foundRecs = cidringingDS.Tables(cidringingTable).Select(sql)
                            If foundRecs.Length > 0 Then
                                ' Only the first row with this MacNum is edited. Any further rows
                                ' of the same box and range are left unchanged.
                                cidringingRec = foundRecs(0)
                            End If
                        End If

                        ' A blank FromMin always reaches the add branch. A found row is rewritten
                        ' in place, FromMin and FromMax included. A CIDRec with a different range
                        ' therefore moves that box's entry to the new range. Only differing
                        ' columns count as a change.
                        If cidringingRec Is Nothing Then

                            'Entry was not found in CIDRINGING table. Add a new one now.
                            cidringingRec = cidringingDS.Tables(cidringingTable).NewRow
                            cidringingRec.Item("MacNum") = MacNum
                            cidringingRec.Item("FromMin") = recFromMin
                            cidringingRec.Item("FromMax") = recFromMax
                            cidringingRec.Item("Destination") = Destination
                            cidringingDS.Tables(cidringingTable).Rows.Add(cidringingRec)
                            UpdateRequired = True
                            isDifferent = True
                        ElseIf _
                        (cidringingRec.Item("FromMin") <> recFromMin) Or _
                        (cidringingRec.Item("FromMax") <> recFromMax) Or _
                        (cidringingRec.Item("Destination") <> Destination) Then

                            'A CIDRinging entry was found but one or more fields differ from
                            'those passed in and need to be updated...
                            cidringingRec.Item("FromMin") = recFromMin
                            cidringingRec.Item("FromMax") = recFromMax
                            cidringingRec.Item("Destination") = Destination
                            UpdateRequired = True
                            isDifferent = True
                        End If

                        If isDifferent Then
                            'Mark the box record as requiring update only if it
                            'isn't already marked so... 
                            If boxRec.Item("UpdateRequired") <> True Then
                                boxRec.Item("UpdateRequired") = True
                                boxFound = True
                            End If
                        End If
                    Next i

                    ' This local flag means CIDRINGING holds pending inserts or edits. It is
                    ' separate from the BOXES column of the same name.
                    If UpdateRequired Then
                        cmdB = New OleDbCommandBuilder(cidringingAdp)
                        cidringingAdp.InsertCommand = cmdB.GetInsertCommand
                        cidringingAdp.UpdateCommand = cmdB.GetUpdateCommand
                        cidringingAdp.Update(cidringingDS, cidringingTable)
                        cidringingDS.AcceptChanges()
                        cmdB.Dispose()
                        cmdB = Nothing
                    End If

                    'Consider update a success if FromMin was specified; otherwise
                    'only if at least one range entry was added.
                    If Len(FromMin) > 0 Then
                        ' When FromMin is given, the result is True even if no box needed a
                        ' change.
                        Success = True
                    Else
                        Success = UpdateRequired
                    End If

                    'Update the BOX records for any affected boxes. 
                    If boxFound Then
                        ' Success has already been set at this point, so an error in this save is
                        ' logged but that value is still returned. The CIDRINGING changes have
                        ' been saved by then either way.
                        cmdB = New OleDbCommandBuilder(boxAdp)
                        boxAdp.UpdateCommand = cmdB.GetUpdateCommand
                        boxAdp.Update(boxDS, boxTable)
                        boxDS.AcceptChanges()
                        cmdB.Dispose()
                        cmdB = Nothing
                    End If

                    cidringingDS.Dispose()
                    cidringingAdp.Dispose()
                    cidringingDS = Nothing
                    cidringingAdp = Nothing
                End If
                boxDS.Dispose()
                boxAdp.Dispose()
                boxDS = Nothing
                boxAdp = Nothing
            End If
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return Success
        End Try
    End Function

    Public Function CIDRingingRangeInUse( _
        ByVal FromMin As String, _
        ByVal FromMax As String) As Boolean

        'Returns True if at least one box is associated with the CIDRINGING range 
        'entry identified by FromMin, FromMax; False if not.

        Dim cmd As OleDbCommand
        Dim RangeInUse As Boolean = False
        Dim sql As String
        Dim value As String

        Try
            sql = "SELECT MacNum FROM CIDRINGING WHERE (FromMin='" & _
                FixString(FromMin) & "') AND (FromMax='" & FixString(FromMax) & "')"
            cmd = New OleDbCommand(sql, dbConn)
            ' ExecuteScalar gives the MacNum of the first matching row, or Nothing when no row
            ' matches; either way Len then returns 0. A matching row with a blank MacNum is also
            ' treated as not in use.
            value = CStr(cmd.ExecuteScalar)
            If Len(value) > 0 Then RangeInUse = True
            cmd.Dispose()
            cmd = Nothing
            Return RangeInUse
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            ' An error also returns False, the same result as an unused range.
            Return RangeInUse
        End Try
    End Function

    Public Function DeleteCIDRingingEntries( _
        ByVal FromMin As String, _
        ByVal FromMax As String) As Boolean

        'Deletes 0 or more entries from the CIDRINGING table matching ranges defined
        'by FromMin, FromMax. If either argument is blank, all CIDRINGING entries are
        'deleted. Returns True if no error encountered, False otherwise.

        Dim cmd As OleDbCommand
        Dim RecsAffected As Integer
        Dim Success As Boolean
        Dim sql As String

        Try
            sql = "DELETE * FROM CIDRINGING"
            ' Both bounds must be non-blank for the filter to apply. A single blank bound deletes
            ' every row in the table.
            If Len(FromMin) > 0 And Len(FromMax) > 0 Then
                sql = sql & " WHERE (FromMin='" & FixString(FromMin) & _
                    "') AND (FromMax='" & FixString(FromMax) & "')"
            End If
            cmd = New OleDbCommand(sql, dbConn)
            RecsAffected = cmd.ExecuteNonQuery
            cmd.Dispose()
            cmd = Nothing
            ' Returns True even when nothing matched, because the row count is not used.
            Success = True
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return False
        End Try
    End Function

    Public Function GetAllCIDRingingMacs( _
        ByVal FromMin As String, _
        ByVal FromMax As String, _
        ByRef MacNums As ArrayList) As Boolean

        'Returns the MacNums being used by Boxes with CIDRINGING records defined
        'by FromMin, FromMax range. If either FromMin or FromMax is blank, retrieves
        'MacNums for ALL CIDRINGING records. Returns True if no error( even if
        'no records found), False otherwise.

        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim ds As DataSet
        Dim isOK As Boolean = False
        Dim sql As String
        Dim TableName As String

        Try
            ' The caller's list is replaced, never appended to. After an error it holds the
            ' MacNums added before the failure.
            MacNums = New ArrayList
            MacNums.Clear()

            TableName = "CIDRINGING"
            ' A blank in either bound returns the MacNums of all ranges. GetCIDRingingByRange
            ' instead matches a blank literally.
            If Len(FromMin) > 0 And Len(FromMax) > 0 Then
                sql = "SELECT DISTINCT MacNum FROM CIDRINGING WHERE " & _
                    "(FromMin='" & FixString(FromMin) & "') AND (FromMax='" & _
                    FixString(FromMax) & "') ORDER BY MacNum"
            Else
                sql = "SELECT DISTINCT MacNum FROM CIDRINGING ORDER BY MacNum"
            End If

            'Retrieve the matching records...
            adp = New OleDbDataAdapter(sql, dbConn)
            ds = New DataSet
            adp.Fill(ds, TableName)
            For Each dr In ds.Tables(TableName).Rows
                MacNums.Add(dr.Item("MacNum"))
            Next dr

            isOK = True
            ds.Dispose()
            adp.Dispose()
            ds = Nothing
            adp = Nothing
            Return isOK
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return isOK
        End Try
    End Function

    Public Function GetAllCIDRinging( _
        ByRef CIDRecs() As dbCIDRinging, _
        ByRef NumRecs As Integer, _
        ByVal UniqueOnly As Boolean) As Boolean

        'Returns Numrecs = 0, CIDRecs = Nothing and True if no error and no records
        'are retrieved. Returns NumRecs > 0, CIDRecs points to array of dbCIDRinging
        'elements and True if no error and records were retrieved. Returns False and 
        'NumRecs = 0 and CIDrecs = Nothing if error arose. If UniqueOnly is True,
        'AllCIDRingingQuery is used to retrieve only unique FromMin, FromMax ranges 
        'in the CIDRINGING table; if False, ALL records are retrieved and ordered by
        'FromMin, FromMax, Destination, MacNum. 

        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim ds As DataSet
        Dim i As Integer
        Dim isOK As Boolean

        Try
            Dim sql As String
            Dim TableName As String
            Try
                TableName = "CIDRINGING"
                If UniqueOnly Then
                    ' AllCIDRingingQuery is read from the database and must return FromMin,
                    ' FromMax and Destination. MacNum is not read from it, so it is not set in
                    ' this mode.
                    sql = "SELECT * FROM AllCIDRingingQuery"
                Else
                    sql = "SELECT * FROM CIDRINGING ORDER BY " & _
                        "FromMin, FromMax, Destination, MacNum"
                End If
                adp = New OleDbDataAdapter(sql, dbConn)
                ds = New DataSet
                adp.Fill(ds, TableName)
                NumRecs = ds.Tables(TableName).Rows.Count
                If NumRecs = 0 Then
                    CIDRecs = Nothing
                    isOK = True
                Else
                    ReDim CIDRecs(0 To NumRecs - 1)
                    For i = 0 To NumRecs - 1
                        dr = ds.Tables(TableName).Rows(i)
                        CIDRecs(i) = New dbCIDRinging
                        If Not UniqueOnly Then
                            CIDRecs(i).MacNum = CStr(dr.Item("MacNum"))
                        End If
                        CIDRecs(i).FromMin = CStr(dr.Item("FromMin"))
                        CIDRecs(i).FromMax = CStr(dr.Item("FromMax"))
                        CIDRecs(i).Destination = CStr(dr.Item("Destination"))
                    Next i
                    isOK = True
                End If

                ds.Dispose()
                adp.Dispose()
                ds = Nothing
                adp = Nothing
                Return isOK
            Catch exp As Exception
                ErrorLog.WriteException(exp)
                Return isOK
            End Try
        Finally
            ' This Finally also runs after the Return in the inner Try. On any failure the caller
            ' therefore gets CIDRecs = Nothing and NumRecs = 0, never a partly filled array.
            If Not isOK Then
                CIDRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function


    Public Function GetCIDRingingByBox( _
        ByRef CIDRecs() As dbCIDRinging, _
        ByRef NumRecs As Integer, _
        ByVal MacNum As String) As Boolean

        'Returns Numrecs = 0, CIDRecs = Nothing and True if no error and no records
        'are retrieved. Returns NumRecs > 0, CIDRecs is set to dbCIDRinging array
        '(sorted by FromMin, FromMax, Destination) and True if no error and records
        'were retrieved. Returns False, NumRecs = 0 and CIDRecs = Nothing if error 
        'arose.

        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim ds As DataSet
        Dim i As Integer
        Dim isOK As Boolean

        Try
            Dim sql As String
            Dim TableName As String
            Try
                TableName = "CIDRINGING"
                sql = "SELECT * FROM CIDRINGING WHERE MacNum='" & _
                    FixString(MacNum) & "' ORDER BY FromMin, FromMax, Destination"
                adp = New OleDbDataAdapter(sql, dbConn)
                ds = New DataSet
                adp.Fill(ds, TableName)
                NumRecs = ds.Tables(TableName).Rows.Count
                If NumRecs = 0 Then
                    CIDRecs = Nothing
                    isOK = True
                Else
                    ReDim CIDRecs(0 To NumRecs - 1)
                    For i = 0 To NumRecs - 1
                        dr = ds.Tables(TableName).Rows(i)
                        CIDRecs(i) = New dbCIDRinging
                        ' MacNum is taken from the argument rather than from the row.
                        CIDRecs(i).MacNum = MacNum
                        CIDRecs(i).FromMin = CStr(dr.Item("FromMin"))
                        CIDRecs(i).FromMax = CStr(dr.Item("FromMax"))
                        CIDRecs(i).Destination = CStr(dr.Item("Destination"))
                    Next i
                    isOK = True
                End If

                ds.Dispose()
                adp.Dispose()
                ds = Nothing
                adp = Nothing
                Return isOK
            Catch exp As Exception
                ErrorLog.WriteException(exp)
                Return isOK
            End Try
        Finally
            ' As in GetAllCIDRinging, this runs after the inner Return and resets both ByRef
            ' outputs whenever isOK is False.
            If Not isOK Then
                CIDRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    Public Function GetCIDRingingByRange( _
        ByRef CIDHT As Hashtable, _
        ByVal FromMin As String, ByVal FromMax As String) As Boolean

        'Returns dbCIDRinging objects, keyed by MacNum, for all Macnums with
        'CIDRINGING records matching the FromMin, FromMax values passed in to the
        'function. Returns CIDHT non-empty (i.e. > 0 items) and True if no error and
        'entries were found, CIDHT empty (i.e. = 0 items) and True if no error but
        'no entries were found, False if error arose. CIDHT is always replaced by a
        'new Hashtable on entry.

        Dim adp As OleDbDataAdapter
        Dim dr As DataRow
        Dim ds As DataSet
        Dim i As Integer
        Dim isOK As Boolean
        Dim MacNum As String
        Dim NumRecs As Integer
        Dim CIDRingingRec As dbCIDRinging

        Try
            Dim sql As String
            Dim TableName As String

            ' The table is replaced before the query runs. After an error the caller gets this new
            ' table, possibly partly filled.
            CIDHT = New Hashtable
            TableName = "CIDRINGING"

            ' Blank bounds are matched against stored text here, not treated as all ranges.
            sql = "SELECT * FROM CIDRINGING WHERE (FromMin='" & _
                FixString(FromMin) & "') AND (FromMax='" & FixString(FromMax) & _
                "') ORDER BY MacNum"
            adp = New OleDbDataAdapter(sql, dbConn)
            ds = New DataSet
            adp.Fill(ds, TableName)
            NumRecs = ds.Tables(TableName).Rows.Count
            If NumRecs = 0 Then
                isOK = True
            Else
                For i = 0 To NumRecs - 1
                    dr = ds.Tables(TableName).Rows(i)
                    MacNum = CStr(dr.Item("MacNum"))
                    CIDRingingRec = New dbCIDRinging
                    CIDRingingRec.MacNum = MacNum
                    CIDRingingRec.FromMin = CStr(dr.Item("FromMin"))
                    CIDRingingRec.FromMax = CStr(dr.Item("FromMax"))
                    CIDRingingRec.Destination = CStr(dr.Item("Destination"))
                    ' Hashtable.Add throws on a duplicate key. A box holding two rows with the
                    ' same range makes the call log an error and return False, and CIDHT keeps the
                    ' entries added before it.
                    CIDHT.Add(MacNum, CIDRingingRec)
                Next i
                isOK = True
            End If

            ds.Dispose()
            adp.Dispose()

            ds = Nothing
            adp = Nothing

            Return isOK
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return isOK
        End Try
    End Function
#End Region

#Region " CODETRANS Table Methods"
    ''' <summary>
    ''' Works like AddCIDRinging but for CODETRANS rows: one insert per element, no duplicate check
    ''' and no box flags. Nothing or an empty array returns True.
    ''' </summary>
    Public Function AddCodeTrans( _
        ByVal TransRecs() As dbCodeTrans) As Boolean

        Dim adp As OleDbDataAdapter
        Dim cmdB As OleDbCommandBuilder
        Dim dr As DataRow
        Dim ds As DataSet
        Dim i As Integer
        Dim Success As Boolean
        Dim sql As String
        Dim TableName As String

        Try
            If TransRecs Is Nothing Then
                Success = True
            ElseIf TransRecs.Length = 0 Then
                Success = True
            Else
                TableName = "CODETRANS"
                ' Only the schema is needed here, for NewRow and for the generated INSERT.
                sql = "SELECT * FROM CODETRANS WHERE 1=2"
                adp = New OleDbDataAdapter(sql, dbConn)
                ds = New DataSet
                adp.FillSchema(ds, SchemaType.Source, TableName)
                adp.Fill(ds, TableName)
                For i = 0 To TransRecs.Length - 1
                    dr = ds.Tables(TableName).NewRow
                    dr.Item("MacNum") = TransRecs(i).MacNum
                    dr.Item("DialCode") = TransRecs(i).DialCode
                    dr.Item("Destination") = TransRecs(i).Destination
                    ds.Tables(TableName).Rows.Add(dr)
                Next i
                cmdB = New OleDbCommandBuilder(adp)
                adp.InsertCommand = cmdB.GetInsertCommand
                adp.Update(ds, TableName)
                ds.AcceptChanges()
                Success = True

                cmdB.Dispose()
                ds.Dispose()
                adp.Dispose()
                cmdB = Nothing
                ds = Nothing
                adp = Nothing
            End If
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return Success
        End Try
    End Function

    Public Function AddEditCodeTrans( _
        ByVal TransRec As dbCodeTrans, _
        ByVal DialCode As String) As Boolean

        'Returns True if CODETRANS table record was updated with no errors, 
        'False otherwise. The affected boxes are determined by the DevType and
        'ScanState conditions. If DialCode is set to a non-blank value, it
        'identifies the existing CODETRANS record of each affected box; that
        'record is updated with the DialCode and Destination values in TransRec,
        'and boxes without it get a new record.

        'If DialCode is blank, a new CODETRANS record built from TransRec is added
        'for every affected box.

        Dim boxFound As Boolean
        Dim boxRec As DataRow
        Dim boxTable As String
        Dim boxAdp As OleDbDataAdapter
        Dim boxDS As DataSet

        Dim codetransRec As DataRow
        Dim codetransTable As String
        Dim codetransAdp As OleDbDataAdapter
        Dim codetransDS As DataSet

        Dim cmdB As OleDbCommandBuilder
        Dim foundRecs() As DataRow
        Dim DevCondition As String
        Dim i As Integer
        Dim isDifferent As Boolean
        Dim MacNum As String
        Dim StateCondition As String
        Dim sql As String
        Dim UpdateRequired As Boolean

        Dim TransDialCode As String
        Dim Destination As String
        Dim NumRecs As Integer
        Dim Success As Boolean

        Try
            Success = False
            UpdateRequired = False
            boxFound = False
            TransDialCode = TransRec.DialCode
            Destination = TransRec.Destination
            DevCondition = BuildDevCondition("DevType", DevConditionTypes.CodeTranslation)
            StateCondition = BuildStateCondition("ScanState", StateConditionTypes.StateForUpdate)
            ' If either condition comes back empty, nothing is read or written and False is
            ' returned.
            If Len(DevCondition) > 0 And Len(StateCondition) > 0 Then

                'Grab the relevant Box information.
                boxTable = "BOXES"
                sql = "SELECT MacNum, UpdateRequired FROM BOXES WHERE (" & _
                    DevCondition & ") AND (" & StateCondition & ") " & _
                    "ORDER BY MacNum"
                boxAdp = New OleDbDataAdapter(sql, dbConn)
                boxDS = New DataSet
                boxAdp.FillSchema(boxDS, SchemaType.Source, boxTable)
                boxAdp.Fill(boxDS, boxTable)
                NumRecs = boxDS.Tables(boxTable).Rows.Count
                If NumRecs > 0 Then

                    'Grab the existing CODETRANS info for these boxes.
                    'If DialCode is specified, grab info only for records
                    'where DialCode matches the given value; otherwise, grab only the table schema.
                    If Len(DialCode) > 0 Then
                        ' Matching is on DialCode alone. Rows are read for all boxes holding this
                        ' code and matched per box below, and only the first row per box is
                        ' edited.
                        sql = "SELECT * FROM CODETRANS WHERE (DialCode='" & _
                            FixString(DialCode) & "') ORDER BY MacNum"
                    Else
                        sql = "SELECT * FROM CODETRANS WHERE 1=2"
                    End If
                    codetransTable = "CODETRANS"
                    codetransAdp = New OleDbDataAdapter(sql, dbConn)
                    codetransDS = New DataSet
                    codetransAdp.FillSchema(codetransDS, SchemaType.Source, codetransTable)
                    codetransAdp.Fill(codetransDS, codetransTable)

                    For i = 0 To NumRecs - 1
                        isDifferent = False
                        codetransRec = Nothing
                        boxRec = boxDS.Tables(boxTable).Rows(i)
                        MacNum = CStr(boxRec.Item("MacNum"))

                        'Only look for existing CODETRANS entries if DialCode is specified... 
                        If Len(DialCode) > 0 Then
                            foundRecs = Nothing
                            sql = "MacNum='" & MacNum & "'"
                            foundRecs = codetransDS.Tables(codetransTable).Select(sql)
                            If foundRecs.Length > 0 Then
                                codetransRec = foundRecs(0)
                            End If
                        End If

                        ' A blank DialCode always reaches the add branch. A found record is
                        ' rewritten including its DialCode, so a TransRec with a different code
                        ' changes that box's translation to the new code.
                        If codetransRec Is Nothing Then

                            'Entry was not found in CODETRANS table. Add a new one now.
                            codetransRec = codetransDS.Tables(codetransTable).NewRow
                            codetransRec.Item("MacNum") = MacNum
                            codetransRec.Item("DialCode") = TransDialCode
                            codetransRec.Item("Destination") = Destination
                            codetransDS.Tables(codetransTable).Rows.Add(codetransRec)
                            UpdateRequired = True
                            isDifferent = True
                        ElseIf _
                        (codetransRec.Item("DialCode") <> TransDialCode) Or _
                        (codetransRec.Item("Destination") <> Destination) Then

                            'A CODETRANS entry was found but one or more fields differ from
                            'those passed in and need to be updated...
                            codetransRec.Item("DialCode") = TransDialCode
                            codetransRec.Item("Destination") = Destination
                            UpdateRequired = True
                            isDifferent = True
                        End If

                        If isDifferent Then
                            'Mark the box record as requiring update only if it
                            'isn't already marked so... 
                            If boxRec.Item("UpdateRequired") <> True Then
                                boxRec.Item("UpdateRequired") = True
                                boxFound = True
                            End If
                        End If
                    Next i

                    ' This local flag means CODETRANS holds pending changes. It is separate from
                    ' the BOXES column of the same name.
                    If UpdateRequired Then
                        cmdB = New OleDbCommandBuilder(codetransAdp)
                        codetransAdp.InsertCommand = cmdB.GetInsertCommand
                        codetransAdp.UpdateCommand = cmdB.GetUpdateCommand
                        codetransAdp.Update(codetransDS, codetransTable)
                        codetransDS.AcceptChanges()
                        cmdB.Dispose()
                        cmdB = Nothing
                    End If

                    'Consider update a success if DialCode was specified; otherwise
                    'only if at least one record was added...
                    If Len(DialCode) > 0 Then
                        ' When DialCode is given, the result is True even if no box needed a
                        ' change.
                        Success = True
                    Else
                        Success = UpdateRequired
                    End If

                    'Update the BOX records for any affected boxes. 
                    If boxFound Then
                        ' Success has already been set, so an error in this save is logged but
                        ' that value is still returned.
                        cmdB = New OleDbCommandBuilder(boxAdp)
                        boxAdp.UpdateCommand = cmdB.GetUpdateCommand
                        boxAdp.Update(boxDS, boxTable)
                        boxDS.AcceptChanges()
                        cmdB.Dispose()
                        cmdB = Nothing
                    End If

                    codetransDS.Dispose()
                    codetransAdp.Dispose()
                    codetransDS = Nothing
                    codetransAdp = Nothing
                End If
                boxDS.Dispose()
                boxAdp.Dispose()
                boxDS = Nothing
                boxAdp = Nothing
            End If
            Return Success
        Catch exp As Exception
            ErrorLog.WriteException(exp)
            Return Success
        End Try
    End Function
#End Region

End Class
