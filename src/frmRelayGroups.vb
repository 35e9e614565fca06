Option Strict Off
Option Explicit On

''' <summary>
''' This form lists relay groups, edits and deletes them, and resolves name conflicts reported by
''' devices. The conflict area is shown only for a selected group that has conflicts.
''' </summary>
Public Class frmRelayGroups
    Inherits System.Windows.Forms.Form

    'relay group listview column indexes
    Private Const CodeCol As Integer = 0
    Private Const NameCol As Integer = 1
    Private Const MemCol As Integer = 2

    'storage for the box name hash table
    Private BoxNames As Hashtable

    'height values for the form
    Private NormalHeight As Integer
    Private ConflictsHeight As Integer

    'allow the events of the listview to be turned off to prevent
    'unwanted actions while the list is being modified
    Private IgnoreClicks As Boolean

    '========================================

    'sort class for the codes listview
    Private CodeListSorter As clsListViewSorter

    'sort class for the conflicts listview
    Private ConfListSorter As clsListViewSorter

    'whether the main tree control needs to be refreshed
    Private MainNeedsRefresh As Boolean


    ''' <summary>
    ''' The heights are stored before the conflict area is hidden, and box names are loaded before
    ''' LoadData, because conflict rows look up device names in them.
    ''' </summary>
    Private Sub frmRelayGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            'share icon with main form
            Me.Icon = frmMaine.DefInstance.Icon

            'center window
            CenterScreen(Me)

            'initially does not need refresh
            MainNeedsRefresh = False

            'create the sorters
            CodeListSorter = New clsListViewSorter
            ConfListSorter = New clsListViewSorter

            'first set up heights for storing later
            ConflictsHeight = Me.Height
            ' With the designer values this is 232 + 3.5 * 16 = 288, enough for the group list and
            ' its margins without the conflict area. It must be taken before
            ' SetConflictState(False), which shrinks the form.
            NormalHeight = CInt(lvCodes.Height + 3.5 * lvCodes.Top)

            'initially hide the conflict area
            SetConflictState(False)

            'retrieve the list of all box names with macnums
            'to be used to display names instead of macnums
            dbAccess.GetAllBoxNames(BoxNames)

            'load the data
            LoadData()

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            IgnoreClicks = False

        End Try

    End Sub

    Private Sub frmRelayGroups_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            'if refresh is needed
            If MainNeedsRefresh Then
                'refresh the tree display
                Me.Cursor = Cursors.WaitCursor
                ' The main tree is refreshed only once, on close, and only if a group was added,
                ' edited, deleted or resolved.
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If

        Catch ex As Exception
            'log the error if occurrs
            ErrorLog.WriteException(ex)

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    '===================================

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Try
            'close the form
            Me.Close()

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' The edit form is opened with an empty code and name, which sets it up to create a new group.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Try
            'create new instance of the edit form
            Dim NewForm As New frmRelayGroupsEdit
            Dim NewCode As String
            Dim NewName As String
            Dim NumMems As Integer

            'clear data members
            NewForm.CurrCode = ""
            NewForm.CurrName = ""

            'show the form
            NewForm.ShowDialog()

            'if anything was changed
            If NewForm.GroupChanged Then
                'force main form to update after closing
                MainNeedsRefresh = True

                'add item
                NewCode = NewForm.CurrCode
                NewName = NewForm.CurrName
                NumMems = dbAccess.GetNumRelayGroupMems(NewCode)
                ' AddListItem returns False only when adding the row threw. The whole list is then
                ' rebuilt from the database instead.
                If AddListItem(NewCode, NewName, NumMems, False) Then
                    'reset caption and clear selection
                    SetFormCaption()
                    lvCodes.SelectedItems.Clear()
                Else
                    'completely reload data
                    LoadData()
                End If

            End If

            'release the form
            NewForm.Dispose()
            NewForm = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Dim Msg As String
        Dim ChoseCode As Integer

        Try
            'get the current number of selected items
            Dim CurrNumSelected As Integer = lvCodes.SelectedItems.Count

            'if at least one item selected
            If CurrNumSelected > 0 Then
                'confirm deletion of relay group
                Msg = "Delete the selected relay group from the system?"
                ' For a single delete, Yes is the default button.
                ChoseCode = MsgBox(Msg, CType(MsgBoxStyle.YesNo + _
                    MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation, MsgBoxStyle), _
                    "Delete Group")

                'if user chooses yes
                If ChoseCode = MsgBoxResult.Yes Then
                    'perform the delete operation
                    Dim Success As Boolean = PerformDeleteEntries(True)

                    'check for error
                    If Not Success Then
                        'inform user of error
                        Msg = "The selected group could not be properly removed at this time."
                        MsgBox(Msg, CType(MsgBoxStyle.OkOnly + _
                            MsgBoxStyle.Exclamation, MsgBoxStyle), "Data Error")
                    End If

                End If
            End If

        Catch ex As Exception
            'log the error if occurrs
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdDeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeleteAll.Click

        Dim Msg As String
        Dim ChoseCode As Integer

        Try
            'if items currently exist
            If lvCodes.Items.Count > 0 Then
                'confirm deletion of entries
                Msg = "Delete all relay groups from the system?"
                ' For delete all, No is the default, so pressing Enter does not remove every
                ' group.
                ChoseCode = MsgBox(Msg, CType(MsgBoxStyle.YesNo + _
                    MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Exclamation, MsgBoxStyle), _
                    "Delete All Groups")

                'if user chooses yes
                If ChoseCode = MsgBoxResult.Yes Then
                    'perform the delete operation
                    Dim Success As Boolean = PerformDeleteEntries(False)

                    'check for error
                    If Not Success Then
                        'inform user of error
                        Msg = "All relay groups could not be properly removed at this time."
                        MsgBox(Msg, CType(MsgBoxStyle.OkOnly + _
                            MsgBoxStyle.Exclamation, MsgBoxStyle), "Data Error")
                    End If

                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        Try
            'if a group is currently selected
            If (lvCodes.SelectedItems.Count > 0) Then
                Dim CurrCode, CurrName As String

                'get data from selected item
                With lvCodes.SelectedItems.Item(0)
                    ' Column 0 holds the dial code and column 1 holds the name, matching CodeCol
                    ' and NameCol.
                    CurrCode = .Text
                    CurrName = .SubItems(1).Text
                End With

                'create a new instance of the edit form
                Dim NewForm As New frmRelayGroupsEdit

                'set values to modify
                NewForm.CurrCode = CurrCode
                NewForm.CurrName = CurrName

                'show the form
                NewForm.ShowDialog()

                Dim TotalMembers As Integer

                'if the box was modified
                If NewForm.GroupChanged Or NewForm.DialogResult = DialogResult.OK Then
                    'force main form to update after closing
                    MainNeedsRefresh = True

                    'modify listview values from form
                    CurrCode = NewForm.CurrCode
                    CurrName = NewForm.CurrName
                    TotalMembers = dbAccess.GetNumRelayGroupMems(CurrCode)

                    With lvCodes.SelectedItems.Item(0)
                        .Text = CurrCode
                        .SubItems(1).Text = CurrName
                        .SubItems(2).Text = CStr(TotalMembers)
                        ' Editing resets the dial code and name to normal colors, which removes
                        ' the conflict marking the group showed before.
                        .SubItems(CodeCol).ForeColor = SystemColors.WindowText
                        .SubItems(NameCol).ForeColor = SystemColors.WindowText
                        ' AddListItem and the SetRelaysExceeded message use the same
                        ' MAX_RELAY_GROUP_ITEMS limit.
                        If TotalMembers > MAX_RELAY_GROUP_ITEMS Then
                            .SubItems(MemCol).ForeColor = Color.Red
                        Else
                            .SubItems(MemCol).ForeColor = SystemColors.WindowText
                        End If
                    End With

                    'sort the lisview
                    lvCodes.Sort()

                    'set relay exceeded highlighting
                    SetRelaysExceeded()

                End If

                'release the form
                NewForm.Dispose()
                NewForm = Nothing
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click

        Try
            'execute method only if at least one item is selected
            'in the codes and conflicts listview
            If lvCodes.SelectedItems.Count > 0 And lvConflicts.SelectedItems.Count > 0 Then
                Dim CurrCode, CurrConfName, CurrName As String
                Dim Success As Boolean

                'set cursor to wait state
                Me.Cursor = Cursors.WaitCursor

                'get current boxnum, current name and selected name
                With lvCodes.SelectedItems.Item(0)
                    CurrCode = .Text
                    CurrName = .SubItems(1).Text
                End With
                With lvConflicts.SelectedItems.Item(0)
                    CurrConfName = .SubItems(1).Text
                End With

                'perform update operation if needed
                If CurrName = CurrConfName Then
                    'no change needed, continue without updating
                    Success = True
                Else
                    'create a new relay group
                    Dim CurrEntry As New VIP102Tool.DataItems.dbRelayGroup
                    ' The dial code stays the same; only the group name takes the chosen device
                    ' value.
                    CurrEntry.DialCode = CurrCode
                    CurrEntry.GroupName = CurrConfName

                    'perform the update in the database
                    Success = dbAccess.UpdateRelayGroup(CurrCode, CurrEntry)

                    'set update changed flag if modifications were made
                    If Success Then
                        MainNeedsRefresh = True
                        ' This marks relay groups as needing an update, in the same way as a
                        ' delete that leaves duplicates.
                        dbAccess.SetUpdateRequiredForRelayGroups()
                    End If
                End If

                'perform the remaining decision tasks only
                'if updates were made to an entry successfully
                If Not Success Then
                    'set cursor to default
                    Me.Cursor = Cursors.Default

                    'inform user of problem
                    Dim Msg As String = "The conflicts could not be resolved using the selected values."
                    MsgBox(Msg, CType(MsgBoxStyle.OkOnly + _
                        MsgBoxStyle.Exclamation, MsgBoxStyle), "Data Error")
                Else
                    'delete the entry from the database
                    dbAccess.DeleteRelayGroupEntryByID(CurrCode)

                    'update display data with the confirmed values
                    With lvCodes.SelectedItems.Item(0)
                        .SubItems(1).Text = CurrConfName
                        .SubItems(0).ForeColor = SystemColors.WindowText
                        .SubItems(1).ForeColor = SystemColors.WindowText
                    End With

                    'sort the listview
                    Me.lvCodes.Sort()

                    'clear the selection
                    lvCodes.SelectedItems.Clear()
                End If
            End If

        Catch ex As Exception
            'log the error if occurrs
            ErrorLog.WriteException(ex)

        Finally
            ' The cursor is reset on every path, including the early failure message.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub lvCodes_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick

        Try
            'ignore clicks while sorting
            IgnoreClicks = True

            'for the member column, sort numerically by integer
            If e.Column = 2 Then
                CodeListSorter.SortOnColumnClick(lvCodes, e.Column, True)
            Else
                CodeListSorter.SortOnColumnClick(lvCodes, e.Column, False)
            End If

            IgnoreClicks = False

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub lvCodes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCodes.DoubleClick

        Try
            'select edit command when user double clicks an item
            cmdEdit_Click(Me.cmdEdit, New System.EventArgs)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCodes.KeyDown

        Try
            'if the delete key was pressed and items are selected
            If e.KeyCode = Keys.Delete Then
                If lvCodes.SelectedItems.Count > 0 Then
                    ' The key goes through the same confirmation prompt as the Delete button.
                    cmdDelete_Click(Me.lvCodes, New System.EventArgs)
                End If
            End If


        Catch ex As Exception
            'log the error if occurrs
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub lvCodes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCodes.SelectedIndexChanged

        Dim CurrCode As String
        Dim CurrName As String
        Dim CurrConGrp As System.Windows.Forms.ListViewItem
        Dim Entries As VIP102Tool.DataItems.dbRelayGroupEntry()
        Dim NumEntries As Integer
        Dim HasConflicts As Boolean
        Dim i As Integer

        'do nothing if changing values in the system
        If IgnoreClicks Then Exit Sub

        Try

            'clear the conflict listview
            lvConflicts.BeginUpdate()
            ' The sorter is detached while the list is refilled, and the list is sorted once at
            ' the end.
            lvConflicts.ListViewItemSorter = Nothing
            lvConflicts.Items.Clear()

            'check for existence of selected items
            If lvCodes.SelectedItems.Count = 0 Then
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False
            Else
                CurrConGrp = lvCodes.SelectedItems.Item(0)
                cmdEdit.Enabled = True
                cmdDelete.Enabled = True

                'get current relay settings from the listview
                CurrCode = CurrConGrp.Text
                CurrName = CurrConGrp.SubItems(1).Text

                'get matching entries
                If dbAccess.GetRelayGroupEntryByID(Entries, NumEntries, CurrCode) Then
                    'check for entries found
                    If NumEntries > 0 Then
                        'get the first item and look for conflicts
                        HasConflicts = True

                        'add the information to the conflicts listview
                        'with "Current Values" as the device name
                        AddConflictListItem("", CurrName, True)

                        'add the conflicts to the listview
                        For i = 0 To NumEntries - 1
                            'add the conflicting entries from the database
                            AddConflictListItem(Entries(i).MacNum, _
                                Entries(i).GroupName, False)

                        Next i

                        'set the column widths proportional to the entry strings
                        lvConflicts.Columns(1).Width = -2

                    End If
                End If
            End If

            'sort the confict listview contents
            ConfListSorter.SortListView(lvConflicts)

            'set the form state according to the presence of conflicts
            SetConflictState(HasConflicts)

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            ' EndUpdate pairs with BeginUpdate above and runs even when loading the entries
            ' throws.
            lvConflicts.EndUpdate()

        End Try

    End Sub

    Private Sub lvConflicts_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick

        Try
            'sort on the requested column
            ConfListSorter.SortOnColumnClick(lvConflicts, e.Column)

        Catch ex As Exception
            'log the error if occurrs
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    '===================================

    'adds a new data item to the code listview
    Private Function AddListItem(ByVal DialCode As String, ByVal GroupName As String, _
        ByVal NumMembers As Integer, ByVal HasConflicts As Boolean) As Boolean

        Try
            'create item
            Dim NewItem As New System.Windows.Forms.ListViewItem(DialCode)

            'set this property before adding custom subitem styles
            NewItem.UseItemStyleForSubItems = False

            'add subitems
            NewItem.SubItems.Add(GroupName)
            NewItem.SubItems.Add(CStr(NumMembers))

            'set colors for the item
            If HasConflicts Then
                ' A red dial code marks a group with conflicts. A red member count marks more than
                ' 80 relays.
                NewItem.SubItems(CodeCol).ForeColor = Color.Red
            End If
            If NumMembers > MAX_RELAY_GROUP_ITEMS Then
                NewItem.SubItems(MemCol).ForeColor = Color.Red
            End If


            'add item to listview
            lvCodes.Items.Add(NewItem)

            'successful
            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    Private Function AddConflictListItem(ByVal MacNum As String, ByVal GroupName As String, _
        ByVal IsCurrent As Boolean) As Boolean

        Try
            'create item
            Dim CurrentMacNum As String

            'select name type
            If IsCurrent Then
                ' This row stands for the group's stored values, not a device.
                CurrentMacNum = " CURRENT VALUES"
            Else
                'retrieve the box name using the big macnum
                'and use it for display
                CurrentMacNum = ""

                'get box name from MACNUM
                If BoxNames.Contains(MacNum) Then
                    CurrentMacNum = CStr(BoxNames.Item(MacNum))
                End If

                ' A box found in the table with an empty name also falls back to the MacNum.
                If CurrentMacNum = "" Then
                    'if no name is assigned to the box, use the argument value instead
                    CurrentMacNum = MacNum
                End If
            End If

            'create a new item
            Dim NewItem As New System.Windows.Forms.ListViewItem(CurrentMacNum)

            'set this property before adding custom subitem styles
            NewItem.UseItemStyleForSubItems = False

            NewItem.SubItems.Add(GroupName)

            'for "Current Values" items
            If IsCurrent Then NewItem.SubItems(CodeCol).ForeColor = Color.Blue

            'add item to listview
            lvConflicts.Items.Add(NewItem)

            'successful
            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    Private Function LoadData() As Boolean

        Dim Entries As VIP102Tool.DataItems.dbRelayGroup()
        Dim NumEntries As Integer
        Dim SaveIgnoreClicks As Boolean
        Dim HasConflicts As Boolean = False

        Dim CurrCode As String
        Dim CurrName As String
        Dim TotalMembers As Integer
        Dim i As Integer

        Try
            ' The previous value is restored in Finally, so a caller that already suppresses
            ' selection events keeps that state.
            SaveIgnoreClicks = IgnoreClicks
            IgnoreClicks = True

            'initial to fail
            LoadData = False

            'turn listview redraw off
            lvCodes.BeginUpdate()
            ' The sorter is detached while filling, and SortListView reapplies the sort after all
            ' rows are in.
            lvCodes.ListViewItemSorter = Nothing

            'clear the code listview
            lvCodes.Items.Clear()

            'auto resize the listview column width for members
            lvCodes.Columns(MemCol).Width = -2

            'get the relay group data
            If dbAccess.GetAllRelayGroups(Entries, NumEntries) Then
                'check for items found
                If NumEntries > 0 Then
                    'add the items to the listview
                    For i = 0 To NumEntries - 1
                        CurrCode = Entries(i).DialCode
                        CurrName = Entries(i).GroupName
                        TotalMembers = Entries(i).NumMembers

                        'if conflicts exist
                        If Entries(i).NumConflicts > 0 Then
                            HasConflicts = True
                        Else
                            HasConflicts = False
                        End If

                        'add item to listview
                        AddListItem(CurrCode, CurrName, TotalMembers, HasConflicts)
                    Next i
                End If

                'set success state
                LoadData = True
            End If

            'auto resize the member column again after loading
            lvCodes.Columns(MemCol).Width = -2

            'sort the lisview
            CodeListSorter.SortListView(lvCodes)

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            lvCodes.EndUpdate()

            'set the count values
            SetFormCaption()

            'flag whether the relays exceeded max entries per group
            SetRelaysExceeded()

            'reset events
            IgnoreClicks = SaveIgnoreClicks

            'reset the selected index values
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs)
        End Try

    End Function

    ''' <summary>
    ''' When SelectedOnly is True, only the selected rows are deleted. Otherwise all groups are
    ''' deleted, and the listview is cleared only if the database delete succeeds.
    ''' </summary>
    Private Function PerformDeleteEntries(ByVal SelectedOnly As Boolean) As Boolean

        Try
            'set cursor to wait state
            Me.Cursor = Cursors.WaitCursor

            'disable listview redraw
            lvCodes.BeginUpdate()

            '-------------------------------------

            Dim WasDeleted, DeletePending As Boolean
            Dim CurrCode As String
            Dim CurrItem As System.Windows.Forms.ListViewItem
            Dim HadError As Boolean

            'flag to target database resync if a relay object
            'is listed in more than one group
            Dim NeedsDuplicateSync As Boolean = False

            'flag to target database resync if a relay object is moved to a new group
            Dim NeedsNameSync As Boolean = False

            'initially set no error state
            HadError = False

            'if deleting selected entries only
            If SelectedOnly Then
                'delete all selected entries in the listview
                For Each CurrItem In lvCodes.Items
                    If CurrItem.Selected Then
                        'set false by the procedure if not modified
                        DeletePending = False

                        'delete information from the database if needed
                        CurrCode = CurrItem.Text
                        WasDeleted = dbAccess.DeleteRelayGroup(CurrCode, DeletePending)

                        'if delete is pending, flag for change
                        If DeletePending Then NeedsDuplicateSync = True

                        'if delete failed
                        If Not WasDeleted Then
                            HadError = True
                        Else
                            'reset pending flag
                            DeletePending = False

                            'remove item from listview
                            lvCodes.Items.Remove(CurrItem)

                            'update the database after deletion
                            dbAccess.SyncAfterRelayGroupChange(False, CurrCode, "", DeletePending)
                            If DeletePending Then
                                NeedsNameSync = True
                            End If

                        End If
                    End If
                Next

            Else
                'delete all entries
                WasDeleted = dbAccess.DeleteAllRelayGroups(NeedsDuplicateSync)

                'if deleted, clear listview
                If WasDeleted Then
                    lvCodes.Items.Clear()

                    'update the database
                    dbAccess.SyncAfterRelayGroupChange(True, "", "", NeedsNameSync)
                Else
                    'flag an error
                    HadError = True

                    'reload all data
                    LoadData()
                End If
            End If

            ' A duplicate sync also marks relay groups as needing an update. A name sync only
            ' refreshes the main display.
            If NeedsDuplicateSync Then
                'force update of main form
                MainNeedsRefresh = True
                dbAccess.SetUpdateRequiredForRelayGroups()

            End If
            If NeedsNameSync Then
                'force update of main form
                MainNeedsRefresh = True

            End If

            'set the width for the listview member column
            'based upon loaded data
            lvCodes.Columns(MemCol).Width = -2

            'selct the first item in the listview if needed
            If lvCodes.Items.Count > 0 Then
                ' FocusedItem can be Nothing after its item is removed, so it is checked before
                ' reselecting.
                If Not lvCodes.FocusedItem Is Nothing Then
                    lvCodes.FocusedItem.Selected = True
                End If
            End If

            ' The result is True only when every requested delete succeeded.
            Return Not HadError

            '-------------------------------------

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False

        Finally
            'reenable listview redraw and update
            lvCodes.EndUpdate()

            'adjust the form caption to reflect the number of items in the list
            SetFormCaption()

            'set cursor to default
            Me.Cursor = Cursors.Default

        End Try

    End Function

    'sets the expanded or collapsed state of the form
    Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean

        Try
            'if setting conflict state then show form with conflicts
            If ConflictState Then
                lblConflicts.Visible = True
                lvConflicts.Visible = True
                cmdSelect.Visible = True
                ' The form grows to its designer height so the conflict label, list and Select
                ' button fit.
                Me.Height = Me.ConflictsHeight

            Else
                'else hide form with conflicts
                lblConflicts.Visible = False
                lvConflicts.Visible = False
                cmdSelect.Visible = False
                Me.Height = Me.NormalHeight

            End If

            Return True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    'sets the form title according to the number if entries
    Private Sub SetFormCaption()

        Dim NewCaption As String

        Try
            'create the base caption
            NewCaption = "Relay Groups"

            'add the number of entries
            Dim NumItems As Integer = lvCodes.Items.Count
            ' With 0 groups the title is "Relay Groups". With 1 it is "Relay Groups - ( 1 group
            ' listed )", and with 5 it is "Relay Groups - ( 5 groups listed )".
            If NumItems > 0 Then
                If NumItems = 1 Then
                    NewCaption += " - ( 1 group listed )"
                Else
                    NewCaption += " - ( " + CStr(NumItems) + " groups listed )"
                End If
            End If


        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            ' The title is set in Finally, so the base caption still applies if counting fails.
            Me.Text = NewCaption

        End Try

    End Sub

    'set the relay exceeded error highlights in the form
    'for all items in the application
    Private Sub SetRelaysExceeded()

        Try
            'set the indicator flag if max number of moves
            'is exceeded
            If dbAccess.RelayGroupMemsExceeded() Then
                ErrorProvider1.SetError(lvCodes, "Relay groups exist that contain more " _
                    & "than the max of " & CStr(MAX_RELAY_GROUP_ITEMS) _
                    & " individual relays.")
            Else
                'clear any flag for display
                ErrorProvider1.SetError(lvCodes, "")
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

End Class
