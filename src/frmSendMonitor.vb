' Lets the user pick an FTP destination from an address book or type one in, maintain the address
' book entries, and send a generated monitor data file to that host. LoadAddressBook fills lb1
' with a fixed manual item of value 0 plus the stored entries, and lb1_SelectedIndexChanged copies
' the selected entry into the text boxes that cmdSend_Click later reads and validates. The add,
' edit, delete and set-default handlers change the stored address book through dbAccess and then
' bring the list into line. Sending runs SendMonitorFile through an asynchronous delegate call
' while the UI thread polls and pumps messages, and TimerFlash blinks a wait label until the call
' finishes.
Imports VIP102Tool.DataItems
Partial Public Class frmSendMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TimerFlash_Tick uses this as the time the wait label stays hidden, so the label blinks off
    ''' for 200 ms.
    ''' </summary>
    Private Const FlashShort As Integer = 200    'milliseconds
    ''' <summary>
    ''' This is the time the wait label stays shown, so one blink cycle lasts 2200 ms.
    ''' </summary>
    Private Const FlashLong As Integer = 2000   'milliseconds

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region " Form Load "
    '------------------------------------------------------------------------
    ' frmSendMonitor_Load
    '
    ' This subroutine handles the form load event and initializes the 
    ' address book controls.
    '------------------------------------------------------------------------
    Private Sub frmSendMonitor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Me.Icon = frmMaine.DefInstance.Icon

            ' The timer, wait label and progress bar start off, and only a send in cmdSend_Click
            ' turns them on.
            TimerFlash.Enabled = False
            TimerFlash.Interval = FlashLong
            lblWaitMsg.Visible = False
            ProgressBar1.Visible = False

            ' The selection made while loading raises lb1_SelectedIndexChanged, which fills the
            ' host, path and user fields for the default entry or the manual item.
            Call LoadAddressBook()

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub
#End Region

#Region " Button Events "
    '------------------------------------------------------------------------
    ' cmdCancel_Click
    '
    ' This subroutine handles the command button click event.
    '------------------------------------------------------------------------
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try

            Me.Close()

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

    '------------------------------------------------------------------------
    ' cmdAdd_Click
    '
    ' This subroutine handles the command button click event.
    '------------------------------------------------------------------------
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        Try

            Dim entryForm As New frmAddressEntry
            Dim result As System.Windows.Forms.DialogResult
            Dim idNum As Integer
            Dim newDesc As String
            Dim newEntry As DataItems.dbAddressBook
            Dim msgStr As String
            Dim liItem As clsItemForList

            result = entryForm.ShowDialog

            If result = Windows.Forms.DialogResult.OK Then

                ' A new ID is one more than the current largest, so if the largest stored ID is 7
                ' the new entry gets 8.
                idNum = dbAccess.GetMaxAddressBookID + 1
                newDesc = entryForm.EntryDescription

                newEntry = New DataItems.dbAddressBook
                newEntry.IDNum = idNum
                newEntry.Description = newDesc
                newEntry.Host = entryForm.EntryHost
                newEntry.RemotePath = entryForm.EntryRemotePath
                newEntry.UserName = entryForm.EntryUserName
                ' New entries are never the default, and only cmdSetDefault_Click changes which
                ' entry is.
                newEntry.IsDefault = False

                If dbAccess.AddAddressBookEntry(newEntry) Then

                    ' The list is sorted after loading, so the item lands in its sorted place, and
                    ' selecting it by reference shows its fields through lb1_SelectedIndexChanged.
                    liItem = New clsItemForList(idNum, newDesc)
                    lb1.Items.Add(liItem)
                    lb1.SelectedItem = liItem

                Else

                    msgStr = "The new entry could not be added at this time."
                    MsgBox(msgStr, MsgBoxStyle.Exclamation, "Data Error")

                End If

            End If

            entryForm.Dispose()
            entryForm = Nothing

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

    '------------------------------------------------------------------------
    ' cmdDelete_Click
    '
    ' This subroutine handles the command button click event.
    '------------------------------------------------------------------------
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Try

            Dim selIdx As Integer
            Dim msgStr As String
            Dim selID As Integer
            Dim selDesc As String
            Dim result As Integer

            selIdx = lb1.SelectedIndex
            ' Index 0 is the manual item, because the leading space in its label sorts it ahead of
            ' descriptions that start with letters or digits, so it can never be deleted.
            If selIdx <= 0 Then Exit Sub

            selID = CType(lb1.Items(selIdx), clsItemForList).ItemVal
            selDesc = CType(lb1.Items(selIdx), clsItemForList).ItemDesc

            ' This second guard stops ID 0, the manual item, from reaching the database delete
            ' wherever it sits in the list.
            If selID <= 0 Then Exit Sub

            msgStr = "Delete the entry '" & selDesc & "' from the address book?"
            result = MsgBox(msgStr, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Delete Entry")

            If result <> MsgBoxResult.Yes Then

                Exit Sub

            ElseIf dbAccess.DeleteAddressBookEntry(selID) = False Then

                msgStr = "The selected entry could not be removed at this time."
                MsgBox(msgStr, MsgBoxStyle.Exclamation, "Data Error")

                Exit Sub

            End If

            ' The database row is already gone at this point, so the list item is removed to
            ' match.
            lb1.Items.RemoveAt(selIdx)

            ' The selection stays on the same index, which now holds the next item, unless the
            ' last item was removed: with four items, deleting index 3 leaves a count of 3, so
            ' index 2 is selected.
            If selIdx = lb1.Items.Count Then

                lb1.SelectedIndex = selIdx - 1

            Else

                lb1.SelectedIndex = selIdx

            End If

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

    '------------------------------------------------------------------------
    ' cmdEdit_Click
    '
    ' This subroutine handles the command button click event. 
    '------------------------------------------------------------------------
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        Try

            Dim selIdx As Integer
            Dim selNameLbl As String
            Dim entryForm As frmAddressEntry
            Dim result As Windows.Forms.DialogResult
            Dim entry As DataItems.dbAddressBook
            Dim msgStr As String
            Dim selNameID As Integer

            selIdx = lb1.SelectedIndex
            ' The manual item at index 0 has no stored entry to edit.
            If selIdx <= 0 Then Exit Sub

            selNameID = CType(lb1.Items(selIdx), clsItemForList).ItemVal

            ' The entry is reread from the database so that fields the dialog does not show, such
            ' as IsDefault, keep their stored values when the entry is written back.
            If dbAccess.GetAddressBookEntry(entry, selNameID) = False Then

                msgStr = "The selected entry could not be modified at this time."
                MsgBox(msgStr, MsgBoxStyle.Exclamation, "Data Error")

                Exit Sub

            End If

            entryForm = New frmAddressEntry

            entryForm.EntryIDNum = selNameID
            entryForm.EntryDescription = entry.Description
            entryForm.EntryHost = entry.Host
            entryForm.EntryRemotePath = entry.RemotePath
            entryForm.EntryUserName = entry.UserName

            result = entryForm.ShowDialog

            If result = Windows.Forms.DialogResult.OK Then

                selNameLbl = entryForm.EntryDescription

                ' Only the fields from the dialog are overwritten, so IsDefault stays as it was
                ' read.
                entry.IDNum = selNameID
                entry.Description = selNameLbl
                entry.Host = entryForm.EntryHost
                entry.RemotePath = entryForm.EntryRemotePath
                entry.UserName = entryForm.EntryUserName

                If dbAccess.UpdateAddressBookEntry(entry) Then

                    ' Sorting is switched off while the label changes and then on again, so the
                    ' list re-sorts and the renamed item moves to its new place.
                    lb1.Sorted = False
                    ' The default suffix is added back the same way LoadAddressBook adds it, so
                    ' the default entry keeps its marker after a rename.
                    If entry.IsDefault Then selNameLbl = selNameLbl & " - (default)"
                    CType(lb1.Items(selIdx), clsItemForList).ItemDesc = selNameLbl
                    ' This reloads the text boxes from the updated database row.
                    Call lb1_SelectedIndexChanged(sender, New System.EventArgs)
                    lb1.Sorted = True

                Else

                    msgStr = "The selected entry could not be modified at this time."
                    MsgBox(msgStr, MsgBoxStyle.Exclamation, "Data Error")

                End If

            End If

            entryForm.Dispose()
            entryForm = Nothing

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

    '------------------------------------------------------------------------
    ' cmdSend_Click
    '
    ' This subroutine handles the command button click event.
    '------------------------------------------------------------------------
    Private Sub cmdSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSend.Click

        Try

            Dim hostStr, remotePathStr, userStr, passwdStr, msgStr As String
            Dim result As Integer

            ' These controls stay disabled for the whole send, because the DoEvents loop below
            ' keeps handling clicks while the transfer runs.
            cmdSend.Enabled = False
            cmdCancel.Enabled = False
            GroupBox1.Enabled = False

            Dim isOK As Boolean = True

            hostStr = Trim(txtHost.Text)
            remotePathStr = Trim(txtRemotePath.Text)
            userStr = Trim(txtUserName.Text)
            ' The password is used exactly as typed, without trimming.
            passwdStr = txtPasswd.Text

            ' The trimmed values are written back so the fields show what is actually sent.
            txtHost.Text = hostStr
            txtRemotePath.Text = remotePathStr
            txtUserName.Text = userStr

            If isOK Then

                ' An empty host fails. A host that AllIPDigits accepts must also pass ValidIP, and
                ' FixIP's result then replaces it. Any other host name is sent as typed.
                If hostStr.Length = 0 Then

                    isOK = False

                ElseIf AllIPDigits(hostStr) Then

                    If ValidIP(hostStr, False) = False Then
                        isOK = False
                    Else
                        hostStr = FixIP(hostStr)
                        txtHost.Text = hostStr
                    End If

                End If

                If isOK = False Then

                    msgStr = "A valid FTP host name or IP address is required to send the data."
                    MsgBox(msgStr, MsgBoxStyle.Exclamation, "Valid Host Required")
                    ' The group box is re-enabled here so the host can be corrected; the Finally
                    ' block restores the rest.
                    GroupBox1.Enabled = True
                    txtHost.Focus()

                End If

            End If

            ' A user name is required, but an empty password is accepted.
            If isOK AndAlso userStr.Length = 0 Then

                isOK = False
                msgStr = "A valid user name is required to send the data."
                MsgBox(msgStr, MsgBoxStyle.Exclamation, "User Name Required")
                GroupBox1.Enabled = True
                txtUserName.Focus()

            End If

            If isOK Then

                msgStr = "Send updated monitor data to the given FTP host?"
                result = MsgBox(msgStr, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Send Data")

                If result = MsgBoxResult.Yes Then

                    Dim tmpFileStr As String
                    Dim createOK As Boolean
                    Dim ftpMode As Integer
                    Dim errStr As String
                    Dim NetOption As dbNetOption

                    ' The label starts visible with the long interval, so the first blink comes
                    ' after 2000 ms.
                    ProgressBar1.Value = 0
                    ProgressBar1.Visible = True
                    TimerFlash.Interval = FlashLong
                    lblWaitMsg.Visible = True
                    TimerFlash.Enabled = True

                    ProgressBar1.Value = 10

                    ' The file always has the same name under AppPath, so each send overwrites the
                    ' last one.
                    tmpFileStr = AppPath & "vipdata.csv"
                    createOK = CreateMonitorFile(tmpFileStr)

                    If createOK = False Then
                        ProgressBar1.Value = 20
                        TimerFlash.Enabled = False
                        lblWaitMsg.Visible = False
                        msgStr = "The monitor data file could not be created at this time."
                        MsgBox(msgStr, MsgBoxStyle.Exclamation, "File Error")
                        ' Exit Try still runs the Finally block, which hides the progress bar and
                        ' restores the buttons.
                        Exit Try
                    End If

                    ProgressBar1.Value = 30

                    ' If the network options cannot be read, FTP mode 0 is used.
                    If dbAccess.GetNetOptions(NetOption) Then
                        ftpMode = NetOption.FTPMode
                    Else
                        ftpMode = 0
                    End If

                    Dim ftpDel As SendMonitorFileDelegate = New SendMonitorFileDelegate(AddressOf SendMonitorFile)
                    Dim result1 As IAsyncResult
                    Dim retVal As Integer

                    ' BeginInvoke runs SendMonitorFile off the UI thread, and the value of errStr
                    ' that it sets is only available through EndInvoke.
                    result1 = ftpDel.BeginInvoke(tmpFileStr, hostStr, remotePathStr, userStr, passwdStr, ftpMode, _
                        errStr, Nothing, Nothing)

                    ' Polling every 50 ms with DoEvents keeps the form painting and lets
                    ' TimerFlash keep blinking the label while the transfer runs.
                    Do Until result1.IsCompleted
                        System.Threading.Thread.Sleep(50)
                        System.Windows.Forms.Application.DoEvents()
                    Loop

                    ' EndInvoke returns SendMonitorFile's result code and copies its error text
                    ' back into errStr.
                    retVal = ftpDel.EndInvoke(errStr, result1)

                    ProgressBar1.Value = 100

                    TimerFlash.Enabled = False
                    lblWaitMsg.Visible = False

                    Dim pfStyle As Integer
                    Dim pfCaption As String

                    ' The style and caption default to a communications error, and only the
                    ' success case and the missing-file case replace them.
                    pfStyle = vbExclamation
                    pfCaption = "Communications Error"

                    Select Case retVal

                        Case MON_SEND_SUCCESS

                            msgStr = "The monitor data was successfully sent to the given host."
                            pfStyle = vbOKOnly Or vbInformation
                            pfCaption = "Send Complete"

                        Case MON_FILE_MISSING

                            msgStr = "The monitor data file could not be found or sent at this time."
                            pfCaption = "File Error"

                        Case MON_CONNECT_FAIL

                            msgStr = "The attempt to connect to the remote host was unsuccessful."

                        Case MON_LOGIN_FAIL

                            msgStr = "The attempt to login to the remote host was unsuccessful.  Please verify the User Name and Password."

                        Case MON_CHMODE_FAIL

                            msgStr = "The attempt to change the mode of the FTP connection failed."

                        Case MON_CHDIR_FAIL

                            msgStr = "The attempt to navigate to the remote path was unsuccessful."

                        Case Else

                            msgStr = "The attempt to send the monitor data was unsuccessful."

                    End Select

                    ' Extended error text is added only on failure, and only when SendMonitorFile
                    ' supplied some.
                    If retVal <> MON_SEND_SUCCESS AndAlso errStr.Length > 0 Then

                        msgStr &= vbNewLine & vbNewLine & "Extended Error:  " & errStr

                    End If

                    MsgBox(msgStr, pfStyle, pfCaption)

                End If

            End If

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        Finally

            ' The Finally block runs after success, a failed check, Exit Try or an exception, so
            ' the controls are always re-enabled and the indicators hidden.
            TimerFlash.Enabled = False
            ProgressBar1.Visible = False
            lblWaitMsg.Visible = False
            cmdSend.Enabled = True
            cmdCancel.Enabled = True
            GroupBox1.Enabled = True

        End Try

    End Sub

    '------------------------------------------------------------------------
    ' cmdSetDefault_Click
    '
    ' This event handles the button click event.
    '------------------------------------------------------------------------
    Private Sub cmdSetDefault_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles cmdSetDefault.Click

        Try

            Dim selIdx As Integer
            Dim selNameID As Integer

            selIdx = lb1.SelectedIndex
            ' Unlike edit and delete, this guard allows index 0, so selecting the manual item
            ' passes ID 0 to SetAddressBookDefault.
            If selIdx < 0 Then Exit Sub

            selNameID = CType(lb1.Items(selIdx), clsItemForList).ItemVal

            dbAccess.SetAddressBookDefault(selNameID)
            ' Reloading redraws the default suffixes and selects the new default entry.
            Call LoadAddressBook()

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

#End Region

#Region " List Box Events "
    '------------------------------------------------------------------------
    ' lb1 KeyDown
    '
    ' This event handles the list box keydown event.
    '------------------------------------------------------------------------
    Private Sub lb1_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles lb1.KeyDown

        Try

            ' The Delete key works only when cmdDelete is enabled, which lb1_SelectedIndexChanged
            ' allows just for stored entries.
            If e.KeyCode = Keys.Delete AndAlso cmdDelete.Enabled Then

                Call cmdDelete_Click(sender, New System.EventArgs)

            End If

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub

    Private Sub lb1_SelectedIndexChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles lb1.SelectedIndexChanged

        Try

            Dim entry As DataItems.dbAddressBook
            Dim selNameID As Integer

            ' With no selection, selNameID stays 0, so that case is handled like the manual item.
            If lb1.SelectedIndex >= 0 Then selNameID = CType(lb1.SelectedItem, clsItemForList).ItemVal

            ' The password is never stored, so it is cleared every time the selection changes.
            txtPasswd.Text = ""

            If selNameID = 0 Then

                ' The manual item empties the fields for typing and disables Edit and Delete,
                ' since there is no stored entry behind it.
                txtDescription.Text = "Manual"
                txtHost.Text = ""
                txtRemotePath.Text = ""
                txtUserName.Text = ""
                cmdEdit.Enabled = False
                cmdDelete.Enabled = False

            Else

                If dbAccess.GetAddressBookEntry(entry, selNameID) Then

                    txtDescription.Text = entry.Description
                    txtHost.Text = entry.Host
                    txtRemotePath.Text = entry.RemotePath
                    txtUserName.Text = entry.UserName

                Else

                    ' If the stored entry cannot be read, the fields are cleared, but Edit and
                    ' Delete stay enabled for the selected ID.
                    txtDescription.Text = ""
                    txtHost.Text = ""
                    txtRemotePath.Text = ""
                    txtUserName.Text = ""

                End If

                cmdEdit.Enabled = True
                cmdDelete.Enabled = True

            End If

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        End Try

    End Sub
#End Region

#Region " Timer Events "
    Private Sub TimerFlash_Tick(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles TimerFlash.Tick

        Try

            ' The timer is stopped while its interval changes, and the Finally block restarts it
            ' even after an exception. The label is shown for FlashLong and hidden for FlashShort.
            TimerFlash.Enabled = False
            If lblWaitMsg.Visible = True Then
                lblWaitMsg.Visible = False
                TimerFlash.Interval = FlashShort
            Else
                lblWaitMsg.Visible = True
                TimerFlash.Interval = FlashLong
            End If

        Catch excp As Exception

            ErrorLog.WriteException(excp)

        Finally

            TimerFlash.Enabled = True

        End Try

    End Sub
#End Region
    '------------------------------------------------------------------------
    ' LoadAddressBook
    '
    ' This procedures loads the address book into the listbox.
    '------------------------------------------------------------------------
    Private Function LoadAddressBook() As Boolean

        ' Returns False if the entries cannot be read or an exception occurs, but the manual item
        ' is added either way. The callers in this form ignore the result.
        Try

            Dim entries() As DataItems.dbAddressBook
            Dim lblStr As String
            Dim idx As Integer
            Dim isOK As Boolean, bHasDefault As Boolean
            Dim entryCount As Integer
            Dim item As clsItemForList
            Dim rVal As Boolean = True

            bHasDefault = False
            ' The list is cleared first so that reloading after a default change does not
            ' duplicate items.
            lb1.Items.Clear()

            'add an item for direct host settings entry
            lb1.Items.Add(New clsItemForList(0, " Manually Enter Settings"))

            isOK = dbAccess.GetAddressBookEntries(entries, entryCount)

            If isOK = False Then

                rVal = False

            ElseIf entryCount > 0 Then

                ' The loop runs on entryCount as reported by GetAddressBookEntries, not on the
                ' bounds of the array.
                For idx = 0 To entryCount - 1

                    lblStr = ""
                    lblStr = entries(idx).Description

                    ' The default entry gets the same label suffix that cmdEdit_Click adds back
                    ' after a rename.
                    If entries(idx).IsDefault Then lblStr = lblStr & " - (default)"

                    item = New clsItemForList(entries(idx).IDNum, lblStr)
                    lb1.Items.Add(item)
                    If entries(idx).IsDefault Then
                        lb1.SelectedItem = item
                        bHasDefault = True
                    End If

                Next

            End If

            ' If no entry is the default, index 0 is selected after sorting, which is the manual
            ' item.
            lb1.Sorted = True
            If bHasDefault = False Then lb1.SelectedIndex = 0

            Return rVal

        Catch excp As Exception

            ErrorLog.WriteException(excp)
            Return False

        End Try

    End Function

End Class
