' Edits the program's network options and shows the known subnets in a read-only grid bound to a
' DataView obtained from dbAccess. On load the option controls are filled from stored values, or
' from defaults if none can be read, and the grid is built. Adding and editing subnets go through
' the frmSubnet dialog, and the result is mirrored into the grid's table. Deleting removes rows
' from the database first and from the table afterward. Each of these actions asks the main form
' to refresh. Option changes are written only when Close is pressed, and only if something changed
' and every field validates; otherwise the form stays open.
Option Strict Off
Option Explicit On

Imports VIP102Tool.modVIP102
Imports VIP102Tool.DataItems


Public Class frmNetworks
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Indexes into the grid's column styles. They must follow the order in which SetupDataGrid
	''' adds columns (Description, Subnet, NetMask, Gateway), and cell reads and FixGridScrollBars
	''' rely on them.
	''' </summary>
	Private Const SubDescCol As Integer = 0
	Private Const SubnetCol As Integer = 1
	Private Const MaskCol As Integer = 2
	Private Const GatewayCol As Integer = 3

	''' <summary>
	''' True while code is setting controls itself, so that ThreadsChanged shows no warning; no
	''' other handler checks it.
	''' </summary>
	Dim IgnoreClicks As Boolean
	''' <summary>
	''' Dirty flag for the option controls, set by SetInfoChanged. It is cleared after loading and
	''' after a successful save, and SaveData writes nothing while it is False.
	''' </summary>
	Dim InfoChanged As Boolean

	''' <summary>
	''' Limits the max-threads warning to one showing per load of the form.
	''' </summary>
	Dim m_SawThreadMsg As Boolean

	''' <summary>
	''' View bound to grdSubnets. Add, edit and delete change its Table directly to match the
	''' database. It is Nothing when the grid could not be loaded, which the helpers check before
	''' use.
	''' </summary>
	Dim dbViewForGrid As DataView


    Public Sub New()
        MyBase.New()
        ' Suppresses the thread warning for any SelectedIndexChanged raised while the designer
        ' code sets up controls.
        IgnoreClicks = True
        InitializeComponent()
        IgnoreClicks = False
    End Sub

    Private Sub frmNetworks_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' FoundErrors collects failures from both setup steps so the user sees one message at the
        ' end.
        Dim FoundErrors, ret As Boolean
        Dim ErrMsg As String

        With Me
            Try
                IgnoreClicks = True

                m_SawThreadMsg = False

                FoundErrors = False

                CenterScreen(Me)

                ' Clear local vars.
                dbViewForGrid = Nothing

                ' Set up options.
                ret = FillNetOptions()
                If Not ret Then
                    FoundErrors = True
                End If

                ' Runs even when FillNetOptions failed, so the subnet list can still appear when
                ' options could not be read.
                ret = SetupDataGrid()
                If Not ret Then
                    FoundErrors = True
                End If

            Catch Ex As Exception
                ErrorLog.WriteException(Ex)
                FoundErrors = True

            Finally
                If FoundErrors Then
                    ErrMsg = "Errors occurred and all network data may not be available."
                    MsgBox(ErrMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Errors Occurred")

                End If
                ' Filling the controls raised TextChanged and SelectedIndexChanged, which set
                ' InfoChanged; clearing it here means closing without edits performs no save.
                InfoChanged = False
                IgnoreClicks = False
            End Try
        End With
    End Sub

    Private Sub frmNetworks_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            If Not dbViewForGrid Is Nothing Then
                dbViewForGrid.Dispose()
            End If
            dbViewForGrid = Nothing
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty EnteredSubnet after the dialog closes is treated as nothing entered, and then
    ''' neither the grid nor the main form is touched.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		Dim dlgFrmSubnet As frmSubnet

        Try
            dlgFrmSubnet = New frmSubnet
            dlgFrmSubnet.Subnet = ""

            dlgFrmSubnet.ShowDialog()
            If dlgFrmSubnet.EnteredSubnet.Length > 0 Then
                ' Only the local table gets the new row here; the main form is then refreshed so
                ' its own display matches.
                AddSubnet(dlgFrmSubnet.EnteredSubnet, dlgFrmSubnet.EnteredDesc, dlgFrmSubnet.EnteredSeq, dlgFrmSubnet.EnteredNetMask, dlgFrmSubnet.EnteredGateway)
                frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
            End If

            dlgFrmSubnet.Dispose()
            dlgFrmSubnet = Nothing

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The form closes only when SaveData returns True. After a validation failure it stays open
    ''' with focus on the field in error.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Dim Ret As Boolean

        Try
            Ret = SaveData()
            If Ret Then
                Me.Close()
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores default option values. IgnoreClicks stops the thread warning, but SetInfoChanged
    ''' still marks the form dirty, so these defaults are saved on Close. Index 19 selects 20
    ''' threads because item n sits at index n-1.
    ''' </summary>
    Private Sub cmdDefaults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefaults.Click
        Dim I As Integer
        Try
            IgnoreClicks = True

            txtNetworkPort.Text = "4097"
            txtControlAddress.Text = "239.1.1.2"
            txtTTL.Text = "32"
            cboMulticast.SelectedIndex = 0
            cboMaxThreads.SelectedIndex = 19

            ' Passive mode is found by its ItemVal of 0 rather than by position, so reordering the
            ' list does not change the default.
            For I = 0 To cboFTPMode.Items.Count - 1
                If CType(cboFTPMode.Items.Item(I), clsItemForList).ItemVal = 0 Then
                    cboFTPMode.SelectedIndex = I
                    Exit For
                End If
            Next

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)

        Finally
            IgnoreClicks = False
        End Try
    End Sub

    ''' <summary>
    ''' The prompt names the subnet by its description when one exists, otherwise by its address.
    ''' The address read from SubnetCol is the key passed to the database and to the table filter.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Dim CurrentRow As Integer
        Dim ret As Boolean
        Dim Subnet As String
        Dim Msg As String
        Dim dbDataRows() As DataRow
        Dim X As Integer
        Dim ToDelete As String

        Try
            CurrentRow = grdSubnets.CurrentRowIndex
            If CurrentRow >= 0 Then

                Subnet = CStr(grdSubnets.Item(CurrentRow, SubDescCol))
                ToDelete = CStr(grdSubnets.Item(CurrentRow, SubnetCol))

                If Len(Subnet) > 0 Then
                    Msg = "Delete '" & Subnet & "' and its associated IP addresses?"
                Else
                    Msg = "Delete subnet " & ToDelete & " and its associated IP addresses?"
                End If

                If MsgBox(Msg, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Exclamation, "Delete Subnet") = vbYes Then

                    ' Disabling the form happens only after the user confirms. Finally uses
                    ' Me.Enabled being False to know a delete ran, and then re-enables the form
                    ' and re-lays out the grid.
                    Me.Enabled = False
                    Me.Cursor = Cursors.WaitCursor

                    ' IP addresses are removed before the subnet, and the subnet is removed only
                    ' if that first step returned True. A failure leaves the grid unchanged and
                    ' shows a message.
                    ret = dbAccess.DeleteAllIPForSubnet(ToDelete)

                    If ret Then
                        ret = dbAccess.DeleteSubnet(ToDelete)
                    End If

                    If Not ret Then
                        Msg = "The selected subnet could not be completely removed at this time."
                        MsgBox(Msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
                    Else
                        ' Remove it from the datagrid.
                        Msg = "Subnet='" & ToDelete & "'"
                        dbDataRows = dbViewForGrid.Table.Select(Msg)
                        If dbDataRows.Length > 0 Then
                            ' Walks the matches from last to first while removing rows from the
                            ' table.
                            For X = UBound(dbDataRows) To 0 Step -1
                                dbViewForGrid.Table.Rows.Remove(dbDataRows(X))
                            Next
                            ' Commits the removals so the table holds no pending Deleted rows.
                            dbViewForGrid.Table.AcceptChanges()
                        End If

                        frmMaine.DefInstance.RefreshDisplay(False, True, False, True)
                    End If
                End If
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)

        Finally
            Me.Cursor = Cursors.Default

            If Not Me.Enabled Then
                Me.Enabled = True
                FixGridScrollBars()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the grid has no view or no rows. After confirmation it removes all IP
    ''' addresses, then all subnets, then empties the local table.
    ''' </summary>
    Private Sub cmdDeleteAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteAll.Click
        Dim Msg As String

        Try
            If Not dbViewForGrid Is Nothing AndAlso dbViewForGrid.Table.Rows.Count > 0 Then
                Msg = "Delete all subnets and their associated IP addresses?"
                If MsgBox(Msg, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Exclamation, "Delete All Subnets") = vbYes Then

                    Me.Enabled = False
                    Me.Cursor = Cursors.WaitCursor

                    dbAccess.DeleteAllIPAddresses()
                    dbAccess.DeleteAllSubnets()

                    ' Clear things out.
                    dbViewForGrid.Table.Rows.Clear()
                    dbViewForGrid.Table.AcceptChanges()

                    frmMaine.DefInstance.RefreshDisplay(False, True, False, True)
                End If
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)

        Finally
            Me.Cursor = Cursors.Default

            If Not Me.Enabled Then
                Me.Enabled = True
                FixGridScrollBars()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The selected row's subnet address is passed to frmSubnet as the key. An empty EnteredSubnet
    ''' afterward means no change is applied.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        Dim dlgFrmSubnet As frmSubnet

        Dim CurrentRow As Integer
        Dim Subnet As String

        Try
            CurrentRow = grdSubnets.CurrentRowIndex
            If CurrentRow >= 0 Then
                Subnet = CStr(grdSubnets.Item(CurrentRow, SubnetCol))

                dlgFrmSubnet = New frmSubnet
                dlgFrmSubnet.Subnet = Subnet
                dlgFrmSubnet.ShowDialog()
                If dlgFrmSubnet.EnteredSubnet.Length > 0 Then
                    UpdateSubnet(dlgFrmSubnet.EnteredSubnet, dlgFrmSubnet.EnteredDesc, dlgFrmSubnet.EnteredNetMask, dlgFrmSubnet.EnteredGateway)

                    ' A full refresh of the main form is requested only when the dialog reports a
                    ' device change. Otherwise only the subnet's description node is updated
                    ' there.
                    If dlgFrmSubnet.AnyDeviceModified Then
                        'Refresh Display
                        frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
                    Else
                        'Here, don't need to refresh entire tree view, just the one node that shows subnet description
                        frmMaine.DefInstance.UpdateSubnetDesc(dlgFrmSubnet.EnteredSubnet, dlgFrmSubnet.EnteredDesc)
                    End If
                End If

                dlgFrmSubnet.Dispose()
                dlgFrmSubnet = Nothing
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Double-click opens the editor only when rows exist and one is current, so an empty grid
    ''' never reaches cmdEdit_Click.
    ''' </summary>
    Private Sub grdSubnets_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdSubnets.DoubleClick
        Try
            If Not dbViewForGrid Is Nothing AndAlso dbViewForGrid.Table.Rows.Count > 0 Then
                If grdSubnets.CurrentRowIndex >= 0 Then
                    cmdEdit_Click(cmdEdit, New System.EventArgs)
                End If
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key reuses the button's handler, and only while that button is enabled.
    ''' </summary>
    Private Sub grdSubnets_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdSubnets.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If cmdDelete.Enabled Then
                    cmdDelete_Click(cmdDelete, New System.EventArgs)
                End If
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-selects the current row on every paint so the whole row stays highlighted. Exceptions
    ''' here are swallowed without logging.
    ''' </summary>
    Private Sub grdSubnets_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdSubnets.Paint
        Try
            If Not grdSubnets.CurrentRowIndex < 0 Then
                grdSubnets.Select(grdSubnets.CurrentRowIndex)
            End If

        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One handler marks the options dirty for every option control. It ignores IgnoreClicks, so
    ''' changes made by code also set the flag until Load or FillNetOptions clears it.
    ''' </summary>
    Private Sub SetInfoChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles txtNetworkPort.TextChanged, txtControlAddress.TextChanged, txtTTL.TextChanged, cboMulticast.SelectedIndexChanged, cboFTPMode.SelectedIndexChanged, cboMaxThreads.SelectedIndexChanged

        Try
            InfoChanged = True

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the same event as SetInfoChanged for cboMaxThreads and only adds the one-time
    ''' warning for changes made by the user.
    ''' </summary>
    Private Sub ThreadsChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cboMaxThreads.SelectedIndexChanged
        Dim Msg As String

        Try
            If Not IgnoreClicks AndAlso Not m_SawThreadMsg Then
                m_SawThreadMsg = True
                Msg = "Use caution when changing this value.  Too high a number may degrade PC performance."
                MsgBox(Msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)

        End Try
    End Sub

    ''' <summary>
    ''' Restricts the port and TTL boxes to digits. If KeyAscii is 0 after Allow_Digits_Only, the
    ''' key is marked handled and never reaches the box; an exception also drops the key.
    ''' </summary>
    Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNetworkPort.KeyPress, txtTTL.KeyPress
        Dim KeyAscii As Integer

        Try
            KeyAscii = Asc(e.KeyChar)
            Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then
                e.Handled = True
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            e.Handled = True
        End Try

    End Sub

    ''' <summary>
    ''' Adds the dialog's values as a row in the view's table. AcceptChanges leaves the row in the
    ''' Unchanged state, and the view's SeqNum sort positions it.
    ''' </summary>
    Private Sub AddSubnet(ByVal Subnet As String, ByVal Description As String, ByVal SeqNum As String, ByVal NetMask As String, ByVal Gateway As String)
        Dim dr As DataRow

        Try
            If Not dbViewForGrid Is Nothing Then
                dr = dbViewForGrid.Table.NewRow
                dr("Subnet") = Subnet
                dr("Description") = Description
                dr("SeqNum") = SeqNum
                dr("NetMask") = NetMask
                dr("Gateway") = Gateway

                dbViewForGrid.Table.Rows.Add(dr)
                dbViewForGrid.Table.AcceptChanges()
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the three lists and sets fallback values, then overwrites them with stored options.
    ''' It returns False when GetNetOptions fails or an exception occurs, leaving the fallbacks
    ''' shown.
    ''' </summary>
    Private Function FillNetOptions() As Boolean
        Dim n As Integer
        Dim NetOpt As dbNetOption
        Dim Ok As Boolean
        Dim I As Integer

        Try
            Ok = False

            cboMulticast.Items.Clear()
            cboMulticast.Items.Add("Enabled")
            cboMulticast.Items.Add("Disabled")

            cboMaxThreads.Items.Clear()
            ' Item n is at index n-1, so a stored MaxThreads of 5 selects index 4.
            For n = 1 To 99
                cboMaxThreads.Items.Add(n)
            Next

            cboFTPMode.Items.Clear()
            cboFTPMode.Items.Add(New clsItemForList(0, "Passive"))
            cboFTPMode.Items.Add(New clsItemForList(1, "Active"))

            ' Set up defaults.
            txtNetworkPort.Text = ""
            txtControlAddress.Text = ""
            txtTTL.Text = ""
            cboMulticast.SelectedIndex = 0
            cboMaxThreads.SelectedIndex = 19
            ' Fallback selections: multicast Enabled, 20 threads, Passive FTP.
            cboFTPMode.SelectedIndex = 0

            If dbAccess.GetNetOptions(NetOpt) Then
                txtNetworkPort.Text = CStr(NetOpt.NetworkPort)
                txtControlAddress.Text = NetOpt.ControlAddress
                txtTTL.Text = CStr(NetOpt.TTL)

                If NetOpt.MulticastScan Then
                    cboMulticast.SelectedIndex = 0
                Else
                    cboMulticast.SelectedIndex = 1
                End If

                ' Items.Count is 99 here. A stored value of 0 or 150 keeps the fallback of 20
                ' threads.
                If NetOpt.MaxThreads >= 1 And NetOpt.MaxThreads <= cboMaxThreads.Items.Count Then
                    cboMaxThreads.SelectedIndex = NetOpt.MaxThreads - 1
                End If

                ' The FTP mode is matched by ItemVal; a stored value with no matching item keeps
                ' Passive.
                For I = 0 To cboFTPMode.Items.Count - 1
                    If CType(cboFTPMode.Items.Item(I), clsItemForList).ItemVal = NetOpt.FTPMode Then
                        cboFTPMode.SelectedIndex = I
                        Exit For
                    End If
                Next

                Ok = True

            End If

            FillNetOptions = Ok

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            FillNetOptions = Ok

        Finally
            ' Setting text and selections above raised change events; clearing the flag here keeps
            ' those from counting as user edits.
            InfoChanged = False
        End Try

    End Function

    ''' <summary>
    ''' Changes the Gateway column width by one pixel and back, for example 80 to 79 to 80, so the
    ''' grid recalculates its layout after rows are removed.
    ''' </summary>
    Private Sub FixGridScrollBars()
        Dim s As Integer

        Try
            s = grdSubnets.TableStyles(0).GridColumnStyles(GatewayCol).Width
            grdSubnets.TableStyles(0).GridColumnStyles(GatewayCol).Width = s - 1
            grdSubnets.TableStyles(0).GridColumnStyles(GatewayCol).Width = s

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at once when nothing changed. Otherwise it checks port, control address and TTL
    ''' in that order, and the first failure shows its message, focuses the field and returns False.
    ''' Because msg is set on each such exit, the generic message in Finally appears only when the
    ''' update fails or an exception occurs before any message.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim msg As String
        Dim MaxThreads As Integer
        Dim NetworkPort As Integer
        Dim ControlAddress As String
        Dim Trimmed As String
        Dim NetOpt As dbNetOption
        Dim Ok As Boolean

        Try
            Ok = False
            Me.Cursor = Cursors.WaitCursor

            If Not InfoChanged Then
                Ok = True
                SaveData = Ok
                Exit Function
            End If

            ' AllDigits rejects signs, spaces and dots, so Val next parses a plain digit string.
            If txtNetworkPort.Text = "" Or AllDigits(txtNetworkPort.Text) = False Then
                Me.Cursor = Cursors.Default
                msg = "A valid Network Port is required."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Port")
                txtNetworkPort.Focus()
                Exit Function
            End If

            NetworkPort = CInt(Val(txtNetworkPort.Text))
            ' For example, 70000 is rejected here. A digit string too large for CInt raises an
            ' exception instead, which leads to the generic save-failure message.
            If NetworkPort > 65535 Then
                Me.Cursor = Cursors.Default
                msg = "Port must be less than 65,536."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Port")
                txtNetworkPort.Focus()
                Exit Function
            End If


            ControlAddress = Trim(txtControlAddress.Text)
            If ValidMulticast(ControlAddress) = False Then
                Me.Cursor = Cursors.Default
                msg = "Invalid Control Group Multicast Address." & vbNewLine & vbNewLine & "Valid range is 224.0.1.0 to 239.255.255.255"
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Address")
                txtControlAddress.Focus()
                Exit Function
            End If


            ' Fix the control address in case it had leading zeroes.
            ControlAddress = FixIP(ControlAddress)
            txtControlAddress.Text = ControlAddress


            ' Make sure TTL is good.
            Trimmed = Trim(txtTTL.Text)
            If Trimmed = "" Then
                Me.Cursor = Cursors.Default
                msg = "Time To Live is required."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Data")
                txtTTL.Focus()
                Exit Function

            ElseIf AllDigits(Trimmed) = False Then
                Me.Cursor = Cursors.Default
                msg = "Invalid Time To Live."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Data")
                txtTTL.Focus()
                Exit Function

            ElseIf CInt(Trimmed) < 1 Or CInt(Trimmed) > 255 Then
                Me.Cursor = Cursors.Default
                msg = "Time To Live must be between 1 and 255."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Data")
                txtTTL.Focus()
                Exit Function
            End If


            ' Set up max threads.
            MaxThreads = cboMaxThreads.SelectedIndex + 1
            If MaxThreads = 0 Then
                MaxThreads = 20    ' Default
            End If

            NetOpt = New dbNetOption
            NetOpt.NetworkPort = NetworkPort
            NetOpt.ControlAddress = ControlAddress
            NetOpt.TTL = CByte(Trimmed)

            If cboMulticast.SelectedIndex = 0 Then
                NetOpt.MulticastScan = True
            Else
                NetOpt.MulticastScan = False
            End If

            NetOpt.MaxThreads = MaxThreads
            ' The stored FTP mode is the selected item's ItemVal, not its list position.
            NetOpt.FTPMode = CType(cboFTPMode.SelectedItem, clsItemForList).ItemVal

            Ok = dbAccess.UpdateNetOptions(NetOpt)
            If Ok Then
                ' The flag stays set when the update fails, so the next Close tries the save
                ' again.
                InfoChanged = False
            End If

            SaveData = Ok

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SaveData = Ok

        Finally
            Me.Cursor = Cursors.Default
            If Not Ok And msg = "" Then
                msg = "The network options could not be saved at this time."
                MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds one table style with four read-only text columns and binds the grid to the subnets
    ''' view sorted by SeqNum. It returns False when the view cannot be obtained, leaving the grid
    ''' unbound and dbViewForGrid Nothing.
    ''' </summary>
    Private Function SetupDataGrid() As Boolean
        Dim ret As Boolean
        Dim gc As DataGridTextBoxColumn
        Dim DataStyle As DataGridTableStyle

        Try
            ret = False
            grdSubnets.CaptionVisible = False
            grdSubnets.ReadOnly = True

            DataStyle = New DataGridTableStyle
            ' A DataGrid applies a table style only when its MappingName matches the bound list's
            ' table name, so this must equal the table name dbAccess returns.
            DataStyle.MappingName = "SUBNETS"
            DataStyle.AllowSorting = False
            DataStyle.ReadOnly = True
            DataStyle.RowHeadersVisible = False

            gc = New System.Windows.Forms.DataGridTextBoxColumn
            gc.MappingName = "Description"
            gc.HeaderText = "Description"
            gc.NullText = ""
            ' Widths are based on a quarter of the grid's width. For a 480-pixel grid the columns
            ' are 180, 100, 100 and 80, a total of 460 that leaves 20 pixels spare.
            gc.Width = grdSubnets.Width \ 4 + 60
            gc.Alignment = System.Windows.Forms.HorizontalAlignment.Left
            gc.ReadOnly = True
            DataStyle.GridColumnStyles.Add(gc)

            gc = New System.Windows.Forms.DataGridTextBoxColumn
            gc.MappingName = "Subnet"
            gc.HeaderText = "Subnet Address"
            gc.NullText = ""
            gc.Width = grdSubnets.Width \ 4 - 20
            gc.Alignment = System.Windows.Forms.HorizontalAlignment.Left
            gc.ReadOnly = True
            DataStyle.GridColumnStyles.Add(gc)

            gc = New System.Windows.Forms.DataGridTextBoxColumn
            gc.MappingName = "NetMask"
            gc.HeaderText = "Subnet Mask"
            gc.NullText = ""
            gc.Width = grdSubnets.Width \ 4 - 20
            gc.Alignment = System.Windows.Forms.HorizontalAlignment.Left
            gc.ReadOnly = True
            DataStyle.GridColumnStyles.Add(gc)

            gc = New System.Windows.Forms.DataGridTextBoxColumn
            gc.MappingName = "Gateway"
            gc.HeaderText = "Gateway"
            gc.NullText = ""
            gc.Width = grdSubnets.Width \ 4 - 40
            gc.Alignment = System.Windows.Forms.HorizontalAlignment.Left
            gc.ReadOnly = True
            DataStyle.GridColumnStyles.Add(gc)

            grdSubnets.TableStyles.Add(DataStyle)

            ' The grid itself is read-only, so rows change only through the Table edits in
            ' AddSubnet, UpdateSubnet and the delete handlers.
            If dbAccess.GetSubnetsViewForGrid(dbViewForGrid) Then
                dbViewForGrid.AllowDelete = True
                dbViewForGrid.AllowEdit = True
                dbViewForGrid.AllowNew = True
                dbViewForGrid.Sort = "SeqNum ASC"

                grdSubnets.DataSource = dbViewForGrid

                ret = True
            End If

            SetupDataGrid = ret

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            SetupDataGrid = ret
        End Try
    End Function

    ''' <summary>
    ''' Finds the row by subnet address and updates only the first match's description, mask and
    ''' gateway. The address and SeqNum are left as they are, and no match changes nothing.
    ''' </summary>
    Private Sub UpdateSubnet(ByVal Subnet As String, ByVal Description As String, ByVal NetMask As String, ByVal Gateway As String)
        Dim dr As DataRow
        Dim dbDataRows() As DataRow
        Dim Msg As String

        Try
            If Not dbViewForGrid Is Nothing Then
                Msg = "Subnet='" & Subnet & "'"
                dbDataRows = dbViewForGrid.Table.Select(Msg)
                If dbDataRows.Length > 0 Then
                    dr = dbDataRows(0)
                    dr("Description") = Description
                    dr("NetMask") = NetMask
                    dr("Gateway") = Gateway
                    dbViewForGrid.Table.AcceptChanges()
                End If
            End If

        Catch Ex As Exception
            ErrorLog.WriteException(Ex)

        End Try
    End Sub
End Class
