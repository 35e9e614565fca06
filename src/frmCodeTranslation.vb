Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VIP102Tool.DataItems
''' <summary>
''' Dialog for adding, changing and deleting code translation entries. Changes mark the affected
''' devices for update and refresh the main screen on close.
''' </summary>
Public Class frmCodeTranslation
    Inherits System.Windows.Forms.Form

    ' Constants for code translation listview columns
    Private Const CodeCol As Integer = 0
    Private Const DestCol As Integer = 1
    ''' <summary>
    ''' Placeholder shown in the destination column when devices disagree. Real destinations are all
    ''' digits, so they never equal it.
    ''' </summary>
    Private Const ConflictStr As String = "Conflict"

    ' Hash table containing box names and macs
    Private BoxNames As Hashtable

    ' Default form heights
    Private NormalHeight As Integer
    Private ConflictsHeight As Integer
    ' If true, this form will ignore the listview events
    Private IgnoreClicks As Boolean = True

    ' existing entries were modified or deleted
    Private MainNeedsRefresh As Boolean

    ' Listview sorting objects
    Dim CodeListSorter As clsListViewSorter
    Dim ConfListSorter As clsListViewSorter

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' IgnoreClicks starts True so list events during InitializeComponent are ignored. The
        ' selection handler uses ConfListSorter, which is only created in Load.
        IgnoreClicks = False
    End Sub

    Private Sub frmCodeTranslation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Set the form icon
            Me.Icon = frmMaine.DefInstance.Icon

            ' Center the form on the screen
            modUtility.CenterScreen(Me)

            ' Set initial variable states
            MainNeedsRefresh = False

            ' Create listview sorting object
            CodeListSorter = New clsListViewSorter
            ConfListSorter = New clsListViewSorter

            ' Save the default form heights
            ConflictsHeight = Me.Height
            ' ConflictsHeight must be read before SetConflictState(False) below shrinks the form,
            ' because it is the full designer height including the conflict panel. With the
            ' designer sizes, NormalHeight is 192 + 5 × 20 = 292, which hides the conflict
            ' controls.
            NormalHeight = Me.lvCodes.Height + (Me.txtDialCode.Height * 5)

            ' Conflicts are initially not shown
            SetConflictState(False)

            ' Setup field properties
            Me.txtDialCode.MaxLength = CURRENT_CODE_LENGTH
            Me.txtDest.MaxLength = CURRENT_CODE_LENGTH

            ' Get the boxnames hash table
            Call dbAccess.GetAllBoxNames(BoxNames)

            ' Load data into listview
            Call LoadData()
            ' Force an initial selection event
            Call lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())

        Catch excep As Exception

            ' An error has occured while attempting to load form data
            Call ErrorLog.WriteException(excep)

        Finally
            ' Events are re-enabled even if loading throws.
            Me.IgnoreClicks = False
        End Try
    End Sub

    Private Sub frmCodeTranslation_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' If code translations were modified update the main screen
            If MainNeedsRefresh Then
                Me.Cursor = Cursors.WaitCursor
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If

        Catch excep As Exception

            ' An error has occured while attempting to refresh the main screen
            Call ErrorLog.WriteException(excep)

        Finally
            ' Restore the cursor
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' Close the form
            Me.Close()

        Catch excep As Exception

            ' An error has occured while attempting to close the form
            Call ErrorLog.WriteException(excep)

        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim DialCode As String
        Dim Destination As String
        Dim Msg As String
        Dim MsgShown As Boolean
        Dim UpdateSuccess As Boolean

        Try
            ' Make sure a dial code was provided (it is the search key)
            DialCode = Trim(Me.txtDialCode.Text)

            ' An empty dial code makes Add do nothing, with no message.
            If Len(DialCode) > 0 Then

                ' Verify form data
                If VerifyData(MsgShown, "") = True Then

                    Me.Cursor = Cursors.WaitCursor

                    ' Get the data from the form
                    DialCode = Me.txtDialCode.Text
                    ' VerifyData has already written the trimmed values back into the text boxes.
                    Destination = Me.txtDest.Text

                    ' Create a new data object
                    Dim CodeData As New dbCodeTrans

                    ' Put the data in the data object
                    CodeData.DialCode = DialCode
                    CodeData.Destination = Destination

                    ' Create the record
                    UpdateSuccess = dbAccess.AddEditCodeTrans(CodeData, "")

                    If UpdateSuccess Then
                        ' Mark that the main form will need to be updated
                        MainNeedsRefresh = True
                        ' Insert the data into the listview
                        Call AddListItem(DialCode, Destination)
                        ' Update format caption
                        Call SetFormCaption()
                        ' Clear the list selection
                        Me.lvCodes.SelectedItems.Clear()
                        ' Clear form
                        Me.txtDialCode.Text = ""
                        Me.txtDest.Text = ""
                    End If
                End If

                ' MsgShown is True when VerifyData already reported the problem, so the generic
                ' message appears only for a store failure or when VerifyData threw.
                If UpdateSuccess = False And MsgShown = False Then
                    Me.Cursor = Cursors.Default
                    Msg = "The entry could not be added to all the available devices at this time."
                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                End If
            End If

        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)

        Finally

            ' Restore the cursor
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim Item As ListViewItem
        Dim CodeStr As String
        Dim Msg As String
        Dim Choice As Integer
        Dim Deleted As Boolean
        Dim UpdatedBoxes As ArrayList

        Try
            If Me.lvCodes.SelectedItems.Count > 0 Then
                Item = Me.lvCodes.SelectedItems.Item(0)
                CodeStr = Item.Text
                Msg = "Delete the selected code translation entry from the system?"
                Choice = MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete Entry")
                ' The affected devices are gathered before the entry is deleted, and they are
                ' flagged for update only after the delete succeeds. If either call fails, Deleted
                ' stays False and the error message is shown.
                If Choice = MsgBoxResult.Yes Then
                    ' Change the cursor type
                    Me.Cursor = Cursors.WaitCursor
                    ' Clear the listview update
                    Me.lvCodes.BeginUpdate()

                    ' Get a list of all macs affected by the code
                    If dbAccess.GetAllCodeTransMacs(CodeStr, UpdatedBoxes) Then
                        ' Delete the code translation entry
                        If dbAccess.DeleteCodeTransEntries(CodeStr) Then
                            Deleted = True
                            ' Mark that the main screen will need to be updated
                            MainNeedsRefresh = True
                            ' Tag all changed boxes to be updated
                            dbAccess.SetBoxesUpdateRequired(True, UpdatedBoxes)
                            ' Delete the entry from the listview
                            Me.lvCodes.Items.Remove(Item)
                            ' A width of -2 sizes the last column to fill the remaining list
                            ' width.
                            Me.lvCodes.Columns(DestCol).Width = -2

                            ' Select the next item in the list view
                            If Me.lvCodes.Items.Count > 0 Then
                                ' After removal, the focused row becomes the selection. If none is
                                ' selected, the handler is called directly so the fields are
                                ' cleared and Update and Delete are disabled.
                                If Not Me.lvCodes.FocusedItem Is Nothing Then
                                    Me.lvCodes.FocusedItem.Selected = True
                                End If
                            End If

                            ' Reset the list if an item was not selected
                            If Me.lvCodes.SelectedItems.Count = 0 Then
                                Call lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs)
                            End If

                            ' Rescan for destinations involved in conflicts
                            Call MarkCodeDestConflicts()
                        End If
                    End If
                    ' Restore the listview update
                    Me.lvCodes.EndUpdate()
                    ' Update the form caption
                    Call SetFormCaption()
                    ' Restore the cursor type
                    Me.Cursor = Cursors.Default
                    If Deleted = False Then
                        Msg = "The selected entry could not be properly removed at this time."
                        MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                    End If
                End If
            End If

        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)

        Finally
            ' Restore the listview updates
            Me.lvCodes.EndUpdate()
            ' Update the form caption
            Call SetFormCaption()
            ' Restore the cursor type
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteAll.Click
        Dim UpdatedBoxes As ArrayList
        Dim Msg As String
        Dim Choice As Integer
        Dim Deleted As Boolean

        Try
            ' Don't bother if the listview is empty
            If Me.lvCodes.Items.Count > 0 Then
                ' Prompt to make sure the user wants to delete all entries
                Msg = "Delete all code translation entries from the system?"
                ' DefaultButton2 makes No the default answer for this destructive action.
                Choice = MsgBox(Msg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Delete All Entries")
                ' The empty code string is used here for the all-entries case, matching
                ' Items.Clear on success.
                If Choice = MsgBoxResult.Yes Then

                    ' Change the cursor type
                    Me.Cursor = Cursors.WaitCursor
                    ' Clear the listview update
                    Me.lvCodes.BeginUpdate()

                    ' Get a list of all macs affected by the code
                    If dbAccess.GetAllCodeTransMacs("", UpdatedBoxes) Then
                        ' Delete all code translation entries
                        If dbAccess.DeleteCodeTransEntries("") Then
                            Deleted = True
                            ' Mark that the main screen will need to be updated
                            MainNeedsRefresh = True
                            ' Tag all changed boxes to be updated
                            dbAccess.SetBoxesUpdateRequired(True, UpdatedBoxes)
                            ' Delete all entries from the listview
                            Me.lvCodes.Items.Clear()
                            Me.lvCodes.Columns(DestCol).Width = -2

                            ' Update the code listview
                            Call lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs)
                            ' Rescan for destinations involved in conflicts
                            Call MarkCodeDestConflicts()
                        End If
                    End If
                    ' Restore the listview update
                    Me.lvCodes.EndUpdate()
                    ' Update the form caption
                    Call SetFormCaption()
                    ' Restore the cursor type
                    Me.Cursor = Cursors.Default
                    If Deleted = False Then
                        Msg = "All code translation entries could not be properly removed at this time."
                        MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                    End If
                End If
            End If

        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)

        Finally
            ' Restore the listview updates
            Me.lvCodes.EndUpdate()
            ' Update the form caption
            Call SetFormCaption()
            ' Restore the cursor type
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Try
            If Me.lvConflicts.SelectedItems.Count > 0 Then
                Me.txtDialCode.Text = Me.lvCodes.SelectedItems(0).Text
                ' DestCol is reused here because the destination is column 1 in lvConflicts too.
                ' The conflict list is only filled while a code is selected in lvCodes.
                Me.txtDest.Text = Me.lvConflicts.SelectedItems(0).SubItems(DestCol).Text
                ' Runs the normal update path, so the chosen value is validated and saved exactly
                ' as a typed one would be.
                Call cmdUpdate_Click(cmdUpdate, New System.EventArgs)
            End If

        Catch excep As Exception
            Call ErrorLog.WriteException(excep)
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim OrigCodeStr As String
        Dim CodeStr As String
        Dim DestStr As String
        Dim Item As ListViewItem
        Dim MsgShown As Boolean
        Dim Msg As String
        Dim Updated As Boolean

        Try
            If Me.lvCodes.SelectedItems.Count > 0 Then

                ' Get the original code string
                Item = Me.lvCodes.SelectedItems.Item(0)
                OrigCodeStr = Item.Text

                ' Verify form data
                If VerifyData(MsgShown, OrigCodeStr) Then

                    ' Change the cursor
                    Me.Cursor = Cursors.WaitCursor

                    ' Get the data from the form
                    CodeStr = Me.txtDialCode.Text
                    DestStr = Me.txtDest.Text

                    ' Create a new data object
                    Dim CodeData As New dbCodeTrans

                    ' Put the data in the data object
                    CodeData.DialCode = CodeStr
                    CodeData.Destination = DestStr

                    ' Update the record
                    Updated = dbAccess.AddEditCodeTrans(CodeData, OrigCodeStr)

                    If Updated Then
                        ' Mark that the main form will need to be updated
                        MainNeedsRefresh = True
                        ' Update the listview item
                        Item.Text = CodeStr
                        Item.SubItems(DestCol).Text = DestStr
                        ' Show the item as in-use
                        Item.SubItems(CodeCol).ForeColor = SystemColors.WindowText
                        ' Replaces the red colour left by a former ConflictStr row.
                        ' MarkCodeDestConflicts below may mark the row red again.
                        Item.SubItems(DestCol).ForeColor = SystemColors.WindowText
                        ' Resort the listview
                        Me.lvCodes.Sort()
                        ' Rescan for destinations involved in conflicts
                        Call MarkCodeDestConflicts()
                        ' Remove the selection
                        Me.lvCodes.SelectedItems.Clear()
                    End If
                End If

                If Updated = False And MsgShown = False Then
                    MsgShown = True
                    ' Format the error message
                    Me.Cursor = Cursors.Default
                    Msg = "The code translation entry could not be completely updated at this time."
                    ' Show the error message
                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                End If
                ' When a message was shown, the selection is kept so the user can correct the
                ' value; VerifyData has already focused the offending field.
                If MsgShown = False Then Me.lvCodes.SelectedItems.Clear()
            End If

        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)

        Finally
            ' Restore the cursor
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub lvCodes_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick
        Try
            ' Selection events raised while the rows are reordered are ignored, so the conflict
            ' list and text boxes are not rebuilt mid-sort.
            Me.IgnoreClicks = True
            ' Sort the listview on the specified column
            CodeListSorter.SortOnColumnClick(Me.lvCodes, e.Column)
            Me.IgnoreClicks = False

        Catch excep As Exception

            ' An error has occured while attempting sort the listview
            Call ErrorLog.WriteException(excep)

        End Try
    End Sub

    Private Sub lvCodes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCodes.DoubleClick
        Try
            ' Turn on the selection handler
            Call lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())

        Catch excep As Exception

            ' An error has occured while attempting to handle the selection
            Call ErrorLog.WriteException(excep)

        End Try
    End Sub

    Private Sub lvCodes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCodes.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If Me.lvCodes.SelectedItems.Count > 0 Then
                    ' Delete the select entry
                    Call cmdDelete_Click(lvCodes, New System.EventArgs)
                End If

            End If
        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)
        End Try
    End Sub

    Private Sub lvCodes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvCodes.SelectedIndexChanged
        Dim CodeData As dbCodeTrans
        Dim Found As Boolean
        Dim MacNum As String
        Dim CodeStr As String
        Dim BoxName As String
        Dim DerivedHash As Hashtable
        Dim CurrDest As String
        Dim DestItem As ListViewItem
        Dim DestEnum As IDictionaryEnumerator

        Try
            ' Skipped while IgnoreClicks is set. With nothing selected, Found stays False and the
            ' panel hides.
            If Me.IgnoreClicks = False Then

                ' Start item list update
                Me.lvConflicts.BeginUpdate()

                ' Remove the sort
                Me.lvConflicts.ListViewItemSorter = Nothing

                ' Clear the contents of the conflicts listview
                Me.lvConflicts.Items.Clear()

                ' Update the form state based on the selected codes
                If Me.lvCodes.SelectedItems.Count = 0 Then

                    ' Clear the field values
                    Me.txtDialCode.Text = ""
                    Me.txtDest.Text = ""

                    ' Disable the code buttons
                    Me.cmdUpdate.Enabled = False
                    Me.cmdDelete.Enabled = False

                Else

                    Dim DialItem As ListViewItem = Me.lvCodes.SelectedItems.Item(0)
                    ' Get the selected item
                    CodeStr = DialItem.Text

                    ' Enable the code buttons
                    Me.cmdUpdate.Enabled = True
                    Me.cmdDelete.Enabled = True

                    ' Put the data in the text fields
                    Me.txtDialCode.Text = CodeStr
                    ' A code whose devices disagree leaves the destination blank, so the user must
                    ' type or select a value before Update can pass VerifyData.
                    If DialItem.SubItems(DestCol).Text = ConflictStr Then
                        Me.txtDest.Text = ""
                    Else
                        Me.txtDest.Text = DialItem.SubItems(DestCol).Text
                    End If

                    ' Get a list of all the code destinations
                    If dbAccess.GetCodeTransByID(DerivedHash, CodeStr) Then
                        ' When no rows come back, Found stays False and the conflict panel is
                        ' hidden.
                        If DerivedHash.Count > 0 Then
                            ' Populate the boxes listview
                            CurrDest = ""
                            DestEnum = DerivedHash.GetEnumerator
                            ' Devices disagree when any destination differs from the one before it
                            ' in enumeration order. With A and B on 5551234 and C on 5559999, C
                            ' sets Found. The comparison starts only after a non-empty destination
                            ' has been seen. Hashtable order is arbitrary, which is why the rows
                            ' are sorted after the loop.
                            While DestEnum.MoveNext

                                ' Get this entry data
                                CodeData = DestEnum.Value

                                ' Extract the needed data
                                MacNum = CodeData.MacNum

                                ' See if the destination changed from the last occurence
                                If Len(CurrDest) > 0 And CurrDest <> CodeData.Destination Then
                                    Found = True
                                End If

                                ' Get the destination as it should be shown currently
                                CurrDest = CodeData.Destination

                                ' Get the box name
                                BoxName = ""
                                If Me.BoxNames.Contains(MacNum) Then
                                    BoxName = Me.BoxNames.Item(MacNum)
                                End If
                                ' A device with no stored name, or an empty one, is listed by its
                                ' MAC.
                                If BoxName = "" Then
                                    ' Use the MAC for the name
                                    BoxName = MacNum
                                End If

                                ' Create a new listview item
                                DestItem = New ListViewItem(BoxName)
                                ' Lets sub-item colours be set independently of the device name.
                                DestItem.UseItemStyleForSubItems = False
                                DestItem.SubItems.Add(CurrDest)
                                ' Add the item to the listview
                                Me.lvConflicts.Items.Add(DestItem)
                            End While
                            ' Adjust the widths of the listview columns
                            Me.lvConflicts.Columns(DestCol).Width = -2
                        End If
                    End If
                End If

                ' Sort the table
                ConfListSorter.SortListView(Me.lvConflicts)
                ' Set the state of the conflict fields
                SetConflictState(Found)

            End If

        Catch excep As Exception

            ' An error has occured while attempting update the entry
            Call ErrorLog.WriteException(excep)

        Finally
            ' End item list update
            Me.lvConflicts.EndUpdate()
        End Try
    End Sub

    Private Sub lvConflicts_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick
        Try
            ' Sort the listview on the specified column
            ConfListSorter.SortOnColumnClick(Me.lvConflicts, e.Column)

        Catch excep As Exception

            ' An error has occured while attempting sort the listview
            Call ErrorLog.WriteException(excep)

        End Try
    End Sub

    Private Sub TextBoxKeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDest.KeyPress, txtDialCode.KeyPress
        Dim KeyAscii As Integer
        Try
            ' Trim any non-digit characters
            KeyAscii = Asc(e.KeyChar)
            ' A KeyAscii of 0 after this call means the key is rejected. Pasted text does not pass
            ' through KeyPress, which is why VerifyData checks AllDigits again.
            Call Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch excep As Exception

            ' An exception has occured attempting to validate the character
            Call ErrorLog.WriteException(excep)
            ' A key that cannot be checked is swallowed.
            e.Handled = True
        End Try
    End Sub

    Private Function AddListItem(ByVal DialCode As String, ByVal Destination As String) As Boolean
        ' PURPOSE: Adds a code translation entry into the listview
        ' ENTRY:   DialCode    = The dial code of the entry
        '          Destination = The destination of the entry
        ' EXIT:    Returns true if successful

        Try
            Dim NewItem As New ListViewItem(DialCode)
            ' Without this, sub-items take the item's style and the per-column red marks would not
            ' show.
            NewItem.UseItemStyleForSubItems = False
            NewItem.SubItems.Add(Destination)
            Me.lvCodes.Items.Add(NewItem)
            AddListItem = True

        Catch excep As Exception

            ' An error has occured while attempting do add the data
            Call ErrorLog.WriteException(excep)
            AddListItem = False

        End Try
    End Function

    ''' <summary>
    ''' Returns the first row with the given dial code, or Nothing when it is absent or the search
    ''' fails. The scan is linear, so loading n rows costs about n² comparisons.
    ''' </summary>
    Private Function GetItemFromList(ByVal DialCode As String) As ListViewItem
        ' PURPOSE: Search for an item in the listview
        ' ENTRY:   DialCode = The dial code string for this entry
        ' EXIT:    Returns the ListViewItem for the specified data

        Dim TestItem As ListViewItem

        Try
            GetItemFromList = Nothing
            For Each TestItem In Me.lvCodes.Items
                If TestItem.Text = DialCode Then
                    GetItemFromList = TestItem
                    Exit For
                End If
            Next
        Catch excep As Exception
            Call ErrorLog.WriteException(excep)
        End Try
    End Function

    ''' <summary>
    ''' Returns True even when there are no entries; it returns False only if the fetch fails or
    ''' throws.
    ''' </summary>
    Private Function LoadData() As Boolean
        ' PURPOSE: to load data into the listview
        ' EXIT:    Fucntion returns TRUE if successful

        Dim ItemCount As Integer
        Dim DialCodeArr() As dbCodeTrans
        Dim Dest As String
        Dim DialCode As String
        Dim ListItem As ListViewItem
        Dim OrigUpdating As Boolean
        Dim UpdateSuccess As Boolean
        Dim Count As Integer

        Try
            Dim GetAll As Boolean = True
            ' Ignore listview events while the list is being populated
            OrigUpdating = Me.IgnoreClicks
            ' The caller's state is saved and restored, so a nested call does not re-enable events
            ' the caller had turned off.
            Me.IgnoreClicks = True
            UpdateSuccess = False

            ' Set construct to indicate that there may be a lot of items populated
            ' in the listview during initialization
            Me.lvCodes.BeginUpdate()

            ' Remove the listview sort
            Me.lvCodes.ListViewItemSorter = Nothing

            ' Remove all items from the listview before reloading
            Me.lvCodes.Items.Clear()
            Me.lvCodes.Columns(DestCol).Width = -2

            ' Get the code translation entries
            If dbAccess.GetAllCodeTrans(DialCodeArr, ItemCount, GetAll) Then
                If ItemCount > 0 Then
                    For Count = 0 To ItemCount - 1
                        ' Get the destination
                        DialCode = DialCodeArr(Count).DialCode
                        Dest = DialCodeArr(Count).Destination
                        ListItem = Nothing
                        ' Check if the code has already been added
                        ListItem = GetItemFromList(DialCode)
                        ' GetAllCodeTrans can return the same dial code more than once. The first
                        ' row's destination is shown. A later row with a different destination
                        ' replaces it with ConflictStr in red. Rows after that compare against the
                        ' placeholder and simply mark it again.
                        If ListItem Is Nothing Then
                            ' Add the destination to the listview
                            AddListItem(DialCode, Dest)
                        Else
                            ' Test for an exact match
                            If Dest <> ListItem.SubItems(DestCol).Text Then
                                ' A different destination for the same code was found
                                ListItem.SubItems(DestCol).ForeColor = Color.Red
                                ListItem.SubItems(DestCol).Text = ConflictStr
                            End If
                        End If
                    Next
                    ' Rescan for destinations involved in conflicts
                    Call MarkCodeDestConflicts()
                End If
                ' Set the flag that the update was successful
                UpdateSuccess = True
            End If

            ' Adjust the widths of the listview columns
            Me.lvCodes.Columns(DestCol).Width = -2
            ' Sort the table
            CodeListSorter.SortListView(Me.lvCodes)
            ' Return the update success status
            LoadData = UpdateSuccess

        Catch excep As Exception
            Call ErrorLog.WriteException(excep)
            LoadData = UpdateSuccess
        Finally
            ' Stop the listview update
            Me.lvCodes.EndUpdate()
            ' Update the form caption
            Call SetFormCaption()
            ' Restore the original updating construct state
            Me.IgnoreClicks = OrigUpdating
        End Try
    End Function

    Private Function MarkCodeDestConflicts() As Boolean
        ' PURPOSE: Function finds all code translation entries where the code or destination addresses
        '          are in conflict (i.e. identical).  These are marked and flagged to the user.

        Dim foundConflict As Boolean
        Dim DialCode As String
        Dim Dest As String
        Dim AllCodes As ArrayList
        Dim AllDest As ArrayList
        Dim ListItem As ListViewItem

        Try
            MarkCodeDestConflicts = True
            foundConflict = False
            ' The error is cleared first so that it disappears once conflicts are resolved, and
            ' also when the list is empty.
            ErrorProvider1.SetError(Me.lvCodes, "")

            ' Check the listview if it has any items
            If Me.lvCodes.Items.Count > 0 Then
                AllCodes = New ArrayList
                AllDest = New ArrayList

                ' Get all the existing codes and destinations
                For Each ListItem In Me.lvCodes.Items
                    DialCode = ListItem.SubItems(CodeCol).Text
                    Dest = ListItem.SubItems(DestCol).Text
                    ' ConflictStr is left out of both lists so the placeholder never matches
                    ' anything. Rows showing it are skipped below, so their red colour from
                    ' LoadData is kept.
                    If DialCode <> ConflictStr Then AllCodes.Add(DialCode)
                    If Dest <> ConflictStr Then AllDest.Add(Dest)
                Next
                ' Check each entry for conflicts
                For Each ListItem In Me.lvCodes.Items
                    DialCode = ListItem.SubItems(CodeCol).Text
                    ' See if the dialcode matches a destination
                    Dest = ListItem.SubItems(DestCol).Text
                    If DialCode <> ConflictStr Then
                        ' A dial code turns red when it equals any listed destination, and a
                        ' destination turns red when it equals any listed code. For example, rows
                        ' 100→5551234 and 5551234→5559999 mark the first row's destination and the
                        ' second row's code.
                        If AllDest.Contains(DialCode) Then
                            foundConflict = True
                            ListItem.SubItems(CodeCol).ForeColor = Color.Red
                        Else
                            ' Just reset the color for the codes so it doesn't show
                            ' as a duplicate
                            ListItem.SubItems(CodeCol).ForeColor = SystemColors.WindowText
                        End If
                    End If
                    ' See if the destination matches a dial code
                    If Dest <> ConflictStr Then
                        If AllCodes.Contains(Dest) Then
                            foundConflict = True
                            ListItem.SubItems(DestCol).ForeColor = Color.Red
                        Else
                            ' Just reset the color for the codes so it doesn't show
                            ' as a duplicate
                            ListItem.SubItems(DestCol).ForeColor = SystemColors.WindowText
                        End If
                    End If
                Next
                ' Empty the arraylists.
                AllCodes.Clear()
                AllDest.Clear()
                ' Post error message
                If foundConflict Then
                    ErrorProvider1.SetError(Me.lvCodes, "Identical dial codes and destinations are not allowed.")
                End If
            End If

        Catch excep As Exception
            Call ErrorLog.WriteException(excep)
            MarkCodeDestConflicts = False
        End Try
    End Function

    ''' <summary>
    ''' Toggles the conflict label, list and Select button, and switches between the two heights
    ''' saved at load.
    ''' </summary>
    Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean
        ' PURPOSE: Function sets up the form to show or hide
        '          the conflict controls
        ' ENTRY:   ConflictState indicates that the conflict state should be show
        ' EXIT:    Returns true if successful
        Try
            If ConflictState Then

                ' Show the form fields
                Me.lblConflicts.Visible = True
                Me.lvConflicts.Visible = True
                Me.cmdSelect.Visible = True

                ' Resize the form
                Me.Height = ConflictsHeight
            Else
                ' Hide the confliict controls
                Me.lblConflicts.Visible = False
                Me.lvConflicts.Visible = False
                Me.cmdSelect.Visible = False

                ' Resize the form
                Me.Height = NormalHeight
            End If
            SetConflictState = True

        Catch excep As Exception

            ' An error has occured while attempting set the conflict state
            Call ErrorLog.WriteException(excep)
            SetConflictState = False

        End Try
    End Function

    Private Sub SetFormCaption()
        Dim Caption As String
        Dim Count As Integer
        Try

            ' Set the caption for the form
            Caption = "Code Translation"
            ' Add the number of codes listed
            Count = Me.lvCodes.Items.Count
            ' For example, 3 rows give "Code Translation - ( 3 entries listed )", and an empty
            ' list gives the bare title.
            If Count > 0 Then
                If Count = 1 Then
                    Caption &= " - ( 1 entry listed )"
                Else
                    Caption &= " - ( " & Count & " entries listed )"
                End If
            End If

        Catch excep As Exception

            ' An error has occured attempting to set the form caption
            Call ErrorLog.WriteException(excep)
        Finally
            ' Set the main form caption
            Me.Text = Caption
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure wins. The dial code must be 1 to
    ''' CURRENT_CODE_LENGTH digits with no clash, and the destination must be exactly
    ''' CURRENT_CODE_LENGTH digits and differ from the code. A code equal to a stored destination is
    ''' rejected, and so is a destination equal to a stored code. MsgShown tells the caller whether
    ''' the user already saw a message. On an exception the result is False, and MsgShown may still
    ''' be False.
    ''' </summary>
    Private Function VerifyData(ByRef MsgShown As Boolean, Optional ByVal CurrentCode As String = "") As Boolean
        ' PURPOSE: to check all data fields for validity before continuing
        ' EXIT:    Fucntion returns TRUE if all data is valid

        Dim DialCode As String
        Dim Dest As String
        Dim Msg As String
        Dim C As Control
        Dim ConfList As ArrayList
        Dim Good As Boolean
        Dim ErrDlg As frmDialCodeError
        Dim CodeItem As clsCodeItem

        Try
            ' Set the mouse cursor to an an hourglass status
            Me.Cursor = Cursors.WaitCursor

            ' To return good results, this function works with the assumption
            ' that all errors detected will be a show stopper.  An error
            ' message should be shown because once errors are detected
            ' then they HAVE to be dealt with
            VerifyData = False
            MsgShown = False
            Msg = ""

            ' Get the data fields
            DialCode = Trim(txtDialCode.Text)
            Dest = Trim(txtDest.Text)

            ' Save the trimmed text
            Me.txtDialCode.Text = DialCode
            Me.txtDest.Text = Dest

            If Msg = "" And MsgShown = False Then
                ' Dial code is required
                Good = False
                If DialCode.Length > 0 Then
                    If DialCode.Length <= CURRENT_CODE_LENGTH Then
                        If AllDigits(DialCode) Then
                            Good = True
                        End If
                    End If
                End If
                If Good = False Then
                    Msg = "A numeric dial code containing no more than " & CURRENT_CODE_LENGTH & " digits is required for this entry."
                    C = txtDialCode
                End If
            End If

            If Msg = "" And MsgShown = False Then
                ' Check on conflicts with entered dial code
                CodeItem = New clsCodeItem
                With CodeItem
                    .DialCode = DialCode
                    .CodeType = CodeTypes.TranslateCode
                    ' CurrentCode is blank when adding and is the original code when updating, so
                    ' an edited entry does not conflict with itself.
                    .CurrentCode = CurrentCode
                End With
                If dbAccess.GetDialCodeConflicts(ConfList, CodeItem) = False Then
                    Msg = "The validity of the entered dial code could not be determined."
                    C = txtDialCode
                ElseIf ConfList.Count > 0 Then
                    ErrDlg = New frmDialCodeError
                    With ErrDlg
                        ' Conflict with selected feature has been reached
                        .CodeErrorType = frmDialCodeError.CodeErrorTypes.ConflictEntered
                        ' Pass conflict data to error dialog
                        .EnteredCode = DialCode
                        .CodesToList = ConfList
                        ' Show dialog
                        .ShowDialog()
                        .Dispose()
                    End With
                    ErrDlg = Nothing
                    ' The conflict dialog counts as the message, so no MsgBox follows.
                    MsgShown = True
                    C = txtDialCode
                End If
            End If

            If Msg = "" And MsgShown = False Then
                ' Code translation entry is required
                Good = False
                ' The destination needs exactly CURRENT_CODE_LENGTH digits, while the dial code
                ' may be shorter. A destination one digit short fails even though the same string
                ' would pass as a dial code.
                If Dest.Length = CURRENT_CODE_LENGTH Then
                    If AllDigits(Dest) Then
                        Good = True
                    End If
                End If
                If Good = False Then
                    Msg = "A " & CURRENT_CODE_LENGTH & " digit destination is required for this entry."
                    C = txtDest
                ElseIf Dest = txtDialCode.Text Then
                    ' txtDialCode already holds the trimmed code, so this compares trimmed values.
                    Msg = "The destination cannot be identical to the dial code."
                    C = txtDest
                End If
            End If

            If Msg = "" And MsgShown = False Then
                ' Check if the dial code matches an existing destination
                If dbAccess.TransDestInUse(DialCode) Then
                    Msg = "The dial code may not be identical to an existing destination."
                    C = txtDialCode
                End If
            End If

            If Msg = "" And MsgShown = False Then
                ' Check if the destination matches an existing code
                If dbAccess.TransCodeInUse(Dest) Then
                    Msg = "The destination may not be identical to an existing dial code."
                    C = txtDest
                End If
            End If

            If Msg = "" And MsgShown = False Then
                ' No errors detected
                VerifyData = True
            Else
                ' Show the error message if it wasn't already
                If MsgShown = False Then
                    MsgShown = True
                    ' Format the error message
                    Me.Cursor = Cursors.Default
                    ' Show the error message
                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Invalid Data")
                End If

                ' Set the focus
                If Not C Is Nothing Then
                    ' Focus is only moved to an enabled control.
                    If C.Enabled Then C.Focus()
                End If
            End If

        Catch excep As Exception
            Call ErrorLog.WriteException(excep)
        Finally
            ' Restore the cursor to its default state
            Me.Cursor = Cursors.Default
        End Try
    End Function

End Class
