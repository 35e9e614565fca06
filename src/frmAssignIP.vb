' Lets the user pick a subnet and a set of eligible devices, then pushes one free address from
' that subnet's pool to each checked device and records the outcome. Load fills the subnet combo
' and the device list. Each list row is also indexed by MAC in m_ItemTable so that results can be
' matched back to their rows. cmdAssign_Click validates the choice, pairs devices with pool
' addresses, hands the batch to clsUDPComm, and writes each result to the list and the database
' through SetDeviceResult. SetAssignByAll or SetAssignByMac must be called before the form loads,
' because the list fill reads the mode they set.
Option Strict On
Option Explicit On 

Imports VIP102Tool.DataItems

Public Class frmAssignIP
    Inherits System.Windows.Forms.Form

#Region "Member Variables"
    ''' <summary>
    ''' Column indices of lv1, in the order FillDeviceList builds each row: the MAC as item text,
    ''' then name, current address, and an assigned-address column that starts blank.
    ''' </summary>
    Private Const MacCol As Integer = 0
    Private Const NameCol As Integer = 1
    Private Const CurrAddrCol As Integer = 2
    Private Const AssignAddrCol As Integer = 3

    ''' <summary>
    ''' Timer intervals in milliseconds. While assigning, the message label is hidden for 200 ms and
    ''' then shown for 2000 ms, so it blinks but is mostly visible.
    ''' </summary>
    Private Const FlashOff As Integer = 200
    Private Const FlashOn As Integer = 2000

    Private ListSorter As clsListViewSorter
    ''' <summary>
    ''' Set by SetAssignByMac; in that mode FillDeviceList lists only this device.
    ''' </summary>
    Private m_SingleMac As String
    Private m_AssignByAll As Boolean
    Private m_AssignByMac As Boolean
    ''' <summary>
    ''' True from SetEnvironmentAssignStart until SetEnvironmentNormal. While it is set, closing,
    ''' sorting, check changes and the other buttons are blocked. SetEnvironmentAssignStop leaves it
    ''' set, so after a batch the form stays locked until Continue is pressed.
    ''' </summary>
    Private m_AreAssigning As Boolean
    Private m_StopPressed As Boolean
    ''' <summary>
    ''' Maps each MAC string to its ListViewItem. It is rebuilt on every list fill and is how
    ''' SetDeviceResult finds the row for a result.
    ''' </summary>
    Private m_ItemTable As System.Collections.Hashtable
    ''' <summary>
    ''' Holds the communication object only while a batch is being sent, so cmdStop can reach it; it
    ''' is Nothing at all other times.
    ''' </summary>
    Private m_UDPComm As clsUDPComm

    ''' <summary>
    ''' Reset to False at load and set to True once a batch actually starts, so the caller can tell
    ''' whether devices may have been changed.
    ''' </summary>
    Public TriedAssign As Boolean

    ''' <summary>
    ''' Message and result-cell colours: blue for progress, violet while stopping, green for
    ''' success, red for failure.
    ''' </summary>
    Private AssignColor As Color = Color.RoyalBlue
    Private StopColor As Color = Color.DarkViolet
    Private SuccessColor As Color = Color.ForestGreen
    Private FailColor As Color = Color.Firebrick
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Order matters here: the sorter and m_ItemTable must exist before FillDeviceList, which
    ''' clears and fills the table and then sorts. FillSubnetBox("") ends up selecting the first
    ''' subnet.
    ''' </summary>
    Private Sub frmAssignIP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            TriedAssign = False

            CenterScreen(Me)
            ListSorter = New clsListViewSorter
            ListSorter.ColumnForSort = NameCol
            m_ItemTable = New Hashtable
            Me.Icon = frmMaine.DefInstance.Icon
            FillSubnetBox("")
            FillDeviceList()
            SetEnvironmentNormal()
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses to close while a batch is running; otherwise it drops the MAC-to-row index.
    ''' </summary>
    Private Sub frmAssignIP_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If m_AreAssigning Then
                e.Cancel = True
            Else
                m_ItemTable.Clear()
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region

