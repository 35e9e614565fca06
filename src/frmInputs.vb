' Edits the input settings of one device, one input at a time, with a horizontal scroll bar
' choosing which input is shown. The caller sets MacNum and InputNum before the form loads. Load
' then builds the fixed combo lists, sizes the scroll bar from the database and calls LoadData.
' Moving the scroll bar, or pressing Page Up or Page Down in an edit control, first calls SaveData
' for the input being left and then LoadData for the new one, unless the save fails and the user
' chooses to stay. There are two layouts: a standard panel (channel, function, type), and a panel
' for devices whose DEVINFO entry sets Use848Values (name, priority, send state, handshake and a
' control relay or relay group). IgnoreClicks stops change tracking while code fills controls, and
' InfoChanged, set through SetChangedState, decides whether SaveData writes anything.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VIP102Tool.DataItems

Public Class frmInputs
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Device key passed to every dbAccess call. It must be set through MacNum before the form
	''' loads, and an empty value makes LoadData show defaults without reading an input.
	''' </summary>
	Private m_MacNum As String
	''' <summary>
	''' Zero-based index of the input on screen. Before Load it holds the requested start input;
	''' afterwards it follows the scroll bar and is compared against it to detect real moves.
	''' </summary>
	Private m_InputNum As Integer
	''' <summary>
	''' DEVINFO index for the device, refreshed on every LoadData.
	''' </summary>
	Private m_DevType As Integer
	''' <summary>
	''' Index in cboControl of a placeholder entry that LoadData added for a destination missing
	''' from the relay lists, or -1 when there is none; it lets a later load remove that placeholder
	''' again.
	''' </summary>
	Private m_MissingControl As Integer
	'-Local Variables------------------------------------------------
	Private InfoChanged As Boolean
	
	'-"Ignore" Variables---------------------------------------------
	Private IgnoreClicks As Boolean

    Public Sub New()
        MyBase.New()
        ' The designer code sets control properties that raise TextChanged and
        ' SelectedIndexChanged. With IgnoreClicks set, those events do not mark the form as
        ' changed.
        IgnoreClicks = True
        InitializeComponent()
        IgnoreClicks = False
    End Sub

	Private Sub frmInputs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Held for the whole load so that filling combos and positioning the scroll bar
            ' neither mark the data changed nor run the ValueChanged save-and-load path; Finally
            ' clears it even after an error.
            IgnoreClicks = True

            'Initialize data values
            m_DevType = 0
            m_MissingControl = -1
            SetChangedState(False)

            'Initialize Visibility
            cmdCancel.Visible = False
            GroupBoxInput.Visible = False

            'Build Type box
            cboType.Items.Clear()
            ' The index of these two entries is what gets stored as InputType, so Open is 0 and
            ' Closed is 1.
            cboType.Items.Add("Open")
            cboType.Items.Add("Closed")

            'Build Priority box
            cboPriority.Items.Clear()
            ' The first argument is the value later read back through ItemVal. LoadData matches it
            ' against the stored Priority and SaveData writes it; the order decides the default
            ' picked at index 0.
            cboPriority.Items.Add(New clsItemForStrList("LO", "Low"))
            cboPriority.Items.Add(New clsItemForStrList("MED", "Medium"))
            cboPriority.Items.Add(New clsItemForStrList("HI", "High"))

            'Build SendState box
            cboSendState.Items.Clear()
            cboSendState.Items.Add(New clsItemForStrList("OPEN", "Open"))
            cboSendState.Items.Add(New clsItemForStrList("CLOSED", "Closed"))
            cboSendState.Items.Add(New clsItemForStrList("DISABLED", "Disabled"))

            'Set txtName maximum length
            txtName.MaxLength = 30

            HScrollBar1.Minimum = 0
            HScrollBar1.SmallChange = 1
            ' With LargeChange set to 1, the highest value a user can scroll to equals Maximum, so
            ' every input index from 0 to NumInputs - 1 can be reached.
            HScrollBar1.LargeChange = 1
            Dim NumInputs As Integer = dbAccess.GetNumInputs(m_MacNum)
            If NumInputs = 0 Then
                HScrollBar1.Maximum = 0
                HScrollBar1.Value = 0
            Else
                ' Values are zero-based input indexes. For example, 8 inputs give a range of 0 to
                ' 7, and a requested InputNum of 10 falls back to input 0 before LoadData(True)
                ' builds the relay list and shows that input.
                HScrollBar1.Maximum = NumInputs - 1
                '-Set scroll bar to m_InputNum
                If m_InputNum > HScrollBar1.Maximum Then
                    HScrollBar1.Value = 0
                Else
                    HScrollBar1.Value = m_InputNum
                End If
            End If

            'Load data
            LoadData(True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try
	End Sub

    '-Public Properties-------------------------------------------
    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal value As String)
            m_MacNum = value
        End Set
    End Property

    ''' <summary>
    ''' Zero-based. Load reads it only to position the scroll bar; after that it reports the input
    ''' currently displayed.
    ''' </summary>
    Public Property InputNum() As Integer
        Get
            Return m_InputNum
        End Get
        Set(ByVal value As Integer)
            m_InputNum = value
        End Set
    End Property

    '-Subroutines-------------------------------------------------
    Private Sub cmdAddRelay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddRelay.Click
        Try
            Dim Ndx As Integer
            Dim Found As Boolean
            Dim CompStr As String
            Dim NewControl As String
            Dim NewVal As Integer
            Dim NewRelayName As String
            Dim RelayRecord As dbRelay848Ext = Nothing

            'Show the dialog that asks for the 848 to add.
            Dim frmAdd As New frmAddRelayEntry
            ' ShowDialog blocks until the dialog closes, so DialCode and RelayNum are read
            ' afterwards. An empty DialCode means nothing was chosen and the method does nothing.
            frmAdd.ShowDialog()
            Dim ParentCode As String = frmAdd.DialCode
            Dim RelayNum As Integer = frmAdd.RelayNum
            frmAdd.Dispose()
            frmAdd = Nothing

            If ParentCode.Length > 0 Then
                ' The dialog's relay number is treated as one-based and the stored one as
                ' zero-based. For example, code "A1" with relay 3 becomes "A1-2", the same value
                ' format FillControlList uses, so an existing entry is found and selected instead
                ' of added twice.
                RelayNum = RelayNum - 1
                If RelayNum >= 0 Then
                    '-Does the relay exists?
                    Found = False
                    NewControl = ParentCode & "-" & RelayNum
                    If cboControl.Items.Count > 0 Then
                        For Ndx = 0 To (cboControl.Items.Count - 1)
                            CompStr = CType(cboControl.Items.Item(Ndx), clsItemForStrList).ItemVal
                            If CompStr = NewControl Then
                                cboControl.SelectedIndex = Ndx
                                Found = True
                                Exit For
                            End If
                        Next Ndx
                    End If

                    ' Unknown relays are appended with a "NOT DETECTED" description so they can
                    ' still be chosen. Unlike LoadData's placeholder they are not recorded in
                    ' m_MissingControl, so they stay in the list until FillControlList rebuilds
                    ' it.
                    If Not Found Then
                        '-Add the relay to the list of available relays.
                        RelayRecord = New dbRelay848Ext
                        RelayRecord.ParentCode = ParentCode
                        RelayRecord.RelayNum = RelayNum
                        RelayRecord.Description = "NOT DETECTED"

                        NewRelayName = RelayRecord.ToString
                        '-Add relay...
                        NewVal = -1
                        ' Setting SelectedIndex raises SelectedIndexChanged, which marks the input
                        ' as changed, so the next save writes the new destination.
                        NewVal = cboControl.Items.Add(New clsItemForStrList(NewControl, NewRelayName))
                        If NewVal >= 0 Then
                            cboControl.SelectedIndex = NewVal
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Reloads the current input from the database without rebuilding the relay list.
            ' LoadData's Finally clears the changed state, which disables this button again.
            LoadData(False)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	Private Sub HScrollBar1_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HScrollBar1.ValueChanged
        Try
            Dim LoadInputData As Boolean
            Dim MsgShown As Boolean
            Dim msg As String
            Dim Resp As Integer

            ' The handler is skipped while code moves the bar. The equality check also stops it
            ' when a failed save puts the bar back on m_InputNum.
            If IgnoreClicks Then Exit Sub
            If HScrollBar1.Value = m_InputNum Then Exit Sub

            LoadInputData = True

            '-Try to save this input data
            Dim SaveStatus As Boolean = SaveData(MsgShown)
            ' If saving fails, the bar returns to the input being edited. This happens silently
            ' when SaveData already showed a message, or after the user answers No. The range
            ' check keeps the Value assignment from throwing; if m_InputNum lies outside the
            ' range, the new input is loaded anyway.
            If Not SaveStatus Then
                If MsgShown Then
                    IgnoreClicks = True
                    If m_InputNum >= HScrollBar1.Minimum And m_InputNum <= HScrollBar1.Maximum Then
                        HScrollBar1.Value = m_InputNum
                        LoadInputData = False
                    End If
                    IgnoreClicks = False
                Else
                    msg = "The data for the current input could not be saved.  Do you want to continue?"
                    ' DefaultButton2 makes No the default answer, so pressing Enter keeps the user
                    ' on the unsaved input.
                    Resp = MsgBox(msg, CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, MsgBoxStyle), "Data Error")
                    If Resp = MsgBoxResult.No Then
                        IgnoreClicks = True
                        If m_InputNum >= HScrollBar1.Minimum And m_InputNum <= HScrollBar1.Maximum Then
                            HScrollBar1.Value = m_InputNum
                            LoadInputData = False
                        End If
                        IgnoreClicks = False
                    End If
                End If
            End If

            ' Only now does m_InputNum follow the bar, so SaveData above still wrote to the input
            ' being left. LAST_INPUT_NUM is updated to the same index.
            If LoadInputData Then
                '-Save the value of the scroll bar to m_InputNum
                m_InputNum = HScrollBar1.Value
                LAST_INPUT_NUM = m_InputNum

                LoadData(False)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	Private Sub HandleKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboType.KeyDown, cboPriority.KeyDown, cboSendState.KeyDown, cboFunction.KeyDown, cboControl.KeyDown, txtName.KeyDown, cboChannel.KeyDown
        Try
            ' Page Up and Page Down step to the previous or next input from any edit control. The
            ' resulting ValueChanged event runs the usual save-then-load sequence, and at either
            ' end of the range nothing moves.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.PageUp Or eventArgs.KeyCode = System.Windows.Forms.Keys.PageDown Then
                '-Move the scroll bar
                Dim CurVal As Integer = HScrollBar1.Value
                If eventArgs.KeyCode = System.Windows.Forms.Keys.PageUp Then
                    'Page up
                    If CurVal <> HScrollBar1.Minimum Then HScrollBar1.Value = CurVal - 1
                Else
                    'Page Down
                    If CurVal <> HScrollBar1.Maximum Then HScrollBar1.Value = CurVal + 1
                End If

                '-Un-select the current control text
                eventArgs.Handled = True
                ' Handled stops the combo box or text box from acting on the key itself. The type
                ' test matches only a plain TextBox, whose reloaded text is then fully selected so
                ' that typing replaces it.
                With Me.ActiveControl
                    If .GetType Is GetType(TextBox) Then
                        CType(Me.ActiveControl, TextBox).SelectionStart = 0
                        CType(Me.ActiveControl, TextBox).SelectionLength = Len(Me.ActiveControl.Text)
                    End If
                End With
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	Private Sub txtName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        Try
            Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
            ' A result of 0 from the helper marks the character as not allowed, and the keystroke
            ' is discarded. Any error also discards the key.
            Allow_ToolString_Only(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            eventArgs.Handled = True
        End Try
	End Sub
	
	Private Sub SetInfoChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtName.TextChanged, cboChannel.SelectedIndexChanged, cboFunction.SelectedIndexChanged, cboType.SelectedIndexChanged, chkGroupHandshake.CheckedChanged, cboPriority.SelectedIndexChanged, cboSendState.SelectedIndexChanged, cboControl.SelectedIndexChanged
        Try
            ' One handler serves every editable control, so any user edit enables Cancel and makes
            ' the next SaveData write. Changes made by code while IgnoreClicks is set are not
            ' counted.
            If Not IgnoreClicks Then SetChangedState(True)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
	End Sub
	
	'-Function to fill the control relay combo box
    Private Function FillControlList() As Boolean
        Try
            '-Init variables
            m_MissingControl = -1
            ' Clearing also drops entries added by cmdAddRelay or LoadData. Index 0 is then always
            ' the "None" entry with an empty value, which LoadData matches when an input has no
            ' destination and SaveData stores as an empty DestCode.
            cboControl.Items.Clear()

            '-Disable updating the combo box
            cboControl.BeginUpdate()

            '-Load the lists
            Dim OK As Boolean = True

            '====Add a relay "NONE" entry
            cboControl.Items.Add(New clsItemForStrList("", "None"))

            '====Get the 848 Relay list.
            Dim RelayList() As dbRelay848Ext = Nothing
            Dim ListSize As Integer
            ' A failed relay read sets the result to False but still goes on to load relay groups.
            ' A ListSize of 0 adds nothing.
            If Not dbAccess.GetAllRelays848Ext(RelayList, ListSize) Then
                OK = False
            Else
                If ListSize >= 0 Then
                    Dim Ndx As Integer
                    Dim DescStr As String
                    Dim CodeStr As String
                    For Ndx = 0 To ListSize - 1
                        DescStr = RelayList(Ndx).ToString()
                        ' Single relays get the value "ParentCode-RelayNum" and groups only their
                        ' DialCode, which lets SaveData tell them apart by whether a dash is
                        ' present.
                        CodeStr = RelayList(Ndx).ParentCode & "-" & RelayList(Ndx).RelayNum
                        cboControl.Items.Add(New clsItemForStrList(CodeStr, DescStr))
                    Next Ndx
                End If
            End If

            '====Get the Relay Group list.
            Dim RelayGrpList() As dbRelayGroup = Nothing
            ' ListSize is reused as the output count for the group list.
            If Not dbAccess.GetAllRelayGroups(RelayGrpList, ListSize) Then
                OK = False
            Else
                If ListSize >= 0 Then
                    Dim Ndx As Integer
                    Dim DescStr As String
                    Dim CodeStr As String
                    For Ndx = 0 To ListSize - 1
                        DescStr = RelayGrpList(Ndx).ToString()
                        CodeStr = RelayGrpList(Ndx).DialCode
                        cboControl.Items.Add(New clsItemForStrList(CodeStr, DescStr))
                    Next Ndx
                End If
            End If
            ' True only when both lists were read.
            Return OK
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            '-Enable updating the combo box
            cboControl.EndUpdate()
        End Try
    End Function

    '-Function to load the data for this input
    Public Function LoadData(ByVal BuildControlRelay As Boolean) As Boolean
        Dim DataLoaded As Boolean
        Try
            DataLoaded = False
            IgnoreClicks = True

            '-Get the Device Type
            m_DevType = dbAccess.GetDeviceType(m_MacNum)
            ' Switches panels and, for standard devices, refills the function list before the
            ' defaults below pick index 0.
            SetDeviceType(m_DevType)

            '-Fill the Control List (only when necessary)
            If BuildControlRelay Then FillControlList()

            '-Get the number of channels for this device (defaults to zero (0))
            Dim NumChannels As Integer = dbAccess.GetNumChannels(m_MacNum)
            ' The channel combo shows 1 to NumChannels while the stored channel is the zero-based
            ' index, so a stored channel 2 shows as 3.
            Dim Ndx As Integer
            cboChannel.Items.Clear()
            For Ndx = 1 To NumChannels
                cboChannel.Items.Add(Ndx)
            Next Ndx

            '-Init the input info
            txtName.Text = ""
            ' Every field is first reset to its first entry, so values from the previous input
            ' never carry over when the record cannot be read or a field does not apply to the
            ' device.
            chkGroupHandshake.Checked = False
            If cboChannel.Items.Count > 0 Then cboChannel.SelectedIndex = 0
            If cboType.Items.Count > 0 Then cboType.SelectedIndex = 0
            If cboFunction.Items.Count > 0 Then cboFunction.SelectedIndex = 0
            If cboPriority.Items.Count > 0 Then cboPriority.SelectedIndex = 0
            If cboSendState.Items.Count > 0 Then cboSendState.SelectedIndex = 0
            If cboControl.Items.Count > 0 Then cboControl.SelectedIndex = 0

            '-Set range for value (based on LAST_INPUT_NUM)
            If LAST_INPUT_NUM = 0 Then HScrollBar1.Value = 0

            '-Set value of m_InputNum
            SetNumInputs()

            '-Set the groupbox text and the scroll bar label
            GroupBoxInput.Text = "Input " & CType(m_InputNum + 1, String)
            ' m_InputNum has just been taken from the scroll bar by SetNumInputs. Both numbers are
            ' shown one-based, so input index 4 of 8 inputs reads "Input 5" and "5 of 8".
            lblScroll.Text = CStr(m_InputNum + 1) & " of " & CStr(HScrollBar1.Maximum + 1)

            '-Load the input info
            If m_MacNum = "" Then
                ' With no device set, the reset defaults count as loaded.
                DataLoaded = True
            Else
                If Not DEVINFO(m_DevType).Use848Values Then
                    '-Regular Device
                    Dim Input As dbInput = Nothing
                    ' A failed read leaves the defaults in place and the method returns False.
                    If dbAccess.GetInput(Input, m_MacNum, m_InputNum) Then
                        If DEVINFO(m_DevType).HasInputChannel Then
                            If cboChannel.Items.Count > 0 Then
                                ' A stored index beyond the list keeps the default selection
                                ' instead of throwing.
                                If Input.Channel < cboChannel.Items.Count Then
                                    cboChannel.SelectedIndex = Input.Channel
                                End If
                            End If
                        End If
                        SelectComboByValue(cboFunction, Input.InputFunction)
                        If DEVINFO(m_DevType).HasInputType Then
                            If Input.InputType < cboType.Items.Count Then
                                cboType.SelectedIndex = Input.InputType
                            End If
                        End If
                        DataLoaded = True
                    End If
                Else
                    '-Device that uses relay entries for its inputs.
                    Dim InputLoaded As Boolean = True

                    Dim Input As dbInput848 = Nothing
                    If Not dbAccess.GetInput848(Input, m_MacNum, m_InputNum) Then
                        InputLoaded = False
                    Else
                        txtName.Text = Input.Description
                        chkGroupHandshake.Checked = Input.GroupHandshake
                        SelectStrComboByValue(cboPriority, Input.Priority)
                        SelectStrComboByValue(cboSendState, Input.SendState)

                        '-Select the control relay in the combobox.
                        Dim CompStr As String = ""
                        Dim SelInd As Integer = -1
                        ' Builds the same value format as FillControlList: empty for no
                        ' destination (matching "None"), the code alone for a group, or code, dash
                        ' and relay number for a single relay. For example, code "A1" with relay 2
                        ' gives "A1-2".
                        If Input.DestCode.Length > 0 Then
                            CompStr = Input.DestCode
                            If Not Input.DestGroup Then
                                CompStr = CompStr & "-" & Input.DestRelay
                            End If
                        End If
                        If cboControl.Items.Count > 0 Then
                            For Ndx = 0 To (cboControl.Items.Count - 1)
                                If CType(cboControl.Items.Item(Ndx), clsItemForStrList).ItemVal = CompStr Then
                                    SelInd = Ndx
                                    cboControl.SelectedIndex = Ndx
                                    Exit For
                                End If
                            Next Ndx
                        End If

                        If SelInd >= 0 Then
                            ' Index 0 is always "None", so a placeholder index is always above 0.
                            ' A placeholder left from a previous input is removed once the current
                            ' destination is found at another index, so "NOT DETECTED" entries do
                            ' not pile up.
                            If (m_MissingControl > 0 And m_MissingControl <> SelInd) Then
                                cboControl.Items.RemoveAt(m_MissingControl)
                                m_MissingControl = -1
                            End If
                        Else
                            If (m_MissingControl > 0) Then
                                cboControl.Items.RemoveAt(m_MissingControl)
                                m_MissingControl = -1
                            End If
                            ' The stored destination is not in the relay lists. A placeholder
                            ' entry is added and selected so the value is visible and, if the
                            ' input is saved, written back as it was; its index is kept so a later
                            ' load can remove it.
                            If Input.DestCode.Length > 0 Then
                                '-Relay does not exist in tool... add it.
                                '-Convert the name to a code.
                                Dim RelayName As String
                                If Input.DestGroup Then
                                    Dim RelayGroup As New dbRelayGroup
                                    RelayGroup.DialCode = Input.DestCode
                                    RelayName = RelayGroup.ToString
                                Else
                                    Dim RelayRecord As New dbRelay848Ext
                                    RelayRecord.ParentCode = Input.DestCode
                                    RelayRecord.RelayNum = Input.DestRelay
                                    RelayRecord.Description = "NOT DETECTED"

                                    RelayName = RelayRecord.ToString
                                End If

                                '-Add relay...
                                Dim NewVal As Integer = -1
                                NewVal = cboControl.Items.Add(New clsItemForStrList(CompStr, RelayName))
                                If NewVal >= 0 Then
                                    cboControl.SelectedIndex = NewVal
                                    m_MissingControl = NewVal
                                End If
                            End If
                            '-If found

                        End If
                        '-Missing relay

                    End If
                    '-Get Input for the 848
                    DataLoaded = InputLoaded
                End If
                '-If device is 848
            End If

            '-Return Status
            Return DataLoaded
        Catch ex As Exception
            ' On error the method returns whatever status had been reached so far.
            ErrorLog.WriteException(ex)
            Return DataLoaded
        Finally
            ' Runs after every load, so a freshly loaded input always starts unchanged with Cancel
            ' disabled.
            SetChangedState(False)
            IgnoreClicks = False
        End Try
	End Function
	
	'-Function to save the data for this input
    Public Function SaveData(ByRef MsgShown As Boolean) As Boolean
        Dim DataSaved As Boolean
        Try
            DataSaved = False
            MsgShown = False

            '-Is data saving needed?
            If Not InfoChanged Then
                DataSaved = True
                Return DataSaved
            End If

            '-The data has changed!
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            If Not DEVINFO(m_DevType).Use848Values Then
                '-Regular Device
                Dim Input As New dbInput

                Input.MacNum = m_MacNum
                Input.InputNum = m_InputNum
                ' Fields that do not apply, or combos with no selection, keep the values of a new
                ' dbInput. The channel is stored as the zero-based combo index that LoadData
                ' selects again.
                If DEVINFO(m_DevType).HasInputChannel AndAlso cboChannel.SelectedIndex >= 0 Then Input.Channel = cboChannel.SelectedIndex
                If cboFunction.SelectedIndex >= 0 Then Input.InputFunction = CType(cboFunction.SelectedItem, clsItemForList).ItemVal
                ' Stores the cboType index: 0 for Open, 1 for Closed.
                If DEVINFO(m_DevType).HasInputType Then Input.InputType = cboType.SelectedIndex
                DataSaved = dbAccess.UpdateInput(Input, m_DevType)
            Else
                '-Device that uses relay entries for its inputs.
                Dim Input As New dbInput848
                Input.MacNum = m_MacNum
                Input.InputNum = m_InputNum
                Input.Description = FixStringForTool(txtName.Text)
                Input.GroupHandshake = chkGroupHandshake.Checked
                If cboPriority.SelectedIndex >= 0 Then Input.Priority = CType(cboPriority.SelectedItem, clsItemForStrList).ItemVal
                If cboSendState.SelectedIndex >= 0 Then Input.SendState = CType(cboSendState.SelectedItem, clsItemForStrList).ItemVal
                '-Set the destination code.
                Input.DestCode = "" : Input.DestRelay = 0 : Input.DestGroup = False

                ' The destination fields were cleared just above, so "None" (an empty value) or a
                ' value that cannot be parsed saves as no destination.
                If cboControl.SelectedIndex >= 0 Then
                    Dim CompStr As String = CType(cboControl.SelectedItem, clsItemForStrList).ItemVal
                    If Len(CompStr) > 0 Then
                        Dim Ndx As Integer
                        ' Parses the value built by FillControlList. No dash means a relay group,
                        ' for example "G5". A dash with text on both sides means a relay, so
                        ' "A1-2" gives DestCode "A1" and DestRelay 2. A leading or trailing dash
                        ' keeps the cleared fields.
                        Ndx = InStr(CompStr, "-")
                        If Ndx = 0 Then
                            Input.DestCode = CompStr
                            Input.DestRelay = 0
                            Input.DestGroup = True
                        ElseIf (Ndx > 1 And Ndx < Len(CompStr)) Then
                            Input.DestCode = Mid(CompStr, 1, Ndx - 1)
                            Input.DestRelay = CInt(Val(Mid(CompStr, Ndx + 1)))
                            Input.DestGroup = False
                        End If
                    End If
                End If

                DataSaved = dbAccess.UpdateInput848(Input)
            End If

            '-Set the flag to indicate if the database is valid.
            If DataSaved Then
                ' After a successful write, both the device and the main form are flagged as
                ' needing an update, and the form returns to the unchanged state.
                dbAccess.SetBoxUpdateRequired(True, m_MacNum)
                frmMaine.DefInstance.SetUpdateRequired(True, m_MacNum)
                SetChangedState(False)
            End If

            Return DataSaved
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return DataSaved
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Function

    '-Function to update local variables and visual controls
    '-based to whether data has been changed.
    Private Function SetChangedState(ByVal ChangedState As Boolean) As Boolean
        Try
            ' The flag goes to the main form and to the Cancel button, and is kept locally for
            ' SaveData.
            frmMaine.DefInstance.SetUpdatePossible(ChangedState)
            cmdCancel.Enabled = ChangedState
            InfoChanged = ChangedState
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Private Function SetDeviceType(ByVal DevType As Integer) As Boolean
        Try
            ' Devices using 848 values show Panel848 and leave cboFunction as it was. Other
            ' devices show PanelStandard, whose channel and type controls appear only when DEVINFO
            ' reports HasInputChannel and HasInputType.
            If DEVINFO(DevType).Use848Values Then
                Panel848.Visible = True
                PanelStandard.Visible = False
            Else
                Panel848.Visible = False
                PanelStandard.Visible = True

                Dim HasPriority As Boolean = DEVINFO(DevType).HasInputChannel
                lblChannel.Visible = HasPriority
                cboChannel.Visible = HasPriority

                Dim HasControlRelay As Boolean = DEVINFO(DevType).HasInputType
                lblType.Visible = HasControlRelay
                cboType.Visible = HasControlRelay

                ' The function list depends on the device type, so it is rebuilt on every load; an
                ' InputFunctions that is Nothing or empty leaves it empty.
                cboFunction.Items.Clear()
                Dim FuncArray As ArrayList = DEVINFO(DevType).InputFunctions
                If Not FuncArray Is Nothing Then
                    If FuncArray.Count > 0 Then
                        Dim Ndx As Integer
                        For Ndx = 0 To FuncArray.Count - 1
                            cboFunction.Items.Add(FuncArray(Ndx))
                        Next
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Private Function SetNumInputs() As Boolean
        Try
            '-Init variables
            Dim NumInputs As Integer = dbAccess.GetNumInputs(m_MacNum)
            ' With no inputs, the bar is disabled and the input fields and Cancel are hidden,
            ' leaving nothing to edit.
            If NumInputs = 0 Then
                '-Initialize HScrollBar1
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = 0
                HScrollBar1.Enabled = False

                '-Hide components
                GroupBoxInput.Visible = False
                cmdCancel.Visible = False
            Else
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = NumInputs - 1
                ' A single input needs no scrolling, so the bar is enabled only for two or more
                ' inputs.
                HScrollBar1.Enabled = IIf(NumInputs > 1, True, False)
                GroupBoxInput.Visible = True
                cmdCancel.Visible = True
            End If

            '-Set value
            m_InputNum = HScrollBar1.Value
            LAST_INPUT_NUM = m_InputNum

            '-Return Values
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function
End Class
