' Edits the settings of one device (identified by MacNum) one channel at a time, with a horizontal
' scroll bar selecting the zero-based channel index. LoadData clears the controls, rebuilds the
' scroll range and shows or hides each field according to what DEVINFO reports for the device
' type, then fills the fields from dbAccess.GetChannel. Any edit marks the form changed through
' SetChangedState. Moving to another channel, by scroll bar or PageUp/PageDown, first calls
' SaveData, which runs VerifyData, writes the channel, updates cache and dial-code references, and
' flags the box for update. IgnoreClicks is raised around programmatic control changes so they
' neither count as edits nor start another save-and-load cycle.
Option Strict On
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports VIP102Tool.DataItems
Public Class frmChannels
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Device key. It must be set before the form loads, since Load and LoadData read the channel
    ''' count, device type and channel data with it. An empty value makes LoadData skip reading
    ''' channel data.
    ''' </summary>
    Public MacNum As String
    ''' <summary>
    ''' Zero-based index of the channel shown. On entry it is the channel to open. Afterwards
    ''' SetNumChannels and the scroll handler keep it equal to HScrollBar1.Value, and the display
    ''' adds 1 to it.
    ''' </summary>
    Public ChannelNum As Integer

    ''' <summary>
    ''' Dial code as last loaded or saved. SaveData compares it with the text box to detect a
    ''' changed code, and passes it as the old code to the cache and reference updates.
    ''' </summary>
    Private m_CurrentCode As String
    ''' <summary>
    ''' True once the user edits a field since the last load or save. While it is False, SaveData
    ''' returns True without touching the database.
    ''' </summary>
    Private InfoChanged As Boolean
    ''' <summary>
    ''' Starts True so that change events raised while the designer code sets up controls are
    ''' ignored; the constructor clears it once setup is done.
    ''' </summary>
    Private IgnoreClicks As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        IgnoreClicks = False

    End Sub

    Private Sub frmChannels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Held True for the whole load, so filling the combo boxes and setting the scroll bar
            ' neither mark the form changed nor trigger the save-and-load in ValueChanged. The
            ' Finally block lowers it even if something throws.
            IgnoreClicks = True
            SetChangedState(False)

            m_CurrentCode = ""
            cmdCancel.Visible = False
            GroupBoxChannel.Visible = False

            cboCodecType.Items.Clear()
            ' Only one codec entry exists, so a stored CodecType of 0 is the only value LoadData
            ' can select.
            cboCodecType.Items.Add("G.711")

            cboNumRings.Items.Clear()
            Dim I As Integer
            ' Offers ring counts 0 to 5, so each item's index equals its count. LoadData and
            ' SaveData rely on this when they use SelectedIndex as NumRings.
            For I = 0 To 5
                cboNumRings.Items.Add(CStr(I))
            Next I

            txtCIDName.MaxLength = 15
            txtCIDNumber.MaxLength = 10

            HScrollBar1.Minimum = 0
            HScrollBar1.SmallChange = 1
            ' A LargeChange of 1 makes a click on the track move exactly one channel. It also lets
            ' the thumb reach Maximum, since a WinForms scroll bar can only be moved to Maximum -
            ' LargeChange + 1.
            HScrollBar1.LargeChange = 1

            Dim NumChannels As Integer
            NumChannels = dbAccess.GetNumChannels(MacNum)
            If NumChannels = 0 Then
                HScrollBar1.Maximum = 0
                HScrollBar1.Value = 0
            Else
                ' Example: 4 channels gives a range of 0 to 3. A requested ChannelNum of 5 is out
                ' of range and opens channel 0 instead, while 2 opens the third channel.
                HScrollBar1.Maximum = CInt(NumChannels - 1)
                If ChannelNum > HScrollBar1.Maximum Then
                    HScrollBar1.Value = 0
                Else
                    HScrollBar1.Value = ChannelNum
                End If
            End If

            ' Value was set while IgnoreClicks was True, so ValueChanged did nothing and the first
            ' channel has to be loaded explicitly here.
            LoadData()

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try

    End Sub


    ''' <summary>
    ''' Discards edits by rereading the current channel from the database; LoadData also clears the
    ''' changed state.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try
            LoadData()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the user moves to another channel. Order matters: the channel being left (still
    ''' ChannelNum) is saved before ChannelNum is replaced, and the scroll bar is put back on the
    ''' old channel if the user stays.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged

        Dim CurrentNum As Integer
        Dim DoLoad As Boolean
        Dim Result As Boolean
        Dim MsgShown As Boolean

        Try

            If IgnoreClicks Then
                Exit Sub
            End If

            ' CurrentNum keeps the target channel, because the save step below may move the scroll
            ' bar.
            CurrentNum = CInt(HScrollBar1.Value)
            ' A value equal to ChannelNum means there is nothing to switch to, as after the thumb
            ' is put back on the old channel.
            If HScrollBar1.Value = ChannelNum Then
                Exit Sub
            End If

            DoLoad = True

            '1st, try to save current stuff
            Result = SaveData(MsgShown)
            ' A failed save with MsgShown True means VerifyData or the references dialog already
            ' told the user, so the move is undone without asking. Otherwise the user is asked
            ' whether to abandon the unsaved data and move on.
            If Not Result Then
                If MsgShown Then
                    If ChannelNum >= HScrollBar1.Minimum And ChannelNum <= HScrollBar1.Maximum Then
                        DoLoad = False
                        ' Raising IgnoreClicks while the thumb is put back keeps this handler from
                        ' running again for the reset.
                        IgnoreClicks = True
                        HScrollBar1.Value = ChannelNum
                        IgnoreClicks = False
                    End If

                Else
                    Dim Msg As String
                    Msg = "The data for the current channel could not be saved.  Do you want to continue?"
                    Dim Style As MsgBoxStyle
                    Dim Response As Integer
                    ' DefaultButton2 makes No the default answer, and No keeps the user on the
                    ' unsaved channel.
                    Style = MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2
                    Response = VB.MsgBox(Msg, Style, "Data Error")
                    If Response = MsgBoxResult.No Then
                        If ChannelNum >= HScrollBar1.Minimum And ChannelNum <= HScrollBar1.Maximum Then
                            DoLoad = False
                            IgnoreClicks = True
                            HScrollBar1.Value = ChannelNum
                            IgnoreClicks = False
                        End If
                    End If
                End If
            End If

            If DoLoad Then

                '2nd, try to set the channel number to where the user wants to go 
                '(remember that we changed it in the process of saving stuff)
                If HScrollBar1.Value <> CurrentNum Then
                    If CurrentNum >= HScrollBar1.Minimum And CurrentNum <= HScrollBar1.Maximum Then
                        IgnoreClicks = True
                        HScrollBar1.Value = CurrentNum
                        IgnoreClicks = False
                    End If
                End If

                ' ChannelNum and the shared LAST_CHANNEL_NUM change only after the save, so
                ' SaveData wrote the old channel's data under the old index.
                ChannelNum = CInt(HScrollBar1.Value)
                LAST_CHANNEL_NUM = ChannelNum
                LoadData()

            End If


        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' PageUp and PageDown in any channel field step one channel back or forward, stopping at the
    ''' ends of the range. Setting Value raises ValueChanged, which saves the current channel and
    ''' loads the next one.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDialCode.KeyDown, txtFwdBusy.KeyDown, cboNumRings.KeyDown, txtFwdNoAnswer.KeyDown, cboCodecType.KeyDown, cboRecordVol.KeyDown, chkVOX.KeyDown, cboTransmitVol.KeyDown, txtAutoDest.KeyDown, txtCIDName.KeyDown, txtCIDNumber.KeyDown

        Try

            If e.KeyCode <> Keys.PageDown And e.KeyCode <> Keys.PageUp Then
                Exit Sub
            End If

            Dim Num As Integer
            Num = HScrollBar1.Value
            If e.KeyCode = Keys.PageUp Then
                If Num <> HScrollBar1.Minimum Then
                    HScrollBar1.Value = Num - 1
                End If
            Else
                If Num <> HScrollBar1.Maximum Then
                    HScrollBar1.Value = Num + 1
                End If
            End If

            ' Marks the key handled so the focused control does not also act on PageUp or
            ' PageDown.
            e.Handled = True

            '--- Select the code if its a textbox ---
            If Me.ActiveControl.GetType Is GetType(System.Windows.Forms.TextBox) Then
                ' The focused text box's whole text is selected, so typing replaces the value just
                ' loaded for the new channel.
                Dim TheTextBox As TextBox
                TheTextBox = CType(Me.ActiveControl, TextBox)
                TheTextBox.SelectionStart = 0
                TheTextBox.SelectionLength = Len(Me.ActiveControl.Text)
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Any edit in a channel field marks the form changed, unless the change comes from code
    ''' running under IgnoreClicks.
    ''' </summary>
    Private Sub SetInfoChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCIDName.TextChanged, _
    cboTransmitVol.SelectedIndexChanged, cboRecordVol.SelectedIndexChanged, cboNumRings.SelectedIndexChanged, cboCodecType.SelectedIndexChanged, _
    chkVOX.CheckedChanged, txtAutoDest.TextChanged, txtCIDNumber.TextChanged, txtDialCode.TextChanged, _
    txtFwdBusy.TextChanged, txtFwdNoAnswer.TextChanged

        Try
            If Not IgnoreClicks Then
                SetChangedState(True)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Key filter for the code fields and the CID number. If KeyAscii is 0 after Allow_Digits_Only,
    ''' the key press is marked handled so the character is not entered. An exception also rejects
    ''' the key.
    ''' </summary>
    Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCIDNumber.KeyPress, txtFwdBusy.KeyPress, txtFwdNoAnswer.KeyPress, txtDialCode.KeyPress, txtAutoDest.KeyPress

        Dim KeyAscii As Integer
        Try

            KeyAscii = Asc(e.KeyChar)
            Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            e.Handled = True
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as TextBoxKeyPress, but the CID name is filtered with Allow_ToolString_Only.
    ''' </summary>
    Private Sub txtCIDName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCIDName.KeyPress

        Dim KeyAscii As Integer
        Try

            KeyAscii = Asc(e.KeyChar)
            Allow_ToolString_Only(KeyAscii)
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            e.Handled = True
        End Try

    End Sub

    ''' <summary>
    ''' Fills the form for ChannelNum. Returns True when channel data was read or when MacNum is
    ''' empty. Returns False when GetChannel fails, leaving the cleared defaults on screen.
    ''' </summary>
    Public Function LoadData() As Boolean

        Dim RetVal As Boolean
        Dim ChannelData As dbChannel
        Dim DevType As Integer
        Dim Result As Boolean

        Try

            ' Every field is reset first, so a feature the device lacks, or a channel that cannot
            ' be read, shows blanks and first entries rather than the previous channel's values.
            RetVal = False
            IgnoreClicks = True
            m_CurrentCode = ""
            txtDialCode.Text = ""
            txtAutoDest.Text = ""
            txtCIDName.Text = ""
            txtCIDNumber.Text = ""
            txtFwdBusy.Text = ""
            txtFwdNoAnswer.Text = ""

            cboCodecType.SelectedIndex = 0
            cboNumRings.SelectedIndex = 0

            chkVOX.Checked = False

            ' A shared last channel of 0 forces the thumb back to the first channel before
            ' SetNumChannels copies the thumb position into ChannelNum.
            If LAST_CHANNEL_NUM = 0 Then
                HScrollBar1.Value = 0
            End If
            ' SetNumChannels must run before SetDeviceType and the label text, because it sets the
            ' scroll range and updates ChannelNum.
            SetNumChannels()

            'Also set device type - This is common to all classes
            DevType = dbAccess.GetDeviceType(MacNum)

            ' SetDeviceType rebuilds both volume lists, so stored volumes can only be selected
            ' after this call.
            SetDeviceType(DevType, ChannelNum)
            ' All four code fields are limited to the same dial-code length that VerifyData
            ' enforces.
            txtDialCode.MaxLength = CURRENT_CODE_LENGTH
            txtAutoDest.MaxLength = CURRENT_CODE_LENGTH
            txtFwdBusy.MaxLength = CURRENT_CODE_LENGTH
            txtFwdNoAnswer.MaxLength = CURRENT_CODE_LENGTH

            ' Display numbers are one-based: ChannelNum 2 in a 4-channel range shows "Channel 3"
            ' and "3 of 4".
            GroupBoxChannel.Text = "Channel " & CStr(ChannelNum + 1)
            lblScroll.Text = CStr(ChannelNum + 1) & " of " & CStr(HScrollBar1.Maximum + 1)

            If MacNum = "" Then
                RetVal = True
                LoadData = RetVal
                Exit Try
            End If

            Result = dbAccess.GetChannel(ChannelData, MacNum, ChannelNum)
            If Result Then
                m_CurrentCode = ChannelData.DialCode
                txtDialCode.Text = ChannelData.DialCode

                Dim ChannelHasAutoDest As Boolean
                ' Each field is filled only when the device type supports it. This matches the
                ' visibility set by SetDeviceType and the fields SaveData writes.
                ChannelHasAutoDest = DEVINFO(DevType).ChannelHasAutoDest(ChannelNum)
                If ChannelHasAutoDest Then
                    txtAutoDest.Text = ChannelData.AutoDestination
                End If

                'OK if we made it this far the device supports it - just set it
                If DEVINFO(DevType).HasChannelCID Then
                    txtCIDName.Text = ChannelData.CIDName
                    txtCIDNumber.Text = ChannelData.CIDNumber
                End If
                If DEVINFO(DevType).HasChannelCodec Then
                    ' Index guards keep a stored value past the end of a list from selecting a
                    ' missing item. For example, NumRings 7 against the six items 0-5 leaves the
                    ' reset index 0.
                    If ChannelData.CodecType < cboCodecType.Items.Count Then
                        cboCodecType.SelectedIndex = ChannelData.CodecType
                    End If

                End If
                If DEVINFO(DevType).HasChannelCallFwd Then
                    txtFwdBusy.Text = ChannelData.FwdBusy
                    txtFwdNoAnswer.Text = ChannelData.FwdNoAnswer
                    If ChannelData.NumRings < cboNumRings.Items.Count Then
                        cboNumRings.SelectedIndex = ChannelData.NumRings
                    End If

                End If

                If DEVINFO(DevType).HasChannelInputVol Then
                    ' Stored volumes are raw steps that start at the device's VolumeMin, so a list
                    ' index need not equal the stored value.
                    SelectComboByValue(cboRecordVol, ChannelData.RecVol)
                End If

                If DEVINFO(DevType).HasChannelOutputVol Then
                    SelectComboByValue(cboTransmitVol, ChannelData.XmtVol)
                End If

                If DEVINFO(DevType).HasChannelVOX Then
                    chkVOX.Checked = ChannelData.VOX
                End If

                RetVal = True

            End If

            LoadData = RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            LoadData = RetVal
        Finally
            ' Runs even on failure, so a reload always leaves the form marked unchanged with its
            ' events live again.
            SetChangedState(False)
            IgnoreClicks = False
        End Try

    End Function

    ''' <summary>
    ''' Writes the displayed channel and returns True on success or when nothing changed. MsgShown
    ''' is set True when the user has already been told why saving stopped; the scroll handler uses
    ''' it to skip its own prompt.
    ''' </summary>
    Public Function SaveData(ByRef MsgShown As Boolean) As Boolean

        Dim RetVal As Boolean
        Dim Success As Boolean
        Dim ClearToSave As Boolean
        Dim ChannelData As dbChannel
        Dim DevType As Integer
        Dim NewCode As String
        Dim ReferenceResult As frmCodeReferences.ReferenceResult

        Try

            RetVal = False
            MsgShown = False
            If Not InfoChanged Then
                RetVal = True
                SaveData = RetVal
                Exit Try
            End If

            ' A negative device type stops the save with False and no message.
            DevType = dbAccess.GetDeviceType(MacNum)
            If DevType < 0 Then
                Exit Try
            End If

            Success = VerifyData(MsgShown, DevType)
            If Not Success Then
                Exit Try
            End If

            'So as many of the values off the form
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ClearToSave = True

            Dim NeedsHandling As Boolean
            NeedsHandling = False
            NewCode = txtDialCode.Text
            ' If the dial code changed and the old code has mappings, frmCodeReferences opens. Its
            ' answer decides whether the save goes ahead and how references are handled after a
            ' successful write.
            If m_CurrentCode <> NewCode Then
                If dbAccess.ChannelCodeMappingsExist(m_CurrentCode) Then
                    'ask the user if they want to clear the targets of the buttons referencing this code
                    Dim fDlg As frmCodeReferences
                    fDlg = New frmCodeReferences()
                    fDlg.ShowDialog()
                    ReferenceResult = fDlg.Result
                    fDlg.Dispose()
                    fDlg = Nothing
                    NeedsHandling = True
                    If ReferenceResult = frmCodeReferences.ReferenceResult.CancelChanges Then
                        ClearToSave = False
                        ' Cancel counts as an informed refusal, so the caller returns to this
                        ' channel without asking a second time.
                        MsgShown = True
                    End If
                End If
            End If

            If Not ClearToSave Then
                Exit Try
            End If

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' Only the fields the device type supports are copied; the rest keep the defaults of a
            ' new dbChannel.
            ChannelData = New dbChannel
            With ChannelData
                .MacNum = MacNum
                .Channel = ChannelNum
                .DialCode = NewCode
                Dim ChannelHasAutoDest As Boolean
                ChannelHasAutoDest = DEVINFO(DevType).ChannelHasAutoDest(ChannelNum)
                If ChannelHasAutoDest Then
                    .AutoDestination = txtAutoDest.Text
                End If

                If DEVINFO(DevType).HasChannelCID Then
                    .CIDName = FixStringForTool(txtCIDName.Text)
                    .CIDNumber = txtCIDNumber.Text
                End If
                If DEVINFO(DevType).HasChannelCodec Then
                    .CodecType = cboCodecType.SelectedIndex
                End If

                If DEVINFO(DevType).HasChannelCallFwd Then
                    .FwdBusy = txtFwdBusy.Text
                    .FwdNoAnswer = txtFwdNoAnswer.Text
                    ' SelectedIndex equals the ring count because the list holds 0 to 5 in order.
                    .NumRings = cboNumRings.SelectedIndex
                End If

                If DEVINFO(DevType).HasChannelInputVol Then
                    If cboRecordVol.SelectedIndex >= 0 Then
                        ' The value stored is the list item's ItemVal (the raw step), not the
                        ' scaled text shown.
                        .RecVol = CType(cboRecordVol.SelectedItem, clsItemForList).ItemVal
                    End If

                End If
                If DEVINFO(DevType).HasChannelOutputVol Then
                    If cboTransmitVol.SelectedIndex >= 0 Then
                        .XmtVol = CType(cboTransmitVol.SelectedItem, clsItemForList).ItemVal
                    End If

                End If
                If DEVINFO(DevType).HasChannelVOX Then
                    .VOX = chkVOX.Checked
                End If

            End With


            ' Everything below runs only when the database update succeeds.
            RetVal = dbAccess.UpdateChannel(ChannelData, DevType)
            If RetVal Then

                Dim StaticCacheChanged As Boolean
                Dim CodesMathced As Boolean
                Dim AnySynced As Boolean

                CodesMathced = False

                'cache is a mapping of dialcode to ipaddress_port-receive_transmit_port
                'during add, the reference checking could call to remove targets from
                'channel codes that are not called
                StaticCacheChanged = False
                AnySynced = False
                ' Passes both the new and the old code to the static cache update; only boxes with
                ' a fixed IP address are affected.
                UpdateCacheFromChannel(NewCode, m_CurrentCode, DevType, StaticCacheChanged)
                If StaticCacheChanged Then
                    AnySynced = True
                End If

                Dim BoxSynced As Boolean
                If NeedsHandling Then
                    BoxSynced = False
                    ' ModifyCodes points references at the new code and ClearCodes passes an empty
                    ' code. Any other answer leaves references alone.
                    Select Case ReferenceResult
                        Case frmCodeReferences.ReferenceResult.ModifyCodes
                            dbAccess.SyncAfterChannelChange(m_CurrentCode, NewCode, BoxSynced)
                        Case frmCodeReferences.ReferenceResult.ClearCodes
                            dbAccess.SyncAfterChannelChange(m_CurrentCode, "", BoxSynced)
                    End Select

                    If BoxSynced Then
                        CodesMathced = True
                    End If
                End If

                ' The old code is replaced only after the cache and reference updates above, which
                ' still need it.
                m_CurrentCode = NewCode
                ' Marks the box as needing an update, both in the database and on the main form.
                dbAccess.SetBoxUpdateRequired(True, MacNum)
                frmMaine.DefInstance.SetUpdateRequired(True, MacNum)
                SetChangedState(False)

                'Reload Static cache - but was like dialcode one
                StaticCacheChanged = False
                ' The main display is refreshed when BuildStaticCache reports a change, when the
                ' earlier cache update changed something, or when references were synced.
                dbAccess.BuildStaticCache(StaticCacheChanged, False)
                If StaticCacheChanged Then
                    AnySynced = True
                End If

                If AnySynced Or CodesMathced Then
                    frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
                End If
            End If

            SaveData = RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SaveData = RetVal
        Finally
            ' The wait cursor is reset whichever exit was taken.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Function

    ''' <summary>
    ''' Keeps three things in step: the main form's update-possible state, the Cancel button and
    ''' InfoChanged, which SaveData checks.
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
    ''' Shows or hides each group of channel controls according to the device type, then rebuilds
    ''' both volume lists, which replaces any current selection.
    ''' </summary>
    Private Function SetDeviceType(ByVal DevType As Integer, ByVal Channel As Integer) As Boolean

        Dim Volume As String
        Dim BoolYesNo As Boolean
        Dim I, RecvVolMin, RecvVolMax, RecvVolFactor As Integer

        Try

            BoolYesNo = DEVINFO(DevType).ChannelHasAutoDest(Channel)
            lblAutoDest.Visible = BoolYesNo
            txtAutoDest.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelCID
            lblCIDName.Visible = BoolYesNo
            txtCIDName.Visible = BoolYesNo
            lblCIDNumber.Visible = BoolYesNo
            txtCIDNumber.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelCodec
            lblCodecType.Visible = BoolYesNo
            cboCodecType.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelCallFwd
            lblFwdBusy.Visible = BoolYesNo
            txtFwdBusy.Visible = BoolYesNo
            lblFwdNoAnswer.Visible = BoolYesNo
            txtFwdNoAnswer.Visible = BoolYesNo
            lblNumRings.Visible = BoolYesNo
            cboNumRings.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelInputVol
            lblRecordVol.Visible = BoolYesNo
            cboRecordVol.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelOutputVol
            lblTransmitVol.Visible = BoolYesNo
            cboTransmitVol.Visible = BoolYesNo

            BoolYesNo = DEVINFO(DevType).HasChannelVOX
            chkVOX.Visible = BoolYesNo

            'Set Volume values
            cboRecordVol.Items.Clear()
            cboTransmitVol.Items.Clear()

            RecvVolMin = DEVINFO(DevType).VolumeMin
            RecvVolMax = DEVINFO(DevType).VolumeMax
            RecvVolFactor = DEVINFO(DevType).VolumeFactor

            If RecvVolFactor > 0 Then
                For I = RecvVolMin To RecvVolMax
                    Volume = CStr(I * RecvVolFactor)
                    cboRecordVol.Items.Add(New clsItemForList(I, Volume))
                    cboTransmitVol.Items.Add(New clsItemForList(I, Volume))
                Next I
                If cboRecordVol.Items.Count > 0 Then
                    cboRecordVol.SelectedIndex = 0
                End If

                If cboTransmitVol.Items.Count > 0 Then
                    cboTransmitVol.SelectedIndex = 0
                End If
            End If

            SetDeviceType = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetDeviceType = False
        End Try

    End Function

    ''' <summary>
    ''' Sets the scroll range from the device's channel count and hides the channel controls when
    ''' there are no channels. Then copies the thumb position into ChannelNum and LAST_CHANNEL_NUM.
    ''' </summary>
    Private Function SetNumChannels() As Boolean

        Dim NumChannels As Integer

        Try

            NumChannels = dbAccess.GetNumChannels(MacNum)
            If NumChannels = 0 Then
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = 0
                HScrollBar1.Enabled = False
                GroupBoxChannel.Visible = False
                cmdCancel.Visible = False
            Else
                HScrollBar1.Minimum = 0
                HScrollBar1.Maximum = CInt(NumChannels - 1)
                ' With a single channel the bar stays disabled, since there is no other channel to
                ' move to.
                HScrollBar1.Enabled = CBool(VB.IIf(NumChannels > 1, True, False))
                GroupBoxChannel.Visible = True
                cmdCancel.Visible = True
            End If

            ChannelNum = CInt(HScrollBar1.Value)
            LAST_CHANNEL_NUM = ChannelNum
            SetNumChannels = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetNumChannels = False
        End Try

    End Function

    ''' <summary>
    ''' Updates the static cache for this channel's code when the box uses a fixed IP, and sets
    ''' AnyChanged to report a change. Returns False only when the network data can't be read or
    ''' ModifyStaticCache fails.
    ''' </summary>
    Private Function UpdateCacheFromChannel(ByVal DialCode As String, ByVal OldCode As String, ByVal DevType As Integer, ByRef AnyChanged As Boolean) As Boolean

        Dim IPAddress As String
        Dim NetworkData As dbNetwork
        Dim RetVal As Boolean
        Dim Result As Boolean

        Try
            RetVal = True
            AnyChanged = False
            Result = dbAccess.GetNetworkData(NetworkData, MacNum)
            If Not Result Then
                RetVal = False
            Else
                If Not NetworkData.EditDHCP Then
                    IPAddress = NetworkData.EditIP
                    If Len(IPAddress) > 0 And IPAddress <> "0.0.0.0" Then
                        Result = ModifyStaticCache(DialCode, IPAddress, ChannelNum, DevType, OldCode, "", AnyChanged)
                        If Not Result Then
                            RetVal = False
                        End If
                    End If
                End If
            End If

            UpdateCacheFromChannel = RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            UpdateCacheFromChannel = False
        End Try

    End Function

    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first failure, since every step is
    ''' guarded by Msg being empty and MsgShown False. Trims code fields and writes them back,
    ''' reports a failure, focuses the offending control, and returns True only if every check
    ''' passes.
    ''' </summary>
    Private Function VerifyData(ByRef MsgShown As Boolean, ByVal DevType As Integer) As Boolean

        Dim RetVal As Boolean
        Dim DoErrInfoForm As frmDialCodeError
        Dim CurrentCode As clsCodeItem
        Dim IPAddress As String
        Dim NetworkData As dbNetwork
        Dim BadControl As Control
        Dim Msg As String
        Dim Code As String
        Dim ConflictList As ArrayList
        Dim CodeOK As Boolean
        Dim Text As String

        Try

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            RetVal = False
            MsgShown = False
            Msg = ""
            BadControl = Nothing

            'Start with Dialcode control
            If Msg = "" And Not MsgShown Then
                CodeOK = False
                ' The dial code is required and must be exactly CURRENT_CODE_LENGTH characters,
                ' all digits.
                Code = Trim(txtDialCode.Text)
                txtDialCode.Text = Code
                If Code.Length = CURRENT_CODE_LENGTH Then
                    If AllDigits(Code) Then
                        CodeOK = True
                    End If
                End If
                If Not CodeOK Then
                    Msg = "A " & CURRENT_CODE_LENGTH & " digit Dial Code is required for this channel."
                    BadControl = txtDialCode
                End If
            End If

            'Verify that the dialcode isn't already used and doesn't conflict
            'This also throws up error messages in GetDialCodeConflicts if the code is already used or a Partial Key Problem
            If Msg = "" And Not MsgShown Then
                Code = Trim(txtDialCode.Text)
                CurrentCode = New clsCodeItem
                CurrentCode.DialCode = Code
                CurrentCode.CodeType = CodeTypes.ChannelCode
                CurrentCode.CurrentCode = Code
                CurrentCode.MacNum = MacNum
                CurrentCode.Channel = ChannelNum
                CurrentCode.DevType = DevType
                ' The conflict check needs the box address: the address reported for the box when
                ' it uses DHCP, otherwise the edited static IP.
                If dbAccess.GetNetworkData(NetworkData, MacNum) Then
                    If NetworkData.EditDHCP Then
                        IPAddress = dbAccess.GetBoxIPAddress(MacNum)
                    Else
                        IPAddress = NetworkData.EditIP
                    End If
                End If

                If IPAddress = "" Then
                    Msg = "The validity of the entered dial code could not be determined."
                    BadControl = txtDialCode
                Else
                    CurrentCode.IPAddr = IPAddress
                    ' A failed lookup gets the generic message. Found conflicts get the conflict
                    ' dialog, which sets MsgShown so no second message box appears.
                    If Not dbAccess.GetDialCodeConflicts(ConflictList, CurrentCode) Then
                        Msg = "The validity of the entered dial code could not be determined."
                        BadControl = txtDialCode
                    ElseIf ConflictList.Count > 0 Then
                        DoErrInfoForm = New frmDialCodeError
                        DoErrInfoForm.CodeErrorType = frmDialCodeError.CodeErrorTypes.ConflictEntered
                        DoErrInfoForm.EnteredCode = Code
                        DoErrInfoForm.CodesToList = ConflictList
                        DoErrInfoForm.ShowDialog()
                        DoErrInfoForm.Dispose()
                        DoErrInfoForm = Nothing
                        MsgShown = True
                        BadControl = txtDialCode
                    End If
                End If

            End If

            If Msg = "" And Not MsgShown Then
                Dim ChannelHasAutoDest As Boolean
                ChannelHasAutoDest = DEVINFO(DevType).ChannelHasAutoDest(ChannelNum)
                ' The auto destination and both forward codes follow one rule: blank is allowed,
                ' otherwise exactly CURRENT_CODE_LENGTH digits and different from the dial code.
                If ChannelHasAutoDest Then
                    CodeOK = False
                    Code = Trim(txtAutoDest.Text)
                    If Code.Length > 0 Then
                        If Code.Length = CURRENT_CODE_LENGTH Then
                            If AllDigits(Code) Then
                                CodeOK = True
                                txtAutoDest.Text = Code
                            End If
                        End If
                        If Not CodeOK Then
                            Msg = "The Auto Destination must be either " & CURRENT_CODE_LENGTH & " digits or left blank."
                            BadControl = txtAutoDest
                        End If

                        If CodeOK Then
                            If Code = txtDialCode.Text Then
                                Msg = "The Auto Destination cannot be identical to the Dial Code."
                                BadControl = txtAutoDest
                            End If
                        End If
                    End If

                End If
            End If

            If DEVINFO(DevType).HasChannelCID Then
                If Msg = "" And Not MsgShown Then
                    Text = Trim(txtCIDName.Text)
                    ' A "|" anywhere in the trimmed CID name is rejected.
                    If InStr(Text, "|") > 0 Then
                        Msg = "The CID Name contains an illegal character '|'"
                        BadControl = txtCIDName
                    End If
                End If

                If Msg = "" And Not MsgShown Then
                    Text = Trim(txtCIDNumber.Text)
                    If Not AllDigits(Text) Then
                        Msg = "The CID Number can contain only digits."
                        BadControl = txtCIDNumber
                    End If
                End If
            End If

            If DEVINFO(DevType).HasChannelCallFwd Then
                '2 call forwarding codes
                If Msg = "" And Not MsgShown Then
                    CodeOK = False
                    Code = Trim(txtFwdBusy.Text)
                    If Code.Length > 0 Then
                        If Code.Length = CURRENT_CODE_LENGTH Then
                            If AllDigits(Code) Then
                                CodeOK = True
                                txtFwdBusy.Text = Code
                            End If
                        End If
                        If Not CodeOK Then
                            Msg = "Call Forward Busy must be either " & CURRENT_CODE_LENGTH & " digits or left blank."
                            BadControl = txtFwdBusy
                        End If

                        If CodeOK Then
                            If Code = txtDialCode.Text Then
                                Msg = "Call Forward Busy cannot be identical to the Dial Code."
                                BadControl = txtFwdBusy
                            End If
                        End If
                    End If
                End If

                If Msg = "" And Not MsgShown Then
                    CodeOK = False
                    Code = Trim(txtFwdNoAnswer.Text)
                    If Code.Length > 0 Then
                        If Code.Length = CURRENT_CODE_LENGTH Then
                            If AllDigits(Code) Then
                                CodeOK = True
                                txtFwdNoAnswer.Text = Code
                            End If
                        End If
                        If Not CodeOK Then
                            Msg = "Call Forward No Answer must be either " & CURRENT_CODE_LENGTH & " digits or left blank."
                            BadControl = txtFwdNoAnswer
                        End If

                        If CodeOK Then
                            If Code = txtDialCode.Text Then
                                Msg = "Call Forward No Answer cannot be identical to the Dial Code."
                                BadControl = txtFwdNoAnswer
                            End If
                        End If

                    End If

                End If

            End If

            ' Reached with no failure, so the data is valid.
            If Msg = "" And Not MsgShown Then
                RetVal = True
                VerifyData = RetVal
                Exit Try
            End If

            ' The user sees only one message: this box is skipped when a dialog already appeared.
            If Not MsgShown Then
                MsgShown = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MsgBox(Msg, MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Invalid Data")
            End If
            If Not BadControl Is Nothing Then
                ' Focus moves to the offending control only when that control is enabled.
                If BadControl.Enabled Then
                    BadControl.Focus()
                End If
            End If

            VerifyData = RetVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            VerifyData = RetVal
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Function

End Class
