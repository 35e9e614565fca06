' Shows and maintains the ignore list of MAC number and box name pairs kept in the database
' through dbAccess. On load the ListView is filled from GetAllIgnoreList. Add and Edit open
' frmIgnoreEntry as a modal dialog, save through AddEditIgnoreList, and change the ListView only
' when that save reports success. Delete and Delete All remove rows in the database before
' removing them from the list, and report any failure in a message box. The shared
' clsListViewSorter must be created before FillIgnoreList runs, which Load does in that order;
' exceptions in each handler are written to ErrorLog.
Imports VIP102Tool.DataItems

Public Class frmIgnoreList

    ''' <summary>
    ''' Column indexes into each ListViewItem's SubItems: 0 is the item's own text (the MAC number)
    ''' and 1 is the first added subitem (the box name).
    ''' </summary>
    Private Const MacCol As Integer = 0
    Private Const NameCol As Integer = 1

    ''' <summary>
    ''' Created in Load and then used by FillIgnoreList and by column clicks, so it has to exist
    ''' before the first fill.
    ''' </summary>
    Private ListSorter As clsListViewSorter


#Region "Form Events"

    Private Sub frmIgnoreList_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Try

            Me.Icon = frmMaine.DefInstance.Icon

            'class for the ListView column sorting
            ListSorter = New clsListViewSorter
            ' The list starts out ordered by the box name column.
            ListSorter.ColumnForSort = NameCol

            'load the existing entries
            Dim Success As Boolean = FillIgnoreList()

            ' FillIgnoreList returns False when the database read fails or an exception is caught,
            ' so the list may be empty or incomplete.
            If Not Success Then
                Dim Msg As String = "Errors occurred and entries may be present in the Ignore List that are not shown."

                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAdd.Click

        Try

            'clear previous selections
            lv1.SelectedItems.Clear()

            Dim frm As frmIgnoreEntry = New frmIgnoreEntry
            ' Nothing is saved unless the dialog returns OK; any other result only disposes it.
            Dim Result As DialogResult = frm.ShowDialog()

            Select Case Result
                Case DialogResult.OK

                    'ok, get the entry
                    Dim MacNum As String = frm.EntryMacNum
                    Dim BoxName As String = frm.EntryBoxName

                    ' The same save call is used by Edit, with the MAC number identifying the
                    ' entry.
                    Dim dbIgnList As New dbIgnoreList
                    dbIgnList.MacNum = MacNum
                    dbIgnList.BoxName = BoxName

                    'save the ignore item to the db
                    Dim Success As Boolean = dbAccess.AddEditIgnoreList(dbIgnList)

                    ' The row is added only after the save succeeds, so a failed save leaves the
                    ' list unchanged.
                    If Success Then
                        'add to listview
                        Dim lv As ListViewItem = New ListViewItem(MacNum)
                        lv.SubItems.Add(BoxName)
                        ' Selections were cleared above, so the new row ends up as the only
                        ' selected item.
                        lv.Selected = True
                        lv1.Items.Add(lv)

                        'resize
                        lv1.Columns(NameCol).Width = -2

                    Else

                        Dim Msg As String = "The new entry could not be added at this time."
                        MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                    End If

            End Select

            ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is
            ' disposed here for every result.
            frm.Dispose()
            frm = Nothing

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdClose.Click

        Try
            Me.Close()

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDelete.Click

        Try

            If lv1.SelectedItems.Count > 0 Then
                Dim Msg As String = "Remove the selected entries from the Ignore List?"
                ' DefaultButton2 makes No the default, so pressing Enter does not delete anything.
                Dim Resp As MsgBoxResult = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Remove Entry")

                If Resp = MsgBoxResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor

                    Dim err As Boolean = False

                    'delete the selected items
                    Dim lv As ListViewItem
                    Dim MacNum As String

                    For Each lv In lv1.Items
                        If lv.Selected Then

                            ' NameCol - 1 is 0, the MAC column, whose text is the key passed to
                            ' the delete call.
                            MacNum = lv.SubItems(NameCol - 1).Text

                            'remove from the db
                            Dim Success As Boolean = dbAccess.DeleteIgnoreListEntry(MacNum)

                            ' A row whose database delete fails stays in the list, and the flag
                            ' triggers one message after the loop.
                            If Success Then
                                'remove from lv
                                lv1.Items.Remove(lv)
                            Else
                                err = True
                            End If

                        End If
                    Next

                    lv1.Columns(NameCol).Width = -2

                    If err Then
                        ' The wait cursor is dropped before the message box; Finally resets it
                        ' again in every case.
                        Me.Cursor = Cursors.Default
                        Msg = "All selected entries could not be removed at this time."
                        MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                    End If


                End If

            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub cmdDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDeleteAll.Click

        Try
            Dim Msg As String = "Remove all entries from the Ignore List?"
            Dim Resp As MsgBoxResult = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Remove All Entries")

            If Resp = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor

                Dim Success As Boolean = dbAccess.DeleteAllIgnoreList()

                If Success Then
                    lv1.Items.Clear()

                    lv1.Columns(NameCol).Width = -2
                Else
                    'reload from the db
                    Success = FillIgnoreList()

                    Me.Cursor = Cursors.Default
                    Msg = "All entries could not be removed at this time."

                    MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                End If


            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdEdit.Click

        Try

            ' Edit works on the focused item, not the selection, and does nothing when no item has
            ' focus.
            If lv1.FocusedItem IsNot Nothing Then
                Dim lv As ListViewItem = lv1.FocusedItem

                lv1.SelectedItems.Clear()
                lv.Selected = True

                'get the current info
                Dim MacNum As String = lv.SubItems(MacCol).Text
                Dim BoxName As String = lv.SubItems(NameCol).Text

                'edit
                Dim frm As New frmIgnoreEntry
                frm.EntryMacNum = MacNum
                frm.EntryBoxName = BoxName

                Dim Result As DialogResult = frm.ShowDialog()

                Select Case Result
                    Case DialogResult.OK

                        ' An unchanged name skips the database call entirely.
                        If frm.EntryBoxName <> BoxName Then

                            'get the new  box name
                            BoxName = frm.EntryBoxName

                            Dim dbIgnList As New dbIgnoreList
                            dbIgnList.MacNum = MacNum
                            dbIgnList.BoxName = BoxName

                            'save the ignore item to the db
                            Dim Success As Boolean = dbAccess.AddEditIgnoreList(dbIgnList)

                            If Success Then
                                'update lv
                                lv.SubItems(NameCol).Text = BoxName

                                ' The column is resized to fit the new name, and the list is
                                ' re-sorted because the new name can move the row when it is
                                ' sorted by name.
                                lv1.Columns(NameCol).Width = -2

                                'sort if necessary
                                lv1.Sort()
                            Else
                                Dim Msg As String = "The selected entry could not be modified at this time."
                                MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                            End If
                        End If

                End Select

                frm.Dispose()
                frm = Nothing
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
    Handles lv1.ColumnClick

        Try
            ' The sorter decides the column and direction from the clicked index and sorts lv1.
            ListSorter.SortOnColumnClick(lv1, e.Column)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lv1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv1.DoubleClick

        Try
            ' Double-clicking reuses the Edit handler, which then acts on the focused item,
            ' normally the one that was double-clicked.
            cmdEdit_Click(sender, e)


        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub


