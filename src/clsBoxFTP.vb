' Transfers configuration files between this program and a networked device over FTP, and uploads
' firmware to it. Each public method fails at once if the shared FTPClient is already connected.
' Otherwise it sets host, timeout and active or passive mode, logs in and changes to the device's
' working directory before any transfer. The scan and update methods first read FileNames(0) from
' the device and check its macaddr against the expected MacNum. They then walk the remaining
' FileNames entries in a fixed order, choose which apply from DEVINFO(DevType) flags, and stop at
' the first failure. Each scan and update transfer goes through a get or put helper that
' reconnects once and retries, while event handlers wired in the constructor copy every FTP
' command and reply into the current run's log.
Option Strict On
Option Explicit On

Imports EnterpriseDT.Net
Imports EnterpriseDT.Net.Ftp
Imports System.Net.Sockets

''' <summary>
''' One instance holds one FTPClient and one log writer shared by all public methods; because each
''' method checks IsConnected on entry, a call that starts while another call on the same instance
''' still has its session open returns False without transferring anything.
''' </summary>
Public Class clsBoxFTP
    Implements IDisposable

    ''' <summary>
    ''' Same parameter list and return type as GetAllFilesFromBox, so that method can be bound to
    ''' this delegate.
    ''' </summary>
    Public Delegate Function GetFilesDelegate(ByVal IPAddr As String, _
                                                  ByVal FileLocation As String, _
                                                  ByVal MacNum As String, _
                                                  ByVal DevType As Integer, _
                                                  ByVal FTPMode As Integer) _
                                              As Boolean

    ''' <summary>
    ''' Same parameter list and return type as WriteAllFilesToBox, including the ByRef WroteNetwork
    ''' flag that passes back whether FileNames(7) was uploaded.
    ''' </summary>
    Public Delegate Function WriteFilesDelegate(ByVal IPAddr As String, _
                                                ByVal FileLocation As String, _
                                                ByVal MacNum As String, _
                                                ByVal DevType As Integer, _
                                                ByVal FTPMode As Integer, _
                                                ByVal NumChannels As Integer, _
                                                ByVal NumInputs As Integer, _
                                                ByVal NumRelays As Integer, _
                                                ByRef WroteNetwork As Boolean) _
                                              As Boolean

    ''' <summary>
    ''' Applied to the client's Timeout before every connect; the reconnect inside the retry helpers
    ''' reuses whatever value is already on the client.
    ''' </summary>
    Private Const FTPTimeout As Integer = 5000
    ''' <summary>
    ''' Working directory for configuration files on the device; the retry helpers change back into
    ''' it after reconnecting, because a new FTP login does not carry over the previous session's
    ''' directory.
    ''' </summary>
    Private Const BoxFileDir As String = "/mnt"
    ''' <summary>
    ''' Log file names appended to FileLocation: scans write GetLog and updates write PutLog, each
    ''' started fresh per call with appending turned off.
    ''' </summary>
    Private Const GetLog As String = "scan.log"
    Private Const PutLog As String = "update.log"

    ''' <summary>
    ''' Credentials are set once in the constructor and used both by the public methods' logins and
    ''' by the reconnect inside the retry helpers.
    ''' </summary>
    Private UserName As String
    Private Passwd As String
    ''' <summary>
    ''' Set on the first Dispose call so later calls do nothing.
    ''' </summary>
    Private Disposed As Boolean

    ''' <summary>
    ''' Shared by every method; its RemoteHost, Timeout and ConnectMode persist between calls, which
    ''' is what lets the retry helpers reconnect without being told the host.
    ''' </summary>
    Private myFTP As FTPClient
    Private myLog As clsLogWriter

    ''' <summary>
    ''' Exceptions here are written to ErrorLog rather than raised. Handlers are attached last
    ''' because AddEventHandlers dereferences myFTP, which must already exist.
    ''' </summary>
    Public Sub New()
        Try
            UserName = "root"
            Passwd = "<device-password>"
            myLog = New clsLogWriter
            myFTP = New FTPClient
            AddEventHandlers()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            If Not Disposed Then
                Disposed = True
                ' Detaching before dropping the references means the client no longer holds
                ' delegates pointing back at this object.
                RemoveEventHandlers()
                myFTP = Nothing
                myLog = Nothing
            End If
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Routes both outgoing commands and incoming replies to the same handler, so the log shows the
    ''' whole dialogue in the order it happened. Returns False after logging if attaching throws,
    ''' for example when myFTP is Nothing.
    ''' </summary>
    Private Function AddEventHandlers() As Boolean
        Try
            AddHandler myFTP.CommandSent, AddressOf LogFTPCommand
            AddHandler myFTP.ReplyReceived, AddressOf LogFTPCommand
            AddEventHandlers = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddEventHandlers = False
        End Try
    End Function

    ''' <summary>
    ''' Mirror of AddEventHandlers; failures only return False, with nothing logged. Dispose is its
    ''' only caller here.
    ''' </summary>
    Private Function RemoveEventHandlers() As Boolean
        Try
            RemoveHandler myFTP.CommandSent, AddressOf LogFTPCommand
            RemoveHandler myFTP.ReplyReceived, AddressOf LogFTPCommand
            RemoveEventHandlers = True
        Catch ex As Exception
            RemoveEventHandlers = False
        End Try
    End Function

    ''' <summary>
    ''' Writes each command or reply text to myLog, so it lands in whichever file the current public
    ''' method assigned to LogFile before connecting.
    ''' </summary>
    Private Sub LogFTPCommand(ByVal sender As Object, _
                              ByVal e As FTPMessageEventArgs)

        Try
            myLog.WriteMessage(e.Message)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads RemoteFile to LocalPath over the already open session, with at most two attempts.
    ''' If the first attempt fails for any reason other than an FTP 550 reply, it quits the session
    ''' if still connected, waits 500 ms, connects and logs in again and returns to BoxFileDir in
    ''' ASCII mode. It then tries once more. Returns True only when a Get completed without
    ''' throwing.
    ''' </summary>
    Private Function PerformGetWithRetry(ByVal LocalPath As String, _
                                         ByVal RemoteFile As String, _
                                         ByRef MissingFile As Boolean) _
                                     As Boolean
        Dim Passes As Integer
        Dim Reconnected As Boolean
        Dim Success As Boolean
        Try
            Success = False
            ' Reset on entry because callers pass the same IsMissing variable to every call.
            MissingFile = False
            Reconnected = False
            For Passes = 1 To 2
                Try
                    Dim DoGet As Boolean
                    DoGet = False
                    ' Pass 2 transfers only if the reconnect finished and the client reports a
                    ' live connection. If Connect, Login or ChDir threw during the reconnect,
                    ' Reconnected stays False and the function returns False without a second
                    ' attempt.
                    If Passes = 1 Then
                        DoGet = True
                    ElseIf (Reconnected) AndAlso (myFTP.IsConnected) Then
                        DoGet = True
                    End If
                    If DoGet Then
                        myFTP.Get(LocalPath, RemoteFile)
                        Success = True
                    End If
                Catch ex As FTPException
                    ' 550 is FTP's file-unavailable reply: only that code marks the file as
                    ' missing, and any other FTP error goes on to the reconnect and retry like any
                    ' other exception.
                    If ex.ReplyCode = 550 Then
                        MissingFile = True
                    End If
                    myLog.WriteException(ex)
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
                Try
                    ' A missing file ends the loop without retrying, since asking again would only
                    ' repeat the same 550. Callers decide from MissingFile whether that absence is
                    ' acceptable.
                    If (Success = True) Or _
                                     (MissingFile = True) Then
                        Exit For
                    End If
                    If Passes = 1 Then
                        If myFTP.IsConnected Then
                            ' Quit gets its own Try so that a failed goodbye on a broken session
                            ' does not skip the reconnect below.
                            Try
                                myFTP.Quit()
                            Catch ex As Exception
                                myLog.WriteException(ex)
                            End Try
                        End If
                        Threading.Thread.Sleep(500)
                        myFTP.Connect()
                        myFTP.Login(UserName, Passwd)
                        myFTP.ChDir(BoxFileDir)
                        ' Transfer type is restored along with the directory because the new
                        ' session starts without either. ASCII matches what the scan and update
                        ' methods set before their first transfer.
                        myFTP.TransferType = FTPTransferType.ASCII
                        Reconnected = True
                    End If
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
            Next
            ' Example: the first Get throws a timeout, the reconnect succeeds and the second Get
            ' completes, so Success is True and the caller moves on to the next file.
            PerformGetWithRetry = Success
        Catch ex As Exception
            myLog.WriteException(ex)
            PerformGetWithRetry = Success
        End Try
    End Function

    ''' <summary>
    ''' Upload counterpart of PerformGetWithRetry with the same two-pass reconnect and retry but no
    ''' missing-file case. Any failure on the first pass, FTP error replies included, leads to one
    ''' reconnect and one more Put, and True is returned only if a Put completed.
    ''' </summary>
    Private Function PerformPutWithRetry(ByVal LocalPath As String, _
                                         ByVal RemoteFile As String) _
                                     As Boolean
        Dim Passes As Integer
        Dim Reconnected As Boolean
        Dim Success As Boolean
        Try
            Success = False
            Reconnected = False
            For Passes = 1 To 2
                Try
                    Dim DoGet As Boolean
                    DoGet = False
                    If Passes = 1 Then
                        DoGet = True
                    ElseIf (Reconnected) AndAlso (myFTP.IsConnected) Then
                        DoGet = True
                    End If
                    If DoGet Then
                        myFTP.Put(LocalPath, RemoteFile)
                        Success = True
                    End If
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
                Try
                    If (Success = True) Then
                        Exit For
                    End If
                    If Passes = 1 Then
                        If myFTP.IsConnected Then
                            Try
                                myFTP.Quit()
                            Catch ex As Exception
                                myLog.WriteException(ex)
                            End Try
                        End If
                        Threading.Thread.Sleep(500)
                        myFTP.Connect()
                        myFTP.Login(UserName, Passwd)
                        myFTP.ChDir(BoxFileDir)
                        myFTP.TransferType = FTPTransferType.ASCII
                        Reconnected = True
                    End If
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
            Next
            PerformPutWithRetry = Success
        Catch ex As Exception
            myLog.WriteException(ex)
            PerformPutWithRetry = Success
        End Try
    End Function

    ''' <summary>
    ''' Downloads a device's configuration files into FileLocation, which is joined to each name by
    ''' plain concatenation and so must end with a path separator; for example C:\scan\ joined with
    ''' scan.log gives C:\scan\scan.log. Returns True only when every required file arrived and the
    ''' device's macaddr matched MacNum. The first failure stops all later downloads, and files
    ''' fetched before it stay in FileLocation.
    ''' </summary>
    Public Function GetAllFilesFromBox(ByVal IPAddr As String, _
                                       ByVal FileLocation As String, _
                                       ByVal MacNum As String, _
                                       ByVal DevType As Integer, _
                                       ByVal FTPMode As Integer) _
                                   As Boolean
        Dim Failure As Boolean
        Dim ConnectionProblem As Boolean
        Dim LocalPath As String
        Dim Buffer As String
        Dim i As Integer
        Dim FileName As String
        Dim Message As String
        Dim IsMissing As Boolean
        Dim NumChan As Integer
        Dim NumInput As Integer
        Dim NumRel As Integer
        Dim NewMac As String
        Try
            Failure = False
            ConnectionProblem = False

            ' A connected client means another session on this instance is still open. The call
            ' fails without logging, and ConnectionProblem keeps the Finally block from quitting
            ' that other session.
            If myFTP.IsConnected Then
                Failure = True
                ConnectionProblem = True
            Else
                ' The log file is assigned before connecting so the dialogue from Connect and
                ' Login is captured in it.
                myLog.LogFile = FileLocation & GetLog
                myLog.AppendFile = False

                Message = "Scan Log for " & MacNum & _
                              " at IP Address " & IPAddr
                myLog.WriteMessage(Message)

                myFTP.RemoteHost = IPAddr
                myFTP.Timeout = FTPTimeout
                ' FTP_ACTIVE selects active mode; any other FTPMode value falls back to passive.
                If FTPMode = FTP_ACTIVE Then
                    myFTP.ConnectMode = FTPConnectMode.ACTIVE
                Else
                    myFTP.ConnectMode = FTPConnectMode.PASV
                End If
                ' Connect, Login and ChDir are not retried: if one throws, control jumps to the
                ' Catch and the call returns False.
                myFTP.Connect()
                myFTP.Login(UserName, Passwd)
                myFTP.ChDir(BoxFileDir)
                myFTP.TransferType = FTPTransferType.ASCII

                ' Every later step repeats the Not Failure guard, so the first failed step makes
                ' all the rest do nothing.
                If Not Failure Then
                    ' FileNames(0) comes first because its contents decide whether to go on and
                    ' how many per-item files to fetch.
                    LocalPath = FileLocation & FileNames(0)
                    If Not PerformGetWithRetry(LocalPath, _
                                               FileNames(0), _
                                               IsMissing) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    ' Checked even after a successful Get, so a missing local copy is reported in
                    ' the log with a clear message before any read is tried.
                    If Not (IO.File.Exists(LocalPath)) Then
                        Failure = True
                        Message = "Unable to retreive '" & _
                                      FileNames(0) & "' from device"
                        myLog.WriteMessage(Message)
                    Else
                        If Not (ReadCompleteFile(LocalPath, Buffer)) Then
                            Failure = True
                            Message = "Unable to read or access '" & _
                                          FileNames(0) & "'"
                            myLog.WriteMessage(Message)
                        Else
                            ' Val reads a leading number and gives 0 for a missing or non-numeric
                            ' value, so an absent key makes the matching loop below run zero
                            ' times; a channels value of 4 gives NumChan 4 and four channel files.
                            NumChan = CInt(Val(GetItemValue(Buffer, _
                                                            "channels")))
                            NumInput = CInt(Val(GetItemValue(Buffer, _
                                                             "inputs")))
                            NumRel = CInt(Val(GetItemValue(Buffer, _
                                                           "relays")))
                            NewMac = GetItemValue(Buffer, _
                                                  "macaddr")
                            ' The device's address is normalized with FixMacForTool and compared
                            ' without regard to letter case. A mismatch stops the scan before any
                            ' other file is downloaded.
                            NewMac = FixMacForTool(NewMac)
                            If UCase(NewMac) <> UCase(MacNum) Then
                                Failure = True
                                Message = "MacNum from '" & _
                                            FileNames(0) & _
                                            "' does not match.  " & _
                                            "Value retreived = '" & _
                                            NewMac & "'"
                                myLog.WriteMessage(Message)
                            End If
                        End If
                    End If
                End If

                If Not Failure Then
                    ' FileNames(1) is optional on a scan: a 550 reply leaves Failure unset, but
                    ' any other failed download ends the scan.
                    LocalPath = FileLocation & FileNames(1)
                    If Not PerformGetWithRetry(LocalPath, _
                                               FileNames(1), _
                                               IsMissing) Then
                        If Not IsMissing Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    ' Devices flagged Use848Values skip the per-channel, per-input and per-relay
                    ' files and fetch FileNames(12) and FileNames(13) further down instead.
                    If Not (DEVINFO(DevType).Use848Values) Then
                        For i = 1 To NumChan
                            ' The inner guard lets the loop run out its remaining counts without
                            ' transferring once any item has failed.
                            If Not Failure Then
                                ' FileNames(2) is a format pattern filled with the 1-based index;
                                ' with NumChan 3 the loop fetches the names produced for 1, 2 and
                                ' 3.
                                FileName = String.Format(FileNames(2), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformGetWithRetry(LocalPath, _
                                                           FileName, _
                                                           IsMissing) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    If Not (DEVINFO(DevType).Use848Values) Then
                        For i = 1 To NumInput
                            If Not Failure Then
                                FileName = String.Format(FileNames(3), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformGetWithRetry(LocalPath, _
                                                           FileName, _
                                                           IsMissing) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    If Not (DEVINFO(DevType).Use848Values) Then
                        For i = 1 To NumRel
                            If Not Failure Then
                                FileName = String.Format(FileNames(4), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformGetWithRetry(LocalPath, _
                                                           FileName, _
                                                           IsMissing) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    ' Group cache, static cache, CID ringing, code translation and relay group
                    ' files are each fetched only when DEVINFO(DevType) reports the matching
                    ' feature.
                    If DEVINFO(DevType).HasGroupCache Then
                        LocalPath = FileLocation & FileNames(5)
                        If Not PerformGetWithRetry(LocalPath, _
                                                   FileNames(5), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasStaticCache Then
                        LocalPath = FileLocation & FileNames(6)
                        If Not PerformGetWithRetry(LocalPath, _
                                                   FileNames(6), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    ' FileNames(7) and FileNames(8) are required for every device type.
                    LocalPath = FileLocation & FileNames(7)
                    If Not PerformGetWithRetry(LocalPath, _
                                               FileNames(7), _
                                               IsMissing) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    LocalPath = FileLocation & FileNames(8)
                    If Not PerformGetWithRetry(LocalPath, _
                                                FileNames(8), _
                                               IsMissing) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasCIDRinging Then
                        LocalPath = FileLocation & FileNames(9)
                        If Not PerformGetWithRetry(LocalPath, _
                                                    FileNames(9), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasCodeTranslation Then
                        LocalPath = FileLocation & FileNames(10)
                        If Not PerformGetWithRetry(LocalPath, _
                                                    FileNames(10), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                ' FileNames(11) is optional on a scan, handled like FileNames(1): only a 550 reply
                ' is tolerated.
                If Not Failure Then
                    LocalPath = FileLocation & FileNames(11)
                    If Not PerformGetWithRetry(LocalPath, _
                                               FileNames(11), _
                                               IsMissing) Then
                        If Not IsMissing Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).Use848Values Then
                        LocalPath = FileLocation & FileNames(12)
                        If Not PerformGetWithRetry(LocalPath, _
                                                    FileNames(12), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).Use848Values Then
                        LocalPath = FileLocation & FileNames(13)
                        If Not PerformGetWithRetry(LocalPath, _
                                                       FileNames(13), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasRelayGroups Then
                        LocalPath = FileLocation & FileNames(14)
                        If Not PerformGetWithRetry(LocalPath, _
                                                   FileNames(14), _
                                                   IsMissing) Then
                            Failure = True
                        End If
                    End If
                End If
            End If

            ' Reached only when nothing threw; the result is the inverse of the step-by-step
            ' Failure flag.
            GetAllFilesFromBox = Not (Failure)
        Catch ex As Exception
            ' Exceptions, including a failed Connect or Login, are written to the scan log and
            ' turn into a False result.
            If ConnectionProblem = False Then
                myLog.WriteException(ex)
            End If
            GetAllFilesFromBox = False
        Finally
            ' Quits only a session this call opened; a session found open on entry is left alone.
            If (myFTP.Connected) And (ConnectionProblem = False) Then
                Try
                    myFTP.Quit()
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uploads configuration files from FileLocation to the device, after first confirming the
    ''' device's macaddr matches MacNum. The order and the DEVINFO feature checks are the same as in
    ''' GetAllFilesFromBox, but the item counts come from the caller instead of the device file.
    ''' Every selected file is required, FileNames(1) and FileNames(11) included. The first failed
    ''' upload stops the rest, which can leave the device with only some of its files replaced.
    ''' </summary>
    Public Function WriteAllFilesToBox(ByVal IPAddr As String, _
                                       ByVal FileLocation As String, _
                                       ByVal MacNum As String, _
                                       ByVal DevType As Integer, _
                                       ByVal FTPMode As Integer, _
                                       ByVal NumChannels As Integer, _
                                       ByVal NumInputs As Integer, _
                                       ByVal NumRelays As Integer, _
                                       ByRef WroteNetwork As Boolean) _
                                   As Boolean
        Dim Failure As Boolean
        Dim ConnectionProblem As Boolean
        Dim LocalPath As String
        Dim Buffer As String
        Dim i As Integer
        Dim FileName As String
        Dim Message As String
        Dim IsMissing As Boolean
        Dim NewMac As String
        Dim RetVal As Boolean
        Try
            Failure = False
            ConnectionProblem = False
            ' Cleared first so a refused or early failed call reports that no network file was
            ' written.
            WroteNetwork = False

            If myFTP.IsConnected Then
                Failure = True
                ConnectionProblem = True
            Else
                myLog.LogFile = FileLocation & PutLog
                myLog.AppendFile = False

                Message = "Update Log for " & MacNum & _
                              " at IP Address " & IPAddr
                myLog.WriteMessage(Message)

                myFTP.RemoteHost = IPAddr
                myFTP.Timeout = FTPTimeout
                If FTPMode = FTP_ACTIVE Then
                    myFTP.ConnectMode = FTPConnectMode.ACTIVE
                Else
                    myFTP.ConnectMode = FTPConnectMode.PASV
                End If
                myFTP.Connect()
                myFTP.Login(UserName, Passwd)
                myFTP.ChDir(BoxFileDir)
                myFTP.TransferType = FTPTransferType.ASCII

                If Not Failure Then
                    '*** Get the factory mac and make sure it matches before
                    '    overwriting anything
                    LocalPath = FileLocation & "factory.tmp"
                    ' The factory file is downloaded under a temporary name so it does not
                    ' overwrite the local FileNames(0) copy. Deleting any old temporary file first
                    ' keeps the File.Exists check below from passing on a stale copy.
                    RemoveFile(LocalPath)
                    If Not PerformGetWithRetry(LocalPath, _
                                               FileNames(0), _
                                               IsMissing) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    If Not (IO.File.Exists(LocalPath)) Then
                        Failure = True
                        Message = "Unable to retreive '" & _
                                     FileNames(0) & "' from device"
                        myLog.WriteMessage(Message)
                    Else
                        RetVal = ReadCompleteFile(LocalPath, Buffer)
                        ' The temporary copy is deleted whether or not it could be read; keeping
                        ' the read result in RetVal lets the decision come after the cleanup.
                        RemoveFile(LocalPath)
                        If Not RetVal Then
                            Failure = True
                            Message = "Unable to read or access '" & _
                                          FileNames(0) & "'"
                            myLog.WriteMessage(Message)
                        Else
                            NewMac = GetItemValue(Buffer, "macaddr")
                            NewMac = FixMacForTool(NewMac)
                            If UCase(NewMac) <> UCase(MacNum) Then
                                Failure = True
                                Message = "MacNum from '" & _
                                               FileNames(0) & _
                                               "' does not match.  " & _
                                               "Value retreived = '" & _
                                               NewMac & "'"
                                myLog.WriteMessage(Message)
                            End If
                        End If
                    End If
                End If

                If Not Failure Then
                    LocalPath = FileLocation & FileNames(1)
                    ' Uploads start with FileNames(1); FileNames(0) is only read for the address
                    ' check and is never written.
                    If Not PerformPutWithRetry(LocalPath, _
                                               FileNames(1)) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    If Not (DEVINFO(DevType).Use848Values) Then
                        ' Loop counts are the caller's NumChannels, NumInputs and NumRelays; a
                        ' count of 0 uploads nothing of that kind.
                        For i = 1 To NumChannels
                            If Not Failure Then
                                FileName = String.Format(FileNames(2), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformPutWithRetry(LocalPath, _
                                                           FileName) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    If Not (DEVINFO(DevType).Use848Values) Then
                        For i = 1 To NumInputs
                            If Not Failure Then
                                FileName = String.Format(FileNames(3), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformPutWithRetry(LocalPath, _
                                                           FileName) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    If Not (DEVINFO(DevType).Use848Values) Then
                        For i = 1 To NumRelays
                            If Not Failure Then
                                FileName = String.Format(FileNames(4), _
                                                         i)
                                LocalPath = FileLocation & FileName
                                If Not PerformPutWithRetry(LocalPath, _
                                                           FileName) Then
                                    Failure = True
                                End If
                            End If
                        Next
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasGroupCache Then
                        LocalPath = FileLocation & FileNames(5)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(5)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasStaticCache Then
                        LocalPath = FileLocation & FileNames(6)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(6)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    LocalPath = FileLocation & FileNames(7)
                    If Not PerformPutWithRetry(LocalPath, _
                                               FileNames(7)) Then
                        Failure = True
                    Else
                        ' Set only after FileNames(7) uploads, so the caller can tell the network
                        ' file changed even when a later upload fails and the call returns False.
                        WroteNetwork = True
                    End If
                End If

                If Not Failure Then
                    LocalPath = FileLocation & FileNames(8)
                    If Not PerformPutWithRetry(LocalPath, _
                                               FileNames(8)) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasCIDRinging Then
                        LocalPath = FileLocation & FileNames(9)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(9)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasCodeTranslation Then
                        LocalPath = FileLocation & FileNames(10)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(10)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    LocalPath = FileLocation & FileNames(11)
                    If Not PerformPutWithRetry(LocalPath, _
                                               FileNames(11)) Then
                        Failure = True
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).Use848Values Then
                        LocalPath = FileLocation & FileNames(12)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(12)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).Use848Values Then
                        LocalPath = FileLocation & FileNames(13)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(13)) Then
                            Failure = True
                        End If
                    End If
                End If

                If Not Failure Then
                    If DEVINFO(DevType).HasRelayGroups Then
                        LocalPath = FileLocation & FileNames(14)
                        If Not PerformPutWithRetry(LocalPath, _
                                                   FileNames(14)) Then
                            Failure = True
                        End If
                    End If
                End If
            End If

            WriteAllFilesToBox = Not (Failure)
        Catch ex As Exception
            ' Failures, including a failed Connect or Login, are written to the update log and the
            ' call returns False; WroteNetwork keeps whatever value it had reached.
            If ConnectionProblem = False Then
                myLog.WriteException(ex)
            End If
            WriteAllFilesToBox = False
        Finally
            ' Same rule as the scan: only a session this call opened is closed.
            If (myFTP.Connected) And (ConnectionProblem = False) Then
                Try
                    myFTP.Quit()
                Catch ex As Exception
                    myLog.WriteException(ex)
                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uploads one local file to /tmp on the device in binary mode, with no address check and no
    ''' retry. Errors go to ErrorLog rather than to a per-run log file.
    ''' </summary>
    Public Function WriteFirmwareToBox(ByVal IPAddr As String, _
                                       ByVal FileName As String, _
                                       ByVal RemoteFile As String, _
                                       ByVal FTPMode As Integer) _
                                   As Boolean
        Dim ConnectionProblem As Boolean
        Dim Failure As Boolean
        Try
            Failure = False
            ConnectionProblem = False
            If myFTP.IsConnected Then
                Failure = True
                ConnectionProblem = True
            Else
                myLog.LogFile = ""
                myFTP.RemoteHost = IPAddr
                myFTP.Timeout = FTPTimeout
                If FTPMode = FTP_ACTIVE Then
                    myFTP.ConnectMode = FTPConnectMode.ACTIVE
                Else
                    myFTP.ConnectMode = FTPConnectMode.PASV
                End If
                myFTP.Connect()
                myFTP.Login(UserName, Passwd)
                myFTP.ChDir("/tmp")
                ' Binary mode sends the file's bytes unchanged, whereas the configuration
                ' transfers use ASCII mode.
                myFTP.TransferType = FTPTransferType.BINARY
                myFTP.Put(FileName, _
                          RemoteFile)
            End If

            WriteFirmwareToBox = Not (Failure)
        Catch ex As SocketException
            ' Socket errors with code 10065 are not logged; like every other error here they still
            ' return False.
            If ex.ErrorCode <> 10065 Then
                ErrorLog.WriteException(ex)
            End If
            WriteFirmwareToBox = False
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            WriteFirmwareToBox = False
        Finally
            ' Closes only a session this call opened, as in the scan and update methods.
            If (myFTP.Connected) And (ConnectionProblem = False) Then
                Try
                    myFTP.Quit()
                Catch ex As Exception
                    ErrorLog.WriteException(ex)
                End Try
            End If
        End Try
    End Function
