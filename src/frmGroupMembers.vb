' Edits which devices belong to a group, shown as a checkable list with one row per device,
' channel pair and a combo box of group codes. The load path fills the combo, then loads the
' selected group's rows and ticks each one whose channel slot is "1" in the comma-separated
' GroupData. Switching groups, paging with PageUp/PageDown or closing the form calls SaveData
' first, which writes only changed devices back. Two flags coordinate this: IgnoreClicks mutes
' event handlers during programmatic setup, and InfoChanged records user edits so unchanged groups
' skip saving.
Option Strict Off
Option Explicit On

Imports VIP102Tool.DataItems

Public Class frmGroupMembers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column indexes match the order of the subitems added in LoadGroupData: name, displayed
    ''' channel, dial code, CID, MAC.
    ''' </summary>
    Private Const BoxCol As Integer = 0
    Private Const ChannelCol As Integer = 1
    Private Const CodeCol As Integer = 2
    Private Const CIDCol As Integer = 3
    Private Const MacCol As Integer = 4

    ''' <summary>
    ''' Set only by user check changes and cleared after every LoadGroupData, so SaveData can return
    ''' at once when nothing was edited.
    ''' </summary>
    Private InfoChanged As Boolean = False
    ''' <summary>
    ''' While True, selection and check events only record state; they do not save, reload or mark
    ''' the data as changed.
    ''' </summary>
    Private IgnoreClicks As Boolean = False
    ''' <summary>
    ''' Holds the group whose rows are on screen, so a selection change can still save the previous
    ''' group before this is overwritten.
    ''' </summary>
    Private CurrentGroup As String = ""

    Private ListSorter As clsListViewSorter

    Public Sub New()
        MyBase.New()

        ' Guards against events raised while the designer code builds the controls.
        IgnoreClicks = True
        InitializeComponent()
        IgnoreClicks = False
    End Sub

    Private Sub frmGroupsMembers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' LoadMainData selects index 0, which raises SelectedIndexChanged; with this flag set,
            ' that handler only records CurrentGroup and the explicit LoadGroupData call below
            ' does the one load.
            IgnoreClicks = True
            Me.Icon = frmMaine.DefInstance.Icon
            modUtility.CenterScreen(Me)

            ListSorter = New clsListViewSorter

            LoadMainData()
            LoadGroupData(CurrentGroup)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' A failed save is reported but the form still closes, so unsaved check changes are
            ' dropped.
            If SaveData(CurrentGroup) = False Then
                Dim tmpstr As String = "All data for the group '" & CurrentGroup & "' could not be saved at this time."
                MsgBox(tmpstr, MsgBoxStyle.Exclamation, "Data Error")
            End If
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            Dim lvi As ListViewItem
            ' Each change raises ItemCheck, which marks InfoChanged so the new state gets saved.
            For Each lvi In lv1.Items
                If lvi.Checked = True Then
                    'leave it alone
                Else
                    lvi.Checked = True
                End If
            Next lvi
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Try
            Dim lvi As ListViewItem
            For Each lvi In lv1.Items
                If lvi.Checked = True Then
                    lvi.Checked = False
                Else
                    'leave it alone
                End If
            Next lvi
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cboGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGroup.SelectedIndexChanged
        Try
            If IgnoreClicks = False Then
                ' CurrentGroup still names the group being left, so its edits are saved before the
                ' new selection replaces it.
                If SaveData(CurrentGroup) = False Then
                    Dim tmpstr As String = "All data for the group '" & CurrentGroup & "' could not be saved at this time."
                    MsgBox(tmpstr, MsgBoxStyle.Exclamation, "Data Error")
                End If
            End If
            CurrentGroup = CStr(cboGroup.SelectedItem)
            If IgnoreClicks = False Then
                LoadGroupData(CurrentGroup)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick
        Try
            ' The third argument is True only for the channel column, whose text is a number (Chan
            ' + 1).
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
            If IgnoreClicks = False Then
                InfoChanged = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all focusable controls so PageUp/PageDown step through groups from anywhere; the
    ''' resulting SelectedIndexChanged saves and reloads. At the first or last group the key does
    ''' nothing, and Handled stops the control's own paging.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboGroup.KeyDown, cmdAll.KeyDown, cmdNone.KeyDown, lv1.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.PageUp Or e.KeyCode = System.Windows.Forms.Keys.PageDown Then
                Dim curindex As Integer = cboGroup.SelectedIndex
                If e.KeyCode = System.Windows.Forms.Keys.PageUp Then
                    If curindex > 0 Then cboGroup.SelectedIndex = curindex - 1
                Else
                    If curindex < cboGroup.Items.Count - 1 Then cboGroup.SelectedIndex = curindex + 1
                End If
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Function LoadGroupData(ByVal GroupID As String) As Boolean

        Dim Dev() As dbGroupMember
        Dim DevCount As Integer
        Dim FoundData As Boolean

        Dim Name As String
        Dim Chan As Integer
        Dim Setting As Boolean
        Dim OutCID As String
        Dim CidArray() As String
        Dim DevType As Integer
        Dim Mac As String
        Dim GData As String

        Try
            Me.Cursor = Cursors.WaitCursor
            lv1.BeginUpdate()
            ' Detaching the sorter keeps each Add from re-sorting; SortListView reapplies the
            ' order once at the end.
            lv1.ListViewItemSorter = Nothing
            lv1.Items.Clear()

            Dim lvi As ListViewItem
            If dbAccess.GetGroupMembers(Dev, DevCount, GroupID) = True Then
                If DevCount > 0 Then
                    Dim I As Integer
                    For I = 0 To DevCount - 1
                        Name = Dev(I).BoxName
                        Mac = Dev(I).MacNum
                        DevType = Dev(I).DevType
                        Chan = Dev(I).Channel
                        GData = Dev(I).GroupData

                        ' Unnamed boxes show their MAC address so the row is never blank.
                        If Name = "" Then
                            Name = Mac
                        End If

                        ' Only device types whose DEVINFO entry has HasChannelCID show a CID name;
                        ' the rest leave the column empty.
                        If DEVINFO(DevType).HasChannelCID = True Then
                            OutCID = Dev(I).CIDName
                        Else
                            OutCID = ""
                        End If

                        CidArray = Nothing
                        Setting = Nothing
                        ' GroupData holds one slot per channel; for "0,1,0" and Chan 1 the slot is
                        ' "1", so the row is ticked and shown as channel 2. If the string has too
                        ' few slots, the row stays unchecked.
                        CidArray = Split(GData, ",")
                        If CidArray.Length > Chan Then
                            If Val(CidArray(Chan)) = 1 Then Setting = True
                        End If

                        lvi = New ListViewItem(Name)
                        lvi.SubItems.Add(CStr(Chan + 1))
                        lvi.SubItems.Add(Dev(I).DialCode)
                        lvi.SubItems.Add(OutCID)
                        lvi.SubItems.Add(Mac)
                        lvi.Checked = Setting
                        lv1.Items.Add(lvi)
                    Next I
                    ' A width of -2 autosizes the CID column after its contents change.
                    lv1.Columns(CIDCol).Width = -2
                    FoundData = True
                End If
            End If

            ListSorter.SortListView(lv1)

            ' True only when the lookup succeeded and returned at least one member.
            Return FoundData

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return FoundData
        Finally
            lv1.EndUpdate()
            Me.Cursor = Cursors.Default
            ' Setting Checked while filling the list must not count as a user edit, so the flag is
            ' cleared on every exit path.
            InfoChanged = False
        End Try

    End Function

    ''' <summary>
    ''' Fills the group combo and returns True when the lookup call succeeds, even if it finds no
    ''' groups; in that case nothing is selected and CurrentGroup stays as it was.
    ''' </summary>
    Private Function LoadMainData() As Boolean

        Dim FoundData As Boolean
        Dim GroupID() As String
        Dim GroupCount As Integer
        Dim I As Integer

        Try
            FoundData = False
            lv1.Items.Clear()
            lv1.Columns(CIDCol).Width = -2
            cboGroup.BeginUpdate()
            cboGroup.Items.Clear()

            If dbAccess.GetAllGroupCodes(GroupID, GroupCount) Then

                If GroupCount > 0 Then
                    For I = 0 To GroupCount - 1
                        cboGroup.Items.Add(GroupID(I))
                    Next
                    ' Raises SelectedIndexChanged, which is what sets CurrentGroup to the first
                    ' group.
                    cboGroup.SelectedIndex = 0
                End If
                FoundData = True
            End If

            Return FoundData

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return FoundData
        Finally
            cboGroup.EndUpdate()
        End Try

    End Function

    ''' <summary>
    ''' Merges the on-screen checks into each device's GroupData, then writes back and flags for
    ''' update only the devices whose string changed. Returns False if any row could not be matched,
    ''' any write failed, an exception occurred, or the group lookup failed or returned nothing.
    ''' </summary>
    Private Function SaveData(ByVal GroupID As String) As Boolean

        Dim mydata As Hashtable
        Dim GroupData As String
        Dim CidArray() As String
        Dim devupdatearray As ArrayList

        Dim Name As String
        Dim Chan As Integer
        Dim Checked As Boolean
        Dim DevType As Integer
        Dim DevChange As Boolean
        Dim I As Integer

        Try
            If Not InfoChanged Then Return True
            If lv1.Items.Count = 0 Then Return True
            Me.Cursor = Cursors.WaitCursor
            ' The table is keyed by the MAC text from the MAC column, so one entry serves every
            ' channel row of the same device.
            If dbAccess.GetGroupsByID(mydata, GroupID) Then
                If mydata.Count > 0 Then
                    Dim retstate As Boolean = False
                    Dim successwrite As Boolean
                    Dim lvi As ListViewItem
                    Dim GSettings As dbGroup

                    devupdatearray = New ArrayList

                    For Each lvi In lv1.Items
                        DevChange = False
                        Name = lvi.SubItems(MacCol).Text
                        ' Reverses the +1 used for display, so "2" becomes slot 1; text that does
                        ' not parse gives -1 and is recorded as an error.
                        Chan = CInt(Val(lvi.SubItems(ChannelCol).Text) - 1)
                        Checked = lvi.Checked
                        If Chan < 0 Then
                            ' retstate is an error flag; it does not stop the loop, so other rows
                            ' are still saved.
                            retstate = True 'Error, the database is setup wrong!
                        ElseIf mydata.Contains(Name) = False Then
                            retstate = True 'Error, how could this happen?
                        Else

                            GSettings = CType(mydata.Item(Name), dbGroup)
                            GroupData = GSettings.GroupData

                            'update the GroupData for this group
                            CidArray = Nothing
                            CidArray = Split(GroupData, ",")
                            If CidArray.Length > Chan Then
                                If Checked = True Then
                                    If Val(CidArray(Chan)) <> 1 Then
                                        CidArray(Chan) = "1"
                                        DevChange = True
                                    End If
                                Else
                                    If Val(CidArray(Chan)) <> 0 Then
                                        CidArray(Chan) = "0"
                                        DevChange = True
                                    End If
                                End If
                            Else 'new setting for this channel
                                ' When the stored string is shorter than the channel, the array is
                                ' extended to Chan + 1 slots. For "1,0" and Chan 3, slot 3 is set,
                                ' and the row counts as a change whether checked or not.
                                ReDim Preserve CidArray(Chan)
                                If Checked = True Then
                                    CidArray(Chan) = "1"
                                    DevChange = True
                                Else
                                    CidArray(Chan) = "0"
                                    DevChange = True
                                End If
                            End If

                            If DevChange = True Then 'write the group data
                                GroupData = BuildGroupDataFromValues(CidArray, 0)
                                GSettings.GroupData = GroupData
                                ' Storing the edited settings back means a later row for the same
                                ' MAC builds on this change instead of the original string.
                                mydata.Item(Name) = GSettings
                                ' A device with several changed channels is written once.
                                If Not devupdatearray.Contains(Name) Then
                                    devupdatearray.Add(Name)
                                End If
                            End If
                        End If
                    Next

                    If devupdatearray.Count > 0 Then
                        'Write the new info to the database, then
                        'save the update flag
                        For I = 0 To devupdatearray.Count - 1
                            Name = CStr(devupdatearray.Item(I))
                            If Not mydata.Contains(Name) Then
                                retstate = True
                            Else
                                GSettings = CType(mydata.Item(Name), dbGroup)
                                GroupData = GSettings.GroupData
                                ' Only after a successful write is the box marked for update in
                                ' the database and on the main form.
                                successwrite = dbAccess.UpdateGroupData(GroupID, Name, GroupData)
                                If successwrite = False Then
                                    retstate = True
                                Else
                                    successwrite = dbAccess.SetBoxUpdateRequired(True, Name)
                                    frmMaine.DefInstance.SetUpdateRequired(True, Name)
                                End If
                            End If
                        Next
                    End If
                    ' True only when no row, lookup or write set the error flag.
                    Return Not retstate
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Function

End Class
