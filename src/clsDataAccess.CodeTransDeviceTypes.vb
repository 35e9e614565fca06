' Reads and writes the code translation, comments, database version, device type and group tables
' through the class's shared OleDb connection dbConn. Each method creates its own command or
' adapter on that connection and runs one query or one fill-and-update cycle. It then disposes
' what it created and reports the outcome as a Boolean or a default value rather than throwing,
' passing any exception to ErrorLog.WriteException. Readers copy rows into dbCodeTrans, dbComments
' and dbDevType objects returned through ByRef arrays, hashtables or lists. Writers edit DataSet
' rows and let an OleDbCommandBuilder generate the INSERT or UPDATE. Methods calling
' ExecuteNonQuery, ExecuteScalar or ExecuteReader need dbConn already open, while adapter Fill and
' Update open and close a closed connection themselves.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports VIP102Tool.DataItems

Partial Public Class clsDataAccess : Implements IDisposable


#Region "Code Translation"

    '----------------------------------------------------------------
    '   DeleteCodeTransEntries()
    '
    '   For the given dial code, delete the corresponding Code 
    '   Translation records.
    '----------------------------------------------------------------
    Public Function DeleteCodeTransEntries(ByVal DialCode As String) As Boolean
        Dim dbComm As OleDbCommand
        Dim SQLStr As String
        Dim AffectedRows As Integer

        Try

            SQLStr = "DELETE * FROM CODETRANS"
            ' Len returns 0 for both an empty string and Nothing, so either one leaves off the
            ' WHERE clause and every CODETRANS row is deleted.
            If Len(DialCode) > 0 Then
                SQLStr &= " WHERE (DialCode='" & FixString(DialCode) & "')"
            End If
            dbComm = New OleDbCommand(SQLStr, dbConn)
            ' The affected-row count is never checked, so deleting zero rows still returns True;
            ' only an exception gives False.
            AffectedRows = dbComm.ExecuteNonQuery
            dbComm.Dispose()
            dbComm = Nothing

            DeleteCodeTransEntries = True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            DeleteCodeTransEntries = False
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetAllCodeTransMacs()
    '
    '   Return an ArrayList containing all of the unique Mac Numbers
    '   that have Code Translations. 
    '----------------------------------------------------------------
    Public Function GetAllCodeTransMacs(ByVal DialCode As String, ByRef MacNums As ArrayList) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim ReturnStatus As Boolean

        Try

            ReturnStatus = False

            ' A new list is handed to the caller before the query runs, so on failure the caller
            ' gets an empty or partly filled list along with False.
            MacNums = New ArrayList
            MacNums.Clear()

            TableName = "CODETRANS"

            ' DISTINCT with ORDER BY yields each MacNum once in ascending order; with no DialCode
            ' the list spans every dial code.
            If Len(DialCode) > 0 Then
                SQLStr = "SELECT DISTINCT MacNum FROM CODETRANS " & _
                        "WHERE (DialCode='" & FixString(DialCode) & "') ORDER BY MacNum"
            Else
                SQLStr = "SELECT DISTINCT MacNum FROM CODETRANS " & _
                        "ORDER BY MacNum"
            End If
            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)
            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)
            For Each dbRow In dbDS.Tables(TableName).Rows
                ' Items are added as the raw column objects returned by the row, not converted to
                ' String.
                MacNums.Add(dbRow.Item("MacNum"))
            Next dbRow

            ' An empty result still counts as success, giving True with an empty list.
            ReturnStatus = True

            ' Disposal happens only on the success path; an exception jumps straight to the Catch.
            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetAllCodeTransMacs = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetAllCodeTransMacs = ReturnStatus
        End Try
    End Function


    '----------------------------------------------------------------
    '   GetAllCodeTrans()
    '
    '   Return all of the Code Translation records currently in the 
    '   database.  
    '----------------------------------------------------------------
    Public Function GetAllCodeTrans(ByRef TransRecs() As dbCodeTrans, _
                    ByRef NumRecs As Integer, ByVal UniqueOnly As Boolean) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim rowcount, RowNum As Integer
        Dim ReturnStatus As Boolean

        Try
            TableName = "CODETRANS"

            ' UniqueOnly reads the saved query AllCodeTransQuery instead of the table, and MacNum
            ' is not read from its rows, so each record keeps whatever MacNum a new dbCodeTrans
            ' starts with.
            If UniqueOnly Then
                SQLStr = "SELECT * FROM AllCodeTransQuery"
            Else
                SQLStr = "SELECT * FROM CODETRANS ORDER BY DialCode, Destination, MacNum"
            End If

            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            rowcount = dbDS.Tables(TableName).Rows.Count
            ' No rows is success: TransRecs comes back as Nothing rather than an empty array, so
            ' callers must test NumRecs before indexing.
            If rowcount = 0 Then
                TransRecs = Nothing
                ReturnStatus = True
            Else
                ' The array is sized from the row count. For example, 3 rows give ReDim
                ' TransRecs(2), indexes 0 to 2, and NumRecs becomes 3.
                ReDim TransRecs(rowcount - 1)
                For RowNum = 0 To rowcount - 1
                    dbRow = dbDS.Tables(TableName).Rows(RowNum)
                    TransRecs(RowNum) = New dbCodeTrans
                    If Not UniqueOnly Then
                        ' dbRow.Item returns Object, and with Option Strict Off it is converted
                        ' implicitly to the field type; a DBNull value fails that conversion and
                        ' sends the call to the Catch.
                        TransRecs(RowNum).MacNum = dbRow.Item("MacNum")
                    End If
                    TransRecs(RowNum).DialCode = dbRow.Item("DialCode")
                    TransRecs(RowNum).Destination = dbRow.Item("Destination")
                Next RowNum

                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetAllCodeTrans = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetAllCodeTrans = ReturnStatus
        Finally
            ' Finally runs on both paths. On failure it clears TransRecs and forces NumRecs to 0,
            ' so a partly filled array never reaches the caller; on success NumRecs equals the
            ' rows read.
            If Not ReturnStatus Then
                TransRecs = Nothing
                rowcount = 0
            End If
            NumRecs = rowcount
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetCodeTransByBox()
    '
    '   For the given Mac Num, retrieve all of the associated Code
    '   Translation records.
    '----------------------------------------------------------------
    Public Function GetCodeTransByBox(ByRef TransRecs() As dbCodeTrans, _
                    ByRef NumRecs As Integer, ByVal MacNum As String) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim rowcount, RowNum As Integer
        Dim ReturnStatus As Boolean

        Try
            TableName = "CODETRANS"

            ' Rows are limited to one MacNum and sorted by DialCode, so the array comes back in
            ' dial code order.
            SQLStr = "SELECT * FROM CODETRANS WHERE MacNum='" & FixString(MacNum) & "'" & _
                    " ORDER BY DialCode"
            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            rowcount = dbDS.Tables(TableName).Rows.Count
            If rowcount = 0 Then
                TransRecs = Nothing
                ReturnStatus = True
            Else
                ReDim TransRecs(rowcount - 1)
                For RowNum = 0 To rowcount - 1
                    dbRow = dbDS.Tables(TableName).Rows(RowNum)
                    TransRecs(RowNum) = New dbCodeTrans
                    ' MacNum is copied from the argument rather than the row, since every row
                    ' returned matched it.
                    TransRecs(RowNum).MacNum = MacNum
                    TransRecs(RowNum).DialCode = dbRow.Item("DialCode")
                    TransRecs(RowNum).Destination = dbRow.Item("Destination")
                Next RowNum

                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetCodeTransByBox = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetCodeTransByBox = ReturnStatus
        Finally
            ' Same cleanup rule as GetAllCodeTrans: a failure returns Nothing and NumRecs 0.
            If Not ReturnStatus Then
                TransRecs = Nothing
                rowcount = 0
            End If
            NumRecs = rowcount
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetCodeTransByID()
    '
    '   For the given Dial Code, retrieve a collection of Code
    '   Translation records keyed by the Mac Num.
    '----------------------------------------------------------------
    Public Function GetCodeTransByID(ByRef TransHT As Hashtable, _
                    ByVal DialCode As String) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim strSQL, TableName As String
        Dim NumRows, RowNum As Integer
        Dim MacNumStr As String
        Dim ReturnStatus As Boolean
        Dim TransItem As dbCodeTrans

        Try
            ' The hashtable is replaced before the query, so the caller's previous table is
            ' discarded even when the call fails.
            TransHT = New Hashtable

            TableName = "CODETRANS"

            strSQL = "SELECT * FROM CODETRANS WHERE DialCode=?" & _
                    " ORDER BY MacNum"
            dbAdapter = New OleDbDataAdapter(strSQL, dbConn)
            ' OleDb binds ? placeholders by position, not by name; the If operator passes an empty
            ' string instead of Nothing so the parameter always carries a value.
            dbAdapter.SelectCommand.Parameters.AddWithValue("DialCode", If(DialCode, ""))

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            NumRows = dbDS.Tables(TableName).Rows.Count
            ' No matching rows returns True with an empty hashtable.
            If NumRows = 0 Then 'Empty Data Set
                ReturnStatus = True
            Else
                For RowNum = 0 To NumRows - 1
                    dbRow = dbDS.Tables(TableName).Rows(RowNum)
                    MacNumStr = dbRow.Item("MacNum")
                    TransItem = New dbCodeTrans
                    TransItem.MacNum = MacNumStr
                    TransItem.DialCode = dbRow.Item("DialCode")
                    TransItem.Destination = dbRow.Item("Destination")
                    ' Keys are MacNum strings. Hashtable.Add throws on a repeated key, so two rows
                    ' with the same DialCode and MacNum end in the Catch and return False, leaving
                    ' the table partly filled.
                    TransHT.Add(MacNumStr, TransItem)
                Next RowNum
                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetCodeTransByID = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetCodeTransByID = ReturnStatus
        End Try
    End Function

    '----------------------------------------------------------------
    '   TransCodeInUse()
    '
    '   Check whether or not the given Dial Code is in use as part
    '   of the code translation.
    '----------------------------------------------------------------
    Public Function TransCodeInUse(ByVal DialCode As String) As Boolean
        Dim dbComm As OleDbCommand
        Dim Ans, SQLStr As String
        Dim ReturnStatus As Boolean

        Try
            ReturnStatus = False

            SQLStr = "SELECT MacNum FROM CODETRANS " & _
                     "WHERE (DialCode=?)"
            dbComm = New OleDbCommand(SQLStr, dbConn)
            dbComm.Parameters.AddWithValue("DialCode", If(DialCode, ""))
            ' ExecuteScalar returns the first column of the first matching row, or Nothing when
            ' none match. Len(Nothing) is 0, so no match gives False, and a match whose MacNum is
            ' an empty string also reads as not in use.
            Ans = dbComm.ExecuteScalar

            If Len(Ans) > 0 Then
                ReturnStatus = True
            End If

            dbComm.Dispose()
            dbComm = Nothing

            TransCodeInUse = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            TransCodeInUse = ReturnStatus
        End Try
    End Function

    '----------------------------------------------------------------
    '   TransDestInUse()
    '
    '   Check whether or not the given Destination string is in use 
    '   in the code translation.
    '----------------------------------------------------------------
    Public Function TransDestInUse(ByVal Destination As String) As Boolean
        Dim dbComm As OleDbCommand
        Dim Ans, SQLStr As String
        Dim ReturnStatus As Boolean

        Try
            ReturnStatus = False

            SQLStr = "SELECT MacNum FROM CODETRANS " & _
                     "WHERE (Destination=?)"
            dbComm = New OleDbCommand(SQLStr, dbConn)
            ' This is the same test as TransCodeInUse, applied to the Destination column; any one
            ' matching row is enough to return True.
            dbComm.Parameters.AddWithValue("Destination", If(Destination, ""))
            Ans = dbComm.ExecuteScalar

            If Len(Ans) > 0 Then
                ReturnStatus = True
            End If

            dbComm.Dispose()
            dbComm = Nothing

            TransDestInUse = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            TransDestInUse = ReturnStatus
        End Try
    End Function

