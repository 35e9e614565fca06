' Lets the user pick a subnet and enter per-model quantities in a grid, then creates that many
' sample devices in the database, each with a new random MAC and the next free IP address on the
' subnet. A click on Add checks its inputs on the UI thread, then starts AddAllDevices on a
' background thread through BeginInvoke, and AddComplete runs when that work ends. The worker
' reads the grid's DataTable directly and sends its counter and message updates back to the UI
' thread through Control.Invoke. m_AreAdding stays set from the start of an add until the user
' clicks Continue, and while it is set the form refuses to close, to edit subnets or to take
' keystrokes. Continue subtracts what was added from the requested quantities, so a run that was
' stopped or that failed partway can be resumed.
Option Explicit On

Public Class frmAddSampleDevices

#Region " Private Declarations "
    ''' <summary>
    ''' Grid column index of Quantity, the only editable displayed column; the current-cell handler
    ''' forces the cursor back to it.
    ''' </summary>
    Private Const ColQuan As Integer = 0

    ''' <summary>
    ''' Applied to both the DataColumn and the editing TextBox, so one row can request at most 999
    ''' devices.
    ''' </summary>
    Private Const MAX_QUANTITY_LEN As Integer = 3

    ''' <summary>
    ''' Set by SetEnvironmentAddStart and cleared only by SetEnvironmentNormal, so it stays True
    ''' after the worker ends until Continue is clicked.
    ''' </summary>
    Private m_AreAdding As Boolean
    ''' <summary>
    ''' Written on the UI thread by the Stop button and read by the worker loop in AddAllDevices
    ''' before each device.
    ''' </summary>
    Private m_StopPressed As Boolean

    ''' <summary>
    ''' Wraps the only table behind the grid; the grid edits its rows while the worker reads Model,
    ''' DevType and the counts from the same rows.
    ''' </summary>
    Private dbView As DataView

    ''' <summary>
    ''' Kept in a field so that AddComplete can call EndInvoke on the same delegate instance that
    ''' began the call.
    ''' </summary>
    Private addDeleg As AddAllDevicesDelegate

    Private AddColor As Color = Color.RoyalBlue
    Private SuccessColor As Color = Color.ForestGreen
    Private FailColor As Color = Color.Firebrick

    ''' <summary>
    ''' Used only for BeginInvoke/EndInvoke; the other three delegates let UI-updating methods call
    ''' themselves again through Invoke when they are reached from the worker thread.
    ''' </summary>
    Private Delegate Function AddAllDevicesDelegate(ByVal IPRecs() As VIP102Tool.DataItems.dbIPPool, ByVal NumAvailIP As Integer, ByVal NetMask As String, ByVal Gateway As String) As Boolean
    Private Delegate Sub SetEnvAddStopDelegate()
    Private Delegate Sub UpdateMsgTextDelegate(ByVal MsgText As String, ByVal MsgColor As Color)
    Private Delegate Sub IncrementTotalAddedDelegate(ByVal dbRow As DataRow)

