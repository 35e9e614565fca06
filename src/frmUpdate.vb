Option Strict On
Option Explicit On

Imports System.Net
Imports System.Threading

Public Class frmUpdate

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Private Class Objects and Variables "

    ''' <summary>
    ''' Tracks one in-flight device write. The delegate is kept for EndInvoke and the FTP object for
    ''' Dispose.
    ''' </summary>
    Private Structure BOXITEM
        Dim MacNum As String
        Dim BoxFTP As clsBoxFTP
        Dim FTPDeleg As clsBoxFTP.WriteFilesDelegate
        Dim IAsync As IAsyncResult
    End Structure

    Private Delegate Function PerformUpdateDelegate() As Boolean
    Private Delegate Sub UpdateStatusDelegate(ByVal StatusText As String, ByVal ProgressBarValue As Integer)

#End Region

#Region " Private Variables "

    Private m_MaxThreads As Integer = 20
    Private m_FTPMode As Integer = 0
    Private m_UpdateChanged As Boolean = True
    Private m_UpdateSingle As Boolean = False
    Private m_SingleMac As String = ""
    Private m_Deleg As PerformUpdateDelegate

#End Region

#Region " Public Variables "

    Public Canceled As Boolean
    Public UpdateResult As Boolean

#End Region

#Region " Form Load "

    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Timer1.Enabled = False
            Canceled = False
            UpdateResult = False

            Dim LocalNetOption As DataItems.dbNetOption

            If dbAccess.GetNetOptions(LocalNetOption) Then
                m_MaxThreads = LocalNetOption.MaxThreads
                m_FTPMode = LocalNetOption.FTPMode
            End If
            ' A zero or negative thread count from the options falls back to 20.
            If (m_MaxThreads <= 0) Then m_MaxThreads = 20

            UpdateStatusDisplay("", 0)

            If m_UpdateSingle Then
                Me.Text = "Updating Device..."
            Else
                Me.Text = "Updating Devices..."
            End If

            Timer1.Enabled = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#End Region