#End Region


#Region "Private Procedures"

    Private Function FillIgnoreList() As Boolean

        Dim Success As Boolean = False

        Try

            ' Redraw is suspended while rows are added, and EndUpdate in Finally resumes it even
            ' when loading fails.
            lv1.BeginUpdate()
            ' The sorter is detached before filling; SortListView afterwards sorts the complete
            ' list.
            lv1.ListViewItemSorter = Nothing

            lv1.Items.Clear()

            'get the data
            Dim IgnList() As dbIgnoreList = Nothing
            Dim Count As Integer

            ' Success means the read succeeded; a Count of 0 still counts as success and leaves an
            ' empty list.
            If dbAccess.GetAllIgnoreList(IgnList, Count) Then

                If Count > 0 Then

                    ' The loop uses Count rather than the array length, so only the first Count
                    ' elements of IgnList are shown.
                    For x As Integer = 0 To Count - 1

                        Dim lv As New ListViewItem(IgnList(x).MacNum)
                        lv.SubItems.Add(IgnList(x).BoxName)
                        lv1.Items.Add(lv)

                    Next

                End If

                Success = True
            End If

            ' A width of -2 makes a WinForms ListView column fit both its header and its contents.
            lv1.Columns(NameCol).Width = -2

            ListSorter.SortListView(lv1)


            Return Success

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' The result is True when the read succeeded and a later step threw, for example while
            ' sorting, because Success was already set.
            Return Success
        Finally
            lv1.EndUpdate()
        End Try

    End Function

#End Region

End Class
