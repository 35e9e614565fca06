''' <summary>
''' Assigns a run of consecutive dial codes, starting from a number the user types, to the channels
''' checked in a list view. On load, the list is filled from dbAccess. The Assign handler validates
''' the input, asks for confirmation, locks the form and runs AssignDialCodes on a background thread
''' through a delegate's BeginInvoke. That worker writes each channel's code, colors its row and may
''' update the static cache, and AssignComplete then reports the result. m_AreAssigning keeps the
''' form locked until Continue shows any code conflicts and restores the normal layout, and helpers
''' marshal the worker's UI updates through Invoke.
''' </summary>
Public Class frmAssignDialCodes

    ''' <summary>
    ''' Sub-item indexes of lv1 columns; they must match the order in which FillChannelList adds
    ''' sub-items, because the worker reads the MAC, type, code and IP back from these positions.
    ''' </summary>
    Private Const BoxCol As Integer = 0
    Private Const ChannelCol As Integer = 1
    Private Const CIDCol As Integer = 2
    Private Const CodeCol As Integer = 3
    Private Const MacCol As Integer = 4
    Private Const TypeCol As Integer = 5
    Private Const IPCol As Integer = 6

    Dim ListSorter As clsListViewSorter
    ''' <summary>
    ''' True from SetEnvironmentStart until SetEnvironmentNormal. It stays true after the worker
    ''' finishes, so closing, checking and list edits remain blocked until Continue is pressed.
    ''' </summary>
    Dim m_AreAssigning As Boolean
    ''' <summary>
    ''' Set by the Stop button on the UI thread and polled by the worker before each channel, so the
    ''' channel in progress always completes before the loop exits.
    ''' </summary>
    Dim m_StopPressed As Boolean
    ''' <summary>
    ''' Set by AssignComplete when at least one channel was written, so that Continue knows to look
    ''' for code conflicts.
    ''' </summary>
    Dim m_CheckConflicts As Boolean
    ''' <summary>
    ''' Kept in a field because AssignComplete must call EndInvoke on the same delegate instance
    ''' that started the call.
    ''' </summary>
    Dim assignDeleg As AssignDialCodesDelegate
    Dim AssignColor As Color = Color.RoyalBlue
    Dim SuccessColor As Color = Color.ForestGreen
    Dim FailColor As Color = Color.Firebrick
    Dim NormalColor As Color = SystemColors.WindowText

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The Finally block resets the layout and fills the list even if the checkbox setup throws.
    ''' </summary>
    Private Sub frmAssignDialCodes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CenterScreen(Me)
            Me.Icon = frmMaine.DefInstance.Icon
            ListSorter = New clsListViewSorter
            txtDialCode.MaxLength = CURRENT_CODE_LENGTH
            ' The two caller-ID checkboxes are offered only for shorter codes. When one is hidden,
            ' the other moves up to the text box row. For example, with a code length of 12 the
            ' name box is shown and the number box is hidden, so the name box moves to
            ' txtDialCode.Top.
            If CURRENT_CODE_LENGTH <= 15 Then
                chkCIDName.Visible = True
            Else
                chkCIDName.Visible = False
                chkCIDNumber.Top = txtDialCode.Top
            End If
            If CURRENT_CODE_LENGTH <= 10 Then
                chkCIDNumber.Visible = True
            Else
                chkCIDNumber.Visible = False
                chkCIDName.Top = txtDialCode.Top
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            SetEnvironmentNormal()
            FillChannelList()
        End Try
    End Sub

    Private Sub frmAssignDialCodes_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Cancelling here also blocks the close box and Alt+F4 while an assignment is running
            ' or waiting for Continue.
            If m_AreAssigning Then e.Cancel = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            If m_AreAssigning Then Exit Sub
            Dim item As ListViewItem
            For Each item In lv1.Items
                item.Checked = True
            Next item
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the starting code and the selection, asks for confirmation, then starts the
    ''' background assignment. Each check runs only if the previous ones passed, so the user sees at
    ''' most one warning.
    ''' </summary>
    Private Sub cmdAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssign.Click
        Try
            If m_AreAssigning Then Exit Sub
            Dim item As ListViewItem
            Dim msgout As String
            Dim retmsg As Integer
            Dim AnyAssigned, DBOK, CacheError, UseForCIDName, UseForCIDNumber As Boolean
            Dim NumTxt As String
            Dim OKtoCont As Boolean
            Dim NormalFont As Font

            'reset any prior attempt formatting
            NormalFont = New Font(lv1.Font, FontStyle.Regular)
            ' Clears the bold success or failure styling that UpdateItemCode left on the code
            ' column during an earlier run.
            For Each item In lv1.Items
                item.SubItems(3).ForeColor = NormalColor
                item.SubItems(3).Font = NormalFont
            Next item

            'get the necessary info to perform the assignment
            OKtoCont = True
            If OKtoCont Then
                NumTxt = Trim(txtDialCode.Text)
                ' The code must be exactly CURRENT_CODE_LENGTH digits. With a length of 4, "123"
                ' and "12a4" are both rejected.
                If NumTxt.Length = 0 Then
                    OKtoCont = False
                ElseIf NumTxt.Length <> CURRENT_CODE_LENGTH Then
                    OKtoCont = False
                ElseIf AllDigits(NumTxt) = False Then
                    OKtoCont = False
                End If
                If OKtoCont = False Then
                    msgout = "A valid " & CStr(CURRENT_CODE_LENGTH) & " digit number must be entered for the first dial code."
                    MsgBox(msgout, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Dial Code Required")
                    txtDialCode.Focus()
                End If
            End If 'ocktocont

            If OKtoCont AndAlso lv1.CheckedItems.Count = 0 Then
                OKtoCont = False
                msgout = "No channels have been selected to receive a dial code assignment."
                MsgBox(msgout, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Channels Required")
            End If

            If OKtoCont Then
                ' These limits repeat the visibility rules from Load, so a hidden checkbox never
                ' contributes its checked state.
                If CURRENT_CODE_LENGTH <= 15 Then
                    UseForCIDName = chkCIDName.Checked
                Else
                    UseForCIDName = False
                End If
                
                If CURRENT_CODE_LENGTH <= 10 Then
                    UseForCIDNumber = chkCIDNumber.Checked
                Else
                    UseForCIDNumber = False
                End If
            End If

            If OKtoCont Then
                msgout = "Dial codes will be assigned to all selected channels.  Any programmed " & vbCrLf & _
                        "features that reference the existing dial codes will be cleared." & vbCrLf & vbCrLf & _
                        "Do you want to continue?"
                retmsg = MsgBox(msgout, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Assign Dial Codes")
                If retmsg = vbYes Then
                    ' Called before BeginInvoke so the flags are reset and the form is locked
                    ' before the worker reads m_StopPressed.
                    SetEnvironmentStart()
                    ' This result is passed as TryUpdateCache, so the worker touches the static
                    ' cache only when boxes exist under that device condition.
                    DBOK = dbAccess.BoxesExistForDevCondition(DevConditionTypes.StaticCache)
                    assignDeleg = New AssignDialCodesDelegate(AddressOf AssignDialCodes)
                    Try
                        Dim ar As IAsyncResult
                        ' The ByRef outputs passed here are not written back into these locals.
                        ' Their values return only through EndInvoke in AssignComplete, which runs
                        ' on a thread-pool thread once the worker finishes.
                        ar = assignDeleg.BeginInvoke(NumTxt, UseForCIDName, UseForCIDNumber, DBOK, AnyAssigned, CacheError, AddressOf AssignComplete, Nothing)
                    Catch ex As Exception
                        ErrorLog.WriteException(ex)
                        UpdateMsgText("Dial codes could not be assigned to the selected channels at this time.", FailColor)
                        SetEnvironmentStop()
                    End Try
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            If m_AreAssigning Then Exit Sub
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reached only after SetEnvironmentStop has shown this button. It lists any code conflicts the
    ''' run created and then unlocks the form.
    ''' </summary>
    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Dim dlgCodeError As frmDialCodeError
        Dim alConflicts As ArrayList
        Try
            Me.Cursor = Cursors.WaitCursor
            'display conflicts if any were created
            If m_CheckConflicts Then
                ' GetAllCodeConflicts fills alConflicts. The dialog opens only if that call
                ' succeeds and returns at least one entry.
                If dbAccess.GetAllCodeConflicts(alConflicts) Then
                    If alConflicts.Count > 0 Then
                        dlgCodeError = New frmDialCodeError
                        dlgCodeError.CodeErrorType = frmDialCodeError.CodeErrorTypes.AllConflicts
                        dlgCodeError.EnteredCode = ""
                        dlgCodeError.CodesToList = alConflicts
                        dlgCodeError.ShowDialog()
                        dlgCodeError.Dispose()
                        dlgCodeError = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' Runs even if the conflict lookup fails, so the form is always unlocked and
            ' m_CheckConflicts is cleared here.
            SetEnvironmentNormal()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Try
            If m_AreAssigning Then Exit Sub
            Dim item As ListViewItem
            For Each item In lv1.Items
                item.Checked = False
            Next item
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Try
            ' Disabling the button stops repeated clicks. The worker notices the flag only at the
            ' start of the next channel.
            m_StopPressed = True
            cmdStop.Enabled = False
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick
        Try
            If m_AreAssigning Then Exit Sub
            ' Only the channel column is sorted with the True argument; every other column passes
            ' False.
            If e.Column = ChannelCol Then
                ListSorter.SortOnColumnClick(lv1, e.Column, True)
            Else
                ListSorter.SortOnColumnClick(lv1, e.Column, False)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lv1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lv1.ItemCheck
        Try
            ' Reverting NewValue freezes every checkbox during a run, so the set of checked items
            ' the worker walks does not change.
            If m_AreAssigning Then e.NewValue = e.CurrentValue
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub txtDialCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDialCode.KeyPress
        Try
            If m_AreAssigning Then
                e.Handled = True
            Else
                ' Allow_Digits_Only sets the key code to zero to reject a key, and a zero here
                ' suppresses the keystroke.
                Dim KeyAscii As Integer = Asc(e.KeyChar)
                Allow_Digits_Only(KeyAscii)
                If KeyAscii = 0 Then e.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' A failure while filtering swallows the key instead of letting an unchecked character
            ' through.
            e.Handled = True
        End Try
    End Sub

    ''' <summary>
    ''' Completion callback for BeginInvoke, running off the UI thread. It collects the worker's
    ''' result, refreshes the main window and picks the status message to show.
    ''' </summary>
    Private Sub AssignComplete(ByVal ar As IAsyncResult)
        Try
            Dim RetVal As Boolean
            Dim CacheTried, AnyAssigned, CacheError As Boolean

            Try
                ' If EndInvoke throws, RetVal and the three flags keep their default False, and
                ' the run is reported as a failure.
                RetVal = assignDeleg.EndInvoke(CacheTried, AnyAssigned, CacheError, ar)
            Catch ex As Exception
                ErrorLog.WriteException(ex)                
            End Try
            If AnyAssigned Then
                m_CheckConflicts = True
            End If
            frmMaine.DefInstance.RefreshDisplay(False, True, True, True)

            Dim msg As String = ""
            ' Message choice: a failed or stopped run reports partial assignment, plus a phone
            ' book warning when the cache was tried and failed. A successful run with a cache
            ' error gets its own warning. Only a clean run gets the green success text.
            If RetVal = False Then
                msg = "Dial codes were not assigned to all selected channels."
                If CacheError And CacheTried Then
                    msg += vbCrLf & vbCrLf & "Please verify the accuracy of all Phone Book entries."
                End If
            ElseIf CacheError And CacheTried Then
                msg = "All dial codes were assigned but errors occurred while updating the phone book." & vbCrLf & vbCrLf & _
                    "Please verify the accuracy of all Phone Book entries."
            End If
            If msg.Length > 0 Then
                UpdateMsgText(msg, FailColor)
            Else
                msg = "Dial codes were assigned to all selected channels."
                UpdateMsgText(msg, SuccessColor)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' Always shows Continue. m_AreAssigning stays true until that button is used.
            SetEnvironmentStop()
        End Try
    End Sub

    ''' <summary>
    ''' ByRef parameters pass the cache-attempt flag and the result flags back through EndInvoke.
    ''' </summary>
    Private Delegate Function AssignDialCodesDelegate(ByVal DialCode As String, ByVal UseForCIDName As Boolean, ByVal UseForCIDNumber As Boolean, ByRef TryUpdateCache As Boolean, ByRef AnyAssigned As Boolean, ByRef CacheError As Boolean) As Boolean
    ''' <summary>
    ''' Walks the checked channels in list order and gives each one MatchCode, adding one per
    ''' channel. It returns False if Stop was pressed, if any channel failed, or on an exception.
    ''' AnyAssigned and CacheError report partial outcomes.
    ''' </summary>
    Private Function AssignDialCodes(ByVal DialCode As String, ByVal UseForCIDName As Boolean, ByVal UseForCIDNumber As Boolean, ByRef TryUpdateCache As Boolean, ByRef AnyAssigned As Boolean, ByRef CacheError As Boolean) As Boolean
        Try
            Dim code As String
            Dim DBOK As Boolean

            Dim LeaveEarly As Boolean = False
            AnyAssigned = False
            CacheError = False
            Dim CacheUpdateReq As Boolean = False

            Dim osCode As DataItems.dbStaticCache
            Dim lvItem As ListViewItem
            Dim MatchCode As Long = CLng(DialCode)
            Dim macnum As String
            Dim BoxIP As String
            Dim ch As Integer
            Dim devtype As Integer
            Dim alBoxNames As New ArrayList
            Dim boxCacheCode As String
            Dim WasCacheUpdated As Boolean
            osCode = New DataItems.dbStaticCache
            ' The loop reads the list's items directly, and updates to the rows go back through
            ' UpdateItemCode.
            For Each lvItem In lv1.CheckedItems
                If lvItem.Checked Then
                    If m_StopPressed Then
                        LeaveEarly = True
                        Exit For
                    Else
                        Threading.Thread.Sleep(5)
                        code = ""
                        DBOK = False
                        Dim UseChannelCIDName As Boolean = False
                        Dim UseChannelCIDNumber As Boolean = False

                        macnum = lvItem.SubItems(MacCol).Text
                        ' The list shows channels starting at one, while the database uses
                        ' zero-based channels. FillChannelList adds the one that is removed here.
                        ch = CInt(lvItem.SubItems(ChannelCol).Text) - 1
                        devtype = CInt(lvItem.SubItems(TypeCol).Text)
                        boxCacheCode = lvItem.SubItems(CodeCol).Text
                        BoxIP = lvItem.SubItems(IPCol).Text

                        ' The caller-ID options apply only to device types whose DEVINFO entry
                        ' reports per-channel CID. Other channels get both flags as False.
                        If DEVINFO(devtype).HasChannelCID = True Then
                            UseChannelCIDName = UseForCIDName
                            UseChannelCIDNumber = UseForCIDNumber
                        End If

                        ' CLng dropped any leading zeros, so they are restored here. With a length
                        ' of 4, starting at "0042", channels get "0042", "0043" and so on.
                        ' Starting at "9999", the second channel gets "10000", which fails the
                        ' length check, so that channel is marked as failed.
                        code = CStr(MatchCode)
                        If code.Length < CURRENT_CODE_LENGTH Then
                            code = LeadingZeros(code, CType(CURRENT_CODE_LENGTH, Byte))
                        End If
                        If code.Length = CURRENT_CODE_LENGTH Then
                            If dbAccess.UpdateChannelCode(macnum, ch, code, UseChannelCIDName, UseChannelCIDNumber) Then
                                DBOK = True
                                AnyAssigned = True
                                If alBoxNames.Contains(macnum) = False Then alBoxNames.Add(macnum)
                            End If
                        End If
                        ' A failed channel marks the run as incomplete but does not stop the loop.
                        ' MatchCode still advances, so later channels keep their place in the
                        ' sequence.
                        If DBOK = False Then
                            LeaveEarly = True
                            UpdateItemCode(lvItem, "", UseChannelCIDName)
                        Else
                            UpdateItemCode(lvItem, code, UseChannelCIDName)
                            If TryUpdateCache Then
                                Dim BoxCacheUpdated As Boolean = False
                                ' The static cache entry is found by the channel's previous code,
                                ' taken from the list before the update, and rewritten with the
                                ' new code.
                                osCode.DialCode = boxCacheCode
                                osCode.IPAddr = BoxIP
                                osCode.Channel = ch
                                osCode.DevType = devtype
                                If dbAccess.UpdateStaticCacheCode(code, osCode, BoxCacheUpdated) = False Then CacheError = True
                                If BoxCacheUpdated Then CacheUpdateReq = True
                            End If

                            ' Only the channel's old code is passed, so entries that referenced it
                            ' can be synced. When the code did not change, this step is skipped.
                            If boxCacheCode <> code Then
                                'there could be phone book or button entries to change
                                dbAccess.SyncAfterChannelChange(boxCacheCode, "", WasCacheUpdated)
                            End If
                        End If
                        MatchCode += 1
                    End If
                End If
            Next lvItem
            UpdateMsgText("Please wait while settings are finalized...", AssignColor)
            ' alBoxNames holds each touched box's MAC number once, so every box that received a
            ' code is flagged exactly once.
            If AnyAssigned Then
                dbAccess.SetBoxesUpdateRequired(True, alBoxNames)
                If TryUpdateCache Then
                    ' Reset so that only the full cache rebuild decides whether CacheUpdateReq is
                    ' set here; the same flag was also written by SyncAfterChannelChange.
                    WasCacheUpdated = False
                    If dbAccess.BuildStaticCache(WasCacheUpdated, False) = False Then CacheError = True
                    If WasCacheUpdated Then CacheUpdateReq = True
                End If
            End If
            If CacheUpdateReq Then
                dbAccess.SetUpdateRequiredForStaticCache()
            End If
            Return Not LeaveEarly
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds lv1 from GetChannelsInfo, one row per channel, in the column order the index
    ''' constants expect. It returns False if the query fails or throws.
    ''' </summary>
    Private Function FillChannelList() As Boolean
        Dim ItemIndex As Integer
        Dim boxname As String
        Dim ch As Integer
        Dim macnum As String
        Dim cidname As String
        Dim devType As Integer
        Dim RetVal As Boolean

        Try
            Dim chl() As DataItems.dbChannelInfo
            Dim chcount As Integer
            Dim lvItem As ListViewItem
            Dim gotOK As Boolean = False
            lv1.BeginUpdate()
            ' The sorter is removed so rows are not re-sorted as each one is added. After this, a
            ' column click installs a sorter again.
            lv1.ListViewItemSorter = Nothing
            Me.Cursor = Cursors.WaitCursor
            lv1.Items.Clear()
            Dim RetEm As Boolean
            RetEm = dbAccess.GetChannelsInfo(chl, chcount)
            If RetEm Then
                'fill them into the listview
                If chcount > 0 Then
                    For ItemIndex = 0 To chcount - 1
                        macnum = chl(ItemIndex).MacNum
                        boxname = chl(ItemIndex).BoxName
                        devType = chl(ItemIndex).DevType
                        ch = chl(ItemIndex).Channel
                        ' Boxes without a name are shown by their MAC number.
                        If boxname = "" Then boxname = macnum
                        If DEVINFO(devType).HasChannelCID Then
                            cidname = chl(ItemIndex).CIDName
                        Else
                            cidname = ""
                        End If
                        lvItem = New ListViewItem(boxname)
                        lvItem.UseItemStyleForSubItems = False
                        lvItem.SubItems.Add(CStr(ch + 1))
                        lvItem.SubItems.Add(cidname)
                        lvItem.SubItems.Add(chl(ItemIndex).DialCode)
                        lvItem.SubItems.Add(macnum)
                        lvItem.SubItems.Add(CStr(devType))
                        lvItem.SubItems.Add(chl(ItemIndex).StaticIP)
                        'add it to the list
                        lv1.Items.Add(lvItem)
                    Next ItemIndex
                End If
                gotOK = True
            End If
            ' A width of -2 makes the list view auto-size the code column.
            lv1.Columns(CodeCol).Width = -2
            ' With no channels there is nothing to select or assign, so these buttons stay off
            ' after the load-time reset.
            If lv1.Items.Count = 0 Then
                cmdAll.Enabled = False
                cmdNone.Enabled = False
                cmdAssign.Enabled = False
            End If
            RetVal = gotOK
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            RetVal = False
        Finally
            Me.Cursor = Cursors.Default
            lv1.EndUpdate()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Locks the form for a run on the UI thread. It swaps the settings panel for the message panel
    ''' and shows only Stop.
    ''' </summary>
    Private Sub SetEnvironmentStart()
        Try
            m_AreAssigning = True
            m_StopPressed = False
            m_CheckConflicts = False
            cmdClose.Enabled = False
            cmdAll.Enabled = False
            cmdNone.Enabled = False
            cmdAssign.Visible = False
            cmdAssign.Enabled = False
            cmdStop.Visible = True
            cmdStop.Enabled = True
            cmdContinue.Visible = False
            cmdContinue.Enabled = False
            UpdateMsgText("Please wait while dial codes are assigned to channels...", AssignColor)

            gbSettings.Visible = False
            lblMsg.Visible = True
            PanelMsg.Visible = True
            ' These repaints draw the message before the worker starts, since the UI thread is
            ' busy until BeginInvoke returns.
            lblMsg.Refresh()
            PanelMsg.Refresh()
            If lv1.Items.Count > 0 Then
                lv1.Items(0).EnsureVisible()
            End If
            Me.Cursor = Cursors.WaitCursor
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Delegate Sub SetEnvStopDelegate()
    ''' <summary>
    ''' Re-invokes itself on the UI thread when called from the completion callback. It leaves
    ''' m_AreAssigning set, so only Continue can unlock the form.
    ''' </summary>
    Private Sub SetEnvironmentStop()
        Try
            If Me.InvokeRequired Then
                Dim d As New SetEnvStopDelegate(AddressOf SetEnvironmentStop)
                Me.Invoke(d)
            Else
                lblMsg.Visible = True
                cmdAssign.Visible = False
                cmdAssign.Enabled = False
                cmdStop.Visible = False
                cmdStop.Enabled = False
                cmdContinue.Visible = True
                cmdContinue.Enabled = True
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form back in its idle state and clears all three run flags. It is used at load and
    ''' after Continue.
    ''' </summary>
    Private Sub SetEnvironmentNormal()
        Try
            m_AreAssigning = False
            m_StopPressed = False
            m_CheckConflicts = False
            cmdClose.Enabled = True
            cmdAll.Enabled = True
            cmdNone.Enabled = True
            cmdAssign.Visible = True
            cmdAssign.Enabled = True
            cmdStop.Visible = False
            cmdStop.Enabled = False
            cmdContinue.Visible = False
            cmdContinue.Enabled = False
            UpdateMsgText("", AssignColor)

            lblMsg.Visible = False
            PanelMsg.Visible = False
            gbSettings.Visible = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Delegate Sub UpdateItemCodeDelegate(ByVal lvItem As ListViewItem, ByVal DialCode As String, ByVal SetCIDName As Boolean)
    ''' <summary>
    ''' Marks one row's result. An empty DialCode means failure: the old code text is kept and shown
    ''' in bold red. Otherwise the new code is written in bold green and, when SetCIDName is true,
    ''' also copied into the CID column.
    ''' </summary>
    Private Sub UpdateItemCode(ByVal lvItem As ListViewItem, ByVal DialCode As String, ByVal SetCIDName As Boolean)
        Try
            If lv1.InvokeRequired Then
                Dim d As New UpdateItemCodeDelegate(AddressOf UpdateItemCode)
                lv1.Invoke(d, New Object() {lvItem, DialCode, SetCIDName})
            Else
                Dim BoldFont As New Font(lv1.Font, FontStyle.Bold)
                If Len(DialCode) = 0 Then
                    lvItem.SubItems(CodeCol).ForeColor = FailColor
                    lvItem.SubItems(CodeCol).Font = BoldFont
                Else
                    lvItem.SubItems(CodeCol).Text = DialCode
                    lvItem.SubItems(CodeCol).ForeColor = SuccessColor
                    lvItem.SubItems(CodeCol).Font = BoldFont
                    If SetCIDName Then
                        lvItem.SubItems(CIDCol).Text = DialCode
                    End If
                End If
                lvItem.EnsureVisible()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Delegate Sub UpdateMsgTextDelegate(ByVal MsgText As String, ByVal MsgColor As Color)
    ''' <summary>
    ''' Sets the status label's text and color from any thread by re-invoking itself on the label's
    ''' thread when needed.
    ''' </summary>
    Private Sub UpdateMsgText(ByVal MsgText As String, ByVal MsgColor As Color)
        Try
            If lblMsg.InvokeRequired Then
                Dim d As New UpdateMsgTextDelegate(AddressOf UpdateMsgText)
                lblMsg.Invoke(d, New Object() {MsgText, MsgColor})
            Else
                lblMsg.ForeColor = MsgColor
                lblMsg.Text = MsgText
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
End Class