#End Region

#Region "Comments"

    ''' <summary>
    ''' Inserts or updates the single COMMENTS row for a MacNum. It loads any existing row, creates
    ''' one if none exists, sets Comments, then writes it through a command builder, returning True
    ''' only after the write succeeds.
    ''' </summary>
    Public Function AddEditComments(ByVal MacNum As String, ByVal Comments As String) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbCommBuilder As OleDbCommandBuilder
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim AddMode As Boolean
        Dim ReturnStatus As Boolean

        Try
            ReturnStatus = False

            TableName = "COMMENTS"

            SQLStr = "SELECT * FROM COMMENTS " & _
                     "WHERE (MacNum='" & FixString(MacNum) & "')"
            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)

            dbDS = New DataSet
            ' FillSchema loads the source table's columns and key before Fill. The command builder
            ' needs that key to generate the UPDATE, and NewRow needs those column definitions.
            dbAdapter.FillSchema(dbDS, SchemaType.Source, TableName)
            dbAdapter.Fill(dbDS, TableName)

            ' AddMode starts False, and finding no row switches to insert mode. When several rows
            ' match, only the first is edited.
            If dbDS.Tables(TableName).Rows.Count = 0 Then
                AddMode = True
                dbRow = dbDS.Tables(TableName).NewRow
                dbRow.Item("MacNum") = MacNum
            Else
                dbRow = dbDS.Tables(TableName).Rows(0)
            End If

            dbRow.Item("Comments") = Comments

            If AddMode Then
                ' The new row must be attached to the table so that Update sees it as Added and
                ' sends the INSERT.
                dbDS.Tables(TableName).Rows.Add(dbRow)
            End If

            dbCommBuilder = New OleDbCommandBuilder(dbAdapter)
            If AddMode Then
                dbAdapter.InsertCommand = dbCommBuilder.GetInsertCommand
            Else
                dbAdapter.UpdateCommand = dbCommBuilder.GetUpdateCommand
            End If

            ' Update sends one INSERT or UPDATE for the changed row, after which AcceptChanges
            ' marks the DataSet rows unchanged.
            dbAdapter.Update(dbDS, TableName)
            dbDS.AcceptChanges()

            ReturnStatus = True

            dbCommBuilder.Dispose()
            dbCommBuilder = Nothing

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            AddEditComments = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            AddEditComments = ReturnStatus
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetComments()
    '
    '   For the specified Mac Num, retrieve the comments record 
    '   associated with that box.
    '----------------------------------------------------------------
    Public Function GetComments(ByRef CommentsRec As dbComments, _
                    ByVal MacNum As String) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim ReturnStatus As Boolean

        Try
            TableName = "COMMENTS"

            SQLStr = "SELECT * FROM COMMENTS " & _
                     "WHERE (MacNum='" & FixString(MacNum) & "')"
            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            ' CommentsRec is assigned only when a row exists. With no row it keeps the caller's
            ' value and the result is False, so False means either not found or an error.
            If dbDS.Tables(TableName).Rows.Count > 0 Then
                dbRow = dbDS.Tables(TableName).Rows(0)
                CommentsRec = New dbComments
                ' Both fields are converted implicitly from the row's Objects, so a DBNull in
                ' either column makes the call fail and return False.
                CommentsRec.MacNum = dbRow.Item("MacNum")
                CommentsRec.Comments = dbRow.Item("Comments")
                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetComments = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetComments = ReturnStatus
        End Try
    End Function

#End Region

#Region "Database Info"

    ''' <summary>
    ''' Reads DBVersion from the first row of DBVERSION into VersNum. If the table is empty, Read
    ''' returns False and reading the item throws, which is caught and returns False with VersNum
    ''' unchanged.
    ''' </summary>
    Public Function GetDBVersion(ByRef VersNum As Integer) As Boolean
        Dim dbComm As OleDbCommand
        Dim dbReader As OleDbDataReader

        Try
            dbComm = New OleDbCommand("SELECT DBVersion FROM DBVERSION", dbConn)
            dbReader = dbComm.ExecuteReader()
            dbReader.Read()

            VersNum = dbReader.Item("DBVersion")

            dbReader.Close()
            dbComm.Dispose()

            GetDBVersion = True

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            ' The reader is closed here as well, so a failure after ExecuteReader does not leave
            ' it open.
            If dbReader IsNot Nothing Then dbReader.Close()
            GetDBVersion = False
        End Try
    End Function

    '----------------------------------------------------------------
    '   WriteToolVersion()
    '
    '   Save a string containing the version number of the app to
    '   the DBVERSION table.
    '----------------------------------------------------------------
    Public Function WriteToolVersion(ByVal VersNum As String) As Boolean
        Dim dbComm As OleDbCommand
        Dim SQLstr As String
        Dim AffectedRows As Integer
        Dim ReturnStatus As Boolean

        Try
            ReturnStatus = False

            ' The UPDATE has no WHERE clause, so ToolVers is set on every DBVERSION row.
            SQLstr = "UPDATE DBVERSION SET ToolVers=?"
            dbComm = New OleDbCommand(SQLstr, dbConn)
            dbComm.Parameters.AddWithValue("ToolVers", If(VersNum, ""))
            AffectedRows = dbComm.ExecuteNonQuery
            ' The result is True only when at least one row changed; an empty DBVERSION table
            ' gives False because nothing is inserted.
            If AffectedRows > 0 Then
                ReturnStatus = True
            End If

            dbComm.Dispose()
            dbComm = Nothing

            WriteToolVersion = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            WriteToolVersion = ReturnStatus
        End Try
    End Function

