' Maintains the list of audio groups and their priorities across the system's devices. LoadData
' reads every group row and merges rows that share a group ID into one list entry. That entry is
' flagged in red when devices disagree on its priority. Selecting an entry fills the conflicts
' list with each device's priority and expands the form when they differ. Add, update, delete and
' delete-all write through dbAccess, and the delete paths also flag the affected boxes for update.
' A successful change sets MainNeedsRefresh so the main window is refreshed once when the form
' closes, while IgnoreClicks keeps the selection handler idle during list rebuilds and re-sorts.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports VIP102Tool.DataItems

Public Class frmGroupCache
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column indexes shared by lvCodes and lvConflicts: group ID (box name in lvConflicts),
    ''' priority description, and the numeric priority that later code reads back with Val.
    ''' </summary>
    Private Const IDCol As Integer = 0
    Private Const PriDescCol As Integer = 1
    Private Const PriValCol As Integer = 2

    ''' <summary>
    ''' Shown in red in the description column of lvCodes when rows for one group ID carry different
    ''' priorities; the numeric column keeps the first priority seen.
    ''' </summary>
    Private Const ConflictStr As String = "Conflict"

    Private BoxNames As Hashtable  'Dictionary with SerialNum keyed to BoxName -- <String, String>
    ''' <summary>
    ''' Form heights for the two layouts: ConflictsHeight is the designer height with the conflicts
    ''' panel showing, NormalHeight the collapsed height computed in the Load handler.
    ''' </summary>
    Private NormalHeight As Integer
    Private ConflictsHeight As Integer
    Private IgnoreClicks As Boolean = True   '## Initialize to True so Handlers won't fire during loading.

    ''' <summary>
    ''' Set after any successful database change; the Closing handler checks it so the main window
    ''' is refreshed once rather than after every edit.
    ''' </summary>
    Private MainNeedsRefresh As Boolean

    ''' <summary>
    ''' Separate sorter instances, so sorting one list by column does not affect the other.
    ''' </summary>
    Private CodeListSorter As clsListViewSorter
    Private ConfListSorter As clsListViewSorter

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Designer controls can raise events while InitializeComponent runs; IgnoreClicks starts True
    ''' from its field initializer so the selection handler stays idle until that call returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '## Changes during loading should not result in a Group cache Reload.
        IgnoreClicks = False

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

