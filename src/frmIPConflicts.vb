''' <summary>
''' Shows a list of devices, each by name and IP address, in one of two modes chosen by the caller.
''' ShowIPError selects a report of devices whose IP settings could not be changed; otherwise the
''' list is of detected IP address conflicts. The caller fills IPConflicts and sets the flags before
''' the form loads. Load picks the title and message, then FillList builds the rows. The same
''' ListSorter does the sort after filling and each later column-click sort.
''' </summary>
Public Class frmIPConflicts

    Private Const DevCol As Integer = 0
    Private Const IPCol As Integer = 1

    ''' <summary>
    ''' Both modes fill the list from IPConflicts, so it must be set even when ShowIPError is True;
    ''' a Nothing list makes Load throw, which is only logged.
    ''' </summary>
    Public ShowIPError As Boolean = False
    Public BadIPCombos As Boolean = False
    Public IPConflicts As ArrayList
    Private ListSorter As clsListViewSorter

    Private Sub frmIPConflicts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon

            ListSorter = New clsListViewSorter()

            If ShowIPError Then
                Me.Text = "IP Settings Error"
                Dim Msg As String = "Settings could not be modified in the following static devices on this subnet."
                ' BadIPCombos only changes the message in error mode; it is ignored when listing
                ' conflicts.
                If BadIPCombos Then
                    Msg &= "  This may be due to addresses that are not valid with the entered mask and gateway."
                End If
                Me.lblMsg.ForeColor = Color.Firebrick
                Me.lblMsg.Text = Msg
            Else
                Me.Text = "IP Address Conflicts"
                ' An empty list shows a green all-clear message above an empty list view.
                If IPConflicts.Count = 0 Then
                    Me.lblMsg.ForeColor = Color.ForestGreen
                    Me.lblMsg.Text = "No IP Address conflicts have been detected."
                Else
                    Me.lblMsg.ForeColor = Color.Firebrick
                    Me.lblMsg.Text = "The following IP Address conflicts have been detected:"
                End If
            End If

            Me.FillList()

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lvConflicts_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick
        Try
            ListSorter.SortOnColumnClick(lvConflicts, e.Column)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Function FillList() As Boolean
        Dim Names As Hashtable
        Dim BoxName As String
        Try
            Me.lvConflicts.BeginUpdate()
            ' The sorter is detached while rows are cleared and added, so adding items does not
            ' sort them one at a time.
            Me.lvConflicts.ListViewItemSorter = Nothing

            Me.lvConflicts.Items.Clear()
            If IPConflicts.Count > 0 Then
                ' Names starts as Nothing; if it is still Nothing after this call, every row falls
                ' back to the MAC below.
                dbAccess.GetAllBoxNames(Names)
                For i As Integer = 0 To IPConflicts.Count - 1
                    Dim CurrBox As clsIPItem = CType(IPConflicts.Item(i), clsIPItem)
                    ' Look for the associated device from the database.
                    BoxName = ""
                    If Not Names Is Nothing Then
                        If Names.Contains(CurrBox.MacNum) Then
                            BoxName = CType(Names.Item(CurrBox.MacNum), String)
                        End If
                    End If
                    ' If we didn't find it, just use the MAC.
                    If Len(BoxName) = 0 Then
                        BoxName = CurrBox.MacNum
                    End If
                    Dim item As New ListViewItem(BoxName)
                    item.SubItems.Add(CurrBox.IPAddr)
                    Me.lvConflicts.Items.Add(item)

                Next
            End If

            ' A width of -2 makes the ListView size the column to fit both its header and its
            ' contents.
            Me.lvConflicts.Columns(IPCol).Width = -2

            ' Sort the list.
            ListSorter.SortListView(Me.lvConflicts)

            FillList = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' EndUpdate in Finally lets the list redraw even when filling fails and False is
            ' returned.
            FillList = False
        Finally
            Me.lvConflicts.EndUpdate()
        End Try
    End Function

End Class