#End Region

#Region "Device Info"

    ''' <summary>
    ''' Looks up the Description for a device type and returns a string that is never Nothing; no
    ''' matching row or an error yields an empty string.
    ''' </summary>
    Public Function GetDeviceTypeDesc(ByVal DevType As Integer) As String
        Dim dbComm As OleDbCommand
        Dim Ans, SQLstr As String

        Try

            Ans = ""
            ' DevType is an Integer, so concatenation produces a plain numeric literal; for
            ' example, 5 gives WHERE DevType=5.
            SQLstr = "SELECT Description FROM DevTypes WHERE " & _
                        "DevType=" & DevType
            dbComm = New OleDbCommand(SQLstr, dbConn)
            ' ExecuteScalar returns Nothing when no row matches, and the check after disposal
            ' turns that into an empty string.
            Ans = dbComm.ExecuteScalar

            dbComm.Dispose()
            dbComm = Nothing

            If Ans Is Nothing Then Ans = ""

            GetDeviceTypeDesc = Ans

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            If Ans Is Nothing Then Ans = ""
            GetDeviceTypeDesc = Ans
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetDeviceTypeReqVersMajor()
    '
    '   For the given Device Type, retrieve the Major SW Release Version
    '   Number required to run on this Device.
    '----------------------------------------------------------------
    Public Function GetDeviceTypeReqVersMajor(ByVal DevType As Integer) As Integer
        Dim dbComm As OleDbCommand
        Dim SQLstr As String
        Dim Ans As Integer

        Try
            Ans = 0

            SQLstr = "SELECT ReqVersMajor FROM DevTypes WHERE DevType=" & DevType
            dbComm = New OleDbCommand(SQLstr, dbConn)
            ' With Option Strict Off the Object from ExecuteScalar is converted to Integer, and
            ' Nothing for an unknown DevType converts to 0. A return of 0 therefore means not
            ' found or, through the Catch, a failed query.
            Ans = dbComm.ExecuteScalar

            dbComm.Dispose()
            dbComm = Nothing
            GetDeviceTypeReqVersMajor = Ans

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetDeviceTypeReqVersMajor = Ans
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetDeviceTypeReqVersMinor()
    '
    '   For the given Device Type, retrieve the Minor SW Release Version
    '   Number required to run on this Device.
    '----------------------------------------------------------------
    Public Function GetDeviceTypeReqVersMinor(ByVal DevType As Integer) As Integer
        Dim dbComm As OleDbCommand
        Dim SQLstr As String
        Dim Ans As Integer

        Try
            Ans = 0

            SQLstr = "SELECT ReqVersMinor FROM DevTypes WHERE DevType=" & DevType
            dbComm = New OleDbCommand(SQLstr, dbConn)
            ' This is the same lookup as the major version, read from ReqVersMinor; unknown types
            ' and errors both give 0.
            Ans = dbComm.ExecuteScalar

            dbComm.Dispose()
            dbComm = Nothing
            GetDeviceTypeReqVersMinor = Ans

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetDeviceTypeReqVersMinor = Ans
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetDeviceTypes()
    '
    '   Return an array object containing all of the Device Type
    '   records currently in the database.  
    '----------------------------------------------------------------
    Public Function GetDeviceTypes(ByRef DevTypes() As dbDevType, _
                    ByRef NumRecs As Integer) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim SQLStr, TableName As String
        Dim rowcount, RowNum As Integer
        Dim ReturnStatus As Boolean

        Try
            TableName = "DEVTYPES"

            SQLStr = "SELECT * FROM DEVTYPES ORDER BY DevType"
            dbAdapter = New OleDbDataAdapter(SQLStr, dbConn)

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            rowcount = dbDS.Tables(TableName).Rows.Count
            ' As with the code translation readers, no rows returns True with DevTypes set to
            ' Nothing and NumRecs 0. The Finally below also clears the array on failure.
            If rowcount = 0 Then
                DevTypes = Nothing
                ReturnStatus = True
            Else
                ' Rows arrive sorted by DevType, so the array is in ascending device type order.
                ReDim DevTypes(rowcount - 1)
                For RowNum = 0 To rowcount - 1
                    dbRow = dbDS.Tables(TableName).Rows(RowNum)
                    DevTypes(RowNum) = New dbDevType
                    DevTypes(RowNum).DevType = dbRow.Item("DevType")
                    DevTypes(RowNum).Description = dbRow.Item("Description")
                    DevTypes(RowNum).ReqVersMajor = dbRow.Item("ReqVersMajor")
                    DevTypes(RowNum).ReqVersMinor = dbRow.Item("ReqVersMinor")
                Next RowNum

                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetDeviceTypes = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetDeviceTypes = ReturnStatus
        Finally
            If Not ReturnStatus Then
                DevTypes = Nothing
                rowcount = 0
            End If
            NumRecs = rowcount
        End Try
    End Function

    '----------------------------------------------------------------
    '   GetDeviceTypes()
    '
    '   Return a Hashtable containing all of the Device Type
    '   records currently in the database keyed by Device Type.
    '----------------------------------------------------------------
    Public Function GetDeviceTypes(ByRef DevTypes As Hashtable) As Boolean
        Dim dbAdapter As OleDbDataAdapter
        Dim dbRow As DataRow
        Dim dbDS As DataSet
        Dim strSQL, TableName As String
        Dim NumRows, RowNum, DevType As Integer
        Dim ReturnStatus As Boolean
        Dim DevItem As dbDevType

        Try
            ' This overload, chosen when a Hashtable is passed, keys records by the Integer
            ' DevType instead of filling an array. The table is replaced before the query runs.
            DevTypes = New Hashtable

            TableName = "DEVTYPES"
            strSQL = "SELECT * FROM DEVTYPES ORDER BY DevType"

            dbAdapter = New OleDbDataAdapter(strSQL, dbConn)

            dbDS = New DataSet
            dbAdapter.Fill(dbDS, TableName)

            NumRows = dbDS.Tables(TableName).Rows.Count
            If NumRows = 0 Then 'Empty Data Set
                ReturnStatus = True
            Else
                For RowNum = 0 To NumRows - 1
                    dbRow = dbDS.Tables(TableName).Rows(RowNum)
                    DevItem = New dbDevType
                    DevType = dbRow.Item("DevType")
                    DevItem.DevType = DevType
                    DevItem.Description = dbRow.Item("Description")
                    DevItem.ReqVersMajor = dbRow.Item("ReqVersMajor")
                    DevItem.ReqVersMinor = dbRow.Item("ReqVersMinor")
                    ' Keys are boxed Integers, so lookups must pass an Integer rather than a
                    ' string form. A repeated DevType makes Add throw, and the call returns False.
                    DevTypes.Add(DevType, DevItem)
                Next RowNum
                ReturnStatus = True
            End If

            dbDS.Dispose()
            dbDS = Nothing
            dbAdapter.Dispose()
            dbAdapter = Nothing

            GetDeviceTypes = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            GetDeviceTypes = ReturnStatus
        End Try
    End Function

