Option Strict On
Option Explicit On 
Imports System
Imports System.Data
Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

#Region " Model Info Functions "

    ''' <summary>
    ''' Fills ModelRecs sorted by Model and returns True even for an empty table. On any error it
    ''' returns False with ModelRecs Nothing and NumRecs 0. With 3 rows, ModelRecs runs 0 to 2 and
    ''' NumRecs is 3.
    ''' </summary>
    Public Function GetAllModelInfo(ByRef ModelRecs() As DataItems.dbModelInfo, ByRef NumRecs As Integer) As Boolean

        Dim dirty As Boolean
        Dim count, i As Integer
        Dim tableAdapter As OleDbDataAdapter
        Dim row As DataRow
        Dim ds As DataSet
        Dim tableName, strSQL As String

        Try
            tableName = "MODELINFO"
            strSQL = "SELECT * FROM MODELINFO ORDER BY Model"
            tableAdapter = New OleDbDataAdapter(strSQL, dbConn)
            ds = New DataSet
            tableAdapter.Fill(ds, tableName)
            count = ds.Tables(tableName).Rows.Count
            ' An empty table is still a success: True, ModelRecs Nothing, NumRecs 0.
            If count = 0 Then
                ModelRecs = Nothing
                dirty = True
            Else
                ReDim ModelRecs(count - 1)
                For i = 0 To count - 1
                    row = ds.Tables(tableName).Rows(i)
                    ModelRecs(i) = New DataItems.dbModelInfo()
                    ' CStr and CInt throw on a DBNull column, so one null field in any row makes
                    ' the whole read fail through the catch.
                    ModelRecs(i).Model = CStr(row("Model"))
                    ModelRecs(i).DevType = CInt(row("DevType"))
                    ModelRecs(i).Channels = CInt(row("Channels"))
                    ModelRecs(i).Inputs = CInt(row("Inputs"))
                    ModelRecs(i).Relays = CInt(row("Relays"))
                Next
                dirty = True
            End If
            ds.Dispose()
            tableAdapter.Dispose()
            ds = Nothing
            tableAdapter = Nothing
            Return dirty
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return dirty
        Finally
            ' Finally runs after either Return, so NumRecs is always set. dirty is False only when
            ' an exception was caught, and then any partly filled array is dropped.
            If Not dirty Then
                ModelRecs = Nothing
                count = 0
            End If
            NumRecs = count
        End Try

    End Function

#End Region

#Region " Network Data Functions "

    ''' <summary>
    ''' Returns True only when exactly one row was inserted. Any error is logged and gives False.
    ''' </summary>
    Public Function AddNetworkData(ByVal NetRec As DataItems.dbNetwork) As Boolean

        ' -- This function adds a Network record to the NETWORK tables in the database.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            bOK = False
            ' Boolean fields are joined into the text as the words True or False, and ports as
            ' plain digits. Only the string fields pass through FixString or EnsureIPData.
            strSQL = "INSERT INTO NETWORK (" & _
              "[MacNum], [OrigDHCP], [FileDHCP], [EditDHCP], [FileIP], [EditIP], [netmask], [gateway], " & _
              "[syslogd], [syslogdip], [v1ctlport], [v1mcast], [v2ctlport], [v2ctlmcast], " & _
              "[v2audioport], [v2audiomcast]" & _
              ") VALUES ('" & FixString(NetRec.MacNum) & _
              "', " & NetRec.OrigDHCP & _
              ", " & NetRec.FileDHCP & _
              ", " & NetRec.EditDHCP & _
              ", '" & EnsureIPData(NetRec.FileIP) & _
              "', '" & EnsureIPData(NetRec.EditIP) & _
              "', '" & EnsureIPData(NetRec.NetMask) & _
              "', '" & EnsureIPData(NetRec.Gateway) & _
              "', " & NetRec.SysLogD & _
              ", '" & EnsureIPData(NetRec.SysLogDIP) & _
              "', " & NetRec.V1CtlPort & _
              ", '" & EnsureIPData(NetRec.V1Mcast) & _
              "', " & NetRec.V2CtlPort & _
              ", '" & EnsureIPData(NetRec.V2CtlMcast) & _
              "', " & NetRec.V2AudioPort & _
              ", '" & EnsureIPData(NetRec.V2AudioMcast) & _
              "')"
            dbCmd = New OleDbCommand(strSQL, dbConn)
            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then bOK = True
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    ''' <summary>
    ''' Returns the rows keyed by MacNum. An empty table gives True with an empty Hashtable, not
    ''' Nothing, unlike the array-based readers.
    ''' </summary>
    Public Function GetAllNetworkData(ByRef NetRecs As Hashtable) As Boolean

        Dim dirty As Boolean
        Dim count, i As Integer
        Dim tableAdapter As OleDbDataAdapter
        Dim row As DataRow
        Dim ds As DataSet
        Dim tableName, strSQL As String
        Dim oneRec As DataItems.dbNetwork
        Dim macnum As String

        Try
            ' Created before the query, so after an error the caller still holds a Hashtable,
            ' possibly holding the rows read before the failure.
            NetRecs = New Hashtable
            tableName = "NETWORK"
            strSQL = "SELECT * FROM NETWORK ORDER BY MacNum"
            tableAdapter = New OleDbDataAdapter(strSQL, dbConn)
            ds = New DataSet
            tableAdapter.Fill(ds, tableName)
            count = ds.Tables(tableName).Rows.Count
            If count = 0 Then
                dirty = True
            Else
                For i = 0 To count - 1
                    row = ds.Tables(tableName).Rows(i)
                    oneRec = New DataItems.dbNetwork()
                    macnum = CStr(row("MacNum"))
                    oneRec.MacNum = macnum
                    oneRec.OrigDHCP = CBool(row("OrigDHCP"))
                    oneRec.FileDHCP = CBool(row("FileDHCP"))
                    oneRec.EditDHCP = CBool(row("EditDHCP"))
                    oneRec.FileIP = CStr(row("FileIP"))
                    oneRec.EditIP = CStr(row("EditIP"))
                    oneRec.NetMask = CStr(row("netmask"))
                    oneRec.Gateway = CStr(row("gateway"))
                    oneRec.SysLogD = CBool(row("syslogd"))
                    oneRec.SysLogDIP = CStr(row("syslogdip"))
                    oneRec.V1CtlPort = CInt(row("v1ctlport"))
                    oneRec.V1Mcast = CStr(row("v1mcast"))
                    oneRec.V2CtlPort = CInt(row("v2ctlport"))
                    oneRec.V2CtlMcast = CStr(row("v2ctlmcast"))
                    oneRec.V2AudioPort = CInt(row("v2audioport"))
                    oneRec.V2AudioMcast = CStr(row("v2audiomcast"))
                    ' Hashtable.Add throws on a repeated key, so a MacNum stored twice makes the
                    ' method return False with only the earlier rows present.
                    NetRecs.Add(macnum, oneRec)
                Next
                dirty = True
            End If
            ds.Dispose()
            tableAdapter.Dispose()
            ds = Nothing
            tableAdapter = Nothing
            Return dirty
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return dirty
        End Try

    End Function

    ''' <summary>
    ''' Uses only the first matching row. When none matches it returns False and leaves NetRec as
    ''' the caller passed it.
    ''' </summary>
    Public Function GetNetworkData(ByRef NetRec As DataItems.dbNetwork, ByVal MacNum As String) As Boolean

        Dim dirty As Boolean
        Dim row As DataRow
        Dim tableAdapter As OleDbDataAdapter
        Dim ds As DataSet
        Dim tableName, strSQL As String

        Try
            tableName = "NETWORK"
            strSQL = "SELECT * FROM NETWORK WHERE (MacNum='" & FixString(MacNum) & "')"
            tableAdapter = New OleDbDataAdapter(strSQL, dbConn)
            ds = New DataSet
            tableAdapter.Fill(ds, tableName)
            If ds.Tables(tableName).Rows.Count > 0 Then
                row = ds.Tables(tableName).Rows(0)
                NetRec = New DataItems.dbNetwork()
                NetRec.MacNum = CStr(row("MacNum"))
                NetRec.OrigDHCP = CBool(row("OrigDHCP"))
                NetRec.FileDHCP = CBool(row("FileDHCP"))
                NetRec.EditDHCP = CBool(row("EditDHCP"))
                NetRec.FileIP = CStr(row("FileIP"))
                NetRec.EditIP = CStr(row("EditIP"))
                NetRec.NetMask = CStr(row("netmask"))
                NetRec.Gateway = CStr(row("gateway"))
                NetRec.SysLogD = CBool(row("syslogd"))
                NetRec.SysLogDIP = CStr(row("syslogdip"))
                NetRec.V1CtlPort = CInt(row("v1ctlport"))
                NetRec.V1Mcast = CStr(row("v1mcast"))
                NetRec.V2CtlPort = CInt(row("v2ctlport"))
                NetRec.V2CtlMcast = CStr(row("v2ctlmcast"))
                NetRec.V2AudioPort = CInt(row("v2audioport"))
                NetRec.V2AudioMcast = CStr(row("v2audiomcast"))
                dirty = True
            End If
            ds.Dispose()
            tableAdapter.Dispose()
            ds = Nothing
            tableAdapter = Nothing
            Return dirty
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return dirty
        End Try

    End Function

    ''' <summary>
    ''' An empty Subnet returns True with NumRecs 0 and NetRecs left untouched. If no subnet
    ''' condition can be built, it returns False with NetRecs Nothing.
    ''' </summary>
    Public Function GetNetworkDataForSubnet(ByRef NetRecs() As DataItems.dbNetwork, ByRef NumRecs As Integer, _
       ByVal Subnet As String) As Boolean
        ' -- Declare local variables   ****** USE NetRecs(), NOT A HASHTABLE!! ********
        Dim dirty As Boolean
        Dim count, i As Integer
        Dim tableAdapter As OleDbDataAdapter
        Dim row As DataRow
        Dim ds As DataSet
        Dim tableName, strSQL, subnetSQL As String

        Try
            ' **********************
            ' -- Retrieve data from NETWORK table but only for "Found" boxes
            '    in specified subnet.
            '    Boxes with only a mac address may appear in other subnets
            '    with their original ip addresses.
            '    Boxes with just IPs may appear with an incorrect IP,
            '    but their MacNum will not be blank.
            ' **********************
            If Subnet.Length = 0 Then
                dirty = True
            Else
                ' The condition tests N.EditIP, the address being set, not FileIP.
                subnetSQL = BuildSubnetIPCondition(Subnet, "N.EditIP")
                If subnetSQL.Length > 0 Then
                    tableName = "NETWORK"
                    ' Only boxes in the Found scan state with a static edited address are
                    ' returned. A DHCP unit has no fixed address to match against the subnet. The
                    ' enum is written into the text as its integer value.
                    strSQL = "SELECT N.* FROM NETWORK AS N INNER JOIN BOXES AS B ON N.MacNum=B.MacNum " & _
                        "WHERE (B.ScanState=" & CStr(CInt(ScanStates.StateLoaded)) & ") AND (N.EditDHCP=False) AND " & _
                        subnetSQL & " ORDER BY N.MacNum"
                    tableAdapter = New OleDbDataAdapter(strSQL, dbConn)
                    ds = New DataSet
                    tableAdapter.Fill(ds, tableName)
                    count = ds.Tables(tableName).Rows.Count
                    ' No match is still a success: True, NetRecs Nothing, NumRecs 0.
                    If count = 0 Then
                        NetRecs = Nothing
                        dirty = True
                    Else
                        ReDim NetRecs(count - 1)
                        For i = 0 To count - 1
                            row = ds.Tables(tableName).Rows(i)
                            NetRecs(i) = New DataItems.dbNetwork()
                            NetRecs(i).MacNum = CStr(row("MacNum"))
                            NetRecs(i).OrigDHCP = CBool(row("OrigDHCP"))
                            NetRecs(i).FileDHCP = CBool(row("FileDHCP"))
                            NetRecs(i).EditDHCP = CBool(row("EditDHCP"))
                            NetRecs(i).FileIP = CStr(row("FileIP"))
                            NetRecs(i).EditIP = CStr(row("EditIP"))
                            NetRecs(i).NetMask = CStr(row("netmask"))
                            NetRecs(i).Gateway = CStr(row("gateway"))
                            NetRecs(i).SysLogD = CBool(row("syslogd"))
                            NetRecs(i).SysLogDIP = CStr(row("syslogdip"))
                            NetRecs(i).V1CtlPort = CInt(row("v1ctlport"))
                            NetRecs(i).V1Mcast = CStr(row("v1mcast"))
                            NetRecs(i).V2CtlPort = CInt(row("v2ctlport"))
                            NetRecs(i).V2CtlMcast = CStr(row("v2ctlmcast"))
                            NetRecs(i).V2AudioPort = CInt(row("v2audioport"))
                            NetRecs(i).V2AudioMcast = CStr(row("v2audiomcast"))
                        Next
                        dirty = True
                    End If
                    ds.Dispose()
                    tableAdapter.Dispose()
                    ds = Nothing
                    tableAdapter = Nothing
                End If
            End If
            Return dirty

        Catch ex As Exception
            ' -- Return failure
            ErrorLog.WriteException(ex)
            Return dirty

        Finally
            ' dirty stays False only after an exception or an empty subnet condition. Any partly
            ' built array is then dropped and NumRecs forced to 0.
            If Not dirty Then
                ' -- No records found, or error occured.
                NetRecs = Nothing
                count = 0
            End If
            NumRecs = count
        End Try

    End Function
    
    ''' <summary>
    ''' FileDHCP and FileIP are read as the unit's settings after its reset. If the box has no
    ''' NETWORK row, nothing changes and True is returned with MustRescan False.
    ''' </summary>
    Public Function RefreshAfterReset(ByVal MacNum As String, ByRef MustRescan As Boolean) As Boolean

        ' -- Declare local variables.
        Dim dbCmd As OleDbCommand
        Dim tableAdapter As OleDbDataAdapter
        Dim row As DataRow
        Dim ds As DataSet
        Dim tableName, strSQL, fixedMacNum, fileIP As String
        Dim IsDHCP, origDHCP As Boolean
        Dim rowsAff As Integer
        Dim bOK As Boolean

        Try
            MustRescan = False
            bOK = True
            ' Escaped once and reused in every statement. RemoveBoxData receives the unescaped
            ' MacNum.
            fixedMacNum = FixString(MacNum)

            ' -- Retrieve the Network record for this box.
            tableName = "NETWORK"
            strSQL = "SELECT * FROM NETWORK WHERE (MacNum='" & fixedMacNum & "')"
            tableAdapter = New OleDbDataAdapter(strSQL, dbConn)
            ds = New DataSet
            tableAdapter.Fill(ds, tableName)

            ' -- Move the network data to the variables 
            If ds.Tables(tableName).Rows.Count > 0 Then
                row = ds.Tables(tableName).Rows(0)
                origDHCP = CBool(row("OrigDHCP"))
                IsDHCP = CBool(row("FileDHCP"))
                fileIP = CStr(row("FileIP"))

                ' A unit that was DHCP and still is needs no change here.
                If IsDHCP Then
                    ' -- Don't need to change the ip address in the BOXES
                    '    table because it doesn't have an address right now.
                    '    However, if it was originally static and now is
                    '    dynamic, we'll need to rescan it.
                    If Not origDHCP Then
                        ' Static to DHCP: the box's address is now unknown, so it is marked Reset.
                        ' Its stored box data is removed only if exactly one BOXES row took the
                        ' new state.
                        strSQL = "UPDATE BOXES SET ScanState=" & CStr(CInt(ScanStates.StateRescan)) & _
                             " WHERE (MacNum='" & fixedMacNum & "')"
                        dbCmd = New OleDbCommand(strSQL, dbConn)
                        rowsAff = dbCmd.ExecuteNonQuery()
                        If rowsAff = 1 Then
                            ' -- The ScanState value was successfully updated.
                            MustRescan = True
                            ' -- If the IP Address has changed we must delete the ModuleData and VIP102Data
                            '    associated with this MacNum
                            If Not RemoveBoxData(MacNum) Then
                                ' MustRescan stays True even when removing the box data fails.
                                ' Only the return value reports the failure.
                                bOK = False
                            End If
                        End If
                    End If
                Else
                    ' -- The IP Address should not have changed.
                    '    Make sure it is properly updated in the BOXES table
                    '    and set the OrigDHCP field to False (if needed)
                    '    so it won't need to be changed again.
                    strSQL = "UPDATE BOXES SET IPAddress='" & FixString(fileIP) & _
                         "' WHERE (MacNum='" & fixedMacNum & "')"
                    dbCmd = New OleDbCommand(strSQL, dbConn)
                    rowsAff = dbCmd.ExecuteNonQuery()
                    ' OrigDHCP is cleared only when the BOXES address update hit exactly one row.
                    ' The row count of the NETWORK update is not checked and never changes the
                    ' result.
                    If rowsAff = 1 Then
                        ' -- Update OrigDHCP to ensure it doesn't change again.
                        strSQL = "UPDATE NETWORK SET OrigDHCP=False" & _
                           " WHERE (MacNum='" & fixedMacNum & "')"
                        dbCmd.Dispose()
                        dbCmd = New OleDbCommand(strSQL, dbConn)
                        rowsAff = dbCmd.ExecuteNonQuery()
                    End If
                End If
            End If

            ds.Dispose()
            tableAdapter.Dispose()
            ds = Nothing
            tableAdapter = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure
            ErrorLog.WriteException(ex)
            ' MustRescan may already be True when an exception gets here.
            Return False
        Finally
            If dbCmd IsNot Nothing Then dbCmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes only the Edit columns and syslog settings. FileDHCP and FileIP keep their old values
    ''' until UpdateNetworkFileData copies the Edit values across.
    ''' </summary>
    Public Function UpdateNetworkBoxData(ByVal NetRec As DataItems.dbNetwork) As Boolean

        ' -- This function updates a Network record in the tables with the
        '    constants that can be changed on specific units from this program.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            ' -- Set the default return value indicating a problem
            '    with updating the Network record.
            bOK = False

            ' -- Update the network data in the tables.
            strSQL = "UPDATE NETWORK SET EditDHCP=" & NetRec.EditDHCP & _
                     ", EditIP='" & EnsureIPData(NetRec.EditIP) & _
                     "', netmask='" & EnsureIPData(NetRec.NetMask) & _
                     "', gateway='" & EnsureIPData(NetRec.Gateway) & _
                     "', syslogd=" & NetRec.SysLogD & _
                     ", syslogdip='" & EnsureIPData(NetRec.SysLogDIP) & _
                     "' WHERE MacNum='" & FixString(NetRec.MacNum) & "'"
            dbCmd = GetOleDbCommand(strSQL)

            ' -- Execute the query
            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then
                ' -- The network data was successfully updated in the database.
                bOK = True
            End If

            ' -- Clean up.
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    Public Function UpdateNetworkFileData(ByVal MacNum As String) As Boolean
        ' -- Updates just the (FILE) network settings for the specifed unit.
        '    Updates just the File DHCP and IP values for this unit.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            ' -- Set the default return value indicating a problem
            '    with updating the Network record.
            bOK = False
            ' Copies the edited DHCP flag and address into the File columns in one statement, for
            ' the one unit only. Returns False if MacNum matches no row.
            strSQL = "UPDATE NETWORK SET FileDHCP=EditDHCP, FileIP=EditIP" & _
                " WHERE MacNum='" & FixString(MacNum) & "'"
            dbCmd = New OleDbCommand(strSQL, dbConn)

            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then
                ' -- The network data was successfully updated in the database.
                bOK = True
            End If

            ' -- Clean up.
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    ''' <summary>
    ''' Writes only the multicast control and audio ports and groups. The DHCP, IP and syslog
    ''' columns are left alone.
    ''' </summary>
    Public Function UpdateNetworkGlobalData(ByVal NetRec As DataItems.dbNetwork) As Boolean

        ' -- This function updates a Network record in the tables with the V2_1 global constants
        ' -- These take effect upon next reset.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            ' -- Set the default return value indicating a problem
            '    with updating the Network record.
            bOK = False
            
            ' -- Create the Update command.
            strSQL = "UPDATE NETWORK SET v1ctlport=" & NetRec.V1CtlPort & _
                     ", v1mcast='" & EnsureIPData(NetRec.V1Mcast) & _
                     "', v2ctlport=" & NetRec.V2CtlPort & _
                     ", v2ctlmcast='" & EnsureIPData(NetRec.V2CtlMcast) & _
                     "', v2audioport=" & NetRec.V2AudioPort & _
                     ", v2audiomcast='" & EnsureIPData(NetRec.V2AudioMcast) & _
                     "' WHERE MacNum='" & FixString(NetRec.MacNum) & "'"
            dbCmd = New OleDbCommand(strSQL, dbConn)

            ' -- Execute the query
            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then
                ' -- The network data was successfully updated in the database.
                bOK = True
            End If

            ' -- Clean up.
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure.
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    ''' <summary>
    ''' Marks the unit static in all three DHCP columns and stores IPAddr as both FileIP and EditIP.
    ''' RefreshAfterReset then takes its static branch for this unit.
    ''' </summary>
    Public Function UpdateNetworkSampleData(ByVal MacNum As String, ByVal IPAddr As String, _
             ByVal NetMask As String, ByVal Gateway As String) As Boolean

        ' -- This function updates a Network record in the tables with data about VIP102 as a
        ' -- sending device.
        ' -- The database file must already be open when this function is called.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            ' -- Set the default return value indicating a problem
            '    with updating the Network record.
            bOK = False
            ' OLE DB binds ? markers by position, not by name. The AddWithValue calls below must
            ' stay in the same order as the markers.
            strSQL = "UPDATE NETWORK SET OrigDHCP=False, FileDHCP=False, EditDHCP=False, FileIP=?" & _
                ", EditIP=?" & _
                ", netmask=?" & _
                ", gateway=?" & _
                " WHERE MacNum='" & FixString(MacNum) & "'"

            dbCmd = New OleDbCommand(strSQL, dbConn)
            ' A Nothing argument is stored as an empty string, so every parameter gets a value.
            dbCmd.Parameters.AddWithValue("@FileIP", If(IPAddr, String.Empty))
            dbCmd.Parameters.AddWithValue("@EditIP", If(IPAddr, String.Empty))
            dbCmd.Parameters.AddWithValue("@netmask", If(NetMask, String.Empty))
            dbCmd.Parameters.AddWithValue("@gateway", If(Gateway, String.Empty))
            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then
                ' -- The network data was successfully updated in the database.
                bOK = True
            End If

            ' -- Clean up.
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    Public Function UpdateNetworkSyslogData(ByVal NetRec As DataItems.dbNetwork) As Boolean

        ' -- This function updates a Network record in the tables with the Syslogd
        '    information.
        Dim dbCmd As OleDbCommand
        Dim rowsAff As Integer
        Dim bOK As Boolean
        Dim strSQL As String

        Try
            ' -- Set the default return value indicating a problem
            '    with updating the Network record.
            bOK = False

            ' -- Create the SYSLOG Update command.
            strSQL = "UPDATE NETWORK SET syslogd=" & NetRec.SysLogD & _
                     ", syslogdip='" & EnsureIPData(NetRec.SysLogDIP) & _
                     "' WHERE MacNum='" & FixString(NetRec.MacNum) & "'"

            ' -- Put together the syslogd information into a SQL Update command.
            dbCmd = GetOleDbCommand(strSQL)

            ' -- Execute the query
            rowsAff = dbCmd.ExecuteNonQuery()
            If rowsAff = 1 Then
                ' -- The network data was successfully updated in the database.
                bOK = True
            End If

            ' -- Clean up.
            dbCmd.Dispose()
            dbCmd = Nothing
            Return bOK

        Catch ex As Exception
            ' -- Return failure.
            ErrorLog.WriteException(ex)
            Return bOK
        End Try

    End Function

    ''' <summary>
    ''' Returns 20 if the read fails, and a DBNull MaxThreads also ends in the catch. An empty
    ''' NETOPTIONS table gives 0, not 20, because CInt(Nothing) is 0.
    ''' </summary>
    Public Function GetMaxThreads() As Integer

        Dim dbCmd As OleDbCommand
        Dim sQuery As String
        Dim returnValue, maxThreads As Integer
        Const defaultValue As Integer = 20

        Try
            maxThreads = defaultValue

            ' -- Create the command SQL to get the record.
            sQuery = "SELECT MaxThreads FROM NETOPTIONS"

            ' Create the command object
            dbCmd = New OleDbCommand(sQuery, dbConn)
            ' ExecuteScalar reads the first column of the first row, so only the first NETOPTIONS
            ' row counts.
            maxThreads = CInt(dbCmd.ExecuteScalar)
            dbCmd.Dispose()
            dbCmd = Nothing
            returnValue = maxThreads

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            returnValue = maxThreads
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Reads only the first NETOPTIONS row. With no row it returns False and leaves NetRec as
    ''' passed.
    ''' </summary>
    Public Function GetNetOptions(ByRef NetRec As DataItems.dbNetOption) As Boolean

        Dim ds As DataSet
        Dim row As DataRow
        Dim adapter As OleDbDataAdapter
        Dim strSQL As String
        Dim tableName As String
        Dim bOk As Boolean

        Try
            tableName = "NETOPTIONS"
            strSQL = "SELECT * FROM NETOPTIONS"
            adapter = New OleDbDataAdapter(strSQL, dbConn)
            ds = New DataSet
            adapter.Fill(ds, tableName)
            If ds.Tables(tableName).Rows.Count > 0 Then
                row = ds.Tables(tableName).Rows(0)
                ' NetRec is replaced before its fields are read. If a later conversion throws, for
                ' example a TTL outside 0 to 255 for CByte, the caller gets False and a partly
                ' filled record.
                NetRec = New DataItems.dbNetOption
                NetRec.NetworkPort = CInt(row("NetworkPort"))
                NetRec.ControlAddress = CStr(row("ControlAddress"))
                NetRec.MulticastScan = CBool(row("MulticastScan"))
                NetRec.TTL = CByte(row("TTL"))
                NetRec.MaxThreads = CInt(row("MaxThreads"))
                NetRec.FTPMode = CInt(row("FTPMode"))
                bOk = True
            End If
            ds.Dispose()
            adapter.Dispose()
            ds = Nothing
            adapter = Nothing
            Return bOk

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return bOk
        End Try

    End Function

#End Region

End Class