#Region " Cancel Button Click "

    ''' <summary>
    ''' This only sets the flag. FTP writes already running are not interrupted, and PerformUpdate
    ''' stops launching new ones at its next check.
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

#End Region

#Region " Timer Tick "

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The timer is stopped first so the update starts only once. Load enables it so the
            ' form is shown before work begins.
            Timer1.Enabled = False

            ' The delegate is kept in a field because UpdateComplete needs the same instance to
            ' call EndInvoke.
            m_Deleg = AddressOf PerformUpdate
            Dim tmp As IAsyncResult = m_Deleg.BeginInvoke(AddressOf UpdateComplete, Nothing)
        Catch ex As Exception
            ErrorLog.WriteException(ex)

            'Display Message
            DisplayUpdateErrorMsg()
            ' If the worker cannot be started, the error is reported and the dialog closes.
            Me.Close()
        End Try
    End Sub

    Private Sub UpdateComplete(ByVal ar As IAsyncResult)
        Try
            Try
                ' This runs on a worker thread. UpdateStatusDisplay marshals itself to the UI
                ' thread.
                UpdateResult = m_Deleg.EndInvoke(ar)
            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try

            UpdateStatusDisplay("Update complete", 100)

            ' A cancel makes the result False, but no error box is shown for it.
            If Not UpdateResult And Not Canceled Then
                'Display Message
                DisplayUpdateErrorMsg()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' The dialog always closes, whatever the outcome.
            Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub DisplayUpdateErrorMsg()
        Try
            Dim ErrMsg As String
            If m_UpdateSingle Then
                ErrMsg = "Errors occurred and the selected device may not have been updated correctly."
            Else
                ErrMsg = "Errors occurred and all devices may not have been updated correctly."
            End If
            MsgBox(ErrMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Update Error")
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#End Region

#Region " Perform Update "

    Private Function PerformUpdate() As Boolean
        Try
            Dim blnError As Boolean = False
            Dim MyRet As Boolean
            Dim LocalASync As IAsyncResult
            Dim BoxArray As ArrayList = New ArrayList
            Dim BoxConditions As DataItems.BoxConditions
            Dim intCurrDevice As Integer
            Dim intCurrIncrement As Integer
            Dim intNumBeforeIncrement As Integer
            Dim intProgressInterval As Integer

#Region " Get boxes that require update "

            Dim Box As DataItems.dbBox
            Dim Boxes() As DataItems.dbBox
            Dim NumBoxes As Integer
            If m_UpdateSingle Then
                UpdateStatusDisplay("Updating device...", 5)
                MyRet = dbAccess.GetBox(Box, m_SingleMac)
            Else
                UpdateStatusDisplay("Updating devices...", 5)
                BoxConditions = New DataItems.BoxConditions
                BoxConditions.UseUpdateRequired = True
                BoxConditions.UseScanState = True
                ' Only devices flagged as needing an update and with this scan state are fetched.
                BoxConditions.ScanState = ScanStates.StateLoaded
                MyRet = dbAccess.GetBoxes(Boxes, NumBoxes, BoxConditions)
            End If
            If Not MyRet Then
                Return False
            End If
            If m_UpdateSingle Then
                ' The single device is written only if it needs an update and its state allows it.
                ' Otherwise NumBoxes stays 0 and the method returns True.
                If Box.UpdateRequired And StateAllowsUpdate(Box.ScanState) Then
                    ReDim Boxes(0)
                    Boxes(0) = Box
                    NumBoxes = 1
                End If
            End If

            'Exit if there are no devices to write
            If (NumBoxes <= 0) Then
                ' With nothing to write, the global indicator is cleared only if the database
                ' reports no device still pending.
                If Not dbAccess.AnyBoxesRequireUpdate Then
                    frmMaine.DefInstance.SetUpdateRequired(False, "")
                End If
                Return True
            End If

#End Region

#Region " Calculate Progress Bar Interval "

            ' Progress is allotted only up to 95, which leaves 100 for UpdateComplete. The bar is
            ' already at 5 from the status set above.
            Dim MaxProgressToAllocate As Integer = 95 - Me.ProgressBar1.Value
            If MaxProgressToAllocate < NumBoxes Then
                intProgressInterval = 1
                ' Worked example: the bar is at 5, so 90 points remain. With 200 devices the bar
                ' moves 1 point every 3 devices (200 / 90 rounded up). With 30 devices it moves
                ' 90 \ 30 = 3 points per device and ends at 95.
                intNumBeforeIncrement = (NumBoxes + MaxProgressToAllocate - 1) \ MaxProgressToAllocate
            Else
                intProgressInterval = MaxProgressToAllocate \ NumBoxes
                intNumBeforeIncrement = 1
            End If
            intCurrDevice = 0
            intCurrIncrement = 0

#End Region

#Region " Update Each Device "

            Dim intIndex As Integer

#Region " Initialize Variables "

            Dim FTPAll As clsBoxFTP
            Dim objBoxItem As BOXITEM
            Dim intDeviceType As Integer

            Dim strMacNum As String
            Dim strIPAddr As String

            Dim strUpdatedBy As String
            Dim strUpdatedWhen As String
            Dim strDirectory As String

            Dim blnOK As Boolean
            Dim blnWriteSuccess As Boolean
            Dim blnUnbalancedAsCheckedAtUpdate As Boolean

            Dim intChannels As Integer
            Dim intInputs As Integer
            Dim intRelays As Integer

#End Region

            strUpdatedBy = System.Net.Dns.GetHostName
            ' The backslashes make the slashes and colons literal, so the culture's date and time
            ' separators are not used. One timestamp is shared by every device in the batch.
            strUpdatedWhen = String.Format("{0:MM\/dd\/yyyy HH\:mm\:ss}", Now)
            For intIndex = 0 To (NumBoxes - 1)

                'Assume failure
                blnWriteSuccess = False

                ' Cancel is checked before and after waiting for a free slot, because the wait can
                ' be long. A cancel counts as an error. The drain loop after the For still ends
                ' every write that was already started.
                If Canceled Then
                    blnError = True
                    Exit For
                End If

#Region " Wait For a Thread to Complete if Max is Reached "

                'If the number of threads already equals MaxThreads
                '    then wait for a thread to complete and then
                '    handle it's results
                If (BoxArray.Count = m_MaxThreads) Then
                    'Wait for a thread to finish
                    MyRet = WaitForAndProcessThread(BoxArray)
                    ' This runs only when the list holds m_MaxThreads writes. At most that many
                    ' device writes are in flight at once.
                    If Not MyRet Then
                        blnError = True
                    End If

                    'Increment counters and progress bar
                    UpdateWriteFilesProgress(intCurrDevice, intCurrIncrement, intNumBeforeIncrement, intProgressInterval, NumBoxes)
                End If
                If Canceled Then
                    blnError = True
                    Exit For
                End If

#End Region

#Region " Initialize Loop Variables "

                strDirectory = ""
                strMacNum = Boxes(intIndex).MacNum
                strIPAddr = Boxes(intIndex).IPAddr
                intDeviceType = Boxes(intIndex).DevType
                intChannels = Boxes(intIndex).Channels
                intInputs = Boxes(intIndex).Inputs
                intRelays = Boxes(intIndex).Relays

#End Region

                'Create Device Data Directory and Write Files In Directory
                strDirectory = CreateDeviceDataDir(strMacNum)
                ' An empty directory name means the directory could not be created, so this device
                ' is skipped and counted as an error.
                If (strDirectory = "") Then
                    blnError = True
                Else
                    'Write All Box Parm Files to the Box Directory
                    'NOTE: blnOK is set to false even if only one error occurs
                    blnOK = WriteAllFiles(strMacNum, strDirectory, intDeviceType, strUpdatedBy, strUpdatedWhen)

                    If Not blnOK Then
                        blnError = True
                    Else
                        'Start Asynchronous Write Files To Box
                        LocalASync = Nothing

                        'blnUnbalancedAsCheckedAtUpdate is set to false because the call
                        '   is assumed to be from some SETUP item
                        'NOTE: blnUnbalancedAsCheckedAtUpdate is set by the call to this
                        '   function is not from setup
                        blnUnbalancedAsCheckedAtUpdate = False

                        'Instantiate the Class that handles the delegated threaded function
                        FTPAll = New clsBoxFTP

                        'Set a variable equal to a delegate to the function to call
                        Dim FTPDeleg As clsBoxFTP.WriteFilesDelegate = AddressOf FTPAll.WriteAllFilesToBox

                        'Instantiate an IAsync object and begin the threaded function 
                        '   which will asynchronously write all parm files to the box
                        Try
                            ' No callback is passed. Completion is picked up by waiting on the
                            ' async wait handles in WaitForAndProcessThread.
                            LocalASync = FTPDeleg.BeginInvoke(strIPAddr, strDirectory, strMacNum, intDeviceType, m_FTPMode, intChannels, intInputs, intRelays, blnUnbalancedAsCheckedAtUpdate, Nothing, Nothing)
                        Catch ex As Exception
                            ErrorLog.WriteException(ex)
                        End Try

                        'If write thread was not started
                        If (LocalASync Is Nothing) Then
                            ' A write that never started is never waited on, so its FTP object is
                            ' disposed right away.
                            blnError = True

                            'Destroy Function Delegate
                            FTPDeleg = Nothing

                            'Destroy FTP Object
                            FTPAll.Dispose()
                            FTPAll = Nothing
                        Else
                            ' Here "success" only means the write thread started. Whether the
                            ' device was written is decided later in WaitForAndProcessThread.
                            blnWriteSuccess = True

                            'Set Values in Structure
                            objBoxItem.IAsync = LocalASync
                            objBoxItem.MacNum = strMacNum
                            objBoxItem.BoxFTP = FTPAll
                            objBoxItem.FTPDeleg = FTPDeleg

                            'Add Structure into AL
                            BoxArray.Add(objBoxItem)
                        End If
                    End If
                End If

#Region " Update Progress Here If Write Thread Was Not Spawned "

                'Increment counters and progress bar
                If Not blnWriteSuccess Then
                    ' A started write counts toward progress only when its thread is processed. A
                    ' device that never started is counted here instead, so each device advances
                    ' the counter exactly once.
                    UpdateWriteFilesProgress(intCurrDevice, intCurrIncrement, intNumBeforeIncrement, intProgressInterval, NumBoxes)
                End If

#End Region

            Next intIndex

#Region " Wait for Final Threads to Finish "

            'Wait for last threads to finish
            Do While (BoxArray.Count > 0)
                'Wait for a thread to finish
                MyRet = WaitForAndProcessThread(BoxArray)
                If Not MyRet Then
                    blnError = True
                End If

                'Increment counters and progress bar
                UpdateWriteFilesProgress(intCurrDevice, intCurrIncrement, intNumBeforeIncrement, intProgressInterval, NumBoxes)
            Loop

#End Region

            'Give threads time to complete
            milliseconds(200)

            'Clear the update required indicator if no devices still require an update
            If Not blnError Then
                ' The indicator is cleared only when the whole run had no error, including no
                ' cancel.
                If Not dbAccess.AnyBoxesRequireUpdate Then
                    frmMaine.DefInstance.SetUpdateRequired(False, "")
                End If
            End If

#End Region

            Return Not blnError
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Selects the multi-device mode, which writes every device that needs an update.
    ''' </summary>
    Public Sub SetUpdateChanged()
        Try
            m_UpdateChanged = True
            m_UpdateSingle = False
            m_SingleMac = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restricts the next run to one device by MAC number.
    ''' </summary>
    Public Sub SetUpdateSingle(ByVal MacNum As String)
        Try
            m_UpdateChanged = False
            m_UpdateSingle = True
            m_SingleMac = MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#End Region

#Region " UpdateStatusDisplay "

    Private Sub UpdateStatusDisplay(ByVal StatusText As String, ByVal ProgressBarValue As Integer)
        Try
            If (Me.InvokeRequired) Then
                Me.Invoke(New UpdateStatusDelegate(AddressOf UpdateStatusDisplay), StatusText, ProgressBarValue)
            Else
                ' After a cancel the status text is frozen so the "Please wait" message stays
                ' visible, but the bar still moves.
                If Not Canceled Then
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

#Region " UpdateWriteFilesProgress "

    Private Function UpdateWriteFilesProgress(ByRef CurrDevice As Integer, ByRef CurrIncrement As Integer, ByVal NumBeforeIncrement As Integer, ByVal ProgressInterval As Integer, ByVal NumBoxes As Integer) As Boolean
        Try
            Dim strMsg As String

            'Increment counters and progress bar
            CurrDevice = CurrDevice + 1
            CurrIncrement = CurrIncrement + 1
            If m_UpdateSingle Then
                strMsg = "Data updated in device"
            Else
                ' The count includes devices whose write failed.
                strMsg = "Data updated in " & CurrDevice & " of " & NumBoxes & " devices"
            End If

            If (CurrIncrement >= NumBeforeIncrement) Then
                CurrIncrement = 0
                UpdateStatusDisplay(strMsg, Me.ProgressBar1.Value + ProgressInterval)
            Else
                UpdateStatusDisplay(strMsg, Me.ProgressBar1.Value)
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

#End Region

#Region " WaitForAndProcessThread "

    Private Function WaitForAndProcessThread(ByRef boxAL As ArrayList) As Boolean
        Dim blnSuccess As Boolean
        Try
            Dim intThread As Integer
            Dim objBoxItem As BOXITEM
            Dim objWaitHandles() As WaitHandle
            Dim strBox As String
            Dim blnWriteSuccess As Boolean
            Dim intIndex As Integer
            Dim blnFTPLogedIn As Boolean

            blnSuccess = False
            blnFTPLogedIn = False
            ' With no pending writes this returns True without waiting on an empty handle set.
            If (boxAL.Count = 0) Then
                blnSuccess = True
                GoTo WaitAndProcessThreadExit
            End If

            'Get the number of device threads
            ReDim objWaitHandles((Math.Min(boxAL.Count, 64) - 1))

            'Enumerate through the array and grab the WaitHandle
            '   for each IAsync object in the AL
            For intThread = 0 To (objWaitHandles.Length - 1)
                objBoxItem = CType(boxAL(intThread), BOXITEM)
                ' Handles are collected in list order, so the index WaitAny returns is also the
                ' index of the finished item in boxAL.
                objWaitHandles(intThread) = objBoxItem.IAsync.AsyncWaitHandle
            Next intThread

            'Wait for first thread to finish
            intIndex = WaitHandle.WaitAny(objWaitHandles)

            'Get the next structure in the array that matches 
            '   the thread that just ended
            objBoxItem = CType(boxAL(intIndex), BOXITEM)

            'Remove the structure from the AL
            boxAL.RemoveAt(intIndex)

            'Get box mac number
            strBox = objBoxItem.MacNum

            'Call EndInvoke and return value
            Try
                ' Output arguments of the delegate, such as blnFTPLogedIn, are filled in only by
                ' EndInvoke, so the login flag is valid only after this call returns.
                blnWriteSuccess = objBoxItem.FTPDeleg.EndInvoke(blnFTPLogedIn, objBoxItem.IAsync)
            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try

            'Destroy Function Delegate
            objBoxItem.FTPDeleg = Nothing

            'Destroy FTP Object
            objBoxItem.BoxFTP.Dispose()
            ' The FTP object is disposed even when EndInvoke threw, because that exception is
            ' caught above.
            objBoxItem.BoxFTP = Nothing

            'Update network file data only if FTP succeeded in logging in (even if the parm
            '   file writes failed)
            If blnFTPLogedIn Then
                ' Network file data is refreshed whenever the login worked, even if some file
                ' writes failed.
                dbAccess.UpdateNetworkFileData(strBox)
            End If

            'Set UpdateRequired to False if all data was successfully written
            If blnWriteSuccess Then
                ' True is returned only when both flags are saved. Static and relay group entries
                ' are deleted once the update flag is cleared, even if setting the reset flag
                ' fails.
                If dbAccess.SetBoxUpdateRequired(False, strBox) Then
                    frmMaine.DefInstance.SetUpdateRequired(False, strBox)

                    If dbAccess.SetBoxResetRequired(True, strBox) Then
                        frmMaine.DefInstance.SetResetRequired(True, strBox)
                        blnSuccess = True
                    End If

                    dbAccess.DeleteStaticEntryByBox(strBox)
                    dbAccess.DeleteRelayGroupEntryByBox(strBox)
                End If
            End If

WaitAndProcessThreadExit:
            Return blnSuccess
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return blnSuccess
        End Try
    End Function

#End Region

End Class
