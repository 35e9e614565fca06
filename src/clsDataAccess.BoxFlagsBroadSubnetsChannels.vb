' Reads and writes the BOXES, BROADSUBNETS and CHANNELS tables through OleDb, building each SQL
' statement as a string in which text values pass through FixString and sit inside single quotes.
' Updates run as single commands whose affected-row count usually decides success. Inserts fill a
' DataSet from an empty SELECT and let an OleDbCommandBuilder generate the INSERT. Reads fill a
' DataSet and copy each row into dbBroadSubnet, dbChannel or dbChannelInfo records handed back
' through ByRef arguments. Every method catches its own exceptions, writes them to ErrorLog and
' reports failure as False instead of rethrowing.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VIP102Tool.DataItems

Partial Public Class clsDataAccess
    Implements IDisposable

#Region "BOXES Database Table"


    ''' <summary>
    ''' Stores a box's time zone and reports True only when exactly one BOXES row matched the
    ''' MacNum, so an unknown MacNum or duplicate MacNum rows both give False.
    ''' </summary>
    Public Function SetBoxTimeZone(ByVal MacNum As String, ByVal BoxTimeZone As Integer) As Boolean
        Try
            ' The function result starts as False so that any exception caught below, or a row
            ' count other than 1, leaves the method returning False.
            SetBoxTimeZone = False

            Dim cmdText As String = "UPDATE BOXES SET boxtimezone=" & BoxTimeZone & " WHERE (MacNum='" & FixString(MacNum) & "')"
            Dim cmd As New OleDbCommand(cmdText, dbConn)
            Dim res As Integer = cmd.ExecuteNonQuery()
            If res = 1 Then SetBoxTimeZone = True

            cmd.Dispose()
            cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' The Boolean is concatenated straight into the SQL text, where VB turns it into the word True
    ''' or False, giving for example "UpdateRequired=True WHERE MacNum='...'". Success again means
    ''' exactly one row changed.
    ''' </summary>
    Public Function SetBoxUpdateRequired(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean
        Try
            SetBoxUpdateRequired = False

            Dim cmdText As String = "UPDATE BOXES SET UpdateRequired=" & IsRequired & " WHERE MacNum='" & FixString(MacNum) & "'"
            Dim cmd As OleDbCommand = GetOleDbCommand(cmdText)
            Dim res As Integer = cmd.ExecuteNonQuery()
            If res = 1 Then SetBoxUpdateRequired = True

            cmd.Dispose()
            cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Marks every box with the given IP address for rescan, except boxes whose ScanState is
    ''' StateUnknown or StateIPConflict, which keep their state.
    ''' </summary>
    Public Function SetRescanRequiredByIP(ByVal IPAddr As String) As Boolean
        Try
            SetRescanRequiredByIP = False

            Dim cmdText As String = "UPDATE BOXES SET ScanState=" & ScanStates.StateRescan & " WHERE (IPAddress='" & FixString(IPAddr) & "') AND (ScanState <> " & ScanStates.StateUnknown & ") AND (ScanState <> " & ScanStates.StateIPConflict & ")"
            Dim cmd As New OleDbCommand(cmdText, dbConn)
            ' The affected-row count is not checked here, so an IP address that matches no box
            ' still succeeds if the cleanup call below succeeds.
            Dim res As Integer = cmd.ExecuteNonQuery()

            cmd.Dispose()
            cmd = Nothing

            ' RemoveAllUnloadedBoxData runs after the state change and alone decides the result.
            ' If the UPDATE throws, control goes to the Catch, the cleanup never runs, and the
            ' method returns False.
            If RemoveAllUnloadedBoxData() Then SetRescanRequiredByIP = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Marks one box for rescan by MacNum and then clears that box's stored data through
    ''' RemoveBoxData.
    ''' </summary>
    Public Function SetRescanRequiredByMac(ByVal MacNum As String) As Boolean
        Try
            SetRescanRequiredByMac = False

            Dim cmdText As String = "UPDATE BOXES SET ScanState=" & ScanStates.StateRescan & " WHERE MacNum='" & FixString(MacNum) & "'"
            Dim cmd As New OleDbCommand(cmdText, dbConn)
            Dim res As Integer = cmd.ExecuteNonQuery()

            ' RemoveBoxData is called only when exactly one row was updated. Zero or several
            ' matching rows skip the cleanup and return False.
            If res = 1 Then
                If RemoveBoxData(MacNum) Then SetRescanRequiredByMac = True
            End If

            cmd.Dispose()
            cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Flags every loaded box of the device types selected by BuildDevCondition for RelayGroups as
    ''' needing an update.
    ''' </summary>
    Public Function SetUpdateRequiredForRelayGroups() As Boolean
        Try
            SetUpdateRequiredForRelayGroups = False
            Dim cond As String = BuildDevCondition("DevType", DevConditionTypes.RelayGroups)
            ' An empty condition means no device type applies, so no UPDATE runs and the method
            ' returns False. Otherwise it returns True whatever the number of rows changed,
            ' including zero.
            If cond.Length > 0 Then
                Dim cmdText As String = "UPDATE BOXES SET UpdateRequired=True WHERE (ScanState=" & ScanStates.StateLoaded & ") AND " & cond
                Dim cmd As New OleDbCommand(cmdText, dbConn)
                Dim res As Integer = cmd.ExecuteNonQuery()

                cmd.Dispose()
                cmd = Nothing

                SetUpdateRequiredForRelayGroups = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as the relay-group version, using the StaticCache device condition. Only boxes
    ''' in StateLoaded are flagged.
    ''' </summary>
    Public Function SetUpdateRequiredForStaticCache() As Boolean
        Try
            SetUpdateRequiredForStaticCache = False
            Dim cond As String = BuildDevCondition("DevType", DevConditionTypes.StaticCache)
            If cond.Length > 0 Then
                Dim cmdText As String = "UPDATE BOXES SET UpdateRequired=True WHERE (ScanState=" & ScanStates.StateLoaded & ") AND " & cond
                Dim cmd As New OleDbCommand(cmdText, dbConn)
                Dim res As Integer = cmd.ExecuteNonQuery()

                cmd.Dispose()
                cmd = Nothing

                SetUpdateRequiredForStaticCache = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function
#End Region

#Region "BROADSUBNET Database Table"
    ''' <summary>
    ''' Inserts all given broadcast subnet records in one adapter update. A Nothing or empty array
    ''' counts as success without touching the database.
    ''' </summary>
    Public Function AddBroadSubnets(ByVal BroadRecs() As dbBroadSubnet) As Boolean
        Try
            If BroadRecs Is Nothing Then
                AddBroadSubnets = True
                Exit Function
            End If
            If BroadRecs.Length = 0 Then
                AddBroadSubnets = True
                Exit Function
            End If

            Dim tblname As String = "BROADSUBNETS"
            ' The always-false WHERE returns no rows but gives the adapter the table's columns.
            ' The command builder later needs this SELECT to generate its INSERT.
            Dim cmdText As String = "SELECT * FROM BROADSUBNETS WHERE 1=2"
            Dim da As OleDbDataAdapter = GetOleDbDataAdapter(cmdText)
            Dim ds As New DataSet()
            Dim dr As DataRow

            ' FillSchema loads the column definitions so that NewRow below creates rows with the
            ' real BROADSUBNETS columns and types. Fill then adds no rows.
            da.FillSchema(ds, SchemaType.Source, tblname)
            da.Fill(ds, tblname)

            Dim i As Integer
            For i = 0 To BroadRecs.Length - 1
                With BroadRecs(i)
                    dr = ds.Tables(tblname).NewRow()
                    dr.Item("MacNum") = .MacNum
                    dr.Item("BroadAddr") = .BroadAddr
                    dr.Item("SeqNum") = .SeqNum
                    ' Each new row is in the Added state, so da.Update sends one INSERT per
                    ' record.
                    ds.Tables(tblname).Rows.Add(dr)
                End With
            Next

            Dim odbCB As New OleDbCommandBuilder(da)
            da.InsertCommand = odbCB.GetInsertCommand()
            ' The INSERT comes from the command builder, which derives it from the adapter's
            ' SELECT. AcceptChanges afterwards marks the rows unchanged in the local DataSet only.
            da.Update(ds, tblname)
            ds.AcceptChanges()

            ' Set only after da.Update returns, so a database error during the inserts leaves the
            ' result False.
            AddBroadSubnets = True

            odbCB.Dispose()
            ds.Dispose()
            da.Dispose()

            odbCB = Nothing
            ds = Nothing
            da = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes all broadcast subnets of one box. It returns True even when no rows matched, and
    ''' False only when an exception occurs.
    ''' </summary>
    Public Function DeleteBroadSubnets(ByVal MacNum As String) As Boolean
        Try
            Dim cmdText As String = "DELETE * FROM BROADSUBNETS WHERE MacNum='" & FixString(MacNum) & "'"
            Dim cmd As OleDbCommand = GetOleDbCommand(cmdText)
            Dim res As Integer = cmd.ExecuteNonQuery()
            cmd.Dispose()
            cmd = Nothing
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads one box's broadcast subnets ordered by SeqNum and then BroadAddr. It fills BroadRecs
    ''' and NumRecs and returns True on success, including when there are no rows.
    ''' </summary>
    Public Function GetBroadSubnets(ByRef BroadRecs() As dbBroadSubnet, ByRef NumRecs As Integer, ByVal MacNum As String) As Boolean
        Dim GotData As Boolean
        Dim CurRec As Integer

        Try
            Dim tblname As String = "BROADSUBNETS"
            Dim cmdText As String = "SELECT * FROM BROADSUBNETS WHERE MacNum='" & FixString(MacNum) & "' ORDER BY SeqNum, BroadAddr"
            Dim da As New OleDbDataAdapter(cmdText, dbConn)
            Dim ds As New DataSet()
            Dim dr As DataRow

            da.Fill(ds, tblname)

            NumRecs = ds.Tables(tblname).Rows.Count
            ' An empty result is a success: BroadRecs becomes Nothing and NumRecs 0, so callers
            ' must test NumRecs or Nothing before indexing.
            If NumRecs = 0 Then
                BroadRecs = Nothing
                GotData = True
            Else
                ' The array is sized exactly to the row count. For example, 3 rows give indices 0
                ' to 2.
                ReDim BroadRecs(0 To NumRecs - 1)

                For CurRec = 0 To NumRecs - 1
                    dr = ds.Tables(tblname).Rows(CurRec)

                    BroadRecs(CurRec) = New dbBroadSubnet
                    ' MacNum comes from the argument, not from the row, since the query already
                    ' filtered on it.
                    BroadRecs(CurRec).MacNum = MacNum
                    BroadRecs(CurRec).BroadAddr = dr.Item("BroadAddr")
                    BroadRecs(CurRec).SeqNum = dr.Item("SeqNum")
                Next

                GotData = True
            End If

            ds.Dispose()
            da.Dispose()

            ds = Nothing
            da = Nothing

            Return GotData
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return GotData
        Finally
            ' Runs after the Return and after the Catch. When GotData is still False, an exception
            ' occurred, and the ByRef outputs are reset so the caller never sees a partly filled
            ' array.
            If GotData = False Then
                BroadRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function
#End Region

#Region "CHANNELS Database Table"

    Public Function AddChannels(ByVal ChannelRecs() As dbChannel) As Boolean
        Try
            If ChannelRecs Is Nothing Then
                AddChannels = True
                Exit Function
            End If
            If ChannelRecs.Length = 0 Then
                AddChannels = True
                Exit Function
            End If

            Dim tblname As String = "CHANNELS"
            Dim cmdText As String = "SELECT * FROM CHANNELS WHERE 1=2"
            Dim da As New OleDbDataAdapter(cmdText, dbConn)
            Dim ds As New DataSet()
            Dim dr As DataRow

            da.FillSchema(ds, SchemaType.Source, tblname)
            da.Fill(ds, tblname)

            Dim i As Integer
            For i = 0 To ChannelRecs.Length - 1
                With ChannelRecs(i)
                    dr = ds.Tables(tblname).NewRow()
                    dr.Item("MacNum") = .MacNum
                    dr.Item("Channel") = .Channel
                    dr.Item("dialcode") = .DialCode
                    dr.Item("autodestination") = .AutoDestination
                    dr.Item("cidname") = .CIDName
                    dr.Item("cidnumber") = .CIDNumber
                    dr.Item("codectype") = .CodecType
                    dr.Item("fwdbusy") = .FwdBusy
                    dr.Item("fwdnoanswer") = .FwdNoAnswer
                    dr.Item("numrings") = .NumRings
                    dr.Item("vox") = .VOX
                    dr.Item("recvol") = .RecVol
                    dr.Item("xmtvol") = .XmtVol
                    ds.Tables(tblname).Rows.Add(dr)
                End With
            Next

            Dim odbCB As New OleDbCommandBuilder(da)
            da.InsertCommand = odbCB.GetInsertCommand()
            da.Update(ds, tblname)
            ds.AcceptChanges()

            AddChannels = True

            odbCB.Dispose()
            ds.Dispose()
            da.Dispose()

            odbCB = Nothing
            ds = Nothing
            da = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Loads a single channel of a box. It returns False when no row matches, leaving ChannelRec as
    ''' the caller passed it. If several rows match, only the first is used.
    ''' </summary>
    Public Function GetChannel(ByRef ChannelRec As dbChannel, ByVal MacNum As String, ByVal Channel As Integer) As Boolean
        Dim GotData As Boolean
        Try
            Dim tblname As String = "CHANNELS"
            Dim cmdText As String = "SELECT * FROM CHANNELS WHERE (MacNum='" & FixString(MacNum) & "') AND (Channel=" & Channel & ")"
            Dim da As New OleDbDataAdapter(cmdText, dbConn)
            Dim ds As New DataSet()
            Dim dr As DataRow

            da.Fill(ds, tblname)

            If ds.Tables(tblname).Rows.Count > 0 Then
                dr = ds.Tables(tblname).Rows(0)

                ChannelRec = New dbChannel
                ChannelRec.MacNum = dr.Item("MacNum")
                ' Column names differ in case from the SQL ("channel" against "Channel"). DataRow
                ' lookup by name still finds the column because DataTable column names match
                ' without regard to case when there is no exact match.
                ChannelRec.Channel = dr.Item("channel")
                ChannelRec.DialCode = dr.Item("dialcode")
                ChannelRec.AutoDestination = dr.Item("autodestination")
                ChannelRec.CIDName = dr.Item("cidname")
                ChannelRec.CIDNumber = dr.Item("cidnumber")
                ChannelRec.CodecType = dr.Item("codectype")
                ChannelRec.FwdBusy = dr.Item("fwdbusy")
                ChannelRec.FwdNoAnswer = dr.Item("fwdnoanswer")
                ChannelRec.NumRings = dr.Item("numrings")
                ChannelRec.VOX = dr.Item("vox")
                ChannelRec.RecVol = dr.Item("recvol")
                ChannelRec.XmtVol = dr.Item("xmtvol")

                GotData = True
            End If

            ds.Dispose()
            da.Dispose()

            ds = Nothing
            da = Nothing

            Return GotData
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return GotData
        End Try
    End Function

    ''' <summary>
    ''' Loads channels either for one box, ordered by Channel, or for all boxes when MacNum is
    ''' empty, ordered by DialCode, MacNum and Channel.
    ''' </summary>
    Public Function GetChannels(ByRef ChannelRecs() As dbChannel, ByRef NumRecs As Integer, ByVal MacNum As String) As Boolean
        Dim GotData As Boolean
        Dim CurRec As Integer

        Try
            Dim tblname As String = "CHANNELS"
            Dim cmdText As String = "SELECT * FROM CHANNELS "
            ' MacNum must not be Nothing. Reading Length on Nothing throws, which the Catch logs,
            ' and the Finally then returns empty outputs with False.
            If MacNum.Length > 0 Then
                cmdText = cmdText & "WHERE MacNum='" & FixString(MacNum) & "' ORDER BY Channel"
            Else
                cmdText = cmdText & "ORDER BY DialCode, MacNum, Channel"
            End If

            Dim da As New OleDbDataAdapter(cmdText, dbConn)
            Dim ds As New DataSet()
            Dim dr As DataRow

            da.Fill(ds, tblname)

            NumRecs = ds.Tables(tblname).Rows.Count
            ' As in GetBroadSubnets, no rows means success with ChannelRecs set to Nothing and
            ' NumRecs 0.
            If NumRecs = 0 Then
                ChannelRecs = Nothing
                GotData = True
            Else
                ReDim ChannelRecs(0 To NumRecs - 1)

                For CurRec = 0 To NumRecs - 1
                    dr = ds.Tables(tblname).Rows(CurRec)

                    ChannelRecs(CurRec) = New dbChannel
                    ChannelRecs(CurRec).MacNum = dr.Item("MacNum")
                    ChannelRecs(CurRec).Channel = dr.Item("channel")
                    ChannelRecs(CurRec).DialCode = dr.Item("dialcode")
                    ChannelRecs(CurRec).AutoDestination = dr.Item("autodestination")
                    ChannelRecs(CurRec).CIDName = dr.Item("cidname")
                    ChannelRecs(CurRec).CIDNumber = dr.Item("cidnumber")
                    ChannelRecs(CurRec).CodecType = dr.Item("codectype")
                    ChannelRecs(CurRec).FwdBusy = dr.Item("fwdbusy")
                    ChannelRecs(CurRec).FwdNoAnswer = dr.Item("fwdnoanswer")
                    ChannelRecs(CurRec).NumRings = dr.Item("numrings")
                    ChannelRecs(CurRec).VOX = dr.Item("vox")
                    ChannelRecs(CurRec).RecVol = dr.Item("recvol")
                    ChannelRecs(CurRec).XmtVol = dr.Item("xmtvol")
                Next

                GotData = True
            End If

            ds.Dispose()
            da.Dispose()

            ds = Nothing
            da = Nothing

            Return GotData
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return GotData
        Finally
            If GotData = False Then
                ChannelRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a list of channels for every loaded box, adding box name, device type and a static IP
    ''' taken from the box's NETWORK row.
    ''' </summary>
    Public Function GetChannelsInfo(ByRef ChannelRecs() As dbChannelInfo, ByRef NumRecs As Integer) As Boolean
        Dim GotData As Boolean
        Dim CurRec As Integer

        Try
            Dim tblname As String = "CHANNELS"
            ' Both joins are inner joins, so a channel is left out when its box has no BOXES row
            ' or no NETWORK row, and also when the box is not in StateLoaded. "CHANNELS" is only
            ' the DataSet table name for the joined result.
            Dim cmdText As String = "SELECT B.BoxName, B.DevType, C.MacNum, C.Channel, C.dialcode, C.cidname, C.cidnumber, N.EditDHCP, N.EditIP FROM " & _
                                        "(Channels AS C INNER JOIN BOXES AS B ON C.MacNum=B.MacNum) INNER JOIN NETWORK AS N ON B.MacNum=N.MacNum " & _
                                        "WHERE (B.ScanState=" & ScanStates.StateLoaded & ") ORDER BY B.BoxName, C.MacNum, C.Channel"

            Dim Dummy As Boolean
            Dim DummyIP As String

            Dim da As New OleDbDataAdapter(cmdText, dbConn)
            Dim ds As New DataSet()
            Dim dr As DataRow

            da.Fill(ds, tblname)

            NumRecs = ds.Tables(tblname).Rows.Count
            If NumRecs = 0 Then
                ChannelRecs = Nothing
                GotData = True
            Else
                ReDim ChannelRecs(0 To NumRecs - 1)

                For CurRec = 0 To NumRecs - 1
                    dr = ds.Tables(tblname).Rows(CurRec)

                    ChannelRecs(CurRec) = New dbChannelInfo
                    ChannelRecs(CurRec).MacNum = dr.Item("MacNum")
                    ChannelRecs(CurRec).BoxName = dr.Item("BoxName")
                    ChannelRecs(CurRec).DevType = dr.Item("DevType")
                    ChannelRecs(CurRec).Channel = dr.Item("Channel")
                    ChannelRecs(CurRec).DialCode = dr.Item("dialcode")
                    ChannelRecs(CurRec).CIDName = dr.Item("cidname")
                    ChannelRecs(CurRec).CIDNumber = dr.Item("cidnumber")
                    ChannelRecs(CurRec).StaticIP = "0.0.0.0"

                    Dummy = dr.Item("EditDHCP")
                    DummyIP = dr.Item("EditIP")
                    If (Not Dummy) AndAlso ((Not DummyIP = "0.0.0.0") And (DummyIP.Length > 0)) Then ChannelRecs(CurRec).StaticIP = DummyIP
                Next

                GotData = True
            End If

            ds.Dispose()
            da.Dispose()

            ds = Nothing
            da = Nothing

            Return GotData
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return GotData
        Finally
            If GotData = False Then
                ChannelRecs = Nothing
                NumRecs = 0
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes one channel's settings, but only the columns the device type supports. It returns
    ''' True only when exactly one CHANNELS row matched MacNum and Channel.
    ''' </summary>
    Public Function UpdateChannel(ByVal ChannelRec As dbChannel, ByVal DevType As Integer) As Boolean
        Try
            UpdateChannel = False

            ' dialcode is always written. Each optional column below is appended only when DEVINFO
            ' for this DevType reports the capability, and unsupported columns keep their stored
            ' values. For example, a device with only caller ID gives "SET dialcode='..',
            ' cidname='..', cidnumber='..'".
            Dim cmdText As String = "UPDATE CHANNELS SET dialcode='" & FixString(ChannelRec.DialCode) & "'"
            ' Auto-destination is decided per channel number rather than per device, so some
            ' channels of the same device may skip it.
            If DEVINFO(DevType).ChannelHasAutoDest(ChannelRec.Channel) Then
                cmdText = cmdText & ", autodestination='" & FixString(ChannelRec.AutoDestination) & "'"
            End If
            If DEVINFO(DevType).HasChannelCallFwd Then
                cmdText = cmdText & ", fwdbusy='" & FixString(ChannelRec.FwdBusy) & "', fwdnoanswer='" & FixString(ChannelRec.FwdNoAnswer) & "', numrings=" & ChannelRec.NumRings
            End If
            If DEVINFO(DevType).HasChannelCID Then
                cmdText = cmdText & ", cidname='" & FixString(ChannelRec.CIDName) & "', cidnumber='" & FixString(ChannelRec.CIDNumber) & "'"
            End If
            If DEVINFO(DevType).HasChannelCodec Then
                cmdText = cmdText & ", codectype=" & ChannelRec.CodecType
            End If
            If DEVINFO(DevType).HasChannelInputVol Then
                cmdText = cmdText & ", recvol=" & ChannelRec.RecVol
            End If
            If DEVINFO(DevType).HasChannelOutputVol Then
                cmdText = cmdText & ", xmtvol=" & ChannelRec.XmtVol
            End If
            If DEVINFO(DevType).HasChannelVOX Then
                cmdText = cmdText & ", vox=" & ChannelRec.VOX
            End If

            ' The WHERE clause uses the MacNum and Channel inside ChannelRec, so that record also
            ' identifies the row to change.
            cmdText = cmdText & " WHERE (MacNum='" & FixString(ChannelRec.MacNum) & "') AND (Channel=" & ChannelRec.Channel & ")"
            Dim cmd As New OleDbCommand(cmdText, dbConn)
            Dim res As Integer = cmd.ExecuteNonQuery()
            If res = 1 Then UpdateChannel = True

            cmd.Dispose()
            cmd = Nothing
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Function
#End Region

End Class
