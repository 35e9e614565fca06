''' <summary>
''' A dialog that lists categories of data conflicts or errors and lets the user open the editor or
''' error list for the selected one. Callers fill the list through AddConflictType, one entry per
''' category, which also turns on the View button and the red status message. The View button, or a
''' double-click on an entry, reads the selected item's TypeID and shows the form for that category
''' modally. For editable categories it then asks dbAccess whether the conflict remains and removes
''' the entry if it is gone. Closing refreshes the main form first, and every handler writes
''' exceptions to ErrorLog instead of raising them.
''' </summary>
Public Class frmAllConflicts

    '*************************************************************
    '*******    Form Constructor, Initialization, Cleanup    *****
    '*************************************************************

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before AddConflictType is called, because that method needs
    ''' lb1, cmdView and lblMsg to exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    '*************************************************************
    '******************    Form Load & Unload    *****************
    '*************************************************************

    Private Sub frmAllConflictsLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the application icon
        Try
            ' The icon is taken from the main form's default instance; if that fails, the error is
            ' logged and the form still loads with its own icon.
            Me.Icon = frmMaine.DefInstance.Icon
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    '*************************************************************
    '**********    Close Button/Context Menu Events    ***********
    '*************************************************************

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        ' RefreshDisplay runs before Close. If it throws, Close is skipped, the error is logged,
        ' and this dialog stays open.
        Try
            'Refresh the form
            frmMaine.DefInstance.RefreshDisplay(False, False, False, True)

            'Close this form
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    '*************************************************************
    '***************    View Button Event    *********************
    '*************************************************************

    Private Sub cmdView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdView.Click

        ' Both lists start as Nothing and are passed to dbAccess. The error forms receive whatever
        ' those calls leave in them.
        Dim CodeErrorList As ArrayList
        Dim ConflictList As ArrayList
        ' This stays False unless an editor-based case re-checks the database and finds no
        ' conflicts. The DialCode, CodeLength and IPAddr cases never set it, so their entries
        ' always remain listed after viewing.
        Dim resetConflict As Boolean

        Try
            'Show the hourglasses
            Me.Cursor = Cursors.WaitCursor

            'Make sure there is at least 1 item
            If lb1.Items.Count > 0 Then

                'Make sure an item is selected
                Dim conflictSelect As Integer = lb1.SelectedIndex
                ' SelectedIndex is -1 when nothing is selected, so in that case the click does
                ' nothing except set and restore the cursor.
                If conflictSelect >= 0 Then

                    'Check which type of conflict is selected
                    Select Case (CType(lb1.Items(conflictSelect), clsConflictItem).TypeID)

                        ' The editor cases all follow one pattern: show the dialog modally,
                        ' dispose it, set WaitCursor again to cover the database re-check, then
                        ' query dbAccess for remaining conflicts.
                        Case (VIP102Tool.ConflictTypes.ConflictStatic)

                            'Open the dialog box
                            Dim showForm As New frmStaticCache
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.StaticDataConflictsExist() = False) Then
                                ' The Phone Book entry clears only when StaticDataConflictsExist
                                ' reports False.
                                resetConflict = True
                            End If

                        Case (VIP102Tool.ConflictTypes.ConflictGroup)

                            'Open the dialog box
                            Dim showForm As New frmGroupCache
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.GroupDataConflictsExist() = False) Then
                                ' For Audio Groups, only GroupDataConflictsExist decides whether
                                ' the entry is removed.
                                resetConflict = True
                            End If

                        Case (VIP102Tool.ConflictTypes.ConflictCID)

                            'Open the dialog box
                            Dim showForm As New frmCIDRinging
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.CIDDataConflictsExist() = False) Then
                                ' For CID Ringing, only CIDDataConflictsExist decides whether the
                                ' entry is removed.
                                resetConflict = True
                            End If

                        Case (VIP102Tool.ConflictTypes.ConflictCodeTrans)

                            'Open the dialog box
                            Dim showForm As New frmCodeTranslation
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.CodeTransDataConflictsExist() = False) AndAlso (dbAccess.CodeTransDataEqualErrors() = False) Then
                                resetConflict = True
                            End If

                        Case (VIP102Tool.ConflictTypes.ConflictNetwork)

                            'Open the dialog box
                            Dim showForm As New frmNetworkGlobal
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.NetworkDataConflictsExist() = False) Then
                                ' For Network Settings, only NetworkDataConflictsExist decides
                                ' whether the entry is removed.
                                resetConflict = True
                            End If

                        ' This category only reports errors: the codes are fetched first and
                        ' handed to frmDialCodeError, and the list entry is not removed
                        ' afterwards.
                        Case (VIP102Tool.ConflictTypes.ConflictDialCode)

                            'Get the list of conflicts
                            dbAccess.GetAllCodeConflicts(CodeErrorList)

                            'Show the list of error codes
                            Dim showForm As New frmDialCodeError()
                            showForm.CodeErrorType = frmDialCodeError.CodeErrorTypes.AllConflicts
                            showForm.EnteredCode = ""
                            showForm.CodesToList = CodeErrorList
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing

                        ' Codes whose length differs from CURRENT_CODE_LENGTH are gathered and
                        ' shown with the CodeLengths error type. Like the other report-only cases,
                        ' this entry stays listed.
                        Case (VIP102Tool.ConflictTypes.ConflictCodeLength)

                            'Get the list of Dial Codes that do not match the current length
                            dbAccess.CheckDialCodeLengths(CodeErrorList, CURRENT_CODE_LENGTH)

                            'Show the list of error codes
                            Dim showForm As New frmDialCodeError()
                            showForm.CodeErrorType = frmDialCodeError.CodeErrorTypes.CodeLengths
                            showForm.EnteredCode = ""
                            showForm.CodesToList = CodeErrorList
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing

                        ' The IP conflict list fetched from dbAccess is shown read-only in
                        ' frmIPConflicts. This entry is never removed here.
                        Case (VIP102Tool.ConflictTypes.ConflictIPAddr)

                            'Get the list of conflicts
                            dbAccess.GetAllIPConflicts(ConflictList)

                            'Show the list of IP conflicts
                            Dim showForm As New frmIPConflicts()
                            showForm.ShowIPError = False
                            showForm.IPConflicts = ConflictList
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing

                        Case (VIP102Tool.ConflictTypes.ConflictRelayGroup)

                            'Open the dialog box
                            Dim showForm As New frmRelayGroups
                            showForm.ShowDialog()
                            showForm.Dispose()
                            showForm = Nothing
                            Me.Cursor = Cursors.WaitCursor

                            'Determine if the conflict is resolved
                            If (dbAccess.RelayGroupDataConflictsExist() = False) AndAlso (dbAccess.RelayGroupMemsExceeded() = False) Then
                                resetConflict = True
                            End If

                    End Select

                    'See if the conflict needs to be removed
                    If resetConflict = True Then
                        ' After a removal, the selection moves to the item that took the removed
                        ' slot, or to the new last item. Example: with three items, removing index
                        ' 2 leaves two, 2 is not less than 2, so index 1 is selected. Removing
                        ' index 0 leaves two, so index 0 (the former second item) is selected.
                        lb1.Items.RemoveAt(conflictSelect)

                        'Update the control
                        If lb1.Items.Count > 0 Then
                            If lb1.Items.Count > conflictSelect Then
                                lb1.SelectedIndex = conflictSelect
                            Else
                                lb1.SelectedIndex = (conflictSelect - 1)
                            End If
                        Else
                            'Update the status message
                            cmdView.Enabled = False
                            ' Once the last entry is gone, View is disabled and the message turns
                            ' green. This reverses what AddConflictType set up.
                            lblMsg.ForeColor = Color.ForestGreen
                            lblMsg.Text = "No conflicts have been detected at this time."
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' The Finally block restores the default cursor on every path, including after a
            ' logged exception or an early exit when nothing is selected.
            ErrorLog.WriteException(ex)
        Finally
            'Set the cursor back to normal
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '*************************************************************
    '*************    Double Click Item Event    *****************
    '*************************************************************

    Private Sub lb1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lb1.DoubleClick

        ' A double-click reuses the View logic. The sender passed in is lb1, which cmdView_Click
        ' does not read.
        Try
            'Show the view form
            cmdView_Click(lb1, New System.EventArgs)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    '*************************************************************
    '*************    Conflict Add    ****************************
    '*************************************************************

    Public Function AddConflictType(ByVal TypeID As ConflictTypes) As Boolean

        ' Returns True only when TypeID matches one of the listed categories. Entries are not
        ' checked for duplicates, so adding the same type twice lists it twice.
        Dim IsAdded As Boolean

        Try
            'Initialize to failure
            IsAdded = False

            'Check which type to add
            Select Case (TypeID)

                Case (VIP102Tool.ConflictTypes.ConflictStatic)
                    ' The TypeID stored in each clsConflictItem is what cmdView_Click reads back
                    ' to choose the form. The text is the label for that category.
                    lb1.Items.Add(New clsConflictItem(TypeID, "Phone Book Data"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictGroup)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Audio Groups Data"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictCID)
                    lb1.Items.Add(New clsConflictItem(TypeID, "CID Ringing Data"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictCodeTrans)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Code Translation Data"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictNetwork)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Network Settings Data"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictDialCode)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Dial Code Conflicts"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictCodeLength)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Dial Code Lengths"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictIPAddr)
                    lb1.Items.Add(New clsConflictItem(TypeID, "IP Address Conflicts"))
                    IsAdded = True

                Case (VIP102Tool.ConflictTypes.ConflictRelayGroup)
                    lb1.Items.Add(New clsConflictItem(TypeID, "Relay Groups Data"))
                    IsAdded = True

            End Select

            'Update the control
            If lb1.Items.Count > 0 Then
                ' An existing selection is kept; only an empty selection is moved to the first
                ' item. This block also runs for an unrecognised TypeID if the list already holds
                ' items.
                If lb1.SelectedIndex < 0 Then
                    lb1.SelectedIndex = 0
                End If
                cmdView.Enabled = True
                lblMsg.ForeColor = Color.Firebrick
                lblMsg.Text = "The following types of conflicts or data errors were detected:"
            End If

            ' This reports only whether a matching case added an item; it does not say whether the
            ' control updates below succeeded.
            AddConflictType = IsAdded
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' If the control update throws after an item was added, the item stays in the list and
            ' True is still returned.
            AddConflictType = IsAdded
        End Try

    End Function

End Class
