' Lets the user choose which groups one box, identified by MacNum, belongs to on each of its
' channels, and writes those choices back through dbAccess. On load, LoadData fills the channel
' combo, then lists every group for the box in lv1, then ticks each group whose comma-separated
' GroupData holds 1 at the selected channel's position. Ticking items marks the form changed.
' Switching channels, by combo or PageUp/PageDown, first saves pending ticks for the old channel
' and then reloads ticks for the new one. IgnoreClicks suppresses these handler effects while code
' changes controls, and each loader saves and restores it so the calls can nest.
Option Strict On
Option Explicit On 

Public Class frmGroupsBox
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key of the box whose groups are shown; every dbAccess call passes it, and an empty value
    ''' leaves the group list empty.
    ''' </summary>
    Public MacNum As String
    ''' <summary>
    ''' Zero-based channel index, matching cboChannel.SelectedIndex, that picks which
    ''' comma-separated field of each group's GroupData is read and written.
    ''' </summary>
    Public ChannelNum As Integer

    ''' <summary>
    ''' Set only through SetChangedState; SaveData skips all database work while it is False.
    ''' </summary>
    Private InfoChanged As Boolean
    ''' <summary>
    ''' Starts True so events raised while InitializeComponent builds the controls do not save,
    ''' reload or mark the form changed.
    ''' </summary>
    Private IgnoreClicks As Boolean = True

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        IgnoreClicks = False
    End Sub

    Private Sub frmGroupsBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Suppresses handler side effects while LoadData fills the controls; the Finally
            ' clears it even if loading throws.
            IgnoreClicks = True
            SetChangedState(False)

            ' These stay hidden unless SetNumChannels finds at least one channel for the box.
            cmdCancel.Visible = False
            GroupBox1.Visible = False
            LoadData()
            Exit Sub
        Catch exc As Exception
            ErrorLog.WriteException(exc)
        Finally
            IgnoreClicks = False
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Discards unsaved ticks by reloading the stored state; LoadGroupData also clears the
            ' changed flag and disables this button.
            LoadGroupData()
        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Dim lvi As ListViewItem
        Try
            ' Only unchecked items are touched, so each real change raises lv1_ItemCheck and marks
            ' the form changed.
            For Each lvi In lv1.Items
                If Not lvi.Checked Then
                    lvi.Checked = True
                End If
            Next
        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Dim lvi As ListViewItem
        Try
            For Each lvi In lv1.Items
                If lvi.Checked Then
                    lvi.Checked = False
                End If
            Next
        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    Private Sub cboChannel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChannel.SelectedIndexChanged
        Dim MsgShown As Boolean
        Try
            ' Runs before ChannelNum is updated, so pending ticks are saved against the channel
            ' they were made on. While loading, IgnoreClicks skips both the save and the reload
            ' but the new channel is still recorded.
            If Not IgnoreClicks AndAlso Not SaveData(MsgShown) AndAlso Not MsgShown Then
                ' ChannelNum + 1 matches the one-based numbers listed in the combo.
                Dim msg As String = "All data for Channel " & (ChannelNum + 1) & " could not be saved at this time."
                MsgBox(msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

            ChannelNum = cboChannel.SelectedIndex
            ' Stores the selection in the module-level value that SetNumChannels reads when the
            ' channel list is rebuilt.
            modVIP102.LAST_GROUP_CHANNEL = ChannelNum

            If Not IgnoreClicks Then
                LoadGroupData()
            End If

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    Private Sub lv1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lv1.ItemCheck
        Try
            ' ItemCheck also fires for ticks set by code, so IgnoreClicks keeps the loaders from
            ' marking the form changed.
            If Not IgnoreClicks Then
                SetChangedState(True)
            End If
        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles cmdAll.KeyDown, cmdNone.KeyDown, cboChannel.KeyDown, lv1.KeyDown

        Dim SelectedIndex As Integer
        Try
            ' PageUp and PageDown step the channel from any of these controls, stopping at the
            ' first and last channel; changing SelectedIndex raises
            ' cboChannel_SelectedIndexChanged, which saves and reloads. Handled keeps the focused
            ' control from also acting on the key.
            If e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown Then
                SelectedIndex = cboChannel.SelectedIndex
                If e.KeyCode = Keys.PageUp Then
                    If SelectedIndex > 0 Then
                        cboChannel.SelectedIndex = SelectedIndex - 1
                    End If
                Else
                    If SelectedIndex < cboChannel.Items.Count - 1 Then
                        cboChannel.SelectedIndex = SelectedIndex + 1
                    End If
                End If
                e.Handled = True
            End If

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs all three steps even when one fails and returns False if any reported failure. The
    ''' order matters: SetNumChannels sets ChannelNum, SetAvailableGroups fills lv1, and
    ''' LoadGroupData needs both.
    ''' </summary>
    Public Function LoadData() As Boolean

        Try
            Dim ReloadRequired As Boolean = False
            Dim retval As Boolean

            retval = SetNumChannels()
            If Not retval Then
                ReloadRequired = True
            End If

            retval = SetAvailableGroups()
            If Not retval Then
                ReloadRequired = True
            End If

            retval = LoadGroupData()
            If Not retval Then
                ReloadRequired = True
            End If

            Return Not ReloadRequired

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears every tick, then ticks each listed group whose GroupData field at ChannelNum
    ''' evaluates to 1; for example "0,1,0" with ChannelNum 1 ticks the item, while ChannelNum 3
    ''' leaves it unticked because only three fields exist. Returns True when the list is empty or
    ''' the groups were fetched, False if the fetch failed.
    ''' </summary>
    Private Function LoadGroupData() As Boolean
        Dim OrigIgnoreClicks As Boolean
        Dim htGroups As Hashtable
        Dim bExitNow As Boolean
        Dim lvi As ListViewItem
        Dim arValues() As String
        Dim sKey, sValue As String

        Try

            OrigIgnoreClicks = IgnoreClicks
            IgnoreClicks = True

            If lv1.Items.Count = 0 Then
                bExitNow = True
            Else

                For Each lvi In lv1.Items
                    lvi.Checked = False
                Next

                If dbAccess.GetGroupsByBox(htGroups, MacNum) Then
                    If htGroups.Count > 0 Then
                        For Each lvi In lv1.Items

                            Dim dbi As VIP102Tool.DataItems.dbGroup

                            sKey = lvi.Text
                            If htGroups.Contains(sKey) Then
                                dbi = CType(htGroups(sKey), VIP102Tool.DataItems.dbGroup)
                                sValue = dbi.GroupData
                                ' Groups with empty GroupData stay unticked.
                                If sValue.Length > 0 Then
                                    arValues = Nothing
                                    arValues = Split(sValue, ",")
                                    If arValues.Length > ChannelNum Then
                                        If Val(arValues(ChannelNum)) = 1 Then
                                            lvi.Checked = True
                                        End If
                                    End If

                                End If
                            End If
                        Next lvi
                    End If

                    bExitNow = True
                End If
            End If

            Return bExitNow


        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return bExitNow
        Finally
            ' Runs even after an exception, so the form ends unchanged with Cancel disabled.
            SetChangedState(False)
            IgnoreClicks = OrigIgnoreClicks
        End Try
    End Function

    ''' <summary>
    ''' Writes the ticks for ChannelNum back into each group's GroupData, sending only groups whose
    ''' field actually changed. Returns True when nothing was pending, the list is empty, or every
    ''' listed group was found and updated; returns False if the groups could not be fetched, none
    ''' came back, or any group was missing or failed to update.
    ''' </summary>
    Public Function SaveData(ByRef MsgShown As Boolean) As Boolean
        Dim bExitNow As Boolean
        Dim bAnyFailures As Boolean
        Dim bAnyUpdates As Boolean
        Dim arValues() As String
        Dim sKey, sValue As String
        Dim htGroups As Hashtable
        Dim dbi As VIP102Tool.DataItems.dbGroup
        Dim bValueChanged, bSuccess, bChecked As Boolean
        Dim lvi As ListViewItem
        Try
            bExitNow = False
            MsgShown = False

            If Not InfoChanged Then
                bExitNow = True
            ElseIf lv1.Items.Count = 0 Then
                bExitNow = True
            Else
                Cursor = Cursors.WaitCursor
                If dbAccess.GetGroupsByBox(htGroups, MacNum) Then
                    If htGroups.Count > 0 Then
                        bAnyFailures = False
                        bAnyUpdates = False
                        For Each lvi In lv1.Items
                            bValueChanged = False
                            sKey = lvi.Text
                            bChecked = lvi.Checked
                            ' A listed group no longer returned for the box counts as a failure
                            ' but does not stop the remaining items.
                            If Not htGroups.Contains(sKey) Then
                                bAnyFailures = True
                            Else
                                dbi = CType(htGroups(sKey), VIP102Tool.DataItems.dbGroup)
                                sValue = dbi.GroupData
                                arValues = Nothing
                                arValues = Split(sValue, ",")
                                If arValues.Length > ChannelNum Then
                                    If bChecked Then
                                        ' Val compares numerically, so a stored "01" or " 1"
                                        ' already counts as ticked and is not rewritten.
                                        If Val(arValues(ChannelNum)) <> 1 Then
                                            arValues(ChannelNum) = "1"
                                            bValueChanged = True
                                        End If
                                    Else
                                        If Val(arValues(ChannelNum)) <> 0 Then
                                            arValues(ChannelNum) = "0"
                                            bValueChanged = True
                                        End If
                                    End If
                                Else
                                    ' GroupData with too few fields is grown to ChannelNum + 1
                                    ' elements and the last one set; for example "1" with
                                    ' ChannelNum 2 grows to three elements, so this path always
                                    ' counts as a change.
                                    ReDim Preserve arValues(ChannelNum)
                                    If bChecked Then
                                        arValues(ChannelNum) = "1"
                                        bValueChanged = True
                                    Else
                                        arValues(ChannelNum) = "0"
                                        bValueChanged = True
                                    End If
                                End If

                                If bValueChanged Then


                                    sValue = BuildGroupDataFromValues(arValues, 0)
                                    dbi.GroupData = sValue
                                    ' Keeps the in-memory copy in step with the value sent to the
                                    ' database.
                                    htGroups(sKey) = dbi

                                    bSuccess = dbAccess.UpdateGroupData(sKey, MacNum, sValue)
                                    If Not bSuccess Then
                                        bAnyFailures = True
                                    Else
                                        bAnyUpdates = True
                                    End If
                                End If
                            End If
                        Next

                        ' The box is flagged for update, in the database and on the main form,
                        ' only when at least one group was written.
                        If bAnyUpdates Then
                            bSuccess = dbAccess.SetBoxUpdateRequired(True, MacNum)
                            frmMaine.DefInstance.SetUpdateRequired(True, MacNum)
                        End If

                        bExitNow = Not bAnyFailures
                    End If
                End If
            End If

            Return bExitNow

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return bExitNow
        Finally
            ' Restores the cursor set to WaitCursor above on every exit path.
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds lv1 with one unticked item per group key returned for the box, sorted ascending by
    ''' name. Returns True for an empty MacNum or a successful fetch.
    ''' </summary>
    Private Function SetAvailableGroups() As Boolean
        Dim OrigIgnoreClicks As Boolean
        Dim lvi As ListViewItem
        Dim hash As Hashtable
        Dim sKey As String
        Dim bExitNow As Boolean

        Try
            OrigIgnoreClicks = IgnoreClicks
            IgnoreClicks = True

            lv1.BeginUpdate()
            ' Sorting is off while adding so items are not re-sorted one at a time; the single
            ' Sort afterwards orders them.
            lv1.Sorting = SortOrder.None
            lv1.Items.Clear()

            If MacNum = "" Then
                bExitNow = True
            Else
                If dbAccess.GetGroupsByBox(hash, MacNum) Then
                    If hash.Count > 0 Then
                        For Each sKey In hash.Keys
                            lvi = New ListViewItem(sKey)
                            lvi.Checked = False
                            lv1.Items.Add(lvi)
                        Next
                    End If

                    bExitNow = True
                End If
            End If


            lv1.Sorting = SortOrder.Ascending
            lv1.Sort()

            Return bExitNow

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return bExitNow
        Finally
            ' Pairs with BeginUpdate above even if filling throws.
            lv1.EndUpdate()
            IgnoreClicks = OrigIgnoreClicks
        End Try
    End Function

    ''' <summary>
    ''' Keeps the changed flag, the Cancel button and the main form's SetUpdatePossible in step.
    ''' </summary>
    Private Function SetChangedState(ByVal ChangedState As Boolean) As Boolean
        Try
            frmMaine.DefInstance.SetUpdatePossible(ChangedState)
            cmdCancel.Enabled = ChangedState
            InfoChanged = ChangedState

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills cboChannel with the numbers 1 to the box's channel count and picks the starting
    ''' channel. When LAST_GROUP_CHANNEL is 0 the first channel is chosen; otherwise the current
    ''' ChannelNum is kept if it is still in range, falling back to the first.
    ''' </summary>
    Private Function SetNumChannels() As Boolean
        Dim OrigIgnoreClicks As Boolean
        Dim lastsel, cntr, numchan As Integer
        Try
            OrigIgnoreClicks = IgnoreClicks
            IgnoreClicks = True

            If LAST_GROUP_CHANNEL = 0 Then
                lastsel = LAST_GROUP_CHANNEL
            Else
                lastsel = ChannelNum
            End If

            cboChannel.Items.Clear()

            numchan = dbAccess.GetNumChannels(MacNum)

            ' With no channels the combo stays empty, so ChannelNum and LAST_GROUP_CHANNEL end as
            ' -1 below.
            If numchan = 0 Then
                GroupBox1.Visible = False
                cmdCancel.Visible = False
            Else
                For cntr = 1 To numchan
                    cboChannel.Items.Add(cntr)
                    ' Setting SelectedIndex raises cboChannel_SelectedIndexChanged, which, with
                    ' IgnoreClicks set, only records the channel.
                    If lastsel = cntr - 1 Then cboChannel.SelectedIndex = cntr - 1
                Next
                If cboChannel.SelectedIndex < 0 Then
                    cboChannel.SelectedIndex = 0
                End If
                GroupBox1.Visible = True
                cmdCancel.Visible = True
            End If

            ChannelNum = cboChannel.SelectedIndex
            LAST_GROUP_CHANNEL = ChannelNum

            Return True

        Catch exc As Exception
            ErrorLog.WriteException(exc)
            Return False
        Finally
            IgnoreClicks = OrigIgnoreClicks
        End Try
    End Function

End Class
