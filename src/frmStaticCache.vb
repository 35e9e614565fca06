Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Phone book editor. lvCodes mirrors the stored static entries, and the conflict panel lists
''' device-reported values for the selected code.
''' </summary>
Public Class frmStaticCache
	Inherits System.Windows.Forms.Form
	
	'************************************************************************************************
	'*** PRIVATE VARIABLE DECLARATIONS
	'************************************************************************************************
	
	'List view column indexes
	Const CodeCol As Integer = 0
	''' <summary>
	''' Index 4 (DevValCol) has no column header in either list view. It carries the numeric device
	''' type on each item without showing it, and selection code reads the type back from there
	''' instead of from the description.
	''' </summary>
	Const IPCol As Integer = 1
	Const ChannelCol As Integer = 2
	Const DevDescCol As Integer = 3
	Const DevValCol As Integer = 4
	
	'Hashtable to hold all available device names
	Private BoxNames As Hashtable
	
	'Form heights, for resizing during load and when conflict state changes
	Private NormalHeight, ConflictsHeight As Integer
	
	'Flag to keep click event subs from executing arbitrarily
	Private IgnoreClicks As Boolean = True
	
	'Classes to do sorting for given list views
	Private CodeListSorter As clsListViewSorter
	Private ConfListSorter As clsListViewSorter
	
	'Flag to track if main form info was changed so it knows when to refresh upon closing
	Private MainNeedsRefresh As Boolean
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		' IgnoreClicks starts True so events raised while InitializeComponent builds the controls
		' are ignored.
		IgnoreClicks = False
	End Sub
	
	Private Sub frmStaticCache_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim LoadOK As Boolean
        Dim DevTypes() As DataItems.dbDevType
        Dim DevTypeCount As Integer
        Dim I As Integer
        Dim MinChan As Integer
        Dim ChanMaxUsed As Integer
        Dim MaxNumChans As Integer

        Try
            'Set the form icon
            Me.Icon = frmMaine.DefInstance.Icon

            'Center form
            modUtility.CenterScreen(Me)

            'Init form flags and settings
            Me.MainNeedsRefresh = False

            CodeListSorter = New clsListViewSorter
            ConfListSorter = New clsListViewSorter
            ConflictsHeight = Me.Height
            ' NormalHeight is derived from control sizes, not from the form height. With the
            ' designer sizes (lvCodes 160, txtDialCode 20) it is 160 + 6.5 * 20 = 290 pixels,
            ' truncated by Fix. ConflictsHeight must be read before SetConflictState(False)
            ' shrinks the form, or both heights would end up the same.
            NormalHeight = CInt(Fix(CDec(lvCodes.Height + 6.5 * txtDialCode.Height)))
            SetConflictState(False)

            'Set max length of the dial code box
            txtDialCode.MaxLength = modVIP102.CURRENT_CODE_LENGTH

            'Build channel options in channel drop-down
            cboChannel.Items.Clear()
            ' The channel list holds at least 4 entries, grows to GetMaxNumChannels, and grows
            ' further if a stored entry uses a higher channel. Stored channels are zero-based
            ' combo indexes, so the highest stored one plus 1 is the count needed to show it.
            ' Example: max channels 2 and highest stored index 5 gives items 1 to 6.
            MinChan = 4
            MaxNumChans = modVIP102.dbAccess.GetMaxNumChannels
            ChanMaxUsed = modVIP102.dbAccess.GetMaxStaticChannel + 1
            If MaxNumChans > MinChan Then MinChan = MaxNumChans
            If ChanMaxUsed > MinChan Then MinChan = ChanMaxUsed
            For I = 1 To MinChan
                cboChannel.Items.Add(I)
            Next I
            ' Index 0 always exists because the loop above adds at least 4 channels.
            cboChannel.SelectedIndex = 0

            'Build device type drop-down
            cboDevType.Items.Clear()
            If modVIP102.dbAccess.GetDeviceTypes(DevTypes, DevTypeCount) Then
                If DevTypeCount > 0 Then
                    For I = 0 To DevTypeCount - 1
                        LoadOK = True
                        ' Device types 7 and 8 are kept out of the drop-down. GetDevTypeDesc and
                        ' SelectDeviceType only search this drop-down, so entries with these types
                        ' show as red "Unknown" and cannot be picked through cmdSelect.
                        If DevTypes(I).DevType = DeviceTypes.DevFeatureServer Or DevTypes(I).DevType = DeviceTypes.DevAsterisk Then LoadOK = False
                        If LoadOK Then cboDevType.Items.Add(DevTypes(I))
                    Next I
                    cboDevType.SelectedIndex = 0
                End If
            End If

            'Get all box names from PrimeAT (IP address, computer name)
            modVIP102.dbAccess.GetAllBoxNames(BoxNames)

            'Load all static MAC entries
            LoadData()

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try

    End Sub

    Private Sub frmStaticCache_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            'Refresh the main form if needed
            If MainNeedsRefresh Then
                Me.Cursor = Cursors.WaitCursor
                ' The main form is only refreshed when this screen changed data.
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Try
            'Close form
            Me.Close()

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim UserCancel As Boolean
        Dim DialCode, IPAddr As String
        Dim Channel, DevType As Integer
        Dim CacheItem As DataItems.dbStaticCache
        Dim DoRefresh As Boolean
        Dim Msg As String

        Try
            DoRefresh = False

            'Make sure we have a valid code
            DialCode = Trim(txtDialCode.Text)
            ' An empty code exits with no message at all. Any other invalid code is reported by
            ' VerifyData.
            If Len(DialCode) <= 0 Then Exit Sub

            'Make sure data is OK
            If VerifyData(UserCancel, "") Then

                'Put up wait cursor
                Me.Cursor = Cursors.WaitCursor

                'Save data to db
                DialCode = txtDialCode.Text
                ' The box is read again because VerifyData wrote the trimmed code back to it.
                IPAddr = txtIPAddr.Text
                ' The channel is saved as the zero-based index.
                Channel = cboChannel.SelectedIndex
                DevType = CType(cboDevType.SelectedItem, DataItems.dbDevType).DevType
                CacheItem = New DataItems.dbStaticCache
                CacheItem.DialCode = DialCode
                CacheItem.IPAddr = IPAddr
                CacheItem.Channel = Channel
                CacheItem.DevType = DevType
                If dbAccess.AddStaticCache(CacheItem) Then

                    'The data was saved properly
                    DoRefresh = True
                    MainNeedsRefresh = True

                    'Add it to the list view
                    AddListItem(DialCode, IPAddr, Channel, DevType, False)
                    SetFormCaption()

                    'Clear inputs
                    lvCodes.SelectedItems.Clear()
                    txtDialCode.Text = ""
                    txtIPAddr.Text = ""

                    'Set update required to the listener
                    dbAccess.SetUpdateRequiredForStaticCache()
                End If

            End If

            'Let data loss routine display message if needed
            If (Not DoRefresh) And (Not UserCancel) Then
                'Remove wait cursor if still present
                Me.Cursor = Cursors.Default

                Msg = "This entry could not be added to the phone book at this time."
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            'Return cursor to proper state
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim ListCount As Integer
        Dim Msg As String
        Dim MsgValue As Integer
        Dim RetVal As Boolean

        Try
            'Make sure there's a valid selection
            ListCount = lvCodes.SelectedItems.Count
            If ListCount <= 0 Then Exit Sub

            'Confirm action
            Msg = "Delete the selected phone book entry from the system?"
            ' Single delete keeps Yes as the default button. Delete All and Rebuild default to No.
            MsgValue = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Delete Entry")
            If MsgValue <> MsgBoxResult.Yes Then Exit Sub

            'Do the actual deletion
            RetVal = PerformDeleteEntries(True)

            'Warn user if there was a problem
            If (Not RetVal) Then
                Msg = "The selected entry could not be properly removed at this time."
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdDeleteAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteAll.Click
        Dim Msg As String
        Dim MsgValue As Integer
        Dim RetVal As Boolean

        Try
            'Make sure there are items to delete
            If lvCodes.Items.Count <= 0 Then Exit Sub

            'Confirm action
            Msg = "Delete all phone book entries from the system?"
            MsgValue = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Delete All Entries")
            If MsgValue <> MsgBoxResult.Yes Then Exit Sub

            'Do the deletion
            RetVal = PerformDeleteEntries(False)

            'Warn user if there was a problem
            If (Not RetVal) Then
                Msg = "All phone book entries could not be properly removed at this time."
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdRebuild_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRebuild.Click
        Dim Msg As String
        Dim MsgValue As Integer
        Dim DataRefresh As Boolean
        Dim RetVal As Boolean

        Try
            'Confirm rebuild
            Msg = "Rebuild the Phone Book from scratch using data from the currently detected devices?"
            MsgValue = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Rebuild Phone Book")
            If MsgValue <> MsgBoxResult.Yes Then Exit Sub

            'Start wait cursor
            Me.Cursor = Cursors.WaitCursor

            'Do rebuild
            RetVal = modVIP102.dbAccess.BuildStaticCache(DataRefresh, True)

            'If the data was refreshed, make sure the main form gets refreshed later
            If DataRefresh Then MainNeedsRefresh = True

            'Reload data in here
            LoadData()

            'Let user know if build failed
            If (Not RetVal) Then

                'Return cursor if still present
                Me.Cursor = Cursors.Default

                Msg = "The phone book could not be completely rebuilt at this time."
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            'Return cursor to proper state
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelect.Click
        Dim GoodConflictSelection As Boolean
        Dim Channel, DevType As Integer
        Dim LI As ListViewItem

        Try
            'Get the selected item - if none, exit
            If lvConflicts.SelectedItems.Count <= 0 Then Exit Sub

            'Load the conflict values into the inputs
            GoodConflictSelection = True
            ' The dial code comes from the selected lvCodes row, not from the conflict row.
            ' Conflicts are only listed while an lvCodes row is selected.
            txtDialCode.Text = lvCodes.SelectedItems(0).Text
            LI = lvConflicts.SelectedItems(0)
            txtIPAddr.Text = LI.SubItems(1).Text
            ' The conflict list shows channels one-based. Example: "3" becomes index 2.
            ' Non-numeric text gives -1 and is rejected.
            Channel = (Val(LI.SubItems(2).Text)) - 1
            If cboChannel.Items.Count > 0 Then
                If ((Channel >= 0) And (Channel < cboChannel.Items.Count)) Then
                    cboChannel.SelectedIndex = Channel
                Else
                    GoodConflictSelection = False
                End If
            End If
            ' The numeric type comes from the hidden column, not from the description text.
            DevType = Val(LI.SubItems(4).Text)
            If (Not SelectDeviceType(DevType)) Then GoodConflictSelection = False


            'Do an update if selection valid, or display a message otherwise
            If GoodConflictSelection Then
                ' The normal update path runs, so the chosen values are verified and
                ' conflict-checked again.
                cmdUpdate_Click(cmdUpdate, New System.EventArgs())
            Else
                MsgBox("The selected entry cannot be used to resolve the conflicts.", MsgBoxStyle.Exclamation, "Invalid Data")
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdate.Click
        Dim DataRefresh, NameErrorOnly As Boolean
        Dim Index, DevType As Integer
        Dim OldCode, NewCode, IPAddr As String
        Dim LI As ListViewItem
        Dim UserCanceled As Boolean

        Try
            'Make sure there's an item selected
            If lvCodes.SelectedItems.Count <= 0 Then Exit Sub

            'Init flags
            NameErrorOnly = False

            'Get original, conflicting dial code - then get current dial code and verify 
            'that the data is OK to save
            LI = lvCodes.SelectedItems(0)
            ' OldCode is the code stored for this row. It goes to VerifyData and ModifyStaticCache
            ' so the stored entry can be matched even after the code box was edited.
            OldCode = LI.Text
            If (Not VerifyData(UserCanceled, OldCode)) Then

                'This will still go forward - but instead of trying to save ALL data,
                'we'll reset the selected index of the hub since at least that part
                'did not have any veriable issues
                NameErrorOnly = True

            Else

                'Put up wait cursor
                Me.Cursor = Cursors.WaitCursor

                'Get list item objects into closer variables
                NewCode = txtDialCode.Text
                IPAddr = txtIPAddr.Text
                ' The channel is saved as the zero-based combo index. The list shows Index + 1.
                Index = cboChannel.SelectedIndex
                DevType = CType(cboDevType.SelectedItem, DataItems.dbDevType).DevType

                'Save the item in PrimeAT - If failure, display message but keep going
                'untill main data loss check stuf at end
                If (Not modVIP102.ModifyStaticCache(NewCode, IPAddr, Index, DevType, OldCode, "", DataRefresh)) Then

                    'If we didn't get to update the codes yet, we need to force another
                    'refresh that will reload the old info into the form
                    NameErrorOnly = True
                    If DataRefresh Then
                        LoadData()
                    End If

                Else

                    'Copy data to list view item
                    LI.Text = NewCode
                    LI.SubItems(1).Text = IPAddr
                    LI.SubItems(2).Text = CStr(Index + 1)
                    LI.SubItems(3).Text = GetDevTypeDesc(DevType)
                    ' Keeps the hidden type column in step with the description for later
                    ' selection.
                    LI.SubItems(4).Text = DevType

                    'Reset color to standard text color (if needed)
                    LI.SubItems(CodeCol).ForeColor = SystemColors.WindowText
                    ' The other columns are reset too, to clear any red "Unknown" marking on the
                    ' description.
                    LI.SubItems(IPCol).ForeColor = SystemColors.WindowText
                    LI.SubItems(ChannelCol).ForeColor = SystemColors.WindowText
                    LI.SubItems(DevDescCol).ForeColor = SystemColors.WindowText

                    'Resort list - in case an item becomes out of order
                    lvCodes.Sort()

                    'Clear any selection
                    lvCodes.SelectedItems.Clear()

                End If

                'Set the refresh flag if needed
                If DataRefresh Then
                    MainNeedsRefresh = True
                End If

            End If

            'Display an error message if needed - otherwise defer to
            'data loss routine which is called from VerifyData()
            If (Not UserCanceled) And NameErrorOnly Then
                ' Setting UserCanceled here keeps the row selected after a failed save, the same
                ' as after a failed VerifyData, so the user can correct the entry. Only a
                ' successful update falls through to clear the selection.
                UserCanceled = True
                'Remove wait cursor if present
                Me.Cursor = Cursors.Default
                Dim Msg As String = "The phone book entry could not be completely updated at this time."
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

            'Make sure item is NOT selected - handle and bug which may still be there
            'related to deselection of updated items (may only occur when in "detail"
            'view style).  Selection only gets cleared at end of error/no-error paths
            'instead of them both clearing selection at beginning in case error path
            'try to re-select the item if was and updating was canceled.
            If (Not UserCanceled) Then
                ' Clearing the selection raises SelectedIndexChanged, which empties the inputs and
                ' hides the conflict controls.
                lvCodes.SelectedItems.Clear()
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            'Return cursor to proper state
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub lvCodes_ColumnClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvCodes.ColumnClick

        Try
            ' Clicks are ignored while sorting so that selection changes from the sort do not
            ' reload the conflict list.
            IgnoreClicks = True

            'Tell the sorter class to do the sort
            If eventArgs.Column = ChannelCol Then
                'Set channel column to a numeric sort
                CodeListSorter.SortOnColumnClick(lvCodes, eventArgs.Column, True)
            Else
                'Just do a normal sort for all other columns
                CodeListSorter.SortOnColumnClick(lvCodes, eventArgs.Column, False)
            End If

            'Make sure event handlers can react to the selection change now that
            'the sort is done
            IgnoreClicks = False

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lvCodes.DoubleClick

        Try
            'Handled just like a selection change
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lvCodes.KeyDown

        Try
            'Delete key removes the selected entry
            If eventArgs.KeyCode = Keys.Delete AndAlso lvCodes.SelectedItems.Count > 0 Then
                cmdDelete_Click(lvCodes, New System.EventArgs())
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvCodes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvCodes.SelectedIndexChanged
        Dim Chan, DevType As Integer
        Dim DialCode, IPAddr As String
        Dim StaticArr() As DataItems.dbStaticEntry
        Dim LI As ListViewItem
        Dim ConflictCount As Integer
        Dim DoConflicts As Boolean
        Dim I As Integer

        'Exit if set
        If IgnoreClicks Then Exit Sub

        Try

            'Lock the conflict listview since we're going to clear the list
            lvConflicts.BeginUpdate()
            ' The sorter is removed so items are not re-sorted on each insert. SortListView sorts
            ' them once afterwards.
            lvConflicts.ListViewItemSorter = Nothing
            lvConflicts.Items.Clear()

            'If no items are selected then clear all fields and disable command buttons
            If (lvCodes.SelectedItems.Count = 0) Then

                txtDialCode.Text = ""
                txtIPAddr.Text = ""
                cmdUpdate.Enabled = False
                cmdDelete.Enabled = False

            Else

                'Get a pointer to the correct list view item
                LI = lvCodes.SelectedItems(0)

                'Enable command buttons
                cmdUpdate.Enabled = True
                cmdDelete.Enabled = True

                'Get the data from the list view object
                DialCode = LI.Text
                IPAddr = LI.SubItems(IPCol).Text
                ' The channel text is one-based. An out-of-range or non-numeric value leaves the
                ' channel combo unchanged.
                Chan = (Val(LI.SubItems(ChannelCol).Text)) - 1
                DevType = Val(LI.SubItems(DevValCol).Text)

                'Place data into current entry info and select list box items
                txtDialCode.Text = DialCode
                txtIPAddr.Text = IPAddr
                'Put cursor in correct channel location
                If cboChannel.Items.Count > 0 Then
                    If ((Chan >= 0) And (Chan < cboChannel.Items.Count)) Then
                        cboChannel.SelectedIndex = Chan
                    End If
                End If
                'Select correct device type
                SelectDeviceType(DevType)

                'Get devices for added device that also have this code
                If dbAccess.GetStaticEntryByID(StaticArr, ConflictCount, DialCode) Then

                    If ConflictCount > 0 Then

                        'Mark so we'll show the conflicts control
                        DoConflicts = True

                        'Add the values from the user-added entry as a conflict item
                        AddConflictListItem("", IPAddr, Chan, DevType, True)

                        'Add all conflict values
                        For I = 0 To ConflictCount - 1
                            AddConflictListItem(StaticArr(I).MacNum, StaticArr(I).IPAddr, StaticArr(I).Channel, StaticArr(I).DevType, False)
                        Next I

                        'Make sure descriptions are not cut off
                        lvConflicts.Columns(DevDescCol).Width = -2

                    End If
                End If

            End If

            'Sort out listview item
            ConfListSorter.SortListView(lvConflicts)

            'Get into the appropriate conflict state
            SetConflictState(DoConflicts)

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            'Unlock list box here
            lvConflicts.EndUpdate()
        End Try
    End Sub

    Private Sub lvConflicts_ColumnClick(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick

        Try

            'Tell the sorter class to do the sort
            If eventArgs.Column = ChannelCol Then
                'Set channel column to a numeric sort
                ConfListSorter.SortOnColumnClick(lvConflicts, eventArgs.Column, True)
            Else
                'Just do a normal sort for all other columns
                ConfListSorter.SortOnColumnClick(lvConflicts, eventArgs.Column, False)
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub


    Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDialCode.KeyPress
        Dim KeyAscii As Integer
        Try
            ' A KeyAscii of 0 after Allow_Digits_Only marks a rejected key, which is then dropped.
            ' A key is also dropped if an error occurs.
            KeyAscii = Asc(eventArgs.KeyChar)
            Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            eventArgs.Handled = True
        End Try
    End Sub

    Private Function AddListItem(ByVal DialCode As String, ByVal IPAddr As String, ByVal Channel As Integer, ByVal DevType As Integer, ByVal HasConflicts As Boolean) As Boolean
        Dim DevTypeDesc As String
        Dim LI As ListViewItem

        Try
            'Add the item to the list view
            DevTypeDesc = GetDevTypeDesc(DevType)
            LI = New ListViewItem(DialCode)
            ' Without this, sub-items take the item's style and the per-column red and blue
            ' ForeColor settings would not show.
            LI.UseItemStyleForSubItems = False
            LI.SubItems.Add(IPAddr)
            ' The channel is stored as a zero-based combo index and displayed one-based. Example:
            ' index 0 is shown as "1".
            LI.SubItems.Add(CStr(Channel + 1))
            LI.SubItems.Add(DevTypeDesc)
            LI.SubItems.Add(DevType)
            ' A red dial code marks an entry that devices report conflicting values for. A
            ' successful update resets it.
            If HasConflicts Then LI.SubItems(CodeCol).ForeColor = Color.Red    'Mark so a "conflict" can be reported
            ' An empty description means the type is not in cboDevType. The text becomes
            ' "Unknown", while DevValCol still holds the number.
            If DevTypeDesc = "" Then
                'Mark so an unknown devtype can be set and resolved
                LI.SubItems(DevDescCol).ForeColor = Color.Red
                LI.SubItems(DevDescCol).Text = "Unknown"
            End If
            lvCodes.Items.Add(LI)

            'If we made it here, it was a success
            AddListItem = True

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            AddListItem = False
        End Try
    End Function

    Private Function AddConflictListItem(ByVal MacNum As String, ByVal IPAddr As String, ByVal Channel As Integer, ByVal DevType As Integer, ByVal IsCurrent As Boolean) As Boolean
        Dim DevTypeDesc, MacDesc As String
        Dim LI As ListViewItem

        Try
            'Add the item to the list view
            If IsCurrent Then
                MacDesc = " CURRENT VALUES"
            Else
                MacDesc = ""
                ' Device rows are labelled by the name in BoxNames when present, falling back to
                ' the raw MacNum.
                If BoxNames.Contains(MacNum) Then MacDesc = BoxNames(MacNum)
                If MacDesc = "" Then MacDesc = MacNum
            End If
            DevTypeDesc = GetDevTypeDesc(DevType)
            LI = New ListViewItem(MacDesc)
            LI.UseItemStyleForSubItems = False
            LI.SubItems.Add(IPAddr)
            LI.SubItems.Add(CStr(Channel + 1))
            LI.SubItems.Add(DevTypeDesc)
            LI.SubItems.Add(DevType)
            ' The row with the user-entered values is marked in blue in the Device column.
            If IsCurrent Then LI.SubItems(CodeCol).ForeColor = Color.Blue
            If DevTypeDesc = "" Then
                'Mark so an unknown devtype can be set and resolved
                LI.SubItems(DevDescCol).ForeColor = Color.Red
                LI.SubItems(DevDescCol).Text = "Unknown"
            End If
            lvConflicts.Items.Add(LI)

            'If we made it here, it was a success
            AddConflictListItem = True

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            AddConflictListItem = False
        End Try
    End Function

    ''' <summary>
    ''' Returns "" for any type not in cboDevType, including the filtered types 7 and 8.
    ''' </summary>
    Private Function GetDevTypeDesc(ByVal DevType As Integer) As String
        Dim I As Integer
        Dim Temp As String
        Dim DevItem As DataItems.dbDevType

        Try
            'Init return a null value
            Temp = ""

            'Look for correct device type in drop-down and return it
            If cboDevType.Items.Count > 0 Then
                For I = 0 To cboDevType.Items.Count - 1
                    DevItem = CType(cboDevType.Items(I), DataItems.dbDevType)
                    If DevItem.DevType = DevType Then
                        Temp = DevItem.Description
                        Exit For
                    End If
                Next I
            End If

            'Return the info
            GetDevTypeDesc = Temp

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            GetDevTypeDesc = ""
        End Try
    End Function

    Private Function LoadData() As Boolean
        Dim StaticArr() As DataItems.dbStaticCache
        Dim ArrSize, ArrIndex, DevType, ChanNum As Integer
        Dim DialCode, IPAddr As String
        Dim ConflictFlag, LoadOK, OldIgnoreState As Boolean

        Try
            'Throw away clicks
            OldIgnoreState = IgnoreClicks
            IgnoreClicks = True


            'Start by clearing the listview
            LoadOK = False
            lvCodes.BeginUpdate()
            ' The sorter is removed so each Add does not re-sort. The list is sorted once below.
            lvCodes.ListViewItemSorter = Nothing
            lvCodes.Items.Clear()
            lvCodes.Columns(3).Width = -2

            'Get all static cache
            If dbAccess.GetAllStaticCache(StaticArr, ArrSize) Then

                'Transfer items from array to listview
                If ArrSize > 0 Then
                    For ArrIndex = 0 To ArrSize - 1
                        DialCode = StaticArr(ArrIndex).DialCode
                        IPAddr = StaticArr(ArrIndex).IPAddr
                        ChanNum = StaticArr(ArrIndex).Channel
                        DevType = StaticArr(ArrIndex).DevType
                        If StaticArr(ArrIndex).NumConflicts > 0 Then
                            ConflictFlag = True
                        Else
                            ConflictFlag = False
                        End If
                        AddListItem(DialCode, IPAddr, ChanNum, DevType, ConflictFlag)
                    Next ArrIndex
                End If

                ' LoadOK is True even when no entries were found. It is False only when the read
                ' failed.
                LoadOK = True
            End If

            'Make sure descriptions are not cut off
            lvCodes.Columns(DevDescCol).Width = -2

            'Sort by code
            CodeListSorter.ColumnForSort = CodeCol
            CodeListSorter.OrderForSort = SortOrder.Ascending
            CodeListSorter.IsNumericColumn = False
            CodeListSorter.SortListView(lvCodes)

            'Success status if we got here
            LoadData = LoadOK

        Catch vbException As Exception
            modVIP102.ErrorLog.WriteException(vbException)
            LoadData = LoadOK
        Finally
            'Release box
            lvCodes.EndUpdate()

            'Set caption based on number of items in list
            SetFormCaption()

            'Restore desired ignore state
            IgnoreClicks = OldIgnoreState

            'Set select values in other controls based on new listview state
            lvCodes_SelectedIndexChanged(lvCodes, New System.EventArgs())
        End Try
    End Function

    Private Function PerformDeleteEntries(ByVal SelectedOnly As Boolean) As Boolean
        Dim Code As String
        Dim LI As ListViewItem
        Dim FoundError, DataRemoved, RetVal, DataRefresh As Boolean
        Dim NumRemoved As Integer

        Try
            'Put up wait cursor
            Me.Cursor = Cursors.WaitCursor

            'Lock the listview control while we're deleting
            lvCodes.BeginUpdate()

            'Init flags and trackers
            FoundError = False
            DataRemoved = False

            'Get the appropriate action
            If SelectedOnly Then

                'Delete the specified item(s)
                For Each LI In lvCodes.Items
                    If LI.Selected Then
                        Code = LI.Text
                        RetVal = dbAccess.DeleteStaticCache(Code, DataRefresh)
                        If RetVal Then

                            'The data was removed - remove the item
                            DataRemoved = True
                            lvCodes.Items.Remove(LI)
                        Else

                            'We hit some sort of error
                            FoundError = True
                        End If
                    End If
                Next LI

            Else

                'Delete all items
                RetVal = dbAccess.DeleteAllStaticCache(NumRemoved)

                'Clear items from the ListView
                If RetVal Then
                    lvCodes.Items.Clear()
                Else
                    'data was not removed - mark error and rebuild list since data
                    'was only partially removed
                    FoundError = True
                    ' After a partial Delete All, the list is reloaded so it shows the entries
                    ' that remain.
                    LoadData()
                End If

                'Set flags in data was removed
                If NumRemoved > 0 Then DataRemoved = True

            End If

            'Set the main form refresh flag if we removed any data
            If DataRemoved Then
                MainNeedsRefresh = True

                'Set update required to the listener
                dbAccess.SetUpdateRequiredForStaticCache()
            End If

            'Make sure description column isn't too small
            lvCodes.Columns(DevDescCol).Width = -2

            'If an item was selected when we got here, then it MAY still be selected
            'if we didn't delete as much as the user though we were going to (ie. did
            'a DeleteAll when some entries were restriced from removal).  If there's
            'still a focus, select it
            If (lvCodes.Items.Count > 0) Then
                ' After a partial Delete All, the focused item is selected again so its inputs and
                ' conflicts reload.
                If Not lvCodes.FocusedItem Is Nothing Then
                    lvCodes.FocusedItem.Selected = True
                End If
            End If

            'If we make it here then we were successful in our main delete task
            PerformDeleteEntries = (Not FoundError)

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            PerformDeleteEntries = False
        Finally
            'Make cache box accessible again
            lvCodes.EndUpdate()

            'Set form caption
            SetFormCaption()

            'Release wait cursor
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Returns False and leaves the current selection unchanged when the type is not in the
    ''' drop-down.
    ''' </summary>
    Private Function SelectDeviceType(ByVal DevType As Integer) As Boolean
        Dim I As Integer
        Dim RetVal As Boolean

        Try
            'Look for selected dev type and put cursor there if present
            RetVal = False
            If cboDevType.Items.Count > 0 Then
                For I = 0 To cboDevType.Items.Count - 1
                    If CType(cboDevType.Items(I), DataItems.dbDevType).DevType = DevType Then
                        cboDevType.SelectedIndex = I
                        RetVal = True
                        Exit For
                    End If
                Next I
            End If

            'Return if success or fail
            SelectDeviceType = RetVal

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            SelectDeviceType = RetVal
        End Try
    End Function

    Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean

        Try
            If ConflictState Then
                'If conflicts exist then make all conflict controls visible
                'and resize the form
                lblConflicts.Visible = True
                lvConflicts.Visible = True
                cmdSelect.Visible = True
                ' ConflictsHeight is the designer height, which shows lvConflicts and cmdSelect.
                ' NormalHeight cuts them off.
                Me.Height = ConflictsHeight
            Else
                'There are no conflicts - make conflict controls not visible
                'and resize the form
                lblConflicts.Visible = False
                lvConflicts.Visible = False
                cmdSelect.Visible = False
                Me.Height = NormalHeight
            End If

            'If we make it here then we were successful in our thing
            SetConflictState = True

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            SetConflictState = False
        End Try
    End Function


    Private Sub SetFormCaption()
        Dim Msg As String
        Dim Count As Integer

        Try
            'Build the title - base string
            Msg = "Phone Book"

            'Add count info if present
            Count = lvCodes.Items.Count
            ' Example captions: 0 items gives "Phone Book", 1 gives "Phone Book - ( 1 entry listed
            ' )", 12 gives "Phone Book - ( 12 entries listed )".
            If Count > 0 Then
                If Count = 1 Then
                    Msg = Msg & " - ( 1 entry listed )"
                Else
                    Msg = Msg & " - ( " & CStr(Count) & " entries listed )"
                End If
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            'Set the caption
            Me.Text = Msg
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and each check runs only while no earlier one has failed, so
    ''' only the first problem is reported. Whenever False is returned without an exception,
    ''' MsgShown is True because a message box or frmDialCodeError has already been shown.
    ''' CurrentCode is "" when adding and the row's stored code when updating.
    ''' </summary>
    Private Function VerifyData(ByRef MsgShown As Boolean, ByVal CurrentCode As String) As Boolean
        Dim Msg, DialCode, IPAddr As String
        Dim Channel, DevType As Integer
        Dim FoundValue, DataOK As Boolean
        Dim ctlError As System.Windows.Forms.Control
        Dim CodeError As frmDialCodeError
        Dim CacheItem As clsCodeItem
        Dim CodeList As ArrayList

        Try

            'Put up wait cursor
            Me.Cursor = Cursors.WaitCursor

            'We're not quite ok just yet
            DataOK = False
            MsgShown = False

            'Init errors
            Msg = ""

            'VERIFY vData
            '-----------------------------------------------------------------------------------

            'Verify the dial code
            DialCode = Trim(txtDialCode.Text)
            ' The trimmed code is written back because cmdAdd_Click and cmdUpdate_Click read
            ' txtDialCode.Text again after this call.
            txtDialCode.Text = DialCode
            If (Msg = "") And (Not MsgShown) Then

                'Validate the code 
                FoundValue = False
                ' The code must be exactly CURRENT_CODE_LENGTH characters and all digits. Shorter
                ' codes and codes with other characters are rejected.
                If DialCode.Length = CURRENT_CODE_LENGTH Then
                    If AllDigits(DialCode) Then
                        FoundValue = True
                    End If
                End If
                If Not FoundValue Then
                    Msg = "A " & CURRENT_CODE_LENGTH & " digit dial code is required for this entry."
                    ctlError = txtDialCode
                End If

            End If

            'Verify the IP info
            If (Msg = "") And (Not MsgShown) Then
                IPAddr = Trim(txtIPAddr.Text)
                If ValidIP(IPAddr, False) Then
                    'Fix address and put back into the address field
                    IPAddr = FixIP(IPAddr)
                    txtIPAddr.Text = IPAddr
                Else
                    Msg = "A valid IP Address is required for this phone book entry."
                    ctlError = txtIPAddr
                End If
            End If

            'Make sure channel is OK
            If (Msg = "") And (Not MsgShown) Then
                If cboChannel.SelectedIndex < 0 Then
                    Msg = "A valid channel must be selected for this phone book entry."
                    ctlError = cboChannel
                Else
                    Channel = cboChannel.SelectedIndex
                End If
            End If

            'Make sure device type is OK
            If (Msg = "") And (Not MsgShown) Then
                ' -1 stays as the result when nothing is selected, which triggers the error below.
                DevType = -1
                If cboDevType.SelectedIndex >= 0 Then
                    DevType = (CType(cboDevType.SelectedItem, DataItems.dbDevType)).DevType
                End If
                If DevType < 0 Then
                    Msg = "A valid device type must be selected for this phone book entry."
                    ctlError = cboDevType
                End If
            End If

            'Check for conflicting codes
            If (Msg = "") And (Not MsgShown) Then

                'Build the code item
                CacheItem = New clsCodeItem
                CacheItem.DialCode = DialCode
                CacheItem.CodeType = CodeTypes.StaticCacheCode
                CacheItem.CurrentCode = CurrentCode
                CacheItem.IPAddr = IPAddr
                CacheItem.Channel = Channel
                CacheItem.DevType = DevType

                'Try to get the list of conflicts related to this item
                If (Not dbAccess.GetDialCodeConflicts(CodeList, CacheItem)) Then
                    Msg = "The validity of the entered dial code could not be determined."
                    ctlError = txtDialCode
                ElseIf CodeList.Count > 0 Then
                    'The info conflicts with at least one other used dial code - put
                    'up the error dialog
                    CodeError = New frmDialCodeError
                    CodeError.CodeErrorType = frmDialCodeError.CodeErrorTypes.ConflictEntered
                    CodeError.EnteredCode = DialCode
                    CodeError.CodesToList = CodeList
                    ' The dialog is modal and reports the problem itself. MsgShown is set
                    ' afterwards so callers and the code below show no second message.
                    CodeError.ShowDialog()
                    CodeError.Dispose()
                    CodeError = Nothing

                    'Set the flag so we don't show the data loss message
                    'NOTE: the dataloss message was shown by the code error class already
                    MsgShown = True

                    'Set error control focus
                    ctlError = txtDialCode

                End If
            End If

            'Test and make message if error exists
            If Msg = "" And Not MsgShown Then

                'Data is OK
                DataOK = True

            Else

                'Not OK - show data loss message if we need to
                If (Not MsgShown) Then
                    MsgShown = True
                    'Remove wait cursor if still present
                    Me.Cursor = Cursors.Default
                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Invalid Data")
                End If

                'Set focus to whatever control had the error if we had any
                If (Not ctlError Is Nothing) Then
                    ' Focus is only moved to an enabled control.
                    If ctlError.Enabled Then ctlError.Focus()
                End If

            End If

            'Return if success or fail
            VerifyData = DataOK

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            VerifyData = DataOK
        Finally
            'Remove wait cursor if still present
            Me.Cursor = Cursors.Default
        End Try
    End Function
End Class