#Region "Form Controls Events"
    Private Sub cboSubnet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubnet.SelectedIndexChanged
        Try
            Dim SubnetInfo As dbSubnet
            Dim Mask As String
            Dim Gateway As String

            ' With no selection, Mask and Gateway stay Nothing, so the labels show only their
            ' prefixes.
            If Me.cboSubnet.SelectedIndex >= 0 Then

                SubnetInfo = DirectCast(Me.cboSubnet.SelectedItem, dbSubnet)
                Mask = SubnetInfo.NetMask
                Gateway = SubnetInfo.Gateway

            End If

            Me.lblMask.Text = "Mask:  " & Mask
            Me.lblGateway.Text = "Gateway:  " & Gateway
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            If m_AreAssigning Then
                Exit Sub
            End If

            Dim myItem As ListViewItem

            For Each myItem In Me.lv1.Items
                myItem.Checked = True
            Next 'myitem
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' HaveBoxes acts as a single pass/fail flag. Each check runs only if every earlier one passed,
    ''' so only the first problem is reported. It also decides in Finally whether the post-run
    ''' layout is applied.
    ''' </summary>
    Private Sub cmdAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssign.Click
        Dim ErrMsg As String
        Dim HaveBoxes As Boolean
        Dim HaveAddrs As Boolean
        Dim NumSelected As Integer
        Dim SubnetInfo As dbSubnet
        Dim Subnet As String
        Dim Gateway As String
        Dim Mask As String
        Dim idx As Integer
        Dim AddrIdx As Integer
        Dim NumAddrs As Integer
        Dim AvailAddrs() As dbIPPool
        Dim DataItemArr() As IPDataItem
        Dim NeedsReset As Boolean
        Dim NoAddrs As Boolean
        Dim AllSet As Boolean

        Try
            If m_AreAssigning Then
                Exit Sub
            End If

            HaveBoxes = True

            'Verify that there are devices to assign to.
            NumSelected = Me.lv1.CheckedItems.Count()

            ' Detaches the sorter for the duration of the batch; FillDeviceList re-sorts through
            ' ListSorter when the list is reloaded.
            Me.lv1.ListViewItemSorter = Nothing

            If HaveBoxes AndAlso NumSelected = 0 Then
                HaveBoxes = False
                ErrMsg = "No devices have been selected to receive an IP address."
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "No Devices Selected")
            End If

            'Verify subnet has been selected and is usable
            If HaveBoxes Then
                If Me.cboSubnet.SelectedIndex < 0 Then
                    HaveBoxes = False
                    ErrMsg = "A valid subnet must be selected to assign addresses from."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Subnet Required")
                Else
                    SubnetInfo = DirectCast(Me.cboSubnet.SelectedItem, dbSubnet)
                    Subnet = SubnetInfo.Subnet
                    Mask = SubnetInfo.NetMask
                    Gateway = SubnetInfo.Gateway
                End If
            End If

            'Verify that everything that will be needed is set and valid.
            'This being TCP/IP stuff, it doesn't hurt to be somewhat assured.
            If HaveBoxes AndAlso Not ValidSubnetMask(Mask) Then
                HaveBoxes = False
                ErrMsg = "The selected subnet requires a valid mask before it can be used to assign addresses."
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Invalid Subnet Mask")
            End If

            If HaveBoxes AndAlso Not ValidIP(Gateway, False) Then
                HaveBoxes = False
                ErrMsg = "The selected subnet requires a valid gateway before it can be used to assign addresses."
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Invalid Gateway")
            End If

            'Get a list of IPs that can be assigned. 
            If HaveBoxes Then
                Me.Cursor = Windows.Forms.Cursors.WaitCursor

                ' Fills AvailAddrs with NumAddrs free pool entries for the subnet. A failed query
                ' or an empty pool ends the run before any layout changes.
                If Not dbAccess.GetAvailableIPs(Subnet, AvailAddrs, NumAddrs) Then
                    HaveBoxes = False
                    Me.Cursor = Windows.Forms.Cursors.Default
                    ErrMsg = "A data error occured and addresses cannot be assigned at this time."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Data Error")
                ElseIf NumAddrs = 0 Then
                    HaveBoxes = False
                    Me.Cursor = Windows.Forms.Cursors.Default
                    ErrMsg = "There are no addresses available on the selected subnet that can be assigned."
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "No Addresses Available")
                End If
            End If

            If HaveBoxes Then
                SetEnvironmentAssignStart()
                ' AddrIdx is shared across all devices, so pool entries are handed out in pool
                ' order and each one at most once.
                AddrIdx = 0
                ReDim DataItemArr(NumSelected - 1)
                NoAddrs = False
                AllSet = False

                For idx = 0 To NumSelected - 1
                    DataItemArr(idx) = New IPDataItem
                    DataItemArr(idx).MacNum = Me.lv1.CheckedItems(idx).Text
                    DataItemArr(idx).NetMask = Mask
                    DataItemArr(idx).Gateway = Gateway
                    ' Index 2 is CurrAddrCol. The device's present address travels with the new
                    ' one so the database refresh receives both.
                    DataItemArr(idx).CurrentIP = Me.lv1.CheckedItems(idx).SubItems(2).Text
                    DataItemArr(idx).DataWasSet = False

                    Do While DataItemArr(idx).IPAddr.Length = 0
                        If AddrIdx < NumAddrs Then
                            If IsSameSubnet(AvailAddrs(AddrIdx).IPAddr, Gateway, Mask) Then
                                DataItemArr(idx).IPAddr = AvailAddrs(AddrIdx).IPAddr
                            Else
                                NoAddrs = True
                            End If
                            AddrIdx += 1
                        Else
                            DataItemArr(idx).IPAddr = "0.0.0.0"
                            AllSet = True
                        End If
                    Loop
                Next 'idx

                m_UDPComm = New clsUDPComm
                ' The handler is attached only for this call, so per-device results are painted
                ' into the list as SetDeviceIPData reports them. The object is then detached,
                ' disposed and cleared, so cmdStop and SetEnvironmentAssignStop find Nothing.
                AddHandler m_UDPComm.IPDataItemProcessed, AddressOf HandleItemProcessed
                HaveAddrs = m_UDPComm.SetDeviceIPData(DataItemArr)
                RemoveHandler m_UDPComm.IPDataItemProcessed, AddressOf HandleItemProcessed
                m_UDPComm.Dispose()
                m_UDPComm = Nothing

                'Make sure appropriate databases are updated, 
                'statuses are saved and display is refreshed so that it's all consistent.
                NeedsReset = False

                ' A second pass writes the database for each device that accepted data and
                ' repaints every row; any failed save clears HaveAddrs. NeedsReset becomes True if
                ' even one device was set.
                For idx = 0 To NumSelected - 1

                    If DataItemArr(idx).DataWasSet Then
                        NeedsReset = True
                    End If

                    If Not SetDeviceResult(DataItemArr(idx), True) Then
                        HaveAddrs = False
                    End If
                Next 'idx

                'Boxes that had the same IP address will be flagged as having a fault
                'however they should now have unique ip addresses.
                dbAccess.FlagBoxesWithIPConflict()
                ' These cleanup and main-window refresh steps run whether or not every device
                ' succeeded.
                dbAccess.RemoveAllUnloadedBoxData()
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)

                ' Devices that took new settings are given TIME_FOR_RESET to restart before the
                ' final message appears.
                If NeedsReset Then
                    UpdateMsgText("Please wait while modified devices are reset.", Me.AssignColor)
                    milliseconds(TIME_FOR_RESET)
                End If

                ' HaveAddrs comes from SetDeviceIPData, is cleared when a database update fails, and
                ' is the only test for the "all assigned" message.
                If HaveAddrs Then
                    UpdateMsgText("IP Addresses have been asssigned to all selected devices.", Me.SuccessColor)
                Else
                    ErrMsg = "IP Addresses were not assigned to all selected devices."

                    ' AllSet means the pool ran out before every device had an address. NoAddrs
                    ' adds the mask and gateway hint, because at least one pool entry was skipped
                    ' by IsSameSubnet.
                    If AllSet Then
                        ErrMsg &= vbCrLf & vbCrLf & "  Please ensure that there is an adequate number of addresses available for this subnet"
                        If Not NoAddrs Then
                            ErrMsg &= "."
                        Else
                            ErrMsg &= " and that they are valid for the given mask and gateway."
                        End If
                    End If

                    UpdateMsgText(ErrMsg, FailColor)
                End If
            End If

        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
            ' HaveBoxes is still True only when validation passed and SetEnvironmentAssignStart
            ' ran. The stop layout is therefore applied only to runs that actually began,
            ' including ones that ended in an exception.
            If HaveBoxes Then
                SetEnvironmentAssignStop()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Ignored while a batch is running; the button is also disabled then.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            If m_AreAssigning Then
                Exit Sub
            End If

            Me.Close()
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the results view by restoring the normal layout and reloading the list. Devices no
    ''' longer in an assignable state drop off, and checks are kept on MACs that are still listed.
    ''' If nothing remains, the form closes.
    ''' </summary>
    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Try
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            SetEnvironmentNormal()
            FillDeviceList()
            Me.Cursor = Windows.Forms.Cursors.Default

            If Me.lv1.Items.Count = 0 Then
                Me.Close()
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            ' Needs an existing subnet to edit, so it does nothing when the combo is empty or
            ' nothing is selected.
            If m_AreAssigning OrElse Me.cboSubnet.SelectedIndex < 0 Then
                Exit Sub
            End If

            Dim SubnetInfo As dbSubnet
            Dim Subnet As String
            Dim x As frmSubnet

            SubnetInfo = DirectCast(Me.cboSubnet.SelectedItem, dbSubnet)
            Subnet = SubnetInfo.Subnet

            x = New frmSubnet
            x.Subnet = Subnet
            x.ShowDialog()

            ' An empty EnteredSubnet means the dialog saved nothing. Otherwise the combo is
            ' rebuilt with the edited subnet selected. The main window gets a full refresh only
            ' when devices were affected; otherwise only the subnet description is updated.
            If x.EnteredSubnet.Length > 0 Then
                FillSubnetBox(x.EnteredSubnet)
                If x.AnyDeviceModified Then
                    frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
                Else
                    frmMaine.DefInstance.UpdateSubnetDesc(x.EnteredSubnet, x.EnteredDesc)
                End If
            End If

            x.Dispose()
            x = Nothing
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Try
            If m_AreAssigning Then
                Exit Sub
            End If

            Dim x As frmSubnet

            x = New frmSubnet
            ' A blank Subnet opens the dialog for a new entry; a saved new subnet always triggers
            ' a full main-window refresh.
            x.Subnet = ""
            x.ShowDialog()

            If x.EnteredSubnet.Length > 0 Then
                FillSubnetBox(x.EnteredSubnet)
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If

            x.Dispose()
            x = Nothing
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        Try
            If m_AreAssigning Then
                Exit Sub
            End If

            Dim myItem As ListViewItem

            For Each myItem In Me.lv1.Items
                myItem.Checked = False
            Next 'myitem
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disables itself so cancellation is requested only once, then asks the running communication
    ''' object to cancel. When no batch object exists, only the message changes.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Try
            m_StopPressed = True
            Me.cmdStop.Enabled = False
            UpdateMsgText("Please wait while addresses assignments are halted...", StopColor)

            If Not m_UDPComm Is Nothing Then
                m_UDPComm.CancelCommand()
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try

    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick
        Try
            If Not m_AreAssigning Then
                ListSorter.SortOnColumnClick(lv1, e.Column)
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' During a batch, any check change is undone by restoring the current value. In single-device
    ''' mode, the one row cannot be unchecked.
    ''' </summary>
    Private Sub lv1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lv1.ItemCheck
        Try
            If m_AreAssigning Then
                e.NewValue = e.CurrentValue

            ElseIf m_AssignByMac Then
                e.NewValue = CheckState.Checked
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the label's visibility and picks the matching interval. The timer is stopped while
    ''' its interval changes and restarted in Finally, so the blink continues even if a step throws.
    ''' </summary>
    Private Sub TimerFlash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFlash.Tick
        Try
            TimerFlash.Enabled = False

            If lblMsg.Visible Then
                lblMsg.Visible = False
                TimerFlash.Interval = FlashOff
            Else
                lblMsg.Visible = True
                TimerFlash.Interval = FlashOn
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        Finally
            TimerFlash.Enabled = True
        End Try
    End Sub
#End Region

#Region "Form Level Stuff"
    ''' <summary>
    ''' Rebuilds lv1 and m_ItemTable from the database. Returns True only in all-devices mode when
    ''' the query succeeds, even if it finds no devices; single-device mode returns False even when
    ''' its row is added.
    ''' </summary>
    Private Function FillDeviceList() As Boolean
        Dim HaveDevices As Boolean = False
        Dim MacNum As String
        Dim MyItem As ListViewItem
        Dim myBox As dbBox
        Dim Boxes() As dbBox
        Dim NumBoxes As Integer
        Dim LaxCondition As BoxConditions
        Dim CheckedMacs As System.Collections.ArrayList
        Dim idx As Integer

        Try
            Me.lv1.BeginUpdate()
            Me.lv1.ListViewItemSorter = Nothing
            ' Checked MACs are captured before the list is cleared, so a reload keeps the user's
            ' selection for devices that are still eligible.
            CheckedMacs = New System.Collections.ArrayList

            If Me.lv1.CheckedItems.Count > 0 Then
                For idx = 0 To Me.lv1.CheckedItems.Count - 1
                    CheckedMacs.Add(Me.lv1.CheckedItems(idx).Text)
                Next
            End If

            Me.lv1.Items.Clear()
            m_ItemTable.Clear()

            If m_AssignByMac Then
                ' In single-device mode the row appears only if the box is found and its scan
                ' state allows assignment, and it is always checked.
                If dbAccess.GetBox(myBox, m_SingleMac) AndAlso _
                StateAllowsAssignIP(myBox.ScanState) Then
                    MacNum = myBox.MacNum

                    MyItem = New ListViewItem(MacNum)
                    MyItem.UseItemStyleForSubItems = False
                    MyItem.SubItems.Add(myBox.BoxName)
                    MyItem.SubItems.Add(myBox.IPAddr)
                    MyItem.SubItems.Add("")
                    MyItem.Checked = True
                    Me.lv1.Items.Add(MyItem)
                    ' Hashtable.Add throws on a duplicate key. A repeated MAC therefore stops the
                    ' fill at that point; the catch logs it and returns False, and EndUpdate still
                    ' runs.
                    m_ItemTable.Add(MacNum, MyItem)
                End If
            Else
                LaxCondition = New BoxConditions
                LaxCondition.StateCondition = StateConditionTypes.StateForAssignIP

                If dbAccess.GetBoxes(Boxes, NumBoxes, LaxCondition) Then
                    If NumBoxes > 0 Then
                        For idx = 0 To NumBoxes - 1
                            MacNum = Boxes(idx).MacNum
                            MyItem = New ListViewItem(MacNum)
                            MyItem.UseItemStyleForSubItems = False
                            MyItem.SubItems.Add(Boxes(idx).BoxName)
                            MyItem.SubItems.Add(Boxes(idx).IPAddr)
                            MyItem.SubItems.Add("")
                            ' A device stays checked only if its MAC was checked before the
                            ' reload; at first load nothing is checked.
                            MyItem.Checked = CheckedMacs.Contains(MacNum)
                            Me.lv1.Items.Add(MyItem)
                            m_ItemTable.Add(MacNum, MyItem)
                        Next 'idx
                    End If

                    HaveDevices = True
                End If
            End If

            ' A width of -2 asks the ListView to autosize the assigned-address column.
            Me.lv1.Columns(3).Width = -2
            ListSorter.SortListView(Me.lv1)
            Return HaveDevices
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            Return False
        Finally
            Me.lv1.EndUpdate()
        End Try
    End Function

    ''' <summary>
    ''' Reloads the combo in ascending order and selects the entry whose Subnet equals
    ''' SubnetToSelect; if none matches, the first entry is selected. Each selection raises
    ''' SelectedIndexChanged, which refreshes the mask and gateway labels. Returns True when the
    ''' query succeeded, even if it returned no subnets.
    ''' </summary>
    Private Function FillSubnetBox(ByVal SubnetToSelect As String) As Boolean
        Dim HaveData As Boolean
        Dim NumSubnets As Integer
        Dim Subnets() As dbSubnet
        Dim idx As Integer

        Try
            HaveData = False
            Me.cboSubnet.Items.Clear()

            If dbAccess.GetSubnets(Subnets, NumSubnets, clsDataAccess.SortOrder.SortAscending) Then
                If NumSubnets > 0 Then
                    For idx = 0 To NumSubnets - 1
                        Me.cboSubnet.Items.Add(Subnets(idx))

                        If Subnets(idx).Subnet = SubnetToSelect Then
                            Me.cboSubnet.SelectedIndex = idx
                        End If
                    Next 'idx
                End If

                HaveData = True
            End If

            If (Me.cboSubnet.Items.Count > 0) AndAlso (Me.cboSubnet.SelectedIndex < 0) Then
                Me.cboSubnet.SelectedIndex = 0
            End If

            Return HaveData
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            Return HaveData
        End Try
    End Function

    ''' <summary>
    ''' Called for each device as clsUDPComm reports it. It updates only the display; the database
    ''' write is left to the second pass in cmdAssign_Click.
    ''' </summary>
    Private Sub HandleItemProcessed(ByVal sender As Object, ByVal e As IPDataItem)
        Try
            SetDeviceResult(e, False)
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Optionally refreshes the device's database record and always recolours and relabels its
    ''' assigned-address cell. Returns False only when that database refresh fails or an exception
    ''' occurs. Devices that did not take data are never written to the database.
    ''' </summary>
    Private Function SetDeviceResult(ByVal myDataItem As IPDataItem, ByVal SetInDatabase As Boolean) As Boolean
        Dim myItem As ListViewItem
        Dim MacNum As String
        Dim GoodSave As Boolean

        Try
            GoodSave = True
            MacNum = myDataItem.MacNum

            If SetInDatabase Then
                If myDataItem.DataWasSet Then
                    If Not dbAccess.RefreshBoxAfterIPAssign(MacNum, myDataItem.IPAddr, myDataItem.CurrentIP) Then
                        GoodSave = False
                    End If
                End If
            End If

            ' If the MAC is not in the table, myItem is Nothing. The next access then throws, and
            ' the catch returns False.
            myItem = DirectCast(m_ItemTable.Item(MacNum), ListViewItem)

            If myDataItem.DataWasSet Then
                myItem.SubItems(AssignAddrCol).ForeColor = Me.SuccessColor
                myItem.SubItems(AssignAddrCol).Text = myDataItem.IPAddr
            Else
                myItem.SubItems(AssignAddrCol).ForeColor = Me.FailColor

                ' A device that was given no pool address shows "None Available". A device that
                ' had an address but did not take it shows "Not Assigned".
                If myDataItem.IPAddr = "0.0.0.0" Or myDataItem.IPAddr = "" Then
                    myItem.SubItems(AssignAddrCol).Text = "None Available"
                Else
                    myItem.SubItems(AssignAddrCol).Text = "Not Assigned"
                End If
            End If

            Return GoodSave
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Must be called before the form is shown, because Load fills the list according to this mode.
    ''' </summary>
    Public Function SetAssignByAll() As Boolean
        Try
            m_AssignByAll = True
            m_AssignByMac = False
            m_SingleMac = ""
            Return True
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Must be called before the form is shown. Load then lists only this MAC, always checked, and
    ''' All/None are disabled.
    ''' </summary>
    Public Function SetAssignByMac(ByVal MacNum As String) As Boolean
        Try
            m_AssignByAll = False
            m_AssignByMac = True
            m_SingleMac = MacNum
            Return True
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Switches to the running layout: only Stop is usable, the subnet group gives way to the
    ''' blinking message panel, and TriedAssign records the attempt.
    ''' </summary>
    Private Sub SetEnvironmentAssignStart()
        Try
            TriedAssign = True
            m_AreAssigning = True
            m_StopPressed = False
            Me.cmdClose.Enabled = False
            Me.cmdAll.Enabled = False
            Me.cmdNone.Enabled = False
            Me.cmdAssign.Visible = False
            Me.cmdAssign.Enabled = False
            Me.cmdStop.Visible = True
            Me.cmdStop.Enabled = True
            Me.cmdContinue.Visible = False
            Me.cmdContinue.Enabled = False

            UpdateMsgText("Assigning IP addresses to selected devices.  Please wait...", Me.AssignColor)

            Me.gbSubnet.Visible = False
            Me.PanelMsg.Visible = True
            Me.lblMsg.Visible = True
            TimerFlash.Interval = FlashOn
            TimerFlash.Enabled = True
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Post-run layout: the blink stops with the message left visible, and Continue becomes the
    ''' only way forward. Close stays disabled and m_AreAssigning stays set until
    ''' SetEnvironmentNormal. Any communication object still present, as after an exception, is
    ''' disposed here.
    ''' </summary>
    Private Sub SetEnvironmentAssignStop()
        Try
            TimerFlash.Enabled = False
            Me.lblMsg.Visible = True
            Me.cmdAssign.Visible = False
            Me.cmdAssign.Enabled = False
            Me.cmdStop.Visible = False
            Me.cmdStop.Enabled = False
            Me.cmdContinue.Visible = True
            Me.cmdContinue.Enabled = True

            If Not m_UDPComm Is Nothing Then
                m_UDPComm.Dispose()
                m_UDPComm = Nothing
            End If
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Idle layout. Assign is disabled while the main window is in snapshot mode, and All/None are
    ''' disabled in single-device mode.
    ''' </summary>
    Private Sub SetEnvironmentNormal()
        Try
            m_AreAssigning = False
            TimerFlash.Enabled = False
            m_StopPressed = False
            Me.cmdClose.Enabled = True

            If m_AssignByMac Then
                Me.cmdAll.Enabled = False
                Me.cmdNone.Enabled = False
            Else
                Me.cmdAll.Enabled = True
                Me.cmdNone.Enabled = True
            End If

            Me.cmdAssign.Visible = True
            If frmMaine.DefInstance.SnapshotMode Then
                Me.cmdAssign.Enabled = False
            Else
                Me.cmdAssign.Enabled = True
            End If
            Me.cmdStop.Visible = False
            Me.cmdStop.Enabled = False
            Me.cmdContinue.Visible = False
            Me.cmdContinue.Enabled = False
            Me.PanelMsg.Visible = False
            Me.gbSubnet.Visible = True
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets colour before text so the new message never appears in the previous colour.
    ''' </summary>
    Private Sub UpdateMsgText(ByVal MsgText As String, ByVal MsgColor As Color)
        Try
            Me.lblMsg.ForeColor = MsgColor
            Me.lblMsg.Text = MsgText
        Catch ex As Exception
            modVIP102.ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region

End Class
