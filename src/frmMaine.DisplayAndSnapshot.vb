' Drives the main window's hardware tree, its device context menu, tab switching, the startup
' prompt, entry to and exit from snapshot mode, and the confirmation flow for updating and
' resetting devices. Tree nodes are keyed by a one-letter prefix plus an identifier ("B" for a
' device, "S" for a subnet), and htForTree maps each key to its node, so list items, selection and
' removal can find nodes by key. Before the active tab changes, SaveCurrentFormData asks the
' hosted form to save. CheckUpdateResetBeforeContinue chains that save, a conflict check,
' PerformSystemUpdate and a reset dialog into one yes/no answer for the caller. RefreshDisplay
' sets IgnoreClicks while it rebuilds, so the selection and tab events raised by the rebuild do
' not start saves or reloads. It marshals to the UI thread when called from another thread, and
' most members log exceptions to ErrorLog and return False.
Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Skipped while IgnoreClicks is set, so selections made by RefreshDisplay's rebuild do not
    ''' reload the display. The four LAST_* counters are zeroed before the new node is shown.
    ''' </summary>
    Private Sub treeHW_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeHW.AfterSelect
        Try
            If Me.IgnoreClicks = False Then
                ResetDeviceVariables()
                SetupDisplayForNode(CStr(e.Node.Tag))
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On a right click, selects the node under the pointer, and for device nodes only, enables
    ''' each context item from snapshot mode, the update flags and the device's stored scan state
    ''' before showing the menu.
    ''' </summary>
    Private Sub treeHW_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treeHW.MouseUp

        Try
            If e.Button = MouseButtons.Right Then
                Dim tnIn As TreeNode
                Dim tnSel As TreeNode
                Dim bRet As Boolean
                Dim strMacNum As String
                Dim strNode As String
                Dim intState As Integer

                tnIn = treeHW.GetNodeAt(e.X, e.Y)

                If tnIn Is Nothing Then Exit Sub
                ' Setting SelectedNode raises AfterSelect, so the clicked device's display is
                ' loaded before the menu appears.
                treeHW.SelectedNode = tnIn

                tnSel = treeHW.SelectedNode
                ' If the selection did not land on the clicked node, no menu is shown.
                If tnSel.Tag <> tnIn.Tag Then Exit Sub

                strNode = CStr(tnIn.Tag)
                If IsBoxNode(strNode) = False Then Exit Sub

                ' Strips the one-letter prefix, so a key of "B1234" gives "1234".
                strMacNum = Mid$(strNode, 2)
                If SnapshotMode Then
                    'no update in snapshot mode
                    Me.mnuBoxContextUpdate.Enabled = False
                Else
                    ' When UpdatePossible is set, update is offered for any device; otherwise
                    ' dbAccess decides per device.
                    If UpdatePossible Then
                        Me.mnuBoxContextUpdate.Enabled = True
                    Else
                        Me.mnuBoxContextUpdate.Enabled = dbAccess.CanUpdateBox(strMacNum)
                    End If
                End If

                ' GetScanState fills intState by reference; if it reports failure, all three
                ' state-dependent items are disabled.
                bRet = dbAccess.GetScanState(strMacNum, intState)

                If bRet Then
                    If SnapshotMode Then
                        Me.mnuBoxContextReset.Enabled = False
                        Me.mnuBoxContextScan.Enabled = False
                    Else
                        Me.mnuBoxContextReset.Enabled = StateAllowsReset(intState)
                        Me.mnuBoxContextScan.Enabled = StateAllowsSingleScan(intState)
                    End If

                    ' Assign IP depends only on the scan state, so unlike reset and scan it stays
                    ' available in snapshot mode.
                    Me.mnuBoxContextAssignIP.Enabled = StateAllowsAssignIP(intState)
                Else
                    Me.mnuBoxContextReset.Enabled = False
                    Me.mnuBoxContextScan.Enabled = False
                    Me.mnuBoxContextAssignIP.Enabled = False
                End If

                Me.BoxContextMenu.Show(treeHW, New Point(e.X, e.Y))

            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The tab change is cancelled only when the hosted form failed to save and the user did not
    ''' choose to continue; bOK is SaveCurrentFormData's ContinueOnFail output.
    ''' </summary>
    Private Sub MainTabControl_SelectedIndexChanging(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MainTabControl.SelectedIndexChanging
        Dim bOK As Boolean
        Dim bRet As Boolean

        Try
            If Me.IgnoreClicks = False Then
                bRet = SaveCurrentFormData(bOK)
                If bRet = False And bOK = False Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' After a tab change, reloads the information for the current node key.
    ''' </summary>
    Private Sub MainTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTabControl.SelectedIndexChanged
        Try
            If Me.IgnoreClicks = False Then
                Me.SetupInfoForBox(Me.CurrNodeKey)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The timer is disabled first so the startup logic runs once. Val returns 0 for non-numeric
    ''' text, so any StartScreen value other than 1 skips the dialog; a missing setting defaults to
    ''' "1".
    ''' </summary>
    Private Sub TimerStartup_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerStartup.Tick
        Try
            Me.TimerStartup.Enabled = False
            Dim bHide As Boolean
            Dim StartOption As frmStartup.StartupOptions
            Dim frmS As frmStartup
            Dim intShow As Integer = CInt(Val(GetSetting(WhoAmITitle, "Settings", "StartScreen", "1")))

            If intShow = 1 Then
                Me.mnuStartup.Checked = True
                frmS = New frmStartup
                frmS.ShowDialog()
                ' Both results are read before Dispose.
                bHide = frmS.HideNextTime
                StartOption = frmS.SelectedOption
                frmS.Dispose()
                frmS = Nothing

                ' Stores the "hide next time" choice and mirrors it in the menu check mark.
                If bHide Then
                    SaveSetting(WhoAmITitle, "Settings", "StartScreen", "0")
                    Me.mnuStartup.Checked = False
                Else
                    SaveSetting(WhoAmITitle, "Settings", "StartScreen", "1")
                    Me.mnuStartup.Checked = True
                End If

                ' Each option runs the matching menu handler directly, so it behaves as if the
                ' menu item had been clicked.
                Select Case StartOption
                    Case frmStartup.StartupOptions.PerformScan
                        mnuScanAll_Click(Me.mnuScanAll, New System.EventArgs)
                    Case frmStartup.StartupOptions.EditNetworks
                        mnuNetworks_Click(Me.mnuNetworks, New System.EventArgs)
                    Case frmStartup.StartupOptions.LoadSnapshot
                        mnuLoadSnapshot_Click(Me.mnuLoadSnapshot, New System.EventArgs)
                    Case frmStartup.StartupOptions.EnterSnapshotMode
                        mnuSnapshotMode_Click(Me.mnuSnapshotMode, New System.EventArgs)
                        ' Sample devices are added only if snapshot mode is now on and the item is
                        ' enabled, which EnterSnapshotMode sets.
                        If Me.SnapshotMode And Me.mnuAddSampleDevices.Enabled Then
                            mnuAddSampleDevices_Click(Me.mnuAddSampleDevices, New System.EventArgs)
                        End If
                End Select
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Device keys are "B" plus the number; IsBoxNode and the Mid$(…, 2) calls depend on this
    ''' single-letter prefix.
    ''' </summary>
    Private Function BuildBoxKey(ByVal MacNum As String) As String

        Try
            BuildBoxKey = "B" & MacNum
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildBoxKey = MacNum
        End Try

    End Function

    ''' <summary>
    ''' Subnet keys are "S" plus the subnet text; they never pass IsBoxNode.
    ''' </summary>
    Private Function BuildSubnetKey(ByVal Subnet As String) As String

        Try
            BuildSubnetKey = "S" & Subnet
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            BuildSubnetKey = Subnet
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the caller may go on. Internally bResult means "stop", and the result is
    ''' Not bResult. It answers True at once in snapshot mode. Otherwise it may offer an update and
    ''' then a reset. Example: the user answers Yes to the update, the update succeeds, and the user
    ''' answers No to the reset prompt in PerformSystemUpdate. That gives True, Canceled False and
    ''' ResetAsked True, so the second reset prompt is skipped and the result is True.
    ''' </summary>
    Private Function CheckUpdateResetBeforeContinue(ByVal CheckReset As Boolean, ByVal AlwaysRefresh As Boolean, ByRef TriedUpdate As Boolean, ByRef TriedReset As Boolean) As Boolean
        Dim bResult As Boolean
        Dim bRet As Boolean
        Dim bOK As Boolean
        Dim strMsg As String
        Dim intRes As Integer
        Dim bReset As Boolean
        Dim bConflicts As Boolean

        Try
            bResult = False
            bReset = False
            TriedUpdate = False
            TriedReset = False

            ' The Finally block still runs and restores the default cursor.
            If Me.SnapshotMode Then Return True

            If UpdateRequired Or UpdatePossible Then
                strMsg = "An update is required or changes will be lost." & _
                         "  Do you want to perform an update now?"
            Else
                ' With no pending update, control goes straight to the reset check.
                GoTo CheckReset
            End If
            intRes = CInt(MsgBox(strMsg, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "Update Required"))

            ' Cancel stops the caller. No skips the update but still reaches the reset check with
            ' bResult False.
            If intRes = MsgBoxResult.Cancel Then
                bResult = True
            ElseIf intRes = MsgBoxResult.Yes Then
PerformUpdate:
                ' Saves the open tab first so its edits are part of the update. If the save fails
                ' and the user does not choose to continue, the update is abandoned and the caller
                ' is told to stop.
                bRet = Me.SaveCurrentFormData(bOK)

                If bRet Or bOK Then
                    'refresh display (also updates screen)
                    Me.RefreshDisplay(False, False, False, True)
                    'update immediately
                    Me.Refresh()
                    Me.Cursor = Cursors.WaitCursor
                    ' bConflicts is set by reference. The follow-up prompt defaults to No, so
                    ' pressing Enter stops the update.
                    modVIP102.CheckForAllConflicts(True, False, bConflicts)
                    Me.Cursor = Cursors.Default
                    If bConflicts Then
                        strMsg = "Conflicts exist that should be resolved before" & _
                                " performing an update." & vbCrLf & vbCrLf & _
                                 "Continue to update changed devices without" & _
                                 " resolving the conflicts?"
                        intRes = CInt(MsgBox(strMsg, MsgBoxStyle.YesNo Or _
                                                    MsgBoxStyle.DefaultButton2 Or _
                                                    MsgBoxStyle.Exclamation, _
                                                    "Update Despite Conflicts"))
                        If intRes = MsgBoxResult.No Then
                            bResult = True
                        End If
                    End If

                    'no errors from data entry- do your dirty work
                    If Not bResult Then
                        TriedUpdate = True
                        ' PerformSystemUpdate writes bResult (its Canceled output) and bReset
                        ' (whether it already asked about a reset). A False return also stops the
                        ' caller.
                        If Not Me.PerformSystemUpdate(True, "", bResult, bReset, TriedReset) Then
                            bResult = True
                        End If
                    End If
                Else
                    'errors from data entry- CANCEL
                    bResult = True
                End If

            End If

CheckReset:
            ' Asks about a reset only if nothing has stopped the flow, a reset is required,
            ' PerformSystemUpdate has not already asked, and the caller requested the check.
            If bResult = False And Me.ResetRequired And bReset = False And CheckReset Then
                strMsg = "Devices that require a reset exist.  Reset all updated devices now?"
                intRes = CInt(MsgBox(strMsg, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "Reset Required"))
                If intRes = MsgBoxResult.Cancel Then
                    bResult = True
                ElseIf intRes = MsgBoxResult.Yes Then
DoReset:
                    TriedReset = True
                    Dim frmR As frmReset
                    frmR = New frmReset
                    Dim bReturn As Boolean = False

                    frmR.SetResetUpdated()
                    frmR.ShowDialog()

                    ' Continuing needs the reset dialog to be neither cancelled nor unsuccessful;
                    ' a False ResetResult turns into a stop.
                    bResult = frmR.Canceled
                    bReturn = frmR.ResetResult
                    frmR.Dispose()
                    frmR = Nothing

                    If Not bReturn Then
                        bResult = True
                    End If
                End If
            End If

            ' After an update or reset attempt, the tree and menus are always rebuilt when the
            ' flow stops, and on success only when AlwaysRefresh is set.
            If (TriedUpdate Or TriedReset) And (bResult Or AlwaysRefresh) Then
                Me.RefreshDisplay(False, True, True, True)
            End If

            CheckUpdateResetBeforeContinue = Not bResult

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' An exception tells the caller not to continue.
            CheckUpdateResetBeforeContinue = False
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Clears the list, the tree and the key map together so htForTree never points at removed
    ''' nodes, then zeroes the status counts.
    ''' </summary>
    Private Function ClearAllNodes() As Boolean

        Try
            Me.listHW.Items.Clear()
            Me.treeHW.Nodes.Clear()
            htForTree.Clear()
            SetStatusText(0, 0)
            ClearAllNodes = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ClearAllNodes = False
        End Try

    End Function

    ''' <summary>
    ''' Clearing the reference lets SaveCurrentFormData treat the tab area as having no form to
    ''' save.
    ''' </summary>
    Private Function CloseCurrentForm() As Boolean

        Try
            If CurrentForm IsNot Nothing Then
                Me.CurrentForm.Close()
                Me.CurrentForm.Dispose()
                Me.CurrentForm = Nothing
            End If
            CloseCurrentForm = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            CloseCurrentForm = False
        End Try
    End Function

    ''' <summary>
    ''' Any exception, such as a Nothing key rejected by ContainsKey, gives False without logging.
    ''' </summary>
    Private Function DoesNodeExist(ByVal NodeKey As String) As Boolean

        Try
            DoesNodeExist = htForTree.ContainsKey(NodeKey)
        Catch
            DoesNodeExist = False
        End Try

    End Function

    ''' <summary>
    ''' The first selected list item's Tag is a node key. Selecting the mapped tree node raises
    ''' AfterSelect, which shows that node. With nothing selected, SelectedItems(0) throws, and the
    ''' exception is logged and gives False. An empty tag changes nothing and returns True.
    ''' </summary>
    Private Function DoListSelect() As Boolean
        Dim ultmp As ListViewItem
        Dim strData As String
        Dim NewNode As TreeNode

        Try
            ultmp = Me.listHW.SelectedItems(0)
            strData = CStr(ultmp.Tag)
            If Len(strData) > 0 Then
                NewNode = CType(htForTree(ultmp.Tag), TreeNode)
                Me.treeHW.SelectedNode = NewNode
            End If
            DoListSelect = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            DoListSelect = False
        End Try
    End Function

    ''' <summary>
    ''' Switches the window into snapshot mode and builds the title from the application title, the
    ''' file name and the optional tool version, for example "&lt;title&gt; - a.mdb -
    ''' (&lt;version&gt;)". When DoRefresh is set, it finishes with a full clear-and-rebuild
    ''' refresh.
    ''' </summary>
    Public Sub EnterSnapshotMode(ByVal FileName As String, _
                    ByVal SnapToolVers As String, _
                    ByVal DoRefresh As Boolean)
        Dim strText As String
        Dim intPos As Integer
        Dim strFN As String


        Try
            Me.SnapshotMode = True
            Me.mnuSnapshotMode.Text = "Exit Snapshot &Mode"
            Me.mnuAddSampleDevices.Enabled = True
            If Len(FileName) > 0 Then
                ' Takes the text after the last "\" or "/". For example, "C:\snaps\a.mdb" gives
                ' position 9 and the name "a.mdb". A path ending in a separator gives no name, and
                ' the title shows "Snapshot Mode".
                intPos = Math.Max(InStrRev(FileName, "\"), InStrRev(FileName, "/"))
                If intPos > 0 And intPos < Len(FileName) Then
                    strFN = Mid$(FileName, intPos + 1)
                End If
            End If

            ' strFN is never assigned when no name was found, and Len of Nothing is 0.
            If Len(strFN) = 0 Then
                strText = WhoAmITitle & " - Snapshot Mode"
            Else
                strText = WhoAmITitle & " - " & strFN
            End If

            If Len(SnapToolVers) > 0 Then
                strText = strText & " - (" & SnapToolVers & ")"
            End If

            Me.Text = strText

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

        ' The refresh has its own Try, so it still runs if the title code threw.
        Try
            If DoRefresh Then Me.RefreshDisplay(True, True, True, True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Acts only while in snapshot mode, so a second call does nothing. It restores the default
    ''' code length, deletes every device from the database and writes the current tool version. The
    ''' full refresh comes last so it reflects those changes.
    ''' </summary>
    Private Sub ExitSnapshotMode()
        Try
            If Me.SnapshotMode Then
                Me.SnapshotMode = False
                Me.mnuSnapshotMode.Text = "Enter Snapshot &Mode"
                Me.mnuAddSampleDevices.Enabled = False
                Me.Text = WhoAmITitle
                CURRENT_CODE_LENGTH = DEF_DIALCODE_LENGTH
                dbAccess.DeleteAllBoxes()
                dbAccess.WriteToolVersion(WhoAmIVersion)
                Me.RefreshDisplay(True, True, True, True)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive depth-first walk. GetNodeCount(True) counts all descendants, so only nodes with
    ''' children are expanded and leaves are left alone.
    ''' </summary>
    Private Sub ExpandTree(ByVal ourNodes As TreeNodeCollection)
        Dim tmpNode As TreeNode

        Try
            For Each tmpNode In ourNodes
                If tmpNode.GetNodeCount(True) > 0 Then
                    tmpNode.Expand()
                    ExpandTree(tmpNode.Nodes)
                End If
            Next tmpNode

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selection from the list when it has focus and from the tree otherwise. On success,
    ''' MacNum is the key without its "B" prefix. Anything else shows a message and returns False
    ''' with both outputs empty.
    ''' </summary>
    Private Function GetSelectedBoxInfo(ByRef MacNum As String, ByRef NodeText As String) As Boolean
        Dim strMsg As String
        Dim bRet As Boolean
        Dim strNode As String

        Try
            bRet = False
            MacNum = ""
            NodeText = ""

            If Me.ActiveControl Is Me.listHW Then
                If Me.listHW.SelectedItems.Count > 0 Then
                    strNode = CStr(Me.listHW.SelectedItems(0).Tag)
                    NodeText = Me.listHW.SelectedItems(0).Text
                End If
            Else
                If Me.treeHW.SelectedNode IsNot Nothing Then
                    strNode = CStr(Me.treeHW.SelectedNode.Tag)
                    NodeText = Me.treeHW.SelectedNode.Text
                End If
            End If

            ' strNode stays Nothing when nothing is selected, and IsBoxNode rejects that.
            If IsBoxNode(strNode) Then
                MacNum = Mid$(strNode, 2)
            End If

            ' A subnet key such as "S10.0.0" fails IsBoxNode, leaves MacNum empty and leads to
            ' this message.
            If MacNum = "" Then
                NodeText = ""
                strMsg = "A valid device must be selected."
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, _
                        "Device Required")
            Else
                bRet = True
            End If

            GetSelectedBoxInfo = bRet
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GetSelectedBoxInfo = bRet
        End Try

    End Function

    ''' <summary>
    ''' True only for a non-empty key whose first character is "B". Empty or Nothing keys give
    ''' False.
    ''' </summary>
    Private Function IsBoxNode(ByVal NodeKey As String) As Boolean
        Dim bRet As Boolean

        Try
            If Len(NodeKey) > 0 AndAlso Mid$(NodeKey, 1, 1) = "B" Then
                bRet = True
            End If

            IsBoxNode = bRet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            IsBoxNode = False
        End Try

    End Function

    ''' <summary>
    ''' With an empty MacNum, updates all changed devices; otherwise it updates the one device.
    ''' Dialog results are read before Dispose. The reset prompt appears only after a successful
    ''' update that was not cancelled and only when ResetRequired is set, and ShowResetCancel
    ''' decides whether Cancel is offered. Yes runs the reset dialog, and its result replaces the
    ''' update result. No keeps the update result.
    ''' </summary>
    Private Function PerformSystemUpdate(ByVal ShowResetCancel As Boolean, ByVal MacNum As String, ByRef Canceled As Boolean, ByRef ResetAsked As Boolean, ByRef TriedReset As Boolean) As Boolean
        Dim bRet As Boolean
        Dim strMsg As String
        Dim intRes As Integer
        Dim bUpdateSingle As Boolean
        Dim frmU As frmUpdate
        Dim frmR As frmReset

        Try
            bRet = False
            Canceled = False
            ResetAsked = False
            TriedReset = False
            bUpdateSingle = False

            ' A Nothing MacNum throws here, and the exception is logged and gives False.
            If MacNum.Length > 0 Then bUpdateSingle = True

            frmU = New frmUpdate

            If bUpdateSingle Then
                frmU.SetUpdateSingle(MacNum)
            Else
                frmU.SetUpdateChanged()
            End If

            frmU.ShowDialog()

            Canceled = frmU.Canceled
            bRet = frmU.UpdateResult
            frmU.Dispose()
            frmU = Nothing

            'ask for reset now if required
            If bRet And Not Canceled And Me.ResetRequired Then
                ' Tells the caller a reset question was asked, so CheckUpdateResetBeforeContinue
                ' does not ask again.
                ResetAsked = True

                If bUpdateSingle Then
                    strMsg = "The device must be reset before changes will take effect." & _
                             "  Reset the device now?"
                Else
                    strMsg = "Updated devices must be reset before changes will take effect." & _
                             "  Reset updated devices now?"
                End If

                If ShowResetCancel Then
                    intRes = CInt(MsgBox(strMsg, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, "Reset Required"))
                Else
                    intRes = CInt(MsgBox(strMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Reset Required"))
                End If

                If intRes = MsgBoxResult.Cancel Then
                    Canceled = True
                ElseIf intRes = MsgBoxResult.Yes Then
                    bRet = False
                    TriedReset = True

                    frmR = New frmReset

                    If bUpdateSingle Then
                        frmR.SetResetSingle(MacNum)
                    Else
                        frmR.SetResetUpdated()
                    End If

                    frmR.ShowDialog()

                    ' The reset dialog's Cancel overrides the earlier Canceled value.
                    Canceled = frmR.Canceled
                    bRet = frmR.ResetResult
                    frmR.Dispose()
                    frmR = Nothing
                End If
            End If

            PerformSystemUpdate = bRet

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            PerformSystemUpdate = False
        End Try

    End Function

    ''' <summary>
    ''' Zeroes four shared counters. It runs on every tree selection that is not ignored.
    ''' </summary>
    Private Sub ResetDeviceVariables()
        Try
            LAST_CHANNEL_NUM = 0
            LAST_INPUT_NUM = 0
            LAST_RELAY_NUM = 0
            LAST_GROUP_CHANNEL = 0
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the window in up to four optional steps. A failed step marks the result False, but
    ''' the later steps still run. Off the UI thread, it re-invokes itself through Invoke, which
    ''' blocks until the UI thread finishes and then returns that result.
    ''' </summary>
    Public Function RefreshDisplay(ByVal ClearTreeFirst As Boolean, _
                            ByVal RebuildTree As Boolean, ByVal RebuildMenus As Boolean, _
                            ByVal SelectCurrent As Boolean) As Boolean

        Dim bErr As Boolean
        Dim bRet As Boolean
        Dim OldIgnoreClicks As Boolean
        Dim OldCursor As Cursor

        Try


            If Me.InvokeRequired Then
                Return CBool(Invoke(New RefreshDisplayDelegate(AddressOf Me.RefreshDisplay), (ClearTreeFirst), (RebuildTree), (RebuildMenus), (SelectCurrent)))
            Else


                bErr = False

                OldIgnoreClicks = Me.IgnoreClicks
                ' The previous IgnoreClicks value is restored in Finally, so a nested call leaves
                ' an outer caller's True setting in place.
                Me.IgnoreClicks = True

                OldCursor = Me.Cursor
                Me.Cursor = Cursors.WaitCursor

                If ClearTreeFirst Then
                    bRet = ClearAllNodes()
                    If Not bRet Then bErr = True
                End If

                If RebuildTree Then
                    ' Builds on the existing tree unless it was just cleared. If that build fails,
                    ' the tree is cleared and rebuilt once from scratch.
                    bRet = SetupHWTree(ClearTreeFirst)

                    If Not bRet Then
                        If ClearTreeFirst Then
                            bErr = True
                        Else
                            ClearAllNodes()
                            bRet = SetupHWTree(True)
                            If Not bRet Then bErr = True
                        End If

                    End If
                End If

                If RebuildMenus Then
                    bRet = SetMenuButtonStates()
                    If Not bRet Then bErr = True
                End If

                ' A rebuilt tree always reselects the current node, even when SelectCurrent is
                ' False.
                If SelectCurrent Or RebuildTree Then
                    bRet = SelectCurrentNode()
                    If Not bRet Then bErr = True
                End If

                RefreshDisplay = Not bErr
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            RefreshDisplay = False
        Finally
            ' Skipped on the cross-thread path, where the saved values were never captured.
            If Not Me.InvokeRequired Then
                Me.IgnoreClicks = OldIgnoreClicks
                Me.Cursor = OldCursor
            End If
        End Try

    End Function

    ''' <summary>
    ''' The single-device update is disabled in snapshot mode. The changed-devices menu item and the
    ''' toolbar button follow only the two update flags.
    ''' </summary>
    Private Function RefreshUpdateState() As Boolean

        Try
            If Me.SnapshotMode Then
                Me.mnuUpdateSingle.Enabled = False
            Else
                Me.mnuUpdateSingle.Enabled = UpdateRequired Or UpdatePossible
            End If
            Me.mnuUpdateChanged.Enabled = UpdateRequired Or UpdatePossible
            Me.tbButtonUpdate.Enabled = UpdateRequired Or UpdatePossible

            RefreshUpdateState = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            RefreshUpdateState = False
        End Try

    End Function

    ''' <summary>
    ''' Removes the device node and its map entry, then removes its subnet if no children remain,
    ''' and then the network above it if that is now empty. The tree is three levels: network,
    ''' subnet, device. An unknown key still returns True.
    ''' </summary>
    Private Function RemoveBoxNode(ByVal MacNum As String) As Boolean
        Dim Key As String
        Dim BoxNode As TreeNode
        Dim SubnetKey As String
        Dim SubnetNode As TreeNode
        Dim NetNode As TreeNode
        Dim NetKey As String
        Dim intNum As Integer
        Dim intOther As Integer

        Try
            Key = BuildBoxKey(MacNum)

            If DoesNodeExist(Key) Then
                BoxNode = CType(htForTree(Key), TreeNode)
                SubnetNode = BoxNode.Parent
                NetNode = SubnetNode.Parent
                SubnetKey = CStr(SubnetNode.Tag)
                NetKey = CStr(NetNode.Tag)

                BoxNode.Remove()
                htForTree.Remove(Key)

                ' GetNodeCount(True) counts every descendant, so a subnet is removed only when no
                ' nodes remain under it.
                If SubnetNode.GetNodeCount(True) = 0 Then

                    SubnetNode.Remove()
                    htForTree.Remove(SubnetKey)

                    If NetNode.GetNodeCount(True) = 0 Then
                        NetNode.Remove()
                        htForTree.Remove(NetKey)
                    End If
                End If
            End If

            RemoveBoxNode = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            RemoveBoxNode = False
        Finally
            ' Runs even after an exception, so the status bar always shows the database's total
            ' device count and the count in StateLoaded.
            intNum = dbAccess.GetNumBoxes()
            intOther = dbAccess.GetNumBoxes(ScanStates.StateLoaded)
            SetStatusText(intNum, intOther)
        End Try

    End Function

    Private Function RemoveTab(ByRef TabToRemove As TabPage) As Boolean
        Try
            ' A tab that is not present is left alone and still reports True.
            If Me.MainTabControl.TabPages.Contains(TabToRemove) Then
                Me.MainTabControl.TabPages.Remove(TabToRemove)
            End If
            RemoveTab = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            RemoveTab = False
        End Try
    End Function

    ''' <summary>
    ''' Returns whether the hosted form's data was saved. No form, or a hidden tab control, counts
    ''' as saved. Forms are matched by their Name string, so a form whose Name is not listed falls
    ''' to Case Else and is treated as saved without calling SaveData. Each SaveData sets bErr by
    ''' reference.
    ''' </summary>
    Private Function SaveCurrentFormData(ByRef ContinueOnFail As Boolean) As Boolean
        Dim bSaved As Boolean
        Dim bErr As Boolean
        Dim strErr As String
        Dim intRes As Integer

        Try
            bErr = False
            bSaved = False
            ContinueOnFail = False

            Me.Cursor = Cursors.WaitCursor

            If CurrentForm Is Nothing Or Not Me.MainTabControl.Visible Then
                bSaved = True
                GoTo Finished
            End If

            Select Case CurrentForm.Name
                Case "frmSummary"

                    bSaved = True
                Case "frmProperties"

                    bSaved = CType(CurrentForm, frmProperties).SaveData(bErr)
                Case "frmChannels"

                    bSaved = CType(CurrentForm, frmChannels).SaveData(bErr)
                Case "frmInputs"

                    bSaved = CType(CurrentForm, frmInputs).SaveData(bErr)
                Case "frmRelays"

                    bSaved = CType(CurrentForm, frmRelays).SaveData(bErr)
                Case "frmNetworkBox"

                    bSaved = CType(CurrentForm, frmNetworkBox).SaveData(bErr)
                Case "frmGroupsBox"

                    bSaved = CType(CurrentForm, frmGroupsBox).SaveData(bErr)
                Case Else

                    bSaved = True
            End Select

Finished:

            SaveCurrentFormData = bSaved
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SaveCurrentFormData = bSaved
        Finally

            ' The prompt is in Finally, so it also appears when SaveData threw and left bSaved
            ' False. If bErr was set, no prompt appears and ContinueOnFail stays False, so the
            ' caller stops. The prompt defaults to No.
            Try
                '==============================
                'Reset Cursor
                '==============================
                Me.Cursor = Cursors.Default

                If bSaved = False And bErr = False Then
                    strErr = "The data for the current item could not be saved." & _
                            "  Do you want to continue?"

                    intRes = CInt(MsgBox(strErr, MsgBoxStyle.YesNo Or
                        MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, _
                        "Data Error"))
                    If intRes = MsgBoxResult.Yes Then
                        ContinueOnFail = True
                    Else
                        ContinueOnFail = False
                    End If
                End If

            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try
        End Try
    End Function

End Class
