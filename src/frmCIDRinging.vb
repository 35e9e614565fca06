Option Strict Off
Option Explicit On

Imports VIP102Tool.DataItems

''' <summary>
''' Each row in lvCodes stands for one From Min/From Max range across all devices. Its Destination
''' reads Conflict when the devices disagree, and the lower panel then lists each device's value so
''' one can be chosen.
''' </summary>
Public Class frmCIDRinging
	Inherits System.Windows.Forms.Form
	
	'This class is used to present CID ringing entries to the user and
	'allow him to add, remove or modify the resident database entries.
    Private Const FromMinCol As Integer = 0
    Private Const FromMaxCol As Integer = 1
    Private Const DestCol As Integer = 2
    Private Const BoxConfCol As Integer = 0
    Private Const DestConfCol As Integer = 1
    Private Const ConflictStr As String = "Conflict"
    Dim BoxNames As Hashtable
    Dim NormalHeight As Integer
    Dim ConflictsHeight As Integer
    ''' <summary>
    ''' Starts True so SelectedIndexChanged events raised while InitializeComponent builds the lists
    ''' are ignored. The constructor clears it afterwards.
    ''' </summary>
    Dim IgnoreClicks As Boolean = True
    Dim MainNeedsRefresh As Boolean
    Dim CodeListSorter As clsListViewSorter
    Dim ConfListSorter As clsListViewSorter
	
	Private Sub frmCIDRinging_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Icon = frmMaine.DefInstance.Icon
            CenterScreen(Me)
            MainNeedsRefresh = False
            CodeListSorter = New clsListViewSorter
            ConfListSorter = New clsListViewSorter
            ' Must be read before SetConflictState(False) shrinks the form. The designer height is
            ' the expanded layout that shows the conflict list.
            ConflictsHeight = Me.Height
            ' Example with the designer sizes: 160 + 6.5 * 20 = 290, truncated to an integer by
            ' Fix.
            NormalHeight = CInt(Fix(CDec(lvCodes.Height + (6.5 * txtFromMin.Height))))

            '-----------------  CID Ringing settings  ---------------------------------------------
            'Start by only showing the primary code list and hiding the conflict list.
            SetConflictState(False)

            'Change the textbox maxlength to match the configured code length
            txtDest.MaxLength = CURRENT_CODE_LENGTH

            'Get all the base information
            dbAccess.GetAllBoxNames(BoxNames)
            ' BoxNames is filled before any row can be selected, since the selection handler reads
            ' it.
            LoadData()

            ' Nothing is selected after loading, so this clears the fields, disables Update and
            ' Delete and keeps the conflict panel hidden.
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            'Ready to start responding to item clicks now
            IgnoreClicks = False
        End Try
    End Sub

    '*********************************************************************************************
    '   Purpose : Handles the close event for the form and refreshes the main display if
    '             needed.
    '*********************************************************************************************
    Private Sub frmCIDRinging_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Set by any successful add, update or delete, so the main display is reloaded only
            ' when something changed.
            If (MainNeedsRefresh) Then
                Me.Cursor = Cursors.WaitCursor
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		'This event terminates this form and makes the previous form active
		
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		'This event attempts to add the new DB code specified in all of the
		'available devices.
        Dim Code As dbCIDRinging
        Dim FromMin As String
        Dim FromMax As String
        Dim Dest As String
        Dim MsgShown As Boolean
        Dim ErrMsg As String
        Dim Success As Boolean

        Try
            'Verify the input for the code to add
            FromMin = Trim(txtFromMin.Text)
            FromMax = Trim(txtFromMax.Text)
            ' Nothing happens, not even a message, when both range fields are blank.
            If (Len(FromMin) > 0 Or Len(FromMax) > 0) Then
                If (VerifyData(MsgShown)) Then
                    Me.Cursor = Cursors.WaitCursor

                    '-----------------  Attempt to add the new code  -----------------------------------
                    FromMin = txtFromMin.Text
                    ' VerifyData has written trimmed text back to the boxes, so these values are
                    ' trimmed.
                    FromMax = txtFromMax.Text
                    Dest = txtDest.Text
                    Code = New dbCIDRinging()
                    Code.FromMin = FromMin
                    Code.FromMax = FromMax
                    Code.Destination = Dest
                    ' Empty original range values are passed here. cmdUpdate passes the selected
                    ' row's range instead.
                    Success = dbAccess.AddEditCIDRinging(Code, "", "")

                    '-----------------  Clear out information for the next entry  ----------------------
                    'And add the new entry to the list if the add was successful.
                    If (Success) Then
                        MainNeedsRefresh = True
                        AddListItem(FromMin, FromMax, Dest)
                        SetFormCaption()
                        ' Clearing the selection raises SelectedIndexChanged only if a row was
                        ' selected, so the fields are also cleared explicitly below.
                        lvCodes.SelectedItems.Clear()
                        txtFromMin.Text = ""
                        txtFromMax.Text = ""
                        txtDest.Text = ""
                    End If
                End If

                '-----------------  Display an error is the add attempt failed  --------------------
                If (Not Success And Not MsgShown) Then
                    ' Reached only when no message was shown yet. A failed check has already
                    ' reported itself through VerifyData.
                    Me.Cursor = Cursors.Default
                    ErrMsg = "The entry could not be added to all the available devices at this time."
                    MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
	
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		'Delete the selected DB code from it's current position.
		
        Dim Item As ListViewItem
        Dim FromMin As String
        Dim FromMax As String
        Dim MacList As ArrayList
        Dim MsgStr As String
        Dim Ans As Integer
        Dim Success As Boolean

        Try
            If (lvCodes.SelectedItems.Count > 0) Then
                Item = lvCodes.SelectedItems(0)
                FromMin = Item.Text
                ' FromMinCol + 1 is the From Max column, the same index as FromMaxCol.
                FromMax = Item.SubItems(FromMinCol + 1).Text

                MsgStr = "Delete the selected CID Ringing entry from the system?"
                Ans = MsgBox(MsgStr, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Delete Entry")
                If (Ans = MsgBoxResult.Yes) Then
                    Me.Cursor = Cursors.WaitCursor
                    lvCodes.BeginUpdate()

                    ' The device list is read before the delete because it is looked up by range,
                    ' and the entries are gone afterwards. AndAlso means nothing is deleted when
                    ' the lookup fails. The devices found are then flagged as needing an update.
                    If (dbAccess.GetAllCIDRingingMacs(FromMin, FromMax, MacList) AndAlso _
                            dbAccess.DeleteCIDRingingEntries(FromMin, FromMax)) Then
                        Success = True
                        MainNeedsRefresh = True
                        dbAccess.SetBoxesUpdateRequired(True, MacList)
                        lvCodes.Items.Remove(Item)
                        ' -2 is the ListView value that auto-sizes the column. It is reapplied
                        ' whenever rows are removed.
                        lvCodes.Columns(DestCol).Width = -2
                        ' Reselecting the focused row keeps a current entry loaded in the fields.
                        ' When nothing ends up selected, the handler is called directly so the
                        ' fields are cleared and Update and Delete are disabled.
                        If (lvCodes.Items.Count > 0 AndAlso Not (lvCodes.FocusedItem Is Nothing)) Then
                            lvCodes.FocusedItem.Selected = True
                        End If

                        If (lvCodes.SelectedItems.Count = 0) Then
                            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
                        End If
                    End If

                    lvCodes.EndUpdate()
                    SetFormCaption()
                    Me.Cursor = Cursors.Default
                    If (Not Success) Then
                        MsgStr = "The selected entry could not be properly removed at this time."
                        MsgBox(MsgStr, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' These repeat in Finally so the list is redrawn, the caption corrected and the cursor
            ' restored even when an exception is thrown.
            lvCodes.EndUpdate()
            SetFormCaption()
            Me.Cursor = Cursors.Default
        End Try
    End Sub
	
	Private Sub cmdDeleteAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteAll.Click
		'Delete ALL of the codes from the class table after verifying that
		'the user really wants to delete ALL of the currently listed codes.
		
        Dim MacList As ArrayList
        Dim ErrMsg As String
        Dim Ans As Integer
        Dim Success As Boolean

        Try
            If (lvCodes.Items.Count > 0) Then
                ErrMsg = "Delete all CID Ringing entries from the system?"
                ' DefaultButton2 makes No the default answer, so pressing Enter does not remove
                ' every entry.
                Ans = MsgBox(ErrMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Delete All Entries")
                If (Ans = MsgBoxResult.Yes) Then
                    Me.Cursor = Cursors.WaitCursor
                    lvCodes.BeginUpdate()

                    ' Same order as a single delete, with empty From Min and From Max passed in
                    ' place of a range.
                    If (dbAccess.GetAllCIDRingingMacs("", "", MacList) AndAlso _
                            dbAccess.DeleteCIDRingingEntries("", "")) Then
                        Success = True
                        MainNeedsRefresh = True
                        dbAccess.SetBoxesUpdateRequired(True, MacList)
                        lvCodes.Items.Clear()
                        lvCodes.Columns(DestCol).Width = -2
                        ' Clearing the items leaves nothing selected. The handler is called
                        ' directly to blank the fields, disable Update and Delete and hide the
                        ' conflict panel.
                        lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
                    End If

                    lvCodes.EndUpdate()
                    SetFormCaption()
                    Me.Cursor = Cursors.Default
                    If (Not Success) Then
                        ErrMsg = "All CID ringing entries could not be properly removed at this time."
                        MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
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

	Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
		'This event updates the current code with the destination code from the
		'selected conflict item.

        Try
            If (lvConflicts.SelectedItems.Count > 0) Then
                txtFromMin.Text = lvCodes.SelectedItems(0).Text
                txtFromMax.Text = lvCodes.SelectedItems(0).SubItems(FromMaxCol).Text
                ' The range is copied unchanged from the selected code row. VerifyData then sees
                ' it equal to the original range and skips the range-in-use check, so only the
                ' destination changes.
                txtDest.Text = lvConflicts.SelectedItems(0).SubItems(DestConfCol).Text
                cmdUpdate_Click(cmdUpdate, New System.EventArgs())
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
	
	Private Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click
		'Handles attempts to update the current DB code item
		
        Dim Code As dbCIDRinging
        Dim ListItem As ListViewItem
        Dim OrigFromMin As String
        Dim OrigFromMax As String
        Dim FromMin As String
        Dim FromMax As String
        Dim Dest As String
        Dim MsgShown As Boolean
        Dim ErrMsg As String
        Dim Success As Boolean

        Try
            If (lvCodes.SelectedItems.Count > 0) Then
                ListItem = lvCodes.SelectedItems(0)
                OrigFromMin = ListItem.Text
                OrigFromMax = ListItem.SubItems(FromMaxCol).Text

                ' Passing the original range lets an unchanged range through. Only a changed range
                ' is checked against the ranges already in use.
                If (VerifyData(MsgShown, OrigFromMin, OrigFromMax)) Then
                    Me.Cursor = Cursors.WaitCursor

                    '--------------------  Perform the update  ---------------------------------
                    FromMin = txtFromMin.Text
                    FromMax = txtFromMax.Text
                    Dest = txtDest.Text
                    Code = New dbCIDRinging()
                    Code.FromMin = FromMin
                    Code.FromMax = FromMax
                    Code.Destination = Dest
                    ' The original range tells the data layer which stored entry to replace when
                    ' the range itself was edited.
                    Success = dbAccess.AddEditCIDRinging(Code, OrigFromMin, OrigFromMax)

                    '-------------------- Update the display if needed -------------------------
                    If (Success) Then
                        MainNeedsRefresh = True
                        ListItem.Text = FromMin
                        ListItem.SubItems(FromMaxCol).Text = FromMax
                        ListItem.SubItems(DestCol).Text = Dest
                        ' Clears the red colour set on conflicting rows, since the row now holds a
                        ' single destination.
                        ListItem.SubItems(FromMinCol).ForeColor = SystemColors.WindowText
                        ListItem.SubItems(FromMaxCol).ForeColor = SystemColors.WindowText
                        ListItem.SubItems(DestCol).ForeColor = SystemColors.WindowText
                        ' The range may have changed, so the row is sorted back into place.
                        lvCodes.Sort()
                        lvCodes.SelectedItems.Clear()
                    End If
                End If

                '-------------------- Display an error is the update of the entry failed --------
                If (Not Success And Not MsgShown) Then
                    MsgShown = True
                    Me.Cursor = Cursors.Default
                    ErrMsg = "The CID Ringing entry could not be completely updated at this time."
                    MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
                End If

                ' When a message was shown, the selection is kept so the user can correct the
                ' fields.
                If (Not MsgShown) Then
                    lvCodes.SelectedItems.Clear()
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
	
	''' <summary>
	''' IgnoreClicks is raised while sorting so selection events from reordering do not reload the
	''' fields or query for conflicts.
	''' </summary>
	Private Sub lvCodes_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick
        '******************************************************************************************
		'This event is generated when the user clicks on a code list view column header.
        '******************************************************************************************

        Try
            'Don't do anything else special until after the second click event.
            IgnoreClicks = True

            'Handle columns as specified above
            CodeListSorter.SortOnColumnClick(lvCodes, eventArgs.Column)
            IgnoreClicks = False
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	Private Sub lvCodes_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvCodes.DoubleClick
        '******************************************************************************************
		'This event is generated When the user double clicks on a particular item in the
		'list view.
        '******************************************************************************************

        Try
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
	
	Private Sub lvCodes_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lvCodes.KeyDown
		'This event handles the delete key without disabling it for other uses

		Dim KeyCode As Integer = eventArgs.KeyCode
		
        Try
            ' 46 is the Keys.Delete value. It goes through cmdDelete_Click so the user is still
            ' asked to confirm.
            If (KeyCode = 46 AndAlso lvCodes.SelectedItems.Count > 0) Then cmdDelete_Click(lvCodes, New System.EventArgs())
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
	
	Private Sub lvCodes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvCodes.SelectedIndexChanged
		'This event handles and adjusts the display for when a user selects an item
		'from the listview items collection.
		
		Dim Conflicts As Hashtable
		Dim Item As ListViewItem
		Dim ConfItem As ListViewItem
		Dim MacEnum As IDictionaryEnumerator
		Dim Code As dbCIDRinging
		Dim MacNum As String
		Dim FromMin As String
		Dim FromMax As String
		Dim Dest As String
		Dim BoxName As String
		Dim HasConflicts As Boolean

        Try
            If (Not IgnoreClicks) Then
                '------------------ Remove any existing conflict entries ----------------------------
                lvConflicts.BeginUpdate()
                ' The sorter is removed so items are not sorted one by one as they are added. The
                ' list is sorted once after loading.
                lvConflicts.ListViewItemSorter = Nothing
                lvConflicts.Items.Clear()

                If (lvCodes.SelectedItems.Count = 0) Then
                    '------------------ Nothing is selected at this time ---------------------
                    txtFromMin.Text = ""
                    txtFromMax.Text = ""
                    txtDest.Text = ""
                    cmdUpdate.Enabled = False
                    cmdDelete.Enabled = False
                Else
                    '------------------ Show the selected item first ------------------------
                    Item = lvCodes.SelectedItems(0)
                    FromMin = Item.Text
                    FromMax = Item.SubItems(FromMaxCol).Text
                    cmdUpdate.Enabled = True
                    cmdDelete.Enabled = True

                    'Show the selected list item being displayed
                    txtFromMin.Text = FromMin
                    txtFromMax.Text = FromMax
                    ' The Conflict marker is not a destination. The field is left blank so a value
                    ' must be typed or picked from the conflict list before saving.
                    If (Item.SubItems(DestCol).Text = ConflictStr) Then
                        txtDest.Text = ""
                    Else
                        txtDest.Text = Item.SubItems(DestCol).Text
                    End If

                    '--------------- Get all items that share the same DB code ------------------
                    If (dbAccess.GetCIDRingingByRange(Conflicts, FromMin, FromMax) AndAlso Conflicts.Count > 0) Then
                        Dest = ""
                        MacEnum = Conflicts.GetEnumerator()
                        While MacEnum.MoveNext()
                            Code = CType(MacEnum.Value, dbCIDRinging)
                            MacNum = Code.MacNum
                            ' Comparing each destination only with the previous one is enough. If
                            ' the devices do not all agree, some consecutive pair differs,
                            ' whatever order the Hashtable enumerates in. A single device, or
                            ' several with the same destination, fills the list but leaves the
                            ' conflict panel hidden.
                            If (Len(Dest) > 0 And Dest <> Code.Destination) Then
                                'We have a real conflict - not just a conflict with the selected item
                                HasConflicts = True
                            End If
                            Dest = Code.Destination

                            '------------------ Get the box name and add it to the listing -----
                            BoxName = ""
                            If (BoxNames.Contains(MacNum)) Then
                                BoxName = BoxNames(MacNum)
                            End If
                            ' A device with no entry in BoxNames, or with an empty name, is listed
                            ' by its MAC number.
                            If (BoxName = "") Then BoxName = MacNum
                            ConfItem = New ListViewItem(BoxName)
                            ConfItem.UseItemStyleForSubItems = False
                            ConfItem.SubItems.Add(Dest)
                            lvConflicts.Items.Add(ConfItem)
                        End While

                        'Fit in the conflicts items' columns
                        lvConflicts.Columns(DestConfCol).Width = -2
                    End If
                End If

                'Sort the lists once they are both loaded.
                ConfListSorter.SortListView(lvConflicts)
                ' HasConflicts stays False when nothing is selected or the lookup fails, so the
                ' form drops back to the normal height.
                SetConflictState(HasConflicts)
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            lvConflicts.EndUpdate()
        End Try

    End Sub
	
	Private Sub lvConflicts_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick
		'This event is generated when the user clicks on a conflicts list view column header.
		
        Try
            ConfListSorter.SortOnColumnClick(lvConflicts, eventArgs.Column)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
	
	Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDest.KeyPress
		'This event constrains entries in child textboxes to numeric keys only
		Dim KeyAscii As Integer
		
        Try
            KeyAscii = Asc(eventArgs.KeyChar)
            ' A KeyAscii of 0 afterwards marks the key as rejected. Only txtDest is filtered; the
            ' range boxes need dashes and are checked in VerifyData instead.
            Allow_Digits_Only(KeyAscii)
            If (KeyAscii = 0) Then eventArgs.Handled = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' On error the key is dropped rather than passed through.
            eventArgs.Handled = True
        End Try
    End Sub
	
    Private Function AddListItem(ByVal FromMin As String, ByVal FromMax As String, ByVal Destination As String) As Boolean
        '*****************************************************************************************
        'This function adds the CID Ringing data specified into the List data set.
        '*****************************************************************************************
        Dim Item As ListViewItem

        Try
            Item = New ListViewItem(FromMin)
            ' Lets each sub-item keep its own ForeColor, which the red Conflict cell set in
            ' LoadData relies on.
            Item.UseItemStyleForSubItems = False
            Item.SubItems.Add(FromMax)
            Item.SubItems.Add(Destination)
            lvCodes.Items.Add(Item)
            AddListItem = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddListItem = False
        End Try

    End Function
	
    Private Function GetItemFromList(ByVal FromMin As String, ByVal FromMax As String) As ListViewItem
        '*****************************************************************************************
        'This function will get the ListView item containing the range input or will return
        'a null value if no item was found.
        '*****************************************************************************************
        Dim Item As ListViewItem
        Dim FoundItem As ListViewItem

        Try
            FoundItem = Nothing

            For Each Item In lvCodes.Items
                ' The match is on the exact From Min and From Max text, so a range written
                ' differently becomes a separate row.
                If (Item.Text = FromMin And Item.SubItems(FromMaxCol).Text = FromMax) Then
                    FoundItem = Item
                    Exit For
                End If
            Next

            Return FoundItem
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return FoundItem
        End Try
    End Function
	
    Private Function LoadData() As Boolean
        Dim Codes() As dbCIDRinging
        Dim FromMin As String
        Dim FromMax As String
        Dim Dest As String
        Dim Index As Integer
        Dim CodeCount As Integer
        Dim CmdAvail As Boolean
        Dim PrevIgnoreClicks As Boolean
        Dim DBItem As ListViewItem

        Try
            ' The previous value is restored in Finally instead of forcing False, so a caller that
            ' had already suppressed clicks keeps them suppressed.
            PrevIgnoreClicks = IgnoreClicks
            IgnoreClicks = True
            CmdAvail = False

            '------------------ Get the data to load ---------------------------------------------
            lvCodes.BeginUpdate()
            lvCodes.ListViewItemSorter = Nothing
            lvCodes.Items.Clear()
            lvCodes.Columns(DestCol).Width = -2

            ' The database holds one record per device per range. Records with the same range are
            ' merged into one list item below.
            If (dbAccess.GetAllCIDRinging(Codes, CodeCount, True)) Then
                If (CodeCount > 0) Then
                    '----------------- Only unique Ringing entries are loaded ----------------------
                    'The Min and Max range must both be unique but the destination must match or we
                    'have a conflict.
                    For Index = 0 To CodeCount - 1
                        FromMin = Codes(Index).FromMin
                        FromMax = Codes(Index).FromMax
                        Dest = Codes(Index).Destination
                        DBItem = Nothing
                        DBItem = GetItemFromList(FromMin, FromMax)
                        If (DBItem Is Nothing) Then
                            'Add first device/code combination
                            AddListItem(FromMin, FromMax, Dest)

                        ElseIf (Dest <> DBItem.SubItems(DestCol).Text) Then
                            'We have a conflict
                            DBItem.SubItems(DestCol).ForeColor = Color.Red
                            ' Once a row reads Conflict, every later device value differs from
                            ' that text, so the row stays marked. Example: destinations 1234,
                            ' 5678, 1234 for one range give Conflict after the second record and
                            ' keep it after the third.
                            DBItem.SubItems(DestCol).Text = ConflictStr
                        End If
                    Next Index
                End If
                ' True even when no entries exist. It is False only when the read fails.
                CmdAvail = True
            End If

            'Fit in the items' columns
            lvCodes.Columns(DestCol).Width = -2

            'Sort and display initial data for the selected item
            CodeListSorter.SortListView(lvCodes)
            LoadData = CmdAvail

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            LoadData = CmdAvail

        Finally
            lvCodes.EndUpdate()
            SetFormCaption()
            IgnoreClicks = PrevIgnoreClicks

        End Try

    End Function
	
	Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean
		'This function is used to set or reset the display state of the form to display any conflicting
		'items.
		
		Try

            If (ConflictState) Then
                'The form is being displayed in the state needed for DB conflict resolution
                lblConflicts.Visible = True
                lvConflicts.Visible = True
                cmdSelect.Visible = True
                ' ConflictsHeight and NormalHeight are set in Load before the first call here.
                Me.Height = ConflictsHeight

            Else
                'The form is being displayed in the state needed for normal DB code entry
                lblConflicts.Visible() = False
                lvConflicts.Visible() = False
                cmdSelect.Visible() = False
                Me.Height = NormalHeight
            End If
            SetConflictState = True
			
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetConflictState = False
        End Try
		
    End Function
	
    Private Sub SetFormCaption()
        '*****************************************************************************************
        'This procedure sets the caption for the form to either simply reflect the form
        'name or to also contain the number of items currently listed.
        '******************************************************************************************
        Dim Caption As String
        Dim ItemCount As Integer

        Try
            Caption = "CID Ringing"

            'Setup and show the number of entries listed
            ItemCount = lvCodes.Items.Count
            If (ItemCount > 0) Then
                If (ItemCount = 1) Then
                    Caption = Caption & " - ( 1 entry listed )"
                Else
                    ' Example: 3 rows give "CID Ringing - ( 3 entries listed )". An empty list
                    ' shows the plain name.
                    Caption = Caption & " - ( " & ItemCount & " entries listed )"
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            ' Set in Finally so the caption is always rewritten, even after an error while
            ' counting items.
            Me.Text = Caption
        End Try
    End Sub

    Private Function VerifyData(ByRef MsgShown As Boolean, _
                                Optional ByVal CurrentFromMin As String = "", _
                                Optional ByVal CurrentFromMax As String = "") As Boolean
        '*****************************************************************************************
        'This function verifies all the input data to make sure that it is within correct ranges.
        '******************************************************************************************
        Dim Cntrl As Control
        Dim DestValid As Boolean
        Dim ErrMsg As String
        Dim Dest As String
        Dim FromMinText As String
        Dim FromMaxText As String
        Dim Success As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            Success = False
            ' Reset first so a caller never sees a value left from an earlier call.
            MsgShown = False
            Cntrl = Nothing
            ErrMsg = ""

            '------------------ Verify the fields common when adding or editing ---------------------
            If (ErrMsg = "") Then
                FromMinText = Trim(txtFromMin.Text)
                ' Writing the trimmed text back matters, because cmdAdd and cmdUpdate reread the
                ' text boxes after this returns and store what they find.
                txtFromMin.Text = FromMinText
                If (Not ValidCID(FromMinText)) Then
                    ErrMsg = "The From Min entry must be of the format xxx-xxx-xxxx."
                    Cntrl = txtFromMin
                End If
            End If

            If (ErrMsg = "") Then
                FromMaxText = Trim(txtFromMax.Text)
                txtFromMax.Text = FromMaxText
                If (Not ValidCID(FromMaxText)) Then
                    ErrMsg = "The From Max entry must be of the format xxx-xxx-xxxx."
                    Cntrl = txtFromMax
                End If
            End If

            '------------------ Verify the range only when it differs from the current item ---------
            'A range that is unchanged from the current entry simply overwrites it-self.
            If (ErrMsg = "") AndAlso ((FromMinText <> CurrentFromMin) _
                    Or (FromMaxText <> CurrentFromMax)) Then
                ' For an add both current values are empty, so any valid range is checked.
                If dbAccess.CIDRingingRangeInUse(FromMinText, FromMaxText) Then
                    'The range is already in use.  Display an error
                    ErrMsg = "An entry with this range is already present.  Please enter a uniquie range."
                    Cntrl = txtFromMin
                End If
            End If

            If (ErrMsg = "") Then
                'All digits are allowed currently
                DestValid = False
                Dest = Trim(txtDest.Text)
                txtDest.Text = Dest
                ' The KeyPress filter does not see pasted text, so the digit check here is still
                ' needed. The length must equal CURRENT_CODE_LENGTH exactly, matching the
                ' MaxLength set in Load.
                If (Dest.Length = CURRENT_CODE_LENGTH) AndAlso AllDigits(Dest) Then DestValid = True
                If (Not DestValid) Then
                    ErrMsg = "A " & CURRENT_CODE_LENGTH & " digit destination is required for this entry."
                    Cntrl = txtDest
                End If
            End If

            If (ErrMsg = "") Then
                'Everything is valid.
                Success = True
            Else
                MsgShown = True
                ' The cursor is reset before the message box so a wait cursor does not stay up
                ' while the user reads it.
                Me.Cursor = Cursors.Default
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Data")
                ' Only the first failing field gets focus, since the checks stop at the first
                ' error.
                If Not (Cntrl Is Nothing) Then
                    If (Cntrl.Enabled) Then Cntrl.Focus()
                End If
            End If

            VerifyData = Success

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            VerifyData = Success
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function
End Class
