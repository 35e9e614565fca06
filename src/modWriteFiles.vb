' Exports one device's configuration, read through dbAccess, into a set of plain-text files in a
' destination folder, mostly as key=value lines and in a few cases as comma-separated rows.
' WriteAllFiles is the entry point: it reads the device-type flags from DEVINFO and calls each
' per-section writer that applies. Each writer creates its own file and reports success as a
' Boolean, and most of them fetch their records from dbAccess first. The writers share no state
' beyond the FileNames table and the folder path they are given, so a failed section does not stop
' the later ones. SetItemValue is a separate helper that rewrites one key's line inside text
' already in that key=value form.
Imports System.Text.RegularExpressions
Imports VIP102Tool.DataItems

''' <summary>
''' Each writer builds its target as FilePath &amp; FileNames(k), so FilePath must already end with
''' a directory separator; IO.File.CreateText creates the file or overwrites an existing one. On
''' success each writer closes and clears its StreamWriter, so the Finally blocks only close a
''' writer left open by an exception. Exceptions are logged through ErrorLog and turned into a
''' return value rather than rethrown.
''' </summary>
Module modWriteFiles
    '-----------------------------------------------------------------------------
    ' Name:        WriteAllFiles
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    '              DevType - Device Type of VIP102
    '              LastUpdateName - Who performed Last Update on VIP102
    '              LastUpdateTime - When Last Update took place on VIP102
    ' Outputs:     Boolean
    ' Description: Writes out all data for VIP102 to set of files in
    '              specified folder
    '-----------------------------------------------------------------------------
    Public Function WriteAllFiles(ByVal MacNum As String, ByVal FilePath As String, ByVal DevType As Integer, ByVal LastUpdateName As String, ByVal LastUpdateTime As String) As Boolean
        ' bReturn works as an error flag, the inverse of the result: it starts False, any writer
        ' returning False sets it True, and the function returns Not bReturn. Every applicable
        ' writer is still called after an earlier failure, so one bad section leaves the other
        ' files written. Example: if only WriteNetwork fails, all other files are produced but the
        ' call returns False.
        Dim bReturn As Boolean
        Dim bResult As Boolean
        Try
            bReturn = False
            ' Tool data and system data are written for every device type; the tool file gets the
            ' last-update name and time passed in by the caller.
            bResult = WriteToolData(MacNum, FilePath, LastUpdateName, LastUpdateTime)
            If Not bResult Then bReturn = True

            bResult = WriteSystemData(MacNum, FilePath)
            If Not bResult Then bReturn = True

            ' Use848Values selects between two layouts. When it is False, the per-channel,
            ' per-input and per-relay files are written. When it is True, those three are skipped
            ' and Write848File and WriteAdvNetwork produce their files near the end instead. The
            ' flag is read again from DEVINFO(DevType) at each check rather than held in a local.
            If Not DEVINFO(DevType).Use848Values Then
                bResult = WriteChannels(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If Not DEVINFO(DevType).Use848Values Then
                bResult = WriteInputs(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If Not DEVINFO(DevType).Use848Values Then
                bResult = WriteRelays(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            ' Network settings and, further down, comments are written for every device type.
            bResult = WriteNetwork(MacNum, FilePath)
            If Not bResult Then bReturn = True

            ' The group cache, static cache, CID ringing, code translation and relay group
            ' sections are each written only when the matching DEVINFO flag is set for this device
            ' type.
            If DEVINFO(DevType).HasGroupCache Then
                bResult = WriteGroups(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If DEVINFO(DevType).HasStaticCache Then
                bResult = WriteStaticCache(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If DEVINFO(DevType).HasCIDRinging Then
                bResult = WriteCIDRinging(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If DEVINFO(DevType).HasCodeTranslation Then
                bResult = WriteCodeTrans(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            bResult = WriteComments(MacNum, FilePath)
            If Not bResult Then bReturn = True

            If DEVINFO(DevType).HasRelayGroups Then
                bResult = WriteRelayGroups(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If DEVINFO(DevType).Use848Values Then
                bResult = Write848File(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            If DEVINFO(DevType).Use848Values Then
                bResult = WriteAdvNetwork(MacNum, FilePath)
                If Not bResult Then bReturn = True
            End If

            'Return success or error
            WriteAllFiles = Not bReturn
        Catch ex As Exception
            ' The writers catch their own exceptions, so this handler sees failures raised in this
            ' method itself, such as the DEVINFO lookup throwing. The whole export then reports
            ' False, and writers not yet reached are not called.
            ErrorLog.WriteException(ex)
            WriteAllFiles = False
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteToolData
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    '              LastUpdateName - Who performed Last Update on VIP102
    '              LastUpdateTime - When Last Update took place on VIP102
    ' Outputs:     Boolean
    ' Description: Writes out Tool Data values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteToolData(ByVal MacNum As String, ByVal FilePath As String, ByVal LastUpdateName As String, ByVal LastUpdateTime As String) As Boolean
        ' Writes three fixed keys with no database lookup; resetrequired is written as 1 on every
        ' export. Returns True once the file is closed, or logs and returns False when creating or
        ' writing the file throws.
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Try
            sFilename = FilePath & FileNames(1)
            f = IO.File.CreateText(sFilename)
            f.WriteLine("lastupdatename=" & LastUpdateName)
            f.WriteLine("lastupdatetime=" & LastUpdateTime)
            f.WriteLine("resetrequired=1")
            f.Flush()
            f.Close()
            f = Nothing

            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteSystemData
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out System Data values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteSystemData(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' No file is created when GetBox returns False, so any earlier copy of this file stays as
        ' it was and False is returned. Result is set True only after the writer is closed, so an
        ' exception at any earlier step also returns False.
        Dim BoxRecord As dbBox
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(8)
            If dbAccess.GetBox(BoxRecord, MacNum) Then
                f = IO.File.CreateText(sFilename)
                ' The box name, log level, dial code length and time zone are written in this
                ' order from the record GetBox filled in.
                f.WriteLine("boxname=" & BoxRecord.BoxName)
                f.WriteLine("loglevel=" & BoxRecord.LogLevel)
                f.WriteLine("dialcodelength=" & BoxRecord.DialCodeLength)
                f.WriteLine("timezone=" & BoxRecord.BoxTimeZone)
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteSystemData = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteSystemData = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteChannels
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Channel values to text files in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteChannels(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Here Result is an error flag: it is set when a channel record cannot be read, and the
        ' loop carries on with the remaining channels, so one missing record skips only its own
        ' file. A channel count of zero or less writes nothing and returns True.
        Dim Record As dbChannel
        Dim f As IO.StreamWriter
        Dim i As Integer, j As Integer
        Dim sFilename As String
        Dim Result As Boolean
        Dim chans As Integer
        Try
            Result = False
            chans = dbAccess.GetNumChannels(MacNum)
            If chans > 0 Then
                For i = 1 To chans
                    ' File numbers are 1-based while database channel indexes are 0-based.
                    ' FileNames(2) is used as a composite format string with the 1-based number as
                    ' its argument. Example: with three channels, indexes 0, 1 and 2 are written
                    ' to the names formatted with 1, 2 and 3.
                    j = i - 1

                    sFilename = FilePath & String.Format(FileNames(2), i)
                    If Not dbAccess.GetChannel(Record, MacNum, j) Then
                        Result = True
                    Else
                        f = IO.File.CreateText(sFilename)
                        f.WriteLine("dialcode=" & Record.DialCode)
                        f.WriteLine("autodestination=" & Record.AutoDestination)
                        f.WriteLine("cidname=" & Record.CIDName)
                        f.WriteLine("cidnumber=" & Record.CIDNumber)
                        f.WriteLine("codectype=" & Record.CodecType)
                        f.WriteLine("fwdbusy=" & Record.FwdBusy)
                        f.WriteLine("fwdnoanswer=" & Record.FwdNoAnswer)
                        f.WriteLine("numrings=" & Record.NumRings)
                        ' VOX is written as 1 or 0 rather than as the Boolean's text; the 848 and
                        ' advanced network files use ENABLED and DISABLED instead.
                        If Record.VOX Then
                            f.WriteLine("vox=1")
                        Else
                            f.WriteLine("vox=0")
                        End If
                        f.WriteLine("recvol=" & Record.RecVol)
                        f.WriteLine("xmtvol=" & Record.XmtVol)
                        f.Flush()
                        f.Close()
                        f = Nothing
                    End If
                Next
            End If

            ' Not Result turns the error flag into the success value: True when every channel
            ' record was read and written.
            WriteChannels = Not Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteChannels = False
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteInputs
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Input values to text files in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteInputs(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Follows the WriteChannels pattern: inputs 0 to nums-1 are read and written to
        ' FileNames(3) formatted with the 1-based number. A record that cannot be read sets the
        ' error flag and skips that file, and the loop continues. A count of zero writes nothing
        ' and returns True.
        Dim Record As dbInput
        Dim f As IO.StreamWriter
        Dim i As Integer, j As Integer
        Dim sFilename As String
        Dim Result As Boolean
        Dim nums As Integer
        Try
            Result = False
            'Inputs
            nums = dbAccess.GetNumInputs(MacNum)
            If nums > 0 Then
                For i = 1 To nums
                    j = i - 1

                    sFilename = FilePath & String.Format(FileNames(3), i)
                    If Not dbAccess.GetInput(Record, MacNum, j) Then
                        Result = True
                    Else
                        f = IO.File.CreateText(sFilename)
                        ' Each input file holds three lines: the channel the input belongs to, its
                        ' type and its function.
                        f.WriteLine("channel=" & Record.Channel)
                        f.WriteLine("type=" & Record.InputType)
                        f.WriteLine("function=" & Record.InputFunction)
                        f.Flush()
                        f.Close()
                        f = Nothing
                    End If
                Next
            End If

            WriteInputs = Not Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteInputs = False
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteRelays
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Relay values to text files in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteRelays(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Same pattern again for relays, using FileNames(4). Each relay file holds two lines, its
        ' channel and its function, and an unreadable relay record skips only its own file.
        Dim Record As dbRelay
        Dim f As IO.StreamWriter
        Dim i As Integer, j As Integer
        Dim sFilename As String
        Dim Result As Boolean
        Dim nums As Integer
        Try
            Result = False
            'Relays
            nums = dbAccess.GetNumRelays(MacNum)
            If nums > 0 Then
                For i = 1 To nums
                    j = i - 1

                    sFilename = FilePath & String.Format(FileNames(4), i)
                    If Not dbAccess.GetRelay(Record, MacNum, j) Then
                        Result = True
                    Else
                        f = IO.File.CreateText(sFilename)
                        f.WriteLine("channel=" & Record.Channel)
                        f.WriteLine("function=" & Record.RelayFunction)
                        f.Flush()
                        f.Close()
                        f = Nothing
                    End If
                Next
            End If

            WriteRelays = Not Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteRelays = False
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteNetwork
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Network values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteNetwork(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Returns False without creating a file when GetNetworkData fails. The dhcp and ipaddr
        ' keys come from the record's EditDHCP and EditIP fields. The two Boolean settings are
        ' written as 1 or 0, and the address, mask, port and multicast fields are concatenated as
        ' their text form.
        Dim Record As dbNetwork
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(7)
            If dbAccess.GetNetworkData(Record, MacNum) Then
                f = IO.File.CreateText(sFilename)
                If Record.EditDHCP Then
                    f.WriteLine("dhcp=1")
                Else
                    f.WriteLine("dhcp=0")
                End If
                f.WriteLine("ipaddr=" & Record.EditIP)
                f.WriteLine("netmask=" & Record.NetMask)
                f.WriteLine("gateway=" & Record.Gateway)
                If Record.SysLogD Then
                    f.WriteLine("syslogd=1")
                Else
                    f.WriteLine("syslogd=0")
                End If
                f.WriteLine("syslogdip=" & Record.SysLogDIP)
                f.WriteLine("v1ctlport=" & Record.V1CtlPort)
                f.WriteLine("v1mcast=" & Record.V1Mcast)
                f.WriteLine("v2ctlport=" & Record.V2CtlPort)
                f.WriteLine("v2ctlmcast=" & Record.V2CtlMcast)
                f.WriteLine("v2audioport=" & Record.V2AudioPort)
                f.WriteLine("v2audiomcast=" & Record.V2AudioMcast)
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteNetwork = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteNetwork = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteGroups
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Group values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteGroups(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' GetGroupsByBox fills Record and Count for this MacNum. When the query succeeds but Count
        ' is 0, the file is still created empty and True is returned; only a failed query leaves
        ' the file untouched and returns False.
        Dim Record() As dbGroup
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Line As String
        Dim i As Integer
        Dim Count As Integer
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(5)
            If dbAccess.GetGroupsByBox(Record, Count, MacNum) Then
                f = IO.File.CreateText(sFilename)
                If Count > 0 Then
                    For i = 0 To Count - 1
                        ' Each row is GroupID,Priority,GroupData with no header line. Example: ID
                        ' 5, priority 2 and data "abc" give the line "5,2,abc".
                        Line = Record(i).GroupID & ","
                        Line = Line & Record(i).Priority & ","
                        Line = Line & Record(i).GroupData
                        f.WriteLine(Line)
                    Next
                End If
                f.Flush()
                f.Close()
                f = Nothing
                ' Result becomes True only after the file is closed, so an exception while writing
                ' rows returns False; the list writers below share this rule.
                Result = True
            End If

            WriteGroups = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteGroups = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteStaticCache
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Static Cache values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteStaticCache(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Unlike the other list writers, GetAllStaticCache is called without MacNum, so the query
        ' as called here is not narrowed to this device. An empty result produces an empty file
        ' and True.
        Dim Record() As dbStaticCache
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Line As String
        Dim i As Integer
        Dim Count As Integer
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(6)
            If dbAccess.GetAllStaticCache(Record, Count) Then
                f = IO.File.CreateText(sFilename)
                If Count > 0 Then
                    For i = 0 To Count - 1
                        ' Row order is DialCode,IPAddr,Channel,DevType, and a reader of this file
                        ' must use the same column order.
                        Line = Record(i).DialCode & ","
                        Line = Line & Record(i).IPAddr & ","
                        Line = Line & Record(i).Channel & ","
                        Line = Line & Record(i).DevType
                        f.WriteLine(Line)
                    Next
                End If
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteStaticCache = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteStaticCache = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteCIDRinging
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out CID Ringing values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteCIDRinging(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Rows are FromMin,FromMax,Destination, queried for this MacNum. The empty-result and
        ' failure rules match WriteGroups.
        Dim Record() As dbCIDRinging
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Line As String
        Dim i As Integer
        Dim Count As Integer
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(9)
            If dbAccess.GetCIDRingingByBox(Record, Count, MacNum) Then
                f = IO.File.CreateText(sFilename)
                If Count > 0 Then
                    For i = 0 To Count - 1
                        Line = Record(i).FromMin & ","
                        Line = Line & Record(i).FromMax & ","
                        Line = Line & Record(i).Destination
                        f.WriteLine(Line)
                    Next
                End If
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteCIDRinging = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteCIDRinging = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteCodeTrans
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Code Translation values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteCodeTrans(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Rows are DialCode,Destination, one per code translation for this MacNum, with the same
        ' empty-result and failure rules as WriteGroups.
        Dim Record() As dbCodeTrans
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Line As String
        Dim i As Integer
        Dim Count As Integer
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(10)
            If dbAccess.GetCodeTransByBox(Record, Count, MacNum) Then
                f = IO.File.CreateText(sFilename)
                If Count > 0 Then
                    For i = 0 To Count - 1
                        Line = Record(i).DialCode & ","
                        Line = Line & Record(i).Destination
                        f.WriteLine(Line)
                    Next
                End If
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteCodeTrans = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteCodeTrans = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteComments
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Comments to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteComments(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' The stored comment text is written with Write rather than WriteLine, so the file holds
        ' exactly that text with no line ending added. An empty comment yields an empty file and
        ' still returns True.
        Dim Record As dbComments
        Dim f As IO.StreamWriter
        Dim sFilename As String
        Dim Result As Boolean
        Try
            Result = False
            sFilename = FilePath & FileNames(11)
            If dbAccess.GetComments(Record, MacNum) Then
                f = IO.File.CreateText(sFilename)
                f.Write(Record.Comments)
                f.Flush()
                f.Close()
                f = Nothing
                Result = True
            End If

            WriteComments = Result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteComments = Result
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteRelayGroups
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out Relay Group values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteRelayGroups(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Unlike the writers above, this one creates the file before anything is read, so a failed
        ' query still leaves a file behind. The file is empty if GetAllRelayGroups fails, or holds
        ' the lines written so far if a member lookup fails part way. bReturn starts True and is
        ' cleared on either failure. GetAllRelayGroups is not given MacNum.
        Dim Groups() As dbRelayGroup
        Dim Mems() As dbRelayGroupMems
        Dim NumGroups As Integer
        Dim NumMems As Integer
        Dim GrpDial As String
        Dim GrpName As String
        Dim sFilename As String
        Dim i As Integer
        Dim n As Integer
        Dim cnt As Integer
        Dim bReturn As Boolean
        Dim f As IO.StreamWriter = Nothing
        Dim sb As System.Text.StringBuilder

        Try
            bReturn = True
            sFilename = FilePath & FileNames(14)
            f = IO.File.CreateText(sFilename)
            ' 1500 characters is only the builder's starting capacity; a longer line makes it
            ' grow.
            sb = New System.Text.StringBuilder(1500)

            'get groups for box
            If Not dbAccess.GetAllRelayGroups(Groups, NumGroups) Then
                bReturn = False
            ElseIf NumGroups > 0 Then
                For i = 0 To NumGroups - 1
                    ' NumMems is reset for each group so that a group with no members, whose
                    ' members are not fetched, does not reuse the previous group's Mems array and
                    ' count. cnt counts the members written for the current group.
                    NumMems = 0
                    cnt = 0
                    ' Clearing the builder lets one StringBuilder serve every line instead of a
                    ' new one per group.
                    sb.Remove(0, sb.Length)
                    GrpDial = Groups(i).DialCode
                    GrpName = Groups(i).GroupName
                    ' Members are looked up by the group's dial code only when NumMembers is
                    ' positive. A lookup failure leaves the loop through Exit For, so that group
                    ' and every later group get no line.
                    If Groups(i).NumMembers > 0 Then
                        If Not dbAccess.GetRelayGroupMems(Mems, NumMems, GrpDial) Then
                            bReturn = False
                            Exit For
                        End If
                    End If
                    ' A line is the dial code, then the name if there is one, then one
                    ' ",code-relay" entry per member. Example: dial 100, name "Lobby" and members
                    ' 200/1 and 300/2 give "100,Lobby,200-1,300-2". With an empty name the line is
                    ' "100,,200-1,300-2", the extra comma keeping members in the third field
                    ' onward. With no name and no members it is just "100".
                    sb.Append(GrpDial)
                    If GrpName.Length > 0 Then
                        sb.Append(",")
                        sb.Append(GrpName)
                    Else
                        If NumMems > 0 Then sb.Append(",")
                    End If
                    If NumMems > 0 Then
                        For n = 0 To NumMems - 1
                            ' At most 80 members are written per line; any beyond that are left
                            ' out of the file without changing the return value.
                            If cnt >= 80 Then
                                Exit For
                            End If
                            sb.Append(",")
                            sb.Append(Mems(n).DestCode)
                            sb.Append("-")
                            sb.Append(Mems(n).DestRelay)
                            cnt += 1
                        Next n
                    End If
                    ' One line is written per group, including a group with neither a name nor
                    ' members.
                    f.WriteLine(sb.ToString)
                Next i
            End If

            'close the file
            f.Flush()
            f.Close()
            f = Nothing

            'return success or error
            WriteRelayGroups = bReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteRelayGroups = False
        Finally
            If Not f Is Nothing Then
                f.Close()
                f = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        Write848File
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out 848 values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function Write848File(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Builds one file of eight-slot blocks for inputs (sw0 to sw7) and relays (rel0 to rel7),
        ' plus the local dial code and the syslog settings. The file is created first, and each
        ' fetch runs only if the previous ones succeeded. If any fetch fails, the rest of the
        ' content is skipped, the file keeps at most the localDialCode line, and False is
        ' returned.
        Dim txt848 As IO.StreamWriter = Nothing
        Dim File848 As String
        Dim bReturn As Boolean
        Dim ChanData As dbChannel
        Dim Inputs As Hashtable
        Dim Relays As Hashtable
        Dim Syslog As dbSyslog
        Dim InData As dbInput848
        Dim RelData As dbRelay848
        Dim InDef As dbInput848
        Dim RelDef As dbRelay848
        Dim n As Integer
        Dim sb As System.Text.StringBuilder

        Try
            bReturn = True
            File848 = FilePath & FileNames(12)
            txt848 = IO.File.CreateText(File848)
            sb = New System.Text.StringBuilder(50)
            ' InDef and RelDef are freshly constructed records used for any slot missing from the
            ' hashtables, so every block still gets eight lines; their values are whatever a new
            ' dbInput848 or dbRelay848 holds.
            InDef = New dbInput848
            RelDef = New dbRelay848

            'Get Channel 0 data to get local dial code
            If Not dbAccess.GetChannel(ChanData, MacNum, 0) Then
                bReturn = False
            Else
                txt848.WriteLine("localDialCode=" & ChanData.DialCode)
            End If

            'Get Input/Output data
            If bReturn Then
                ' Inputs and Relays are hashtables keyed by slot number. Contains(n) below passes
                ' a boxed Integer, so a slot is found only when its key was stored as an Integer
                ' of the same value.
                If Not dbAccess.GetAllInputs848(Inputs, MacNum) Then bReturn = False
            End If
            If bReturn Then
                If Not dbAccess.GetAllRelays848(Relays, MacNum) Then bReturn = False
            End If

            'Get Syslog data
            If bReturn Then
                If Not dbAccess.GetSyslog(Syslog, MacNum) Then bReturn = False
            End If

            'Write Data to text file
            If bReturn Then

                'dest dial code
                For n = 0 To 7
                    If Inputs.Contains(n) Then
                        InData = DirectCast(Inputs(n), dbInput848)
                    Else
                        InData = InDef
                    End If

                    ' The destination is written as code-relay for a single relay, as the bare
                    ' code when DestGroup is set, and left empty when DestCode is empty. Examples:
                    ' DestCode "200" with DestRelay 3 gives "sw0_destDial=200-3"; the same with
                    ' DestGroup True gives "sw0_destDial=200"; no code gives "sw0_destDial=".
                    sb.Remove(0, sb.Length)
                    sb.Append("sw")
                    sb.Append(n)
                    sb.Append("_destDial=")
                    If InData.DestCode.Length > 0 Then
                        sb.Append(InData.DestCode)
                        If InData.DestGroup = False Then
                            sb.Append("-")
                            sb.Append(InData.DestRelay)
                        End If
                    End If
                    txt848.WriteLine(sb.ToString)
                Next

                'priority
                For n = 0 To 7
                    ' Each setting gets its own pass over slots 0 to 7, so the file holds all
                    ' eight priorities together, then all eight send states, and so on, rather
                    ' than one block per input.
                    If Inputs.Contains(n) Then
                        InData = DirectCast(Inputs(n), dbInput848)
                    Else
                        InData = InDef
                    End If
                    txt848.WriteLine("sw" & n & "_priority=" & InData.Priority)
                Next

                'send on code
                For n = 0 To 7
                    If Inputs.Contains(n) Then
                        InData = DirectCast(Inputs(n), dbInput848)
                    Else
                        InData = InDef
                    End If
                    txt848.WriteLine("sw" & n & "_sendGoNonDefState=" & InData.SendState)
                Next

                'handshake
                For n = 0 To 7
                    If Inputs.Contains(n) Then
                        InData = DirectCast(Inputs(n), dbInput848)
                    Else
                        InData = InDef
                    End If
                    ' Boolean settings in this file use ENABLED and DISABLED instead of the 1 and
                    ' 0 used in the channel and network files.
                    If InData.GroupHandshake Then
                        txt848.WriteLine("sw" & n & "_groupHandshake=" & "ENABLED")
                    Else
                        txt848.WriteLine("sw" & n & "_groupHandshake=" & "DISABLED")
                    End If
                Next

                'def state
                For n = 0 To 7
                    If Relays.Contains(n) Then
                        RelData = DirectCast(Relays(n), dbRelay848)
                    Else
                        RelData = RelDef
                    End If
                    txt848.WriteLine("rel" & n & "_defState=" & RelData.DefState)
                Next

                'follow
                For n = 0 To 7
                    If Relays.Contains(n) Then
                        RelData = DirectCast(Relays(n), dbRelay848)
                    Else
                        RelData = RelDef
                    End If
                    ' A follow code of "OFF" is written alone, and any other code is written as
                    ' code-relay. Example: FollowCode "210" with FollowRelay 2 gives
                    ' "rel0_followRel=210-2".
                    If RelData.FollowCode = "OFF" Then
                        txt848.WriteLine("rel" & n & "_followRel=" & RelData.FollowCode)
                    Else
                        txt848.WriteLine("rel" & n & "_followRel=" & RelData.FollowCode & "-" & RelData.FollowRelay)
                    End If
                Next

                'monitor
                For n = 0 To 7
                    If Relays.Contains(n) Then
                        RelData = DirectCast(Relays(n), dbRelay848)
                    Else
                        RelData = RelDef
                    End If
                    txt848.WriteLine("rel" & n & "_monRemRelInterval=" & RelData.MonitorInterval)
                Next

                'Syslog settings
                txt848.WriteLine("timeToLive=" & Syslog.TTL)
                ' The syslog settings are written once, between the relay blocks and the name
                ' blocks, from the single dbSyslog record fetched above.
                If Syslog.UnicastCtl Then
                    txt848.WriteLine("sysLogUnicastCtl=ENABLED")
                Else
                    txt848.WriteLine("sysLogUnicastCtl=DISABLED")
                End If
                txt848.WriteLine("sysLogUnicastIP=" & Syslog.UnicastIP)
                If Syslog.MulticastCtl Then
                    txt848.WriteLine("sysLogMulticastCtl=ENABLED")
                Else
                    txt848.WriteLine("sysLogMulticastCtl=DISABLED")
                End If
                txt848.WriteLine("sysLogMulticastIP=" & Syslog.MulticastIP)
                txt848.WriteLine("sysLogMulticastPort=" & Syslog.MulticastPort)
                If Syslog.TerminalCtl Then
                    txt848.WriteLine("sysLogTerminalCtl=ENABLED")
                Else
                    txt848.WriteLine("sysLogTerminalCtl=DISABLED")
                End If

                'Name
                For n = 0 To 7
                    ' The name blocks come last: eight input descriptions, then eight relay
                    ' descriptions, with the same default fallback for missing slots.
                    If Inputs.Contains(n) Then
                        InData = DirectCast(Inputs(n), dbInput848)
                    Else
                        InData = InDef
                    End If
                    txt848.WriteLine("sw" & n & "_name=" & InData.Description)
                Next

                'Name
                For n = 0 To 7
                    If Relays.Contains(n) Then
                        RelData = DirectCast(Relays(n), dbRelay848)
                    Else
                        RelData = RelDef
                    End If
                    txt848.WriteLine("rel" & n & "_name=" & RelData.Description)
                Next

            End If

            'close the file
            txt848.Flush()
            ' The file is flushed and closed on both paths, so a failed fetch still leaves a
            ' closed, partly filled file.
            txt848.Close()
            txt848 = Nothing

            'return success or error
            Write848File = bReturn
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Write848File = False
        Finally
            If Not txt848 Is Nothing Then
                txt848.Close()
                txt848 = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        WriteAdvNetwork
    ' Inputs:      MacNum - Mac Number of VIP102
    '              FilePath - Path to destination folder
    ' Outputs:     Boolean
    ' Description: Writes out advanced network values to text file in folder path
    '-----------------------------------------------------------------------------
    Private Function WriteAdvNetwork(ByVal MacNum As String, ByVal FilePath As String) As Boolean
        ' Both fetches happen before the file is created, so a failure of either returns False and
        ' leaves any existing file untouched. Write848File and WriteRelayGroups create their files
        ' first, so they differ here.
        Dim Broads() As dbBroadSubnet
        Dim data As dbAdvNetwork
        Dim numBroads As Integer
        Dim Line As String
        Dim sFilename As String
        Dim i As Integer
        Dim j As Integer
        Dim bResult As Boolean
        Dim fname As IO.StreamWriter = Nothing

        Try
            bResult = True
            sFilename = FilePath & FileNames(13)

            'get advanced network data
            If bResult Then
                If Not dbAccess.GetAdvNetwork(data, MacNum) Then bResult = False
            End If

            'get subnets
            If bResult Then
                If Not dbAccess.GetBroadSubnets(Broads, numBroads, MacNum) Then bResult = False
            End If

            If bResult Then
                'create/open the file
                fname = IO.File.CreateText(sFilename)

                'write network
                fname.WriteLine("sendMultiRelayCtlMethod=" & data.MultiCtlMethod)
                If data.MulticastArps Then
                    fname.WriteLine("sendMulticastArps=ENABLED")
                Else
                    fname.WriteLine("sendMulticastArps=DISABLED")
                End If
                If data.SubnetArps Then
                    fname.WriteLine("sendSubnetArps=ENABLED")
                Else
                    fname.WriteLine("sendSubnetArps=DISABLED")
                End If

                'write subnets
                j = 0
                ' Twenty subnet lines, subnet0 to subnet19, are written whenever the fetches
                ' succeed. The broadcast addresses fill them in order, and the remaining lines end
                ' at "=". Example: with numBroads 2, subnet0 and subnet1 get addresses and subnet2
                ' through subnet19 are empty; any address past the twentieth is not written.
                For i = 0 To 19
                    Line = "subnet" & i & "="
                    If numBroads > 0 Then
                        ' j advances only when an address is written, so it stays equal to i until
                        ' the list runs out.
                        If j <= numBroads - 1 Then
                            Line = Line & Broads(j).BroadAddr
                            j = j + 1
                        End If
                    End If
                    fname.WriteLine(Line)
                Next

                'close the file
                fname.Flush()
                fname.Close()
                fname = Nothing
            End If

            'return success or error
            WriteAdvNetwork = bResult
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteAdvNetwork = False
        Finally
            If Not fname Is Nothing Then
                fname.Close()
                fname = Nothing
            End If
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name:        SetItemValue
    ' Inputs:      FileText - Text from the file being updated
    '              KeyName - Name of Key to change value for
    '              KeyValue - Value to change Key to
    ' Outputs:     String
    ' Description: Writes the New Key Value line into the FileText
    '-----------------------------------------------------------------------------
    Private Function SetItemValue(ByVal FileText As String, ByVal KeyName As String, ByVal KeyValue As String) As String
        ' Rewrites every line of FileText whose key matches KeyName, ignoring case, to
        ' KeyName=KeyValue followed by CRLF, and leaves the other lines as they are. An empty
        ' KeyName returns the text unchanged.
        Dim s As String
        Dim r As Regex
        Dim ReadText As String

        Try
            If KeyName = "" Then
                ReadText = FileText
            Else
                ' The pattern needs a word boundary before the key, so "myloglevel=" does not
                ' match "loglevel". It also needs a CRLF at the end of the line, so an LF-only
                ' line or a last line with no ending stays as it was. Example:
                ' "LogLevel=2\r\ntimezone=5\r\n" with KeyName "loglevel" and KeyValue "4" becomes
                ' "loglevel=4\r\ntimezone=5\r\n", the key taking KeyName's casing. KeyName goes
                ' into the pattern as given, so it is read as regex syntax.
                r = New Regex("\b" & KeyName & "=(?<datavalue>[^\r\n]*)\r\n", RegexOptions.IgnoreCase)
                s = KeyName & "=" & KeyValue & vbCrLf
                ReadText = r.Replace(FileText, s)
            End If

            SetItemValue = ReadText
        Catch ex As Exception
            ' If building or running the regex throws, the error is logged and the original text
            ' is returned, so callers get unchanged text rather than an exception.
            ErrorLog.WriteException(ex)
            SetItemValue = FileText
        End Try
    End Function

End Module
