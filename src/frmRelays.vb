' A Windows form for viewing and editing the relays of one device, identified by MacNum, one relay
' at a time, with a horizontal scroll bar choosing the zero-based relay number. Load fills the
' fixed choice lists, sizes the scroll bar and calls LoadData. LoadData reads the device type to
' choose between a standard panel (channel and function) and an extended panel (name, default
' state, follow relay, monitor interval), then reads that relay through dbAccess. Edits mark the
' form changed through SetChangedState, which also tells the main form an update is possible.
' Moving to another relay calls SaveData first, and only moves on when saving succeeds or the user
' agrees to drop the edits. IgnoreClicks is raised while code fills the controls, so those changes
' are not counted as edits, and a hash table indexes the follow list so a renamed relay's entry
' can be relabelled after a save.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class frmRelays
    ''' <summary>
    ''' Caps the monitor interval's hours field. At exactly 24 hours the minutes, seconds and
    ''' millisecond fields are forced to zero, which matches the 86,400,000 ms ceiling in SaveData.
    ''' </summary>
    Private Const MAX_HOURS As Integer = 24
    ''' <summary>
    ''' Positions of the fields inside the comma-separated follow item tag built by BuildFollowTag:
    ''' the item's list position, the MAC string and the relay number. Only IndexItem is read in
    ''' this class.
    ''' </summary>
    Private Const IndexItem As Integer = 0
    Private Const IndexMac As Integer = 1
    Private Const IndexRelay As Integer = 2

    ' +--------------+
    ' | Local Members|
    ' +--------------+
    Private m_MacNum As String
    ''' <summary>
    ''' Zero-based relay number currently shown, and the value the scroll bar is put back to when
    ''' the user refuses to leave unsaved edits. Setting RelayNum before the form loads picks the
    ''' starting relay.
    ''' </summary>
    Private m_RelayNum As Integer
    ''' <summary>
    ''' Device type as last read by LoadData. SaveData uses it to decide which record shape to
    ''' write.
    ''' </summary>
    Private m_DevType As Integer
    ''' <summary>
    ''' List index of a temporary "NOT DETECTED" follow entry, added for a follow target that is not
    ''' in the database list, or -1 when there is none. LoadData removes it when a later relay no
    ''' longer needs it.
    ''' </summary>
    Private m_MissingFollow As Integer
    ''' <summary>
    ''' Maps the key from BuildHashKey (MAC and relay number) to that relay's follow list item, so
    ''' ChangeFollowItemName can find and relabel the item after a save.
    ''' </summary>
    Private m_FollowHT As Hashtable
    ''' <summary>
    ''' True once the user has edited a field since the last load or save. SaveData writes nothing
    ''' while it is False.
    ''' </summary>
    Private InfoChanged As Boolean
    ''' <summary>
    ''' Set while code fills controls, so that their change events neither mark the data as changed
    ''' nor trigger navigation to another relay.
    ''' </summary>
    Private IgnoreClicks As Boolean
    '
    Public Sub New()
        MyBase.New()
        ' Control properties set inside InitializeComponent can raise change events, and these
        ' must not count as user edits.
        IgnoreClicks = True
        InitializeComponent()
        IgnoreClicks = False
    End Sub
    '
    Private Sub frmRelays_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' The flag stays raised for the whole load, and the Finally block lowers it again even
            ' after an exception.
            IgnoreClicks = True
            m_DevType = 0
            m_MissingFollow = -1
            m_FollowHT = New Hashtable
            'Set default state
            SetChangedState(False)
            cmdCancel.Visible = False
            GroupBoxRelay.Visible = False
            'populate functions
            cboFunction.Items.Clear()
            ' The numeric value is what SelectComboByValue matches on load and what SaveData
            ' stores as RelayFunction.
            cboFunction.Items.Add(New clsItemForList(0, "Activate on Call"))
            cboFunction.Items.Add(New clsItemForList(1, "Follow DTMF"))
            cboFunction.Items.Add(New clsItemForList(2, "Activate on DTMF"))
            cboFunction.Items.Add(New clsItemForList(6, "Follow Input"))
            'populate default states
            cboDefState.Items.Clear()
            ' The string value is stored as DefState in the extended relay record and matched by
            ' SelectStrComboByValue on load.
            cboDefState.Items.Add(New clsItemForStrList("OPEN", "Open"))
            cboDefState.Items.Add(New clsItemForStrList("CLOSED", "Closed"))
            cboDefState.Items.Add(New clsItemForStrList("OPEN_DISABLED", "Open / Disabled"))
            cboDefState.Items.Add(New clsItemForStrList("CLOSED_DISABLED", "Closed / Disabled"))
            'Set text values
            lblMaxMonitor.Text = "( " & MAX_HOURS & " hours max )"
            txtName.MaxLength = 30
            txtHours.MaxLength = 2
            txtMins.MaxLength = 2
            txtSecs.MaxLength = 2
            'Fill array for mS combobox
            cboMS.Items.Clear()
            cboMS.Items.Add(0)
            Dim i As Integer
            For i = 250 To 1000 - 1 Step 250
                cboMS.Items.Add(i)
            Next i
            'Set scrollbar
            HScrollBar1.Minimum = 0
            HScrollBar1.SmallChange = 1
            HScrollBar1.LargeChange = 1
            ' The scroll bar value is the zero-based relay number, and with no relays the range
            ' collapses to 0. A starting relay beyond the last one falls back to relay 0: for
            ' example, 8 relays give Maximum 7, so RelayNum 10 starts at 0. Setting Value here
            ' raises ValueChanged, but IgnoreClicks is still True, so nothing is saved or
            ' reloaded.
            Dim NumRelays As Integer
            NumRelays = dbAccess.GetNumRelays(m_MacNum)
            If NumRelays = 0 Then
                HScrollBar1.Maximum = 0
                HScrollBar1.Value = 0
            Else
                HScrollBar1.Maximum = NumRelays - 1
                If m_RelayNum > HScrollBar1.Maximum Then
                    HScrollBar1.Value = 0
                Else
                    HScrollBar1.Value = m_RelayNum
                End If
            End If
            ' True rebuilds the follow list from the database, which happens only here. Cancel and
            ' relay navigation reuse the list already built.
            LoadData(True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try
    End Sub 'frmRelay_Load
    '
    Public Property MacNum() As String 'frmRelay
        Get
            MacNum = m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property 'frmRelay
    '
    Public Property RelayNum() As Integer 'frmRelay
        Get
            RelayNum = m_RelayNum
        End Get
        Set(ByVal Value As Integer)
            m_RelayNum = Value
        End Set
    End Property 'frmRelay
    '
    Private Sub cmdAddRelay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddRelay.Click
        Try
            Dim frmAdd As New frmAddRelayEntry
            Dim i, RelayNo As Integer
            Dim tString, DialCode As String
            ' The dialog returns a dial code and a one-based relay number. An empty dial code
            ' means nothing is added.
            frmAdd.ShowDialog()
            DialCode = frmAdd.DialCode
            RelayNo = frmAdd.RelayNum
            frmAdd.Dispose()
            frmAdd = Nothing
            If DialCode.Length > 0 Then
                'Adjust for 0-based relays
                RelayNo -= 1
                If RelayNo >= 0 Then
                    Dim Found As Boolean
                    Dim sMatch As String
                    Found = False
                    ' sMatch uses the same "code-relay" format as the ItemVal built in
                    ' AddFollowItem, so an entry that already exists is selected rather than
                    ' duplicated. For example, code 12 with relay 3 in the dialog gives "12-2".
                    sMatch = DialCode & "-" & RelayNo
                    If cboFollowRelay.Items.Count > 0 Then
                        For i = 0 To cboFollowRelay.Items.Count - 1
                            tString = DirectCast(cboFollowRelay.Items(i), clsItemForStrList).ItemVal
                            If tString = sMatch Then
                                cboFollowRelay.SelectedIndex = i
                                Found = True
                                Exit For
                            End If
                        Next i
                    End If
                    'Only add if it doesn't already exist
                    If Not Found Then
                        Dim newIndex As Integer = -1
                        ' The item is added with an empty MAC, so its tag carries no MAC and no
                        ' hash entry is made for it. Selecting it raises
                        ' Combo_SelectedIndexChanged, which marks the relay as changed.
                        newIndex = AddFollowItem(DialCode, RelayNo, "NOT DETECTED", "")
                        If newIndex >= 0 Then
                            cboFollowRelay.SelectedIndex = newIndex
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'cmdAddRelay_Click
    '
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Reloads the current relay from the database without rebuilding the follow list,
            ' which discards any edits. LoadData's Finally block then clears the changed state.
            LoadData(False)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'cmdCancel_Click
    '
    Private Sub cboMS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboMS.SelectedIndexChanged
        Try
            If Not IgnoreClicks Then SetChangedState(True)
            ' At the 24-hour limit any millisecond choice is pushed back to 0, because SaveData
            ' clamps the total to exactly 24 hours.
            If Val(txtHours.Text) >= MAX_HOURS Then cboMS.SelectedIndex = 0
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'cboMS_SelectedIndexChanged
    '
    Private Sub Combo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFollowRelay.SelectedIndexChanged, cboDefState.SelectedIndexChanged, cboFunction.SelectedIndexChanged, cboChannel.SelectedIndexChanged
        Try
            ' One handler serves four combos. Its only job is to mark the data as changed when a
            ' user, not code, changes the selection.
            If Not IgnoreClicks Then SetChangedState(True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'Combo_SelectedIndexChanged
    '
    Private Sub HScrollBar1_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HScrollBar1.ValueChanged
        Try
            'Only display new relay if the scrollbar has actually been moved
            If Not IgnoreClicks AndAlso HScrollBar1.Value <> m_RelayNum Then
                Dim GotMsgOK As Boolean
                Dim MsgShown As Boolean
                Dim DoDisplay As Boolean
                'Default true unless error
                DoDisplay = True
                ' SaveData returns True when nothing has changed, so moving between relays without
                ' edits goes straight to display.
                GotMsgOK = SaveData(MsgShown)
                If Not GotMsgOK Then
                    ' When a message was already shown, the failure counts as a cancel: the bar is
                    ' silently put back to the current relay and the new relay is not displayed.
                    If MsgShown Then
                        'msg was displayed and use selected to cancel the change
                        'So, reset the current relay number
                        IgnoreClicks = True
                        'desire new value will still be set here
                        If (m_RelayNum >= HScrollBar1.Minimum) And (m_RelayNum <= HScrollBar1.Maximum) Then
                            'this triggers the change from here
                            HScrollBar1.Value = m_RelayNum
                            'only retry once.  this exit will halt the change
                            DoDisplay = False
                        End If
                        ' The reset is done with IgnoreClicks raised, so setting the bar back does
                        ' not re-enter this save logic.
                        IgnoreClicks = False
                    Else
                        'no error msg is displayed.  this is an internal error in the program coding
                        Dim tMsg As String
                        tMsg = "The data for the current relay could not be saved.  Do you want to continue?"
                        ' No is the default button (DefaultButton2), so pressing Enter keeps the
                        ' user on the unsaved relay. Answering Yes drops the edits and moves on to
                        ' the new relay.
                        Dim response As Integer = MsgBox(tMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Data Error")
                        If response = MsgBoxResult.No Then
                            'Do not display, and reset to original value
                            IgnoreClicks = True
                            If (m_RelayNum >= HScrollBar1.Minimum) And (m_RelayNum <= HScrollBar1.Maximum) Then
                                'this triggers the change from here
                                HScrollBar1.Value = m_RelayNum
                                'only retry once.  this exit will halt the change
                                DoDisplay = False
                            End If
                            IgnoreClicks = False
                        End If
                    End If
                End If
                ' The global LAST_RELAY_NUM follows the current relay, and LoadData(False) refills
                ' the fields without rebuilding the follow list.
                If DoDisplay Then
                    m_RelayNum = HScrollBar1.Value
                    LAST_RELAY_NUM = m_RelayNum
                    LoadData(False)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'HScrollBar1_Change
    '
    Private Sub HandleKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _
cboChannel.KeyDown, _
cboDefState.KeyDown, _
cboFunction.KeyDown, _
cboFollowRelay.KeyDown, _
cboMS.KeyDown, _
txtHours.KeyDown, _
txtMins.KeyDown, _
txtSecs.KeyDown, _
txtName.KeyDown
        Try
            ' PageUp and PageDown in any edit field step to the previous or next relay by changing
            ' the scroll bar. That runs HScrollBar1_ValueChanged, including its save check. The
            ' Minimum and Maximum checks keep the value in range.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.PageUp Or eventArgs.KeyCode = System.Windows.Forms.Keys.PageDown Then
                Dim tVal As Integer
                tVal = HScrollBar1.Value
                If eventArgs.KeyCode = System.Windows.Forms.Keys.PageUp Then
                    If tVal <> HScrollBar1.Minimum Then
                        HScrollBar1.Value = tVal - 1
                    End If
                Else
                    If tVal <> HScrollBar1.Maximum Then
                        HScrollBar1.Value = tVal + 1
                    End If
                End If
                ' Marking the key handled stops it from also acting inside the focused control.
                eventArgs.Handled = True
                'Select text if applicable
                If Me.ActiveControl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                    DirectCast(Me.ActiveControl, System.Windows.Forms.TextBox).SelectionStart = 0
                    DirectCast(Me.ActiveControl, System.Windows.Forms.TextBox).SelectionLength = Len(Me.ActiveControl.Text)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'HandleKeyDown
    '
    Private Sub txtName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        Try
            ' The keystroke is dropped when KeyAscii is 0 after the filter call. An exception also
            ' drops it.
            Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
            Allow_ToolString_Only(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            eventArgs.Handled = True
        End Try
    End Sub 'txtName_KeyPress
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Try
            If Not IgnoreClicks Then SetChangedState(True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selecting all the text on focus means a typed digit replaces the old value instead of adding
    ''' to it, which matters with MaxLength 2.
    ''' </summary>
    Private Sub TextBox_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHours.GotFocus, txtMins.GotFocus, txtSecs.GotFocus
        Try
            Dim tText As TextBox
            tText = CType(eventSender, TextBox)
            tText.SelectionStart = 0
            tText.SelectionLength = tText.Text.Length
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub 'TextBox_GotFocus
    '
    Private Sub TextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtHours.KeyPress, txtMins.KeyPress, txtSecs.KeyPress
        Try
            ' The same drop rule as txtName_KeyPress applies, with the digit filter used instead.
            Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
            Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            eventArgs.Handled = True
        End Try
    End Sub 'TextBox_KeyPress
    '
    Private Sub txtHours_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHours.TextChanged
        ' Empty or non-digit text is rewritten to "0", which raises TextChanged again with valid
        ' text. A value over 24 is clamped to 24, and that re-entry then zeroes the other fields.
        Try
            If Not IgnoreClicks Then SetChangedState(True)
            Dim tVal As String
            Dim tHour As Integer
            tVal = txtHours.Text
            If Len(tVal) = 0 Then
                txtHours.Text = "0"
            ElseIf AllDigits(tVal) = False Then
                txtHours.Text = "0"
            Else
                tHour = Val(tVal)
                ' For example, typing 30 becomes "24", and the handler's second pass with 24 sets
                ' minutes, seconds and the millisecond choice to 0.
                If tHour > MAX_HOURS Then
                    txtHours.Text = CStr(MAX_HOURS)
                ElseIf tHour = MAX_HOURS Then
                    txtMins.Text = "0"
                    txtSecs.Text = "0"
                    cboMS.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub 'txtHours_TextChanged
    '
    Private Sub txtMins_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMins.TextChanged
        Try
            If Not IgnoreClicks Then SetChangedState(True)
            ' At the 24-hour cap, minutes are held at 0 and no further checks are made.
            If Val(txtHours.Text) >= MAX_HOURS Then
                txtMins.Text = "0"
                Exit Sub
            End If
            Dim tVal As String
            Dim tMin As Integer
            tVal = txtMins.Text
            If Len(tVal) = 0 Then
                txtMins.Text = "0"
            ElseIf AllDigits(tVal) = False Then
                txtMins.Text = "0"
            Else
                tMin = Val(tVal)
                ' Minutes over 59 roll over into the hours field. For example, 75 leaves 15
                ' minutes and adds one hour. With MaxLength 2 the largest entry is 99, so one
                ' added hour is always enough. Setting txtHours runs its handler, which may clamp
                ' hours to 24 and zero the minutes.
                If tMin > 59 Then
                    ' Adjust minutes
                    tMin = tMin Mod 60
                    txtMins.Text = LeadingZeros(CStr(tMin), 2)
                    ' Adjust hours
                    txtHours.Text = CStr(Val(txtHours.Text) + 1)
                End If
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub 'txtMins_TextChanged
    '
    Private Sub txtSecs_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSecs.TextChanged
        Try
            If Not IgnoreClicks Then SetChangedState(True)
            ' At the 24-hour cap, seconds are held at 0.
            If Val(txtHours.Text) >= MAX_HOURS Then
                txtSecs.Text = "0"
                Exit Sub
            End If
            Dim tVal As String
            Dim tSec As Integer
            tVal = txtSecs.Text
            If Len(tVal) = 0 Then
                txtSecs.Text = "0"
            ElseIf AllDigits(tVal) = False Then
                txtSecs.Text = "0"
            Else
                tSec = Val(tVal)
                ' Seconds over 59 roll over: 90 leaves 30 seconds and adds one minute. If minutes
                ' then reach 60, the minutes handler carries the overflow into hours.
                If tSec > 59 Then
                    ' Adjust seconds
                    tSec = tSec Mod 60
                    txtSecs.Text = LeadingZeros(CStr(tSec), 2)
                    ' Adjust minutes
                    txtMins.Text = CStr(Val(txtMins.Text) + 1)
                End If
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub 'txtSecs_TextChanged
    '
    Private Function AddFollowItem(ByVal DialCode As String, ByVal RelayNo As Integer, ByVal RelayDesc As String, ByVal MacStr As String) As Integer
        Try
            Dim tDesc As String
            Dim tVal As String
            Dim i As Integer
            Dim tTag As String
            i = -1
            tVal = DialCode & "-" & RelayNo
            tDesc = "Code " & DialCode & " - Relay " & CStr(RelayNo + 1)
            If RelayDesc.Length > 0 Then
                tDesc &= " : ( " & RelayDesc & " )"
            End If
            ' The item count before Add is the index the new item receives, so the tag's first
            ' field is the item's own position. ChangeFollowItemName relies on this to replace the
            ' item in place.
            tTag = BuildFollowTag(cboFollowRelay.Items.Count, MacStr, RelayNo)
            i = cboFollowRelay.Items.Add(New clsItemForStrList(tVal, tDesc, tTag))
            Return i
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Produces "index,MAC,relay". ExtractTagValue reads it back by field position using IndexItem,
    ''' IndexMac and IndexRelay.
    ''' </summary>
    Private Function BuildFollowTag(ByVal Index As Integer, ByVal MacStr As String, ByVal RelayNo As Integer) As String
        Try
            Dim tTag As String
            ' Assemble Tag info
            tTag = CStr(Index) & "," & MacStr & "," & CStr(RelayNo)
            Return tTag
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The key is "MAC,relay", so each MAC and relay pair maps to a single key. A repeated pair
    ''' makes Hashtable.Add throw in FillFollowList, and that fill then returns False.
    ''' </summary>
    Private Function BuildHashKey(ByVal MacStr As String, ByVal RelayNo As Integer) As String
        Try
            Dim tStr As String
            tStr = MacStr & "," & RelayNo
            Return tStr
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Relabels a relay's entry in the follow list after its name has been saved. The item is found
    ''' through the hash table, the text after the colon is rewritten, and the item is written back
    ''' at the index stored in its tag. Returns True only when the text actually changed.
    ''' </summary>
    Private Function ChangeFollowItemName(ByVal MacStr As String, ByVal RelayNo As Integer, ByVal NewName As String) As Boolean
        Try
            Dim RetVal As Integer
            Dim RetStr As String
            Dim FollowClass As clsItemForStrList
            Dim fDesc As String
            Dim Found As Boolean
            Dim hVal As String
            Dim Index As Integer
            Dim fTag As String
            Dim IndexStr As String
            Found = False
            ' Build the hash key
            hVal = BuildHashKey(MacStr, RelayNo)
            ' Find it in the hash
            If hVal.Length > 0 AndAlso m_FollowHT.Contains(hVal) Then
                FollowClass = m_FollowHT(hVal)
                If FollowClass IsNot Nothing Then
                    RetStr = FollowClass.ItemDesc
                    ' Put in the values
                    fDesc = RetStr
                    fTag = FollowClass.ItemTag
                    ' Pull the index
                    IndexStr = ExtractTagValue(fTag, IndexItem)
                    If Len(IndexStr) > 0 Then
                        Index = Val(IndexStr)
                        'Format the description
                        RetVal = InStr(fDesc, ":")
                        If Len(NewName) > 0 Then
                            If RetVal > 0 Then
                                fDesc = Microsoft.VisualBasic.Left$(fDesc, RetVal) & " ( " & NewName & " )"
                            Else
                                fDesc = fDesc & " : ( " & NewName & " )"
                            End If
                        Else
                            'Remove name
                            If RetVal > 0 Then
                                ' An empty name removes the colon and everything after it, then
                                ' trims the trailing space, leaving "Code 5 - Relay 3".
                                fDesc = Trim(Microsoft.VisualBasic.Left$(fDesc, RetVal - 1))
                            End If
                        End If
                        ' The item is written back only when the text differs. Putting it into
                        ' Items again makes the combo redraw the new text. The hash table holds
                        ' the same object, so both views stay in step.
                        If StrComp(fDesc, RetStr) <> 0 Then
                            'Update the hash
                            FollowClass.ItemDesc = fDesc
                            'update the box
                            cboFollowRelay.Items.Item(Index) = FollowClass
                            m_FollowHT(hVal) = FollowClass
                            Found = True
                        End If
                    End If
                End If
            End If
            Return Found
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Splits the tag on commas and returns the requested field. An empty tag, or one with too few
    ''' fields, gives "". For example, "4,ABC,2" with field 0 returns "4".
    ''' </summary>
    Private Function ExtractTagValue(ByVal ItemTag As String, ByVal IndexToGet As Integer) As String
        Try
            Dim ResultValue As String
            ResultValue = ""
            If Len(ItemTag) > 0 Then
                Dim tArray() As String = Nothing
                tArray = Split(ItemTag, ",", -1, CompareMethod.Binary)
                'Verify the requested entry exists
                If tArray.Length > IndexToGet Then ResultValue = tArray(IndexToGet)
            End If
            Return ResultValue
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the follow list. It clears the hash table and the list, adds "Off" at index 0, then
    ''' adds and hashes each relay returned by GetAllRelays848Ext. Returns False if the read fails
    ''' or any item or key fails, but keeps adding the remaining items after a per-item failure.
    ''' </summary>
    Private Function FillFollowList() As Boolean
        Try
            Dim NumRelay As Integer
            Dim i As Integer
            Dim TagString As String
            Dim Result As Integer
            Dim Hashkey As String
            Dim Success As Boolean
            Success = True
            ' Clearing the list also removes any temporary "NOT DETECTED" item, so its remembered
            ' index is reset.
            m_MissingFollow = -1
            m_FollowHT.Clear()
            cboFollowRelay.Items.Clear()
            ' EndUpdate is in the Finally block, so the combo repaints even when an exception ends
            ' the fill.
            cboFollowRelay.BeginUpdate()
            'Set off relay
            TagString = BuildFollowTag(0, "", 0)
            cboFollowRelay.Items.Add(New clsItemForStrList("OFF", "Off", TagString))
            ' Populate the follow relay list
            Dim RelayArray() As DataItems.dbRelay848Ext = Nothing
            If Not dbAccess.GetAllRelays848Ext(RelayArray, NumRelay) Then
                Success = False
            ElseIf NumRelay >= 0 Then
                For i = 0 To NumRelay - 1
                    Result = -1
                    Result = AddFollowItem(RelayArray(i).ParentCode, RelayArray(i).RelayNum, RelayArray(i).Description, RelayArray(i).MacNum)
                    If Result < 0 Then
                        Success = False
                    Else
                        Hashkey = BuildHashKey(RelayArray(i).MacNum, RelayArray(i).RelayNum)
                        If Hashkey.Length > 0 Then
                            ' The same item object is stored in the hash table, so later
                            ' description changes are seen through both the list and the table.
                            m_FollowHT.Add(Hashkey, cboFollowRelay.Items(Result))
                        Else
                            Success = False
                        End If
                    End If
                Next i
            End If
            Return Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            cboFollowRelay.EndUpdate()
        End Try
    End Function
    ''' <summary>
    ''' Resets every field to its default, then overlays the values read for the current relay. The
    ''' panel shown depends on DEVINFO for the device type. Returns True when the relay was read or
    ''' MacNum is empty. A failed read leaves through Exit Function with False. The Finally block
    ''' clears the changed state and IgnoreClicks, so loading never counts as an edit.
    ''' </summary>
    Public Function LoadData(ByVal BuildFollowRelay As Boolean) As Boolean
        Dim RetVal As Boolean = False
        Try
            ' Load up the individual box info
            ' Set flag
            Dim lfDeviceType As Integer
            Dim i As Integer
            Dim SearchVal As String
            Dim missingIndex As Integer
            Dim Cnt As Integer
            IgnoreClicks = True
            lfDeviceType = dbAccess.GetDeviceType(m_MacNum)
            m_DevType = lfDeviceType
            ' DEVINFO is indexed by device type. SaveData makes the same panel choice through
            ' m_DevType.
            If DEVINFO(lfDeviceType).Use848Values Then
                Panel848.Visible = True
                PanelStandard.Visible = False
            Else
                Panel848.Visible = False
                PanelStandard.Visible = True
            End If
            If BuildFollowRelay Then
                FillFollowList()
            End If
            Dim tNum As Integer
            tNum = dbAccess.GetNumChannels(m_MacNum)
            cboChannel.Items.Clear()
            ' Items are the numbers 1 to N, while the stored channel is the zero-based index, so a
            ' relay channel of 0 selects "1".
            For i = 1 To tNum
                'This list in 1 based - not 0 based
                cboChannel.Items.Add(i)
            Next i
            If cboChannel.Items.Count > 0 Then
                cboChannel.SelectedIndex = 0
            End If
            If cboFunction.Items.Count > 0 Then
                cboFunction.SelectedIndex = 0
            End If
            If cboDefState.Items.Count > 0 Then
                cboDefState.SelectedIndex = 0
            End If
            If cboFollowRelay.Items.Count > 0 Then
                cboFollowRelay.SelectedIndex = 0
            End If
            txtName.Text = ""
            txtHours.Text = "0"
            txtMins.Text = "0"
            txtSecs.Text = "0"
            ' Index 1 is 250 ms, the minimum interval SaveData enforces. The text handlers still
            ' validate these defaults, but IgnoreClicks stops them from marking a change.
            If cboMS.Items.Count > 0 Then
                cboMS.SelectedIndex = 1
            End If
            ' When LAST_RELAY_NUM is 0 the bar returns to relay 0. SetNumRelays then copies the
            ' bar value into m_RelayNum, so the relay read below always matches the bar.
            If LAST_RELAY_NUM = 0 Then
                HScrollBar1.Value = 0
            End If
            ' Besides sizing the bar, this sets m_RelayNum, which the caption and the database
            ' reads below depend on.
            SetNumRelays()
            GroupBoxRelay.Text = "Relay " & CStr(m_RelayNum + 1)
            lblScroll.Text = CStr(m_RelayNum + 1) & " of " & CStr(HScrollBar1.Maximum + 1)
            ' With no device chosen, only the defaults are shown, and that counts as success.
            If m_MacNum = "" Then
                RetVal = True
            Else
                Dim relayStandard As DataItems.dbRelay
                Dim relay848 As DataItems.dbRelay848
                If Not DEVINFO(lfDeviceType).Use848Values Then
                    If Not dbAccess.GetRelay(relayStandard, m_MacNum, m_RelayNum) Then
                        Exit Function
                    Else
                        ' Fill in relay info
                        If cboChannel.Items.Count > 0 AndAlso relayStandard.Channel < cboChannel.Items.Count Then
                            cboChannel.SelectedIndex = relayStandard.Channel
                        End If
                        SelectComboByValue(cboFunction, relayStandard.RelayFunction)
                        RetVal = True
                    End If
                Else
                    Dim curFollowIndex As Integer
                    Dim curFollow As String
                    If Not dbAccess.GetRelay848(relay848, m_MacNum, m_RelayNum) Then
                        Exit Function
                    Else
                        ' Fill in relay info
                        txtName.Text = relay848.Description
                        SelectStrComboByValue(cboDefState, relay848.DefState)
                        curFollowIndex = -1
                        ' The search value must match the ItemVal format from AddFollowItem: "OFF"
                        ' or "code-relay".
                        If relay848.FollowCode = "OFF" Then
                            curFollow = "OFF"
                        Else
                            curFollow = relay848.FollowCode & "-" & relay848.FollowRelay
                        End If
                        ' When the target is found, an earlier temporary entry at another index is
                        ' removed. Index 0 is always Off, so a temporary entry never sits there.
                        If cboFollowRelay.Items.Count > 0 Then
                            For i = 0 To cboFollowRelay.Items.Count - 1
                                SearchVal = DirectCast(cboFollowRelay.Items(i), clsItemForStrList).ItemVal
                                ' Set combobox follow selection
                                If SearchVal = curFollow Then
                                    curFollowIndex = i
                                    cboFollowRelay.SelectedIndex = i
                                    Exit For
                                End If
                            Next i
                        End If
                        ' Handle the "old" item before loading the object
                        If curFollowIndex >= 0 Then
                            'There is an entry
                            'Check to see if there is an old one to clean up
                            If m_MissingFollow > 0 AndAlso m_MissingFollow <> curFollowIndex Then
                                'Remove the item's entry
                                cboFollowRelay.Items.RemoveAt(m_MissingFollow)
                                'update the missing Index
                                m_MissingFollow = -1
                            End If
                        Else
                            'there is no follow item in the list - add a temp one
                            If m_MissingFollow > 0 Then
                                'Remove the previous one that is not matching
                                cboFollowRelay.Items.RemoveAt(m_MissingFollow)
                                'update the missing Index
                                m_MissingFollow = -1
                            End If
                            'Don't use hash table for bogus item
                            missingIndex = -1
                            ' When the target is not in the list, any earlier temporary entry is
                            ' removed first. A new NOT DETECTED entry with an empty MAC is then
                            ' added and remembered in m_MissingFollow, so the next load can remove
                            ' it. For example, relay 1 follows an unknown code and gets a
                            ' temporary entry at index 9. Moving to relay 2, which follows OFF,
                            ' removes index 9.
                            missingIndex = AddFollowItem(relay848.FollowCode, relay848.FollowRelay, "NOT DETECTED", "")
                            If missingIndex >= 0 Then
                                'Put in the non-existent item here
                                cboFollowRelay.SelectedIndex = missingIndex
                                'update the missing Index
                                m_MissingFollow = missingIndex
                            End If
                        End If
                        ' Splits milliseconds into hours, minutes, seconds and a remainder. For
                        ' example, 3,723,500 gives 1 hour (leaving 123,500), 2 minutes (leaving
                        ' 3,500), 3 seconds and 500 ms. Once the remainder reaches 0, later blocks
                        ' are skipped and their fields keep "0".
                        Dim Interval As Integer
                        Interval = relay848.MonitorInterval
                        If Interval > 0 Then
                            Cnt = Interval \ (3600 * 1000)
                            If Cnt > 0 Then
                                Interval = Interval Mod (3600 * 1000)
                            Else
                                Cnt = 0
                            End If
                            txtHours.Text = CStr(Cnt)
                        End If
                        If Interval > 0 Then
                            Cnt = Interval \ (60 * 1000)
                            If Cnt > 0 Then
                                Interval = Interval Mod (60 * 1000)
                            Else
                                Cnt = 0
                            End If
                            txtMins.Text = CStr(Cnt)
                        End If
                        If Interval > 0 Then
                            Cnt = Interval \ 1000
                            If Cnt > 0 Then
                                Interval = Interval Mod (1000)
                            Else
                                Cnt = 0
                            End If
                            txtSecs.Text = CStr(Cnt)
                        End If
                        ' Get mS combobox selection
                        If cboMS.Items.Count > 0 Then
                            For i = 0 To cboMS.Items.Count - 1
                                ' Check for mS match
                                If Val(cboMS.Items(i)) = Interval Then
                                    cboMS.SelectedIndex = i
                                    Exit For
                                End If
                            Next i
                        End If
                        RetVal = True
                    End If
                End If
            End If
            Return RetVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        Finally
            SetChangedState(False)
            IgnoreClicks = False
        End Try
    End Function
    ''' <summary>
    ''' Writes only when InfoChanged is set. It builds a standard or extended record from the
    ''' controls, and after a successful write marks the box as needing an update both in the
    ''' database and on the main form, then clears the changed state. MsgShown is reset to False
    ''' here and not set anywhere else in this method.
    ''' </summary>
    Public Function SaveData(ByRef MsgShown As Boolean) As Boolean
        Dim RetVal As Boolean
        Try
            Dim i As Integer
            Dim rtTotalmS As Integer
            Dim findVal As String
            Dim newName As String
            RetVal = False
            MsgShown = False
            If Not InfoChanged Then
                RetVal = True
            Else
                Me.Cursor = Cursors.WaitCursor
                If Not DEVINFO(m_DevType).Use848Values Then
                    Dim relay As New DataItems.dbRelay
                    relay.MacNum = m_MacNum
                    relay.RelayNum = m_RelayNum
                    If cboChannel.SelectedIndex >= 0 Then
                        ' The channel is stored as the zero-based combo index, the inverse of
                        ' LoadData.
                        relay.Channel = cboChannel.SelectedIndex
                    End If
                    If cboFunction.SelectedIndex >= 0 Then
                        relay.RelayFunction = CType(cboFunction.SelectedItem, clsItemForList).ItemVal
                    End If
                    RetVal = dbAccess.UpdateRelay(relay)
                Else
                    Dim relay848 As New DataItems.dbRelay848
                    relay848.MacNum = m_MacNum
                    relay848.RelayNum = m_RelayNum
                    ' The name is passed through FixStringForTool before storing, and that same
                    ' fixed name is used to relabel the follow list.
                    newName = FixStringForTool(txtName.Text)
                    relay848.Description = newName
                    If cboDefState.SelectedIndex >= 0 Then
                        relay848.DefState = CType(cboDefState.SelectedItem, clsItemForStrList).ItemVal
                    End If
                    If cboFollowRelay.SelectedIndex >= 0 Then
                        findVal = CType(cboFollowRelay.SelectedItem, clsItemForStrList).ItemVal
                    End If
                    ' Nothing selected leaves findVal empty, which is saved as OFF.
                    If findVal = "OFF" Or Len(findVal) = 0 Then
                        relay848.FollowCode = "OFF"
                        relay848.FollowRelay = 0
                    Else
                        ' Splits at the first hyphen, so "12-2" gives code "12" and relay 2. A
                        ' hyphen at the first or last position, meaning no code or no relay, is
                        ' saved as OFF.
                        i = InStr(findVal, "-")
                        If i <= 1 Or i = Len(findVal) Then
                            relay848.FollowCode = "OFF"
                            relay848.FollowRelay = 0
                        Else
                            relay848.FollowCode = Microsoft.VisualBasic.Left(findVal, i - 1)
                            relay848.FollowRelay = Val(Microsoft.VisualBasic.Mid(findVal, i + 1))
                        End If
                    End If
                    ' For example, 1 h, 2 min, 3 s and 500 ms total 3,723,500 ms. The total is
                    ' clamped to the range 250 to 86,400,000 (24 hours), so an all-zero interval
                    ' is saved as 250.
                    rtTotalmS = 0
                    rtTotalmS += 3600 * 1000 * Val(txtHours.Text)
                    rtTotalmS += 60 * 1000 * Val(txtMins.Text)
                    rtTotalmS += 1000 * Val(txtSecs.Text)
                    If cboMS.SelectedIndex >= 0 Then
                        rtTotalmS += Val(cboMS.SelectedItem)
                    End If
                    'Check values
                    If rtTotalmS < 250 Then
                        rtTotalmS = 250
                    ElseIf rtTotalmS > 86400000 Then
                        rtTotalmS = 86400000
                    End If
                    relay848.MonitorInterval = rtTotalmS
                    RetVal = dbAccess.UpdateRelay848(relay848)
                    If RetVal Then
                        ' The result is not checked, because the call only refreshes the follow
                        ' list text.
                        ChangeFollowItemName(m_MacNum, m_RelayNum, newName)
                    End If
                End If
                If RetVal Then
                    ' The overall result becomes that of SetBoxUpdateRequired, while the main form
                    ' is told about the update regardless.
                    RetVal = dbAccess.SetBoxUpdateRequired(True, m_MacNum)
                    frmMaine.DefInstance.SetUpdateRequired(True, m_MacNum)
                    SetChangedState(False)
                End If
            End If
            Return RetVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return RetVal
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Mirrors the changed flag to the main form's update-possible state and to the Cancel button,
    ''' then stores it in InfoChanged.
    ''' </summary>
    Private Function SetChangedState(ByVal ChangedState As Boolean) As Boolean
        Try
            frmMaine.DefInstance.SetUpdatePossible(ChangedState)
            cmdCancel.Enabled = ChangedState
            InfoChanged = ChangedState
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the relay count again and sets the bar's range. The bar is enabled only when there is
    ''' more than one relay, and with no relays the edit group and Cancel are hidden.
    ''' </summary>
    Private Function SetNumRelays() As Boolean
        Try
            Dim NumRelays As Integer
            NumRelays = dbAccess.GetNumRelays(m_MacNum)
            If NumRelays = 0 Then
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = 0
                HScrollBar1.Enabled = False
                GroupBoxRelay.Visible = False
                cmdCancel.Visible = False
            Else
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = NumRelays - 1
                HScrollBar1.Enabled = IIf(NumRelays > 1, True, False)
                GroupBoxRelay.Visible = True
                cmdCancel.Visible = True
            End If
            ' The current relay is taken from the bar after its range is set, which keeps
            ' m_RelayNum and the global LAST_RELAY_NUM within the device's relays.
            m_RelayNum = HScrollBar1.Value
            LAST_RELAY_NUM = m_RelayNum

            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function
End Class