#Region " Windows form event handlers. "

    Private Sub frmGroupCache_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            CenterScreen(Me)
            MainNeedsRefresh = False

            CodeListSorter = New clsListViewSorter
            ConfListSorter = New clsListViewSorter

            ' The designer height includes the conflicts panel, so it is captured before
            ' SetConflictState(False) collapses the form; NormalHeight for a 200-pixel list and
            ' 20-pixel text box is 200 + 5 * 20 = 300.
            ConflictsHeight = Me.Height
            NormalHeight = (lvCodes.Height + (txtDialCode.Height * 5))
            SetConflictState(False)

            ' Caps typing at the code length; VerifyData still requires exactly that many digits.
            txtDialCode.MaxLength = CURRENT_CODE_LENGTH

            'Load Priority list
            cboPriority.Items.Clear()
            ' Priorities 10 through 50 in steps of 10, each shown with its description; index 0
            ' makes 10 the default for a new group.
            cboPriority.Items.Add(New clsItemForList(10, GetPriorityDesc(10)))
            cboPriority.Items.Add(New clsItemForList(20, GetPriorityDesc(20)))
            cboPriority.Items.Add(New clsItemForList(30, GetPriorityDesc(30)))
            cboPriority.Items.Add(New clsItemForList(40, GetPriorityDesc(40)))
            cboPriority.Items.Add(New clsItemForList(50, GetPriorityDesc(50)))
            cboPriority.SelectedIndex = 0

            'Load cache box names
            dbAccess.GetAllBoxNames(BoxNames)
            ' BoxNames must be filled before this, since the conflicts list looks up box names by
            ' serial number.
            LoadData()
            ' LoadData leaves nothing selected, so this call clears the text box, disables Update
            ' and Delete and collapses the conflicts panel for the initial state.
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False    '## Done loading, enable Group Cache Reload again.
        End Try
    End Sub

    Private Sub frmGroupCache_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Try
            ' RefreshDisplay runs only when some change was saved; the cursor is reset in Finally
            ' even if it fails.
            If MainNeedsRefresh Then
                'Update the Main Window
                Me.Cursor = Cursors.WaitCursor
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim strDialCode As String
        Dim dbGroup As dbGroup
        Dim MsgShown As Boolean
        Dim intPriority As Integer
        Dim SuccessFlag As Boolean

        Try
            strDialCode = Trim(txtDialCode.Text)
            ' Blank input is ignored without a message; the second VerifyData argument names the
            ' code being edited, and a new group has none.
            If Len(strDialCode) > 0 Then
                'New code exists for this row
                If VerifyData(MsgShown, "") Then
                    Me.Cursor = Cursors.WaitCursor
                    ' Read again because VerifyData wrote the trimmed value back to the box.
                    strDialCode = txtDialCode.Text
                    intPriority = CType(cboPriority.SelectedItem, clsItemForList).ItemVal

                    dbGroup = New dbGroup()
                    With dbGroup
                        .GroupID = strDialCode
                        .Priority = intPriority
                        ' Only the ID and priority come from the form; the rest of the group data
                        ' is the default set.
                        .GroupData = GetDefaultGroupData()
                    End With

                    SuccessFlag = dbAccess.AddEditGroup(dbGroup, "")
                    If SuccessFlag Then
                        Me.MainNeedsRefresh = True
                        ' Goes through AddListItem so an unknown priority gets the same red
                        ' Unknown marking as loaded rows.
                        AddListItem(strDialCode, intPriority)

                        SetFormCaption()

                        'Finished -- reset Controls
                        lvCodes.SelectedItems.Clear()
                        txtDialCode.Text = ""
                    End If
                End If

                ' VerifyData sets MsgShown whenever it rejects the input, so this dialog mainly
                ' reports a failed AddEditGroup and never follows a validation message.
                If Not SuccessFlag And Not MsgShown Then
                    Me.Cursor = Cursors.Default
                    Dim strMsg As String = "The group could not be added to all the available devices at this time."
                    MsgBox(strMsg, MsgBoxStyle.Exclamation, "Data Error")
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        Dim strDialCode As String
        Dim x As ListViewItem
        Dim ReturnVal As Integer
        Dim strMsg As String
        Dim MacList As ArrayList
        Dim SuccessFlag As Boolean

        Try
            If lvCodes.SelectedItems.Count > 0 Then
                'Records to be looked at...
                x = lvCodes.SelectedItems(0)
                strDialCode = x.Text
                strMsg = "Delete the selected group from the system?"
                ReturnVal = CInt(MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Delete Group"))
                If ReturnVal = MsgBoxResult.Yes Then
                    'Delete this group
                    Me.Cursor = Cursors.WaitCursor
                    lvCodes.BeginUpdate()

                    'Prepare to update all the affected boxes
                    If dbAccess.GetAllGroupMacs(strDialCode, MacList) Then
                        If dbAccess.DeleteGroupEntries(strDialCode) Then
                            'Success
                            SuccessFlag = True
                            MainNeedsRefresh = True

                            'Now instruct cache to write the current data to each of the effected devices.
                            dbAccess.SetBoxesUpdateRequired(True, MacList)

                            lvCodes.Items.Remove(x)
                            ' -2 is the ListView autosize setting, applied again because the row
                            ' set changed.
                            lvCodes.Columns(PriDescCol).Width = -2
                            ' Selects the focused remaining row; if nothing ends up selected, the
                            ' handler is called directly so the text box clears, Update and Delete
                            ' disable and the conflicts panel collapses.
                            If (lvCodes.Items.Count > 0) AndAlso (Not lvCodes.FocusedItem Is Nothing) Then lvCodes.FocusedItem.Selected = True
                            If lvCodes.SelectedItems.Count = 0 Then
                                lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
                            End If

                        End If


                    End If

                    lvCodes.EndUpdate()
                    SetFormCaption()
                    Me.Cursor = Cursors.Default

                    If Not SuccessFlag Then

                        strMsg = "The selected group could not be properly removed at this time."
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, "Data Error")
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' Repeats the cleanup so the list leaves update mode and the caption stays correct
            ' even when an exception skips the normal path.
            lvCodes.EndUpdate()
            SetFormCaption()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdDeleteAll_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdDeleteAll.Click
        Dim strMsg As String
        Dim ReturnVal As Integer
        Dim MacList As ArrayList
        Dim SuccessFlag As Boolean

        Try
            If lvCodes.Items.Count > 0 Then
                strMsg = "Delete all groups from the system?"
                ' DefaultButton2 makes No the default answer, so pressing Enter does not remove
                ' every group.
                ReturnVal = CInt(MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Delete All Groups"))
                If ReturnVal = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    lvCodes.BeginUpdate()

                    ' Same sequence as the single delete, applied to all groups as the prompt
                    ' states: collect MACs, delete rows, flag boxes, clear the list and refresh
                    ' the empty-selection state.
                    If dbAccess.GetAllGroupMacs("", MacList) Then
                        If dbAccess.DeleteGroupEntries("") Then
                            'Success
                            SuccessFlag = True
                            MainNeedsRefresh = True

                            'Now instruct cache to write the current data to each of the effected devices.
                            dbAccess.SetBoxesUpdateRequired(True, MacList)

                            lvCodes.Items.Clear()
                            lvCodes.Columns(PriDescCol).Width = -2
                            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
                        End If
                    End If

                    lvCodes.EndUpdate()
                    SetFormCaption()
                    Me.Cursor = Cursors.Default
                    If Not SuccessFlag Then
                        strMsg = "All groups could not be properly removed at this time."
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, "Data Error")
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            lvCodes.EndUpdate()
            SetFormCaption()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdSelect_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdSelect.Click
        Dim IsValid As Boolean
        Dim x As System.Windows.Forms.ListViewItem
        Dim strMsg As String
        Dim intValue As Integer

        Try
            ' Resolves a conflict by taking the chosen device's priority and applying it to the
            ' group selected in lvCodes through cmdUpdate, so all devices receive that one
            ' priority. lvConflicts only has rows while a group is selected, which the lvCodes
            ' lookup relies on.
            If lvConflicts.SelectedItems.Count > 0 Then
                IsValid = True
                txtDialCode.Text = lvCodes.SelectedItems.Item(0).Text

                x = lvConflicts.SelectedItems(0)
                intValue = CInt(Val(x.SubItems(PriValCol).Text))
                ' Fails when the device's priority is not one of the five combo values, e.g. 35,
                ' since the update can only write a listed priority.
                If SelectComboByValue(cboPriority, intValue) = False Then
                    IsValid = False
                End If

                If IsValid Then
                    cmdUpdate_Click(cmdUpdate, New EventArgs())
                Else
                    strMsg = "The selected entry cannot be used to resolve the conflicts."
                    MsgBox(strMsg, MsgBoxStyle.Exclamation, "Invalid Data")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal s As Object, ByVal e As EventArgs) Handles cmdUpdate.Click
        Dim MsgShown As Boolean
        Dim strMsg As String
        Dim intPriority As Integer
        Dim strCurCode As String
        Dim strNewDialCode As String
        Dim dbGroup As dbGroup
        Dim SelItem As ListViewItem
        Dim UpdateSuccessful As Boolean

        Try
            If lvCodes.SelectedItems.Count > 0 Then
                'Records to be looked at...
                SelItem = lvCodes.SelectedItems(0)
                ' The selected row's code goes to VerifyData as the current code and to
                ' AddEditGroup as the code being replaced, so the edit may change the group ID
                ' itself.
                strCurCode = SelItem.Text
                If VerifyData(MsgShown, strCurCode) Then
                    Me.Cursor = Cursors.WaitCursor

                    'Everything checked out.
                    strNewDialCode = txtDialCode.Text
                    intPriority = CType(cboPriority.SelectedItem, clsItemForList).ItemVal

                    dbGroup = New dbGroup()
                    With dbGroup
                        .GroupID = strNewDialCode
                        .Priority = intPriority
                        .GroupData = GetDefaultGroupData()
                    End With

                    UpdateSuccessful = dbAccess.AddEditGroup(dbGroup, strCurCode)

                    If UpdateSuccessful = True Then
                        MainNeedsRefresh = True

                        ' Rewrites the row in place and resets both colours to normal text,
                        ' clearing any red Conflict or Unknown marking.
                        SelItem.Text = strNewDialCode
                        SelItem.SubItems(PriValCol).Text = CStr(intPriority)
                        SelItem.SubItems(PriDescCol).Text = GetPriorityDesc(intPriority)
                        SelItem.SubItems(IDCol).ForeColor = System.Drawing.SystemColors.WindowText
                        SelItem.SubItems(PriDescCol).ForeColor = System.Drawing.SystemColors.WindowText
                        ' Re-sorted because the new ID or priority can move the row.
                        lvCodes.Sort()
                        lvCodes.SelectedItems.Clear()
                    End If

                End If

                ' Rejected input already produced a message inside VerifyData; this dialog covers
                ' a failed save. Selection is kept after any message so the user can correct and
                ' retry, and cleared otherwise.
                If (UpdateSuccessful = False) And (MsgShown = False) Then
                    MsgShown = True
                    Me.Cursor = Cursors.Default

                    strMsg = "The selected group could not be completely updated at this time."
                    MsgBox(strMsg, MsgBoxStyle.Exclamation, "Data Error")
                End If

                If MsgShown = False Then lvCodes.SelectedItems.Clear()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub lvCodes_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick
        Try
            ' Keeps any selection events raised during re-sorting from rebuilding the conflicts
            ' list.
            IgnoreClicks = True
            CodeListSorter.SortOnColumnClick(lvCodes, e.Column)
            IgnoreClicks = False
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_DoubleClick(ByVal s As Object, ByVal e As EventArgs) Handles lvCodes.DoubleClick
        Try
            ' Double-click reloads the conflicts for the current selection from the database.
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_KeyDown(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCodes.KeyDown
        Try
            ' The Delete key reuses the Delete button path, confirmation prompt included.
            If e.KeyCode = Keys.Delete AndAlso (lvCodes.SelectedItems.Count > 0) Then
                cmdDelete_Click(lvCodes, New EventArgs())
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the text box and priority combo from the selected row, then rebuilds lvConflicts from
    ''' the database with one row per device holding that group ID, showing the conflicts panel only
    ''' when those devices disagree.
    ''' </summary>
    Private Sub lvCodes_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles lvCodes.SelectedIndexChanged
        Dim DialCode As String
        Dim Groups As Hashtable
        Dim SerialNum As String
        Dim BoxName As String
        Dim PriDesc As String
        Dim OldPriority As Integer
        Dim CurPriority As Integer
        Dim dbGroup As dbGroup
        Dim ConflictItem As ListViewItem
        Dim OriginalSelItem As ListViewItem

        Dim ConflictExists As Boolean

        'If Deleting All Group  rows, exit.
        If IgnoreClicks Then Exit Sub

        Try
            lvConflicts.BeginUpdate()
            ' The sorter is detached while rows are added and reapplied by SortListView at the
            ' end.
            lvConflicts.ListViewItemSorter = Nothing
            lvConflicts.Items.Clear()

            If lvCodes.SelectedItems.Count = 0 Then
                txtDialCode.Text = ""
                cmdUpdate.Enabled = False
                cmdDelete.Enabled = False
            Else
                OriginalSelItem = lvCodes.SelectedItems(0)
                DialCode = OriginalSelItem.Text
                cmdUpdate.Enabled = True
                cmdDelete.Enabled = True

                'retrieve the desired information
                txtDialCode.Text = DialCode
                SelectComboByValue(cboPriority, CInt(Val(OriginalSelItem.SubItems(PriValCol).Text)))

                'Dig up all the abnormalities
                If dbAccess.GetGroupsByID(Groups, DialCode) Then
                    If Groups.Count > 0 Then
                        ' -1 means no previous row yet. Each row is compared with the one before
                        ' it, and any difference sets ConflictExists: priorities 10, 10, 20 open
                        ' the panel, 10, 10, 10 keep it closed. Comparing neighbours suffices
                        ' because values that are not all equal must differ at some step.
                        OldPriority = -1
                        For Each dbGroup In Groups.Values
                            SerialNum = dbGroup.MacNum

                            If (OldPriority >= 0) And (OldPriority <> dbGroup.Priority) Then
                                ConflictExists = True
                            End If

                            CurPriority = dbGroup.Priority
                            PriDesc = GetPriorityDesc(CurPriority)

                            ' Uses the box name known for the serial number, falling back to the
                            ' serial number itself.
                            BoxName = ""
                            If BoxNames.Contains(SerialNum) Then BoxName = CStr(BoxNames(SerialNum))
                            If BoxName = "" Then BoxName = SerialNum

                            ConflictItem = New System.Windows.Forms.ListViewItem(BoxName)
                            ' Needed so the description cell alone can turn red.
                            ConflictItem.UseItemStyleForSubItems = False

                            ConflictItem.SubItems.Add(PriDesc)
                            ConflictItem.SubItems.Add(CStr(CurPriority))
                            ' A priority without a description shows as red Unknown.
                            If PriDesc = "" Then
                                ConflictItem.SubItems(PriDescCol).ForeColor = System.Drawing.Color.Red
                                ConflictItem.SubItems(PriDescCol).Text = "Unknown"
                            End If
                            lvConflicts.Items.Add(ConflictItem)

                            OldPriority = CurPriority
                        Next

                        'Resize the PriDesc Column
                        lvConflicts.Columns(PriDescCol).Width = -2

                    End If
                End If

            End If
            ConfListSorter.SortListView(lvConflicts)
            ' Also runs for an empty selection, so deselecting collapses the panel.
            SetConflictState(ConflictExists)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            lvConflicts.EndUpdate()

        End Try
    End Sub

    Private Sub lvConflicts_ColumnClick(ByVal s As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick
        Try
            ConfListSorter.SortOnColumnClick(lvConflicts, e.Column)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDialCode.KeyPress
        Try
            ' The code treats a KeyAscii of 0 after Allow_Digits_Only as a rejected key and sets
            ' Handled so it never reaches the box; on an exception the key is swallowed too.
            Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
            Allow_Digits_Only(KeyAscii)
            If (KeyAscii = 0) Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            eventArgs.Handled = True
        End Try
    End Sub

#End Region


#Region " Private membed procedures for this form. "

    ''' <summary>
    ''' Adds one lvCodes row with ID, description and numeric priority columns; returns False only
    ''' if building the row threw.
    ''' </summary>
    Private Function AddListItem(ByVal GroupID As String, ByVal Priority As Integer) As Boolean
        Dim ListItem As System.Windows.Forms.ListViewItem
        Dim PriDesc As String

        Try
            PriDesc = GetPriorityDesc(Priority)
            ListItem = New System.Windows.Forms.ListViewItem(GroupID)
            ' Lets the description cell be coloured independently of the rest of the row.
            ListItem.UseItemStyleForSubItems = False
            ListItem.SubItems.Add(PriDesc)
            ListItem.SubItems.Add(CStr(Priority))
            If PriDesc = "" Then
                ListItem.SubItems(PriDescCol).ForeColor = Color.Red
                ListItem.SubItems(PriDescCol).Text = "Unknown"
            End If
            lvCodes.Items.Add(ListItem)
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Linear search by row text returning the first match or Nothing; LoadData uses it to merge
    ''' rows for the same group ID.
    ''' </summary>
    Private Function GetItemFromList(ByVal GroupID As String) As ListViewItem
        Dim ListItem As ListViewItem
        Dim RetItem As ListViewItem

        Try
            RetItem = Nothing
            For Each ListItem In lvCodes.Items
                If ListItem.Text = GroupID Then
                    RetItem = ListItem
                    Exit For
                End If
            Next

            Return RetItem
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetItem
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds lvCodes from every group row. A repeated group ID is not added twice: its existing
    ''' row keeps the first priority, and a differing later priority turns its description into red
    ''' Conflict. Rows (1234, 10) and (1234, 20) give one row valued 10 marked Conflict. Returns
    ''' True only when the query succeeded.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim dbGroup() As VIP102Tool.DataItems.dbGroup
        Dim GroupCount As Integer
        Dim GroupID As String
        Dim ListItem As System.Windows.Forms.ListViewItem
        Dim Priority As Integer
        Dim OldPriority As Integer
        Dim CI As Integer
        Dim LoadFlag As Boolean
        Dim OldIgnoreFlag As Boolean

        Try
            ' Restores the saved value rather than False, so a caller that had already set
            ' IgnoreClicks keeps it set.
            OldIgnoreFlag = Me.IgnoreClicks
            Me.IgnoreClicks = True
            LoadFlag = False

            lvCodes.BeginUpdate()
            ' Detached while filling so rows are not re-sorted per insert; SortListView applies
            ' the sort once at the end.
            lvCodes.ListViewItemSorter = Nothing
            lvCodes.Items.Clear()
            lvCodes.Columns(PriDescCol).Width = -2

            If dbAccess.GetAllGroupsQuery(dbGroup, GroupCount) Then
                If GroupCount > 0 Then
                    For CI = 0 To GroupCount - 1
                        GroupID = dbGroup(CI).GroupID
                        Priority = dbGroup(CI).Priority

                        ListItem = Nothing
                        ListItem = GetItemFromList(GroupID)
                        If ListItem Is Nothing Then
                            AddListItem(GroupID, Priority)
                        Else
                            OldPriority = CInt(Val(ListItem.SubItems(PriValCol).Text))
                            If OldPriority <> Priority Then
                                ListItem.SubItems(PriDescCol).ForeColor = Color.Red
                                ListItem.SubItems(PriDescCol).Text = ConflictStr
                            End If
                        End If
                    Next CI
                End If
                LoadFlag = True
            End If

            lvCodes.Columns(PriDescCol).Width = -2

            'Sort the List
            CodeListSorter.SortListView(lvCodes)
            Return LoadFlag

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return LoadFlag
        Finally
            ' Runs on every path, so the list always leaves update mode and the caption matches
            ' the row count.
            lvCodes.EndUpdate()
            SetFormCaption()
            Me.IgnoreClicks = OldIgnoreFlag

        End Try
    End Function

    ''' <summary>
    ''' Shows or hides the conflicts label, list and Select button together and switches between the
    ''' two heights captured at load; returns False only after logging an exception.
    ''' </summary>
    Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean
        Try
            If ConflictState Then
                Me.lblConflicts.Visible = True
                Me.lvConflicts.Visible = True
                Me.cmdSelect.Visible = True
                Me.Height = ConflictsHeight
            Else
                Me.lblConflicts.Visible = False
                Me.lvConflicts.Visible = False
                Me.cmdSelect.Visible = False
                Me.Height = NormalHeight
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds e.g. Audio Groups - ( 3 groups listed ), with singular wording for one row and no
    ''' count when the list is empty; Finally assigns the caption even after an error.
    ''' </summary>
    Private Sub SetFormCaption()
        Dim ListCount As Integer
        Dim Txt As String

        Try
            Txt = "Audio Groups"

            ListCount = lvCodes.Items.Count
            If ListCount > 0 Then
                If ListCount = 1 Then
                    Txt &= " - ( 1 group listed )"
                Else
                    Txt &= " - ( " & CStr(ListCount) & " groups listed )"
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Text = Txt
        End Try
    End Sub

    ''' <summary>
    ''' Checks dial code, then conflicts, then priority, stopping at the first failure because each
    ''' step runs only while no message is pending. A failure shows exactly one dialog, either the
    ''' conflict list or a message box, and MsgShown tells the caller so. Focus then moves to the
    ''' offending control if it is enabled.
    ''' </summary>
    Private Function VerifyData(ByRef MsgShown As Boolean, ByVal CurrentID As String) As Boolean
        Dim DialCode As String
        Dim strMsg As String
        Dim ctlError As Control
        Dim IsValid As Boolean
        Dim frmError As frmDialCodeError
        Dim dbCodeItem As clsCodeItem
        Dim CodeList As ArrayList
        Dim ValueOK As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            IsValid = False
            MsgShown = False
            strMsg = ""

            ''''''''''''''''''''''''''''''''''''''''''''''''
            'Dial Code
            ''''''''''''''''''''''''''''''''''''''''''''''''
            DialCode = Trim(txtDialCode.Text)
            ' Written back so callers reading txtDialCode afterwards see the trimmed value.
            txtDialCode.Text = DialCode
            If (strMsg = "") And (MsgShown = False) Then
                ValueOK = False
                ' Requires exactly CURRENT_CODE_LENGTH characters, all digits; shorter codes fail
                ' even though MaxLength only caps the length.
                If (DialCode.Length = CURRENT_CODE_LENGTH) AndAlso (AllDigits(DialCode)) Then
                    ValueOK = True
                End If

                If Not ValueOK Then
                    strMsg = "A " & CStr(CURRENT_CODE_LENGTH) & " digit dial code is required for this group."
                    ctlError = txtDialCode
                End If
            End If

            'Length and Character checks complete
            'Check and see if it is an existing dial code.
            If (strMsg = "") And (MsgShown = False) Then
                'Check for an existing code
                dbCodeItem = New clsCodeItem()
                dbCodeItem.DialCode = DialCode
                dbCodeItem.CodeType = CodeTypes.GroupCacheCode
                ' A non-empty CodeList from the lookup means the entered code clashes with
                ' existing codes, which frmDialCodeError then lists.
                dbCodeItem.CurrentCode = CurrentID

                ' A failed lookup counts as invalid, so nothing is saved when the check could not
                ' run.
                If dbAccess.GetDialCodeConflicts(CodeList, dbCodeItem) = False Then
                    strMsg = "The validity of the entered dial code could not be determined."
                    ctlError = txtDialCode
                Else
                    If CodeList.Count > 0 Then
                        frmError = New frmDialCodeError()
                        frmError.CodeErrorType = frmDialCodeError.CodeErrorTypes.ConflictEntered
                        frmError.EnteredCode = DialCode
                        frmError.CodesToList = CodeList
                        frmError.ShowDialog()
                        frmError.Dispose()
                        frmError = Nothing

                        ' Marks the entry invalid while suppressing the message box below, since
                        ' the dialog already explained the problem.
                        MsgShown = True

                        'Conflict already Displayed
                        ctlError = txtDialCode
                    End If
                End If


            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''
            'Priority
            ''''''''''''''''''''''''''''''''''''''''''''''''
            If (strMsg = "") And (MsgShown = False) Then
                ' Guards the CType in the callers, which reads the selected combo item.
                If cboPriority.SelectedIndex < 0 Then
                    strMsg = "A valid priority must be selected for this entry."
                    ctlError = cboPriority
                End If
            End If


            'If we got to here, everything checked out.
            If (strMsg = "") And (MsgShown = False) Then
                IsValid = True
            Else
                If MsgShown = False Then
                    'If a Conflict was already shown to the user, a Msg box is not needed
                    MsgShown = True
                    Me.Cursor = Cursors.Default
                    MsgBox(strMsg, MsgBoxStyle.Exclamation, "Invalid Data")
                End If

                ' Only the first failing check set ctlError.
                If Not (ctlError Is Nothing) Then
                    If ctlError.Enabled = True Then ctlError.Focus()
                End If
            End If

            Return IsValid

        Catch ex As Exception
            ' Returns the current IsValid, which is False unless every check had already passed.
            ErrorLog.WriteException(ex)
            Return IsValid
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

#End Region

End Class