#End Region

#Region "Groups"

    '----------------------------------------------------------------
    '   AddEditGroup()
    '
    '   Write a Group record to the database.
    '
    '   Add the specified group data to the record for every box 
    '   with a device type associated with Group Caches.
    '   Set the Update Required flag for every box that shares the 
    '   matching group ID.
    '----------------------------------------------------------------
    Public Function AddEditGroup(ByVal GroupRec As dbGroup, _
                    ByVal GroupID As String) As Boolean
        Dim dbCommBuilder As OleDbCommandBuilder
        Dim dbGroupAdapter As OleDbDataAdapter
        Dim dbGroupRow As DataRow
        Dim dbGroupDS As DataSet
        Dim dbBoxAdapter As OleDbDataAdapter
        Dim dbBoxRow As DataRow
        Dim dbBoxDS As DataSet
        Dim dbRows() As DataRow
        Dim DevCond As String
        Dim i, RowCount As Integer
        Dim BoxTableName, GroupTableName As String
        Dim SQLStr, MacNum As String
        Dim NewGroup, UpdateAnyBoxes, UpdateBox, ReturnStatus As Boolean
        Dim grpID, grpData, BoxStateCond As String
        Dim Priority As Integer


        Try
            ' The GroupID argument selects which existing GROUPS rows are edited, while GroupRec
            ' supplies the values written. For example, GroupID "A" with GroupRec.GroupID "B"
            ' finds each box's "A" row and rewrites it to "B".
            ReturnStatus = False
            UpdateAnyBoxes = False
            NewGroup = False
            grpID = GroupRec.GroupID
            Priority = GroupRec.Priority
            grpData = GroupRec.GroupData

            ' If either helper returns an empty condition, nothing is read or written and the call
            ' returns False.
            DevCond = BuildDevCondition("DevType", DevConditionTypes.GroupCache)
            BoxStateCond = BuildStateCondition("ScanState", StateConditionTypes.StateForUpdate)
            If (Len(DevCond) > 0) And (Len(BoxStateCond) > 0) Then

                BoxTableName = "BOXES"

                ' Only boxes whose device type and scan state match the two conditions are
                ' considered. FillSchema supplies the key the command builder needs to write
                ' UpdateRequired back.
                SQLStr = "SELECT MacNum, UpdateRequired FROM BOXES WHERE (" & DevCond & ")" & _
                        " AND (" & BoxStateCond & ")" & _
                        " ORDER BY MacNum"

                dbBoxAdapter = New OleDbDataAdapter(SQLStr, dbConn)

                dbBoxDS = New DataSet
                dbBoxAdapter.FillSchema(dbBoxDS, SchemaType.Source, BoxTableName)
                dbBoxAdapter.Fill(dbBoxDS, BoxTableName)

                ' Now point to the GROUPS Table
                RowCount = dbBoxDS.Tables(BoxTableName).Rows.Count
                ' With no qualifying boxes the call returns False without touching GROUPS.
                If RowCount > 0 Then
                    If Len(GroupID) > 0 Then
                        SQLStr = "SELECT * FROM GROUPS " & _
                                 "WHERE GroupID='" & FixString(GroupID) & "' ORDER BY MacNum"
                    Else
                        ' With no GroupID the always-false WHERE loads only the schema and no
                        ' rows, so every qualifying box gets a new group row.
                        SQLStr = "SELECT * FROM GROUPS WHERE 1=2"
                    End If
                    GroupTableName = "GROUPS"

                    dbGroupAdapter = New OleDbDataAdapter(SQLStr, dbConn)

                    dbGroupDS = New DataSet
                    dbGroupAdapter.FillSchema(dbGroupDS, SchemaType.Source, GroupTableName)
                    dbGroupAdapter.Fill(dbGroupDS, GroupTableName)

                    For i = 0 To RowCount - 1
                        ' UpdateBox records whether this box's group row was added or changed; it
                        ' is reset for each box.
                        UpdateBox = False
                        dbGroupRow = Nothing
                        dbBoxRow = dbBoxDS.Tables(BoxTableName).Rows(i)
                        MacNum = dbBoxRow.Item("MacNum")

                        ' Look for an existing Group record for this box if 
                        ' GroupID parameter is specified - it means we are 
                        ' editing a group record
                        If Len(GroupID) > 0 Then
                            dbRows = Nothing
                            SQLStr = "MacNum='" & MacNum & "'"
                            ' DataTable.Select filters the rows already loaded for GroupID, so
                            ' there is no extra database query per box.
                            dbRows = dbGroupDS.Tables(GroupTableName).Select(SQLStr)
                            If dbRows.Length > 0 Then
                                dbGroupRow = dbRows(0)
                            End If
                        End If

                        ' A box with no row for this group gets a new one carrying MacNum plus
                        ' GroupID, Priority and GroupData from GroupRec.
                        If dbGroupRow Is Nothing Then
                            dbGroupRow = dbGroupDS.Tables(GroupTableName).NewRow
                            dbGroupRow.Item("MacNum") = MacNum
                            dbGroupRow.Item("GroupID") = grpID
                            dbGroupRow.Item("Priority") = Priority
                            dbGroupRow.Item("GroupData") = grpData
                            dbGroupDS.Tables(GroupTableName).Rows.Add(dbGroupRow)
                            NewGroup = True
                            UpdateBox = True
                        ElseIf (dbGroupRow.Item("GroupID") <> grpID) Or _
                            (dbGroupRow.Item("Priority") <> Priority) Then
                            ' An existing row is rewritten only when GroupID or Priority differs.
                            ' GroupData is neither compared nor updated here, so a change to
                            ' GroupData alone leaves both the row and the box untouched.
                            dbGroupRow.Item("GroupID") = grpID
                            dbGroupRow.Item("Priority") = Priority
                            NewGroup = True
                            UpdateBox = True
                        End If

                        If UpdateBox Then
                            ' UpdateAnyBoxes is set only when a flag actually changes to True, so
                            ' boxes already flagged do not cause a BOXES write.
                            If dbBoxRow.Item("UpdateRequired") <> True Then
                                dbBoxRow.Item("UpdateRequired") = True
                                UpdateAnyBoxes = True
                            End If
                        End If
                    Next i

                    ' NewGroup covers both added and changed rows, so the builder supplies both
                    ' INSERT and UPDATE commands, since one Update call may need each.
                    If NewGroup Then
                        ' Save the new group record
                        dbCommBuilder = New OleDbCommandBuilder(dbGroupAdapter)
                        dbGroupAdapter.InsertCommand = dbCommBuilder.GetInsertCommand
                        dbGroupAdapter.UpdateCommand = dbCommBuilder.GetUpdateCommand
                        ' Groups are saved before boxes. If this Update throws, the Catch skips
                        ' the BOXES write, so no box is flagged for rows that were not stored.
                        dbGroupAdapter.Update(dbGroupDS, GroupTableName)
                        dbGroupDS.AcceptChanges()

                        dbCommBuilder.Dispose()
                        dbCommBuilder = Nothing
                    End If

                    ' When editing (GroupID given) the call returns True even if nothing changed;
                    ' when adding it returns True only if at least one group row was added.
                    If Len(GroupID) > 0 Then
                        ReturnStatus = True
                    Else
                        ReturnStatus = NewGroup
                    End If

                    If UpdateAnyBoxes Then
                        dbCommBuilder = New OleDbCommandBuilder(dbBoxAdapter)
                        ' Only an UpdateCommand is needed, since box rows are changed but never
                        ' added.
                        dbBoxAdapter.UpdateCommand = dbCommBuilder.GetUpdateCommand

                        ' Write to the database:  
                        dbBoxAdapter.Update(dbBoxDS, BoxTableName)
                        dbBoxDS.AcceptChanges()

                        dbCommBuilder.Dispose()
                        dbCommBuilder = Nothing
                    End If

                    dbGroupDS.Dispose()
                    dbGroupDS = Nothing
                    dbGroupAdapter.Dispose()
                    dbGroupAdapter = Nothing
                End If

                dbBoxDS.Dispose()
                dbBoxDS = Nothing
                dbBoxAdapter.Dispose()
                dbBoxAdapter = Nothing
            End If

            ' ReturnStatus stays False on every path that skips the work or fails before the
            ' status is set.
            AddEditGroup = ReturnStatus

        Catch ex As Exception
            Call ErrorLog.WriteException(ex)
            AddEditGroup = ReturnStatus
        End Try
    End Function

#End Region

End Class