#End Region

    ''' <summary>
    ''' SetupDeviceGrid must run before SetEnvironmentNormal, because the Add button is enabled only
    ''' when dbView already exists.
    ''' </summary>
    Private Sub frmAddSampleDevices_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CenterScreen(Me)
            Me.Icon = frmMaine.DefInstance.Icon

            ' Fill the subnet combo box.
            Me.FillSubnetBox("")

            ' Setup the device grid.
            Me.SetupDeviceGrid()

            ' Make sure the environment is ready for adding.
            Me.SetEnvironmentNormal()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels any close attempt, including the window's own close box, while an add is running or
    ''' waiting for Continue; otherwise releases the view.
    ''' </summary>
    Private Sub frmAddSampleDevices_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            'UPGRADE_NOTE: Do not allow the form to close if we are adding.
            If m_AreAdding Then
                e.Cancel = True
            Else
                'UPGRADE_NOTE: Object dbView may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                If Not (dbView Is Nothing) Then
                    dbView.Dispose()
                End If
                dbView = Nothing
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A SelectedIndex of -1, which the combo has right after FillSubnetBox clears it, blanks both
    ''' labels.
    ''' </summary>
    Private Sub cboSubnet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubnet.SelectedIndexChanged
        Try
            Dim dbSubnet As DataItems.dbSubnet
            Dim Gateway As String, NetMask As String

            If Me.cboSubnet.SelectedIndex < 0 Then
                NetMask = ""
                Gateway = ""
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object cboSubnet.SelectedItem. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                dbSubnet = CType(Me.cboSubnet.SelectedItem, VIP102Tool.DataItems.dbSubnet)
                NetMask = dbSubnet.NetMask
                Gateway = dbSubnet.Gateway
            End If

            Me.lblMask.Text = "Mask:  " & NetMask
            Me.lblGateway.Text = "Gateway:  " & Gateway
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order, each gated by ProceedOK, so only the first failing check
    ''' shows a message and no data work happens until the cheap checks pass.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim ProceedOK As Boolean

        Try
            Dim dbSubnet As DataItems.dbSubnet
            Dim dbRow As DataRow
            Dim NetMask As String, Gateway As String, AvailIPs() As DataItems.dbIPPool
            Dim NumAvailIP As Integer, IPReady As IAsyncResult, TotalQuantity As Integer
            Dim Subnet As String

            If Not m_AreAdding Then
                ProceedOK = True

                ' Make sure the data table is updated with any changes from the grid.
                Me.dbView.Table.AcceptChanges()

                ' Make sure we have any quantities to add.
                TotalQuantity = 0
                If ProceedOK Then
                    ' Quantities are already normalized by DataRowChanged to digit-only text or
                    ' empty, so Val here only parses digits.
                    For Each dbRow In Me.dbView.Table.Rows
                        If Not IsDBNull(dbRow.Item("Quantity")) Then
                            If Len(dbRow.Item("Quantity")) > 0 Then
                                ' For example, rows holding "3" and "2" give TotalQuantity 5,
                                ' which is later compared with the number of free addresses.
                                TotalQuantity += Val(dbRow.Item("Quantity"))
                            End If
                        End If
                    Next
                End If

                If (ProceedOK) AndAlso (TotalQuantity = 0) Then
                    ProceedOK = False
                    Dim msgZero As String
                    msgZero = "Please enter quantities for any device that should be added to the system."
                    MsgBox(msgZero, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Quantities Required")
                End If

                ' Get the subnet to use.
                If ProceedOK Then
                    ' The subnet's mask and gateway come from the selected dbSubnet object, not
                    ' from the label text.
                    If Me.cboSubnet.SelectedIndex < 0 Then
                        ProceedOK = False

                        Dim msgSub As String
                        msgSub = "A valid subnet must be selected to use for adding devices."
                        MsgBox(msgSub, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Subnet Required")
                    Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object Me.cboSubnet.SelectedItem. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        dbSubnet = CType(Me.cboSubnet.SelectedItem, VIP102Tool.DataItems.dbSubnet)
                        Subnet = dbSubnet.Subnet
                        NetMask = dbSubnet.NetMask
                        Gateway = dbSubnet.Gateway
                    End If
                End If

                ' Make sure the subnet mask is valid.
                If ProceedOK Then
                    ' Checked here, before any database work, because AddSingleDevice writes this
                    ' mask into every new device.
                    If Not ValidSubnetMask(NetMask) Then
                        ProceedOK = False

                        Dim msgMask As String
                        msgMask = "The selected subnet requires a valid mask before it can be used to add devices."
                        MsgBox(msgMask, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid Subnet Mask")
                    End If
                End If

                ' Make sure the gateway is valid.
                If ProceedOK Then
                    If Not ValidIP(Gateway, False) Then
                        ProceedOK = False

                        Dim msgGateway As String
                        msgGateway = "The selected subnet requires a valid gateway before it can be used to add devices."
                        MsgBox(msgGateway, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid Gateway")
                    End If
                End If

                ' Get the list of unused IP's in the subnet.
                If ProceedOK Then
                    ' The wait cursor is set before the database call; each failure branch below
                    ' resets it at once.
                    Me.Cursor = Cursors.WaitCursor
                    ' AvailIPs and NumAvailIP are filled by this call; the worker uses only the
                    ' first NumAvailIP entries, one per device, in order.
                    If Not dbAccess.GetAvailableIPs(Subnet, AvailIPs, NumAvailIP) Then
                        ProceedOK = False

                        Me.Cursor = Cursors.Default
                        Dim msgData As String
                        msgData = "A data error occured and devices cannot be added at this time."
                        MsgBox(msgData, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Data Error")
                    ElseIf NumAvailIP < TotalQuantity Then
                        ProceedOK = False

                        Me.Cursor = Cursors.Default
                        Dim msgAvailIPs As String
                        msgAvailIPs = "There are not enough available IP address on the selected subnet to add the devices." & ControlChars.CrLf & ControlChars.CrLf & _
                            "Please enter more IP addresses or change the device quantites that will be added."
                        MsgBox(msgAvailIPs, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Insufficient Addresses")
                    End If
                End If

                ' Call the add engine.
                If ProceedOK Then
                    ' Start the async call chain.
                    Me.addDeleg = New AddAllDevicesDelegate(AddressOf AddAllDevices)

                    ' Must run before BeginInvoke so m_AreAdding and a cleared m_StopPressed are
                    ' in place before the worker can read them.
                    Me.SetEnvironmentAddStart()
                    Try
                        ' The delegate's BeginInvoke runs AddAllDevices on a thread-pool thread
                        ' and then calls AddComplete on that thread; the result handle is not kept
                        ' because AddComplete receives it.
                        IPReady = Me.addDeleg.BeginInvoke(AvailIPs, NumAvailIP, NetMask, Gateway, AddressOf AddComplete, Nothing)
                    Catch ex As Exception
                        ErrorLog.WriteException(ex)

                        Me.UpdateMsgText("Unable to add all requested devices or data to the system at this time.", FailColor)
                        Me.SetEnvironmentAddStop()
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' On success the wait cursor is left on on purpose; SetEnvironmentAddStop clears it
            ' when the background add ends.
            If Not ProceedOK Then
                Me.Cursor = Cursors.Default
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The button is also disabled during an add, so this check covers the time between the add
    ''' ending and Continue being clicked.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            'UPGRADE_NOTE: Do not allow the form to close if we are adding.
            If Not m_AreAdding Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Must come before SetEnvironmentNormal, which clears m_AreAdding and puts the subnet box and
    ''' Add button back.
    ''' </summary>
    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Reset quantities.
            Me.ResetValuesAfterAdd()

            ' Return to the normal environment.
            Me.SetEnvironmentNormal()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the subnet editor on the selected subnet, then reloads the combo so it shows what was
    ''' saved and selects that subnet again.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Dim frmSub As frmSubnet
        Dim Subnet As String

        Try
            If Not m_AreAdding Then
                If Me.cboSubnet.SelectedIndex >= 0 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.cboSubnet.SelectedItem. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Dim dbSubnet As DataItems.dbSubnet
                    dbSubnet = CType(Me.cboSubnet.SelectedItem, VIP102Tool.DataItems.dbSubnet)
                    Subnet = dbSubnet.Subnet

                    frmSub = New frmSubnet
                    frmSub.Subnet = Subnet
                    frmSub.ShowDialog()
                    ' An empty EnteredSubnet means the dialog saved nothing, so the combo and main
                    ' window are left alone.
                    If frmSub.EnteredSubnet.Length > 0 Then
                        Me.FillSubnetBox(frmSub.EnteredSubnet)
                        ' A full refresh of the main window is needed only when devices changed;
                        ' otherwise only the description shown there is updated.
                        If frmSub.AnyDeviceModified Then
                            frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
                        Else
                            frmMaine.DefInstance.UpdateSubnetDesc(frmSub.EnteredSubnet, frmSub.EnteredDesc)
                        End If
                    End If
                    frmSub.Dispose()
                    frmSub = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Edit with a blank subnet; after a save the new subnet is selected and the main
    ''' window refreshed.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim frmSub As frmSubnet

        Try
            'UPGRADE_NOTE: Do not allow clicking on controls that may modify databases we are also using.
            If Not m_AreAdding Then
                frmSub = New frmSubnet
                frmSub.Subnet = ""
                frmSub.ShowDialog()
                If frmSub.EnteredSubnet.Length > 0 Then
                    Me.FillSubnetBox(frmSub.EnteredSubnet)
                    frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
                End If
                frmSub.Dispose()
                frmSub = Nothing
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only sets a flag; the worker sees it before its next device, so a device that is being added
    ''' when the button is clicked still finishes.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Try
            ' Set the flag.
            m_StopPressed = True

            Me.cmdStop.Enabled = False
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setting CurrentCell raises this event again, but then the column is already ColQuan, so the
    ''' redirect happens only once.
    ''' </summary>
    Private Sub grdDevices_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdDevices.CurrentCellChanged
        Dim dCell As DataGridCell

        Try
            dCell = Me.grdDevices.CurrentCell
            If dCell.ColumnNumber <> ColQuan Then
                Me.grdDevices.CurrentCell = New DataGridCell(dCell.RowNumber, ColQuan)
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#Region "Private Functions"
    ''' <summary>
    ''' Runs on the worker thread. It walks the grid rows in order and, for each unit requested,
    ''' takes a unique MAC and the next free IP and calls AddSingleDevice. Any failure sets HasError
    ''' and the loop goes on, so the result is True only when every requested device and the final
    ''' sync succeeded.
    ''' </summary>
    Private Function AddAllDevices(ByVal IPRecs() As VIP102Tool.DataItems.dbIPPool, ByVal NumAvailIP As Integer, ByVal NetMask As String, ByVal Gateway As String) As Boolean
        Dim MacNums As ArrayList
        Dim HasError As Boolean, DeviceAdded As Boolean
        Dim BoxRec As DataItems.dbBox
        Dim dbRow As DataRow
        Dim DefFilePath As String, QuantityToAdd As Integer, FromQuant As Integer
        Dim CurrIPIndex As Integer
        Dim TryNewMac As String, TryCnt As Integer, GoodMac As String
        Dim EvRandom As Random

        Try
            HasError = False
            DeviceAdded = False

            ' Setup IP pool.
            CurrIPIndex = 0

            ' Get a list of all the devices in the database.  We are sure that
            ' the devices we are adding do not currently exist in the system.
            If Not dbAccess.GetAllMacs(MacNums, False) Then
                ' Without the existing MAC list the uniqueness check is impossible, so nothing at
                ' all is added.
                HasError = True

            Else
                ' Setup a few other variables.
                DefFilePath = FixPath(AppPath & "Defaults\VIPDevices")

                ' Setup random number generator.
                EvRandom = New System.Random(CInt(System.DateTime.Now.Ticks And &H7FFFFFFF))

                ' Use the default code length if there are no devices yet.
                If (dbAccess.GetNumBoxes(ScanStates.StateLoaded) = 0) Then
                    ' Changes the shared CURRENT_CODE_LENGTH only when no loaded boxes exist, so
                    ' the template below takes the default length.
                    CURRENT_CODE_LENGTH = DEF_DIALCODE_LENGTH
                End If

                ' Get the DB record for this new box.
                BoxRec = New DataItems.dbBox
                ' One template record is reused for every device; the model fields are overwritten
                ' per row and MacNum/IPAddr per device before each AddSingleDevice call.
                With BoxRec
                    .BoxName = "FACTORY DEFAULT"
                    .ToolVersMajor = WhoAmIVersMajor
                    .ToolVersMinor = WhoAmIVersMinor
                    .ScanState = ScanStates.StateGotFiles
                    .UpdateRequired = False
                    .ResetRequired = False
                    .LastUpdateName = "local"
                    .LastUpdateTime = ""
                    .LogLevel = 0
                    .DialCodeLength = CURRENT_CODE_LENGTH
                    .BoxTimeZone = 0
                    .StartupRev = "1.00"
                End With

                ' Get a box record, and start file copy.
                For Each dbRow In Me.dbView.Table.Rows
                    If Not IsDBNull(dbRow.Item("Quantity")) Then
                        If Len(dbRow.Item("Quantity")) > 0 Then
                            ' Val tolerates the text value; with the 3-character limit the result
                            ' is 0 to 999.
                            QuantityToAdd = CInt(Val(dbRow.Item("Quantity")))

                            If QuantityToAdd > 0 Then
                                BoxRec.Model = CStr(dbRow.Item("Model"))
                                BoxRec.DevType = CInt(dbRow.Item("DevType"))
                                BoxRec.Channels = CInt(dbRow.Item("Channels"))
                                BoxRec.Inputs = CInt(dbRow.Item("Inputs"))
                                BoxRec.Relays = CInt(dbRow.Item("Relays"))

                                ' Required software version depends only on device type, so it is
                                ' looked up once per row rather than per device.
                                BoxRec.SoftwareMajor = dbAccess.GetDeviceTypeReqVersMajor(BoxRec.DevType)
                                BoxRec.SoftwareMinor = dbAccess.GetDeviceTypeReqVersMinor(BoxRec.DevType)

                                For FromQuant = 1 To QuantityToAdd
                                    ' This will throttle the add a bit.
                                    System.Threading.Thread.Sleep(15)

                                    ' Check for exit from main loop.
                                    If m_StopPressed OrElse CurrIPIndex >= NumAvailIP Then
                                        ' Exit For leaves only this row's quantity loop; the outer
                                        ' loop moves on, but each later row hits the same test on
                                        ' its first pass, so no more devices are added.
                                        HasError = True
                                        Exit For
                                    End If

                                    ' Find an unused mac number.
                                    GoodMac = ""
                                    ' Tries up to 500 random MACs; since the prefix is fixed, only
                                    ' the lower 24 bits vary between tries.
                                    For TryCnt = 1 To 500
                                        TryNewMac = GenerateNewMac(EvRandom)

                                        ' If the mac doesn't exist yet we will save it to add it.
                                        If Not MacNums.Contains(TryNewMac) Then
                                            GoodMac = TryNewMac
                                            ' Adding the chosen MAC to the list keeps two devices
                                            ' in the same run from getting the same MAC.
                                            MacNums.Add(GoodMac)
                                            Exit For
                                        End If
                                    Next

                                    ' When no MAC is found this unit is skipped but its IP is not
                                    ' used, so the next unit still gets that address.
                                    If GoodMac.Length = 0 Then
                                        HasError = True
                                    Else
                                        ' We can now add this device.
                                        BoxRec.MacNum = GoodMac

                                        ' Set the IP we will use.
                                        BoxRec.IPAddr = IPRecs(CurrIPIndex).IPAddr
                                        ' Advances only after an IP is given out, and the check at
                                        ' the top of the loop keeps the index below NumAvailIP.
                                        CurrIPIndex += 1

                                        ' IncrementTotalAdded runs only on full success, so
                                        ' TotalAdded counts devices that really remain in the
                                        ' database; ResetValuesAfterAdd later relies on that.
                                        If Me.AddSingleDevice(BoxRec, NetMask, Gateway, DefFilePath) Then
                                            ' Increment the total added.
                                            Me.IncrementTotalAdded(dbRow)
                                            DeviceAdded = True
                                        Else
                                            HasError = True
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next

                ' See if we need to synchronize the TCC databases.
                If DeviceAdded Then
                    ' Runs whenever at least one device was added, even if others failed, so
                    ' partial results are still synchronized and cached.
                    If Not dbAccess.SynchronizeData() Then
                        HasError = True
                    End If

                    If Not dbAccess.BuildStaticCache(False, False) Then
                        HasError = True
                    End If
                End If

            End If

            ' False means either a hard stop or at least one failed unit; AddComplete shows the
            ' failure text in both cases.
            AddAllDevices = Not HasError
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddAllDevices = False
        End Try
    End Function

    ''' <summary>
    ''' Called on the worker thread when AddAllDevices ends. It collects the result, posts the
    ''' message, refreshes the main window and always moves the form to its stopped state.
    ''' </summary>
    Private Sub AddComplete(ByVal ar As IAsyncResult)
        Dim AddOK As Boolean

        Try
            ' This should complete the async call chain.
            Try
                ' If EndInvoke throws, AddOK stays False and the failure message is shown.
                AddOK = Me.addDeleg.EndInvoke(ar)
            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try

            ' Update the UI.  Use a cross-thread invoke to make
            ' sure we can update the UI on this thread.
            If AddOK Then
                ' UpdateMsgText passes the call to the UI thread itself, so calling it from here
                ' is intended.
                Me.UpdateMsgText("All requested devices have been added to the system.", SuccessColor)
            Else
                Me.UpdateMsgText("Unable to add all requested devices or data to the system at this time.", FailColor)
            End If

            ' Runs whether or not the add succeeded, since even a partial run may have added
            ' devices.
            frmMaine.DefInstance.RefreshDisplay(True, True, True, True)

            ' Accept any changes to the data view table.
            Me.dbView.Table.AcceptChanges()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' In Finally so the Stop button is hidden and Continue shown even when the steps above
            ' throw.
            Me.SetEnvironmentAddStop()
        End Try
    End Sub

    ''' <summary>
    ''' Creates one box and its data in four steps: the box row, the default files for its type, its
    ''' network data, and the Loaded scan state. If any step after the first fails or throws, the
    ''' box row is deleted again so no half-built device is left behind.
    ''' </summary>
    Private Function AddSingleDevice(ByVal BoxRec As DataItems.dbBox, ByVal NetMask As String, ByVal Gateway As String, ByVal FilePath As String) As Boolean
        Dim MacNum As String, IsUpdate As Boolean, DidAdd As Boolean, FileReadOK As Boolean, GoodExit As Boolean

        Try
            GoodExit = False
            DidAdd = False

            ' Will need the mac.
            MacNum = BoxRec.MacNum

            ' Start on the database work.
            If dbAccess.AddBox(BoxRec) Then
                ' Set right after AddBox succeeds so the Finally block knows there is a row to
                ' remove.
                DidAdd = True

                ' Need to copy any default files for the device type.
                FileReadOK = ReadAllFiles(MacNum, FilePath, BoxRec.DevType, False, False, IsUpdate)
                ' AndAlso stops at the first failing step; the box keeps its starting scan state
                ' unless all three succeed.
                If FileReadOK AndAlso _
                        dbAccess.UpdateNetworkSampleData(MacNum, BoxRec.IPAddr, NetMask, Gateway) AndAlso _
                        dbAccess.SetBoxScanState(MacNum, ScanStates.StateLoaded) Then
                    GoodExit = True

                    ' IsUpdate as left by ReadAllFiles decides whether the new box is also flagged
                    ' as needing an update.
                    If IsUpdate Then
                        dbAccess.SetBoxUpdateRequired(True, MacNum)
                    End If
                End If
            End If

            AddSingleDevice = GoodExit
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            AddSingleDevice = False
        Finally
            ' Covers both a False result and an exception; if AddBox itself failed, nothing is
            ' deleted.
            If (Not GoodExit) And (DidAdd) Then
                dbAccess.DeleteBox(BoxRec.MacNum)
            End If
        End Try
    End Function

    ''' <summary>
    ''' RowChanged handler that turns a Quantity into clean digit text or empty. Writing the column
    ''' raises RowChanged again, but on that pass the value already matches, so the handler calls
    ''' itself only once.
    ''' </summary>
    Private Shared Sub DataRowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        Try
            Dim qVal As Double, RawQuantity As String, TrimQuantity As String, SetQuantity As String

            If Not IsDBNull(e.Row.Item("Quantity")) Then
                ' Get the various quantites available.
                SetQuantity = ""
                RawQuantity = CStr(e.Row.Item("Quantity"))
                TrimQuantity = Trim(RawQuantity)
                ' Blank, whitespace-only or non-digit input is cleared rather than rejected, so
                ' the row is saved with an empty quantity.
                If Len(TrimQuantity) = 0 Then
                    SetQuantity = ""
                ElseIf Not AllDigits(TrimQuantity) Then
                    SetQuantity = ""
                Else
                    ' Example: " 07" trims to "07", Val gives 7 and CStr gives "7", which differs
                    ' from the raw text and is written back.
                    qVal = Val(TrimQuantity)

                    SetQuantity = CStr(qVal)

                    ' Any all-zero entry such as "000" becomes "", so zero never counts as a
                    ' requested quantity.
                    If SetQuantity = "0" Then
                        SetQuantity = ""
                    End If
                End If

                ' Writes only on a real change; an unconditional write would raise RowChanged
                ' forever.
                If SetQuantity <> RawQuantity Then
                    e.Row.Item("Quantity") = SetQuantity
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the combo from the database in ascending order and selects the subnet whose name
    ''' matches SubnetToSelect. Each selection raises SelectedIndexChanged, which updates the mask
    ''' and gateway labels.
    ''' </summary>
    Private Function FillSubnetBox(ByVal SubnetToSelect As String) As Boolean
        Dim I As Integer, FilledOK As Boolean
        Dim dbSubnets() As DataItems.dbSubnet, NumSubnets As Integer

        Try
            FilledOK = False

            ' Clear the combo box.
            Me.cboSubnet.Items.Clear()

            ' Get all subnets from the database.
            If dbAccess.GetSubnets(dbSubnets, NumSubnets, clsDataAccess.SortOrder.SortAscending) Then
                ' If several subnets share the wanted name, the last match stays selected because
                ' each match overwrites SelectedIndex.
                If NumSubnets > 0 Then
                    For I = 0 To NumSubnets - 1
                        Me.cboSubnet.Items.Add(dbSubnets(I))

                        ' Check for the selected subnet.
                        If dbSubnets(I).Subnet = SubnetToSelect Then
                            ' Selecting here, during the fill, fires the label handler at once.
                            Me.cboSubnet.SelectedIndex = I
                        End If
                    Next
                End If
                FilledOK = True
            End If

            ' When no entry matched, the first subnet is selected so the labels and Add always
            ' have one, if any exist.
            If (Me.cboSubnet.Items.Count > 0) AndAlso _
                    (Me.cboSubnet.SelectedIndex < 0) Then
                Me.cboSubnet.SelectedIndex = 0
            End If

            FillSubnetBox = FilledOK
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            FillSubnetBox = FilledOK
        End Try
    End Function

    ''' <summary>
    ''' Builds a MAC string from a fixed prefix plus three random bytes. Example: num = &amp;H12AB05
    ''' gives parts &amp;H12, &amp;HAB and &amp;H05, joined as "FF-FF-FF-12-AB-05".
    ''' </summary>
    Private Function GenerateNewMac(ByRef rng As Random) As String
        Try
            Dim result As String
            Dim num As Integer, BitPart As Integer

            ' The first 3 digits will remain the same.  We can use oui.txt and find
            ' numbers that are query-able on the internet.
            result = "FF-FF-FF"

            ' Generate a random number from 0 up to (not including) &HFFFFFF.
            num = rng.Next(0, &HFFFFFF)

            ' Take the upper part (bit range 16-23) of the mac and convert to hex.
            BitPart = CInt((num And &HFF0000) \ &H10000L)
            ' num never exceeds &HFFFFFE, so each masked part is at most &HFF and all three checks
            ' always pass.
            If BitPart <= &HFF Then
                result &= "-" & LeadingZeros(Hex(BitPart), 2)
            End If

            ' Take the middle part (bit range 8-15) of the mac and convert to hex.
            BitPart = CInt((num And &HFF00) \ &H100L)
            If BitPart <= &HFF Then
                result &= "-" & LeadingZeros(Hex(BitPart), 2)
            End If

            ' Take the lower part (bit range 0-7) of the mac and convert to hex.
            BitPart = num And &HFF
            If BitPart <= &HFF Then
                result &= "-" & LeadingZeros(Hex(BitPart), 2)
            End If

            ' 8 prefix characters plus three "-XX" groups make 17; any result of another length
            ' comes back empty and counts as a failed try in AddAllDevices.
            If result.Length <> 17 Then
                result = ""
            End If

            GenerateNewMac = result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            GenerateNewMac = ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the grid's vertical scroll bar among its child controls and reports whether it is
    ''' shown; SizeGrid uses this to leave room for it.
    ''' </summary>
    Private Function IsScrollBarVisible(ByVal aControl As System.Windows.Forms.Control) As Boolean
        Dim ctrl As Control, RetBool As Boolean

        Try
            ' See if there is a scroll bar associated with this control.
            RetBool = False
            For Each ctrl In aControl.Controls
                ' Compares exact types, so only the first child that is exactly a VScrollBar is
                ' checked.
                If ctrl.GetType() Is GetType(VScrollBar) Then
                    RetBool = ctrl.Visible
                    Exit For
                End If
            Next

            IsScrollBarVisible = RetBool
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            IsScrollBarVisible = False
        End Try
    End Function

    ''' <summary>
    ''' Attached to the Quantity editing TextBox, so it filters keys before they reach the table.
    ''' </summary>
    Private Sub NumericCellKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            ' The grid is enabled again once the add stops, so this check is what blocks editing
            ' until Continue.
            If m_AreAdding Then
                e.Handled = True
            Else
                ' Control characters pass so Backspace and other editing keys still work; pasted
                ' text is cleaned later by DataRowChanged.
                If (Not Char.IsDigit(e.KeyChar)) AndAlso (Not Char.IsControl(e.KeyChar)) Then
                    'UPGRADE_NOTE: Set property KeyAscii to 0 to cancel a KeyPress event. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="EAE760AC-DBED-465F-8CCF-9333F6D50876"'
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each row's request into what is still missing and clears TotalAdded. Example: Quantity
    ''' "5" with TotalAdded 3 becomes "2"; with TotalAdded 5 or more it becomes empty.
    ''' </summary>
    Private Sub ResetValuesAfterAdd()
        Dim dbRow As DataRow
        Dim RowAlreadyAdded As Integer, RowQuantity As Integer

        Try
            If Not (Me.dbView Is Nothing) Then
                For Each dbRow In Me.dbView.Table.Rows
                    RowQuantity = 0
                    RowAlreadyAdded = 0
                    ' TotalAdded has a default of 0 and is always set when rows are built, so the
                    ' CInt here does not meet a null.
                    RowAlreadyAdded = CInt(dbRow.Item("TotalAdded"))

                    ' Set the added column to 0.
                    dbRow.Item("TotalAdded") = 0

                    ' The inner Try keeps one bad row from stopping the reset of the rows after
                    ' it.
                    Try
                        If Not IsDBNull(dbRow.Item("Quantity")) Then
                            If Len(dbRow.Item("Quantity")) > 0 Then
                                RowQuantity = CInt(Val(dbRow.Item("Quantity")))
                                If RowQuantity > 0 Then
                                    ' Writing Quantity fires DataRowChanged, which leaves these
                                    ' digit-only results as they are.
                                    If RowQuantity > RowAlreadyAdded Then
                                        dbRow.Item("Quantity") = CStr(RowQuantity - RowAlreadyAdded)
                                    Else
                                        dbRow.Item("Quantity") = ""
                                    End If
                                Else
                                    dbRow.Item("Quantity") = ""
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.WriteException(ex)
                    End Try
                Next
                ' Commits the reset values so the next add reads them as the current state.
                Me.dbView.Table.AcceptChanges()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called on the UI thread just before the worker starts; it locks the grid and close button
    ''' and swaps Add for Stop.
    ''' </summary>
    Private Sub SetEnvironmentAddStart()
        Try
            m_AreAdding = True
            ' Cleared here so a Stop click from an earlier run does not end the new one at once.
            m_StopPressed = False

            Me.cmdClose.Enabled = False
            Me.grdDevices.Enabled = False
            Me.cmdAdd.Visible = False
            Me.cmdAdd.Enabled = False
            Me.cmdStop.Visible = True
            Me.cmdStop.Enabled = True
            Me.cmdContinue.Visible = False
            Me.cmdContinue.Enabled = False
            Me.UpdateMsgText("Please wait while devices are added to the system...", AddColor)
            ' Hiding the subnet group keeps the subnet from being changed while its addresses are
            ' being used.
            Me.gbSubnet.Visible = False
            Me.lblMsg.Visible = True
            Me.PanelMsg.Visible = True
            Me.Cursor = Cursors.WaitCursor
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the end of an add. m_AreAdding and the disabled Close button are left as they are, so
    ''' Continue, shown here, is the only way back to normal.
    ''' </summary>
    Private Sub SetEnvironmentAddStop()
        Try
            ' Reached from AddComplete on the worker thread; Invoke waits until the same method
            ' has run on the UI thread.
            If Me.InvokeRequired Then
                Me.Invoke(New SetEnvAddStopDelegate(AddressOf Me.SetEnvironmentAddStop))
            Else
                Me.Cursor = Cursors.Default

                ' Keeps the result message visible so the user can read it before clicking
                ' Continue.
                Me.lblMsg.Visible = True
                Me.cmdAdd.Visible = False
                Me.cmdAdd.Enabled = False
                Me.cmdStop.Visible = False
                Me.cmdStop.Enabled = False
                Me.cmdContinue.Visible = True
                Me.cmdContinue.Enabled = True
                Me.grdDevices.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the idle layout and clears both flags; this is the only place m_AreAdding goes back
    ''' to False.
    ''' </summary>
    Private Sub SetEnvironmentNormal()
        Try

            m_AreAdding = False
            m_StopPressed = False

            Me.cmdClose.Enabled = True
            Me.cmdAdd.Visible = True

            ' Only enable the add button if we have a data view.
            If Me.dbView Is Nothing Then
                Me.cmdAdd.Enabled = False
            Else
                Me.cmdAdd.Enabled = True
            End If

            Me.cmdStop.Visible = False
            Me.cmdStop.Enabled = False
            Me.cmdContinue.Visible = False
            Me.cmdContinue.Enabled = False
            Me.UpdateMsgText("", AddColor)
            Me.lblMsg.Visible = False
            Me.PanelMsg.Visible = False
            Me.gbSubnet.Visible = True
            Me.grdDevices.Enabled = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an eight-column table with one row per known model, shows only Quantity, TotalAdded
    ''' and Device, and keeps Model, DevType, Channels, Inputs and Relays hidden for AddAllDevices
    ''' to read. Returns False when the model list cannot be read, but still binds an empty view.
    ''' </summary>
    Private Function SetupDeviceGrid() As Boolean
        Dim grdTextCol As DataGridTextBoxColumn
        Dim dbCol As DataColumn, dbRow As DataRow, dbSet As DataSet
        Dim dbTable As DataTable, DevDesc As String, dbTableStyle As DataGridTableStyle
        Dim I As Integer, HasError As Boolean
        Dim modelInfo() As DataItems.dbModelInfo, NumModels As Integer, GoodExit As Boolean
        Dim dbTableName As String

        Try
            HasError = False

            dbTableName = "ModelInfo"

            ' Setup table.
            dbTable = New DataTable(dbTableName)
            'Add columns to the table.
            'Quantity column.
            dbCol = New DataColumn("Quantity", GetType(String))
            ' An empty default matches the "no quantity" value that the rest of the form checks
            ' with Len.
            dbCol.DefaultValue = ""
            dbCol.MaxLength = MAX_QUANTITY_LEN
            dbTable.Columns.Add(dbCol)

            'Total Added column.
            dbCol = New DataColumn("TotalAdded", GetType(Integer))
            dbCol.DefaultValue = 0
            dbTable.Columns.Add(dbCol)

            'Device column.
            dbCol = New DataColumn("Device", GetType(String))
            ' Descriptive columns are read-only so only Quantity and the code-maintained
            ' TotalAdded can change.
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'Model column.
            dbCol = New DataColumn("Model", GetType(String))
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'DevType column.
            dbCol = New DataColumn("DevType", GetType(Integer))
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'Channels column.
            dbCol = New DataColumn("Channels", GetType(Integer))
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'Inputs column.
            dbCol = New DataColumn("Inputs", GetType(Integer))
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'Relays column.
            dbCol = New DataColumn("Relays", GetType(Integer))
            dbCol.ReadOnly = True
            dbTable.Columns.Add(dbCol)

            'Build the dataset.
            dbSet = New DataSet
            dbSet.Tables.Add(dbTable)

            ' Setup the table style.
            dbTableStyle = New DataGridTableStyle
            ' Must match the DataTable name, or the grid ignores this style and shows all eight
            ' columns.
            dbTableStyle.MappingName = dbTableName
            dbTableStyle.AllowSorting = False
            dbTableStyle.RowHeadersVisible = False

            ' Quantity column style.
            grdTextCol = New DataGridTextBoxColumn
            grdTextCol.MappingName = "Quantity"
            grdTextCol.HeaderText = "Quantity"
            grdTextCol.NullText = ""
            grdTextCol.Width = 100
            grdTextCol.Alignment = HorizontalAlignment.Left
            grdTextCol.ReadOnly = False
            grdTextCol.TextBox.MaxLength = MAX_QUANTITY_LEN
            ' The key filter is attached to the style's own TextBox, which the grid reuses when
            ' editing every Quantity cell.
            AddHandler grdTextCol.TextBox.KeyPress, AddressOf Me.NumericCellKeyPress
            dbTableStyle.GridColumnStyles.Add(grdTextCol)

            ' Total Added column style.
            grdTextCol = New DataGridTextBoxColumn
            grdTextCol.MappingName = "TotalAdded"
            grdTextCol.HeaderText = "Total Added"
            grdTextCol.NullText = "0"
            grdTextCol.Width = 100
            grdTextCol.Alignment = HorizontalAlignment.Left
            grdTextCol.ReadOnly = True
            dbTableStyle.GridColumnStyles.Add(grdTextCol)

            ' Device column style.
            grdTextCol = New DataGridTextBoxColumn
            grdTextCol.MappingName = "Device"
            grdTextCol.HeaderText = "Device"
            grdTextCol.NullText = ""
            ' Starting width for Device that leaves room for the two 100-pixel columns; SizeGrid
            ' then stretches it to fit.
            grdTextCol.Width = Me.grdDevices.Width - 220
            grdTextCol.Alignment = HorizontalAlignment.Left
            grdTextCol.ReadOnly = True
            dbTableStyle.GridColumnStyles.Add(grdTextCol)

            ' Because grdDevices.TableStyles(0) is read by SizeGrid, this style must be added
            ' before it runs.
            Me.grdDevices.TableStyles.Add(dbTableStyle)

            ' Get the list of models to display.
            If Not dbAccess.GetAllModelInfo(modelInfo, NumModels) Then
                HasError = True
            ElseIf (NumModels > 0) Then
                For I = 0 To (NumModels - 1)
                    ' Models with an empty name or an empty type description are skipped, so not
                    ' every model returned gets a row.
                    If Len(modelInfo(I).Model) > 0 Then
                        DevDesc = ""
                        DevDesc = dbAccess.GetDeviceTypeDesc(modelInfo(I).DevType)

                        If Len(DevDesc) > 0 Then
                            ' DEVINFO is indexed by DevType and decides whether the model name
                            ' goes in front of the description.
                            If DEVINFO(modelInfo(I).DevType).ShowDeviceModel Then
                                DevDesc = modelInfo(I).Model & " : " & DevDesc
                            End If

                            'Create a new row.
                            dbRow = dbTable.NewRow()

                            ' Populate columns with values to be added.
                            dbRow.Item("Quantity") = ""
                            dbRow.Item("TotalAdded") = 0
                            dbRow.Item("Device") = DevDesc
                            dbRow.Item("Model") = modelInfo(I).Model
                            dbRow.Item("DevType") = modelInfo(I).DevType
                            dbRow.Item("Channels") = modelInfo(I).Channels
                            dbRow.Item("Inputs") = modelInfo(I).Inputs
                            dbRow.Item("Relays") = modelInfo(I).Relays

                            ' Add display row.
                            dbTable.Rows.Add(dbRow)
                        End If
                    End If
                Next
            End If

            ' The view allows only edits, so the user cannot add or delete rows through the grid.
            Me.dbView = New DataView(dbSet.Tables(dbTableName))
            Me.dbView.AllowDelete = False
            Me.dbView.AllowEdit = True
            Me.dbView.AllowNew = False
            ' Attached after the rows are loaded, so normalization applies only to the user's
            ' later edits.
            AddHandler Me.dbView.Table.RowChanged, AddressOf DataRowChanged

            Me.grdDevices.DataSource = Me.dbView

            ' Runs after binding so a scroll bar brought on by the row count is taken into
            ' account.
            Me.SizeGrid()

            GoodExit = Not HasError
            SetupDeviceGrid = GoodExit
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetupDeviceGrid = False
        End Try
    End Function

    ''' <summary>
    ''' Stretches the last displayed column to fill the grid's client width. Example: client width
    ''' 400, no scroll bar and hidden row headers give 396 available; the first two columns use 200,
    ''' so Device gets 196.
    ''' </summary>
    Private Sub SizeGrid()
        Dim dgTS As DataGridTableStyle, dgColStyle As DataGridColumnStyle
        Dim ColCnt As Integer, colNdx As Integer, TotalColWidth As Integer
        Dim scrollWidth As Integer, largeColWidth As Integer

        Try
            dgTS = Me.grdDevices.TableStyles(0)

            ' Get the number of displayed (visible) columns.
            ColCnt = 0
            For Each dgColStyle In dgTS.GridColumnStyles
                ColCnt += 1
            Next

            ' Check for a scroll bar. If one is visible, set the width accordingly.
            scrollWidth = 0
            ' Taking the scroll bar width off keeps the stretched column from pushing a horizontal
            ' scroll bar into view.
            If IsScrollBarVisible(Me.grdDevices) Then
                scrollWidth = SystemInformation.VerticalScrollBarWidth
            End If

            ' Calculate the width available for the columns.
            largeColWidth = Me.grdDevices.ClientSize.Width - scrollWidth - 4

            ' Add up the widths of the displayed columns except the last one.
            If dgTS.RowHeadersVisible Then TotalColWidth = dgTS.RowHeaderWidth

            ' Adds up every column but the last; ColCnt counts column styles, which is three here.
            For colNdx = 0 To ColCnt - 2
                TotalColWidth = TotalColWidth + dgTS.GridColumnStyles(colNdx).Width
            Next

            ' Resize the last column to fill the remaining width.
            If TotalColWidth < largeColWidth Then
                ' Only widens; if the other columns already fill the space, the last column keeps
                ' its current width.
                dgTS.GridColumnStyles((ColCnt - 1)).Width = largeColWidth - TotalColWidth
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one to the row's TotalAdded on the UI thread, since the grid is bound to the table.
    ''' </summary>
    Private Sub IncrementTotalAdded(ByVal dbRow As DataRow)
        ' Invoke is synchronous, so the worker waits here until the counter shows before adding
        ' the next device.
        If Me.InvokeRequired Then
            Me.Invoke(New IncrementTotalAddedDelegate(AddressOf IncrementTotalAdded), New Object() {dbRow})
        Else
            dbRow.Item("TotalAdded") += 1
        End If
    End Sub

    ''' <summary>
    ''' Invoke makes the worker wait until the label changes, and the nested call gets the same text
    ''' and color again on the UI thread.
    ''' </summary>
    Private Sub UpdateMsgText(ByVal MsgText As String, ByVal MsgColor As Color)
        ' Update msg text and color.  This can be called from
        ' any thread.
        Try
            ' Checks the label rather than the form; both belong to the UI thread.
            If Me.lblMsg.InvokeRequired Then
                Me.lblMsg.Invoke(New UpdateMsgTextDelegate(AddressOf UpdateMsgText), New Object() {MsgText, MsgColor})
            Else
                Me.lblMsg.ForeColor = MsgColor
                Me.lblMsg.Text = MsgText
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

#End Region

End Class
