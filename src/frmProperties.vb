Option Strict On
Option Explicit On 

Public Class frmProperties

#Region " Variables "

    ''' <summary>
    ''' This is set through MacNum before the form loads. LoadData, SaveData and every database call
    ''' use it as the key.
    ''' </summary>
    Private m_MacNum As String
    Private m_DevType As Integer
    Private InfoChanged As Boolean

    ' This is so I can call subs in this form with out 
    '  having to respond to events because I set something
    '  not just meant to respond to the user changing 
    '  somthing
    Private IgnoreClicks As Boolean

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        IgnoreClicks = True
        InitializeComponent()
        IgnoreClicks = False

    End Sub

#Region " Form Subs "

#Region " Display "

    Private Sub frmProperties_Load(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles MyBase.Load
        Try

            Dim item As Integer

            ' Filling the combos and setting SelectedIndex raises SelectedIndexChanged, which must
            ' not count as an edit.
            IgnoreClicks = True

            SetChangedState(False)

            ' Set up the Log Level Combo
            'Fill this numbers 1 - 3
            cboLogLevel.Items.Clear()
            For item = 1 To 3
                cboLogLevel.Items.Add(item)
            Next

            cboLogLevel.SelectedIndex = 0

            ' Set up the Box Time Zone Combo
            cboBoxTimeZone.Items.Clear()
            cboBoxTimeZone.Items.Add(New clsItemForList(0, modDeviceInfo.GetTimeZoneDesc(0)))
            cboBoxTimeZone.Items.Add(New clsItemForList(1, modDeviceInfo.GetTimeZoneDesc(1)))
            cboBoxTimeZone.Items.Add(New clsItemForList(2, modDeviceInfo.GetTimeZoneDesc(2)))
            cboBoxTimeZone.Items.Add(New clsItemForList(3, modDeviceInfo.GetTimeZoneDesc(3)))
            cboBoxTimeZone.SelectedIndex = 0


            ' Set the max length of the Comments
            txtComments.MaxLength = 1000

            ' LoadData turns IgnoreClicks off when it finishes, so any control change made after
            ' this call would count as a user edit.
            LoadData()

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        Finally

            IgnoreClicks = False

        End Try

    End Sub

#End Region

#Region " Get / Set "

    Public Property MacNum() As String
        Get
            MacNum = m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property

#End Region

#Region " Buttons / Check Boxes / Menu Events "

    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                        Handles cmdCancel.Click
        Try

            ' Cancel discards edits by reloading from the database, which also clears the changed
            ' state.
            LoadData()

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        End Try
    End Sub

#End Region

#Region " Control Value Changes "

    Private Sub SetInfoChanged(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                            Handles txtBoxName.TextChanged, _
                                                    cboLogLevel.SelectedIndexChanged, _
                                                    cboBoxTimeZone.SelectedIndexChanged, _
                                                    txtComments.TextChanged
        Try

            If Not IgnoreClicks Then
                SetChangedState(True)
            End If

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        End Try
    End Sub

#End Region

#Region " Key Presses "

    Private Sub txtBoxName_KeyPress(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                        Handles txtBoxName.KeyPress

        Try

            Dim Key As Integer

            Key = Asc(e.KeyChar)
            modUtility.Allow_ToolString_Only(Key)

            ' A key code of 0 after the filter drops the keystroke.
            If Key = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

            ' On error the keystroke is dropped rather than passed through.
            e.Handled = True

        End Try

    End Sub

#End Region

#End Region

#Region " Data Subs "

    Public Function LoadData() As Boolean

        Try

            Dim Box As DataItems.dbBox
            Dim Comment As DataItems.dbComments
            Dim RowIsBad As Boolean

            LoadData = False

            ' Clearing and filling the controls raises the change events, and without this flag
            ' the form would look edited straight after loading.
            IgnoreClicks = True

            'Clear Old Info
            txtBoxName.Text = ""
            cboLogLevel.SelectedIndex = 0
            cboBoxTimeZone.SelectedIndex = 0
            txtComments.Text = ""

            ' Check the type so we know which label to show and to add the max length
            m_DevType = modVIP102.dbAccess.GetDeviceType(m_MacNum)

            ' This is to determine weather this device uses a host name or 
            '  a Box name because if the station supports a host name it 
            '  does not support a device name.
            If (DEVINFO(m_DevType).UseHostName) Then
                ' If the Device supports host name, set the ability to enter 
                '  24 characters into the name
                txtBoxName.MaxLength = 24
                lblBoxName.Text = "Host Name:"
            Else
                ' If the station uses a device name show that label instead of the Host one
                txtBoxName.MaxLength = 19
                lblBoxName.Text = "Device Name:"
            End If

            ' check for the easy way out
            If m_MacNum = "" Then
                ' If there is no mac number for this station then 
                '  just get out, because something is really wrong.
                LoadData = True
                Exit Function
            End If

            RowIsBad = False

            'Get Info
            If Not dbAccess.GetBox(Box, m_MacNum) Then
                RowIsBad = True
            Else
                'Put Info on Form
                txtBoxName.Text = Box.BoxName
                ' The stored log level is a zero-based index into the 1-3 list, so 0 shows "1" and
                ' 2 shows "3". A value of 3 or more leaves the first entry selected.
                If Box.LogLevel < cboLogLevel.Items.Count Then
                    cboLogLevel.SelectedIndex = Box.LogLevel
                End If
                ' The time zone is selected by its stored value, unlike the log level, which is
                ' selected by index.
                SelectComboByValue(cboBoxTimeZone, Box.BoxTimeZone)
            End If

            If Not dbAccess.GetComments(Comment, m_MacNum) Then
                RowIsBad = True
            Else
                txtComments.Text = Comment.Comments
            End If

            ' True only if both the box row and the comments were read. Whatever was read is still
            ' shown.
            If Not RowIsBad Then LoadData = True
            Exit Function

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        Finally

            ' This runs even after an exception, so the Save and Cancel buttons always end up
            ' disabled after a load.
            SetChangedState(False)
            IgnoreClicks = False

        End Try

    End Function
    'Save Change to DB
    Public Function SaveData(ByRef MsgShown As Boolean) As Boolean

        Try

            Dim TimeZone As Integer
            Dim DoneWithErrors As Boolean
            Dim boxname As String
            Dim comments As String
            Dim AtLeastOneWasSaved As Boolean
            Dim NewLogLevel As Integer

            SaveData = False

            MsgShown = False

            'Is there new Info on screen?
            If Not InfoChanged Then
                ' If there is not just get outta here for a simple return of true
                SaveData = True
                Exit Function
            End If

            'Verify new Info
            If Not VerifyData(MsgShown) Then Exit Function

            'Save Info
            '
            DoneWithErrors = False
            AtLeastOneWasSaved = False
            Cursor = Cursors.WaitCursor

            boxname = txtBoxName.Text
            ' The index is saved, not the number shown. Showing "2" stores 1, which matches how
            ' LoadData reads it back.
            NewLogLevel = cboLogLevel.SelectedIndex
            If NewLogLevel < 0 Then NewLogLevel = 0
            If cboBoxTimeZone.SelectedIndex >= 0 Then
                ' The time zone is saved as the item's value (0-3), not its position in the list.
                ' With nothing selected, TimeZone keeps its default of 0.
                TimeZone = CType(cboBoxTimeZone.SelectedItem, clsItemForList).ItemVal
            End If
            If TimeZone < 0 Then TimeZone = 0

            'Set new Info in db
            ' change the log level
            If dbAccess.SetBoxLogLevel(m_MacNum, NewLogLevel) Then
                ' The DB DLL Set this box ID to true for grabbing the info to the box on update
                AtLeastOneWasSaved = True
            Else
                DoneWithErrors = True
            End If

            'change the time zone
            If dbAccess.SetBoxTimeZone(m_MacNum, TimeZone) Then
                ' The DB DLL Set this box ID to true for the update data to the box
                ' As of 5/9/2005 the time zone is linked to the reset command so it
                ' leaves itself on for the reset and on the new setting, so it is OK
                ' to have it marked as changed when leaving. the special case of time 
                ' zone on the reset and things like that will cover all that.
                AtLeastOneWasSaved = True
            Else
                DoneWithErrors = True
            End If

            'Change the Box Name
            If dbAccess.SetBoxName(m_MacNum, boxname) Then
                ' The DB DLL Set this box ID to true for the update data to the box
                AtLeastOneWasSaved = True
                ' This is used to tell the main form that the station 
                '  name has changed so I put it in the frame and the combo
                frmMaine.DefInstance.UpdateBoxDesc(m_MacNum, boxname)
            Else
                DoneWithErrors = True
            End If

            'Change the Comments
            comments = txtComments.Text
            ' Text assigned in code is not limited by MaxLength, so the 1000-character cap is
            ' applied again here. Only the first 1000 characters are kept.
            If comments.Length > 1000 Then
                comments = Mid(comments, 1, 1000)
            End If
            If dbAccess.AddEditComments(m_MacNum, comments) Then
                ' The DB DLL Set this box ID to true for the update data to the box
                AtLeastOneWasSaved = True
            Else
                DoneWithErrors = True
            End If

            ' The update flag is set only if at least one write succeeded. The changed state is
            ' then cleared even if other writes failed, so those fields are not written again
            ' unless they are edited.
            If AtLeastOneWasSaved Then
                SaveData = dbAccess.SetBoxUpdateRequired(True, m_MacNum)
                ' Both the database row and the main form are marked as needing an update.
                frmMaine.DefInstance.SetUpdateRequired(True, m_MacNum)

                ' There is no changed info to save any more, so turn off
                '  the ability to save and the Cancel button.
                SetChangedState(False)
            End If

            ' This overwrites the result of SetBoxUpdateRequired, so the return value reflects
            ' only the four field writes.
            SaveData = Not DoneWithErrors

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        Finally

            Cursor = Cursors.Default

        End Try

    End Function

#End Region

#Region " Utility Subs "

    ''' <summary>
    ''' This keeps the main form's save option, the Cancel button and InfoChanged in step. It
    ''' returns False on error.
    ''' </summary>
    Private Function SetChangedState(ByVal ChangedState As Boolean) As Boolean

        ' this is to make sure that we are disabling and enabling the things 
        '  that will allow this form to save or not save if there is nothing
        '  to really save.

        Try

            ' Enable or disable the ability to save info
            frmMaine.DefInstance.SetUpdatePossible(ChangedState)
            ' If the info change is saveable then we must also be able to cancel any changes
            cmdCancel.Enabled = ChangedState
            ' Set the global info changed so we know when to save or not save and when 
            '  to check in change state.
            Me.InfoChanged = ChangedState

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

            Return False

        End Try

    End Function

    Private Function VerifyData(ByRef MsgShown As Boolean) As Boolean

        Try

            Dim errmsg As String
            Dim errcontrol As Control = Nothing
            Dim Result As Boolean
            Dim boxname As String

            Cursor = Cursors.WaitCursor

            Result = False
            MsgShown = False

            'Perform Verification
            errmsg = ""

            If errmsg = "" And Not MsgShown Then
                boxname = FixStringForTool(txtBoxName.Text)
                ' Writing the cleaned name back means the saved name is exactly what the user now
                ' sees. It also raises TextChanged, which leaves the changed state on.
                txtBoxName.Text = boxname
                ' These limits repeat the MaxLength set in LoadData (24 for a host name, 19 for a
                ' device name), in case the cleaned text is longer.
                If DEVINFO(m_DevType).UseHostName Then
                    If boxname.Length > 24 Then
                        errmsg = "The Host Name cannot contain more than " & 24 & " characters."
                        errcontrol = txtBoxName
                    End If
                ElseIf boxname.Length > 19 Then
                    errmsg = "The Device Name cannot contain more than " & 19 & " characters."
                    errcontrol = txtBoxName
                End If
            End If

            'Generate Message
            If errmsg = "" And Not MsgShown Then
                VerifyData = True
            Else
                If Not MsgShown Then
                    'give error message
                    MsgShown = True
                    Cursor = Cursors.Default
                    MsgBox(errmsg, MsgBoxStyle.Exclamation, "Invalid Data")
                End If
                'select control for focus
                If Not errcontrol Is Nothing Then
                    ' Only an enabled control can take the focus.
                    If errcontrol.Enabled Then errcontrol.Focus()
                End If
            End If

        Catch ex As Exception

            modVIP102.ErrorLog.WriteException(ex)

        Finally

            Cursor = Cursors.Default

        End Try

    End Function

#End Region

End Class
