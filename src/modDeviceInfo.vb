''' <summary>
''' Holds the tool-wide device tables and lookup helpers: enums for scan states and device types,
''' limits and keyword strings used in device settings, and the DEVINFO array of per-type capability
''' records. InitDeviceInfo must run before anything reads DEVINFO, because the array is empty until
''' that function sizes it from DeviceTypes and fills one clsDeviceInfo per type. The StateAllows
''' functions turn a device's ScanStates value into a yes or no for each action. The remaining
''' functions format version text, build group data strings, and give display names for priority and
''' time zone codes. Every function traps its own exceptions, logs them through ErrorLog and returns
''' a neutral value instead of throwing.
''' </summary>
Module modDeviceInfo
    ''' <summary>
    ''' The StateAllows functions below decide from this value which actions may run;
    ''' StateIPConflict allows only assigning an IP, and StateLoaded is the only state that allows
    ''' an update.
    ''' </summary>
    Public Enum ScanStates
        StateUnknown = 0
        StateVersOK = 1
        StateToolOld = 2
        StateGotFiles = 3
        StateLoaded = 4
        StateRescan = 5
        StateIPConflict = 6
        StateFirmOld = 7
    End Enum

    ''' <summary>
    ''' These values double as indexes into DEVINFO, so they must stay non-negative and each needs
    ''' its own Case in InitDeviceInfo; a gap in the numbering leaves an empty slot in the array.
    ''' </summary>
    Public Enum DeviceTypes
        DevPage = 0
        DevStation = 1
        DevTrunk = 2
        DevOWSpkr = 3
        DevTBSpkr = 4
        DevTieLine = 5
        DevIOUnit = 6
        DevFeatureServer = 7
        DevAsterisk = 8
    End Enum

    ''' <summary>
    ''' Capability table indexed by a DeviceTypes value. It is Nothing until InitDeviceInfo runs;
    ''' after that its upper bound equals the highest DeviceTypes value, which is 8 here, giving
    ''' nine slots.
    ''' </summary>
    Public DEVINFO() As clsDeviceInfo

    Public Const SHOW_SERVER_DEVICES As Boolean = False

    Public Const PriLow As Integer = 10
    Public Const PriMedium As Integer = 20
    Public Const PriHigh As Integer = 30
    Public Const PriEmergency As Integer = 40
    Public Const PriAbsolute As Integer = 50

    Public Const TZEastern As Integer = 0
    Public Const TZCentral As Integer = 1
    Public Const TZMountain As Integer = 2
    Public Const TZPacific As Integer = 3

    Public Const CID_NAME_LEN As Integer = 15           'too much code depends on a value of 15

    Public Const CID_NUM_LEN As Integer = 10            'too much code depends on a value of 10

    Public Const MAX_BOX_NAME_LEN As Integer = 19
    Public Const MAX_HOST_NAME_LEN As Integer = 24
    ''' <summary>
    ''' Names given to devices by the tool are box names.
    ''' </summary>
    Public Const MAX_DEV_NAME_LEN As Integer = MAX_BOX_NAME_LEN
    ''' <summary>
    ''' False: this tool names boxes, so names take MAX_BOX_NAME_LEN rather than MAX_HOST_NAME_LEN.
    ''' </summary>
    Public Const CUE_MODE As Boolean = False

    Public Const MAX_CHANNELS As Integer = 4

    Public Const MAX_COMMENTS_LEN As Integer = 1000

    Public Const TIME_FOR_RESET As Integer = 20000      'how many milliseconds to wait until after a reset a device is back online

    Public Const DEF_DIALCODE_LENGTH As Integer = 3
    Public Const MAX_DIALCODE_LENGTH As Integer = 11

    Public Const NUM_848_INPUT_RELAY As Integer = 8
    Public Const RELAY_GROUP_NAME_LEN As Integer = 30
    Public Const RELAY_848_NAME_LEN As Integer = 30
    Public Const INPUT_848_NAME_LEN As Integer = 30

    'this is how many items we can have in a group
    Public Const MAX_RELAY_GROUP_ITEMS As Integer = 80

    Public Const MISSING_RELAY_DESC As String = "NOT DETECTED"

    Public Const SW_PRI_LO As String = "LO"
    Public Const SW_PRI_MED As String = "MED"
    Public Const SW_PRI_HI As String = "HI"

    Public Const SW_STATE_CLOSED As String = "CLOSED"
    Public Const SW_STATE_OPEN As String = "OPEN"
    Public Const SW_STATE_DISABLED As String = "DISABLED"

    Public Const SW_GROUP_HS_ENABLED As String = "ENABLED"
    Public Const SW_GROUP_HS_DISABLED As String = "DISABLED"

    ''' <summary>
    ''' The first two keywords have the same spelling as SW_STATE_CLOSED and SW_STATE_OPEN, while
    ''' the _DIS forms put a state and DISABLED together in a single keyword.
    ''' </summary>
    Public Const RELAY_STATE_CLOSED As String = "CLOSED"
    Public Const RELAY_STATE_OPEN As String = "OPEN"
    Public Const RELAY_STATE_CLOSED_DIS As String = "CLOSED_DISABLED"
    Public Const RELAY_STATE_OPEN_DIS As String = "OPEN_DISABLED"

    Public Const RELAY_FOLLOW_OFF As String = "OFF"

    ''' <summary>
    ''' The default monitor interval equals the smallest allowed value, 250, and RELAY_MON_MAX
    ''' bounds it from above.
    ''' </summary>
    Public Const RELAY_MON_INTERVAL As Integer = 250
    Public Const RELAY_MON_MIN As Integer = 250
    Public Const RELAY_MON_MAX As Integer = 86400000

    Public Const SYSLOG_ENABLED As String = "ENABLED"
    Public Const SYSLOG_DISABLED As String = "DISABLED"

    Public Const MAX_BROAD_SUBNETS As Integer = 20

    Public Const MULTI_RELAY_CTL_MULTI As String = "MULTICAST"
    Public Const MULTI_RELAY_CTL_BROAD As String = "BROADCAST"
    ''' <summary>
    ''' MULTIBROAD is a keyword of its own, not the two strings above joined at run time.
    ''' </summary>
    Public Const MULTI_RELAY_CTL_BOTH As String = "MULTIBROAD"
    Public Const MULTI_RELAY_CTL_UNI As String = "UNICAST"

    Public Const ARPS_ENABLED As String = "ENABLED"
    Public Const ARPS_DISABLED As String = "DISABLED"

    ''' <summary>
    ''' Builds DEVINFO in two passes over the DeviceTypes values: the first pass finds the highest
    ''' value to size the array, and the second creates and fills one clsDeviceInfo per value. It
    ''' returns False if the enum is empty, if a value has no Case below, or on an exception.
    ''' Calling it again replaces the whole array with fresh records.
    ''' </summary>
    Public Function InitDeviceInfo() As Boolean
        Try
            Dim RetVal As Boolean = True
            ' Reading the members from the enum keeps the array size in step with DeviceTypes when
            ' members are added.
            Dim Keys As Array = System.Enum.GetValues(GetType(DeviceTypes))
            Dim Key As Integer
            Dim HighValue As Integer = 0
            Dim Index As Integer
            If (Keys.Length = 0) Then
                RetVal = False
            Else
                'get the high value:
                For Index = 0 To Keys.Length - 1
                    Key = Keys.GetValue(Index)
                    If (Key > HighValue) Then HighValue = Key
                Next

                ' ReDim takes an upper bound, so HighValue 8 gives nine slots, 0 to 8, and drops
                ' any records from an earlier call.
                ReDim DEVINFO(HighValue)

                'now init:
                For Index = 0 To Keys.Length - 1
                    ' Added marks that a record was created for Key, so the shared settings after
                    ' the Select run only for filled slots.
                    Dim Added As Boolean = False
                    Dim Funcs As ArrayList = Nothing
                    Key = Keys.GetValue(Index)
                    ' Each Case assigns the same full set of flags, so no record depends on
                    ' clsDeviceInfo's own defaults for them.
                    Select Case Key
                        ' Page is the only type with VOX, input channel and input type turned on.
                        Case DeviceTypes.DevPage
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = True
                            DEVINFO(Key).HasChannelAutoDest = True
                            DEVINFO(Key).HasChannelCallFwd = True
                            DEVINFO(Key).HasChannelCID = True
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = True
                            DEVINFO(Key).HasChannelOutputVol = True
                            DEVINFO(Key).HasChannelVOX = True
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = True
                            DEVINFO(Key).HasGroupMembers = True
                            DEVINFO(Key).HasInputChannel = True
                            DEVINFO(Key).HasInputType = True
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                        ' Station matches Trunk flag for flag except HasCIDRinging, which only
                        ' Trunk sets.
                        Case DeviceTypes.DevStation
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = True
                            DEVINFO(Key).HasChannelAutoDest = True
                            DEVINFO(Key).HasChannelCallFwd = True
                            DEVINFO(Key).HasChannelCID = True
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = True
                            DEVINFO(Key).HasGroupCache = True
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                        ' Trunk is the only type with HasCIDRinging set.
                        Case DeviceTypes.DevTrunk
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = True
                            DEVINFO(Key).HasChannelAutoDest = True
                            DEVINFO(Key).HasChannelCallFwd = True
                            DEVINFO(Key).HasChannelCID = True
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = True
                            DEVINFO(Key).HasCodeTranslation = True
                            DEVINFO(Key).HasGroupCache = True
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                        ' Differs from DevTBSpkr only in having no channel auto destination,
                        ' channel CID, input volume or static cache.
                        Case DeviceTypes.DevOWSpkr
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = True
                            DEVINFO(Key).HasChannelAutoDest = False
                            DEVINFO(Key).HasChannelCallFwd = True
                            DEVINFO(Key).HasChannelCID = False
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = True
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = True
                            DEVINFO(Key).HasGroupMembers = True
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = False
                            ' The two speaker types are the only ones with ShowDeviceModel turned
                            ' off.
                            DEVINFO(Key).ShowDeviceModel = False
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                        ' Besides these flags, this type gets two extra input functions after the
                        ' Select.
                        Case DeviceTypes.DevTBSpkr
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = True
                            DEVINFO(Key).HasChannelAutoDest = True
                            DEVINFO(Key).HasChannelCallFwd = True
                            DEVINFO(Key).HasChannelCID = True
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = True
                            DEVINFO(Key).HasChannelOutputVol = True
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = True
                            DEVINFO(Key).HasGroupMembers = True
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = False
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                        Case DeviceTypes.DevTieLine
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = False
                            DEVINFO(Key).HasChannelAutoDest = True
                            DEVINFO(Key).HasChannelCallFwd = False
                            DEVINFO(Key).HasChannelCID = False
                            DEVINFO(Key).HasChannelCodec = True
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = False
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = False

                            ' Marks channels 0 and 1 as the ones that take an auto destination; no
                            ' other type assigns ChannelsWithAutoDest here.
                            Funcs = New ArrayList
                            Funcs.Add(0)
                            Funcs.Add(1)
                            DEVINFO(Key).ChannelsWithAutoDest = Funcs

                        ' The only type with HasRelayGroups and Use848Values set; every channel
                        ' feature is off.
                        Case DeviceTypes.DevIOUnit
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = False
                            DEVINFO(Key).HasChannelAutoDest = False
                            DEVINFO(Key).HasChannelCallFwd = False
                            DEVINFO(Key).HasChannelCID = False
                            DEVINFO(Key).HasChannelCodec = False
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = False
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = True
                            DEVINFO(Key).HasStaticCache = True
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = True
                            DEVINFO(Key).UseHostName = False

                        ' FeatureServer and Asterisk get identical flags: only ShowDeviceModel and
                        ' UseHostName are on, and they are the only types that use a host name.
                        Case DeviceTypes.DevFeatureServer
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = False
                            DEVINFO(Key).HasChannelAutoDest = False
                            DEVINFO(Key).HasChannelCallFwd = False
                            DEVINFO(Key).HasChannelCID = False
                            DEVINFO(Key).HasChannelCodec = False
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = False
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = False
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = True

                        Case DeviceTypes.DevAsterisk
                            Added = True
                            DEVINFO(Key) = New clsDeviceInfo
                            DEVINFO(Key).DevType = Key
                            DEVINFO(Key).AllowWebConfig = False
                            DEVINFO(Key).HasChannelAutoDest = False
                            DEVINFO(Key).HasChannelCallFwd = False
                            DEVINFO(Key).HasChannelCID = False
                            DEVINFO(Key).HasChannelCodec = False
                            DEVINFO(Key).HasChannelInputVol = False
                            DEVINFO(Key).HasChannelOutputVol = False
                            DEVINFO(Key).HasChannelVOX = False
                            DEVINFO(Key).HasCIDRinging = False
                            DEVINFO(Key).HasCodeTranslation = False
                            DEVINFO(Key).HasGroupCache = False
                            DEVINFO(Key).HasGroupMembers = False
                            DEVINFO(Key).HasInputChannel = False
                            DEVINFO(Key).HasInputType = False
                            DEVINFO(Key).HasRelayGroups = False
                            DEVINFO(Key).HasStaticCache = False
                            DEVINFO(Key).ShowDeviceModel = True
                            DEVINFO(Key).Use848Values = False
                            DEVINFO(Key).UseHostName = True

                        ' Reached only by a DeviceTypes member that has no Case above. The loop
                        ' goes on so the other types are still filled, but this slot stays Nothing
                        ' and the function reports False.
                        Case Else
                            RetVal = False
                    End Select

                    ' Settings shared by every created record: a volume range of -48 to 28 with
                    ' factor 1, and an InputFunctions list that always starts with the 255 "Not
                    ' Active" entry.
                    If (Added = True) Then
                        DEVINFO(Key).VolumeMin = -48
                        DEVINFO(Key).VolumeMax = 28
                        DEVINFO(Key).VolumeFactor = 1
                        ' A new ArrayList is made instead of clearing Funcs, because for
                        ' DevTieLine Funcs still points at the list just stored as
                        ' ChannelsWithAutoDest.
                        Funcs = New ArrayList
                        Funcs.Add(New clsItemForList(255, "Not Active"))
                        ' Page adds one function and TBSpkr adds two. DevStation has an empty
                        ' Case, so it gets the same one-entry list as every type not named here.
                        Select Case Key
                            Case DeviceTypes.DevPage
                                Funcs.Add(New clsItemForList(0, "Audio On / Audio Off"))
                            Case DeviceTypes.DevStation
                            Case DeviceTypes.DevTBSpkr
                                Funcs.Add(New clsItemForList(3, "Call Switch"))
                                Funcs.Add(New clsItemForList(7, "Call Switch - 904"))
                        End Select
                        DEVINFO(Key).InputFunctions = Funcs
                    End If
                Next
            End If

            ' RetVal is only ever changed to False, so True means the enum had members and every
            ' member had a Case.
            Return RetVal

        Catch ex As Exception
            ' An exception partway through can leave DEVINFO partly filled, with later slots still
            ' Nothing.
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Formats a major and minor version as text, padding the minor to two digits when it is below
    ''' 10. For example, (2, 5) gives "2.05" and (2, 15) gives "2.15". A minor of 100 or more is
    ''' written in full, so (1, 100) gives "1.100".
    ''' </summary>
    Public Function FixBoxVersion(ByVal VersMajor As Integer, ByVal VersMinor As Integer) As String
        Try
            Dim RetVal As String

            If VersMinor < 10 Then
                RetVal = VersMajor & ".0" & VersMinor
            Else
                RetVal = VersMajor & "." & VersMinor
            End If

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Turns DataValues from StartIndex onward into a comma-separated list of 0 and 1 flags, then
    ''' pads it with zeros to at least four entries. Only a value that Val reads as exactly 1 gives
    ''' "1"; anything else, including text Val reads as 0, gives "0". For example, {"x", "1", "2"}
    ''' with StartIndex 1 gives "1,0", and padding makes it "1,0,0,0". More than four values are all
    ''' kept, not cut off.
    ''' </summary>
    Public Function BuildGroupDataFromValues(ByVal DataValues() As String, ByVal StartIndex As Integer) As String
        Try
            Dim Index As Integer = 0
            Dim NumVals As Integer = 0
            Dim RetVal As String = ""

            ' If StartIndex is at or past the end, the loop is skipped and the result is padding
            ' only, "0,0,0,0", the same as GetDefaultGroupData.
            For Index = StartIndex To DataValues.Length - 1
                If (Val(DataValues(Index)) = 1) Then
                    RetVal &= "1"
                Else
                    RetVal &= "0"
                End If
                If (Index <> DataValues.Length - 1) Then RetVal &= ","  'don't put a comma after the last value

                NumVals += 1
            Next

            'add any vals we missed:
            If (NumVals < 4) Then
                Dim tmp As Integer
                For tmp = NumVals + 1 To 4
                    ' This check matters when no values were read, so that the padded string does
                    ' not start with a comma.
                    If (RetVal <> "") Then RetVal &= ","
                    RetVal &= "0"
                Next
            End If

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Always returns "0,0,0,0", the four-entry form that BuildGroupDataFromValues pads to.
    ''' </summary>
    Public Function GetDefaultGroupData() As String
        Try
            Dim Index As Integer
            Dim RetVal As String = ""

            For Index = 1 To 4
                RetVal &= "0"
                If (Index <> 4) Then RetVal &= ","  'don't put a comma after the last value
            Next

            Return RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Matches only the five Pri constants exactly; for example, 20 gives "Medium" while 25 gives
    ''' an empty string.
    ''' </summary>
    Public Function GetPriorityDesc(ByVal Priority As Integer) As String
        Try
            Select Case Priority
                Case PriLow : Return "Low"
                Case PriMedium : Return "Medium"
                Case PriHigh : Return "High"
                Case PriEmergency : Return "Emergency"
                Case PriAbsolute : Return "Absolute"
                Case Else : Return ""
            End Select

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Matches the four TZ constants exactly; for example, 3 gives "Pacific" and 4 gives an empty
    ''' string.
    ''' </summary>
    Public Function GetTimeZoneDesc(ByVal BoxTimeZone As Integer) As String
        Try
            Select Case BoxTimeZone
                Case TZEastern : Return "Eastern"
                Case TZCentral : Return "Central"
                Case TZMountain : Return "Mountain"
                Case TZPacific : Return "Pacific"
                Case Else : Return ""
            End Select

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' True in exactly two states, StateVersOK and StateIPConflict; StateIPConflict allows this
    ''' action and no other action checked in this module.
    ''' </summary>
    Public Function StateAllowsAssignIP(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateIPConflict Or ScanState = ScanStates.StateVersOK) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Blocks firmware only in StateUnknown, StateRescan and StateIPConflict; every other value,
    ''' including integers outside ScanStates, returns True.
    ''' </summary>
    Public Function StateAllowsFirmware(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateUnknown Or ScanState = ScanStates.StateRescan Or ScanState = ScanStates.StateIPConflict) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only StateVersOK allows getting files; StateGotFiles and every other value return False.
    ''' </summary>
    Public Function StateAllowsGettingFiles(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateVersOK) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same three blocking states as StateAllowsFirmware, so the two give the same answer
    ''' for every value.
    ''' </summary>
    Public Function StateAllowsReset(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateUnknown Or ScanState = ScanStates.StateRescan Or ScanState = ScanStates.StateIPConflict) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only StateIPConflict blocks a single scan; every other value, even StateUnknown, returns
    ''' True.
    ''' </summary>
    Public Function StateAllowsSingleScan(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateIPConflict) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only StateLoaded allows an update.
    ''' </summary>
    Public Function StateAllowsUpdate(ByVal ScanState As Integer) As Boolean
        Try
            If (ScanState = ScanStates.StateLoaded) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function


End Module
