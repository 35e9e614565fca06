' Runs one device scan while the form is shown and closes the form when the scan is done. Load
' reads the thread and FTP settings and then arms Timer1, so the scan starts only after the form
' is on screen. PerformScan prepares the database rows for the mode picked by SetScanAll,
' SetScanMissing or SetScanSingle. It then runs a UDP discovery and fetches device files on a
' background delegate while the UI thread pumps messages. GetAllDeviceFiles keeps up to
' m_MaxThreads FTP transfers running, and WaitForAndProcessThread collects each one as it
' finishes. Canceled is polled between steps, and every status update goes through
' UpdateStatusDisplay, which marshals to the UI thread.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports VIP102Tool.DataItems

Public Class frmScan

    ''' <summary>
    ''' Upper limit on FTP transfers running at once. Load replaces it with the stored net option
    ''' and clamps it to 1 to 64, which keeps the wait list within the 64 handles that
    ''' WaitHandle.WaitAny accepts.
    ''' </summary>
    Private m_MaxThreads As Integer = 20
    ''' <summary>
    ''' Passed unchanged to every GetAllFilesFromBox call; it is never read here.
    ''' </summary>
    Private m_FTPMode As Integer = 0
    ''' <summary>
    ''' The three mode flags are set together by the Set methods, which leave exactly one of them
    ''' True. m_ScanAll is read only when deciding whether to remove conflicting unknown boxes.
    ''' </summary>
    Private m_ScanAll As Boolean = True
    Private m_ScanSingle As Boolean = False
    Private m_ScanMissing As Boolean = False
    ''' <summary>
    ''' MAC of the one box to scan in single mode; it is empty in the other modes.
    ''' </summary>
    Private m_SingleMac As String = ""

#Region "Public Data Members"

    ''' <summary>
    ''' Set by the Cancel button and polled by the scan steps. Load resets it, and the caller can
    ''' read it after the form closes.
    ''' </summary>
    Public Canceled As Boolean
    ''' <summary>
    ''' Outcome of PerformScan, left for the caller to read once the form has closed.
    ''' </summary>
    Public ScanResult As Boolean

#End Region

#Region "Form Load"

    Private Sub frmScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim NetOption As dbNetOption

        Try

            Timer1.Enabled = False

            Canceled = False
            ScanResult = False

            ' If the options cannot be read, the defaults of 20 threads and mode 0 stay in place.
            If dbAccess.GetNetOptions(NetOption) = True Then
                m_MaxThreads = NetOption.MaxThreads
                m_FTPMode = NetOption.FTPMode
            End If
            ' Clamps the thread limit. For example, a stored 0 becomes 20 and a stored 100 becomes
            ' 64.
            If m_MaxThreads <= 0 Then
                m_MaxThreads = 20
            End If
            If m_MaxThreads > 64 Then
                m_MaxThreads = 64
            End If

            ' Blanks the label and resets the bar to 0. SkipCanceled is False, so the text is
            ' written even if Canceled were set.
            Me.UpdateStatusDisplay("", 0, False)
            If m_ScanSingle = True Then
                Me.Text = "Scanning Device..."
            Else
                Me.Text = "Scanning For Devices..."
            End If

            ' Starting the scan from a timer tick lets Load return, so the form is painted before
            ' the long scan blocks it.
            Timer1.Enabled = True

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Only raises the flag. The scan stops at its next check, and transfers already started are
    ''' still awaited. Later progress updates pass SkipCanceled True, so this message stays on the
    ''' label.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try

            Canceled = True
            lblStatus.Text = "Please wait while communications are being closed..."
            lblStatus.Refresh()

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim MsgText As String

        Try

            ' The timer is disabled first so the scan runs exactly once. The Finally block closes
            ' the form whether the scan returned or threw.
            Timer1.Enabled = False
            ScanResult = PerformScan()
            If ScanResult = False Then
                If m_ScanSingle = True Then
                    MsgText = "Errors occurred during the scan and all data may not have been properly retreived."
                Else
                    MsgText = "Errors occurred during the scan and all devices or data may not have been properly retreived."
                End If
                MsgBox(MsgText, MsgBoxStyle.Exclamation, "Scanning Error")
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        Finally

            Me.Close()

        End Try

    End Sub

