' Loads one unit's exported settings files from the folder FilePath and stores their contents in
' the database under MacNum through dbAccess. ReadAllFiles is the entry point: it runs a fixed
' series of private readers, chosen by the DEVINFO flags for DevType, and gathers their results
' into one success value and one NeedsUpdate flag. Key=value files are read whole by
' ReadCompleteFile and queried with GetItemValue. Comma-separated list files are read line by
' line, and valid rows are collected into arrays that grow by one each time. Each reader catches
' and logs its own exceptions, so one bad file does not stop the others.
Option Explicit On
Option Strict On

Module modReadFiles

    ''' <summary>
    ''' Prepended by ReadFactoryInfo to a factory model name that does not already contain it
    ''' anywhere.
    ''' </summary>
    Const MODEL_PREFIX As String = "VIP-"

    ''' <summary>
    ''' Returns True only when every reader that ran reported success. RetVal is inverted: it is a
    ''' failure flag, and any reader returning False sets it, but the remaining readers still run.
    ''' NeedsUpdate comes back True when a reader had to change or drop imported data, or found the
    ''' database holding entries the files no longer list. When Use848Values is set, Read848File and
    ''' ReadAdvNetwork replace the separate channel, input and relay readers.
    ''' </summary>
    Public Function ReadAllFiles(MacNum As String, FilePath As String, DevType As Integer, ReadFactory As Boolean, SetCodeLength As Boolean, ByRef NeedsUpdate As Boolean) As Boolean

        Dim RetVal As Boolean
        Dim RetVal1 As Boolean
        ' Shared by every reader that reports updates and never cleared between calls; once one
        ' reader sets it, it stays True. That is harmless only because NeedsUpdate is sticky in
        ' the same way.
        Dim LocalUpdate As Boolean

        Try

            RetVal = False 'default
            NeedsUpdate = False 'default

            ' Factory info runs first. It passes the channel, input and relay counts to dbAccess,
            ' and the later readers size their loops from dbAccess counts for the same MacNum.
            ' Moving it later could change how many files those readers look for.
            If ReadFactory = True Then
                RetVal1 = ReadFactoryInfo(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            ' Unlike most readers, ReadToolData treats a missing file as success.
            RetVal1 = ReadToolData(MacNum, FilePath)
            If RetVal1 = False Then RetVal = True

            ' ReadSystemData returns False when its file is missing, so a missing system file
            ' makes the whole import report failure.
            RetVal1 = ReadSystemData(MacNum, FilePath, SetCodeLength, DevType, LocalUpdate)
            If RetVal1 = False Then RetVal = True
            If LocalUpdate = True Then NeedsUpdate = True

            ' The three per-item readers run only for devices that do not use the 848 layout. The
            ' same flag, inverted, selects Read848File and ReadAdvNetwork further down.
            If DEVINFO(DevType).Use848Values = False Then
                RetVal1 = ReadChannels(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            If DEVINFO(DevType).Use848Values = False Then
                RetVal1 = ReadInputs(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            If DEVINFO(DevType).Use848Values = False Then
                RetVal1 = ReadRelays(MacNum, FilePath, LocalUpdate)
                If RetVal1 = False Then RetVal = True
                If LocalUpdate = True Then NeedsUpdate = True
            End If

            RetVal1 = ReadNetwork(MacNum, FilePath)
            If RetVal1 = False Then RetVal = True

            ' Groups, static cache, CID ringing, code translation and relay groups each depend on
            ' their own DEVINFO capability flag. A device without that flag never reads the file,
            ' even when it exists.
            If DEVINFO(DevType).HasGroupCache = True Then
                RetVal1 = ReadGroups(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            If DEVINFO(DevType).HasStaticCache = True Then
                RetVal1 = ReadStaticCache(MacNum, FilePath, LocalUpdate)
                If RetVal1 = False Then RetVal = True
                If LocalUpdate = True Then NeedsUpdate = True
            End If

            If DEVINFO(DevType).HasCIDRinging = True Then
                RetVal1 = ReadCIDRinging(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            If DEVINFO(DevType).HasCodeTranslation = True Then
                RetVal1 = ReadCodeTrans(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            ' Comments are read for every device type. ReadComments stores empty text when its
            ' file is absent.
            RetVal1 = ReadComments(MacNum, FilePath)
            If RetVal1 = False Then RetVal = True

            If DEVINFO(DevType).HasRelayGroups = True Then
                RetVal1 = ReadRelayGroups(MacNum, FilePath, LocalUpdate)
                If RetVal1 = False Then RetVal = True
                If LocalUpdate = True Then NeedsUpdate = True
            End If

            ' Read848File takes its own counts from dbAccess, so it depends on the factory info
            ' already stored for MacNum.
            If DEVINFO(DevType).Use848Values = True Then
                RetVal1 = Read848File(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            If DEVINFO(DevType).Use848Values = True Then
                RetVal1 = ReadAdvNetwork(MacNum, FilePath)
                If RetVal1 = False Then RetVal = True
            End If

            ' Converts the failure flag back into a success value.
            Return (Not RetVal)

        Catch ex As Exception
            ' An exception here comes only from this method's own code, such as a DEVINFO lookup,
            ' because every reader catches its own exceptions.
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads channel, input and relay counts plus the model name from the factory file and stores
    ''' them in one SetBoxFactoryInfo call. It returns False when the file cannot be read, because
    ''' RetVal2 keeps its default of False.
    ''' </summary>
    Private Function ReadFactoryInfo(MacNum As String, FilePath As String) As Boolean

        Dim NumChannels As Integer
        Dim NumInputs As Integer
        Dim NumRelays As Integer
        Dim StartFile As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim FactoryModel As String
        Dim RetVal2 As Boolean

        Try

            FileText = ""
            StartFile = FilePath & FileNames(0)
            RetVal = ReadCompleteFile(StartFile, FileText)

            If RetVal = True Then
                ' Val returns 0 for a missing or non-numeric value, so an absent key stores a
                ' count of zero. A count of zero makes ReadChannels, ReadInputs or ReadRelays skip
                ' that kind of item, and makes Read848File report failure.
                NumChannels = CInt(Val(GetItemValue(FileText, "channels")))
                NumInputs = CInt(Val(GetItemValue(FileText, "inputs")))
                NumRelays = CInt(Val(GetItemValue(FileText, "relays")))
                FactoryModel = GetItemValue(FileText, "model")
                ' InStr looks anywhere in the text, not only at the start, so a model that
                ' contains the prefix further along is left unchanged. An empty model is stored as
                ' empty, without the prefix. Example: a model "X10" is stored as MODEL_PREFIX
                ' followed by "X10".
                If Len(FactoryModel) > 0 And InStr(FactoryModel, MODEL_PREFIX) = 0 Then
                    FactoryModel = MODEL_PREFIX & FactoryModel
                End If
                ' The return value is this database call alone. Missing keys do not count as
                ' failures; they are stored as 0 or as empty text.
                RetVal2 = dbAccess.SetBoxFactoryInfo(MacNum, FactoryModel, NumChannels, NumInputs, NumRelays)
            End If

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        End Try

    End Function

    ''' <summary>
    ''' Stores who last updated the unit and when, plus the reset-required flag. The file is
    ''' optional: success is returned when it does not exist.
    ''' </summary>
    Private Function ReadToolData(MacNum As String, FilePath As String) As Boolean

        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal1 As Boolean
        Dim LastUpdateName As String
        Dim LastUpdateTime As String
        Dim ResetRequired As Boolean

        Try

            ReadToolData = False

            FullName = FilePath & FileNames(1)
            ' The existence check runs before ReadCompleteFile on purpose. Otherwise a missing
            ' file would come back as a read failure and be reported as an error.
            If Not System.IO.File.Exists(FullName) Then
                'Use = no file to import in this dir
                ReadToolData = True
                Exit Function
            End If

            FileText = ""
            RetVal = ReadCompleteFile(FullName, FileText)

            If RetVal = True Then

                LastUpdateName = GetItemValue(FileText, "lastupdatename")
                LastUpdateTime = GetItemValue(FileText, "lastupdatetime")
                ' Any non-zero number in the file counts as True; an empty or non-numeric value
                ' counts as False.
                ResetRequired = CBool(Val(GetItemValue(FileText, "resetrequired")))

                ' RetVal is reused here as a failure flag. Both database calls are attempted even
                ' if the first one fails.
                RetVal = False
                RetVal1 = dbAccess.SetBoxLastUpdate(MacNum, LastUpdateName, LastUpdateTime)
                If RetVal1 = False Then RetVal = True
                RetVal1 = dbAccess.SetBoxResetRequired(ResetRequired, MacNum)
                If RetVal1 = False Then RetVal = True
                ' If the file exists but cannot be read, this line is skipped and the function
                ' keeps its initial False.
                ReadToolData = (Not RetVal)
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ReadToolData = False
        End Try

    End Function

    ''' <summary>
    ''' Stores box name, log level, time zone and, optionally, dial code length. NeedsUpdate is only
    ''' ever set to True here, never cleared. The caller relies on that to combine flags from
    ''' several readers.
    ''' </summary>
    Private Function ReadSystemData(MacNum As String, FilePath As String, SetCodeLength As Boolean, DevType As Integer,
                                    ByRef NeedsUpdate As Boolean) As Boolean

        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal1 As Boolean
        Dim CodeLength As Integer
        Dim TimeZone As Integer
        Dim LogLevel As Integer
        Dim BoxName As String

        Try

            FileText = ""
            FullName = FilePath & FileNames(8)
            ' When the file is missing, execution leaves the Try block without reaching a Return,
            ' and the function yields its default value False.
            RetVal = ReadCompleteFile(FullName, FileText)

            If RetVal = True Then
                RetVal = False
                BoxName = FixStringForTool(GetItemValue(FileText, "boxname"))

                ' The 19-character limit applies only to devices that do not use a host name. It
                ' is checked after FixStringForTool, so it counts the converted text. Example: a
                ' 22-character name is cut to its first 19 characters and trimmed, which can make
                ' it shorter still if character 19 is a space. NeedsUpdate is then raised so the
                ' shortened name can be sent back.
                If DEVINFO(DevType).UseHostName = False Then
                    If BoxName.Length > 19 Then
                        BoxName = Trim(Mid(BoxName, 1, 19))
                        NeedsUpdate = True
                    End If
                End If

                LogLevel = CInt(Val(GetItemValue(FileText, "loglevel")))
                ' The dial code length is parsed and saved only when requested. Otherwise the
                ' stored length is left as it is, rather than being overwritten with 0.
                If SetCodeLength = True Then
                    CodeLength = CInt(Val(GetItemValue(FileText, "dialcodelength")))
                End If
                TimeZone = CInt(Val(GetItemValue(FileText, "timezone")))

                RetVal1 = dbAccess.SetBoxName(MacNum, BoxName)
                If RetVal1 = False Then RetVal = True
                ' The database writes are independent: any failure sets the failure flag, but the
                ' remaining setters still run.
                If (SetCodeLength = True) Then
                    RetVal1 = dbAccess.SetBoxDialCodeLength(MacNum, CodeLength)
                    If RetVal1 = False Then RetVal = True
                End If
                RetVal1 = dbAccess.SetBoxLogLevel(MacNum, LogLevel)
                If RetVal1 = False Then RetVal = True
                RetVal1 = dbAccess.SetBoxTimeZone(MacNum, TimeZone)
                If RetVal1 = False Then RetVal = True

                ' The only Return on the success path sits inside the If block.
                Return (Not RetVal)
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads one settings file per channel into an array and saves the whole array with a single
    ''' AddChannels call. The number of files comes from dbAccess.GetNumChannels, so factory info
    ''' must already be stored. A count of zero or less returns True without reading anything.
    ''' </summary>
    Private Function ReadChannels(MacNum As String, FilePath As String) As Boolean

        Dim Channel As Integer
        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal1 As Boolean
        Dim Count As Integer
        Dim ChannelData() As DataItems.dbChannel
        Dim FoundSome As Boolean
        Dim NumChannels As Integer
        Dim RetVal2 As Boolean

        Try

            RetVal2 = False
            NumChannels = dbAccess.GetNumChannels(MacNum)

            If NumChannels > 0 Then
                For Channel = 1 To NumChannels
                    FileText = ""
                    ' FileNames(2) is a format template that takes the 1-based channel number. The
                    ' stored Channel is zero-based.
                    FullName = FilePath & String.Format(FileNames(2), Channel)
                    RetVal = ReadCompleteFile(FullName, FileText)
                    ' A missing or unreadable channel file marks failure but does not stop the
                    ' loop. The channels that were found are still saved. Example: with 3 channels
                    ' and file 2 missing, two entries are saved, with Channel 0 and Channel 2, and
                    ' the function returns False.
                    If RetVal = False Then
                        RetVal2 = True
                    Else
                        If ChannelData Is Nothing Then
                            Count = 0
                        Else
                            Count = ChannelData.Length
                        End If
                        ' The array grows by one per file that was found, so an array position
                        ' need not equal the channel number when files are missing.
                        ReDim Preserve ChannelData(Count)
                        ChannelData(Count) = New DataItems.dbChannel
                        With ChannelData(Count)
                            .MacNum = MacNum
                            .Channel = (Channel - 1)
                            .DialCode = GetItemValue(FileText, "dialcode")
                            .AutoDestination = GetItemValue(FileText, "autodestination")
                            .CIDName = FixStringForTool(GetItemValue(FileText, "cidname"))
                            .CIDNumber = GetItemValue(FileText, "cidnumber")
                            .CodecType = CInt(Val(GetItemValue(FileText, "codectype")))
                            .FwdBusy = GetItemValue(FileText, "fwdbusy")
                            .FwdNoAnswer = GetItemValue(FileText, "fwdnoanswer")
                            .NumRings = CInt(Val(GetItemValue(FileText, "numrings")))
                            .VOX = CBool(Val(GetItemValue(FileText, "vox")))
                            .RecVol = CInt(Val(GetItemValue(FileText, "recvol")))
                            .XmtVol = CInt(Val(GetItemValue(FileText, "xmtvol")))
                        End With
                        FoundSome = True
                    End If
                Next
                ' When no file was found, AddChannels is not called at all, and the result depends
                ' only on the missing-file failures.
                If FoundSome = True Then
                    RetVal1 = dbAccess.AddChannels(ChannelData)
                    If RetVal1 = False Then RetVal2 = True
                End If
            End If

            Return (Not RetVal2)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as ReadChannels, for inputs: the file count comes from dbAccess.GetNumInputs,
    ''' missing files mark failure, and the inputs that were found are saved together with one
    ''' AddInputs call.
    ''' </summary>
    Private Function ReadInputs(MacNum As String, FilePath As String) As Boolean

        Dim InputNum As Integer
        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal1 As Boolean
        Dim Count As Integer
        Dim InputData() As DataItems.dbInput
        Dim FoundSome As Boolean
        Dim NumInputs As Integer
        Dim RetVal2 As Boolean

        Try

            RetVal2 = False
            NumInputs = dbAccess.GetNumInputs(MacNum)

            If NumInputs > 0 Then
                For InputNum = 1 To NumInputs
                    FileText = ""
                    FullName = FilePath & String.Format(FileNames(3), InputNum)
                    RetVal = ReadCompleteFile(FullName, FileText)
                    If RetVal = False Then
                        RetVal2 = True
                    Else
                        If InputData Is Nothing Then
                            Count = 0
                        Else
                            Count = InputData.Length
                        End If
                        ReDim Preserve InputData(Count)
                        InputData(Count) = New DataItems.dbInput
                        With InputData(Count)
                            .MacNum = MacNum
                            ' File names use the 1-based input number, while the stored InputNum
                            ' is zero-based.
                            .InputNum = (InputNum - 1)
                            ' The channel is stored as written in the file, with no range check,
                            ' unlike the relay channel in ReadRelays.
                            .Channel = CInt(Val(GetItemValue(FileText, "channel")))
                            .InputType = CInt(Val(GetItemValue(FileText, "type")))
                            .InputFunction = CInt(Val(GetItemValue(FileText, "function")))
                        End With
                        FoundSome = True
                    End If
                Next
                If FoundSome = True Then
                    RetVal1 = dbAccess.AddInputs(InputData)
                    If RetVal1 = False Then RetVal2 = True
                End If
            End If

            Return (Not RetVal2)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads relay files, counted by dbAccess.GetNumRelays, and saves them with one AddRelays call.
    ''' A relay whose channel points past the unit's channels is reset to channel 0, and NeedsUpdate
    ''' is raised so the correction can be sent back.
    ''' </summary>
    Private Function ReadRelays(MacNum As String, FilePath As String, ByRef NeedsUpdate As Boolean) As Boolean

        Dim RelayNum As Integer
        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal1 As Boolean
        Dim Count As Integer
        Dim RelayData() As DataItems.dbRelay
        Dim FoundSome As Boolean
        Dim NumChannels As Integer
        Dim NumRelays As Integer
        Dim Channel As Integer
        Dim RetVal2 As Boolean

        Try

            RetVal2 = False
            ' Read before the loop so that every relay's channel can be checked against it.
            NumChannels = dbAccess.GetNumChannels(MacNum)
            NumRelays = dbAccess.GetNumRelays(MacNum)

            If NumRelays > 0 Then
                For RelayNum = 1 To NumRelays
                    FileText = ""
                    FullName = FilePath & String.Format(FileNames(4), RelayNum)
                    RetVal = ReadCompleteFile(FullName, FileText)
                    If RetVal = False Then
                        RetVal2 = True
                    Else
                        If RelayData Is Nothing Then
                            Count = 0
                        Else
                            Count = RelayData.Length
                        End If
                        ReDim Preserve RelayData(Count)
                        RelayData(Count) = New DataItems.dbRelay
                        With RelayData(Count)
                            .MacNum = MacNum
                            .RelayNum = (RelayNum - 1)
                            ' Channel numbers in the relay file are zero-based, which is why 1 is
                            ' added before comparing with the channel count.
                            Channel = CInt(Val(GetItemValue(FileText, "channel")))
                            If NumChannels > 0 Then
                                ' Example with NumChannels = 2: a file channel of 2 gives 3 > 2
                                ' and is reset to 0; a channel of 1 gives 2 > 2, which is false,
                                ' and is kept. Channel 0 is never flagged. When the unit reports
                                ' no channels, the check is skipped and any value is kept.
                                If ((Channel + 1) > NumChannels) And (Channel <> 0) Then
                                    Channel = 0
                                    NeedsUpdate = True
                                End If
                            End If
                            .Channel = Channel
                            .RelayFunction = CInt(Val(GetItemValue(FileText, "function")))
                        End With
                        FoundSome = True
                    End If
                Next
                If FoundSome = True Then
                    RetVal1 = dbAccess.AddRelays(RelayData)
                    If RetVal1 = False Then RetVal2 = True
                End If

            End If

            Return (Not RetVal2)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the network file into one dbNetwork record. It returns False when the file cannot be
    ''' read, because RetVal1 is only set by the database call.
    ''' </summary>
    Private Function ReadNetwork(MacNum As String, FilePath As String) As Boolean

        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal2 As Boolean
        Dim NetData As DataItems.dbNetwork
        Dim RetVal1 As Boolean

        Try
            RetVal1 = False
            FileText = ""
            FullName = FilePath & FileNames(7)
            RetVal = ReadCompleteFile(FullName, FileText)

            If RetVal = True Then

                NetData = New DataItems.dbNetwork
                NetData.MacNum = MacNum
                NetData.FileDHCP = CBool(Val(GetItemValue(FileText, "dhcp")))
                ' The DHCP flag and the IP address from the file are also copied into the Orig and
                ' Edit fields, so a freshly imported record starts with no pending edits.
                NetData.OrigDHCP = NetData.FileDHCP
                NetData.EditDHCP = NetData.FileDHCP
                NetData.FileIP = GetItemValue(FileText, "ipaddr")
                NetData.EditIP = NetData.FileIP
                NetData.NetMask = GetItemValue(FileText, "netmask")
                NetData.Gateway = GetItemValue(FileText, "gateway")
                NetData.SysLogD = CBool(Val(GetItemValue(FileText, "syslogd")))
                NetData.SysLogDIP = GetItemValue(FileText, "syslogdip")
                NetData.V1CtlPort = CInt(Val(GetItemValue(FileText, "v1ctlport")))
                NetData.V1Mcast = GetItemValue(FileText, "v1mcast")
                NetData.V2CtlPort = CInt(Val(GetItemValue(FileText, "v2ctlport")))
                NetData.V2CtlMcast = GetItemValue(FileText, "v2ctlmcast")
                NetData.V2AudioPort = CInt(Val(GetItemValue(FileText, "v2audioport")))
                NetData.V2AudioMcast = GetItemValue(FileText, "v2audiomcast")

                ' The return value is this call's result alone; missing keys are stored as 0,
                ' False or empty text.
                RetVal1 = dbAccess.AddNetworkData(NetData)
            End If

            Return RetVal1

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal1
        End Try

    End Function

    ''' <summary>
    ''' Reads a comma-separated group list. Each non-empty line needs a group ID, a priority, and
    ''' data fields from the third field on. Lines with fewer than three fields or a blank ID are
    ''' skipped silently. Valid rows are saved together with one AddGroups call.
    ''' </summary>
    Private Function ReadGroups(MacNum As String, FilePath As String) As Boolean
        Dim FullName As String
        Dim FoundSome As Boolean
        Dim GroupData() As DataItems.dbGroup
        Dim MyFile As System.IO.StreamReader = Nothing
        Dim NextLine As String
        Dim SplitData() As String
        Dim GroupString As String
        Dim Count As Integer
        Dim GroupID As String
        Dim RetVal As Boolean
        Dim RetVal2 As Boolean

        Try
            RetVal2 = False

            FullName = FilePath & FileNames(5)
            ' A missing file leaves RetVal2 False, so the caller counts it as a failure, unlike an
            ' existing file with no valid rows.
            If System.IO.File.Exists(FullName) Then

                MyFile = System.IO.File.OpenText(FullName)

                ' Peek returns -1 at the end of the stream, which ends the loop.
                Do While (MyFile.Peek() <> -1)
                    NextLine = MyFile.ReadLine

                    ' Split on an empty string would still give one empty field; skipping empty
                    ' lines avoids that extra work.
                    If NextLine.Length > 0 Then
                        SplitData = Nothing
                        SplitData = Split(NextLine, ",")

                        If SplitData.Length >= 3 Then

                            GroupID = Trim(SplitData(0))
                            If GroupID.Length > 0 Then

                                ' Everything from field index 2 onward is handed to
                                ' BuildGroupDataFromValues, so the number of trailing fields can
                                ' vary per line.
                                GroupString = BuildGroupDataFromValues(SplitData, 2)

                                If GroupData Is Nothing Then
                                    Count = 0
                                Else
                                    Count = GroupData.Length
                                End If
                                ReDim Preserve GroupData(Count)
                                GroupData(Count) = New DataItems.dbGroup
                                GroupData(Count).MacNum = MacNum
                                GroupData(Count).GroupID = GroupID
                                ' Priority goes through Val, so a non-numeric priority is stored
                                ' as 0. Duplicate group IDs are not filtered here.
                                GroupData(Count).Priority = CInt(Val(SplitData(1)))
                                GroupData(Count).GroupData = GroupString
                                FoundSome = True
                            End If

                        End If

                    End If
                Loop

                ' The reader is closed and cleared before the database call, so the Finally block
                ' closes it only when an exception left it open.
                MyFile.Close()
                MyFile = Nothing

                ' An existing file with no valid rows counts as success and writes nothing.
                If FoundSome = True Then
                    RetVal2 = dbAccess.AddGroups(GroupData)
                Else
                    RetVal2 = True
                End If

            End If

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        Finally
            If MyFile IsNot Nothing Then
                MyFile.Close()
                MyFile = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads a comma-separated static cache list. Each line has a dial code, an IP address, a
    ''' channel and a device type; rows with fewer than four fields, or with a blank dial code or IP
    ''' address, are skipped. The database call decides whether the stored cache differs and may
    ''' raise NeedsUpdate.
    ''' </summary>
    Private Function ReadStaticCache(MacNum As String, FilePath As String, ByRef NeedsUpdate As Boolean) As Boolean

        Dim FullName As String
        Dim FoundSome As Boolean
        Dim StaticData() As DataItems.dbStaticEntry
        Dim MyFile As System.IO.StreamReader = Nothing
        Dim NextLine As String
        Dim SplitData() As String
        Dim Count As Integer
        Dim DialCode As String
        Dim Channel As Integer
        Dim DevType As Integer
        Dim RetVal As Boolean
        Dim RetVal2 As Boolean
        Dim IPAddr As String

        Try

            RetVal2 = False

            FullName = FilePath & FileNames(6)
            If System.IO.File.Exists(FullName) Then

                MyFile = System.IO.File.OpenText(FullName)

                Do While (MyFile.Peek() <> -1)
                    NextLine = MyFile.ReadLine

                    If NextLine.Length > 0 Then
                        SplitData = Nothing
                        SplitData = Split(NextLine, ",")

                        If SplitData.Length >= 4 Then

                            DialCode = Trim(SplitData(0))
                            IPAddr = Trim(SplitData(1))

                            ' The And operator evaluates both sides, which is fine here because
                            ' both operands are plain length tests.
                            If ((DialCode.Length > 0) And (IPAddr.Length > 0)) Then
                                If StaticData Is Nothing Then
                                    Count = 0
                                Else
                                    Count = StaticData.Length
                                End If
                                ReDim Preserve StaticData(Count)
                                StaticData(Count) = New DataItems.dbStaticEntry
                                StaticData(Count).MacNum = MacNum
                                StaticData(Count).DialCode = DialCode
                                StaticData(Count).IPAddr = IPAddr
                                ' The local DevType holds each row's device type. It is unrelated
                                ' to the DevType that ReadAllFiles receives.
                                StaticData(Count).Channel = CInt(Val(SplitData(2)))
                                StaticData(Count).DevType = CInt(Val(SplitData(3)))
                                FoundSome = True
                            End If

                        End If

                    End If
                Loop

                MyFile.Close()
                MyFile = Nothing

                ' A missing file returns False and leaves NeedsUpdate untouched.
                If FoundSome = True Then
                    RetVal2 = dbAccess.AddStaticEntriesForBoxOnLoad(StaticData, NeedsUpdate)
                Else
                    ' The file exists but lists nothing. If the database still holds static cache
                    ' entries, NeedsUpdate is raised so the two can be brought back in line.
                    RetVal2 = True
                    If dbAccess.GetNumStaticCache > 0 Then NeedsUpdate = True
                End If

            End If

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        Finally
            If MyFile IsNot Nothing Then
                MyFile.Close()
                MyFile = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads comma-separated CID ringing ranges, each with a lower bound, an upper bound and a
    ''' destination, and saves them with one AddCIDRinging call. A missing file returns False; an
    ''' existing file with no valid rows returns True.
    ''' </summary>
    Private Function ReadCIDRinging(MacNum As String, FilePath As String) As Boolean

        Dim FullName As String
        Dim FoundSome As Boolean
        Dim RingData() As DataItems.dbCIDRinging
        Dim MyFile As System.IO.StreamReader = Nothing
        Dim NextLine As String
        Dim SplitData() As String
        Dim Count As Integer
        Dim CidMin As String
        Dim CidMax As String
        Dim Dest As String
        Dim RetVal As Boolean
        Dim RetVal2 As Boolean

        Try

            RetVal2 = False

            FullName = FilePath & FileNames(9)
            If System.IO.File.Exists(FullName) Then

                MyFile = System.IO.File.OpenText(FullName)

                Do While (MyFile.Peek() <> -1)
                    NextLine = MyFile.ReadLine

                    If NextLine.Length > 0 Then
                        SplitData = Nothing
                        SplitData = Split(NextLine, ",")

                        ' Extra fields after the third are ignored. All three values must be
                        ' non-empty after trimming.
                        If SplitData.Length >= 3 Then

                            CidMin = Trim(SplitData(0))
                            CidMax = Trim(SplitData(1))
                            Dest = Trim(SplitData(2))

                            ' The bounds are kept as text, so their order is not checked here.
                            If ((CidMin.Length > 0) And (CidMax.Length > 0) And (Dest.Length > 0)) Then
                                If RingData Is Nothing Then
                                    Count = 0
                                Else
                                    Count = RingData.Length
                                End If
                                ReDim Preserve RingData(Count)
                                RingData(Count) = New DataItems.dbCIDRinging
                                RingData(Count).MacNum = MacNum
                                RingData(Count).FromMin = CidMin
                                RingData(Count).FromMax = CidMax
                                RingData(Count).Destination = Dest
                                FoundSome = True
                            End If

                        End If

                    End If
                Loop

                MyFile.Close()
                MyFile = Nothing

                If FoundSome = True Then
                    RetVal2 = dbAccess.AddCIDRinging(RingData)
                Else
                    RetVal2 = True
                End If

            End If

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        Finally
            If MyFile IsNot Nothing Then
                MyFile.Close()
                MyFile = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads comma-separated dial code translations, one dial code and one destination per line,
    ''' and saves them with one AddCodeTrans call. It follows the same missing-file and empty-file
    ''' results as ReadCIDRinging.
    ''' </summary>
    Private Function ReadCodeTrans(MacNum As String, FilePath As String) As Boolean

        Dim FullName As String
        Dim FoundSome As Boolean
        Dim TransData() As DataItems.dbCodeTrans
        Dim MyFile As System.IO.StreamReader = Nothing
        Dim NextLine As String
        Dim SplitData() As String
        Dim Count As Integer
        Dim DialCode As String
        Dim Dest As String
        Dim RetVal As Boolean
        Dim RetVal2 As Boolean

        Try

            RetVal2 = False

            FullName = FilePath & FileNames(10)
            If System.IO.File.Exists(FullName) Then

                MyFile = System.IO.File.OpenText(FullName)

                Do While (MyFile.Peek() <> -1)
                    NextLine = MyFile.ReadLine

                    If NextLine.Length > 0 Then
                        SplitData = Nothing
                        SplitData = Split(NextLine, ",")

                        ' Fields after the second are ignored, and a line missing either value
                        ' after trimming is skipped.
                        If SplitData.Length >= 2 Then

                            DialCode = Trim(SplitData(0))
                            Dest = Trim(SplitData(1))

                            If ((DialCode.Length > 0) And (Dest.Length > 0)) Then
                                If TransData Is Nothing Then
                                    Count = 0
                                Else
                                    Count = TransData.Length
                                End If
                                ReDim Preserve TransData(Count)
                                TransData(Count) = New DataItems.dbCodeTrans
                                TransData(Count).MacNum = MacNum
                                TransData(Count).DialCode = DialCode
                                TransData(Count).Destination = Dest
                                FoundSome = True
                            End If

                        End If

                    End If
                Loop

                MyFile.Close()
                MyFile = Nothing

                If FoundSome = True Then
                    RetVal2 = dbAccess.AddCodeTrans(TransData)
                Else
                    RetVal2 = True
                End If

            End If

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        Finally
            If MyFile IsNot Nothing Then
                MyFile.Close()
                MyFile = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Stores the comments file text for the unit. The result depends only on AddEditComments.
    ''' </summary>
    Private Function ReadComments(MacNum As String, FilePath As String) As Boolean

        Dim FullName As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim RetVal2 As Boolean
        Dim RetVal1 As Boolean

        Try

            RetVal1 = False
            FileText = ""
            FullName = FilePath & FileNames(11)

            ' An absent file is not a failure. FileText stays empty, and the empty text is still
            ' passed to AddEditComments.
            If System.IO.File.Exists(FullName) Then
                RetVal = ReadCompleteFile(FullName, FileText)
            End If

            ' This also runs when the file is missing or cannot be read, since FileText was preset
            ' to empty.
            RetVal2 = dbAccess.AddEditComments(MacNum, FileText)

            Return RetVal2

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal2
        End Try

    End Function

    ''' <summary>
    ''' Reads relay group definitions. Each line is a dial code, an optional group name, and any
    ''' number of "code-relay" memberships. Group entries and memberships are saved in two stages:
    ''' memberships are sent only if the entries were accepted. NeedsUpdate is raised when either
    ''' database call reports a change, or when the file lists nothing the database still holds.
    ''' </summary>
    Private Function ReadRelayGroups(MacNum As String, FilePath As String, ByRef NeedsUpdate As Boolean) As Boolean

        Dim FullName As String
        Dim MainData() As DataItems.dbRelayGroupEntry
        Dim GroupData() As DataItems.dbRelayGroupMems
        Dim MyFile As System.IO.StreamReader = Nothing
        Dim NextLine As String
        Dim SplitData() As String
        Dim DialCode As String
        Dim GroupName As String
        Dim RetVal As Boolean
        Dim RetGroupKey As Boolean
        Dim ValueIndex As Integer
        Dim LastValueIndex As Integer
        Dim Value As String
        Dim KeyIndex As Integer
        Dim GroupMemsIndex As Integer
        Dim GroupData1 As ArrayList
        Dim GroupKeys As ArrayList
        Dim RetVal1 As Boolean
        Dim RetVal2 As Boolean
        Dim MemString As String
        Dim LocalUpdate As Boolean

        Try

            RetVal = False
            ' Both indexes start at -1 and hold the last used array position, so -1 after the loop
            ' means nothing was collected.
            GroupMemsIndex = -1
            KeyIndex = -1
            GroupData1 = New ArrayList
            GroupKeys = New ArrayList

            FullName = FilePath & FileNames(14)
            If System.IO.File.Exists(FullName) Then
                MyFile = System.IO.File.OpenText(FullName)
                Do While (MyFile.Peek() <> -1)
                    NextLine = MyFile.ReadLine

                    If NextLine.Length > 0 Then
                        SplitData = Nothing
                        SplitData = Split(NextLine, ",")

                        If SplitData.Length >= 1 Then

                            ' Only the first line for a dial code is used. GroupKeys remembers
                            ' codes already seen, and a later line with the same code is ignored
                            ' in full, memberships included.
                            DialCode = Trim(SplitData(0))
                            If DialCode.Length > 0 Then

                                'check for duplicate key
                                If GroupKeys.Contains(DialCode) = False Then

                                    GroupName = ""
                                    If SplitData.Length >= 2 Then
                                        GroupName = Trim(SplitData(1))
                                    End If

                                    ' MainData grows one slot per new dial code, and KeyIndex
                                    ' always points at the last slot filled.
                                    KeyIndex = KeyIndex + 1
                                    ReDim Preserve MainData(KeyIndex)
                                    MainData(KeyIndex) = New DataItems.dbRelayGroupEntry
                                    MainData(KeyIndex).MacNum = MacNum
                                    MainData(KeyIndex).DialCode = DialCode
                                    MainData(KeyIndex).GroupName = GroupName

                                    GroupKeys.Add(DialCode)

                                    If SplitData.Length >= 3 Then
                                        'we have at least one group membership on this line
                                        GroupData1.Clear()
                                        ' Memberships start at the third field, so the loop runs
                                        ' from index 2 to the last field.
                                        LastValueIndex = SplitData.Length - 1
                                        For ValueIndex = 2 To LastValueIndex

                                            MemString = Trim(SplitData(ValueIndex))
                                            If Len(MemString) > 0 Then
                                                'look for the hyphen
                                                Value = MemString
                                                ' InStr finds the first hyphen. A valid membership
                                                ' needs the hyphen neither first nor last. Example:
                                                ' "205-3" gives HyphenAt = 4, DestCode "205" and
                                                ' DestRelay 3. "-3" and "205-" are skipped.
                                                Dim HyphenAt As Integer = InStr(Value, "-")
                                                If HyphenAt > 1 And HyphenAt < Len(Value) Then

                                                    'check for duplicate GroupData
                                                    If GroupData1.Contains(Value) = False Then

                                                        ' GroupData1 is cleared for each new dial code, so
                                                        ' duplicates are dropped only within one line. The
                                                        ' comparison uses the trimmed text, so "205-3" and
                                                        ' "205-03" both count as distinct.
                                                        GroupMemsIndex = GroupMemsIndex + 1
                                                        ReDim Preserve GroupData(GroupMemsIndex)
                                                        GroupData(GroupMemsIndex) = New DataItems.dbRelayGroupMems

                                                        GroupData(GroupMemsIndex).DialCode = DialCode
                                                        ' With more than one hyphen, the relay part is
                                                        ' everything after the first one. Val stops at the
                                                        ' first non-numeric character, so "a-b-c" yields
                                                        ' relay 0.
                                                        GroupData(GroupMemsIndex).DestCode = Mid$(Value, 1, HyphenAt - 1)
                                                        GroupData(GroupMemsIndex).DestRelay = CInt(Val(Mid$(Value, HyphenAt + 1)))

                                                        GroupData1.Add(Value)

                                                    End If

                                                End If
                                            End If
                                        Next
                                    End If

                                End If

                            End If

                        End If

                    End If
                Loop

                MyFile.Close()
                MyFile = Nothing

                ' No group lines at all: the result is success. If the database still holds relay
                ' groups, NeedsUpdate is raised.
                If KeyIndex < 0 Then
                    RetVal = True
                    If dbAccess.GetNumRelayGroups > 0 Then NeedsUpdate = True
                Else
                    ' Entries must be stored before memberships. If this call fails, memberships
                    ' are not attempted and RetVal stays False.
                    RetGroupKey = dbAccess.AddRelayGroupEntriesForBoxOnLoad(MainData, LocalUpdate)
                    If LocalUpdate = True Then NeedsUpdate = True
                    If RetGroupKey = True Then
                        ' The groups exist but have no members: success. If the database still
                        ' holds members, NeedsUpdate is raised.
                        If GroupMemsIndex < 0 Then
                            RetVal = True
                            If dbAccess.GetNumRelayGroupMems > 0 Then NeedsUpdate = True
                        Else
                            RetGroupKey = dbAccess.AddRelayGroupMemsForBoxOnLoad(GroupData, LocalUpdate)
                            If LocalUpdate = True Then NeedsUpdate = True
                            If RetGroupKey = True Then
                                RetVal = True
                            End If
                        End If
                    End If
                End If
            End If

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        Finally
            If MyFile IsNot Nothing Then
                MyFile.Close()
                MyFile = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Loads the single key=value file used by devices with Use848Values. It fills channel, input,
    ''' relay and syslog records in four stages, each saved by its own database call. The function
    ''' name doubles as a failure flag, True meaning failed, and each stage runs only while that
    ''' flag is clear. A failure therefore skips all later stages, and the final Return inverts the
    ''' flag.
    ''' </summary>
    Private Function Read848File(MacNum As String, FilePath As String) As Boolean

        Dim StartFile As String
        Dim RetVal As Boolean
        Dim FileText As String
        Dim channels() As DataItems.dbChannel
        Dim NumChannels As Integer
        Dim NumInputs As Integer
        Dim NumRelays As Integer
        Dim DestString As String
        Dim Dest As Integer
        Dim inputs() As DataItems.dbInput848
        Dim i, j As Integer
        Dim MakeBoolean As String
        Dim RetVal2 As Boolean
        Dim relays() As DataItems.dbRelay848
        Dim syslog As DataItems.dbSyslog

        Try

            ' Assigning to the function name sets the flag that later stages test. It is not
            ' returned directly.
            Read848File = False
            NumChannels = dbAccess.GetNumChannels(MacNum)
            NumInputs = dbAccess.GetNumInputs(MacNum)
            NumRelays = dbAccess.GetNumRelays(MacNum)
            ' If any of the three counts from dbAccess is zero, the failure flag is set and the
            ' file is not read, so the function returns False.
            If NumChannels = 0 Or NumInputs = 0 Or NumRelays = 0 Then
                Read848File = True
            Else

                FileText = ""
                StartFile = FilePath & FileNames(12)
                RetVal = ReadCompleteFile(StartFile, FileText)
                ' An unreadable file sets the flag, so no stage runs.
                If RetVal = False Then
                    Read848File = True
                End If

                ' install channels
                If Not Read848File Then
                    ' Only one channel record is written, channel 0, and it carries just the local
                    ' dial code.
                    ReDim Preserve channels(0)
                    channels(0) = New DataItems.dbChannel
                    With channels(0)
                        .MacNum = MacNum
                        .Channel = 0
                        .DialCode = GetItemValue(FileText, "localDialCode")
                    End With
                    RetVal = dbAccess.AddChannels(channels)
                    If Not RetVal Then Read848File = True
                End If

                ' install inputs
                If Not Read848File Then
                    ' One input record per input reported by dbAccess, numbered from 0. Keys are
                    ' built from that number: input 2 reads "sw2_name", "sw2_priority" and so on.
                    ' A missing key gives empty text.
                    For i = 0 To NumInputs - 1
                        ReDim Preserve inputs(i)
                        inputs(i) = New DataItems.dbInput848
                        With inputs(i)
                            .MacNum = MacNum
                            .InputNum = i
                            .Description = GetItemValue(FileText, "sw" & i & "_name")
                            .Priority = GetItemValue(FileText, "sw" & i & "_priority")
                            .SendState = GetItemValue(FileText, "sw" & i & "_sendGoNonDefState")
                            MakeBoolean = GetItemValue(FileText, "sw" & i & "_groupHandshake")
                            ' The comparison is exact and case-sensitive: only "ENABLED" gives
                            ' True, so "enabled" or an empty value gives False.
                            .GroupHandshake = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                            DestString = GetItemValue(FileText, "sw" & i & "_destDial")
                            ' An empty destination leaves DestCode, DestRelay and DestGroup at the
                            ' defaults of the new record.
                            If Len(DestString) > 0 Then
                                ' A value with no hyphen is a group code with relay 0. "210-4"
                                ' gives code "210" and relay 4 with DestGroup False. A hyphen at
                                ' the first or last position matches neither branch, so the
                                ' destination fields keep their defaults.
                                Dest = InStr(DestString, "-")
                                If Dest = 0 Then
                                    .DestCode = DestString
                                    .DestRelay = 0
                                    .DestGroup = True
                                ElseIf Dest > 1 And Dest < Len(DestString) Then
                                    .DestCode = Mid$(DestString, 1, Dest - 1)
                                    .DestRelay = CInt(Val(Mid$(DestString, Dest + 1)))
                                    .DestGroup = False
                                End If
                            End If
                        End With
                    Next
                    RetVal = dbAccess.AddInputs848(inputs)
                    If Not RetVal Then Read848File = True
                End If

                ' install relays
                If Not Read848File Then
                    ' One relay record per relay reported by dbAccess, numbered from 0, with keys
                    ' such as "rel0_name".
                    For i = 0 To NumRelays - 1
                        ReDim Preserve relays(i)
                        relays(i) = New DataItems.dbRelay848
                        With relays(i)
                            .MacNum = MacNum
                            .RelayNum = i
                            .Description = GetItemValue(FileText, "rel" & i & "_name")
                            .DefState = GetItemValue(FileText, "rel" & i & "_defState")
                            .MonitorInterval = CInt(Val(GetItemValue(FileText, "rel" & i & "_monRemRelInterval")))
                            DestString = GetItemValue(FileText, "rel" & i & "_followRel")
                            ' "OFF", an empty value, or a malformed value all store FollowCode
                            ' "OFF" with relay 0, so every relay gets explicit follow settings.
                            If DestString = "OFF" Or Len(DestString) = 0 Then
                                .FollowCode = "OFF"
                                .FollowRelay = 0
                            Else
                                Dest = InStr(DestString, "-")
                                ' Dest = 0 means no hyphen, and 1 means a leading hyphen; both
                                ' fall under the first test. A trailing hyphen equals the length.
                                ' Example: "210-" has Dest = 4 = Len, so it becomes "OFF".
                                If Dest <= 1 Or Dest = Len(DestString) Then
                                    .FollowCode = "OFF"
                                    .FollowRelay = 0
                                Else
                                    .FollowCode = Mid$(DestString, 1, Dest - 1)
                                    .FollowRelay = CInt(Val(Mid$(DestString, Dest + 1)))
                                End If
                            End If
                        End With
                    Next
                    RetVal = dbAccess.AddRelays848(relays)
                    If Not RetVal Then Read848File = True
                End If

                ' install syslog
                If Not Read848File Then
                    ' Syslog settings are stored last, only when channels, inputs and relays were
                    ' all saved.
                    syslog = New DataItems.dbSyslog
                    With syslog
                        .MacNum = MacNum
                        .TTL = CInt(Val(GetItemValue(FileText, "timeToLive")))
                        MakeBoolean = GetItemValue(FileText, "sysLogUnicastCtl")
                        ' The Ctl flags use the same exact "ENABLED" test as the inputs.
                        .UnicastCtl = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                        .UnicastIP = GetItemValue(FileText, "sysLogUnicastIP")
                        MakeBoolean = GetItemValue(FileText, "sysLogMulticastCtl")
                        .MulticastCtl = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                        .MulticastIP = GetItemValue(FileText, "sysLogMulticastIP")
                        .MulticastPort = CInt(Val(GetItemValue(FileText, "sysLogMulticastPort")))
                        MakeBoolean = GetItemValue(FileText, "sysLogTerminalCtl")
                        .TerminalCtl = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                    End With
                    RetVal = dbAccess.AddSyslog(syslog)
                    If Not RetVal Then Read848File = True
                End If

            End If

            ' Converts the failure flag into a success value.
            Return (Not Read848File)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the advanced network file into one dbAdvNetwork record, plus a list of broadcast
    ''' subnets. RetVal2 is a failure flag, so a failed stage skips the ones after it. A missing
    ''' file returns False.
    ''' </summary>
    Private Function ReadAdvNetwork(MacNum As String, FilePath As String) As Boolean

        Dim BroadMaxKey As Integer
        Dim FullName As String
        Dim FoundSome As Boolean
        Dim BroadData() As DataItems.dbBroadSubnet
        Dim NextAddress As String
        Dim Count As Integer
        Dim RetVal As Boolean
        Dim RetVal2 As Boolean
        Dim FileText As String
        Dim AdvNetData As DataItems.dbAdvNetwork
        Dim MakeBoolean As String

        Try

            RetVal2 = False
            ' -1 means no subnet has been stored yet. The index grows only for non-empty entries.
            BroadMaxKey = -1

            FileText = ""
            FullName = FilePath & FileNames(13)
            RetVal = ReadCompleteFile(FullName, FileText)

            ' ReadCompleteFile leaves FileText empty on failure, but the flag stops the stages
            ' from running anyway.
            If RetVal = False Then
                RetVal2 = True
            End If

            ' put the multicast relay ctl method, multicast arps, and subnet arps in the advnetwork table
            If Not RetVal2 Then
                AdvNetData = New DataItems.dbAdvNetwork
                AdvNetData.MacNum = MacNum
                AdvNetData.MultiCtlMethod = GetItemValue(FileText, "sendMultiRelayCtlMethod")
                MakeBoolean = GetItemValue(FileText, "sendMulticastArps")
                ' An exact "ENABLED" makes the flag True; any other text, including lowercase or
                ' empty, makes it False.
                AdvNetData.MulticastArps = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                MakeBoolean = GetItemValue(FileText, "sendSubnetArps")
                AdvNetData.SubnetArps = CBool(IIf(MakeBoolean = "ENABLED", True, False))
                RetVal = dbAccess.AddAdvNetwork(AdvNetData)
                If Not RetVal Then RetVal2 = True
            End If

            ' install subnets
            If Not RetVal2 Then
                ' Twenty fixed slots, "subnet0" to "subnet19", are checked. Empty slots are
                ' skipped and the stored entries are packed together. Example: only subnet0 and
                ' subnet5 set gives two records, at positions 0 and 1.
                For Count = 0 To 19
                    NextAddress = ""
                    NextAddress = GetItemValue(FileText, "subnet" & Count)
                    If Len(NextAddress) > 0 Then
                        BroadMaxKey = BroadMaxKey + 1
                        ReDim Preserve BroadData(BroadMaxKey)
                        BroadData(BroadMaxKey) = New DataItems.dbBroadSubnet
                        BroadData(BroadMaxKey).MacNum = MacNum
                        BroadData(BroadMaxKey).BroadAddr = NextAddress
                        ' SeqNum is derived from the address text by BuildIPSeq.
                        BroadData(BroadMaxKey).SeqNum = BuildIPSeq(NextAddress)
                    End If
                Next
                ' With no subnets listed, AddBroadSubnets is not called and the function still
                ' returns True.
                If BroadMaxKey >= 0 Then
                    RetVal = dbAccess.AddBroadSubnets(BroadData)
                    If Not RetVal Then RetVal2 = True
                End If
            End If

            Return (Not RetVal2)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the text after "KeyName=" on the first matching line, or empty text when the key is
    ''' absent. The search ignores case. Every reader in this module uses it for key=value files,
    ''' and it is called once per key, so each call builds and runs a new regex over the whole file.
    ''' </summary>
    Public Function GetItemValue(FileText As String, KeyName As String) As String

        Dim FindString As String
        Dim myReg As Text.RegularExpressions.Regex
        Dim myMatcher As Text.RegularExpressions.Match

        Try

            ' The value is everything up to the line break, and the match requires a CRLF pair
            ' after it. A key on the last line with no line break after it, or in a file using
            ' LF-only line ends, is not found and returns empty text. The \b prevents matches
            ' inside a longer word: "name" cannot match within "sw0_name". KeyName is inserted as
            ' pattern text, so the keys passed in here are letters, digits and underscores.
            FindString = "\b" & KeyName & "=(?<datavalue>[^\r\n]*)\r\n"
            myReg = New Text.RegularExpressions.Regex(FindString, Text.RegularExpressions.RegexOptions.IgnoreCase)
            myMatcher = myReg.Match(FileText)

            ' A key present with nothing after "=" also returns empty text, so callers cannot tell
            ' it apart from an absent key.
            If myMatcher.Success = False Then
                Return ""
            End If

            Return myMatcher.Groups("datavalue").Value

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Reads the whole file into FileText and reports whether that worked. On a missing file
    ''' FileText is left as it was, which is why every caller presets it to empty text. On an
    ''' exception it is cleared.
    ''' </summary>
    Public Function ReadCompleteFile(FileName As String, ByRef FileText As String) As Boolean

        Dim myFile As System.IO.StreamReader = Nothing

        Try

            ' A missing file returns False without logging, and callers treat that as either
            ' failure or "nothing to import".
            If System.IO.File.Exists(FileName) = False Then
                Return False
            End If

            myFile = System.IO.File.OpenText(FileName)
            ' ReadToEnd keeps the original line breaks, which GetItemValue depends on to find the
            ' end of each value.
            FileText = myFile.ReadToEnd
            myFile.Close()
            myFile = Nothing
            Return True

        Catch ex As Exception
            ' Clearing FileText here means no partial contents reach the caller after a failed
            ' read.
            ErrorLog.WriteException(ex)
            FileText = ""
            Return False
        Finally
            If myFile IsNot Nothing Then
                myFile.Close()
                myFile = Nothing
            End If
        End Try

    End Function

End Module
