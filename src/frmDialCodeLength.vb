' A dialog lets the user pick one dial code length from 1 to 11 and applies it to every device in
' the loaded scan state. On load it lists the lengths and preselects the global current length.
' When FoundConflicts is set beforehand, it hides every way to cancel, tags each list entry with
' how many devices use that length, and preselects the most used one. OK confirms the choice
' unless there are conflicts, stores it as the global length, writes it to each device whose
' length differs, and flags those devices as needing an update in the database and on the main
' form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmDialCodeLength
    Inherits System.Windows.Forms.Form

    'Dial code length conflicts were found and they should not be able to close without making it valid
    Public FoundConflicts As Boolean

    Private Sub frmDialCodeLength_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon

            Me.cboLength.Items.Clear()

            Dim i As Integer
            ' Items go in ascending order, so index i holds length i + 1. The preselection below,
            ' the OK handler and SetNumConflicts all depend on this mapping.
            For i = 1 To 11
                Me.cboLength.Items.Add(i)
            Next i

            ' A stored length outside 1 to 11, such as 0, falls back to index 0, which is length
            ' 1.
            If (CURRENT_CODE_LENGTH >= 1) And (CURRENT_CODE_LENGTH <= 11) Then
                Me.cboLength.SelectedIndex = CURRENT_CODE_LENGTH - 1
            Else
                Me.cboLength.SelectedIndex = 0
            End If

            ' FoundConflicts is read only here, so the caller must set it before the form loads.
            If (Me.FoundConflicts = True) Then
                Me.ControlBox = False
                Me.Text = "Dial Code Length CONFLICTS FOUND"
                Me.lblMsg.Text = "Conflicting Dial Code lengths were found." & vbNewLine & "Please select the dial code length that should be used by all devices in this system."
                Me.cmdCancel.Visible = False
                ' Centers OK in the space left by the hidden Cancel button. For example, a form
                ' width of 300 and a button width of 75 give 225 / 2 = 112.5, which CInt rounds to
                ' 112.
                Me.cmdOK.Left = CInt((Me.Width - Me.cmdOK.Width) / 2)
                ' Runs after the current length was preselected, so choosing the most used length
                ' overrides that preselection.
                SetNumConflicts()
            Else
                Me.ControlBox = True
                Me.Text = "Dial Code Length"
                Me.lblMsg.Text = "Please select the dial code length that should be used by all devices in this system."
                Me.cmdCancel.Visible = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' In conflict mode Cancel does nothing even if it is triggered, so only a successful
            ' OK closes the dialog.
            If (Me.FoundConflicts = False) Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim box_cond As DataItems.BoxConditions
        Dim boxes() As DataItems.dbBox
        Dim bRet As Boolean
        Dim NewDialCodeLen As Integer
        Dim i As Integer
        Dim nBoxes As Integer
        Dim macNum As String
        Dim Msg As String
        Dim nResult As Integer
        Dim bRetVal As Boolean
        Dim NoErrors As Boolean

        Try
            NoErrors = False

            ' Both buttons stay disabled during the database work so a second click cannot start
            ' another run. The Finally block enables them again.
            Me.cmdOK.Enabled = False
            Me.cmdCancel.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' The length comes from the index, not the item text, so relabelled entries still
            ' work. No selection gives index -1, which becomes 0 and is rejected below.
            NewDialCodeLen = Me.cboLength.SelectedIndex + 1

            If (NewDialCodeLen < 1 Or NewDialCodeLen > 11) Then
                Msg = "A valid dial code length must be selected"
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Invalid Data")
            Else
                'If there are no conflicts, then make sure they are really changing the dial code length
                '   and ask for confirmation
                If (Me.FoundConflicts = True) Then
                    nResult = MsgBoxResult.Yes
                Else
                    Msg = "Set all devices to have a dial code length of " & NewDialCodeLen & " ?"
                    nResult = MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Exclamation, "Set Dial Code Length")
                End If

                If (nResult = MsgBoxResult.Yes) Then
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    box_cond = New DataItems.BoxConditions
                    box_cond.UseScanState = True
                    box_cond.ScanState = ScanStates.StateLoaded

                    ' Only devices in the loaded scan state are read and updated.
                    bRet = dbAccess.GetBoxes(boxes, nBoxes, box_cond)

                    If (bRet = False) Then
                        Msg = "Dial code lengths could not be set for all devices."
                        MsgBox(Msg, MsgBoxStyle.Exclamation, "Data Error")
                    Else
                        ' The global length changes before the per-device writes, so it is kept
                        ' even if some of those writes fail.
                        CURRENT_CODE_LENGTH = NewDialCodeLen
                        If (nBoxes > 0) Then
                            For i = 0 To nBoxes - 1
                                ' Devices already at the new length are not rewritten and are not
                                ' flagged for update.
                                If (boxes(i).DialCodeLength <> NewDialCodeLen) Then
                                    macNum = boxes(i).MacNum
                                    bRet = dbAccess.SetBoxDialCodeLength(macNum, NewDialCodeLen)
                                    If (bRet = True) Then
                                        ' The update flag is set only after the length write
                                        ' succeeds. A failed write does not stop the loop or
                                        ' prevent the dialog from closing.
                                        bRetVal = dbAccess.SetBoxUpdateRequired(True, macNum)
                                        frmMaine.DefInstance.SetUpdateRequired(True, macNum)
                                    End If
                                End If
                            Next i
                        End If
                        NoErrors = True
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.cmdCancel.Enabled = True
            Me.cmdOK.Enabled = True

            ' The dialog closes only when the device list was fetched. An invalid choice, a No
            ' answer, a failed fetch or an exception all leave it open.
            If (NoErrors = True) Then
                Me.Close()
            End If
        End Try
    End Sub

    Private Function SetNumConflicts() As Boolean
        Dim box_cond As DataItems.BoxConditions
        Dim boxes() As DataItems.dbBox
        Dim bRet As Boolean
        Dim nBoxes As Integer
        Dim i As Integer
        Dim DialLen As Integer
        Dim stmp As String
        Dim max As Integer
        Dim idxMax As Integer
        ' Eleven slots, 0 to 10, count devices for lengths 1 to 11.
        Dim numconflicts(10) As Integer

        Try
            box_cond = New DataItems.BoxConditions
            box_cond.UseScanState = True
            box_cond.ScanState = ScanStates.StateLoaded

            bRet = dbAccess.GetBoxes(boxes, nBoxes, box_cond)

            If (bRet = True) And (nBoxes > 0) Then
                max = 0
                For i = 0 To nBoxes - 1
                    DialLen = boxes(i).DialCodeLength
                    ' Devices with a stored length outside 1 to 11 are left out of every count.
                    If (DialLen >= 1) And (DialLen <= 11) Then
                        numconflicts(DialLen - 1) += 1
                    End If
                Next i

                For i = 0 To 10
                    If (numconflicts(i) <> 0) Then
                        stmp = CStr(Me.cboLength.Items(i))

                        If (numconflicts(i) = 1) Then
                            stmp = stmp & " - Currently used by " & numconflicts(i) & " device"
                        Else
                            stmp = stmp & " - Currently used by " & numconflicts(i) & " devices"
                        End If

                        ' Only the text changes and the index keeps its meaning. For example,
                        ' length 4 used by 3 devices becomes "4 - Currently used by 3 devices".
                        Me.cboLength.Items(i) = stmp

                        ' The strict comparison keeps the shorter length on a tie. For example, 3
                        ' devices at length 4 and 3 at length 6 leave length 4 selected.
                        If (numconflicts(i) > max) Then
                            max = numconflicts(i)
                            Me.cboLength.SelectedIndex = i
                        End If
                    End If
                Next i

                SetNumConflicts = True

            Else
                SetNumConflicts = False
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetNumConflicts = False
        End Try
    End Function
End Class
