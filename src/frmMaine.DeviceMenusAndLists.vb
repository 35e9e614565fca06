#region " Option Statements "

Option Strict On
Option Explicit On

#End Region 'Option Statements 

#Region " Imports "
Imports VIP102Tool.DataItems

#End Region 'Imports

Partial Public Class frmMaine
	Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region ' Declarations

#Region "Remove menus"

    ''' <summary>
    ''' Deletes the device from the database, adds it to the ignore list and removes its tree node.
    ''' A failed delete stops before the ignore entry is made.
    ''' </summary>
    Private Sub mnuRemoveIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveIgnore.Click
        Dim strBoxName As String
        Dim IgnoreData As dbIgnoreList
        Dim strBoxNum As String = Nothing
        Dim strMsg As String
        Dim strCaption As String
        Dim lReply As Integer
        Dim strSelBoxName As String = Nothing
        Try
            If Not GetSelectedBoxInfo(strBoxNum, strSelBoxName) Then Return
            strMsg = "Remove the device '" & strSelBoxName & "' and ignore it during all future scans?" & vbNewLine & vbNewLine & _
                     "Note:  To re-detect an ignored device, delete it from the 'Ignore List'" & vbNewLine & _
                     "located under the 'File' menu."
            strCaption = "Remove And Ignore"
            lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, strCaption)
            If lReply <> MsgBoxResult.Yes Then Return
            Cursor = Cursors.WaitCursor
            'Reset all the internal tool variables for a device (except for IP address)
            Call ResetDeviceVariables()
            'Remove the device from the system database
            strBoxName = dbAccess.GetBoxName(strBoxNum)
            ' The name was read above, before DeleteBox, so the ignore entry carries the name the
            ' database held for the device.
            If Not dbAccess.DeleteBox(strBoxNum) Then
                ' The cursor is restored before the message box so the box is not shown under the
                ' wait cursor.
                Cursor = Cursors.Default
                strMsg = "The selected device could not be removed at this time."
                strCaption = "Data Error"
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, strCaption)
                Return
            End If
            'Add the device to the ignore list
            IgnoreData = New dbIgnoreList
            IgnoreData.MacNum = strBoxNum
            IgnoreData.BoxName = strBoxName
            dbAccess.AddEditIgnoreList(IgnoreData)
            ' IgnoreClicks makes treeHW_BeforeSelect return at once, so the selection change
            ' caused by removing the node neither saves form data nor gets cancelled. The Finally
            ' block clears it again if RemoveBoxNode throws.
            IgnoreClicks = True
            Dim boxRemoved As Boolean = RemoveBoxNode(strBoxNum)
            IgnoreClicks = False
            ' When the node was removed the first two refresh flags stay False; otherwise all four
            ' are set.
            If boxRemoved Then
                'We deleted a node from the tree
                RefreshDisplay(False, False, True, True)
            Else
                RefreshDisplay(True, True, True, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuRemoveIgnore_Click

    ''' <summary>
    ''' Same steps as mnuRemoveIgnore_Click without the ignore-list entry.
    ''' </summary>
    Private Sub mnuRemoveSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveSingle.Click
        Dim strBoxNum As String = Nothing
        Dim strMsg As String
        Dim strCaption As String
        Dim lReply As Integer
        Dim strBoxName As String = Nothing
        Try
            If Not GetSelectedBoxInfo(strBoxNum, strBoxName) Then Return
            strMsg = "Remove the device '" & strBoxName & "' from the current scan results?"
            strCaption = "Remove Device"
            lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, strCaption)
            If lReply <> MsgBoxResult.Yes Then Return
            Cursor = Cursors.WaitCursor
            'Reset all the internal tool variables for a device (except for IP address)
            Call ResetDeviceVariables()
            'Remove the device from the system database
            If Not dbAccess.DeleteBox(strBoxNum) Then
                Cursor = Cursors.Default
                strMsg = "The selected device could not be removed at this time."
                strCaption = "Data Error"
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, strCaption)
                Return
            End If
            'Remove the node
            IgnoreClicks = True
            Dim boxRemoved As Boolean = RemoveBoxNode(strBoxNum)
            IgnoreClicks = False
            If boxRemoved Then
                'We deleted a node from the tree
                RefreshDisplay(False, False, True, True)
            Else
                RefreshDisplay(True, True, True, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuRemoveSingle_Click

#End Region 'Remove menus

#Region " Reset menus "

    Private Sub mnuResetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetAll.Click
        Dim blnFormClosed As Boolean
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then Return
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            ' When the data was neither saved nor the edit form closed, the edits are still
            ' pending, so the reset is abandoned without a refresh.
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            'Confirm that the user really wants to reset all devices
            Dim strMsg As String = "All available devices in the system will be reset.  Do you want to continue?"
            Dim strCaption As String = "Reset Devices"
            Dim lReply As Integer = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, strCaption)
            If lReply = MsgBoxResult.Yes Then
                'We want to perform the reset
                Dim frmReset As New frmReset
                frmReset.SetResetAll()
                frmReset.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here once the reset dialog returns.
                frmReset.Dispose()
                frmReset = Nothing
                'Update the display due to the change in the device(s)
                RefreshDisplay(False, True, True, True)
            Else
                'Update the display
                RefreshDisplay(False, False, False, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuResetAll_Click

    Private Sub mnuResetSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetSingle.Click
        Dim strBoxNum As String
        Dim strMsg As String
        Dim strCaption As String
        Dim lReply As Integer
        Dim blnDeviceUpdated As Boolean
        Dim blnFormClosed As Boolean
        Dim blnResetPossible As Boolean
        Dim lState As Integer
        Dim strBoxName As String = Nothing
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then Return
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            blnDeviceUpdated = False
            ' Exits after the save jump to the label instead of returning, so the status display
            ' is still refreshed on every path.
            If Not GetSelectedBoxInfo(strBoxNum, strBoxName) Then GoTo UpdateDisplayStartup
            'Determine if the reset is possible for the device
            If dbAccess.GetScanState(strBoxNum, lState) Then
                If StateAllowsReset(lState) Then blnResetPossible = True
            End If
            ' blnResetPossible stays False when GetScanState fails, so a device with no scan state
            ' is treated as not resettable.
            If Not blnResetPossible Then
                strMsg = "The selected device cannot be reset at this time."
                strCaption = "Reset Error"
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, strCaption)
                GoTo UpdateDisplayStartup
            End If
            'Confirm that the user really wants to reset the device
            strMsg = "The device '" & strBoxName & "' will be reset.  Do you want to continue?"
            strCaption = "Reset Device"
            lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, strCaption)
            If lReply <> MsgBoxResult.Yes Then GoTo UpdateDisplayStartup
            'We want to perform the reset
            Dim frmReset As New frmReset
            frmReset.SetResetSingle(strBoxNum)
            frmReset.ShowDialog()
            frmReset.Dispose()
            frmReset = Nothing
            blnDeviceUpdated = True
            'Update the display due to the change in the device(s)
            RefreshDisplay(False, True, True, True)
' A completed reset leaves here so the lighter refresh under the label does not run after the full
' one.
Exit Sub
UpdateDisplayStartup:
            If Not blnDeviceUpdated Then RefreshDisplay(False, False, False, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuResetSingle_Click

    Private Sub mnuResetUpdated_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetUpdated.Click
        Dim blnFormClosed As Boolean
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then
                Dim msg As String = "Devices cannot be reset while in snapshot mode.  Perform a full system scan to exit snapshot mode."
                MsgBox(msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Reset Not Allowed")
                Return
            End If
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            'Confirm that the user really wants to reset the updated devices
            Dim strMsg As String = "All devices that have been previously updated will be reset.  Do you want to continue?"
            Dim strCaption As String = "Reset Updated Devices"
            Dim lReply As Integer = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, strCaption)
            If lReply = MsgBoxResult.Yes Then
                'We want to perform the reset
                Dim frmReset As New frmReset
                frmReset.SetResetUpdated()
                frmReset.ShowDialog()
                frmReset.Dispose()
                frmReset = Nothing
                'Update the display due to the change in the device(s)
                RefreshDisplay(False, True, True, True)
            Else
                'Update the display
                RefreshDisplay(False, False, False, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuResetUpdated_Click

#End Region 'Reset menus

#Region "Scan menus"

    Private Sub mnuSaveSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveSnapshot.Click
        Dim blnFormClosed As Boolean
        Try
            'Save the current form data 
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            Dim strReturn As String = ""
            Dim strMsg As String
            'Write the tool version into the system database for file compatability checks
            dbAccess.WriteToolVersion(WhoAmIVersion)
            SFD1.Title = "Save Snapshot As"
            SFD1.Filter = "Microsoft Access Databases (*.mdb)|*.mdb"
            SFD1.FilterIndex = 0
            ' The dialog repeats until a file other than DEFAULT_DB or SYSTEM_DB is picked.
            ' Cancelling leaves strReturn empty, so the copy below is skipped.
            Do Until strReturn.Length > 0
                SFD1.FileName = ""
                'Canceled file selection
                If SFD1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Do
                'Selected file OK
                If SFD1.FileName = DEFAULT_DB Or SFD1.FileName = SYSTEM_DB Then
                    strMsg = "The selected file is used by the tool and cannot be overwritten.  Please select a different file."
                    MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid File")
                Else
                    strReturn = SFD1.FileName
                End If
            Loop
            If strReturn.Length > 0 Then
                Cursor = Cursors.WaitCursor
                'Refresh the screen to show the cursor
                Refresh()
                sbPanelMsg.Text = "Saving snapshot..."
                Dim lRet As Boolean = CopyFile(SYSTEM_DB, strReturn)
                sbPanelMsg.Text = ""
                Cursor = Cursors.Default
                If Not lRet Then
                    strMsg = "The snapshot file could not be saved at this time."
                    MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "File Error")
                    Return
                End If
                'Reset the snapshot mode if we are saving a snapshot while editing a snapshot
                If SnapshotMode Then Call EnterSnapshotMode(strReturn, WhoAmIVersion, False)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            sbPanelMsg.Text = ""
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuSaveSnapshot_Click

    Private Sub mnuScanAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScanAll.Click
        Dim boContinue As Boolean
        Dim lReply As Integer
        Dim msg As String
        Dim strCaption As String
        Dim blnTriedReset As Boolean
        Dim blnTriedUpdate As Boolean
        Try
            If SnapshotMode Then
                msg = "Performing a full system scan will exit snapshot mode.  Do you want to continue?"
                strCaption = "Exit Snapshot Mode"
                lReply = MsgBox(msg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Exclamation, strCaption)
                If lReply = MsgBoxResult.Yes Then boContinue = True
            Else
                boContinue = True
            End If

            ' AndAlso means CheckUpdateResetBeforeContinue is not called when the user declined to
            ' leave snapshot mode. Snapshot mode is exited only after both checks pass, so a
            ' cancel leaves it in place.
            If boContinue AndAlso CheckUpdateResetBeforeContinue(False, True, blnTriedUpdate, blnTriedReset) AndAlso Not blnTriedReset Then
                'Exit snapshot mode
                If SnapshotMode Then ExitSnapshotMode()
                'Performing a full scan of all devices
                Dim scanDialog As New frmScan
                scanDialog.SetScanAll()
                scanDialog.ShowDialog()
                scanDialog.Dispose()
                scanDialog = Nothing
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuScanAll_Click

    Private Sub mnuScanMissing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScanMissing.Click
        Dim blnFormClosed As Boolean
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then Return
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            Dim frmScan As New frmScan
            frmScan.SetScanMissing()
            frmScan.ShowDialog()
            frmScan.Dispose()
            frmScan = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuScanMissing_Click

    Private Sub mnuScanSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScanSingle.Click
        Dim scanPerformed As Boolean
        Dim strBoxNum As String = Nothing
        Dim msg As String
        Dim reply As Integer
        Dim strBoxName As String = Nothing
        Dim lState As Integer
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then Return
            If Not GetSelectedBoxInfo(strBoxNum, strBoxName) Then Return
            'Determine if a single box scan is possible for the device
            scanPerformed = False
            ' scanPerformed first acts as the "scan allowed" flag; it stays False when
            ' GetScanState fails.
            If dbAccess.GetScanState(strBoxNum, lState) Then
                If StateAllowsSingleScan(lState) Then scanPerformed = True
            End If
            If Not scanPerformed Then
                msg = "The selected device cannot be individually scanned at this time."
                MsgBox(msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Scan Error")
                Return
            End If
            'Confirm that the user wants to scan the box if the device needs updating
            If UpdatePossible Or dbAccess.CanUpdateBox(strBoxNum) Then
                msg = "This device requires an update or changes will be lost.  Do you want to update the device now?"
                reply = MsgBox(msg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Exclamation, "Update Required")
                If reply = MsgBoxResult.Yes Then
                    ' Choosing Yes runs the update instead of the scan, and clearing the flag
                    ' stops the scan from following it. Passing mnuScanSingle as sender makes
                    ' mnuUpdateSingle_Click skip its own confirmation, since the user has already
                    ' agreed here. Choosing No goes on to the scan.
                    scanPerformed = False
                    'Update the device with changes
                    Call mnuUpdateSingle_Click(mnuScanSingle, New System.EventArgs)
                ElseIf reply = MsgBoxResult.Cancel Then
                    scanPerformed = False
                    Return
                End If
            End If
            If scanPerformed Then
                'Scan the single device
                Dim scanDialog As New frmScan
                scanDialog.SetScanSingle(strBoxNum)
                scanDialog.ShowDialog()
                scanDialog.Dispose()
                scanDialog = Nothing
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuScanSingle_Click

#End Region 'Scan menus

    Private Sub mnuSendMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSendMonitor.Click
        Dim blnFormClosed As Boolean
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            ' There is no snapshot check here, so monitoring data can be sent in either mode.
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            'Send the monitoring information
            Dim frmSendMonitor As New frmSendMonitor
            frmSendMonitor.ShowDialog()
            frmSendMonitor.Dispose()
            frmSendMonitor = Nothing
            'Update the displayed status as the states have changed for sending monitoring
            RefreshDisplay(False, False, False, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuSendMonitor_Click

#Region " Snapshot menus "

    ''' <summary>
    ''' Entering snapshot mode deletes every box from the working database, so that happens only
    ''' after CheckUpdateResetBeforeContinue passes. Leaving asks for confirmation only when the
    ''' tree still lists nodes.
    ''' </summary>
    Private Sub mnuSnapshotMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSnapshotMode.Click
        Dim strMsg As String
        Dim strCaption As String
        Dim lRet As Integer
        Dim blnTriedUpdate As Boolean
        Dim blnTriedReset As Boolean
        Try
            If SnapshotMode Then
                If treeHW.GetNodeCount(True) = 0 Then
                    'No devices listed
                    lRet = MsgBoxResult.Yes
                Else
                    'Confirm leaving snapshot mode
                    strMsg = "Exit Snapshot Mode and remove all devices that are listed?"
                    strCaption = "Exit Snapshot Mode"
                    lRet = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Exclamation, strCaption)
                End If
                If lRet = MsgBoxResult.Yes Then
                    Call ExitSnapshotMode()
                End If
            Else
                ' Check for changes or required updates/resets
                If CheckUpdateResetBeforeContinue(True, True, blnTriedUpdate, blnTriedReset) Then
                    'Remove all devices from the working database
                    dbAccess.DeleteAllBoxes()
                    'Write the tool version into the system database for file compatability checks
                    dbAccess.WriteToolVersion(WhoAmIVersion)
                    'Enter the snapshot mode
                    Call EnterSnapshotMode("", WhoAmIVersion, True)
                End If
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuSnapshotMode_Click

    ''' <summary>
    ''' SaveSetting writes to the per-user Visual Basic settings area of the registry under
    ''' WhoAmITitle. The stored "1" or "0" and the check mark are changed together, so the menu
    ''' always shows the value just written.
    ''' </summary>
    Private Sub mnuStartup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartup.Click
        Try
            'Set the value in the registry and toggle the menu.
            If (mnuStartup.Checked) Then
                'current setting = yes, selecting menu turns it off
                SaveSetting( WhoAmITitle, "Settings", "StartScreen", "0")
                mnuStartup.Checked = False
            Else
                'current setting = no, selecting menu turns is on
                SaveSetting( WhoAmITitle, "Settings", "StartScreen", "1")
                mnuStartup.Checked = True
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuStartup_Click

    Private Sub mnuStaticCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStaticCache.Click
        Dim blnFormClosed As Boolean
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            ' The wait cursor covers loading frmStaticCache; Finally restores it even if the form
            ' throws.
            Cursor = Cursors.WaitCursor
            Dim frmSCache As New frmStaticCache
            frmSCache.ShowDialog()
            frmSCache.Dispose()
            frmSCache = Nothing
            'Update the displayed status
            RefreshDisplay(False, False, False, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuStaticCache_Click

#End Region ' Snapshot menus 

#Region " Update menus "

    Private Sub mnuUpdateChanged_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateChanged.Click
        Dim blnConflictsExist As Boolean
        Dim blnCanceled As Boolean
        Dim blnResetAsked As Boolean
        Dim blnFormClosed As Boolean
        Dim strMsg As String
        Dim lReply As Integer
        Dim blnTriedReset As Boolean
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then
                strMsg = "Devices cannot be updated while in snapshot mode.  Perform a full system scan to exit snapshot mode."
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Update Not Allowed")
                Return
            End If
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            RefreshDisplay(False, False, False, True)
            'Determine if all the available conflicts were resolved
            Cursor = Cursors.WaitCursor
            Call CheckForAllConflicts(True, False, blnConflictsExist)
            Cursor = Cursors.Default
            'Confirm that the user really wants to update the selected device(s) if some conflicts still exist
            If blnConflictsExist Then
                strMsg = "Conflicts exist that should be resolved before performing an update." & vbNewLine & vbNewLine & _
                         "Continue to update changed devices without resolving the conflicts?"
                ' With conflicts the default button is No, so pressing Enter does not start the
                ' update; without conflicts Yes is the default.
                lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Update Despite Conflicts")
            Else
                strMsg = "All changed devices will be updated.  Do you want to continue?"
                lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Exclamation, "Update Changed Devices")
            End If
            ' An empty box number asks PerformSystemUpdate for all changed devices, while
            ' mnuUpdateSingle_Click passes the selected one. The result flags are not used
            ' afterward.
            If lReply = MsgBoxResult.Yes Then
                'Update all the available changed devices on the network
                Call PerformSystemUpdate(False, "", blnCanceled, blnResetAsked, blnTriedReset)
                'Update the display due to the change in the device(s)
                RefreshDisplay(False, True, True, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuUpdateChanged_Click

    Private Sub mnuUpdateSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateSingle.Click
        Dim blnConflictsExist As Boolean
        Dim blnCanceled As Boolean
        Dim blnResetAsked As Boolean
        Dim blnFormClosed As Boolean
        Dim strBoxNum As String = Nothing
        Dim strName As String = Nothing
        Dim strMsg As String
        Dim lReply As Integer
        Dim blnTriedReset As Boolean
        Try
            'Make sure that we are not running in snapshot mode
            If SnapshotMode Then Return
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            RefreshDisplay(False, False, False, True)
            If Not GetSelectedBoxInfo(strBoxNum, strName) Then Return
            'Determine if the update is possible for the device
            If Not dbAccess.CanUpdateBox(strBoxNum) Then
                strMsg = "The selected device does not require an update at this time."
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Update Information")
                Return
            End If
            Cursor = Cursors.WaitCursor
            'Determine if all the available conflicts were resolved
            Call CheckForAllConflicts(True, False, blnConflictsExist)
            Cursor = Cursors.Default
            'Confirm that the user really wants to update the selected device if some conflicts still exist
            If blnConflictsExist Then
                strMsg = "Conflicts exist that should be resolved before performing an update." & vbNewLine & vbNewLine & _
                         "Continue to update the device '" & strName & "' without resolving the conflicts?"
                ' Conflicts still prompt when the call came from mnuScanSingle_Click, so the user
                ' can back out after agreeing to update there.
                lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Update Despite Conflicts")
            ElseIf sender Is mnuScanSingle Then
                'We already have confirmed the scan/update when picked from the menu
                lReply = MsgBoxResult.Yes
            Else
                strMsg = "The device '" & strName & "' will be updated with changes.  Do you want to continue?"
                lReply = MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Exclamation, "Update Device")
            End If
            If lReply = MsgBoxResult.Yes Then
                'Update the single selected device
                Call PerformSystemUpdate(False, strBoxNum, blnCanceled, blnResetAsked, blnTriedReset)
                'Update the display due to the change in the device(s)
                RefreshDisplay(False, True, True, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuUpdateSingle_Click

#End Region 'Update menus

    Private Sub tbToolbar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbToolbar.ButtonClick
        Try
            ' Buttons are matched by Tag, and a tag not listed below does nothing. Each call
            ' passes the matching menu item as sender, so a handler that tests its sender acts as
            ' if the menu was used.
            Dim strKey As String = CStr(e.Button.Tag)

            Select Case strKey
                Case "Networks" : mnuNetworks_Click(mnuNetworks, New System.EventArgs)
                Case "Scan" : mnuScanAll_Click(mnuScanAll, New System.EventArgs)
                Case "Update" : mnuUpdateChanged_Click(mnuUpdateChanged, New System.EventArgs)
                Case "Reset" : mnuResetUpdated_Click(mnuResetUpdated, New System.EventArgs)
                Case "AssignIP" : mnuAssignIP_Click(mnuAssignIP, New System.EventArgs)
                Case "StaticCache" : mnuStaticCache_Click(mnuStaticCache, New System.EventArgs)
                Case "GroupCache" : mnuGroupCache_Click(mnuGroupCache, New System.EventArgs)
                Case "GroupMember" : mnuGroupMember_Click(mnuGroupMember, New System.EventArgs)
                Case "CIDRinging" : mnuCIDRinging_Click(mnuCIDRinging, New System.EventArgs)
                Case "CodeTrans" : mnuCodeTranslation_Click(mnuCodeTranslation, New System.EventArgs)
                Case "RelayGroups" : mnuRelayGroups_Click(mnuRelayGroups, New System.EventArgs)
                Case "Conflicts" : mnuAllConflicts_Click(mnuAllConflicts, New System.EventArgs)
            End Select
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'tbToolbar_ButtonClick

    Private Sub listHW_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listHW.DoubleClick
        Try
            Call DoListSelect()
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'listHW_DoubleClick

    Private Sub listHW_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listHW.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                DoListSelect()
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'listHW_KeyDown

    Private Sub listHW_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listHW.MouseUp
        Dim scanInfoAvailable As Boolean
        Dim lState As Integer
        Dim strBox As String
        Dim strTag As String
        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim lvItem As ListViewItem = listHW.GetItemAt(e.X, e.Y)
                If Not lvItem Is Nothing Then
                    strTag = CStr(lvItem.Tag)
                    If IsBoxNode(strTag) Then
                        ' Drops the first character of the tag to get the box number; a tag "x123"
                        ' gives "123".
                        strBox = Mid(strTag, 2)
                        ' Enable/Disable "Update Changes" menu
                        If SnapshotMode Then
                            ' Never an update
                            mnuBoxContextUpdate.Enabled = False
                        Else
                            mnuBoxContextUpdate.Enabled = dbAccess.CanUpdateBox(strBox)
                        End If

                        ' When no scan state is available, reset, single scan and IP assignment
                        ' are all disabled. The update item is set above regardless of scan state.
                        scanInfoAvailable = dbAccess.GetScanState(strBox, lState)
                        If scanInfoAvailable Then
                            ' Enable/Disable "Reset Device" and "Individual Scan" menus
                            If SnapshotMode Then
                                ' Never a Reset or Individual scan
                                mnuBoxContextReset.Enabled = False
                                mnuBoxContextScan.Enabled = False
                            Else
                                ' Outside snapshot mode the scan state alone decides which of
                                ' these two items are enabled.
                                mnuBoxContextReset.Enabled = StateAllowsReset(lState)
                                mnuBoxContextScan.Enabled = StateAllowsSingleScan(lState)
                            End If
                            ' Enable/Disable "Assign IP Address" menu
                            mnuBoxContextAssignIP.Enabled = StateAllowsAssignIP(lState)
                        Else
                            mnuBoxContextReset.Enabled = False
                            mnuBoxContextScan.Enabled = False
                            mnuBoxContextAssignIP.Enabled = False
                        End If

                        ' The menu is shown only for box items; right-clicking other items or
                        ' empty space shows nothing.
                        BoxContextMenu.Show(listHW, New Point(e.X, e.Y))
                    End If
                End If
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'listHW_MouseUp

    Private Sub treeHW_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeHW.AfterCollapse
        Try
            ' Tags are stored wrapped in commas so a search for one tag cannot match inside a
            ' longer one. For example, after expanding "A1" then "A12", ExpandedNodes is
            ' ",A1,,A12,", and collapsing "A1" removes only ",A1,", leaving ",A12,".
            Dim nodeTag As String = ","c & CStr(e.Node.Tag) & ","c
            ExpandedNodes = Replace(ExpandedNodes, nodeTag, "")
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'treeHW_AfterCollapse

    Private Sub treeHW_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeHW.AfterExpand
        Try
            Dim nodeTag As String = ","c & CStr(e.Node.Tag) & ","c
            ' Appending only when absent keeps each tag in the list once, so the single Replace on
            ' collapse removes it fully.
            If InStr(1, ExpandedNodes, nodeTag) = 0 Then
                ExpandedNodes &= nodeTag
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'treeHW_AfterExpand

    Private Sub treeHW_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treeHW.BeforeSelect
        Dim blnFormClosed As Boolean
        Try
            If IgnoreClicks Then Return
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            ' If the data was neither saved nor the edit form closed, the new selection is
            ' cancelled so the user stays on the node whose edits are pending.
            If Not blnUpdatedChanges And Not blnFormClosed Then e.Cancel = True
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'treeHW_BeforeSelect

End Class 'frmMaine
