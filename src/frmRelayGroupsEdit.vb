' Edits one relay group in memory and writes it to the database only when OK is pressed. Load
' fills the text boxes from CurrCode and CurrName, and for an existing group it fills lvMembers
' through AddMemberItem. The add and remove buttons change only the list. cmdOK runs VerifyData
' and then SaveData, which rebuilds the member rows from the list. Each row carries the device
' code as its Text and the 0-based relay as its Tag, and every path that adds or compares members
' reads those two values.
Option Strict Off
Option Explicit On

Imports VIP102Tool.DataItems

''' <summary>
''' Adds or edits one relay group: its dial code, its name and its member relays. The group is
''' saved here; an empty CurrCode on entry means a new group. On a save CurrCode and CurrName hold
''' the stored values, GroupChanged is True and DialogResult is OK.
''' </summary>
Public Class frmRelayGroupsEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets this before showing the form. Load uses it to choose between add and edit,
    ''' SaveData uses it as the old key, and VerifyData uses it to exclude the group's own code from
    ''' conflicts.
    ''' </summary>
    Public CurrCode As String = ""
    Public CurrName As String = ""
    Public GroupChanged As Boolean

    Private Sub frmRelayGroupsEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Mems() As dbRelayGroupMems = Nothing
        Dim NumMems As Integer
        Dim i As Integer
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            CenterScreen(Me)
            ' Only a successful save in cmdOK sets this to True, so a cancel or a close leaves the
            ' caller seeing no change.
            GroupChanged = False
            ' MaxLength only limits typing, so VerifyData still checks that the code has exactly
            ' this length.
            txtDialCode.MaxLength = CURRENT_CODE_LENGTH
            txtName.MaxLength = RELAY_GROUP_NAME_LEN
            txtDialCode.Text = CurrCode
            txtName.Text = CurrName
            If CurrCode.Length = 0 Then
                Me.Text = "Add Relay Group"
            Else
                Me.Text = "Edit Relay Group"
                ' If the lookup fails, the list stays empty and the form still opens for editing.
                ' NumMems, not the array's length, bounds the loop.
                If dbAccess.GetRelayGroupMems(Mems, NumMems, CurrCode) Then
                    For i = 0 To NumMems - 1
                        AddMemberItem(Mems(i).DestCode, Mems(i).DestRelay)
                    Next i
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a device dial code and relay number (1-based in the dialog, stored 0-based). A
    ''' relay already listed is only selected.
    ''' </summary>
    Private Sub cmdAddMem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddMem.Click
        Dim DestCode As String
        Dim DestRelay As Integer
        Dim Item As ListViewItem
        Try
            Dim frmAdd As New frmAddRelayEntry
            frmAdd.ShowDialog()
            DestCode = frmAdd.DialCode
            ' The dialog's relay 1 becomes 0 here, and a relay number of 0 becomes -1, which the
            ' next check rejects.
            DestRelay = frmAdd.RelayNum - 1
            frmAdd.Dispose()
            frmAdd = Nothing
            If DestCode.Length = 0 Or DestRelay < 0 Then Exit Sub

            ' A match needs both the code and the relay, so a second relay on the same device is
            ' added as a new member.
            For Each Item In lvMembers.Items
                If Item.Text = DestCode And CInt(Item.Tag) = DestRelay Then
                    lvMembers.SelectedItems.Clear()
                    Item.Selected = True
                    Exit Sub
                End If
            Next

            ' This limit is checked after the duplicate scan, so reselecting an existing member
            ' still works when the group is full.
            If lvMembers.Items.Count >= MAX_RELAY_GROUP_ITEMS Then
                MsgBox("A relay group cannot contain more than " & CStr(MAX_RELAY_GROUP_ITEMS) & " relays.", _
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Group Full")
                Exit Sub
            End If
            AddMemberItem(DestCode, DestRelay)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' VerifyData shows its own message and sets the focus, so this only returns and leaves
            ' the form open.
            If Not VerifyData() Then Exit Sub
            If SaveData() Then
                GroupChanged = True
                Me.DialogResult = DialogResult.OK
                Me.Close()
            Else
                MsgBox("The relay group could not be saved at this time.", _
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Data Error")
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdRemoveMem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveMem.Click
        Try
            ' Each pass removes the first selected item until none remain, which avoids changing
            ' SelectedItems while a loop is enumerating it.
            Do While lvMembers.SelectedItems.Count > 0
                lvMembers.Items.Remove(lvMembers.SelectedItems(0))
            Loop
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub txtDialCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDialCode.KeyPress
        Try
            Dim KeyAscii As Integer = Asc(e.KeyChar)
            Allow_Digits_Only(KeyAscii)
            ' A KeyAscii of 0 after Allow_Digits_Only marks the key as rejected, and Handled keeps
            ' it out of the text box.
            If KeyAscii = 0 Then e.Handled = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' On any error the key is swallowed, not typed.
            e.Handled = True
        End Try
    End Sub

    '===================================

    ''' <summary>
    ''' The row shows the relay 1-based; the Tag keeps the stored 0-based number.
    ''' </summary>
    Private Sub AddMemberItem(ByVal DestCode As String, ByVal DestRelay As Integer)
        Try
            Dim NewItem As New ListViewItem(DestCode)
            ' For example, a Tag of 0 shows as "1" in the relay column.
            NewItem.SubItems.Add(CStr(DestRelay + 1))
            NewItem.Tag = DestRelay
            lvMembers.Items.Add(NewItem)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the group row, then replaces its members. A new dial code is carried to the inputs
    ''' that point at the group, the group's reported conflicts are dropped, and devices holding
    ''' relay groups are marked for update.
    ''' </summary>
    Private Function SaveData() As Boolean
        ' These trimmed values are the ones stored and the ones copied into CurrCode and CurrName
        ' after success.
        Dim NewCode As String = Trim(txtDialCode.Text)
        Dim NewName As String = Trim(txtName.Text)
        Dim Group As New dbRelayGroup
        Dim Mems() As dbRelayGroupMems
        Dim AnyChanged As Boolean
        Dim i As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            Group.DialCode = NewCode
            Group.GroupName = NewName
            ' The choice between insert and update follows the code the form opened with, not the
            ' code typed in, so changing the code of an existing group is an update keyed by the
            ' old code.
            If CurrCode.Length = 0 Then
                If Not dbAccess.AddRelayGroup(Group) Then Return False
            Else
                If Not dbAccess.UpdateRelayGroup(CurrCode, Group) Then Return False
                ' The old members are removed and then rewritten from the list, so rows removed in
                ' the form disappear from the database.
                If Not dbAccess.DeleteRelayGroupMems(CurrCode) Then Return False
                ' The return value is not checked, so this step does not stop the save.
                dbAccess.DeleteRelayGroupEntryByID(CurrCode)
                If NewCode <> CurrCode Then dbAccess.SyncAfterRelayGroupChange(False, CurrCode, NewCode, AnyChanged)
            End If

            ' An empty list gives ReDim Mems(-1), a zero-length array, so the group is saved with
            ' no members.
            ReDim Mems(lvMembers.Items.Count - 1)
            For i = 0 To lvMembers.Items.Count - 1
                Mems(i) = New dbRelayGroupMems
                ' Every member is written under the new code, so the members follow a renamed
                ' group.
                Mems(i).DialCode = NewCode
                Mems(i).DestCode = lvMembers.Items(i).Text
                Mems(i).DestRelay = CInt(lvMembers.Items(i).Tag)
            Next i
            If Not dbAccess.AddRelayGroupMems(Mems) Then Return False

            dbAccess.SetUpdateRequiredForRelayGroups()
            ' These are updated only after all writes succeed, so a retry after a failure still
            ' uses the original code as the key.
            CurrCode = NewCode
            CurrName = NewName
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            ' This restores the cursor on every exit, including the early Return False paths.
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' The dial code must fill the current code length with digits and clash with no other code;
    ''' the group's own current code does not count as a clash.
    ''' </summary>
    Private Function VerifyData() As Boolean
        Dim DialCode As String
        Dim CodeItem As clsCodeItem
        Dim CodeList As ArrayList = Nothing
        Dim strMsg As String = ""
        Try
            DialCode = Trim(txtDialCode.Text)
            ' The trimmed code is written back so the user sees exactly the text that was checked.
            txtDialCode.Text = DialCode
            ' OrElse skips the digit test when the length is already wrong.
            If DialCode.Length <> CURRENT_CODE_LENGTH OrElse Not AllDigits(DialCode) Then
                strMsg = "A " & CStr(CURRENT_CODE_LENGTH) & " digit dial code is required for this group."
            Else
                CodeItem = New clsCodeItem
                CodeItem.DialCode = DialCode
                CodeItem.CodeType = CodeTypes.RelayGroupCode
                CodeItem.CurrentCode = CurrCode
                ' CodeList is filled by reference, and a False result means the conflict lookup
                ' itself failed, not that a conflict exists.
                If Not dbAccess.GetDialCodeConflicts(CodeList, CodeItem) Then
                    strMsg = "The validity of the entered dial code could not be determined."
                ElseIf CodeList.Count > 0 Then
                    ' Conflicts are shown in their own dialog that lists the clashing codes, so
                    ' this path returns directly instead of using the shared message below.
                    Dim frmError As New frmDialCodeError
                    frmError.CodeErrorType = frmDialCodeError.CodeErrorTypes.ConflictEntered
                    frmError.EnteredCode = DialCode
                    frmError.CodesToList = CodeList
                    frmError.ShowDialog()
                    frmError.Dispose()
                    frmError = Nothing
                    txtDialCode.Focus()
                    Return False
                End If
            End If

            If strMsg.Length > 0 Then
                MsgBox(strMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid Data")
                txtDialCode.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Class
