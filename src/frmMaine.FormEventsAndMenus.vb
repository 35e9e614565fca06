Imports System
Imports System.Threading


Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

#Region " Private Data "

#End Region

#Region " Public Data "

#End Region

#Region " Private Methods "

#Region " Dialogs "

    ''' <summary>
    ''' What the menu items that open a dialog share: the hosted form's data is saved first and the
    ''' dialog does not open when that fails; afterwards it is disposed and the display refreshed,
    ''' with the tree and menus rebuilt when RebuildTree is set.
    ''' </summary>
    Private Sub ShowDialogAfterSave(ByVal Dlg As Form, ByVal WaitCursor As Boolean, ByVal RebuildTree As Boolean)
        Dim blnFormClosed As Boolean
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If blnUpdatedChanges Or blnFormClosed Then
                If WaitCursor Then Cursor = Cursors.WaitCursor
                Dlg.ShowDialog()
                'Update the displayed status
                RefreshDisplay(False, RebuildTree, RebuildTree, True)
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Dlg.Dispose()
            Cursor = Cursors.Default
        End Try
    End Sub 'ShowDialogAfterSave

#End Region 'Dialogs

#Region " Form events "

    ''' <summary>
    ''' Builds the tree from the database, restores the window from the registry and starts the
    ''' one-shot timer that shows the start-up screen once the window is up.
    ''' </summary>
    Private Sub frmMaine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            htForTree = New Hashtable
            Me.Text = WhoAmITitle
            SizeFromRegistry()
            RefreshDisplay(True, True, True, True)
            mnuStartup.Checked = (GetSetting(WhoAmITitle, "Settings", "StartScreen", "1") = "1")
            TimerStartup.Enabled = True
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'frmMaine_Load

    ''' <summary>
    ''' Pending edits, updates and resets are settled before the window goes; then its size, place
    ''' and state are stored under the keys SizeFromRegistry reads.
    ''' </summary>
    Private Sub frmMaine_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim blnFormClosed As Boolean
        Dim blnTriedUpdate As Boolean
        Dim blnTriedReset As Boolean
        Try
            'Save the current form data
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then
                e.Cancel = True
                Return
            End If
            'Check for changes or required updates/resets
            If Not CheckUpdateResetBeforeContinue(True, False, blnTriedUpdate, blnTriedReset) Then
                e.Cancel = True
                Return
            End If
            ' A maximized or minimized window keeps the size and place it had when last normal.
            If Me.WindowState = FormWindowState.Normal Then
                SaveSetting(WhoAmITitle, "Settings", "MainWidthNET", CStr(Me.Width))
                SaveSetting(WhoAmITitle, "Settings", "MainHeightNET", CStr(Me.Height))
                SaveSetting(WhoAmITitle, "Settings", "MainLeftNET", CStr(Me.Left))
                SaveSetting(WhoAmITitle, "Settings", "MainTopNET", CStr(Me.Top))
            End If
            If Me.WindowState <> FormWindowState.Minimized Then
                SaveSetting(WhoAmITitle, "Settings", "MainWinStateNET", CStr(CInt(Me.WindowState)))
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'frmMaine_Closing

    Private Sub frmMaine_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            CloseCurrentForm()
            dbAccess.Disconnect()
            dbAccess.Dispose()
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'frmMaine_Closed

#End Region 'Form events

#Region " File menus "

    Private Sub mnuAddSampleDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddSampleDevices.Click
        'Sample devices exist only in snapshot mode
        If SnapshotMode Then
            ShowDialogAfterSave(New frmAddSampleDevices, False, False)
        End If
    End Sub 'mnuAddSampleDevices_Click

    ''' <summary>
    ''' Deletes the cached settings files of every device; the next scan fetches them again.
    ''' </summary>
    Private Sub mnuClearFileCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearFileCache.Click
        Dim strMsg As String
        Try
            strMsg = "All locally stored device files will be deleted.  Do you want to continue?"
            If MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Clear File Cache") <> MsgBoxResult.Yes Then Return
            Cursor = Cursors.WaitCursor
            Dim blnCleared As Boolean = modDataFiles.ClearFileCache()
            Cursor = Cursors.Default
            If Not blnCleared Then
                strMsg = "The file cache could not be completely cleared at this time."
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "File Error")
            End If
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuClearFileCache_Click

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            'Closing asks about pending changes and may cancel
            Me.Close()
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuExit_Click

    Private Sub mnuIgnoreList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIgnoreList.Click
        ShowDialogAfterSave(New frmIgnoreList, False, False)
    End Sub 'mnuIgnoreList_Click

    Private Sub mnuLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegend.Click
        Try
            Dim frmLeg As New frmLegend
            frmLeg.ShowDialog()
            frmLeg.Dispose()
            frmLeg = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuLegend_Click

    ''' <summary>
    ''' The snapshot replaces the working database, so pending updates and resets are settled
    ''' first. frmLoadSnapshot enters snapshot mode itself when the load succeeds.
    ''' </summary>
    Private Sub mnuLoadSnapshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadSnapshot.Click
        Dim blnTriedUpdate As Boolean
        Dim blnTriedReset As Boolean
        Try
            'Check for changes or required updates/resets
            If Not CheckUpdateResetBeforeContinue(True, True, blnTriedUpdate, blnTriedReset) Then Return
            Dim frmLoad As New frmLoadSnapshot
            frmLoad.ShowDialog()
            frmLoad.Dispose()
            frmLoad = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuLoadSnapshot_Click

    Private Sub mnuNetworks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNetworks.Click
        ShowDialogAfterSave(New frmNetworks, False, False)
    End Sub 'mnuNetworks_Click