End Class

''' <summary>
''' Categories of codes, numbered UnknownCode 0 through RelayGroupCode 10; the explicit values keep
''' each member's integer fixed regardless of declaration order.
''' </summary>
Public Enum CodeTypes As Integer
    UnknownCode = 0
    ChannelCode = 1
    StaticCacheCode = 2
    GroupCacheCode = 3
    TranslateCode = 4
    AutoDestCode = 5
    FwdBusyCode = 6
    FwdNoAnswerCode = 7
    CIDDestCode = 8
    TranslateDestCode = 9
    RelayGroupCode = 10
End Enum

''' <summary>
''' Kinds of conflict, numbered ConflictUnknown 0 through ConflictRelayGroup 9, with explicit values
''' so each member's integer does not depend on its position.
''' </summary>
Public Enum ConflictTypes As Integer
    ConflictUnknown = 0
    ConflictStatic = 1
    ConflictGroup = 2
    ConflictCID = 3
    ConflictCodeTrans = 4
    ConflictNetwork = 5
    ConflictDialCode = 6
    ConflictCodeLength = 7
    ConflictIPAddr = 8
    ConflictRelayGroup = 9
End Enum

''' <summary>
''' Device conditions, with AnyDevice 0 as the unconditional member; several members share names
''' with the DEVINFO feature flags used above.
''' </summary>
Public Enum DevConditionTypes As Integer
    AnyDevice = 0
    ChannelAutoDest = 1
    ChannelCallFwd = 2
    CIDRinging = 3
    CodeTranslation = 4
    GroupCache = 5
    GroupMembers = 6
    RelayGroups = 7
    StaticCache = 8
End Enum

''' <summary>
''' Operating states, with StateForAny 0 as the unconditional member and explicit integers for the
''' rest.
''' </summary>
Public Enum StateConditionTypes As Integer
    StateForAny = 0
    StateForAssignIP = 1
    StateForFirmware = 2
    StateForGettingFiles = 3
    StateForReset = 4
    StateForSingleScan = 5
    StateForUpdate = 6
End Enum
