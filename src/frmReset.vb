Option Strict On
Option Explicit On 

Public Class frmReset
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' This is also the fallback when the stored value is not positive.
    ''' </summary>
    Private m_MaxThreads As Int32 = 20
    ''' <summary>
    ''' The mode defaults to resetting updated devices. The Set methods keep the three modes
    ''' exclusive and must be called before the form loads, because Load and PerformReset read them.
    ''' </summary>
    Private m_ResetUpdated As Boolean = True
    Private m_ResetAll As Boolean = False
    Private m_ResetSingle As Boolean = False
    Private m_SingleMac As String = ""

    ''' <summary>
    ''' Callers read Canceled and ResetResult after the form closes.
    ''' </summary>
    Public Canceled As Boolean
    Public ResetResult As Boolean

    Private m_Deleg As PerformResetDelegate

    ''' <summary>
    ''' This pairs each pending async call with its device's MacNum, so a completion can be
    ''' attributed to the right device.
    ''' </summary>
    Private Structure BOXITEM
        Dim IAsync As System.IAsyncResult
        Dim MacNum As String
    End Structure

    Private Delegate Sub UpdateStatusDelegate(ByVal StatusText As String, ByVal ProgressBarValue As Integer)
    Private Delegate Function PerformResetDelegate() As Boolean

    Private Sub frmReset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The timer is enabled only at the end of Load. Its first tick then starts the reset
            ' once the form is up.
            Timer1.Enabled = False
            Canceled = False
            ResetResult = False

            m_MaxThreads = dbAccess.GetMaxThreads
            ' With 0, the BoxAL.Count = m_MaxThreads test would already match an empty queue.
            If m_MaxThreads <= 0 Then
                m_MaxThreads = 20
            End If

            UpdateStatusDisplay("", 0)
            If m_ResetSingle Then
                Me.Text = "Resetting Device"
            Else
                Me.Text = "Resetting Devices"
            End If
            Timer1.Enabled = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' PerformReset polls this flag between devices. Resets already started are not
            ' interrupted.
            Canceled = True
            lblStatus.Text = "Please wait while communications are being closed..."
            ' Refresh paints the label immediately instead of waiting for the next paint.
            lblStatus.Refresh()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim ar As IAsyncResult

            ' The timer is stopped first so the reset starts only once.
            Timer1.Enabled = False

            m_Deleg = New PerformResetDelegate(AddressOf PerformReset)
            ' PerformReset runs asynchronously, and ResetComplete is called on a pool thread when
            ' it finishes.
            ar = m_Deleg.BeginInvoke(AddressOf ResetComplete, Nothing)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' If the reset cannot be started, the user is told and the dialog closes.
            Me.DisplayResetErrorMsg()
            Me.Close()
        End Try
    End Sub

    Private Sub ResetComplete(ByVal ar As System.IAsyncResult)
        Try
            Try
                ' If EndInvoke throws, ResetResult keeps the False set in Load.
                ResetResult = m_Deleg.EndInvoke(ar)
            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try
            UpdateStatusDisplay("Reset complete", 100)
            ' A cancelled run also returns False, so the error message is suppressed when Canceled
            ' is set.
            If ResetResult = False And Canceled = False Then
                DisplayResetErrorMsg()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Else
                Me.Close()
            End If
        End Try
    End Sub

    Private Sub DisplayResetErrorMsg()
        Try
            Dim MsgTxt As String

            If m_ResetSingle Then
                MsgTxt = "Errors occurred and the selected device may not have been reset correctly."
            ElseIf m_ResetAll Then
                MsgTxt = "Errors occurred and all available devices may not have been reset correctly."
            Else
                MsgTxt = "Errors occurred and all updated devices may not have been reset correctly."
            End If

            MsgBox(MsgTxt, MsgBoxStyle.Exclamation, "Reset Error")
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Function PerformReset() As Boolean
        Try
            ' rVal is an error flag, not the result. True means at least one step failed or the
            ' user cancelled, and every exit returns Not rVal.
            Dim rVal As Boolean = False

            Dim deleg As clsTelnet.ResetBoxDelegate
            Dim IAR As IAsyncResult

            Dim MacNum As String
            Dim IPAddr As String
            Dim rSuccess As Boolean

            Dim BoxAL As New ArrayList
            Dim boxItem As BOXITEM

            'database Boxes return values
            Dim numBoxes As Int32
            Dim uBox As DataItems.dbBox
            Dim uBoxes() As DataItems.dbBox

            Dim numDevicesBeforeIncrement As Int32
            Dim progressInterval As Int32
            Dim progressIncrement As Int32

            Dim i As Int32
            Dim BoxComplete As Boolean
            Dim CurrDevice As Int32
            Dim CurrIncrement As Int32

            Dim n As clsTelnet
            Dim BoxConds As DataItems.BoxConditions = New DataItems.BoxConditions()

            If m_ResetSingle Then
                UpdateStatusDisplay("Resetting device...", 5)
                rSuccess = dbAccess.GetBox(uBox, m_SingleMac)
            ElseIf m_ResetAll Then
                UpdateStatusDisplay("Resetting devices...", 5)

                'NOTE THAT IN THIS CASE sBoxes WILL RETURN ALL DEVICES, even those 
                'in the Discovered state
                BoxConds.StateCondition = StateConditionTypes.StateForReset

                rSuccess = dbAccess.GetBoxes(uBoxes, numBoxes, BoxConds)
            Else
                UpdateStatusDisplay("Resetting devices...", 5)

                'NOTE THAT IN THIS CASE sBoxes WILL RETURN ONLY DEVICES WHERE
                'THE ResetRequired BIT is set. IN THE Discovered state, THE 
                'ResetRequired BIT IS NEVER SET TRUE. A newly-discovered device
                'gets a reset request only when the user clicks the option to
                'change the IP address, subnet mask, or whatever. A newly-discovered
                'device in the Discovered state will not begin communication
                'with the network until the device is added and goes to the Added state.
                'Also, just because a device has the ResetRequired bit set that
                'doesn't necessarily guarantee that a Reset can be performed, either.
                'Some device states do not allow a Reset to be performed. That'
                'why we check the State of each device in frmMain.ResetSelected().
                'When the Reset File menu item at the form level is selected, a
                'reset can be performed on ALL devices for which IsStateForStateReset()
                'returns True.
                BoxConds.UseResetRequired = True
                BoxConds.StateCondition = StateConditionTypes.StateForReset

                rSuccess = dbAccess.GetBoxes(uBoxes, numBoxes, BoxConds)
            End If

            ' A failed device lookup ends the reset with False.
            If Not rSuccess Then
                rVal = True
                Return Not rVal
            End If

            ' If the device's state does not allow a reset, numBoxes stays 0. The branch below
            ' then returns True without resetting anything.
            If m_ResetSingle Then
                'If we're only resetting one device, make sure the state of the
                'selected device allows for a Reset to be performed.
                If StateAllowsReset(uBox.ScanState) Then
                    ReDim uBoxes(0)
                    uBoxes(0) = uBox
                    numBoxes = 1
                End If
            End If

            If numBoxes <= 0 Then
                If Not dbAccess.AnyBoxesRequireReset Then
                    frmMaine.DefInstance.SetResetRequired(False, "")
                End If
                ' Having nothing to reset counts as success.
                Return Not rVal
            End If

            ' The bar starts at 5 and must reach at most 95 before "Reset complete" sets 100. For
            ' example, with an interval of 90: 200 devices advance 1 every 3 devices (200 / 90
            ' rounded up), and 30 devices advance 3 per device (90 \ 30).
            progressInterval = 95 - ProgressBar1.Value

            If progressInterval < numBoxes Then
                progressIncrement = 1
                numDevicesBeforeIncrement = (numBoxes + progressInterval - 1) \ progressInterval
            Else
                progressIncrement = progressInterval \ numBoxes
                numDevicesBeforeIncrement = 1
            End If

            CurrDevice = 0
            CurrIncrement = 0

            n = New clsTelnet
            deleg = New clsTelnet.ResetBoxDelegate(AddressOf n.ResetBox)

            For i = 0 To numBoxes - 1

                BoxComplete = False

                If Canceled Then
                    rVal = True
                    Exit For
                End If

                ' This caps concurrent ResetBox calls at m_MaxThreads. When the queue is full, one
                ' call must finish before another starts.
                If BoxAL.Count = m_MaxThreads Then
                    'BoxAL is a queue of running threads. Wait for any one of them
                    'to complete, then process that thread.
                    rSuccess = WaitForAndProcessThread(deleg, BoxAL)
                    If Not rSuccess Then
                        'If ResetResult is ever set to False, just leave it.
                        rVal = True
                    End If
                    UpdateResetProgress(CurrDevice, CurrIncrement, numDevicesBeforeIncrement, _
                                         progressIncrement, numBoxes)
                End If

                ' Cancel is checked again because the wait above can take a long time.
                If Canceled Then
                    rVal = True
                    Exit For
                End If

                MacNum = uBoxes(i).MacNum
                IPAddr = uBoxes(i).IPAddr

                IAR = Nothing
                Try
                    IAR = deleg.BeginInvoke(IPAddr, Nothing, Nothing)
                Catch ex As Exception
                    ErrorLog.WriteException(ex)
                End Try

                If IAR Is Nothing Then
                    rVal = True
                Else
                    BoxComplete = True
                    boxItem.IAsync = IAR
                    boxItem.MacNum = MacNum
                    BoxAL.Add(boxItem)
                End If

                ' Each device advances progress exactly once. A call that never started is counted
                ' here, and a started one is counted when it is processed.
                If Not BoxComplete Then
                    UpdateResetProgress(CurrDevice, CurrIncrement, numDevicesBeforeIncrement, _
                                         progressIncrement, numBoxes)
                End If

            Next

            ' This drain runs even after cancel, so cancelling still waits for every started reset
            ' to finish and be recorded.
            While BoxAL.Count > 0
                'As each thread checks back in, process it. When BoxAL.Count = 0,
                'that means all threads (that could be created) have been created.
                'If there are still threads in BoxAL, wait for them to complete and process them.
                rSuccess = WaitForAndProcessThread(deleg, BoxAL)
                If Not rSuccess Then
                    'If ResetResult is ever set to False, just leave it.
                    rVal = True
                End If
                UpdateResetProgress(CurrDevice, CurrIncrement, numDevicesBeforeIncrement, _
                                     progressIncrement, numBoxes)
            End While

            'We do this to make sure all telnet sessions are terminated and all
            'threads have completed before we exit this procedure.
            Call milliseconds(200)
            n = Nothing
            deleg = Nothing

            ' The global reset-required indicator is cleared only if nothing failed and the user
            ' did not cancel.
            If Not rVal Then
                If Not dbAccess.AnyBoxesRequireReset Then
                    frmMaine.DefInstance.SetResetRequired(False, "")
                End If
            End If

            'NOTE THAT this call is needed because, when a device is
            'reset, any contentions for the IP address in question are
            'flagged as IPConflict In the Boxes table. A separate process
            'is required because it is not feasible to check each device's IP
            'address EVERY time a reset is done To see if it matches the one 
            'of a device that had an address change. Since a reset means something
            'changed, we do the check
            rSuccess = dbAccess.FlagBoxesWithIPConflict()

            Return Not rVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Public Sub SetResetAll()
        Try
            Me.m_ResetUpdated = False
            Me.m_ResetAll = True
            Me.m_ResetSingle = False
            Me.m_SingleMac = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Sub SetResetSingle(ByVal MacNum As String)
        Try
            Me.m_ResetUpdated = False
            Me.m_ResetAll = False
            Me.m_ResetSingle = True
            Me.m_SingleMac = MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Sub SetResetUpdated()
        Try
            Me.m_ResetUpdated = True
            Me.m_ResetAll = False
            Me.m_ResetSingle = False
            Me.m_SingleMac = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub UpdateStatusDisplay(ByVal StatusText As String, ByVal ProgressBarValue As Integer)
        Try
            ' PerformReset runs on a pool thread, so the update is marshalled to the UI thread.
            If Me.InvokeRequired Then
                Dim d As New UpdateStatusDelegate(AddressOf UpdateStatusDisplay)
                Me.Invoke(d, New Object() {StatusText, ProgressBarValue})
            Else
                ' The cancel message stays on screen while the bar keeps moving.
                If Me.Canceled Then
                    'Don't update this text if cmdCancel was clicked.
                Else
                    lblStatus.Text = StatusText
                    lblStatus.Refresh()
                End If
                ProgressBar1.Value = ProgressBarValue
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ProgressInterval receives the per-step bar increment. CurrDevice and CurrIncrement are the
    ''' caller's counters and are updated in place.
    ''' </summary>
    Private Function UpdateResetProgress(ByRef CurrDevice As Int32, _
                                         ByRef CurrIncrement As Int32, _
                                         ByVal NumBeforeIncrement As Int32, _
                                         ByVal ProgressInterval As Int32, _
                                         ByVal NumBoxes As Int32) As Boolean
        Try
            Dim sText As String

            CurrDevice += 1
            CurrIncrement += 1

            If m_ResetSingle Then
                sText = "Reset attempted for the device"
            Else
                sText = "Reset attempted for " & CurrDevice & " of " & NumBoxes & _
                        " devices"
            End If
            If CurrIncrement >= NumBeforeIncrement Then
                CurrIncrement = 0
                ' The bar never goes past Maximum, whatever the integer rounding in the increment
                ' math.
                UpdateStatusDisplay(sText, Math.Min(ProgressBar1.Value + ProgressInterval, ProgressBar1.Maximum))
            Else
                UpdateStatusDisplay(sText, ProgressBar1.Value)
            End If

            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Private Function WaitForAndProcessThread(ByRef deleg As clsTelnet.ResetBoxDelegate, _
                                             ByRef boxAL As ArrayList) As Boolean
        Try
            Dim rVal As Boolean = False
            Dim boxItem As BOXITEM

            Dim i As Int32
            Dim macNum As String
            Dim rebootComplete As Boolean
            Dim rSuccess As Boolean

            If boxAL.Count > 0 Then
                Dim iAsyncs(Math.Min(boxAL.Count, 64) - 1) As System.Threading.WaitHandle

                For i = 0 To iAsyncs.Length - 1
                    boxItem = CType(boxAL.Item(i), BOXITEM)
                    iAsyncs(i) = boxItem.IAsync.AsyncWaitHandle
                Next

                ' WaitAny returns the index of a signalled handle. iAsyncs is built in the same
                ' order as boxAL, so that index also selects the matching BOXITEM. WaitAny accepts
                ' at most 64 handles, so only the first 64 entries are waited on.
                Dim waitRetVal As Int32 = System.Threading.WaitHandle.WaitAny(iAsyncs)
                boxItem = CType(boxAL.Item(waitRetVal), BOXITEM)
                boxAL.RemoveAt(waitRetVal)

                macNum = boxItem.MacNum

                Try
                    ' If EndInvoke throws, rSuccess keeps its default of False and the device
                    ' counts as failed.
                    rSuccess = deleg.EndInvoke(boxItem.IAsync)
                Catch ex As Exception
                    ErrorLog.WriteException(ex)
                End Try
                If Not rSuccess Then
                    'If ResetResult is ever set to False, just leave it.
                    rVal = True
                Else
                    ' The stored flag is cleared only after a successful reset. If that update
                    ' fails, the device will be offered for reset again.
                    If Not dbAccess.SetBoxResetRequired(False, macNum) Then
                        'If we get here, then this device (or maybe all devices) 
                        'will need to be reset again.
                        rVal = True
                    Else
                        frmMaine.DefInstance.SetResetRequired(False, macNum)
                    End If

                    ' The main form is asked to rescan only when the refresh reports that the
                    ' reboot has finished.
                    If dbAccess.RefreshAfterReset(macNum, rebootComplete) Then
                        If rebootComplete Then
                            frmMaine.DefInstance.SetRescanRequired(macNum)
                        End If
                    End If
                End If
            End If

            Return Not rVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Class
