Imports System.Data.OleDb

Partial Public Class clsDataAccess
    Implements IDisposable

    'data connection

    #Region "INPUTS Table"
    ''' <summary>
    ''' Inserts one INPUTS row per record in a single adapter update. A null or empty array returns
    ''' True without opening any query. Any failure is logged and returns False.
    ''' </summary>
    Public Function AddInputs(ByVal InputRecs() As DataItems.dbInput) As Boolean
        Dim RetVal As Boolean
        Dim Sql, TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim dr As DataRow
        Dim x As Integer
        Dim InputRec As DataItems.dbInput

        Try
            If InputRecs Is Nothing Then
                RetVal = True
                Exit Try
            End If

            If InputRecs.Length = 0 Then
                RetVal = True
                Exit Try
            End If

            TableName = "INPUTS"

            'create data set
            Sql = "SELECT * FROM INPUTS WHERE 1=2"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            ' FillSchema loads the column definitions and key so the command builder can generate
            ' the INSERT from this SELECT.
            da.FillSchema(ds, SchemaType.Mapped, TableName)
            da.Fill(ds, TableName)

            'create data table rows and add them to the table
            For x = 0 To InputRecs.Length - 1
                InputRec = InputRecs(x)
                dr = ds.Tables(TableName).NewRow

                dr("MacNum") = InputRec.MacNum
                dr("InputNum") = InputRec.InputNum
                dr("channel") = InputRec.Channel
                dr("type") = InputRec.InputType
                dr("function") = InputRec.InputFunction

                ds.Tables(TableName).Rows.Add(dr)
            Next

            'command builder will generate the needed insert command
            cb = New OleDbCommandBuilder(da)
            da.InsertCommand = cb.GetInsertCommand

            'try to update the database
            da.Update(ds, TableName)
            ' Marks the inserted rows unchanged, so another Update on this data set would not
            ' insert them a second time.
            ds.AcceptChanges()

            'update successful if we reached this point
            RetVal = True

            'clean up
            cb.Dispose()
            ds.Dispose()
            da.Dispose()
            cb = Nothing
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' Returns True only when a matching row exists. With no match InputRec is left as the caller
    ''' passed it and False is returned. If several rows match, only the first is read.
    ''' </summary>
    Public Function GetInput(ByRef InputRec As DataItems.dbInput, ByVal MacNum As String, ByVal InputNum As Integer) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow

        Try
            TableName = "INPUTS"

            Sql = "SELECT * FROM INPUTS WHERE (MacNum='" & FixString(MacNum) & "') AND (InputNum=" & InputNum & ")"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.Fill(ds, TableName)

            'check for no records
            If ds.Tables(TableName).Rows.Count > 0 Then

                'there should be 1 record
                dr = ds.Tables(TableName).Rows(0)

                InputRec = New DataItems.dbInput
                InputRec.MacNum = dr("MacNum")
                InputRec.InputNum = dr("InputNum")
                InputRec.Channel = dr("channel")
                InputRec.InputType = dr("type")
                InputRec.InputFunction = dr("function")

                RetVal = True
            End If

            'clean up resources
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' Function is always written. Channel and type are written only when DEVINFO(DevType) says the
    ''' device has them, so other device types keep their stored values in those columns.
    ''' </summary>
    Public Function UpdateInput(ByVal InputRec As DataItems.dbInput, ByVal DevType As Integer) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim cmd As OleDbCommand
        Dim RecsAffected As Integer

        Try
            RetVal = False
            Sql = "UPDATE INPUTS SET " & _
                  "function=" & InputRec.InputFunction
            If DEVINFO(DevType).HasInputChannel Then
                Sql = Sql & ", channel=" & InputRec.Channel
            End If
            If DEVINFO(DevType).HasInputType Then
                Sql = Sql & ", type=" & InputRec.InputType
            End If
            Sql = Sql & _
                  " WHERE (MacNum='" & FixString(InputRec.MacNum) & "') AND (InputNum=" & InputRec.InputNum & ")"

            'create a command object and execute the Sql statement to update
            cmd = New OleDbCommand(Sql, Me.dbConn)
            RecsAffected = cmd.ExecuteNonQuery

            'if we affected one record then we are successful
            If RecsAffected = 1 Then RetVal = True

            'clean up resources
            cmd.Dispose()
            cmd = Nothing

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

    End Function
    #End Region 'INPUTS

    #Region "INPUTS848"
    ''' <summary>
    ''' Same pattern as AddInputs for the INPUTS848 columns. Null or empty input returns True.
    ''' </summary>
    Public Function AddInputs848(ByVal InputRecs() As DataItems.dbInput848) As Boolean
        Dim RetVal As Boolean
        Dim Sql, TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim dr As DataRow
        Dim x As Integer
        Dim InputRec As DataItems.dbInput848

        Try
            If InputRecs Is Nothing Then
                RetVal = True
                Exit Try
            End If

            If InputRecs.Length = 0 Then
                RetVal = True
                Exit Try
            End If

            TableName = "INPUTS848"

            'create data set
            Sql = "SELECT * FROM INPUTS848 WHERE 1=2"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.FillSchema(ds, SchemaType.Mapped, TableName)
            da.Fill(ds, TableName)

            'create data table rows and add them to the table
            For x = 0 To InputRecs.Length - 1
                InputRec = InputRecs(x)
                dr = ds.Tables(TableName).NewRow

                dr("MacNum") = InputRec.MacNum
                dr("InputNum") = InputRec.InputNum
                dr("Description") = InputRec.Description
                dr("Priority") = InputRec.Priority
                dr("SendState") = InputRec.SendState
                dr("GroupHandshake") = InputRec.GroupHandshake
                dr("DestCode") = InputRec.DestCode
                dr("DestRelay") = InputRec.DestRelay
                dr("DestGroup") = InputRec.DestGroup

                ds.Tables(TableName).Rows.Add(dr)
            Next

            'command builder will generate the needed insert command
            cb = New OleDbCommandBuilder(da)
            da.InsertCommand = cb.GetInsertCommand

            'try to update the database
            da.Update(ds, TableName)
            ds.AcceptChanges()

            'update successful if we reached this point
            RetVal = True

            'clean up
            cb.Dispose()
            ds.Dispose()
            da.Dispose()
            cb = Nothing
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Fills InputsHT with every INPUTS848 row for one MacNum, keyed by InputNum. No rows gives an
    ''' empty table and True.
    ''' </summary>
    Public Function GetAllInputs848(ByRef InputsHT As Hashtable, ByVal MacNum As String) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim x As Integer
        Dim InputNum As Integer
        Dim DbgInput As DataItems.dbInput848
        Dim InputCount As Integer

        Try
            ' The table is replaced before the query runs, so after a failure the caller still
            ' gets a table, possibly holding only some rows.
            InputsHT = New Hashtable
            TableName = "INPUTS848"

            Sql = "SELECT * FROM INPUTS848 WHERE (MacNum='" & FixString(MacNum) & "') ORDER BY InputNum"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.Fill(ds, TableName)

            'check for no records
            InputCount = ds.Tables(TableName).Rows.Count
            If InputCount = 0 Then
                RetVal = True
            Else
                For x = 0 To InputCount - 1
                    dr = ds.Tables(TableName).Rows(x)

                    DbgInput = New DataItems.dbInput848
                    ' Keys are boxed Integers, so lookups must also use an Integer key. A Long or
                    ' String key with the same value will not match.
                    InputNum = dr("InputNum")
                    DbgInput.MacNum = dr("MacNum")
                    DbgInput.InputNum = InputNum
                    DbgInput.Description = dr("Description")
                    DbgInput.Priority = dr("Priority")
                    DbgInput.SendState = dr("SendState")
                    DbgInput.GroupHandshake = dr("GroupHandshake")
                    DbgInput.DestCode = dr("DestCode")
                    DbgInput.DestRelay = dr("DestRelay")
                    DbgInput.DestGroup = dr("DestGroup")

                    'add the database input record to the hashtable
                    InputsHT.Add(InputNum, DbgInput)
                Next

                RetVal = True
            End If

            'clean up resources
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' As GetInput: False with InputRec untouched when no row matches, and only the first row is
    ''' used.
    ''' </summary>
    Public Function GetInput848(ByRef InputRec As DataItems.dbInput848, ByVal MacNum As String, ByVal InputNum As Integer) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow

        Try
            TableName = "INPUTS848"

            Sql = "SELECT * FROM INPUTS848 WHERE (MacNum='" & FixString(MacNum) & "') AND (InputNum=" & InputNum & ")"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.Fill(ds, TableName)

            'check for no records
            If ds.Tables(TableName).Rows.Count > 0 Then

                'there should be 1 record
                dr = ds.Tables(TableName).Rows(0)

                InputRec = New DataItems.dbInput848
                InputRec.MacNum = dr("MacNum")
                InputRec.InputNum = dr("InputNum")
                InputRec.Description = dr("Description")
                InputRec.Priority = dr("Priority")
                InputRec.SendState = dr("SendState")
                InputRec.GroupHandshake = dr("GroupHandshake")
                InputRec.DestCode = dr("DestCode")
                InputRec.DestRelay = dr("DestRelay")
                InputRec.DestGroup = dr("DestGroup")

                RetVal = True
            End If

            'clean up resources
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns True only when exactly one row matches MacNum and InputNum.
    ''' </summary>
    Public Function UpdateInput848(ByVal InputRec As DataItems.dbInput848) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim cmd As OleDbCommand
        Dim RecsAffected As Integer

        Try
            RetVal = False

            Sql = "UPDATE INPUTS848 SET " & _
                    "Description='" & FixString(InputRec.Description) & "', " & _
                    "Priority='" & FixString(InputRec.Priority) & "', " & _
                    "SendState='" & FixString(InputRec.SendState) & "', " & _
                    "GroupHandshake=" & InputRec.GroupHandshake & ", " & _
                    "DestCode='" & FixString(InputRec.DestCode) & "', " & _
                    "DestRelay=" & InputRec.DestRelay & ", " & _
                    "DestGroup=" & InputRec.DestGroup & _
                    " WHERE (MacNum='" & FixString(InputRec.MacNum) & "') AND (InputNum=" & InputRec.InputNum & ")"

            'create a command object and execute the Sql statement to update
            cmd = New OleDbCommand(Sql, Me.dbConn)
            RecsAffected = cmd.ExecuteNonQuery

            'if we affected one record then we are successful
            If RecsAffected = 1 Then RetVal = True

            'clean up resources
            cmd.Dispose()
            cmd = Nothing

            Return RetVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return RetVal

        End Try

    End Function
    #End Region 'INPUTS848

    #Region "IP POOL table"

    ''' <summary>
    ''' Copies BOXES addresses missing from IPPool into the pool and returns how many were inserted.
    ''' An address is added only if it matches some SUBNETS entry.
    ''' </summary>
    Public Function AddFoundAddressesToPool() As Integer
        Dim RetVal As Integer
        Dim Sql As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim SubnetMask() As String
        Dim SeqNum As String
        Dim cmd As OleDbCommand
        Dim x As Integer
        Dim RecsAffected As Integer
        Dim Subnet, IPAddress, AddToPool() As String
        Dim SubnetNum, NumSubnets, ValidSubnet, NumInsertedIPs, NumIPsToAdd As Integer

        Try
            NumInsertedIPs = 0
            NumIPsToAdd = 0

            'get the box ip addresses that are not yet in the pool
            TableName = "BOXES"
            ' DISTINCT and the NOT IN subquery mean each address is offered once, and only if the
            ' pool does not already have it.
            Sql = "SELECT DISTINCT IPAddress FROM BOXES WHERE IPAddress NOT IN (SELECT IPAddress FROM IPPool)"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.Fill(ds, TableName)

            'create array of ipaddresses to add to the pool
            For Each dr In ds.Tables(TableName).Rows
                IPAddress = dr("IPAddress")

                ' The array grows by one slot per row, so its length always equals NumIPsToAdd.
                ReDim Preserve AddToPool(NumIPsToAdd)
                AddToPool(NumIPsToAdd) = IPAddress
                NumIPsToAdd += 1
            Next

            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

            'if there are ip addresses to add to the pool, build a subnet mask array and build a sequence number for each ip address
            If NumIPsToAdd > 0 Then
                NumSubnets = 0

                'create array of subnet masks
                TableName = "SUBNETS"
                ' Subnets are tried in descending SeqNum order, and the first match is used.
                Sql = "SELECT * FROM SUBNETS ORDER BY SeqNum DESC"
                da = New OleDbDataAdapter(Sql, Me.dbConn)
                ds = New DataSet
                da.Fill(ds, TableName)

                For Each dr In ds.Tables(TableName).Rows
                    Subnet = dr("Subnet")

                    ReDim Preserve SubnetMask(NumSubnets)
                    SubnetMask(NumSubnets) = GetSubnetData(Subnet)
                    NumSubnets += 1
                Next

                ds.Dispose()
                da.Dispose()
                ds = Nothing
                da = Nothing

                'if subnet mask array length is zero then we can not add the ipaddress to the pool
                'if subnet mask array length is > 0 then we can add the ipaddress to the pool
                If NumSubnets > 0 Then

                    'create command object
                    cmd = New OleDbCommand()
                    cmd.Connection = Me.dbConn

                    For x = 0 To NumIPsToAdd - 1
                        ValidSubnet = -1
                        IPAddress = AddToPool(x)

                        'check for a valid subnet; if the ipaddress matches a good subnet then continue
                        'Else ignore this ipaddress --> it has no valid subnet mask in the subnet table
                        For SubnetNum = 0 To NumSubnets - 1
                            ' InStr returns the 1-based position of the GetSubnetData text
                            ' anywhere in the address, or 0. Only a match at position 1 (the
                            ' start of the address) counts.
                            If InStr(1, IPAddress, SubnetMask(SubnetNum)) = 1 Then
                                ValidSubnet = SubnetNum
                                Exit For
                            End If
                        Next

                        If ValidSubnet >= 0 Then
                            SeqNum = BuildIPSeq(IPAddress)

                            'build the sql statement
                            Sql = "INSERT INTO IPPOOL ([IPAddress], [SeqNum]) VALUES ('" & FixString(IPAddress) & "', '" & _
                                  FixString(SeqNum) & "')"

                            'update the command's text
                            cmd.CommandText = Sql

                            'insert the ip address
                            RecsAffected = cmd.ExecuteNonQuery

                            'if we affected one record then we are successful
                            If RecsAffected = 1 Then
                                NumInsertedIPs += 1
                            End If

                        End If
                    Next

                    'clean up resources
                    cmd.Dispose()
                    cmd = Nothing

                End If
            End If

            'clean up resources
            SubnetMask = Nothing
            AddToPool = Nothing
            RetVal = NumInsertedIPs
            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' Rows inserted before the exception stay in the table, and their count is returned.
            Return NumInsertedIPs
        End Try

    End Function

    ''' <summary>
    ''' Adds ip address records to the IP pool.  IP addresses that are already in the pool are skipped.
    ''' </summary>
    ''' <param name="IPRecs">Array of ip address records: ipaddress and sequence number.</param>
    ''' <returns>Boolean value, True or False.</returns>
    Public Function AddIPAddresses(ByVal IPRecs() As DataItems.dbIPPool) As Boolean
        ' Unlike the other Add methods, RetVal stays False on an exception because this Catch does
        ' not return.
        Dim RetVal As Boolean
        Dim Sql, TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim dr As DataRow
        Dim drs() As DataRow
        Dim x As Integer
        Dim IPPoolRec As DataItems.dbIPPool

        Try
            If IPRecs Is Nothing Then
                RetVal = True
                Exit Try
            End If

            If IPRecs.Length = 0 Then
                RetVal = True
                Exit Try
            End If

            TableName = "IPPOOL"

            'create data set
            Sql = "SELECT * FROM IPPOOL"
            da = New OleDbDataAdapter(Sql, Me.dbConn)
            ds = New DataSet
            da.FillSchema(ds, SchemaType.Mapped, TableName)
            da.Fill(ds, TableName)

            'create data table rows and add them to the table
            For x = 0 To IPRecs.Length - 1
                IPPoolRec = IPRecs(x)

                'check for a duplicate ip address before adding a new record
                Sql = "IPAddress='" & IPPoolRec.IPAddr & "'"
                drs = Nothing
                ' Select also sees rows added earlier in this loop, so an address repeated within
                ' IPRecs is inserted only once.
                drs = ds.Tables(TableName).Select(Sql)

                'if drs.Length > 0 then we have an existing ip address; don't add a duplicate record
                If drs.Length = 0 Then
                    dr = ds.Tables(TableName).NewRow
                    dr("IPAddress") = IPPoolRec.IPAddr
                    dr("SeqNum") = IPPoolRec.SeqNum
                    ds.Tables(TableName).Rows.Add(dr)
                End If
            Next

            'command builder will generate the needed insert command
            cb = New OleDbCommandBuilder(da)
            da.InsertCommand = cb.GetInsertCommand

            'try to update the database
            da.Update(ds, TableName)
            ds.AcceptChanges()

            'update successful if we reached this point
            RetVal = True

            'clean up resources
            cb.Dispose()
            ds.Dispose()
            da.Dispose()
            cb = Nothing
            ds = Nothing
            da = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns True whenever the delete runs, including when the pool was already empty. The count
    ''' is not checked.
    ''' </summary>
    Public Function DeleteAllIPAddresses() As Boolean
        Dim Sql As String
        Dim cmd As OleDbCommand
        Dim NumRecs As Integer

        Try
            Sql = "DELETE * FROM IPPOOL"

            'create a command object and execute the Sql statement
            cmd = New OleDbCommand(Sql, Me.dbConn)
            NumRecs = cmd.ExecuteNonQuery

            'clean up
            cmd.Dispose()
            cmd = Nothing

            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    Public Function DeleteAllIPForSubnet(ByVal Subnet As String) As Boolean
        Dim RetVal As Boolean
        Dim Sql As String
        Dim cmd As OleDbCommand
        Dim NumRecs As Integer

        Try
            RetVal = False

            ' An empty subnet deletes nothing and counts as success. A null Subnet throws here and
            ' returns False.
            If Subnet.Length = 0 Then
                RetVal = True
                Exit Try
            End If

            'build the condition to delete subnet records from the ip pool table
            Sql = BuildSubnetIPCondition(Subnet, "IPAddress")
            ' When no condition can be built, nothing is deleted and False is returned. This keeps
            ' a bad subnet from becoming an unfiltered delete of the whole pool.
            If Sql.Length > 0 Then
                Sql = "DELETE * FROM IPPOOL WHERE " & Sql

                'create a command object and execute the Sql statement
                cmd = New OleDbCommand(Sql, Me.dbConn)
                NumRecs = cmd.ExecuteNonQuery

                'clean up
                cmd.Dispose()
                cmd = Nothing

                RetVal = True
            End If

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        End Try

    End Function

    ''' <summary>
    ''' Lists pool addresses on the subnet that are not used by a box or as NETWORK FileIP or
    ''' EditIP, ordered by SeqNum.
    ''' </summary>
    Public Function GetAvailableIPs(ByVal Subnet As String, ByRef IPRecs() As DataItems.dbIPPool, ByRef NumRecs As Integer) As Boolean
        Dim RetVal As Boolean
        Dim SQL As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim x As Integer
        Dim NumIPs As Integer

        Try
            RetVal = False

            ' An empty subnet, or one with no usable condition, returns False with IPRecs Nothing
            ' and NumRecs 0.
            If Subnet.Length > 0 Then

                'build the condition to filter subnet records from the ip pool table
                SQL = BuildSubnetIPCondition(Subnet, "IPAddress")
                If SQL.Length > 0 Then

                    'build the sql statement to retrieve subnet ip addresses from the ip pool table,
                    'exclude ip addresses currently assigned to a box, NETWORK.FileIP, and NETWORK.EditIP
                    SQL = "SELECT * FROM IPPOOL WHERE " & SQL & " AND" & _
                          " (IPAddress NOT IN (SELECT IPAddress FROM BOXES))" & _
                          " AND" & _
                          " (IPAddress NOT IN (SELECT FileIP FROM NETWORK))" & _
                          " AND" & _
                          " (IPADDRESS NOT IN (SELECT EditIP FROM NETWORK))" & _
                          " ORDER BY SeqNum"

                    TableName = "IPPOOL"

                    da = New OleDbDataAdapter(SQL, Me.dbConn)
                    ds = New DataSet
                    da.Fill(ds, TableName)

                    'check for no matching records
                    NumIPs = ds.Tables(TableName).Rows.Count
                    If NumIPs = 0 Then
                        ' No free addresses is still success, but IPRecs is Nothing. Callers must
                        ' check NumRecs before indexing.
                        IPRecs = Nothing
                        RetVal = True
                    Else
                        ReDim IPRecs(NumIPs - 1)

                        'prepare the array of ip address objects
                        For x = 0 To NumIPs - 1
                            dr = ds.Tables(TableName).Rows(x)
                            IPRecs(x) = New DataItems.dbIPPool
                            IPRecs(x).IPAddr = dr("IPAddress")
                            IPRecs(x).SeqNum = dr("SeqNum")
                        Next
                        RetVal = True
                    End If

                    ds.Dispose()
                    da.Dispose()
                    ds = Nothing
                    da = Nothing
                End If
            End If

            Return RetVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        Finally
            ' Finally runs after both Returns. It sets the ByRef NumRecs on every path and clears
            ' IPRecs on failure.
            If RetVal = False Then
                IPRecs = Nothing
                NumIPs = 0
            End If

            NumRecs = NumIPs
        End Try

    End Function

    ''' <summary>
    ''' Returns the whole pool ordered by SeqNum. An empty pool gives True, IPRecs Nothing and
    ''' NumRecs 0.
    ''' </summary>
    Public Function GetIPAddresses(ByRef IPRecs() As DataItems.dbIPPool, ByRef NumRecs As Integer) As Boolean
        Dim RetVal As Boolean
        Dim SQL As String
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim dr As DataRow
        Dim x As Integer
        Dim NumIPs As Integer

        Try
            TableName = "IPPOOL"

            'retrieve all ip address records
            SQL = "SELECT * FROM IPPOOL ORDER BY SeqNum"

            da = New OleDbDataAdapter(SQL, Me.dbConn)
            ds = New DataSet
            da.Fill(ds, TableName)

            'check for no records
            NumIPs = ds.Tables(TableName).Rows.Count
            If NumIPs = 0 Then
                IPRecs = Nothing
                RetVal = True
            Else
                ReDim IPRecs(NumIPs - 1)

                'for x = 0 to number of records -1, add to the array --> prepare the array of ip address objects
                For x = 0 To NumIPs - 1
                    dr = ds.Tables(TableName).Rows(x)
                    IPRecs(x) = New DataItems.dbIPPool
                    IPRecs(x).IPAddr = dr("IPAddress")
                    IPRecs(x).SeqNum = dr("SeqNum")
                Next
                RetVal = True
            End If

            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

            Return RetVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        Finally
            ' Also runs after the Return in Try, so NumRecs always matches what is in IPRecs.
            If RetVal = False Then
                IPRecs = Nothing
                NumIPs = 0
            End If

            NumRecs = NumIPs
        End Try

    End Function

    ''' <summary>
    ''' Get a view of IPs with an optional filter on the IP addresses returned.
    ''' </summary>
    ''' <param name="RetDataView">The IP dataview.</param>
    ''' <param name="Subnet">The filter subnet.</param>
    ''' <returns>Boolean value, True or False.</returns>
    Public Function GetIPViewForGrid(ByRef RetDataView As DataView, ByVal Subnet As String) As Boolean
        ' A null Subnet throws on Length and returns False without setting RetDataView.
        Dim RetVal As Boolean
        Dim TableName As String
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim Sql As String

        Try
            'build the condition to filter subnet records from the ip pool table
            If Subnet.Length > 0 Then
                Sql = BuildSubnetIPCondition(Subnet, "IPAddress")

                If Sql.Length > 0 Then
                    'build the SQL statement
                    Sql = "SELECT * FROM IPPOOL WHERE " & Sql & " ORDER BY SeqNum"
                End If
            End If

            ds = New DataSet
            TableName = "IPPOOL"

            ' Sql is Nothing when Subnet is empty or no condition was built. VB treats Nothing as
            ' equal to "", so this branch also covers those cases.
            If Sql = "" Then
                'all we need are the column names; return no ip rows
                Sql = "SELECT * FROM IPPOOL"
                da = New OleDbDataAdapter(Sql, Me.dbConn)
                ' Only the schema is loaded, so the grid gets its columns and zero rows.
                da.FillSchema(ds, SchemaType.Mapped, TableName)
            Else
                'retrieve the ip address records
                da = New OleDbDataAdapter(Sql, Me.dbConn)
                da.FillSchema(ds, SchemaType.Mapped, TableName)
                da.Fill(ds, TableName)
            End If

            'build the data view for the grid
            RetDataView = New DataView(ds.Tables(TableName))

            'clean up resources
            ds.Dispose()
            da.Dispose()
            ds = Nothing
            da = Nothing

            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    #End Region 'IP POOL

End Class
