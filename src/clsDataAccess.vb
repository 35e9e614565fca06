' Wraps one OleDb connection and at most one pending transaction, and gives add, read, update and
' delete routines for the ADDRESSBOOK and ADVNETWORK tables, plus private helpers that turn the
' device-type and scan-state enums into SQL conditions. A caller sets the connection string, calls
' Connect, may call BeginTransaction, runs the table routines, then calls CommitTransaction or
' RollbackTransaction and finally Disconnect or Dispose. The GetOleDbCommand and
' GetOleDbDataAdapter helpers read the shared dbConn and m_Trans fields, so statements built
' through them run on the open connection and inside any pending transaction. Most methods catch
' exceptions, log them through ErrorLog.WriteException and report failure as False, zero or an
' empty string instead of throwing.
Option Explicit On 

Imports VIP102Tool.ModVIP102
Imports VIP102Tool.DataItems
Imports System.Data.OleDb

Partial Public Class clsDataAccess
  Implements IDisposable

  ''' <summary>
  ''' Set by the first Dispose call so that later calls do nothing.
  ''' </summary>
  Private m_Disposed As Boolean
  Private m_ConnectionString As String
  ''' <summary>
  ''' Holds the single pending transaction. BeginTransaction sets it, and CommitTransaction and
  ''' RollbackTransaction always clear it, so Nothing means no transaction is open.
  ''' </summary>
  Private m_Trans As OleDb.OleDbTransaction
  ''' <summary>
  ''' Owned by this class. Connect creates and opens it, and Disconnect or Dispose close and release
  ''' it. Every query helper uses it.
  ''' </summary>
  Private dbConn As OleDb.OleDbConnection

  Public Sub New() 'class initialization code
    Try
      m_ConnectionString = ""
      m_Trans = Nothing
      dbConn = Nothing
    Catch ex As Exception
      ErrorLog.WriteException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Only stores the connection string. No connection is opened until Connect is called.
  ''' </summary>
  Public Sub New(ByVal ConnectionString As String)
    Try
      m_ConnectionString = ConnectionString
      m_Trans = Nothing
      dbConn = Nothing
    Catch ex As Exception
      ErrorLog.WriteException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Closes the connection once. Any exception here is swallowed without being logged.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' This method or a similar to it has to be implemented
    ' in case your class handles resources like database connections 
    ' and so on.
    Try
      If Not m_Disposed Then
        ' The flag is set before closing, so a repeated call is skipped even if the first close
        ' threw.
        m_Disposed = True
        If Not dbConn Is Nothing Then
          dbConn.Close()
          dbConn.Dispose()
          dbConn = Nothing
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Changing this value has no effect on an open connection. Connect reads it only when it builds
  ''' the next connection.
  ''' </summary>
  Public Property ConnectionString() As String
    Get
      ConnectionString = m_ConnectionString
    End Get
    Set(ByVal sValue As String)
      m_ConnectionString = sValue
    End Set
  End Property

  ''' <summary>
  ''' Always replaces any current connection with a new one built from m_ConnectionString.
  ''' </summary>
  Public Function Connect() As Boolean
    ' Connect to the database
    ' Returns:
    '   True = connection established
    '   False = error attempting to connect
    Try
      ' Disconnect runs first so a previous connection is closed and released before dbConn is
      ' overwritten. If Disconnect fails, no new connection is attempted.
      If Disconnect() Then
        dbConn = New OleDbConnection(m_ConnectionString)
        dbConn.Open()
        Connect = True
        Exit Function
      Else
        Connect = False
      End If
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Connect = False
    End Try
  End Function

  Public Function Disconnect() As Boolean
    ' Disconnect to the database
    ' Returns:
    '   True = disconnected
    '   False = error attempting to dis-connect
    Try
      If Not dbConn Is Nothing Then
        dbConn.Close()
        dbConn.Dispose()
        dbConn = Nothing
      End If
      Disconnect = True
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Disconnect = False
    End Try
  End Function

  ''' <summary>
  ''' Turns quote and pipe characters into concatenation expressions so the text can be embedded in
  ''' a quoted SQL literal. On error it returns the input unchanged.
  ''' </summary>
  Private Function FixString(ByVal strInput As String) As String
    ' Replace any single quotes with ' & chr(39) & ' so that SQL statements
    ' don't barf on apostrophes in address book data
    Try
      Dim strTemp As String
      strTemp = strInput
      ' For example, O'Neil becomes O' & chr(39) & 'Neil, which rebuilds the apostrophe inside the
      ' SQL string.
      strTemp = Replace(strTemp, "'", "' & chr(39) & '")
      strTemp = Replace(strTemp, "|", "' & chr(124) & '")
      FixString = strTemp
    Catch ex As System.Exception
      ErrorLog.WriteException(ex)
      FixString = strInput
    End Try
  End Function

  ''' <summary>
  ''' Builds a WHERE fragment that matches FieldVal against every DeviceTypes value whose DEVINFO
  ''' entry has the flag selected by CondType. AnyDevice includes every value. If no value
  ''' qualifies, the result is an empty string, which callers must handle.
  ''' </summary>
  Private Function BuildDevCondition(ByVal FieldVal As String, ByVal CondType As DevConditionTypes) As String
    Try
      Dim strTemp As String
      Dim cnt As Integer
      Dim IsOK As Boolean
      Dim devIndex As Integer
      Dim devInt As Integer
      Dim DevValues As Array

      strTemp = ""
      cnt = 0
      ' Enum.GetValues returns every defined value, so adding a DeviceTypes member automatically
      ' extends the condition.
      DevValues = System.Enum.GetValues(GetType(DeviceTypes))
      For devIndex = 0 To DevValues.Length - 1
        ' default to not OK
        IsOK = False
        ' get device type integer
        devInt = CType(DevValues.GetValue(devIndex), Integer)
        ' test integer for flag needed
        Select Case CondType
          Case DevConditionTypes.AnyDevice
            IsOK = True
          Case DevConditionTypes.ChannelAutoDest
            IsOK = DEVINFO(devInt).HasChannelAutoDest
          Case DevConditionTypes.ChannelCallFwd
            IsOK = DEVINFO(devInt).HasChannelCallFwd
          Case DevConditionTypes.CIDRinging
            IsOK = DEVINFO(devInt).HasCIDRinging
          Case DevConditionTypes.CodeTranslation
            IsOK = DEVINFO(devInt).HasCodeTranslation
          Case DevConditionTypes.GroupCache
            IsOK = DEVINFO(devInt).HasGroupCache
          Case DevConditionTypes.GroupMembers
            IsOK = DEVINFO(devInt).HasGroupMembers
          Case DevConditionTypes.RelayGroups
            IsOK = DEVINFO(devInt).HasRelayGroups
          Case DevConditionTypes.StaticCache
            IsOK = DEVINFO(devInt).HasStaticCache
        End Select
        If IsOK Then
          ' Add to condition if OK
          If Len(strTemp) > 0 Then strTemp = strTemp & " OR "
          ' If DevType is passed as FieldVal and only the values 1 and 3 qualify, the loop builds
          ' (DevType=1) OR (DevType=3), and the wrap below gives ((DevType=1) OR (DevType=3)). A
          ' single match stays as (DevType=1).
          strTemp = strTemp & "(" & FieldVal & "=" & devInt & ")"
          cnt = cnt + 1
        End If
      Next
      ' If more than one condition built, then
      ' wrap the whole thing in parentheses
      If cnt > 1 Then strTemp = "(" & strTemp & ")"
      BuildDevCondition = strTemp
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      BuildDevCondition = ""
    End Try
  End Function

  ''' <summary>
  ''' Builds a WHERE fragment that admits only the ScanStates values allowed by the selected
  ''' StateAllows check. For some condition types it lists the allowed states; for others it
  ''' excludes the disallowed ones. Both forms select the same set of states.
  ''' </summary>
  Private Function BuildStateCondition(ByVal FieldVal As String, ByVal CondType As StateConditionTypes) As String
    Try
      Dim strTemp As String
      Dim cnt As Integer
      Dim IsOK As Boolean
      Dim UseOr As Boolean
      Dim StateIndex As Integer
      Dim StateInt As Integer
      Dim StateValues As Array

      ' Determine if building an OR clause or an AND clause
      ' OR is used when any condition can be met
      ' AND is used when every condition must be met
      strTemp = ""
      cnt = 0
      ' OR mode lists each allowed state with = and joins them with OR. AND mode lists each
      ' disallowed state with <> and joins them with AND. A CondType not listed here leaves UseOr
      ' False and IsOK False, so every state is excluded.
      Select Case CondType
        Case StateConditionTypes.StateForAny
          UseOr = True
        Case StateConditionTypes.StateForAssignIP
          UseOr = True
        Case StateConditionTypes.StateForFirmware
          UseOr = False
        Case StateConditionTypes.StateForGettingFiles
          UseOr = True
        Case StateConditionTypes.StateForReset
          UseOr = False
        Case StateConditionTypes.StateForSingleScan
          UseOr = False
        Case StateConditionTypes.StateForUpdate
          UseOr = True
      End Select
      StateValues = System.Enum.GetValues(GetType(ScanStates))
      For StateIndex = 0 To StateValues.Length - 1
        ' default to not OK
        IsOK = False
        StateInt = CType(StateValues.GetValue(StateIndex), Integer)
        ' test integer for flag needed
        Select Case CondType
          Case StateConditionTypes.StateForAny
            IsOK = True
          Case StateConditionTypes.StateForAssignIP
            IsOK = StateAllowsAssignIP(StateInt)
          Case StateConditionTypes.StateForFirmware
            IsOK = StateAllowsFirmware(StateInt)
          Case StateConditionTypes.StateForGettingFiles
            IsOK = StateAllowsGettingFiles(StateInt)
          Case StateConditionTypes.StateForReset
            IsOK = StateAllowsReset(StateInt)
          Case StateConditionTypes.StateForSingleScan
            IsOK = StateAllowsSingleScan(StateInt)
          Case StateConditionTypes.StateForUpdate
            IsOK = StateAllowsUpdate(StateInt)
        End Select
        ' In OR mode only allowed states are written. In AND mode only disallowed states are
        ' written. States that add nothing to the condition are skipped.
        If (IsOK And UseOr) Or (Not IsOK And Not UseOr) Then
          If Len(strTemp) > 0 Then
            If UseOr Then
              strTemp = strTemp & " OR "
            Else
              strTemp = strTemp & " AND "
            End If
          End If
          If UseOr Then
            strTemp = strTemp & "(" & FieldVal & "=" & StateInt & ")"
          Else
            ' For example, in AND mode, if states 0 and 2 are disallowed and FieldVal is State,
            ' the result is ((State <> 0) AND (State <> 2)). If only state 1 is disallowed, the
            ' result is (State <> 1) with no outer parentheses.
            strTemp = strTemp & "(" & FieldVal & " <> " & StateInt & ")"
          End If
          cnt = cnt + 1
        End If
      Next
      ' If more than one condition built, then
      ' wrap the whole thing in parentheses
      If cnt > 1 Then strTemp = "(" & strTemp & ")"
      ' If every state passes in AND mode, or none passes in OR mode, the result is an empty
      ' string.
      BuildStateCondition = strTemp
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      BuildStateCondition = ""
    End Try
  End Function

  ''' <summary>
  ''' Only one transaction can be pending at a time. Calling this while a transaction is open
  ''' returns False and leaves that transaction in place.
  ''' </summary>
  Public Function BeginTransaction() As Boolean
    ' Sets m_Trans to a new transaction and sets the Success
    ' return value to true.  If a transaction already exists
    ' or there is no connection, the function returns False.
    Try
      Dim Success As Boolean
      Success = False
      If (Not dbConn Is Nothing) AndAlso (m_Trans Is Nothing) Then
        m_Trans = dbConn.BeginTransaction()
        Success = True
      End If
      BeginTransaction = Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      BeginTransaction = False
    End Try
  End Function

  ''' <summary>
  ''' Returns True when there is nothing to commit. Only an exception from Commit gives False.
  ''' </summary>
  Public Function CommitTransaction() As Boolean
    ' Effectively a duplicate of RollbackTransaction, except
    ' this function finalizes any pending writes.
    Try
      Dim Success As Boolean
      Success = False
      If m_Trans Is Nothing Then
        Success = True
      Else
        m_Trans.Commit()
        Success = True
      End If
      CommitTransaction = Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      CommitTransaction = False
    Finally
      ' m_Trans is cleared even when Commit throws, so the class never keeps a failed transaction
      ' and BeginTransaction can be called again.
      m_Trans = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Builds an adapter on dbConn and attaches any pending transaction to its select command. If
  ''' construction fails, the logged result may be Nothing.
  ''' </summary>
  Private Function GetOleDbDataAdapter(ByVal strSQL As String) As System.Data.OleDb.OleDbDataAdapter
    Dim myOleDbDataAdapter As System.Data.OleDb.OleDbDataAdapter = Nothing
    Try
      myOleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, dbConn)
      If TransactionInProgress() Then
        myOleDbDataAdapter.SelectCommand.Transaction = m_Trans
      End If

      GetOleDbDataAdapter = myOleDbDataAdapter
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      GetOleDbDataAdapter = myOleDbDataAdapter
    End Try
  End Function

  ''' <summary>
  ''' OleDb refuses to run a command on a connection with a pending transaction unless the command
  ''' carries that transaction, so every command built here is given m_Trans when one exists.
  ''' </summary>
  Private Function GetOleDbCommand() As System.Data.OleDb.OleDbCommand
    Dim myOleDbCommand As System.Data.OleDb.OleDbCommand = Nothing
    Try
      myOleDbCommand = New System.Data.OleDb.OleDbCommand
      myOleDbCommand.Connection = dbConn
      If TransactionInProgress() Then
        myOleDbCommand.Transaction = m_Trans
      End If

      GetOleDbCommand = myOleDbCommand
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      GetOleDbCommand = myOleDbCommand
    End Try
  End Function

  ''' <summary>
  ''' Same as the parameterless overload, but sets the command text at construction.
  ''' </summary>
  Private Function GetOleDbCommand(ByVal strSQL As String) As System.Data.OleDb.OleDbCommand
    Dim myOleDbCommand As System.Data.OleDb.OleDbCommand = Nothing
    Try
      myOleDbCommand = New System.Data.OleDb.OleDbCommand(strSQL, dbConn)
      If TransactionInProgress() Then
        myOleDbCommand.Transaction = m_Trans
      End If

      GetOleDbCommand = myOleDbCommand
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      GetOleDbCommand = myOleDbCommand
    End Try
  End Function

  ''' <summary>
  ''' Returns True when there is nothing to roll back. m_Trans is cleared in Finally even if
  ''' Rollback throws.
  ''' </summary>
  Public Function RollbackTransaction() As Boolean
    ' Effectively a duplicate of CommitTransaction, except
    ' this function rolls back any pending writes.
    Dim Success As Boolean
    Try
      Success = False
      If m_Trans Is Nothing Then
        Success = True
      Else
        m_Trans.Rollback()
        Success = True
      End If
      RollbackTransaction = Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      RollbackTransaction = False
    Finally
      m_Trans = Nothing
    End Try
  End Function

  ''' <summary>
  ''' The command and adapter helpers use this to decide whether to attach m_Trans.
  ''' </summary>
  Public Function TransactionInProgress() As Boolean
    Try
      If m_Trans Is Nothing Then
        TransactionInProgress = False
      Else
        TransactionInProgress = True
      End If
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      TransactionInProgress = False
    End Try
  End Function

  ''' <summary>
  ''' Returns True only when the insert reports exactly one affected row. Requires Connect to have
  ''' succeeded, because the command runs on dbConn.
  ''' </summary>
  Public Function AddAddressBookEntry(ByVal AddrRec As dbAddressBook) As Boolean
    ' Adds an entry to the ADDRESSBOOK table using an existing database
    ' connection.  The following values are saved in the entry:
    '   IDNum
    '   Description
    '   Host
    '   RemotePath
    '   UserName
    '   IsDefault
    ' Returns:
    '   True = added successfully
    '   False = error attempting to add data
    Dim Success As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      Success = False
      ' IDNum and IsDefault are concatenated into the text, and a Boolean becomes the literal True
      ' or False. The four string columns use ? placeholders, which OleDb fills by position, so
      ' the AddWithValue calls must follow the same column order.
      SQLStr = "INSERT INTO ADDRESSBOOK " & _
        "([IDNum], [Description], [Host], [RemotePath], [UserName], [IsDefault]) " & _
        "VALUES (" & AddrRec.IDNum & _
        ", ?, ?, ?, ?, " & AddrRec.IsDefault & ")"
      OleDbCmd = GetOleDbCommand(SQLStr)
      ' A Nothing field is sent as an empty string, so the placeholder still receives a value.
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.Description, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.Host, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.RemotePath, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.UserName, ""))
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      If CmdRecsAffected = 1 Then Success = True
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return Success
    End Try
  End Function

  ''' <summary>
  ''' Compares Description exactly through a parameter. On error the result is False, meaning not in
  ''' use.
  ''' </summary>
  Public Function AddressBookDescUsed(ByVal Description As String, ByVal CurrentID As Integer) As Boolean
    ' Returns true if Description is in use by another address book entry;
    ' CurrentID is the address book entry being edited, and is not considered
    ' as a possible duplicate, otherwise editing the same entry being saved
    ' would not be allowed unless Description was changed.
    Dim IsUsed As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim MatchCount As Integer
      Dim SQLStr As String

      IsUsed = False
      ' For example, with entries 1 Lab and 2 Office, checking Lab for CurrentID 2 counts one
      ' match and gives True. Checking Lab for CurrentID 1 counts zero and gives False.
      SQLStr = "SELECT COUNT(*) FROM ADDRESSBOOK " & _
        "WHERE (Description=?) " & _
        "AND (IDNum <> " & CurrentID & ")"
      OleDbCmd = GetOleDbCommand(SQLStr)
      OleDbCmd.Parameters.AddWithValue("?", If(Description, ""))
      MatchCount = CInt(OleDbCmd.ExecuteScalar())
      If MatchCount > 0 Then IsUsed = True
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return IsUsed
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return IsUsed
    End Try
  End Function

  Public Function DeleteAddressBookEntry(ByVal IDNum As Integer) As Boolean
    ' Deletes an entry from the ADDRESSBOOK table using an existing database
    ' connection.
    ' Returns:
    '   True = delete statement executed
    '   False = error attempting to delete data
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      SQLStr = "DELETE * FROM ADDRESSBOOK WHERE IDNum=" & IDNum
      OleDbCmd = GetOleDbCommand(SQLStr)
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      ' The affected-row count is not checked, so deleting an IDNum that does not exist still
      ' returns True.
      Return True
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Reads every address book row, sorted by Description, into a zero-based array.
  ''' </summary>
  Public Function GetAddressBookEntries(ByRef AddrRecs() As dbAddressBook, ByRef NumRecs As Integer) As Boolean
    ' Retrieves data from the ADDRESSBOOK table and returns records as
    ' an array
    '
    ' Returns True on success.  NumRecs receives the number of records
    ' found (0 when none were found or on error).
    Dim rowsReturned As Integer
    Dim RetVal As Boolean
    Dim dr As DataRow
    Dim ds As DataSet
    Dim myOleDbDataAdapter As System.Data.OleDb.OleDbDataAdapter

    Try
      Dim Index As Integer
      Dim strSQL As String
      Dim tableNameADDRESSBOOK = "ADDRESSBOOK"

      strSQL = "SELECT * FROM ADDRESSBOOK ORDER BY Description"
      myOleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, dbConn)
      ds = New DataSet
      myOleDbDataAdapter.Fill(ds, tableNameADDRESSBOOK)
      rowsReturned = ds.Tables(tableNameADDRESSBOOK).Rows.Count
      ' An empty table returns True with AddrRecs set to Nothing, so callers must check NumRecs
      ' before indexing.
      If rowsReturned = 0 Then
        AddrRecs = Nothing
        RetVal = True
      Else
        ' For example, 3 rows give AddrRecs(0) to AddrRecs(2) and NumRecs 3.
        ReDim AddrRecs(rowsReturned - 1)
        For Index = 0 To rowsReturned - 1
          dr = ds.Tables(tableNameADDRESSBOOK).Rows(Index)
          AddrRecs(Index) = New dbAddressBook
          ' A NULL in any of these columns makes the conversion throw. The catch then returns
          ' False, and Finally clears the array.
          AddrRecs(Index).IDNum = CInt(dr("IDNum"))
          AddrRecs(Index).Description = CStr(dr("Description"))
          AddrRecs(Index).Host = CStr(dr("Host"))
          AddrRecs(Index).RemotePath = CStr(dr("RemotePath"))
          AddrRecs(Index).UserName = CStr(dr("UserName"))
          AddrRecs(Index).IsDefault = CBool(dr("IsDefault"))
        Next
        RetVal = True
      End If
      ds.Dispose()
      myOleDbDataAdapter.Dispose()
      ds = Nothing
      myOleDbDataAdapter = Nothing
      Return RetVal
    Catch e As Exception
      Call ErrorLog.WriteException(e)
      Return RetVal
    Finally
      ' Finally runs on both the success and error paths, so NumRecs is always assigned, and a
      ' failure always leaves AddrRecs Nothing with NumRecs 0.
      If RetVal = False Then
        AddrRecs = Nothing
        rowsReturned = 0
      End If
      NumRecs = rowsReturned
    End Try

  End Function

  ''' <summary>
  ''' Returns True only when a row with IDNum exists. Otherwise AddrRec is left exactly as the
  ''' caller passed it.
  ''' </summary>
  Public Function GetAddressBookEntry(ByRef AddrRec As dbAddressBook, ByVal IDNum As Integer) As Boolean
    ' Retrieves data from the ADDRESSBOOK table and puts it into
    ' the DataItems.vb structure.
    Dim RetVal As Boolean
    Try
      Dim strSQL As String
      Dim dr As DataRow
      Dim ds As DataSet
      Dim myOleDbDataAdapter As System.Data.OleDb.OleDbDataAdapter

      Dim tableNameADDRESSBOOK = "ADDRESSBOOK"
      strSQL = "SELECT * FROM ADDRESSBOOK WHERE IDNum=" & IDNum
      myOleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, dbConn)
      ds = New DataSet
      myOleDbDataAdapter.Fill(ds, tableNameADDRESSBOOK)
      ' Only the first row is read. IDNum is expected to identify a single entry.
      If ds.Tables(tableNameADDRESSBOOK).Rows.Count > 0 Then
        dr = ds.Tables(tableNameADDRESSBOOK).Rows(0)
        AddrRec = New dbAddressBook
        AddrRec.IDNum = CInt(dr("IDNum"))
        AddrRec.Description = CStr(dr("Description"))
        AddrRec.Host = CStr(dr("Host"))
        AddrRec.RemotePath = CStr(dr("RemotePath"))
        AddrRec.UserName = CStr(dr("UserName"))
        AddrRec.IsDefault = CBool(dr("IsDefault"))
        RetVal = True
      End If
      ds.Dispose()
      myOleDbDataAdapter.Dispose()
      ds = Nothing
      myOleDbDataAdapter = Nothing
      Return RetVal
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return RetVal
    End Try
  End Function

  ''' <summary>
  ''' MAX over an empty table returns DBNull, which maps to the default of 0. A failed query also
  ''' returns 0, so the two cases look the same to the caller.
  ''' </summary>
  Public Function GetMaxAddressBookID() As Integer
    Dim RetVal As Integer
    Try
      Dim strSQL As String
      Dim result As Object
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand

      ' Return zero if no records in table
      RetVal = 0
      strSQL = "SELECT MAX(IDNum) FROM ADDRESSBOOK"
      OleDbCmd = GetOleDbCommand(strSQL)
      result = OleDbCmd.ExecuteScalar()
      If Not result Is Nothing Then
        If Not IsDBNull(result) Then
          RetVal = CInt(result)
        End If
      End If
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return RetVal
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return RetVal
    End Try
  End Function

  ''' <summary>
  ''' Clears the flag on every row, then sets it on one. The two updates run through
  ''' GetOleDbCommand, so they share any pending transaction.
  ''' </summary>
  Public Function SetAddressBookDefault(ByVal IDNum As Integer) As Boolean
    ' Marks the specified ID number as default, all others not default
    Dim Success As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      Success = False
      'First, turn off IsDefault flag for all entries in address book
      SQLStr = "UPDATE ADDRESSBOOK SET IsDefault=False"
      ' The number of cleared rows is not checked, because any number of rows, including zero, is
      ' acceptable.
      OleDbCmd = GetOleDbCommand(SQLStr)
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      OleDbCmd.Dispose()
      OleDbCmd = Nothing
      ' Second, set IsDefault flag for specified entry
      If IDNum = 0 Then
        ' IDNum 0 means clear only. It succeeds without marking any entry.
        Success = True
      Else
        ' For example, with IDNum 5 and no row 5, every flag is already cleared and the result is
        ' False.
        SQLStr = "UPDATE ADDRESSBOOK SET IsDefault=True WHERE IDNum=" & IDNum
        OleDbCmd = GetOleDbCommand(SQLStr)
        CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
        If CmdRecsAffected = 1 Then Success = True
        OleDbCmd.Dispose()
        OleDbCmd = Nothing
      End If

      Return Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return Success
    End Try
  End Function

  ''' <summary>
  ''' Rewrites the four text columns of the row matching AddrRec.IDNum. IsDefault is not written
  ''' here; SetAddressBookDefault changes it. Returns True only when exactly one row changes.
  ''' </summary>
  Public Function UpdateAddressBookEntry(ByVal AddrRec As dbAddressBook) As Boolean
    Dim Success As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      Success = False
      ' The placeholders are bound in order Description, Host, RemotePath, UserName, and the
      ' AddWithValue calls below follow that order.
      SQLStr = "UPDATE ADDRESSBOOK SET " & _
        "Description=?, Host=?, RemotePath=?, UserName=?" & _
        " WHERE IDNum=" & AddrRec.IDNum
      OleDbCmd = GetOleDbCommand(SQLStr)
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.Description, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.Host, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.RemotePath, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(AddrRec.UserName, ""))
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      If CmdRecsAffected = 1 Then Success = True
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return Success
    End Try
  End Function

  ''' <summary>
  ''' Returns True only when exactly one row is inserted.
  ''' </summary>
  Public Function AddAdvNetwork(ByVal NetRec As dbAdvNetwork) As Boolean
    ' Adds an entry to the ADVNETWORK table.
    Dim Success As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      Success = False
      ' MacNum and MultiCtlMethod are positional parameters. The two Booleans are concatenated as
      ' the literals True or False.
      SQLStr = "INSERT INTO ADVNETWORK" & _
        "([MacNum], [MultiCtlMethod], [MulticastArps], [SubnetArps]) " & _
        "VALUES (?, ?, " & NetRec.MulticastArps & _
        ", " & NetRec.SubnetArps & ")"
      OleDbCmd = GetOleDbCommand(SQLStr)
      OleDbCmd.Parameters.AddWithValue("?", If(NetRec.MacNum, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(NetRec.MultiCtlMethod, ""))
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      If CmdRecsAffected = 1 Then Success = True
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return Success
    End Try
  End Function

  ''' <summary>
  ''' Looks up the row whose MacNum matches, reading only the first match. NetRec is untouched and
  ''' False is returned when there is none.
  ''' </summary>
  Public Function GetAdvNetwork(ByRef NetRec As dbAdvNetwork, ByVal MacNum As String) As Boolean
    ' Retrieves data from the ADVNETWORK table
    Dim RetVal As Boolean
    Try
      Dim strSQL As String
      Dim dr As DataRow
      Dim ds As DataSet
      Dim myOleDbDataAdapter As System.Data.OleDb.OleDbDataAdapter

      Dim tableNameADVNETWORK = "ADVNETWORK"
      strSQL = "SELECT * FROM " & tableNameADVNETWORK & _
        " WHERE (MacNum=?)"
      myOleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, dbConn)
      ' The parameter goes on the adapter's select command, and Fill runs that command with it
      ' bound.
      myOleDbDataAdapter.SelectCommand.Parameters.AddWithValue("?", If(MacNum, ""))
      ds = New DataSet
      myOleDbDataAdapter.Fill(ds, tableNameADVNETWORK)
      If ds.Tables(tableNameADVNETWORK).Rows.Count > 0 Then
        dr = ds.Tables(tableNameADVNETWORK).Rows(0)
        NetRec = New dbAdvNetwork
        NetRec.MacNum = CStr(dr("MacNum"))
        NetRec.MultiCtlMethod = CStr(dr("MultiCtlMethod"))
        NetRec.MulticastArps = CBool(dr("MulticastArps"))
        NetRec.SubnetArps = CBool(dr("SubnetArps"))
        RetVal = True
      End If
      ds.Dispose()
      myOleDbDataAdapter.Dispose()
      ds = Nothing
      myOleDbDataAdapter = Nothing
      Return RetVal
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return RetVal
    End Try
  End Function

  ''' <summary>
  ''' Updates the row keyed by MacNum. A MacNum with no row changes nothing and returns False.
  ''' </summary>
  Public Function UpdateAdvNetwork(ByVal NetRec As dbAdvNetwork) As Boolean
    Dim Success As Boolean
    Try
      Dim OleDbCmd As System.Data.OleDb.OleDbCommand
      Dim CmdRecsAffected As Integer
      Dim SQLStr As String

      Success = False
      ' The first placeholder is MultiCtlMethod and the second, in the WHERE clause, is MacNum, so
      ' the parameters below must be added in that order.
      SQLStr = "UPDATE ADVNETWORK SET " & _
        "MultiCtlMethod=?" & _
        ", MulticastArps=" & NetRec.MulticastArps & _
        ", SubnetArps=" & NetRec.SubnetArps & _
        " WHERE (MacNum=?)"
      OleDbCmd = GetOleDbCommand(SQLStr)
      OleDbCmd.Parameters.AddWithValue("?", If(NetRec.MultiCtlMethod, ""))
      OleDbCmd.Parameters.AddWithValue("?", If(NetRec.MacNum, ""))
      CmdRecsAffected = OleDbCmd.ExecuteNonQuery()
      If CmdRecsAffected = 1 Then Success = True
      OleDbCmd.Dispose()
      OleDbCmd = Nothing

      Return Success
    Catch ex As Exception
      ErrorLog.WriteException(ex)
      Return Success
    End Try
  End Function

End Class
