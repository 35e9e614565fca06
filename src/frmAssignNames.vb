Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class frmAssignNames
    Inherits System.Windows.Forms.Form

    Private Const MacCol As Integer = 0
    Private Const TypeCol As Integer = 1
    Private Const NameCol As Integer = 2

    Private Const MAX_NUMBER_LEN As Integer = 4

    Private ListSorter As clsListViewSorter

    Private m_AreAssigning As Boolean

    Public AnyAssigned As Boolean

    Private SuccessColor As System.Drawing.Color = Color.ForestGreen
    Private FailColor As System.Drawing.Color = Color.Firebrick
    Private NormalColor As System.Drawing.Color = SystemColors.WindowText

    Private Sub frmAssignNames_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CenterScreen(Me)
            Me.Icon = frmMaine.DefInstance.Icon

            ListSorter = New clsListViewSorter
            ListSorter.ColumnForSort = TypeCol

            ' Replaces the designer's MaxLength so the start number can never have more digits
            ' than an assigned number may hold.
            txtStartNum.MaxLength = MAX_NUMBER_LEN
            ' Leaves room for the separating space plus up to MAX_NUMBER_LEN digits (5
            ' characters), so prefix, space and number fit within MAX_DEV_NAME_LEN. This replaces
            ' the designer's limit.
            txtPrefix.MaxLength = MAX_DEV_NAME_LEN - (MAX_NUMBER_LEN + 1)

            'Setup the "Min Number Length" combo.
            'The user can choose any length from 1 to MAX_NUMBER_LEN.
            cboMinNumberLen.Items.Clear()
            Dim i As Integer
            For i = 1 To MAX_NUMBER_LEN
                cboMinNumberLen.Items.Add(i)
            Next i
            cboMinNumberLen.SelectedIndex = 0

            FillDeviceList()

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            ' Runs even if loading throws, so the form always starts not busy and with nothing
            ' assigned.
            AnyAssigned = False
            m_AreAssigning = False

        End Try

    End Sub

    Private Sub frmAssignNames_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        Try
            'If we are currently busy doing some assignments then don't allow the form to close until we are done.
            If (m_AreAssigning = True) Then e.Cancel = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            'If we are currently busy doing some assignments then don't allow user to set checkmarks.
            If (m_AreAssigning = True) Then Exit Sub

            Dim v As ListViewItem
            For Each v In lv1.Items
                v.Checked = True
            Next v

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdAssign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssign.Click

        Dim Problem As Boolean
        Dim Count As Integer
        Dim StartedAssigning As Boolean
        Dim li As ListViewItem
        Dim DevMAC As String
        Dim MinNumLen As Integer
        Dim ErrMsg As String
        Dim NameFont As Font

        Try
            'If we are currently busy doing some assignments then don't allow user to assign.
            If (m_AreAssigning = True) Then Exit Sub

            ' Set only after the busy check passes, so the Finally block clears m_AreAssigning
            ' only when this call set it, never for a run already in progress.
            StartedAssigning = True
            m_AreAssigning = True

            Me.Cursor = Cursors.WaitCursor

            'First clear any previous output from user and set font to regular.
            NameFont = New System.Drawing.Font(lv1.Font, FontStyle.Regular)
            For Each li In lv1.Items
                With li
                    .SubItems(2).ForeColor = NormalColor
                    .SubItems(2).Font = NameFont
                End With
            Next
            ' Each check runs only if the earlier ones passed, so the user sees one message at a
            ' time.
            Dim TestOK As Boolean = True

            'Get prefix entry and remove leading and trailing spaces.  Then make sure that multiple spaces
            'within the string don't occur.
            Dim sPrefix As String
            If TestOK Then
                sPrefix = FixStringForTool(txtPrefix.Text)
                ' The cleaned prefix is written back so the box shows what will be used.
                txtPrefix.Text = sPrefix
                If sPrefix.Length = 0 Then
                    TestOK = False
                    Me.Cursor = Cursors.Default
                    ErrMsg = "A valid prefix must be entered that will be used for assignments."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Prefix Required")
                    txtPrefix.Focus()
                End If
            End If

            'Get Starting Number entry in "sStartNumTemp", strip leading and trailing spaces
            Dim sStartNumTemp As String
            Dim iStartNum As Integer
            If TestOK Then
                sStartNumTemp = Trim(txtStartNum.Text)
                If sStartNumTemp.Length = 0 Then
                    TestOK = False
                ElseIf (AllDigits(sStartNumTemp) = False) Then
                    TestOK = False
                Else
                    ' AllDigits and the 4-character limit keep this value from 0 to 9999.
                    iStartNum = Val(sStartNumTemp)
                End If
                If TestOK = False Then
                    Me.Cursor = Cursors.Default
                    ErrMsg = "A valid starting number must be entered that will be used for assignments."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Starting Number Required")
                    txtStartNum.Focus()
                End If
            End If

            'Make sure that at least one device box is checked on the listview control.
            If TestOK Then
                If lv1.CheckedItems.Count = 0 Then
                    TestOK = False
                    Me.Cursor = Cursors.Default
                    ErrMsg = "The devices that will receive a name assignment must be selected."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Devices Required")
                End If
            End If

            If TestOK Then
                'Start the assignments - first get the minimum number of digits to use when assigning a number
                Count = iStartNum
                ' Combo items were added as 1 to MAX_NUMBER_LEN in order, so index 2 means a
                ' minimum of 3 digits.
                MinNumLen = cboMinNumberLen.SelectedIndex + 1

                NameFont = New System.Drawing.Font(lv1.Font, FontStyle.Bold)

                ' Numbers follow the list's current display order, not the order the boxes were
                ' ticked.
                For Each li In lv1.Items

                    If li.Checked Then

                        Dim sNewName As String = ""
                        Dim sNum As String = ""
                        Dim IsOK As Boolean = False

                        DevMAC = li.SubItems(MacCol).Text
                        sNum = Count
                        If sNum.Length < MinNumLen Then sNum = LeadingZeros(sNum, MinNumLen)

                        'The number must fit within the maximum number length.
                        If sNum.Length <= MAX_NUMBER_LEN Then

                            sNewName = sPrefix & " " & sNum
                            'If the new name is suitable, then write it to the database here.

                            If sNewName.Length <= MAX_DEV_NAME_LEN Then

                                ' The update flags and the main form change only after the
                                ' database accepts the name.
                                If dbAccess.SetBoxName(DevMAC, sNewName) Then

                                    dbAccess.SetBoxUpdateRequired(True, DevMAC)
                                    frmMaine.DefInstance.SetUpdateRequired(True, DevMAC)

                                    'Update the name on the mainform
                                    frmMaine.DefInstance.UpdateBoxDesc(DevMAC, sNewName)

                                    IsOK = True
                                    AnyAssigned = True

                                End If

                            End If
                        End If

                        If IsOK Then
                            li.SubItems(2).Text = sNewName
                            li.SubItems(2).ForeColor = SuccessColor
                            li.SubItems(2).Font = NameFont

                        Else
                            ' The old name text is kept and shown in red bold to mark the failure.
                            li.SubItems(2).ForeColor = FailColor
                            li.SubItems(2).Font = NameFont
                            Problem = True

                        End If

                        ' Count advances even when the device failed, so a failed device's number
                        ' is skipped rather than given to the next device.
                        Count = Count + 1

                    End If
                Next li

                If Problem Then
                    Me.Cursor = Cursors.Default
                    ErrMsg = "Names could not be assigned to all selected devices."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Data Error")
                End If

            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        Finally
            Me.Cursor = Cursors.Default
            If StartedAssigning Then m_AreAssigning = False

        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            'If we are currently busy doing some assignments then don't allow user to close.
            If (m_AreAssigning = True) Then Exit Sub

            Me.Close()

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try
    End Sub


    Private Sub cmdNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Try
            'If we are currently busy doing some assignments then don't allow user to set checkmarks.
            If (m_AreAssigning = True) Then Exit Sub

            Dim v As ListViewItem
            For Each v In lv1.Items
                v.Checked = False
            Next v

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try
    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick

        Try
            'If we are currently busy doing some assignments then don't allow column clicking for a sort.
            If (m_AreAssigning = True) Then Exit Sub

            ListSorter.SortOnColumnClick(lv1, e.Column)

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try
    End Sub

    Private Sub lv1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lv1.ItemCheck

        Try
            'If we are currently busy doing some assignments then don't allow user to set checkmarks.
            If (m_AreAssigning = True) Then e.NewValue = e.CurrentValue

        Catch ex As Exception
            ErrorLog.WriteException(ex)

        End Try
    End Sub

    Private Sub txtPrefix_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrefix.KeyPress

        Try
            Dim KeyAscii As Integer = Asc(e.KeyChar)

            Allow_ToolString_Only(KeyAscii)
            ' Allow_ToolString_Only sets KeyAscii to 0 for a key that is not allowed; the key is
            ' then discarded.
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' If checking the key fails, the keystroke is dropped rather than let through.
            e.Handled = True

        End Try
    End Sub

    Private Sub txtStartNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartNum.KeyPress
        Try
            Dim KeyAscii As Integer = Asc(e.KeyChar)

            Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            e.Handled = True

        End Try
    End Sub


    Private Function FillDeviceList() As Boolean

        Try
            Dim ItemOK As Boolean = False

            lv1.BeginUpdate()
            ' The sorter is detached so adding items does not re-sort on each Add; the list is
            ' sorted once after filling.
            lv1.ListViewItemSorter = Nothing
            lv1.Items.Clear()

            'Setup our conditions to return the specific boxes.
            Dim BoxConds As New VIP102Tool.DataItems.BoxConditions
            BoxConds.UseScanState = True
            BoxConds.ScanState = ScanStates.StateLoaded

            Dim boxes As VIP102Tool.DataItems.dbBox()
            Dim numboxes As Integer
            If dbAccess.GetBoxes(boxes, numboxes, BoxConds) Then

                If numboxes > 0 Then
                    'get device types
                    Dim devtypes As Hashtable
                    dbAccess.GetDeviceTypes(devtypes)

                    Dim idx As Integer
                    Dim type As Integer
                    Dim DevName As String
                    Dim lvi As ListViewItem

                    For idx = 0 To numboxes - 1
                        DevName = ""

                        type = boxes(idx).DevType
                        'add only devices that don't use a host name.
                        If Not (DEVINFO(type).UseHostName) Then

                            Dim DevMac As String = boxes(idx).MacNum

                            ' devtypes may be Nothing or lack this type; the Type column is then
                            ' left blank.
                            If (Not devtypes Is Nothing) AndAlso devtypes.Contains(type) Then
                                DevName = CType(devtypes(type), VIP102Tool.DataItems.dbDevType).Description
                            End If

                            'first sub item is the mac number
                            lvi = New ListViewItem(DevMac)
                            ' Needed so the per-column colour and bold font set in cmdAssign_Click
                            ' show; otherwise the item's own style covers every column.
                            lvi.UseItemStyleForSubItems = False
                            'second sub item is the type
                            lvi.SubItems.Add(DevName)
                            'third sub item is the box name
                            lvi.SubItems.Add(boxes(idx).BoxName)

                            'add to our device list
                            lv1.Items.Add(lvi)

                        End If

                    Next idx

                End If

                ' True whenever GetBoxes succeeds, even if no devices were listed.
                ItemOK = True

            End If

            'size the name column to fill the list
            lv1.Columns(NameCol).Width = -2

            'sort list on the type column
            ListSorter.SortListView(lv1)

            'Make sure that we have enough of a list to allow all these fields.
            If (lv1.Items.Count = 0) Then
                ' With no devices listed, these buttons stay disabled for the life of the form,
                ' since the list is filled only on load.
                cmdAll.Enabled = False
                cmdNone.Enabled = False
                cmdAssign.Enabled = False

            End If

            Return ItemOK

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False

        Finally
            ' Pairs with BeginUpdate so the list redraws even after an error.
            lv1.EndUpdate()

        End Try

    End Function

End Class 'end of class