#Region "Perform Scan"

    ''' <summary>
    ''' Runs every step even after an earlier one fails, collecting failures in HadError, and
    ''' returns True only if no step reported failure. Cancelling skips discovery and file
    ''' retrieval, but the conflict checks, synchronization, cache rebuild and display refresh still
    ''' run.
    ''' </summary>
    Private Function PerformScan() As Boolean

        Dim CacheChanged As Boolean
        Dim Result As Boolean
        Dim HadError As Boolean
        Dim HasConflicts As Boolean
        Dim GetFilesDeleg As GetAllDeviceFilesDelegate
        Dim Iasync As IAsyncResult
        Dim Scanner As clsUDPComm

        Try

            HadError = False
            Me.UpdateStatusDisplay("Preparing to scan...", 5, False)

            ' Single mode prepares only the chosen MAC. The other modes first delete boxes left in
            ' the unknown state and then prepare either the missing boxes or all boxes.
            If m_ScanSingle = True Then
                Result = dbAccess.PrepareBoxForScan(m_SingleMac)
                If Result = False Then
                    HadError = True
                End If
            Else
                ' Remove all unknown boxes that were not UPNP detected on the previous scan
                Result = dbAccess.DeleteAllBoxesByState(ScanStates.StateUnknown)
                If Result = False Then
                    HadError = True
                End If

                If m_ScanMissing = True Then
                    Result = dbAccess.PrepareAllMissingBoxesForScan()
                Else
                    Result = dbAccess.PrepareAllBoxesForScan()
                End If

                If Result = False Then
                    HadError = True
                End If
            End If

            ClearARPTable()

            If Canceled = False Then
                Scanner = New clsUDPComm
                ' The handler is attached only for the length of the discovery, and it is removed
                ' before Dispose so the form gets no events from that scanner afterwards.
                AddHandler Scanner.ScanStatusChanged, AddressOf Me.UpdateScanStatus

                ' Wraps the counter to 1 instead of adding past Integer.MaxValue, which would
                ' raise an OverflowException under the default checked arithmetic.
                If SCAN_COUNT = Integer.MaxValue Then
                    SCAN_COUNT = 1
                Else
                    SCAN_COUNT = SCAN_COUNT + 1
                End If

                If m_ScanSingle = True Then
                    Me.UpdateStatusDisplay("Scanning for device...", 10, False)
                    Result = Scanner.ScanForDevices(m_SingleMac, False, SCAN_COUNT)
                Else
                    Me.UpdateStatusDisplay("Scanning for devices...", 10, False)
                    ' An empty MAC means no single target. m_ScanMissing is passed through, while
                    ' single mode always passes False.
                    Result = Scanner.ScanForDevices("", m_ScanMissing, SCAN_COUNT)
                End If

                If Result = False Then
                    HadError = True
                End If

                RemoveHandler Scanner.ScanStatusChanged, AddressOf Me.UpdateScanStatus
                Scanner.Dispose()
                Scanner = Nothing

            End If

            Me.UpdateStatusDisplay("Checking for IP Address conflicts...", 35, False)

            ' Single mode skips removing conflicting unknown boxes, but every mode flags IP
            ' conflicts.
            If (m_ScanAll = True) Or (m_ScanMissing = True) Then
                Result = dbAccess.RemoveConflictingUnknownBoxes()
                If Result = False Then
                    HadError = True
                End If
            End If

            Result = dbAccess.FlagBoxesWithIPConflict()
            If Result = False Then
                HadError = True
            End If

            Me.UpdateStatusDisplay("Updating IP Address pool...", 37, False)

            ' The return value is ignored, so this step never changes the scan result.
            dbAccess.AddFoundAddressesToPool()

            If Canceled = False Then

                Me.UpdateStatusDisplay("Retreiving device data...", 40, False)

                ' GetAllDeviceFiles runs on a pool thread. Its status updates use Me.Invoke, which
                ' waits for the UI thread, so the loop must call DoEvents. If it did not, the
                ' worker would block on Invoke while this loop waits for IsCompleted. DoEvents
                ' also lets the Cancel click be handled.
                GetFilesDeleg = New GetAllDeviceFilesDelegate(AddressOf Me.GetAllDeviceFiles)
                Iasync = GetFilesDeleg.BeginInvoke(Nothing, Nothing)
                Do While Iasync.IsCompleted = False
                    System.Threading.Thread.Sleep(50)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                ' EndInvoke returns the worker's Boolean and rethrows any exception it raised,
                ' which the outer Catch then logs.
                Result = GetFilesDeleg.EndInvoke(Iasync)
                If Result = False Then
                    HadError = True
                End If

            End If

            Me.UpdateStatusDisplay("Analyzing Data...", 90, False)

            Result = dbAccess.RemoveAllUnloadedBoxData()
            If Result = False Then
                HadError = True
            End If

            Result = SetCurrentCodeLength()
            If Result = False Then
                HadError = True
            End If

            Me.UpdateStatusDisplay("Synchronizing Data...", 93, False)
            Result = dbAccess.SynchronizeData()
            If Result = False Then
                HadError = True
            End If

            Result = dbAccess.BuildStaticCache(CacheChanged, False)
            If Result = False Then
                HadError = True
            End If

            Me.UpdateStatusDisplay("Refreshing display...", 95, False)
            Result = frmMaine.DefInstance.RefreshDisplay(True, True, True, True)
            If Result = False Then
                HadError = True
            End If

            Me.UpdateStatusDisplay("Checking for data conflicts...", 98, False)
            Result = CheckForAllConflicts(False, False, HasConflicts)
            If Result = False Then
                HadError = True
            End If

            Me.UpdateStatusDisplay("Scan Complete", 100, False)

            ' True only if no step along the way set HadError.
            PerformScan = Not (HadError)

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            PerformScan = False

        End Try

    End Function

    ''' <summary>
    ''' Matches GetAllDeviceFiles so it can be started with BeginInvoke.
    ''' </summary>
    Private Delegate Function GetAllDeviceFilesDelegate() As Boolean

    ''' <summary>
    ''' While it runs, the function's own return value is used as an error flag, where True means a
    ''' failure. It is inverted at the end, so a failed box lookup returns False and zero boxes
    ''' return True.
    ''' </summary>
    Private Function GetAllDeviceFiles() As Boolean

        Dim BoxFTP As clsBoxFTP
        Dim BoxConditions As BoxConditions
        Dim BoxList As ArrayList
        Dim NumBoxes As Integer
        Dim iBox As Integer
        Dim Currbox As BOXITEM
        Dim Boxes() As dbBox
        Dim FilePath As String
        Dim MacNum As String
        Dim IPAddr As String
        Dim DevType As Integer
        Dim Result As Boolean
        Dim ThreadCreated As Boolean
        Dim IAsync As IAsyncResult
        Dim GetFilesDeleg As clsBoxFTP.GetFilesDelegate
        Dim CurrProgress As Integer
        Dim CurrIncrement As Integer
        Dim NumBeforeIncrement As Integer
        Dim ProgressStep As Integer
        Dim ProgressInterval As Integer
        Dim ScanState As Integer
        Dim Box As dbBox

        Try

            GetAllDeviceFiles = False

            BoxList = New ArrayList

            ' Single mode reads one box by MAC. Missing mode limits the query to boxes whose state
            ' allows getting files, and the full scan uses an empty condition.
            If m_ScanSingle = True Then
                Result = dbAccess.GetBox(Box, m_SingleMac)
            Else
                BoxConditions = New BoxConditions
                If m_ScanMissing = True Then
                    BoxConditions.StateCondition = StateConditionTypes.StateForGettingFiles
                End If
                Result = dbAccess.GetBoxes(Boxes, NumBoxes, BoxConditions)
            End If
            If Result = False Then
                GetAllDeviceFiles = True
            Else

                ' Wrapping the single box in a one-element array lets both modes share the loop
                ' below.
                If m_ScanSingle = True Then
                    ReDim Boxes(0)
                    Boxes(0) = Box
                    NumBoxes = 1
                End If

                If NumBoxes > 0 Then
                    ' Splits the bar range from its current value up to 90 across the boxes. With
                    ' the bar at 40, the range is 50. For 120 boxes, 50 < 120, so the bar moves 1
                    ' point every 3 boxes (120 / 50 rounded up). For 10 boxes, it moves 50 \ 10 = 5
                    ' points on every box and reaches 90.
                    ProgressInterval = 90 - Me.ProgressBar1.Value
                    If ProgressInterval < NumBoxes Then
                        ProgressStep = 1
                        NumBeforeIncrement = (NumBoxes + ProgressInterval - 1) \ ProgressInterval
                    Else
                        ProgressStep = ProgressInterval \ NumBoxes
                        NumBeforeIncrement = 1
                    End If
                    ' CurrProgress counts handled boxes for the "x of N" text, and CurrIncrement
                    ' counts calls since the bar last moved.
                    CurrProgress = 0
                    CurrIncrement = 0
                    For iBox = 0 To NumBoxes - 1

                        ThreadCreated = False

                        If Canceled = True Then
                            Exit For
                        End If

                        ' When the list is full, waits for one transfer to finish before starting
                        ' another, so no more than m_MaxThreads are ever outstanding. Each
                        ' collected transfer moves the progress once.
                        If BoxList.Count = m_MaxThreads Then
                            Result = WaitForAndProcessThread(BoxList)
                            If Result = False Then
                                GetAllDeviceFiles = True
                            End If
                            Me.UpdateGetFilesProgress(CurrProgress, _
                                CurrIncrement, NumBeforeIncrement, ProgressStep, NumBoxes)
                        End If

                        ' Checked again because the wait above can be long, and Cancel may have
                        ' been pressed meanwhile.
                        If Canceled = True Then
                            Exit For
                        End If

                        FilePath = ""
                        MacNum = Boxes(iBox).MacNum
                        IPAddr = Boxes(iBox).IPAddr
                        DevType = Boxes(iBox).DevType
                        ScanState = Boxes(iBox).ScanState
                        ' Boxes in a state that does not allow getting files start no transfer,
                        ' but they still count toward progress below.
                        If StateAllowsGettingFiles(ScanState) = True Then

                            FilePath = CreateDeviceDataDir(MacNum)
                            ' An empty path means the data directory could not be made. The box is
                            ' recorded as an error and skipped.
                            If FilePath = "" Then
                                GetAllDeviceFiles = True
                            Else
                                IAsync = Nothing
                                ' Each box gets its own clsBoxFTP and delegate, so running
                                ' transfers share no instance.
                                BoxFTP = New clsBoxFTP()
                                GetFilesDeleg = AddressOf BoxFTP.GetAllFilesFromBox
                                Try
                                    IAsync = GetFilesDeleg.BeginInvoke(IPAddr, FilePath, MacNum, _
                                        DevType, m_FTPMode, Nothing, Nothing)
                                Catch ex As Exception
                                    ErrorLog.WriteException(ex)
                                End Try
                                ' If BeginInvoke threw, IAsync is still Nothing. The FTP object is
                                ' disposed here because nothing else would reach it.
                                If IAsync Is Nothing = True Then
                                    GetAllDeviceFiles = True
                                    GetFilesDeleg = Nothing
                                    BoxFTP.Dispose()
                                    BoxFTP = Nothing
                                Else
                                    ThreadCreated = True
                                    ' Currbox is a structure, so Add stores a copy. Filling the
                                    ' same variable for the next box leaves the entries already in
                                    ' the list unchanged.
                                    With Currbox
                                        .IAsync = IAsync
                                        .MacNum = MacNum
                                        .DevType = DevType
                                        .FilePath = FilePath
                                        .BoxFTP = BoxFTP
                                        .FTPDeleg = GetFilesDeleg
                                    End With
                                    BoxList.Add(Currbox)
                                End If
                            End If
                        End If
                        ' Progress is counted here only for boxes that started no transfer.
                        ' Started transfers are counted when they are collected, so each box moves
                        ' the progress once.
                        If ThreadCreated = False Then
                            Me.UpdateGetFilesProgress(CurrProgress, CurrIncrement, _
                                NumBeforeIncrement, ProgressStep, NumBoxes)
                        End If
                    Next
                    ' Drains the list even after Cancel, so every started transfer is ended and
                    ' its FTP object disposed before returning.
                    Do While BoxList.Count > 0
                        Result = WaitForAndProcessThread(BoxList)
                        If Result = False Then
                            GetAllDeviceFiles = True
                        End If
                        Me.UpdateGetFilesProgress(CurrProgress, _
                            CurrIncrement, NumBeforeIncrement, ProgressStep, NumBoxes)
                    Loop
                End If
            End If

            ' Turns the error flag into the success value that PerformScan expects.
            GetAllDeviceFiles = Not (GetAllDeviceFiles)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetAllDeviceFiles = False
        End Try

    End Function

    ''' <summary>
    ''' Each Set method leaves exactly one mode flag True. One of them must be called before the
    ''' form loads, because Load and the scan read these flags. With no call, the field defaults
    ''' give a full scan.
    ''' </summary>
    Public Sub SetScanAll()

        Try
            m_ScanAll = True
            m_ScanSingle = False
            m_ScanMissing = False
            m_SingleMac = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    Public Sub SetScanMissing()

        Try
            m_ScanAll = False
            m_ScanSingle = False
            m_ScanMissing = True
            m_SingleMac = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The MAC becomes the only target for preparation, discovery and file retrieval.
    ''' </summary>
    Public Sub SetScanSingle(ByVal MacNum As String)

        Try
            m_ScanAll = False
            m_ScanSingle = True
            m_ScanMissing = False
            m_SingleMac = MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The ProgressInterval parameter receives the caller's ProgressStep. The bar moves by that
    ''' step only on every NumBeforeIncrement-th call. With 120 boxes the step is 1 and the bar
    ''' moves on calls 3, 6, 9 and so on, while the text updates on every call.
    ''' </summary>
    Private Function UpdateGetFilesProgress( _
            ByRef CurrDevice As Integer, ByRef CurrIncrement As Integer, _
            ByVal NumBeforeIncrement As Integer, ByVal ProgressInterval As Integer, _
            ByVal NumBoxes As Integer) As Boolean

        Dim StatusText As String

        Try

            CurrDevice = CurrDevice + 1
            CurrIncrement = CurrIncrement + 1

            If m_ScanSingle = True Then
                StatusText = "Data retreived from device"
            Else
                StatusText = "Data retreived from " & CurrDevice & " of " & NumBoxes & " devices"
            End If

            ' Resetting CurrIncrement starts the next group of calls that must pass before the bar
            ' moves again.
            If CurrIncrement >= NumBeforeIncrement Then
                CurrIncrement = 0
                Me.UpdateStatusDisplay(StatusText, Me.ProgressBar1.Value + _
                    ProgressInterval, True)
            Else
                Me.UpdateStatusDisplay(StatusText, Me.ProgressBar1.Value, True)
            End If

            UpdateGetFilesProgress = True

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            UpdateGetFilesProgress = False

        End Try

    End Function

    ''' <summary>
    ''' Discovery status events arrive here. Each one replaces the label text and adds 5 to the bar.
    ''' </summary>
    Private Sub UpdateScanStatus(ByVal sender As Object, ByVal e As ScanEventArgs)

        Try

            Me.UpdateStatusDisplay(e.ScanStatus, Me.ProgressBar1.Value + 5, True)

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Has the same signature as UpdateStatusDisplay so that method can re-invoke itself on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub UpdateStatusDelegate(ByVal StatusText As String, _
        ByVal ProgressBarValue As Integer, ByVal SkipCanceled As Boolean)

    ''' <summary>
    ''' When called from a worker thread, this re-invokes itself through Invoke and blocks until the
    ''' UI thread runs it, which depends on PerformScan's DoEvents loop. The label is left alone
    ''' only when the scan was cancelled and SkipCanceled is True, while the bar is always set.
    ''' </summary>
    Private Sub UpdateStatusDisplay(ByVal StatusText As String, _
        ByVal ProgressBarValue As Integer, ByVal SkipCanceled As Boolean)

        Try

            If Me.InvokeRequired = True Then
                Me.Invoke(New UpdateStatusDelegate(AddressOf UpdateStatusDisplay), _
                    StatusText, ProgressBarValue, SkipCanceled)
            Else
                If (Me.Canceled = False) Or (SkipCanceled = False) Then
                    Me.lblStatus.Text = StatusText
                    Me.lblStatus.Refresh()
                End If
                Me.ProgressBar1.Value = ProgressBarValue
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' One running transfer. The delegate and IAsyncResult are needed for EndInvoke, the FTP object
    ''' for Dispose, and the path and device type for reading the files afterwards.
    ''' </summary>
    Private Structure BOXITEM
        Dim MacNum As String
        Dim DevType As Integer
        Dim FilePath As String
        Dim BoxFTP As clsBoxFTP
        Dim FTPDeleg As clsBoxFTP.GetFilesDelegate
        Dim IAsync As IAsyncResult
    End Structure

    ''' <summary>
    ''' Waits for whichever transfer finishes first, then records its result. Returns True only if
    ''' the files were fetched, read and the box reached StateLoaded, or if the list was already
    ''' empty. The finished entry is always removed from the list, so callers make progress even on
    ''' failure.
    ''' </summary>
    Private Function WaitForAndProcessThread( _
            ByRef boxAL As ArrayList) As Boolean

        Dim CurrBox As BOXITEM
        Dim CompletedIndex As Integer
        Dim MacNum As String
        Dim HasChanged As Boolean
        Dim GetFileResult As Boolean
        Dim Result As Boolean
        Dim Fin As Boolean
        Dim WaitHandleCollection() As WaitHandle
        Dim i As Integer

        ' NOTE - Thread issues
        ' Currently, I am only aware of one issue that can BLOCK an FTP
        ' thread. That is if there is a DNS issue of some sort, and the
        ' FTP thread hangs. This can happen if the IP has been reassigned
        ' to something that is NOT an FTP device such as a computer, or
        ' is having a DHCP address conflict (such as which Windows often
        ' has). In these cases, the thread may block on some un-documented
        ' DNS request, which may require 30 seconds to over 2 minutes to
        ' timeout on, which is unacceptable. I am not sure how this is
        ' handled on other systems such as Unix/Linux, or MacOS, but
        ' under Windows OSes this is a major problem. The error also
        ' happens on pinging - an ICMP packet is un-returnable due to
        ' the DNS resolution issue. There is nothing that can be done
        ' from within the program to work around this - it can only be
        ' solved through the respective operating system.

        Try

            Fin = False
            HasChanged = False

            If boxAL.Count = 0 Then
                Fin = True
            Else
                ' Handles are built in list order, so the index WaitAny returns is also the index
                ' of the entry in boxAL. WaitAny has no timeout here and waits until some transfer
                ' signals.
                ReDim WaitHandleCollection(boxAL.Count - 1)
                For i = 0 To boxAL.Count - 1
                    CurrBox = boxAL.Item(i)
                    WaitHandleCollection(i) = CurrBox.IAsync.AsyncWaitHandle
                Next
                CompletedIndex = WaitHandle.WaitAny(WaitHandleCollection)

                CurrBox = boxAL.Item(CompletedIndex)
                boxAL.RemoveAt(CompletedIndex)

                MacNum = CurrBox.MacNum

                Try
                    ' EndInvoke rethrows any exception from the transfer. It is caught here so
                    ' GetFileResult stays False and the FTP object is still disposed below.
                    GetFileResult = CurrBox.FTPDeleg.EndInvoke(CurrBox.IAsync)
                Catch ex As Exception
                    ErrorLog.WriteException(ex)
                End Try
                ' Both references are cleared after Dispose because the removed entry is no longer
                ' used.
                CurrBox.FTPDeleg = Nothing
                CurrBox.BoxFTP.Dispose()
                CurrBox.BoxFTP = Nothing

                If GetFileResult = True Then
                    ' The states advance in order, StateGotFiles then StateLoaded. A failure at any
                    ' step leaves the box at the last state reached and returns False.
                    If dbAccess.SetBoxScanState(MacNum, ScanStates.StateGotFiles) = True Then
                        Result = ReadAllFiles(MacNum, CurrBox.FilePath, _
                            CurrBox.DevType, True, True, HasChanged)
                        If Result = True Then
                            If dbAccess.SetBoxScanState(MacNum, ScanStates.StateLoaded) = True Then
                                Fin = True
                                If HasChanged = True Then
                                    ' HasChanged signifies that the FIL/INF files are different,
                                    ' but the unit code or HN code may not actually be different
                                    ' currently
                                    dbAccess.SetBoxUpdateRequired(True, MacNum)
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            ' Fin is True only when the box reached StateLoaded or the list was empty on entry.
            WaitForAndProcessThread = Fin

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' After an exception, Fin still reports whether StateLoaded had been reached before
            ' the failure.
            WaitForAndProcessThread = Fin
        End Try

    End Function

End Class
