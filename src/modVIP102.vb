Option Strict On
Option Explicit On 

Imports System.Reflection
Imports VIP102Tool.DataItems

Module modVIP102

    ''' <summary>
    ''' The version the system database must have after start-up. Main refuses a higher stored
    ''' version and upgrades a lower one to this value.
    ''' </summary>
    Public Const CURR_DB_VERSION As Integer = 7

    Public Const REG_SETTINGS_KEY As String = "Settings"

    Public Const SAMPLE_MAC_PREFIX As String = "FF-FF-FF"

    Public WhoAmITitle As String
    Public WhoAmIVersion As String
    Public WhoAmICopyRight As String

    Public WhoAmIVersMajor As Integer
    Public WhoAmIVersMinor As Integer

    Public AppPath As String
    Public DEFAULT_DB As String
    Public SYSTEM_DB As String
    Public DB_PASSWD As String

    Public ErrorLog As clsLogWriter
    Public dbAccess As clsDataAccess

    Public AppMutex As System.Threading.Mutex

    ''' <summary>
    ''' Upper bound used by CheckDialCodeLengths. SetCurrentCodeLength replaces it only with a
    ''' stored value from 1 to 11.
    ''' </summary>
    Public CURRENT_CODE_LENGTH As Integer = 3

    'Default these values to 0,
    ' only used during selection
    ' processing and when deleting
    ' channels and groups
    Public LAST_CHANNEL_NUM As Integer = 0
    Public LAST_INPUT_NUM As Integer = 0
    Public LAST_RELAY_NUM As Integer = 0
    Public LAST_GROUP_CHANNEL As Integer = 0

    Public Const DEF_MAX_THREADS As Integer = 20

    Public Const FTP_PASSIVE As Integer = 0
    Public Const FTP_ACTIVE As Integer = 1
    Public Const DEF_FTP_MODE As Integer = FTP_PASSIVE

    ' Number of times that the current directory has been scanned
    ' - if zero then directory has never been scanned, usually at startup
    Public SCAN_COUNT As Integer = 0

    <STAThread()> _
    Public Sub Main()

        Dim ConnStr As String = ""
        Dim IsFirstInstance As Boolean

        Dim CreatedNew As Boolean
        Dim ImportDB As clsImportDB

        Dim OK As Boolean
        Dim AlreadyMsgd As Boolean
        Dim ErrStr As String
        Dim MsgBtns As Integer
        Dim ExitMsg As String

        Dim DBVersion As Integer

        Try

            ErrorLog = New clsLogWriter
            OK = True
            AlreadyMsgd = False
            ExitMsg = ""
            MsgBtns = CInt(MsgBoxStyle.OkOnly) + CInt(MsgBoxStyle.Critical)

            AppPath = FixPath(System.Windows.Forms.Application.StartupPath)
            DEFAULT_DB = AppPath & "VIP102Default.mdb"
            SYSTEM_DB = AppPath & "VIP102Sys.mdb"
            ErrStr = AppPath & "VIP102Tool.log"
            ErrorLog.LogFile = ErrStr

            DB_PASSWD = "<DB_PASSWORD>"

            'Setup system options
            If InitSysOptions() = False Then OK = False

            'Setup file names - full path
            If OK Then
                If InitFileNames() = False Then OK = False
            End If

            If OK Then
                ' The third argument receives True only when this call created the mutex, so a
                ' False value means another copy already holds the name and start-up stops with an
                ' information message.
                AppMutex = New System.Threading.Mutex(False, "NortavioVIP102ToolMutex", IsFirstInstance)
                If IsFirstInstance = False Then
                    MsgBtns = CInt(MsgBoxStyle.OkOnly) + CInt(MsgBoxStyle.Information)
                    ExitMsg = WhoAmITitle & " is already running."
                    OK = False
                End If
            End If

            If OK Then
                ' The value is saved back, so the registry entry is created on first run and
                ' always holds "0" or "1". Any other stored text becomes "0".
                ErrStr = GetSetting(WhoAmITitle, REG_SETTINGS_KEY, "WriteStack", "0")
                If (ErrStr = "1") Then
                    ErrorLog.WriteStack = True
                Else
                    ErrorLog.WriteStack = False
                    ErrStr = "0"
                End If
                SaveSetting(WhoAmITitle, REG_SETTINGS_KEY, "WriteStack", ErrStr)
            End If

            If OK Then
                'Check the .NET 
                ' Framework service pack
                AlreadyMsgd = CheckFrameworkServicePack()
                ' True means an installer or browser was started. Start-up then ends without a
                ' further message box.
                If AlreadyMsgd Then OK = False
            End If

            If OK Then
                'The system database may exist, but
                ' may be from a previous version of 
                ' this program.
                ConnStr = BuildConnectString(SYSTEM_DB, DB_PASSWD)

                ' The version is read over a separate connection. That connection is closed and
                ' released before UpgradeDatabase works on the same file.
                If System.IO.File.Exists(SYSTEM_DB) Then
                    CreatedNew = False

                    'System database file exists
                    dbAccess = New clsDataAccess(ConnStr)
                    If dbAccess.Connect Then
                        ' CreatedNew holds the success of the version read here. If Connect fails
                        ' it stays False, and start-up ends with the generic message.
                        CreatedNew = dbAccess.GetDBVersion(DBVersion)
                    End If
                    dbAccess.Disconnect()
                    dbAccess.Dispose()
                    dbAccess = Nothing

                    If CreatedNew = False Then
                        OK = False
                    Else
                        If DBVersion > CURR_DB_VERSION Then
                            'Database is too new for this version of the tool
                            ExitMsg = "Newer version of " & WhoAmITitle & " is required to access current system data."
                            OK = False
                        ElseIf DBVersion < CURR_DB_VERSION Then
                            'Database needs an upgrade
                            If System.IO.File.Exists(DEFAULT_DB) = False Then
                                'The default database does not exist
                                ExitMsg = "MISSING FILE: " & DEFAULT_DB
                                OK = False
                            Else
                                'Create a new ImportDB object
                                ImportDB = New clsImportDB()
                                CreatedNew = ImportDB.UpgradeDatabase(SYSTEM_DB, DBVersion, DEFAULT_DB, CURR_DB_VERSION, DB_PASSWD)
                                ImportDB.Dispose()
                                ImportDB = Nothing

                                If CreatedNew = False Then
                                    ExitMsg = "Required upgrade of system data was attempted but failed."
                                    OK = False
                                End If
                            End If
                        End If
                    End If
                Else
                    'System database file does not exist.
                    ' Copy default to create it
                    If System.IO.File.Exists(DEFAULT_DB) = False Then
                        'The default database does not exist
                        ExitMsg = "MISSING FILE: " & DEFAULT_DB
                        OK = False
                    Else
                        If CopyFile(DEFAULT_DB, SYSTEM_DB) = False Then
                            'There was an error creating the system file
                            ExitMsg = "MISSING FILE: " & SYSTEM_DB
                            OK = False
                        End If
                    End If
                End If
            End If

            If OK Then
                'Create a new dataAccess object
                dbAccess = New clsDataAccess(ConnStr)

                'Ensure database connection
                If Not dbAccess.Connect Then
                    OK = False
                Else
                    ' The version is checked again after any upgrade or copy. A default file whose
                    ' version is not CURR_DB_VERSION therefore still stops start-up.
                    CreatedNew = dbAccess.GetDBVersion(DBVersion)
                    If CreatedNew = False Then
                        OK = False
                    ElseIf DBVersion <> CURR_DB_VERSION Then
                        'Incorrect database version.
                        ExitMsg = "Incorrect version of the system database.  Please ensure that the program was installed correctly."
                        OK = False
                    Else
                        'Initialize device options for static cache, group data,
                        ' codes, relay groups, CID database and network devices
                        OK = InitDeviceInfo()
                        If OK = False Then
                            ExitMsg = "Device information and settings for the program could not be initialized."
                            OK = False
                        Else
                            ' This runs only after device information loads without error, so a
                            ' failed start leaves the stored boxes unchanged.
                            dbAccess.DeleteAllBoxes()
                            'Update the version of the tool
                            dbAccess.WriteToolVersion(WhoAmIVersion)
                        End If
                    End If
                End If
            End If

            If OK Then
                'Show the main form
                System.GC.KeepAlive(AppMutex)
                System.Windows.Forms.Application.Run(frmMaine.DefInstance)
            Else
                If AlreadyMsgd = False Then
                    ' When no specific message was set, the generic text always uses a critical
                    ' icon, even if an earlier step chose an information style.
                    If ExitMsg = "" Then
                        MsgBtns = CInt(MsgBoxStyle.OkOnly) + CInt(MsgBoxStyle.Critical)
                        ExitMsg = "The program could not be initialized.  Please ensure that it is installed correctly."
                    End If
                    MsgBox(ExitMsg, CType(MsgBtns, MsgBoxStyle), WhoAmITitle)
                End If

            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ExitMsg = "The program could not be initialized." + vbCrLf + vbCrLf + ex.Message
            MsgBox(ExitMsg, MsgBoxStyle.Critical, WhoAmITitle)
        End Try
    End Sub

    ''' <summary>
    ''' Runs every conflict check and, unless DetectOnly, shows the found types in one form. With
    ''' DetectOnly each later check is skipped once AnyFound is True, so the result only says
    ''' whether any conflict exists. The checks run from cheapest to slowest so that this early stop
    ''' saves the most work.
    ''' </summary>
    Public Function CheckForAllConflicts(ByVal DetectOnly As Boolean, ByVal AlwaysShow As Boolean, ByRef AnyFound As Boolean) As Boolean

        Dim ShowConflicts As Boolean

        Dim OK As Boolean
        Dim I As Integer
        Dim Frm As frmAllConflicts

        Dim IPAddrConflicts As ArrayList
        Dim CodeConflicts As ArrayList
        Dim CodeLenConflicts As ArrayList

        Dim ConflictIDs As ArrayList

        Try
            OK = True
            AnyFound = False

            'Initialize the conflicts array
            ConflictIDs = New ArrayList

            'Check for IP Address conflicts first.
            ' These are relatively easy and quick
            ' to check for
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.GetAllIPConflicts(IPAddrConflicts) = True) Then
                    If (IPAddrConflicts.Count > 0) Then
                        'IP Address conflicts found
                        ConflictIDs.Add(ConflictTypes.ConflictIPAddr)
                        AnyFound = True
                    End If
                End If
            End If

            'Check for Static Cache Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.StaticDataConflictsExist()) Then
                    'Static Cache Data conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictStatic)
                    AnyFound = True
                End If
            End If

            'Check for Group Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.GroupDataConflictsExist()) Then
                    'Group Data Conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictGroup)
                    AnyFound = True
                End If
            End If

            'Check for Code Translation Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.CodeTransDataConflictsExist()) Then
                    'Code Translation Data Conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictCodeTrans)
                    AnyFound = True
                Else
                    ' The equality check runs only when no code translation conflict was found, so
                    ' this type is added at most once.
                    If (dbAccess.CodeTransDataEqualErrors()) Then
                        'Code Translation Data Conflicts found
                        ConflictIDs.Add(ConflictTypes.ConflictCodeTrans)
                        AnyFound = True
                    End If
                End If
            End If

            'Check for CID Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.CIDDataConflictsExist()) Then
                    'CID Data Conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictCID)
                    AnyFound = True
                End If
            End If

            'Check for Network Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.NetworkDataConflictsExist()) Then
                    'Network Data Conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictNetwork)
                    AnyFound = True
                End If
            End If

            'Check for Relay Group Data Conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.RelayGroupDataConflictsExist()) Then
                    'Relay Group Data conflicts found
                    ConflictIDs.Add(ConflictTypes.ConflictRelayGroup)
                    AnyFound = True
                Else
                    ' The member limit check runs only when no relay group conflict was found, so
                    ' this type is added at most once.
                    If (dbAccess.RelayGroupMemsExceeded()) Then
                        'Relay Group Member list errors found
                        ConflictIDs.Add(ConflictTypes.ConflictRelayGroup)
                        AnyFound = True
                    End If
                End If
            End If

            'Check for dial code length conflicts
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                ' Code lengths longer than CURRENT_CODE_LENGTH
                If (dbAccess.CheckDialCodeLengths(CodeLenConflicts, CURRENT_CODE_LENGTH)) Then
                    If (CodeLenConflicts.Count > 0) Then
                        'Code Length conflicts found
                        ConflictIDs.Add(ConflictTypes.ConflictCodeLength)
                        AnyFound = True
                    End If
                End If
            End If

            'Check for Dial Code conflicts last.  These 
            ' are the longest to check for
            If (DetectOnly = False Or (DetectOnly And AnyFound = False)) Then
                If (dbAccess.GetAllCodeConflicts(CodeConflicts)) Then
                    If (CodeConflicts.Count > 0) Then
                        'Code Conflicts found
                        ConflictIDs.Add(ConflictTypes.ConflictDialCode)
                        AnyFound = True
                    End If
                End If
            End If

            'See if the conflicts form should be displayed
            If (DetectOnly = False) Then
                If (AlwaysShow Or ConflictIDs.Count > 0) Then
                    Frm = New frmAllConflicts

                    If (ConflictIDs.Count > 0) Then
                        For I = 0 To ConflictIDs.Count - 1
                            'Add the conflict - use .AddConflictType which populates
                            ' the listing on the form with the correct values
                            If (Frm.AddConflictType(CType(ConflictIDs.Item(I), ConflictTypes)) = True) Then
                                ShowConflicts = True
                            Else
                                'Could not add the conflict
                                OK = False
                            End If
                        Next
                    End If

                    ' With AlwaysShow the form opens even when it lists no conflicts.
                    If (AlwaysShow Or ShowConflicts) Then
                        'Conflicts found - show them
                        Frm.ShowDialog()
                    End If

                    Frm.Dispose()
                    Frm = Nothing
                End If
            End If

            Return OK

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    Public Function CheckFrameworkServicePack() As Boolean

        Dim ErrStr As String = ""
        Dim FilePath As String = ""
        Dim FullFilePath As String = ""
        Dim MsgResp As Integer
        Dim AppStarted As Boolean
        Dim SPWaitForm As frmWaitForSPMsg

        Dim CurrVersion As System.Version
        Dim RegKey As String
        Dim RCurr, R As Microsoft.Win32.RegistryKey
        Dim ServicePack As Integer
        Dim ImageVersion As String
        Dim RunVersion As String

        Dim MyAssembly As Assembly

        Try
            AppStarted = False

            'Determine the current version that is running
            CurrVersion = System.Environment.Version
            RunVersion = "v" & CurrVersion.Major _
                & "." & CurrVersion.Minor _
                & "." & CurrVersion.Build

            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
            ImageVersion = MyAssembly.ImageRuntimeVersion

            ' The service pack prompt applies only when the running runtime is 1.1 and matches the
            ' runtime the assembly was built for.
            If RunVersion = ImageVersion _
                And CurrVersion.Major = 1 And CurrVersion.Minor = 1 Then

                'Open the registry key
                RCurr = Microsoft.Win32.Registry.LocalMachine
                RegKey = "Software\Microsoft\NET Framework Setup\NDP\" & RunVersion
                R = RCurr.OpenSubKey(RegKey)

                If Not R Is Nothing Then
                    ' A missing SP value counts as 0, so it triggers the prompt.
                    ServicePack = CInt(R.GetValue("SP", 0))
                    R.Close()

                    If ServicePack < 1 Then
                        'Service pack one is recommended, but
                        '  not installed
                        FullFilePath = AppPath & "ServicePacks\dotnetfxSp1.exe"
                        ' Windows NT version 5.2 uses a different installer file name.
                        If Environment.OSVersion.Platform = PlatformID.Win32NT _
                            And Environment.OSVersion.Version.Major = 5 _
                            And Environment.OSVersion.Version.Minor = 2 Then

                            FullFilePath = AppPath & "ServicePacks\1033dotnetfxSp1.exe"
                        End If

                        ErrStr = "Service Pack 1 or greater for the Microsoft .NET Framework 1.1 is recommended for this product." & vbCrLf & vbCrLf & _
                              "Would you like to install Service Pack 1 for the .NET Framework now?"
                        MsgResp = CInt(MsgBox(ErrStr, MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Microsoft .NET Framework 1.1 Service Pack"))

                        If MsgResp = CInt(MsgBoxResult.Yes) Then
                            'User selected yes
                            If System.IO.File.Exists(FullFilePath) Then
                                'The service pack file exists.  Try to open it
                                Dim SPProgress As Process = Process.Start(FullFilePath)

                                'Success - set AppStarted to true
                                AppStarted = True

                                'Pop up a wait form and wait as long as
                                ' the app is running
                                SPWaitForm = New frmWaitForSPMsg
                                SPWaitForm.ShowDialog()
                                SPWaitForm.Dispose()
                                SPWaitForm = Nothing

                            Else
                                'File does not exist.  
                                'Try automatic download and install from Microsoft
                                FilePath = "http://windowsupdate.microsoft.com"
                                Dim PSP As Process = Process.Start(FilePath)

                                'Tell the Main form that an app was started
                                AppStarted = True
                            End If
                        End If

                    End If
                End If

            End If

            ' True only if a process was started at the user's request. An exception after the
            ' start still returns True.
            Return AppStarted

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return AppStarted
        End Try
    End Function

    Public Function InitSysOptions() As Boolean

        Dim CI As System.Reflection.Assembly
        Dim AttCopy As AssemblyCopyrightAttribute
        Dim AttTitle As AssemblyTitleAttribute
        Dim AttType As Type
        Dim RetObj As Object

        Try

            'Get the assembly
            CI = System.Reflection.Assembly.GetExecutingAssembly()

            'Obtain the title 
            AttType = GetType(AssemblyTitleAttribute)
            RetObj = Attribute.GetCustomAttribute(CI, AttType)
            AttTitle = CType(RetObj, AssemblyTitleAttribute)

            If (Not (AttTitle Is Nothing)) Then
                WhoAmITitle = AttTitle.Title
            End If

            'Obtain the copyright
            AttType = GetType(AssemblyCopyrightAttribute)
            RetObj = Attribute.GetCustomAttribute(CI, AttType)
            AttCopy = CType(RetObj, AssemblyCopyrightAttribute)

            If (Not AttCopy Is Nothing) Then
                WhoAmICopyRight = AttCopy.Copyright
            End If

            'Get the version number
            WhoAmIVersion = CI.GetName().Version.ToString()
            WhoAmIVersMajor = CI.GetName().Version.Major
            WhoAmIVersMinor = CI.GetName().Version.Minor

            ' A missing attribute leaves the field as Nothing, and Visual Basic compares Nothing
            ' equal to "", so it also fails this test.
            If WhoAmITitle = "" Or WhoAmICopyRight = "" Or WhoAmIVersion = "" Then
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
    ''' OK works as an error flag in this function: setting it True stops any further write, and the
    ''' result is Not OK. DialCode, IPAddr and OldIP must not be Nothing because their Length is
    ''' read. An exception is logged and returns False.
    ''' </summary>
    Public Function ModifyStaticCache(ByVal DialCode As String, ByVal IPAddr As String, ByVal Channel As Integer, ByVal DevType As Integer, _
      ByVal OldCode As String, ByVal OldIP As String, ByRef AnyChanged As Boolean) As Boolean

        Dim Deleted As Boolean
        Dim OK As Boolean
        Dim CacheItem As dbStaticCache
        Dim ExistingEntry As dbStaticCache
        Dim EntryExists As Boolean

        Try
            OK = False
            AnyChanged = False

            'See if there are any boxes using this feature
            '  - if not then there is nothing to do here
            If (dbAccess.BoxesExistForDevCondition(DevConditionTypes.StaticCache) = False) Then
                OK = True
            Else
                'There are boxes using this feature.
                ' 1) Get the existing code
                If (dbAccess.GetStaticCacheByID(OldCode, ExistingEntry, EntryExists) = False) Then
                    'Database error
                    OK = True
                Else

                    If (IPAddr.Length = 0 Or IPAddr = "0.0.0.0") Then
                        'The request is to delete the current entry
                        If (OldIP.Length > 0 And OldIP <> "0.0.0.0") Then
                            If (EntryExists = True) Then
                                'Check the old values to be certain that all
                                ' values are the same (to verify that the 
                                ' request to delete is in fact to delete this
                                ' one entry.
                                If (ExistingEntry.IPAddr <> OldIP _
                                  Or ExistingEntry.Channel <> Channel _
                                  Or ExistingEntry.DevType <> DevType) Then

                                    'This code is not being deleted
                                Else
                                    If (dbAccess.DeleteStaticCache(OldCode, Deleted) = True) Then
                                        AnyChanged = True
                                    Else
                                        'A database error occurred
                                        OK = True
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Any entry already stored under the new code is removed first, so
                        ' renaming OldCode to DialCode cannot leave two entries for one code.
                        If (DialCode.Length > 0 And DialCode <> OldCode) Then
                            'Dial code has changed - look for and
                            ' delete the new code if it exists
                            If (dbAccess.DeleteStaticCache(DialCode, Deleted) = True) Then
                                If (Deleted = True) Then
                                    AnyChanged = True
                                End If
                            Else
                                'A database error occurred
                                OK = True
                            End If
                        End If

                        If (OK = False) Then
                            'Set the cache item values to write
                            CacheItem = New dbStaticCache
                            CacheItem.DialCode = DialCode
                            CacheItem.IPAddr = IPAddr
                            CacheItem.Channel = Channel
                            CacheItem.DevType = DevType

                            ' A write is made only when at least one stored value differs.
                            ' Identical values leave AnyChanged False, and the update flag is not
                            ' set.
                            If (EntryExists = True) Then
                                'Check the old values to be certain that all
                                ' values are the same (to verify that the 
                                ' request to change is in fact to change this
                                ' one entry.
                                If ((ExistingEntry.DialCode <> DialCode) _
                                  Or (ExistingEntry.IPAddr <> IPAddr) _
                                  Or (ExistingEntry.Channel <> Channel) _
                                  Or (ExistingEntry.DevType <> DevType)) Then

                                    If (dbAccess.UpdateStaticCache(OldCode, CacheItem) = True) Then
                                        AnyChanged = True
                                    Else
                                        'A database error occurred
                                        OK = True
                                    End If
                                End If
                                ' These two calls run whether or not the cache row was updated.
                                dbAccess.DeleteStaticEntryByID(OldCode)
                                dbAccess.DeleteStaticEntryByID(DialCode)
                            Else
                                'This entry does not exist - call the add function
                                If (dbAccess.AddStaticCache(CacheItem) = True) Then
                                    AnyChanged = True
                                Else
                                    'A database error occurred
                                    OK = True
                                End If
                            End If
                        End If

                    End If

                    ' The flag is set again even if it was already set, so the changed data is
                    ' always recalculated and downloaded.
                    If (AnyChanged = True) Then
                        'Something in the database list has changed, but could have
                        ' been changed prior to dbUpdateRequired flag being set.
                        ' Therefore set the flag to True so that re-calculation
                        ' and re-download of sectional data occurs
                        dbAccess.SetUpdateRequiredForStaticCache()
                    End If

                End If
            End If

            Return Not (OK)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the stored code length. A ChangeTime of 0 keeps the current value, which defaults to
    ''' 3. A ChangeTime of 1 with a length from 1 to 11 adopts that length. Any other combination
    ''' opens the length form, for example ChangeTime 1 with length 12. Returns False only when the
    ''' read fails or throws.
    ''' </summary>
    Public Function SetCurrentCodeLength() As Boolean

        Dim OK As Boolean
        Dim CodeLength As Integer
        Dim ChangeTime As Integer
        Dim CodeLenForm As frmDialCodeLength

        Try
            OK = False
            If (dbAccess.GetDialCodeLength(CodeLength, ChangeTime)) Then
                If ChangeTime = 0 Then
                    OK = True
                Else
                    If ChangeTime = 1 Then
                        If CodeLength >= 1 And CodeLength <= 11 Then
                            'Get the current value
                            CURRENT_CODE_LENGTH = CodeLength
                            OK = True
                        End If
                    End If
                    If Not OK Then
                        CodeLenForm = New frmDialCodeLength
                        CodeLenForm.FoundConflicts = True
                        CodeLenForm.ShowDialog()
                        CodeLenForm.Dispose()
                        CodeLenForm = Nothing
                        ' After the form closes the result is True whatever was chosen.
                        OK = True
                    End If
                End If
            End If

            Return OK

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Module