#End Region 'File menus

#Region " Communications menus "

    Private Sub mnuFirmware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFirmware.Click
        'Make sure that we are not running in snapshot mode
        If Not SnapshotMode Then
            ShowDialogAfterSave(New frmFirmwareSelect, False, True)
        End If
    End Sub 'mnuFirmware_Click

    ''' <summary>
    ''' Same steps as mnuRemoveSingle_Click for every device; the tree is rebuilt from the emptied
    ''' database.
    ''' </summary>
    Private Sub mnuRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveAll.Click
        Dim strMsg As String
        Try
            strMsg = "Remove all devices from the current scan results?"
            If MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Remove All Devices") <> MsgBoxResult.Yes Then Return
            Cursor = Cursors.WaitCursor
            'Reset all the internal tool variables for a device (except for IP address)
            Call ResetDeviceVariables()
            'Remove the devices from the system database
            If Not dbAccess.DeleteAllBoxes() Then
                Cursor = Cursors.Default
                strMsg = "The devices could not be removed at this time."
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Data Error")
            End If
            RefreshDisplay(True, True, True, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuRemoveAll_Click

#End Region 'Communications menus

#Region " Programming menus "

    Private Sub mnuAssignDialCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssignDialCodes.Click
        ShowDialogAfterSave(New frmAssignDialCodes, False, False)
    End Sub 'mnuAssignDialCodes_Click

    Private Sub mnuAssignIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssignIP.Click
        ShowAssignIP(False)
    End Sub 'mnuAssignIP_Click

    ''' <summary>
    ''' Opens frmAssignIP for every device, or for the selected one only, after the hosted form's
    ''' data is saved; the display is rebuilt when an assignment was tried.
    ''' </summary>
    Private Sub ShowAssignIP(ByVal SelectedOnly As Boolean)
        Dim blnFormClosed As Boolean
        Dim strBoxNum As String = Nothing
        Dim strBoxName As String = Nothing
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            If SelectedOnly AndAlso Not GetSelectedBoxInfo(strBoxNum, strBoxName) Then Return
            Dim frmIP As New frmAssignIP
            If SelectedOnly Then
                frmIP.SetAssignByMac(strBoxNum)
            Else
                frmIP.SetAssignByAll()
            End If
            frmIP.ShowDialog()
            Dim blnTriedAssign As Boolean = frmIP.TriedAssign
            frmIP.Dispose()
            frmIP = Nothing
            'Update the display due to the change in the device(s)
            If blnTriedAssign Then RefreshDisplay(False, True, True, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'ShowAssignIP

    Private Sub mnuAssignNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssignNames.Click
        Dim blnFormClosed As Boolean
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            Dim frmNames As New frmAssignNames
            frmNames.ShowDialog()
            Dim blnAnyAssigned As Boolean = frmNames.AnyAssigned
            frmNames.Dispose()
            frmNames = Nothing
            'Update the display due to the change in the device(s)
            If blnAnyAssigned Then RefreshDisplay(False, True, True, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuAssignNames_Click

#End Region 'Programming menus

#Region " System menus "

    Private Sub mnuCIDRinging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCIDRinging.Click
        ShowDialogAfterSave(New frmCIDRinging, True, False)
    End Sub 'mnuCIDRinging_Click

    Private Sub mnuCodeTranslation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCodeTranslation.Click
        ShowDialogAfterSave(New frmCodeTranslation, True, False)
    End Sub 'mnuCodeTranslation_Click

    Private Sub mnuDialCodeLength_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDialCodeLength.Click
        Dim frmLength As New frmDialCodeLength
        frmLength.FoundConflicts = False
        'A new length marks the devices for update
        ShowDialogAfterSave(frmLength, False, True)
    End Sub 'mnuDialCodeLength_Click

    Private Sub mnuGroupCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupCache.Click
        ShowDialogAfterSave(New frmGroupCache, True, False)
    End Sub 'mnuGroupCache_Click

    Private Sub mnuGroupMember_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupMember.Click
        ShowDialogAfterSave(New frmGroupMembers, True, False)
    End Sub 'mnuGroupMember_Click

    Private Sub mnuNetworkSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNetworkSettings.Click
        ShowDialogAfterSave(New frmNetworkGlobal, False, False)
    End Sub 'mnuNetworkSettings_Click

    Private Sub mnuRelayGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRelayGroups.Click
        ShowDialogAfterSave(New frmRelayGroups, True, False)
    End Sub 'mnuRelayGroups_Click

#End Region 'System menus

#Region " Conflicts menus "

    Private Sub mnuAllConflicts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllConflicts.Click
        Dim blnFormClosed As Boolean
        Dim blnConflictsExist As Boolean
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            ' AlwaysShow opens frmAllConflicts even when nothing is found.
            Cursor = Cursors.WaitCursor
            Call CheckForAllConflicts(False, True, blnConflictsExist)
            'Update the displayed status
            RefreshDisplay(False, False, False, True)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuAllConflicts_Click

    Private Sub mnuDialCodeConflicts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDialCodeConflicts.Click
        ShowDialCodeErrors(frmDialCodeError.CodeErrorTypes.AllConflicts)
    End Sub 'mnuDialCodeConflicts_Click

    Private Sub mnuDialCodeLengthConflicts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDialCodeLengthConflicts.Click
        ShowDialCodeErrors(frmDialCodeError.CodeErrorTypes.CodeLengths)
    End Sub 'mnuDialCodeLengthConflicts_Click

    ''' <summary>
    ''' Lists the dial code conflicts (AllConflicts) or the codes that do not fit the current code
    ''' length (CodeLengths) in frmDialCodeError, after the hosted form's data is saved.
    ''' </summary>
    Private Sub ShowDialCodeErrors(ByVal ErrorType As frmDialCodeError.CodeErrorTypes)
        Dim blnFormClosed As Boolean
        Dim CodeErrorList As ArrayList = Nothing
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            Cursor = Cursors.WaitCursor
            If ErrorType = frmDialCodeError.CodeErrorTypes.CodeLengths Then
                'Get the list of Dial Codes that do not match the current length
                dbAccess.CheckDialCodeLengths(CodeErrorList, CURRENT_CODE_LENGTH)
            Else
                'Get the list of conflicts
                dbAccess.GetAllCodeConflicts(CodeErrorList)
            End If
            'Show the list of error codes
            Dim showForm As New frmDialCodeError()
            showForm.CodeErrorType = ErrorType
            showForm.EnteredCode = ""
            showForm.CodesToList = CodeErrorList
            Cursor = Cursors.Default
            showForm.ShowDialog()
            showForm.Dispose()
            showForm = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'ShowDialCodeErrors

    Private Sub mnuIPConflicts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIPConflicts.Click
        Dim blnFormClosed As Boolean
        Dim ConflictList As ArrayList = Nothing
        Try
            'Save the current form data so we keep the current node state
            Dim blnUpdatedChanges As Boolean = SaveCurrentFormData(blnFormClosed)
            If Not (blnUpdatedChanges Or blnFormClosed) Then Return
            Cursor = Cursors.WaitCursor
            'Get the list of conflicts
            dbAccess.GetAllIPConflicts(ConflictList)
            'Show the list of IP conflicts
            Dim showForm As New frmIPConflicts()
            showForm.ShowIPError = False
            showForm.IPConflicts = ConflictList
            Cursor = Cursors.Default
            showForm.ShowDialog()
            showForm.Dispose()
            showForm = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub 'mnuIPConflicts_Click

#End Region 'Conflicts menus

#Region " Help menus "

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Try
            Dim frmAboutBox As New frmAbout
            frmAboutBox.ShowDialog()
            frmAboutBox.Dispose()
            frmAboutBox = Nothing
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuAbout_Click

#End Region 'Help menus

#Region " Box context menu "

    ''' <summary>
    ''' Assigns an address to the device the context menu was opened on.
    ''' </summary>
    Private Sub mnuBoxContextAssignIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextAssignIP.Click
        ShowAssignIP(True)
    End Sub 'mnuBoxContextAssignIP_Click

    ''' <summary>
    ''' The context items run the matching menu handlers with themselves as sender, so
    ''' mnuUpdateSingle_Click still asks before updating.
    ''' </summary>
    Private Sub mnuBoxContextRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextRemove.Click
        Try
            Call mnuRemoveSingle_Click(sender, e)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuBoxContextRemove_Click

    Private Sub mnuBoxContextRemoveIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextRemoveIgnore.Click
        Try
            Call mnuRemoveIgnore_Click(sender, e)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuBoxContextRemoveIgnore_Click

    Private Sub mnuBoxContextReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextReset.Click
        Try
            Call mnuResetSingle_Click(sender, e)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuBoxContextReset_Click

    Private Sub mnuBoxContextScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextScan.Click
        Try
            Call mnuScanSingle_Click(sender, e)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuBoxContextScan_Click

    Private Sub mnuBoxContextUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBoxContextUpdate.Click
        Try
            Call mnuUpdateSingle_Click(sender, e)
        Catch ex As Exception
            'Log the error
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'mnuBoxContextUpdate_Click

#End Region 'Box context menu

#End Region

#Region " Public Methods "

#End Region

End Class
