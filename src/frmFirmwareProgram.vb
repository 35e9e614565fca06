Imports System.Threading

Partial Public Class frmFirmwareProgram
    Inherits System.Windows.Forms.Form
    Const MODULE_NAME As String = "frmFirmwareProgram"

    'Struct to hold Async info and lvItem object for each thread that's been started
    Private Structure PROGRAMITEM
        Dim IAsync As IAsyncResult
        Dim lvItem As ListViewItem
    End Structure

    'Delegate for primary thread use
    Private Delegate Function ProgramFirmwareDelegate() As Boolean
    'Delegates for running in separate threads
    Private Delegate Function ProgramDeviceDelegate(ByVal IPAddr As String, ByRef ProgProcessed As Boolean, _
    ByRef ResetSent As Boolean) As Boolean
    'Delegates for updating UI elements on the main form
    Private Delegate Sub UpdateItemStatusDelegate(ByVal lvItem As ListViewItem, ByVal StatusText As String, ByVal StatusColor As System.Drawing.Color)
    Private Delegate Sub UpdateMsgTextDelegate(ByVal MsgText As String, ByVal MsgColor As System.Drawing.Color)

    'Initialize to a default-just so we use one
    Dim m_MaxThreads As Integer = 20

    'Initialize to default mode - 0=passive, 1=active
    Dim m_FTPMode As Integer = 0

    'Column definitions for IP and MAC address modes
    Const ByIPAddrCol As Integer = 0
    Const ByIPStatusCol As Integer = 1
    Const ByMacNameCol As Integer = 0
    Const ByMacHWCol As Integer = 1
    Const ByMacStatusCol As Integer = 2
    Const ByMacIPCol As Integer = 3
    'Indicates which columns hold IP Address and Status
    Dim IPCol As Integer
    Dim StatusCol As Integer

    'File to use for programming
    Dim m_Filename As String

    'If set, only single unit gets programmed, and list is set up with IP address
    Dim m_SingleIP As String
    Dim m_ProgramByIP As Boolean
    Dim m_ProgramByMac As Boolean

    'List of MAC addresses to program if running multiple units in MAC address mode
    Dim m_MacList As ArrayList

    'Set if the Stop button is pressed during programming
    Dim m_StopPressed As Boolean

    'Used to send requests to alternate thread for command completion
    Dim m_Deleg As ProgramFirmwareDelegate

    'Color constants
    Dim ProgColor As System.Drawing.Color = Color.RoyalBlue
    Dim StopColor As System.Drawing.Color = Color.DarkViolet
    Dim SuccessColor As System.Drawing.Color = Color.ForestGreen
    Dim FailColor As System.Drawing.Color = Color.Firebrick

    'Provide reference to select form
    Public SelectForm As frmFirmwareSelect

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Load routine
    Private Sub frmFirmwareProgram_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Disable timer to start
            TimerProgram.Enabled = False
            TimerFlash.Enabled = False

            'Start display
            lblMsg.ForeColor = ProgColor

            'Initialize values
            m_StopPressed = False
            cmdStop.Enabled = True
            cmdClose.Enabled = False

            'Get max threads and mode from database
            Dim options As DataItems.dbNetOption
            ' If the options cannot be read, the defaults remain: 20 parallel devices and FTP mode
            ' 0.
            If dbAccess.GetNetOptions(options) Then
                m_MaxThreads = options.MaxThreads
                m_FTPMode = options.FTPMode
            End If
            'Make sure value is not negative
            If (m_MaxThreads <= 0) Then
                ' A zero or negative value would disable the parallel limit in ProgramFirmware, so
                ' it falls back to the same default used when the database read fails.
                m_MaxThreads = 20
            End If

            'Set up list
            SetupListView()
            AddListItems()

            'Enable timer to start
            TimerProgram.Enabled = True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".frmFirmwareProgram_Load"
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'Form was closed
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Try
            'Flag any new IP conflicts
            dbAccess.FlagBoxesWithIPConflict()

            frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            Me.Close()
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".cmdClose_Click"
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'Set flag so programming will abort when the current set is completed
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Try
            ' Only the starting of further devices is stopped. Devices already running are waited
            ' for, and every device not yet started is marked Aborted.
            m_StopPressed = True
            UpdateMsgText("Please wait while programming is completed.  This may take several minutes.", StopColor)
            cmdStop.Enabled = False
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".cmdStop_Click"
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'Called from main form to set up to program by IP address
    Public Function SetProgramByIP(ByVal FileName As String, ByVal IPAddr As String) As Boolean
        ' Must be called before the form loads, because Load builds the columns and rows from
        ' these fields. If neither setup method is called, the form is in MAC mode with no list
        ' and programs nothing.
        Try
            m_Filename = FileName
            m_ProgramByMac = False
            m_ProgramByIP = True
            m_SingleIP = IPAddr
            m_MacList = Nothing
            Return True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".SetProgramByIP"
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    'Called from main form to set up to program by MAC addres
    Public Function SetProgramByMac(ByVal FileName As String, ByVal MacList As ArrayList) As Boolean
        Try
            m_Filename = FileName
            m_ProgramByMac = True
            m_ProgramByIP = False
            m_SingleIP = ""
            m_MacList = MacList
            Return True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".SetProgramByMac"
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    'Add base columns to the list view control
    Private Function SetupListView() As Boolean
        Try
            Dim ColWidth As Integer

            lv1.Clear()
            lv1.Columns.Clear()
            lv1.View = View.Details

            If (m_ProgramByIP) Then
                'Set up columns for IP address mode
                ColWidth = lv1.Width / 2
                lv1.Columns.Add("IP Address", ColWidth, HorizontalAlignment.Left)
                lv1.Columns.Add("Status", ColWidth, HorizontalAlignment.Left)
                IPCol = ByIPAddrCol
                StatusCol = ByIPStatusCol
            Else
                'Set up columns for MAC address mode
                ColWidth = lv1.Width / 4
                lv1.Columns.Add("Name", ColWidth, HorizontalAlignment.Left)
                lv1.Columns.Add("Mac Number", ColWidth, HorizontalAlignment.Left)
                lv1.Columns.Add("Status", ColWidth, HorizontalAlignment.Left)
                ' MAC mode shows three columns, but each row carries a fourth subitem holding the
                ' IP address. IPCol points at that hidden subitem so ProgramFirmware can read each
                ' device's address.
                IPCol = ByMacIPCol
                StatusCol = ByMacStatusCol
            End If

            'Resize Status col last so it fits completely in the list
            lv1.Columns(StatusCol).Width = -2

            Return True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".SetupListView"
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    'Setup ListView widget, and then add items to be viewed and selected
    Private Function AddListItems() As Boolean
        Try
            Dim NewItem As ListViewItem
            Dim BoxName As String
            Dim IPAddr As String
            Dim Mac As String
            Dim I As Integer
            Dim box As DataItems.dbBox

            lv1.BeginUpdate()
            ' With no sorter, rows stay in the order added, which is also the order devices are
            ' started.
            lv1.ListViewItemSorter = Nothing

            'Don't retain anything from the previous list
            lv1.Items.Clear()

            If (m_ProgramByIP) Then
                'Add single IP address
                NewItem = New ListViewItem(m_SingleIP)
                NewItem.UseItemStyleForSubItems = False
                NewItem.SubItems.Add("Waiting...")
                lv1.Items.Add(NewItem)
            ElseIf (m_MacList IsNot Nothing) Then
                If (m_MacList.Count > 0) Then
                    For I = 0 To m_MacList.Count - 1
                        Mac = CStr(m_MacList(I))
                        ' MAC addresses not found in the database get no row and are never
                        ' programmed. An empty or missing list leaves the view empty, and the run
                        ' reports success.
                        If dbAccess.GetBox(box, Mac) Then
                            BoxName = box.BoxName
                            IPAddr = box.IPAddr

                            NewItem = New ListViewItem(BoxName)
                            NewItem.UseItemStyleForSubItems = False
                            NewItem.SubItems.Add(Mac)
                            NewItem.SubItems.Add("Waiting...")
                            NewItem.SubItems.Add(IPAddr)
                            lv1.Items.Add(NewItem)
                        End If
                    Next
                End If
            End If

            'Shouldn't require this col, but just in case
            lv1.Columns(StatusCol).Width = -2

            Return True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".AddListItems"
            ErrorLog.WriteException(ex)
            Return False
        Finally
            lv1.EndUpdate()
        End Try
    End Function

    'Timer that starts programming.  Use a timer to allow form to draw before 
    'the primary thread gets busy processing.
    Private Sub TimerProgram_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProgram.Tick
        Dim IAsync As IAsyncResult

        Try
            'Disable timer so we don't run again
            TimerProgram.Enabled = False

            'Hide ProgSelect form so user doesn't do anything with it
            If (SelectForm IsNot Nothing) Then
                ' The select form is hidden for the whole run and is not shown again here.
                SelectForm.Visible = False
            End If

            'Start programming on separate thread
            m_Deleg = New ProgramFirmwareDelegate(AddressOf ProgramFirmware)
            ' ProgramFirmware runs on a thread-pool thread, and ProgrammingComplete is called on
            ' that thread when it returns. The delegate is kept in m_Deleg because EndInvoke must
            ' be called on it.
            IAsync = m_Deleg.BeginInvoke(New AsyncCallback(AddressOf ProgrammingComplete), Nothing)

            'Start timer for blinking prompt
            TimerFlash.Enabled = True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".TimerProgram_Tick"
            TimerFlash.Enabled = False
            UpdateMsgText("Programming Failed:  Error Starting Programming", FailColor)
            cmdStop.Enabled = False
            cmdClose.Enabled = True
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'Used to flash the status message while programming
    Private Sub TimerFlash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFlash.Tick
        Try
            TimerFlash.Enabled = False
            ' The label is shown for 3000 ms and hidden for 200 ms, so it blinks briefly every
            ' three seconds.
            If lblMsg.Visible = True Then
                lblMsg.Visible = False
                TimerFlash.Interval = 200
            Else
                lblMsg.Visible = True
                TimerFlash.Interval = 3000
            End If
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".TimerFlash_Tick"
            ErrorLog.WriteException(ex)
        Finally
            ' Re-enabled in Finally so the blinking continues even if a tick throws.
            TimerFlash.Enabled = True
        End Try
    End Sub

    'Called on clean-up after main program thread is complete, so MSG can be flashed and controls handled.
    'Must be able to handle threading.
    Private Sub ProgrammingComplete(ByVal ar As IAsyncResult)
        Dim Success As Boolean

        If (Me.InvokeRequired) Then
            Me.Invoke(New AsyncCallback(AddressOf ProgrammingComplete), New Object() {ar})
            Return
        End If

        Try
            Try
                ' This runs on the UI thread, passed over from the thread that finished
                ' ProgramFirmware. If EndInvoke throws, Success stays False and the error message
                ' is shown.
                Success = m_Deleg.EndInvoke(ar)
            Catch ex As Exception
                Const PROC_NAME As String = MODULE_NAME & ".ProgramComplete.EndInvoke"
                ErrorLog.WriteException(ex)
            End Try

            TimerFlash.Enabled = False
            lblMsg.Visible = True

            If Success Then
                UpdateMsgText("Programming Complete", SuccessColor)
            Else
                ' Stop only changes the message when the run failed. If Stop was pressed after the
                ' last device had already started and every device succeeded, "Programming
                ' Complete" is shown.
                If (m_StopPressed) Then
                    UpdateMsgText("Programming was aborted before all devices could be programmed.", FailColor)
                Else
                    UpdateMsgText("Errors occurred and all devices may not have been programmed correctly.", FailColor)
                End If
            End If
            cmdStop.Enabled = False
            cmdClose.Enabled = True
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".ProgramComplete"
            ErrorLog.WriteException(ex)
        Finally
            ' ControlBox is off, so Close is the only way out of the form. It is re-enabled here
            ' even if the steps above threw.
            cmdStop.Enabled = False
            cmdClose.Enabled = True
        End Try
    End Sub

    'Executed as a separate thread for each VIP to be programmed
    'Connect to the VIP at the given IP address
    Private Function ProgramDevice(ByVal IPAddr As String, ByRef ProgProcessed As Boolean, _
    ByRef ResetSent As Boolean) As Boolean
        Dim Success As Boolean
        Dim Ftp As clsBoxFTP
        Dim Telnet As clsTelnet
        Dim temp As Integer
        Dim Fname As String

        Try
            Success = False
            ProgProcessed = False
            ResetSent = False

            'The remote name is the file name after the last "\" or "/"
            temp = Math.Max(InStrRev(m_Filename, "\"), InStrRev(m_Filename, "/"))
            If (temp > 0) Then
                Fname = Mid(m_Filename, temp + 1)
                If (Len(Fname) > 0) Then
                    'First step - use FTP to copy the file
                    Ftp = New clsBoxFTP()
                    Telnet = New clsTelnet()
                    ' The Telnet step runs only after the FTP copy succeeds. When the copy fails,
                    ' ProgProcessed and ResetSent stay False.
                    If Ftp.WriteFirmwareToBox(IPAddr, m_Filename, Fname, m_FTPMode) Then
                        'Second step - use SBP to program the box
                        If Telnet.ProgramFirmware(IPAddr, Fname, ProgProcessed, ResetSent) Then
                            Success = True
                        End If
                    End If

                    'Clean up
                    Telnet = Nothing
                    Ftp.Dispose()
                    Ftp = Nothing
                End If
            End If

            Return Success
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".ProgramDevice"
            ErrorLog.WriteException(ex)
            If (Ftp IsNot Nothing) Then
                Ftp.Dispose()
            End If
            Return Success
        End Try
    End Function

    'Main primary thread for programming.
    Private Function ProgramFirmware() As Boolean
        Dim DeviceErrors As Boolean
        Dim DeviceSuccess As Boolean
        Dim IAsync As IAsyncResult
        Dim Deleg As ProgramDeviceDelegate
        Dim I As Integer
        Dim IPAddr As String
        Dim lvItem As ListViewItem
        Dim ListCount As Integer
        Dim ProgList As ArrayList
        Dim PItem As PROGRAMITEM
        Dim ProgProcessed As Boolean
        Dim ResetSent As Boolean

        Try
            DeviceErrors = False
            DeviceSuccess = False
            ProgList = New ArrayList()
            ListCount = lv1.Items.Count
            If (ListCount > 0) Then
                ' One delegate instance starts every device thread, and EndInvoke for each result
                ' must be called on this same instance.
                Deleg = New ProgramDeviceDelegate(AddressOf ProgramDevice)

                'Start a thread for each device
                For I = 0 To ListCount - 1
                    lvItem = lv1.Items(I)
                    If (m_StopPressed) Then
                        'Stop button was pressed
                        UpdateItemStatus(lvItem, "Aborted", FailColor)
                        DeviceErrors = True
                    Else
                        ' The check uses equality, so the list never grows past m_MaxThreads: one
                        ' entry is removed before the next is added. A zero or negative limit
                        ' would never match after the first start and would leave the number of
                        ' parallel runs unbounded, which is why Load replaces it with 20.
                        If (ProgList.Count = m_MaxThreads) Then
                            'List is full, wait for one to complete before we add another
                            If WaitForAndProcessThread(Deleg, ProgList) Then
                                DeviceSuccess = True
                            Else
                                DeviceErrors = True
                            End If
                        End If

                        ' Checked again because the wait above can last minutes, and Stop may have
                        ' been pressed during it.
                        If (m_StopPressed) Then
                            'Stop button was pressed
                            UpdateItemStatus(lvItem, "Aborted", FailColor)
                            DeviceErrors = True
                        Else
                            'Start the next thread
                            UpdateItemStatus(lvItem, "Programming...", ProgColor)
                            'Get the IP address for this item
                            IPAddr = lvItem.SubItems(IPCol).Text
                            'Start a new thread, use defaults for all delegate params
                            IAsync = Nothing
                            ProgProcessed = False
                            ResetSent = False
                            Try
                                ' BeginInvoke only copies ProgProcessed and ResetSent in. The
                                ' values the device thread sets come back only through EndInvoke
                                ' in WaitForAndProcessThread, not through these locals.
                                IAsync = Deleg.BeginInvoke(IPAddr, ProgProcessed, ResetSent, Nothing, Nothing)
                            Catch ex As Exception
                                Const PROC_NAME As String = MODULE_NAME & ".ProgramFirmware.DeleteBeginInvoke"
                                ErrorLog.WriteException(ex)
                            End Try

                            If (IAsync Is Nothing) Then
                                'Call to BeginInvoke failed, so mark as failed and skip to next device
                                UpdateItemStatus(lvItem, "Failed", FailColor)
                                DeviceErrors = True
                            Else
                                'Add IAsync and lvItem as a structure to the arraylist
                                PItem.IAsync = IAsync
                                ' PROGRAMITEM is a structure, so Add stores a boxed copy. Reusing
                                ' PItem for the next device leaves earlier entries unchanged.
                                PItem.lvItem = lvItem
                                ProgList.Add(PItem)
                            End If
                        End If
                    End If
                Next

                'Wait for all remaining items to complete
                Do While (ProgList.Count > 0)
                    If WaitForAndProcessThread(Deleg, ProgList) Then
                        DeviceSuccess = True
                    Else
                        DeviceErrors = True
                    End If
                Loop

                'If any device was reset, pause here for it to start up
                If (DeviceSuccess = True) Then
                    UpdateMsgText("Please wait while programmed devices are reset.", ProgColor)
                    ' This runs on the programming thread, so the form keeps drawing during the 20
                    ' second pause. Close stays disabled until ProgrammingComplete runs. The pause
                    ' is skipped when no device succeeded.
                    Thread.Sleep(TIME_FOR_RESET)
                End If
            End If

            ' Any single failure, abort or start error makes the whole run report False, even if
            ' other devices succeeded. An empty list returns True.
            Return Not DeviceErrors
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".ProgramFirmware"
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Private Sub UpdateItemStatus(ByVal lvItem As ListViewItem, ByVal StatusText As String, _
    ByVal StatusColor As System.Drawing.Color)
        Try
            'Only do a threading check on the ListView control
            If (lv1.InvokeRequired) Then
                'Not on the same thread, so delegate to that thread
                lv1.Invoke(New UpdateItemStatusDelegate(AddressOf UpdateItemStatus), _
                    New Object() {lvItem, StatusText, StatusColor})
            Else
                lvItem.SubItems(StatusCol).ForeColor = StatusColor
                lvItem.SubItems(StatusCol).Text = StatusText
            End If
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".UpdateItemStatus"
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub UpdateMsgText(ByVal MsgText As String, ByVal MsgColor As System.Drawing.Color)
        Try
            'Only do a threading check on the lblMsg control
            If (lblMsg.InvokeRequired) Then
                'Not on the same thread, so delegate to that thread
                lblMsg.Invoke(New UpdateMsgTextDelegate(AddressOf UpdateMsgText), _
                    New Object() {MsgText, MsgColor})
            Else
                lblMsg.ForeColor = MsgColor
                lblMsg.Text = MsgText
            End If
        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".UpdateMsgText"
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    'Must be executed on the primary progamming thread.  The function will wait until the first thread
    'in the list is completed or the list is empty.  If the first thread completes before the wait times
    'out, the thread will be removed from the list and will return the results of the thread.  If the list is empty,
    'it will return True (Success) immediately.  Note that Success is defined as no errors in
    'programming that require user intervention-just that all requested operations happen as expected.
    Private Function WaitForAndProcessThread(ByRef deleg As ProgramDeviceDelegate, ByRef progAL As ArrayList) As Boolean
        Dim Index As Integer
        Dim IPAddr As String
        Dim Mac As String
        Dim Success As Boolean
        Dim PItem As PROGRAMITEM
        Dim Reset As Boolean
        Dim ProgProcessed As Boolean
        Dim ResetSent As Boolean
        Dim WaitList() As WaitHandle
        Dim WaitIndex As Integer

        Try
            Success = False
            ProgProcessed = False
            ResetSent = False

            If (progAL.Count = 0) Then
                Success = True
            Else
                'Create the WaitHandle array
                ReDim WaitList(Math.Min(progAL.Count, 64) - 1)
                ' WaitList is built in the same order as progAL, so the index WaitAny returns also
                ' locates the entry to remove. WaitAny accepts at most 64 handles, so only the
                ' first 64 entries are waited on.
                For Index = 0 To WaitList.Length - 1
                    PItem = CType(progAL.Item(Index), PROGRAMITEM)
                    WaitList(Index) = PItem.IAsync.AsyncWaitHandle
                Next

                'Wait for something to complete
                WaitIndex = WaitHandle.WaitAny(WaitList)

                'Get the PItem for the completed item
                PItem = CType(progAL.Item(WaitIndex), PROGRAMITEM)
                'Remove it from the AL
                progAL.RemoveAt(WaitIndex)
                'Retrieve the results of the Async call
                Try
                    ' If the device thread threw, Success stays False and the device is reported
                    ' as failed.
                    Success = deleg.EndInvoke(ProgProcessed, ResetSent, PItem.IAsync)
                Catch ex As Exception
                    Const PROC_NAME As String = MODULE_NAME & ".WaitForAndProcessThread.EndInvoke"
                    ErrorLog.WriteException(ex)
                End Try

                'Process the results
                If (Success) Then
                    UpdateItemStatus(PItem.lvItem, "Successful", SuccessColor)
                Else
                    UpdateItemStatus(PItem.lvItem, "Failed", FailColor)
                End If

                'Programming may have caused network changes, so force a rescan by setting the scan date
                'to a null date, but only if programming occurred.
                If (Success Or ProgProcessed) Then
                    If (m_ProgramByIP) Then
                        IPAddr = PItem.lvItem.SubItems(IPCol).Text
                        dbAccess.SetRescanRequiredByIP(IPAddr)
                    Else
                        ' Index 1 is the MAC subitem added in AddListItems, the same position as
                        ' ByMacHWCol.
                        Mac = PItem.lvItem.SubItems(1).Text
                        If (ResetSent) Then
                            dbAccess.RefreshAfterReset(Mac, Reset)
                        End If

                        dbAccess.SetRescanRequiredByMac(Mac)
                    End If
                End If
            End If

            Return Success

        Catch ex As Exception
            Const PROC_NAME As String = MODULE_NAME & ".WaitForAndProcessThread"
            ErrorLog.WriteException(ex)
            Return Success
        End Try
    End Function
End Class
