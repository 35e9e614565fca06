' Copies configuration tables from a source database into a temporary copy of a default database,
' then copies that working file over the target database. Two OLE DB connections are shared by
' every helper: the helpers read from dbConnOld and write to dbConnNew, so both must be open
' before any Import method runs. LoadSnapshot checks a snapshot's tag and version, imports the
' groups the caller selects, then points dbConnOld at the current system database to carry over
' the groups it did not select. UpgradeDatabase carries network options, subnets, the address
' pool, the address book and the ignore list from an older database into a fresh default copy.
' Temporary files are removed in each public method's Finally block.
Imports System.Data.OleDb


''' <summary>
''' Holds the two connection fields between calls; Dispose and each public method's cleanup close
''' them through CloseConnections.
''' </summary>
Public Class clsImportDB : Implements IDisposable
  ''' <summary>
  ''' Has exactly the same parameters and return type as LoadSnapshot, so a caller can wrap that
  ''' method in this delegate.
  ''' </summary>
  Public Delegate Function LoadSnapshotDelegate( _
      ByVal SnapshotPath As String, _
      ByVal SystemDBPath As String, _
      ByVal DefaultDBPath As String, _
      ByVal DefaultDBVersion As Integer, _
      ByVal DBPasswd As String, _
      ByVal LoadDevices As Boolean, _
      ByVal LoadSubnets As Boolean, _
      ByVal LoadNetOptions As Boolean, _
      ByVal LoadAddressBook As Boolean, _
      ByVal LoadIgnoreList As Boolean, _
      ByRef ErrorMsg As String, _
      ByRef SnapToolVers As String) As Boolean

  ''' <summary>
  ''' Raised with a status message and a percentage at each step of LoadSnapshot; the percentage
  ''' rises from 0 to 100 on a full successful load and stops wherever an error ends the sequence.
  ''' </summary>
  Public Event LoadSnapshotProgress(ByVal sender As Object, ByVal e As ProgressEventArgs)
  ''' <summary>
  ''' Compared with the DBTag column of the snapshot's DBVERSION row; any other value makes
  ''' LoadSnapshot reject the file.
  ''' </summary>
  Private Const VALID_DB_TAG As String = "VIP102TOOLDB"

  ' Database version where Address fields became variable length
  Private Const VERS_ADDR_BOOK As Integer = 3
  ''' <summary>
  ''' Source versions below 3 have no ignore list to copy; ImportNetOptions also uses this value as
  ''' the first version that carries MaxThreads.
  ''' </summary>
  Private Const VERS_IGNORE_LIST As Integer = 3
  ''' <summary>
  ''' NetMask and Gateway are read from SUBNETS only when the source version is at least 3;
  ''' otherwise empty strings are written.
  ''' </summary>
  Private Const VERS_SUBNET_VALS As Integer = 3
  Private Const VERS_MAX_THREADS As Integer = 3
  ''' <summary>
  ''' FTPMode is read from NETOPTIONS only when the source version is at least 5.
  ''' </summary>
  Private Const VERS_FTP_MODE As Integer = 5

  ' Database version where I/O BOX added
  Private Const VERS_848_INPT_RLY As Integer = 6
  ''' <summary>
  ''' The three relay group tables are copied only from snapshots at version 6 or later.
  ''' </summary>
  Private Const VERS_RELAY_GROUPS As Integer = 6

  ''' <summary>
  ''' Source connection. LoadSnapshot points it first at the temporary snapshot copy and later at
  ''' the live system database; UpgradeDatabase points it at the old database.
  ''' </summary>
  Private dbConnOld As OleDbConnection
  ''' <summary>
  ''' Destination connection, always opened on a temporary copy of the default database, so writes
  ''' never touch a live file until the final copy.
  ''' </summary>
  Private dbConnNew As OleDbConnection
  ''' <summary>
  ''' Set before the connections are closed, so a second Dispose call does nothing.
  ''' </summary>
  Private m_Disposed As Boolean = False

  Public Sub New()
    Try
      dbConnOld = Nothing
      dbConnNew = Nothing
    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
    End Try
  End Sub


  ''' <summary>
  ''' Any exception thrown while closing is swallowed, so Dispose never throws.
  ''' </summary>
  Public Sub Dispose() Implements System.IDisposable.Dispose
    Try
      If m_Disposed = False Then

        m_Disposed = True
        CloseConnections()
      End If
    Catch ex As Exception
      ' Ignore any errors
    End Try
  End Sub

  ''' <summary>
  ''' Closes, disposes and clears each connection that is set. Clearing the fields makes repeated
  ''' calls harmless, which matters because the public methods call this at the start, in the middle
  ''' and again in Finally. Returns False if closing either connection throws, and the first of
  ''' those callers treats that as a fatal start-up error.
  ''' </summary>
  Private Function CloseConnections() As Boolean
    Try
      If dbConnOld Is Nothing = False Then
        dbConnOld.Close()
        dbConnOld.Dispose()
        dbConnOld = Nothing
      End If

      If dbConnNew Is Nothing = False Then
        dbConnNew.Close()
        dbConnNew.Dispose()
        dbConnNew = Nothing
      End If

      Return True

    Catch ex As Exception
      Return False
    End Try
  End Function


  ''' <summary>
  ''' Returns True only when the working copy has been written over SystemDBPath. On any detected
  ''' problem it returns False with ErrorMsg set, and SystemDBPath is left untouched. SnapToolVers
  ''' receives the snapshot's ToolVers value, or an empty string. The snapshot is read through a
  ''' temporary copy and is never written.
  ''' </summary>
  Public Function LoadSnapshot( _
      ByVal SnapshotPath As String, _
      ByVal SystemDBPath As String, _
      ByVal DefaultDBPath As String, _
      ByVal DefaultDBVersion As Integer, _
      ByVal DBPasswd As String, _
      ByVal LoadDevices As Boolean, _
      ByVal LoadSubnets As Boolean, _
      ByVal LoadNetOptions As Boolean, _
      ByVal LoadAddressBook As Boolean, _
      ByVal LoadIgnoreList As Boolean, _
      ByRef ErrorMsg As String, _
      ByRef SnapToolVers As String) As Boolean

    Dim connnectString As String
    Dim sqlString As String
    Dim dbVersion As Integer
    Dim dbTag As String
    Dim keyTextReturn As String
    Dim copied As Boolean
    Dim tempSnapshotPath As String
    Dim tempSystemDBPath As String
    Dim recordsAffected As Integer
    Dim oleDA As OleDbDataAdapter
    Dim dbCmd As OleDbCommand
    Dim dbReader As OleDbDataReader
    Dim dataRow As DataRow
    Dim dataSet As DataSet
    Dim Success As Boolean

    Try

      ' Outputs are reset first, so a caller never sees values left over from an earlier call.
      Success = False
      ErrorMsg = ""
      SnapToolVers = ""
      RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preparing to load snapshot...", 0))

      ' Drops any connections left open by an earlier call before the fields are reused.
      If CloseConnections() = False Then
        ErrorMsg = "Unable to initialize data connections"
      ElseIf System.IO.File.Exists(SnapshotPath) = False Then
        ErrorMsg = "MISSING FILE : " & SnapshotPath
      ElseIf System.IO.File.Exists(DefaultDBPath) = False Then
        ErrorMsg = "MISSING FILE : " & DefaultDBPath
      Else

        ' Create a temporary copy of the databases
        If ErrorMsg.Length = 0 Then
          RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Analyzing snapshot file...", 5))
          ' GetTempFileName creates an empty file and returns its path, and the copy fills it. The
          ' snapshot is then opened only through this copy.
          tempSnapshotPath = System.IO.Path.GetTempFileName
          If CopyFile(SnapshotPath, tempSnapshotPath) = False Then
            ErrorMsg = "Unable to create temporary copy of snapshot file"
          End If
        End If

        ' Initialize connection to snapshot file
        If ErrorMsg.Length = 0 Then
            ' DBPasswd is used for the snapshot and the default database alike, so both must share
            ' one password.
            connnectString = BuildConnectString(tempSnapshotPath, DBPasswd)
            dbConnOld = New OleDbConnection(connnectString)
            dbConnOld.Open()

            ' Get the snapshot database version & tag
            keyTextReturn = "DBVERSION"
            sqlString = "SELECT * FROM DBVERSION"
            oleDA = New OleDbDataAdapter(sqlString, dbConnOld)

            dataSet = New DataSet
            oleDA.Fill(dataSet, keyTextReturn)
            ' A DBVERSION table with no rows cannot be versioned; the tag and version checks below
            ' then see an error already set and are skipped.
            If dataSet.Tables(keyTextReturn).Rows.Count = 0 Then
              ErrorMsg = "Unable to retreive snapshot version information"
            Else
              ' Get version information from the old database
              dataRow = dataSet.Tables(keyTextReturn).Rows(0)
              dbVersion = dataRow("DBVersion")
              dbTag = dataRow("DBTag")
              ' ToolVers can be NULL, and it is turned into an empty string so the message text
              ' below and the UPDATE further down both get a plain string.
              If dataRow.IsNull("ToolVers") = True Then
                SnapToolVers = ""
              Else
                SnapToolVers = dataRow("ToolVers")
              End If
            End If

            dataSet.Dispose()
            oleDA.Dispose()
            dataSet = Nothing
            oleDA = Nothing

            If ErrorMsg.Length = 0 AndAlso dbTag <> VALID_DB_TAG Then
              ErrorMsg = "The file is not a valid snapshot for this tool or is corrupt"
            End If
            ' Older snapshots are accepted, and the version gates in the Import helpers adapt to
            ' them. Newer ones are refused: snapshot version 7 with DefaultDBVersion 6 fails here,
            ' and if ToolVers holds a value it is appended as " - (value)".
            If ErrorMsg.Length = 0 AndAlso dbVersion > DefaultDBVersion Then
              ErrorMsg = "The file was created with a newer version of the tool"
              If Len(SnapToolVers) > 0 Then
                ErrorMsg = ErrorMsg & " - (" & SnapToolVers & ")"
              End If
            End If
          End If

          ' Create a working copy of the default database
          If ErrorMsg.Length = 0 Then
            RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Initializing data file...", 10))
            ' The working file starts as a fresh copy of the default database. SystemDBPath stays
            ' unchanged until the final copy.
            tempSystemDBPath = System.IO.Path.GetTempFileName
            If CopyFile(DefaultDBPath, tempSystemDBPath) = False Then
              ErrorMsg = "Unable to create temporary working file"
            End If
          End If

          ' Initialize connection to default database and get version information
          If ErrorMsg.Length = 0 Then
            connnectString = BuildConnectString(tempSystemDBPath, DBPasswd)
            dbConnNew = New OleDbConnection(connnectString)
            dbConnNew.Open()

            ' Only the first DBVERSION row is read. The Import helpers assume the destination
            ' schema matches DefaultDBVersion, so any mismatch stops the load.
            sqlString = "SELECT DBVersion FROM DBVERSION"
            dbCmd = New OleDbCommand(sqlString, dbConnNew)
            dbReader = dbCmd.ExecuteReader()
            dbReader.Read()
            Dim newDbVersion As Integer = dbReader("DBVersion")
            dbReader.Close()
            dbCmd.Dispose()

            If newDbVersion <> DefaultDBVersion Then
              ErrorMsg = "Incorrect version of the default database"
            End If
          End If

          ' Save the snapshot tool version
          If ErrorMsg.Length = 0 Then
            ' Has no WHERE clause, so every DBVERSION row in the working copy gets the snapshot's
            ' tool version. OLE DB binds "?" placeholders by position, not by the parameter's
            ' name.
            sqlString = "UPDATE DBVERSION SET ToolVers=?"
            dbCmd = New OleDbCommand(sqlString, dbConnNew)
            dbCmd.Parameters.AddWithValue("ToolVers", SnapToolVers)
            recordsAffected = dbCmd.ExecuteNonQuery()
            dbCmd.Dispose()
            dbCmd = Nothing
          End If


          ' Upgrade Network Settings table
          If LoadNetOptions AndAlso ErrorMsg.Length = 0 Then
            RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Local Network Settings...", 13))
            If ImportNetOptions(dbVersion) = False Then
              ErrorMsg = "Import of Local Network Settings failed"
            End If
          End If

          ' Upgrade Subnet table
          If LoadSubnets Then
            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Subnets...", 16))
              If ImportSubnets(dbVersion) = False Then
                ErrorMsg = "Import of Subnets failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading IP Address Pool...", 19))
              If ImportTableData("IPPOOL") = False Then
                ErrorMsg = "Import of IP Address Pool failed"
              End If
            End If
          End If


          ' Upgrade Monitor Address Book
          If LoadAddressBook AndAlso ErrorMsg.Length = 0 Then
            RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Monitor Address Book...", 22))
            If ImportAddressBook(dbVersion) = False Then
              ErrorMsg = "Import of Monitor Address Book failed"
            End If
          End If

          ' Upgrade Ignore List
          If LoadIgnoreList AndAlso ErrorMsg.Length = 0 Then
            RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Ignore List...", 25))

            If ImportIgnoreList(dbVersion) = False Then
              ErrorMsg = "Import of Ignore List failed"
            End If
          End If

          ' Transfer data into working file
          If LoadDevices Then
            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Boxes...", 28))

              If ImportTableData("BOXES") = False Then
                ErrorMsg = "Import of Boxes failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Device Network Data...", 31))

              If ImportTableData("NETWORK") = False Then
                ErrorMsg = "Import of Device Network Data failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Channels...", 34))

              If ImportTableData("CHANNELS") = False Then
                ErrorMsg = "Import of Channels failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Inputs...", 37))

              If ImportTableData("INPUTS") = False Then
                ErrorMsg = "Import of Inputs failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Relays...", 40))

              If ImportTableData("RELAYS") = False Then
                ErrorMsg = "Import of Relays failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Audio Groups...", 43))

              If ImportTableData("GROUPS") = False Then
                ErrorMsg = "Import of Audio Groups failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Phone Book...", 46))

              If ImportTableData("STATICCACHE") = False Then
                ErrorMsg = "Import of Phone Book failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Phone Book Conflicts...", 49))

              If ImportTableData("STATICENTRY") = False Then
                ErrorMsg = "Import of Phone Book Conflicts failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Code Translation Entries...", 52))

              If ImportTableData("CODETRANS") = False Then
                ErrorMsg = "Import of Code Translation Entries failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading CID Ringing Entries...", 55))

              If ImportTableData("CIDRINGING") = False Then
                ErrorMsg = "Import of CID Ringing Entries failed"
              End If
            End If

            If ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Comments...", 58))

              If ImportTableData("COMMENTS") = False Then
                ErrorMsg = "Import of Comments failed"
              End If
            End If

            ' Snapshots below version 6 have no relay group tables, so for them the working copy
            ' keeps whatever the default database holds in these tables.
            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_RELAY_GROUPS Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Relay Groups...", 61))

              If ImportTableData("RELAYGROUP") = False Then
                ErrorMsg = "Import of Relay Groups failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_RELAY_GROUPS Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Relay Group Conflicts...", 64))

              If ImportTableData("RELAYGROUPENTRY") = False Then
                ErrorMsg = "Import of Relay Group Conflicts failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_RELAY_GROUPS Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Relay Group Members...", 67))

              If ImportTableData("RELAYGROUPMEMS") = False Then
                ErrorMsg = "Import of Relay Group Members failed"
              End If
            End If

            ' The I/O input, I/O relay, syslog, advanced network and broadcast subnet tables are
            ' all gated by the same version, 6.
            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_848_INPT_RLY Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading I/O Inputs...", 70))

              If ImportTableData("INPUTS848") = False Then
                ErrorMsg = "Import of I/O Inputs failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_848_INPT_RLY Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading I/O Relays...", 73))

              If ImportTableData("RELAYS848") = False Then
                ErrorMsg = "Import of I/O Relays failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_848_INPT_RLY Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Syslog Settings...", 76))

              If ImportTableData("SYSLOG") = False Then
                ErrorMsg = "Import of Syslog Settings failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_848_INPT_RLY Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Advanced Network Settings...", 79))

              If ImportTableData("ADVNETWORK") = False Then
                ErrorMsg = "Import of Advanced Network Settings failed"
              End If
            End If

            If ErrorMsg.Length = 0 AndAlso dbVersion >= VERS_848_INPT_RLY Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Loading Subnet Broadcast Addresses...", 82))

              If ImportTableData("BROADSUBNETS") = False Then
                ErrorMsg = "Import of Subnet Broadcast Addresses failed"
              End If
            End If
          End If


          ' Close old database if open
          If ErrorMsg.Length = 0 AndAlso dbConnOld Is Nothing = False Then
            ' The snapshot connection is released so the same field can be pointed at the system
            ' database. The Import helpers always read from dbConnOld, so reassigning it changes
            ' their source.
            dbConnOld.Close()
            dbConnOld.Dispose()
            dbConnOld = Nothing
          End If

          ' Based on if various items are loaded, handle local options & browsing option data
          If ErrorMsg.Length = 0 AndAlso ((LoadNetOptions = False) Or LoadSubnets = False Or LoadAddressBook = False Or LoadIgnoreList = False) Then
            ' Initialize connection to system database
            connnectString = BuildConnectString(SystemDBPath, DBPasswd)
            dbConnOld = New OleDbConnection(connnectString)
            dbConnOld.Open()

            ' Preserve existing Local Network Settings
            If LoadNetOptions = False AndAlso ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preserving Local Network Settings...", 85))
              ' DefaultDBVersion is passed because the live system database is taken to be at the
              ' current version. That turns on every version-gated column.
              If ImportNetOptions(DefaultDBVersion) = False Then
                ErrorMsg = "Preservation of Local Network Settings failed"
              End If
            End If

            ' Preserve existing Subnet & IPPOOL table
            If LoadSubnets = False Then
              If ErrorMsg.Length = 0 Then
                RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preserving Subnets...", 88))
                If ImportSubnets(DefaultDBVersion) = False Then
                  ErrorMsg = "Preservation of Subnets failed"
                End If
              End If

              If ErrorMsg.Length = 0 Then
                RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preserving IP Address Pool...", 91))
                If ImportTableData("IPPOOL") = False Then
                  ErrorMsg = "Preservation of IP Address Pool failed"
                End If
              End If
            End If

            ' Preserve existing Monitor Address Book
            If LoadAddressBook = False AndAlso ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preserving Monitor Address Book...", 94))
              If ImportAddressBook(DefaultDBVersion) = False Then
                ErrorMsg = "Preservation of Monitor Address Book failed"
              End If
            End If

            ' Preserve existing Ignore List
            If LoadIgnoreList = False AndAlso ErrorMsg.Length = 0 Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Preserving Ignore List...", 97))
              If ImportIgnoreList(DefaultDBVersion) = False Then
                ErrorMsg = "Preservation of Ignore List failed"
              End If
            End If

          End If

          ' Close databases
          CloseConnections()

          ' Overwrite old database with working copy
          If ErrorMsg.Length = 0 Then
            RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Finalizing data...", 98))
            ' Connections are closed just before this copy, so neither database file is held open.
            ' This copy is the only step that changes SystemDBPath.
            copied = CopyFile(tempSystemDBPath, SystemDBPath)
            If copied Then
              RaiseEvent LoadSnapshotProgress(Me, New ProgressEventArgs("Snapshot Load Complete", 100))
              Success = True
            Else
              ErrorMsg = "Unable to overwrite current system database"
            End If
          End If

      End If

      Return Success

    Catch ex As Exception
      ' Success is set only by the final copy, so an exception always returns False. ErrorMsg may
      ' still be empty at that point, and the details go only to the log.
      modVIP102.ErrorLog.WriteException(ex)
      Return Success

    Finally
      ' Runs after every return path. Each temporary file is deleted inside its own Try, so one
      ' failed delete does not block the other. Len of an unassigned path is 0, so a file that was
      ' never created is skipped.
      CloseConnections()
      Try
        If Len(tempSystemDBPath) > 0 Then
          modUtility.RemoveFile(tempSystemDBPath)
        End If
      Catch ex As Exception
        modVIP102.ErrorLog.WriteException(ex)
      End Try
      Try
        If Len(tempSnapshotPath) > 0 Then
          modUtility.RemoveFile(tempSnapshotPath)
        End If
      Catch ex As Exception
        modVIP102.ErrorLog.WriteException(ex)
      End Try
    End Try

  End Function


  ''' <summary>
  ''' Rebuilds the database at OldDBPath on the current schema. A fresh copy of the default database
  ''' receives the network options, subnets, IP pool, address book and ignore list, read at
  ''' OldDBVersion, and then replaces the old file. Other tables are not carried over. Failures are
  ''' logged, and the caller only sees False.
  ''' </summary>
  Public Function UpgradeDatabase( _
        ByVal OldDBPath As String, _
        ByVal OldDBVersion As Integer, _
        ByVal DefaultDBPath As String, _
        ByVal DefaultDBVersion As Integer, _
        ByVal DBPasswd As String) As Boolean

    Dim tempPath As String
    Dim connnectString As String
    Dim connStringNew As String
    Dim dbCmd As OleDbCommand
    Dim dbReader As OleDbDataReader
    Dim dbVersion As Integer
    Dim Success As Boolean
    Dim doUpgrade As Boolean
    Dim errMsg As String

    Try

      Success = False
      doUpgrade = True
      errMsg = ""

      ' Create a working copy of the default database
      If CloseConnections() = False Then
        errMsg = "UpgradeDatabase : Unable to initialize connections"

      ElseIf System.IO.File.Exists(OldDBPath) = False Then
        errMsg = "UpgradeDatabase : MISSING FILE : " & OldDBPath

      ElseIf System.IO.File.Exists(DefaultDBPath) = False Then
        errMsg = "UpgradeDatabase : MISSING FILE : " & DefaultDBPath

      Else

        ' The temporary copy becomes the destination. OldDBPath itself is only read through
        ' dbConnOld until the final overwrite.
        tempPath = System.IO.Path.GetTempFileName
        If modUtility.CopyFile(DefaultDBPath, tempPath) = False Then
          errMsg = "UpgradeDatabase : Unable to create temporary file"

        Else

          ' Initialize connection to old database
          connnectString = BuildConnectString(OldDBPath, DBPasswd)

          ' Initialize connection to new database
          connStringNew = BuildConnectString(tempPath, DBPasswd)

          ' Open connections to the new & old data
          dbConnOld = New OleDbConnection(connnectString)
          dbConnOld.Open()
          dbConnNew = New OleDbConnection(connStringNew)
          dbConnNew.Open()

          ' Verify version of the default database
          dbCmd = New OleDbCommand("SELECT DBVersion FROM DBVERSION", dbConnNew)
          dbReader = dbCmd.ExecuteReader()
          dbReader.Read()
          dbVersion = dbReader("DBVersion")
          dbReader.Close()
          dbCmd.Dispose()

          ' The Import helpers write columns of the current schema, so a default file at any other
          ' version stops the upgrade before anything is written.
          If dbVersion <> DefaultDBVersion Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Wrong version of default database"
          End If

          ' Upgrade Network Settings table
          If doUpgrade AndAlso ImportNetOptions(OldDBVersion) = False Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Upgrade of NETOPTIONS failed"
          End If

          ' Upgrade Subnet table
          If doUpgrade AndAlso ImportSubnets(OldDBVersion) = False Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Upgrade of SUBNETS failed"
          End If

          ' Upgrade IP Address Pool table
          If doUpgrade AndAlso ImportTableData("IPPOOL") = False Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Upgrade of IPPOOL failed"
          End If

          ' Upgrade Monitor Address Book
          If doUpgrade AndAlso ImportAddressBook(OldDBVersion) = False Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Upgrade of ADDRESSBOOK failed"
          End If

          ' Upgrade Ignore List
          If doUpgrade AndAlso ImportIgnoreList(OldDBVersion) = False Then
            doUpgrade = False
            errMsg = "UpgradeDatabase : Upgrade of IGNORELIST failed"
          End If

          ' Close databases
          CloseConnections()

          ' Overwrite old database with working copy
          If doUpgrade Then
            ' Reached only after CloseConnections has released both files; the copy replaces the
            ' old database with the upgraded working file.
            If modUtility.CopyFile(tempPath, OldDBPath) = True Then
              Success = True
            Else
              errMsg = "UpgradeDatabase : Unable to overwrite current database"
            End If
          End If
        End If
      End If

      ' Output message if error occured
      If Len(errMsg) > 0 Then
        ' At most one message is logged, for whichever check failed first.
        modVIP102.ErrorLog.WriteMessage(errMsg)
      End If

      Return Success

    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Return False

    Finally
      ' Close connection & data file if open
      CloseConnections()
      ' The temporary default copy is removed whether or not the upgrade succeeded.
      Try
        If Len(tempPath) > 0 Then
          modUtility.RemoveFile(tempPath)
        End If
      Catch ex As Exception
        modVIP102.ErrorLog.WriteException(ex)
      End Try
    End Try

  End Function

  ''' <summary>
  ''' Appends every row of TableName from the source connection to the same table on the
  ''' destination, and returns False if any step throws. Rows already in the destination are not
  ''' loaded, so they stay, and a key clash with them surfaces as an exception from Update. An empty
  ''' source table writes nothing and still returns True.
  ''' </summary>
  Private Function ImportTableData(ByVal TableName As String) As Boolean
    Dim SQLString As String
    Dim keyTextReturn As String
    Dim keyTextInsert As String
    Dim oleDAReturn As OleDbDataAdapter
    Dim oleDAInsert As OleDbDataAdapter
    Dim oleCB As OleDbCommandBuilder ' object to append new record
    Dim rowRcrd As DataRow ' new record row to be added
    Dim dataSet As DataSet ' in-memory tables
    Dim Success As Boolean
    Dim RecordCount As Integer
    Dim RecNdx As Integer

    Try
      keyTextReturn = "TableOld"
      keyTextInsert = "TableNew"

      ' Fill old table in the dataset with records from table for the current list selection
      SQLString = "SELECT * FROM " & TableName
      dataSet = New DataSet
      oleDAReturn = New OleDbDataAdapter(SQLString, dbConnOld)
      oleDAReturn.Fill(dataSet, keyTextReturn)

      RecordCount = dataSet.Tables(keyTextReturn).Rows.Count
      If RecordCount > 0 Then
        ' Add schema details for table
        oleDAInsert = New OleDbDataAdapter(SQLString, dbConnNew)
        ' FillSchema gives the destination's columns and keys without its rows. Every row added
        ' below is therefore in the Added state, and Update issues only INSERT statements.
        oleDAInsert.FillSchema(dataSet, SchemaType.Mapped, keyTextInsert)

        For RecNdx = 0 To RecordCount - 1
          rowRcrd = dataSet.Tables(keyTextInsert).NewRow()
          ' ItemArray copies values by column position, not by name. Tables with a different
          ' column count make this assignment throw, which ends the method with False.
          rowRcrd.ItemArray = dataSet.Tables(keyTextReturn).Rows(RecNdx).ItemArray
          dataSet.Tables(keyTextInsert).Rows.Add(rowRcrd)
        Next

        ' Write new record
        oleCB = New OleDbCommandBuilder(oleDAInsert)
        oleDAInsert.InsertCommand = oleCB.GetInsertCommand()
        oleDAInsert.Update(dataSet, keyTextInsert)

        oleCB.Dispose()
        oleDAInsert.Dispose()

        oleCB = Nothing
        oleDAInsert = Nothing
      End If

      oleDAReturn.Dispose()
      dataSet.Dispose()

      oleDAReturn = Nothing
      dataSet = Nothing

      Success = True
    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Success = False
    End Try

    Return Success
  End Function


  ''' <summary>
  ''' For a source below version 3, returns True without reading anything, and the destination keeps
  ''' the default database's address book. From version 3 on, copies six named columns row by row.
  ''' Copying by name lets the destination have extra columns, which keep their defaults.
  ''' </summary>
  Private Function ImportAddressBook(ByVal OldDBVersion As Integer) As Boolean
    Dim sqlString As String
    Dim keyTextReturn As String
    Dim keyTextInsert As String
    Dim oleDAReturn As OleDbDataAdapter
    Dim oleDAInsert As OleDbDataAdapter
    Dim oleCB As OleDbCommandBuilder ' object to append new record
    Dim rowNew As DataRow ' new record row to be added
    Dim rowOld As DataRow ' old record being copied
    Dim dataSet As DataSet ' in-memory tables
    Dim Success As Boolean
    Dim RecordCount As Integer
    Dim RecNdx As Integer
    Dim DoImport As Boolean


    Try

      DoImport = False

      If OldDBVersion < VERS_ADDR_BOOK Then
        DoImport = True
      Else
        keyTextReturn = "AddressBookOld"
        keyTextInsert = "AddressBookNew"

        ' Fill old table in the dataset with records from table for the current list selection
        sqlString = "SELECT * FROM ADDRESSBOOK ORDER BY IDNum"
        dataSet = New DataSet
        oleDAReturn = New OleDbDataAdapter(sqlString, dbConnOld)
        oleDAReturn.Fill(dataSet, keyTextReturn)

        RecordCount = dataSet.Tables(keyTextReturn).Rows.Count
        If RecordCount > 0 Then
          ' Add schema details for table
          oleDAInsert = New OleDbDataAdapter(sqlString, dbConnNew)
          oleDAInsert.FillSchema(dataSet, SchemaType.Mapped, keyTextInsert)

          For RecNdx = 0 To RecordCount - 1
            rowOld = dataSet.Tables(keyTextReturn).Rows(RecNdx)
            rowNew = dataSet.Tables(keyTextInsert).NewRow()
            rowNew.Item("IDNum") = rowOld.Item("IDNum")
            rowNew.Item("Description") = rowOld.Item("Description")
            rowNew.Item("Host") = rowOld.Item("Host")
            rowNew.Item("RemotePath") = rowOld.Item("RemotePath")
            rowNew.Item("UserName") = rowOld.Item("UserName")
            rowNew.Item("IsDefault") = rowOld.Item("IsDefault")

            dataSet.Tables(keyTextInsert).Rows.Add(rowNew)
          Next

          ' Write new record
          oleCB = New OleDbCommandBuilder(oleDAInsert)
          oleDAInsert.InsertCommand = oleCB.GetInsertCommand()
          oleDAInsert.Update(dataSet, keyTextInsert)

          oleCB.Dispose()
          oleDAInsert.Dispose()

          oleCB = Nothing
          oleDAInsert = Nothing
        End If

        oleDAReturn.Dispose()
        dataSet.Dispose()

        oleDAReturn = Nothing
        dataSet = Nothing

        DoImport = True
      End If

      ' True both when the import is skipped for an older version and when rows were copied; only
      ' an exception gives False.
      Return DoImport

    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Works like ImportAddressBook, but for IGNORELIST: versions below 3 are skipped with True, and
  ''' from version 3 on MacNum and BoxName are copied in MacNum order.
  ''' </summary>
  Private Function ImportIgnoreList(ByVal OldDBVersion As Integer) As Boolean
    Dim strSQL As String
    Dim keyTextReturn As String
    Dim keyTextInsert As String
    Dim oleDAReturn As OleDbDataAdapter
    Dim oleDAInsert As OleDbDataAdapter
    Dim oleCB As OleDbCommandBuilder ' object to append new record
    Dim rowNew As DataRow ' new record row to be added
    Dim rowOld As DataRow ' old record being copied
    Dim dataSet As DataSet ' in-memory tables
    Dim Success As Boolean
    Dim RecordCount As Integer
    Dim RecNdx As Integer
    Dim DoImport As Boolean


    Try

      DoImport = False

      If OldDBVersion < VERS_IGNORE_LIST Then
        DoImport = True

      Else
        keyTextReturn = "IgnoreListOld"
        keyTextInsert = "IgnoreListNew"

        ' Fill old table in the dataset with records for the current list selection
        strSQL = "SELECT * FROM IGNORELIST ORDER BY MacNum"
        dataSet = New DataSet
        oleDAReturn = New OleDbDataAdapter(strSQL, dbConnOld)
        oleDAReturn.Fill(dataSet, keyTextReturn)

        RecordCount = dataSet.Tables(keyTextReturn).Rows.Count
        If RecordCount > 0 Then
          ' Add schema details for table
          oleDAInsert = New OleDbDataAdapter(strSQL, dbConnNew)
          oleDAInsert.FillSchema(dataSet, SchemaType.Mapped, keyTextInsert)

          For RecNdx = 0 To RecordCount - 1
            rowOld = dataSet.Tables(keyTextReturn).Rows(RecNdx)
            rowNew = dataSet.Tables(keyTextInsert).NewRow()
            rowNew.Item("MacNum") = rowOld.Item("MacNum")
            ' BoxName passes through modUtility.FixStringForTool before insertion. A NULL BoxName
            ' makes CStr throw, and the whole import then returns False.
            rowNew.Item("BoxName") = modUtility.FixStringForTool(CStr(rowOld.Item("BoxName")))
            dataSet.Tables(keyTextInsert).Rows.Add(rowNew)
          Next

          ' Write new record
          oleCB = New OleDbCommandBuilder(oleDAInsert)
          oleDAInsert.InsertCommand = oleCB.GetInsertCommand()
          oleDAInsert.Update(dataSet, keyTextInsert)

          oleCB.Dispose()
          oleDAInsert.Dispose()

          oleCB = Nothing
          oleDAInsert = Nothing
        End If

        oleDAReturn.Dispose()
        dataSet.Dispose()

        oleDAReturn = Nothing
        dataSet = Nothing

        DoImport = True
      End If

      Return DoImport

    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Return False
    End Try

  End Function

  ''' <summary>
  ''' NETOPTIONS is handled as a single-row table. Only the first source row is read. Unlike the
  ''' other helpers, the destination's existing rows are loaded, so the first of them is updated in
  ''' place; if none exists, a new row is inserted. An empty source leaves the destination unchanged
  ''' and returns True.
  ''' </summary>
  Private Function ImportNetOptions(ByVal OldDBVersion As Integer) As Boolean
    Dim sqlString As String
    Dim keyTextReturn As String
    Dim keyTextInsert As String
    Dim oleDAReturn As OleDbDataAdapter
    Dim oleDAInsert As OleDbDataAdapter
    Dim oleCB As OleDbCommandBuilder ' object to append new record
    Dim rowNew As DataRow ' new record row to be added
    Dim rowOld As DataRow ' record read from the database
    Dim dataSet As DataSet ' in-memory tables
    Dim Success As Boolean
    Dim RecordCount As Integer
    Dim newRecord As Boolean

    Try
      keyTextReturn = "NetOptionsOld"
      keyTextInsert = "NetOptionsNew"

      ' Fill old table in the dataset with records from table for the current list selection
      sqlString = "SELECT * FROM NETOPTIONS"
      dataSet = New DataSet
      oleDAReturn = New OleDbDataAdapter(sqlString, dbConnOld)
      oleDAReturn.Fill(dataSet, keyTextReturn)

      RecordCount = dataSet.Tables(keyTextReturn).Rows.Count
      If RecordCount > 0 Then
      ' Add schema details for table
      oleDAInsert = New OleDbDataAdapter(sqlString, dbConnNew)
      oleDAInsert.FillSchema(dataSet, SchemaType.Mapped, keyTextInsert)
        ' Loading the existing destination rows after FillSchema puts them in the Unchanged state,
        ' so editing the columns below turns them into UPDATEs rather than INSERTs.
        oleDAInsert.Fill(dataSet, keyTextInsert)

        rowOld = dataSet.Tables(keyTextReturn).Rows(0)
        If dataSet.Tables(keyTextInsert).Rows.Count = 0 Then
          newRecord = True
          rowNew = dataSet.Tables(keyTextInsert).NewRow()
        Else
          rowNew = dataSet.Tables(keyTextInsert).Rows(0)
        End If

        rowNew.Item("NetworkPort") = rowOld.Item("NetworkPort")
        rowNew.Item("ControlAddress") = rowOld.Item("ControlAddress")
        rowNew.Item("TTL") = rowOld.Item("TTL")
        rowNew.Item("MulticastScan") = rowOld.Item("MulticastScan")
        ' MaxThreads is copied from version 3 on. Below that, a new row gets 20 and an existing
        ' row keeps the default database's value. For example, a version 2 source writing over a
        ' default row keeps that row's MaxThreads and FTPMode.
        If OldDBVersion >= VERS_IGNORE_LIST Then
          rowNew.Item("MaxThreads") = rowOld.Item("MaxThreads")
        Else
          If newRecord Then
            rowNew.Item("MaxThreads") = 20
          End If
        End If
        ' FTPMode is copied from version 5 on. Below that, a new row gets 0 and an existing row
        ' keeps its value.
        If OldDBVersion >= VERS_FTP_MODE Then
          rowNew.Item("FTPMode") = rowOld.Item("FTPMode")
        Else
          If newRecord Then
            rowNew.Item("FTPMode") = 0
          End If
        End If

        If newRecord Then
          dataSet.Tables(keyTextInsert).Rows.Add(rowNew)
        End If

        ' Write new record
        oleCB = New OleDbCommandBuilder(oleDAInsert)
        oleDAInsert.InsertCommand = oleCB.GetInsertCommand()
        ' Both commands are set because the single row is either Added (INSERT) or Modified
        ' (UPDATE), depending on whether the destination already had one.
        oleDAInsert.UpdateCommand = oleCB.GetUpdateCommand()

        oleDAInsert.Update(dataSet, keyTextInsert)

        oleCB.Dispose()
        oleDAInsert.Dispose()

        oleCB = Nothing
        oleDAInsert = Nothing
      End If

        oleDAReturn.Dispose()
        dataSet.Dispose()

        oleDAReturn = Nothing
        dataSet = Nothing

        Success = True

    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Success = False
    End Try
    Return Success

  End Function

  ''' <summary>
  ''' Copies every SUBNETS row in SeqNum order, column by column. Source versions below 3 have no
  ''' NetMask or Gateway values, so empty strings are written for those. Returns False if any step
  ''' throws, and True when the source is empty.
  ''' </summary>
  Private Function ImportSubnets(ByVal OldDBVersion As Integer) As Boolean
    Dim sqlString As String
    Dim keyTextReturn As String
    Dim keyTextInsert As String
    Dim oleDAReturn As OleDbDataAdapter
    Dim oleDAInsert As OleDbDataAdapter
    Dim oleCB As OleDbCommandBuilder ' object to append new record
    Dim rowNew As DataRow ' new record row to be added
    Dim rowOld As DataRow ' old record being copied
    Dim dataSet As DataSet ' in-memory tables
    Dim Success As Boolean
    Dim RecordCount As Integer
    Dim RecNdx As Integer

    Try
      keyTextReturn = "SubnetsOld"
      keyTextInsert = "SubnetsNew"

      ' Fill old table in the dataset with records from table for the current list selection
      sqlString = "SELECT * FROM SUBNETS ORDER BY SeqNum"
      dataSet = New DataSet
      oleDAReturn = New OleDbDataAdapter(sqlString, dbConnOld)
      oleDAReturn.Fill(dataSet, keyTextReturn)

      RecordCount = dataSet.Tables(keyTextReturn).Rows.Count
      If RecordCount > 0 Then
      ' Add schema details for table
      oleDAInsert = New OleDbDataAdapter(sqlString, dbConnNew)
      oleDAInsert.FillSchema(dataSet, SchemaType.Mapped, keyTextInsert)

        For RecNdx = 0 To RecordCount - 1
          rowOld = dataSet.Tables(keyTextReturn).Rows(RecNdx)
          rowNew = dataSet.Tables(keyTextInsert).NewRow()
          rowNew.Item("Subnet") = rowOld.Item("Subnet")
          ' Description passes through modUtility.FixStringForTool. A NULL Description makes CStr
          ' throw, which fails the whole import.
          rowNew.Item("Description") = modUtility.FixStringForTool(CStr(rowOld.Item("Description")))
          rowNew.Item("SeqNum") = rowOld.Item("SeqNum")
          If OldDBVersion >= VERS_SUBNET_VALS Then
            rowNew.Item("NetMask") = rowOld.Item("NetMask")
            rowNew.Item("Gateway") = rowOld.Item("Gateway")
          Else
            ' Empty strings rather than NULL are written, so the new columns always hold a string.
            rowNew.Item("NetMask") = ""
            rowNew.Item("Gateway") = ""
          End If

          dataSet.Tables(keyTextInsert).Rows.Add(rowNew)
        Next


        ' Write new record
        oleCB = New OleDbCommandBuilder(oleDAInsert)
        oleDAInsert.InsertCommand = oleCB.GetInsertCommand()
        oleDAInsert.Update(dataSet, keyTextInsert)

        oleCB.Dispose()
        oleDAInsert.Dispose()

        oleCB = Nothing
        oleDAInsert = Nothing
      End If

      oleDAReturn.Dispose()
      dataSet.Dispose()

      oleDAReturn = Nothing
      dataSet = Nothing

      Success = True
    Catch ex As Exception
      modVIP102.ErrorLog.WriteException(ex)
      Success = False
    End Try

    Return Success
  End Function


End Class
