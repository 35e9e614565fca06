' Creates a new subnet or edits an existing one, with its net mask, gateway, description and the
' pool of host IP addresses listed in a grid. On load, FillBoxes splits the dotted Subnet string
' into octet boxes and reads the stored settings, and SetupDataGrid binds the grid to a DataView
' of the address pool. The user adds address ranges through cmdAdd_Click into the view's in-memory
' table; nothing reaches the database until cmdOK_Click calls SaveData. SaveData validates every
' field, writes the subnet record, deletes the stored addresses and adds the grid rows, then
' offers to push the mask and gateway to devices on the subnet. The flags IsInitializing,
' IgnoreClicks and InfoChanged are shared by all handlers: they stop change tracking and
' auto-tabbing while code fills boxes, and they let SaveData skip work when nothing was edited.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Collections
Imports VIP102Tool.DataItems

Public Class frmSubnet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dotted subnet with "xxx" in place of each host octet, in the form FillBoxes parses, e.g.
    ''' "192.168.5.xxx" or "10.xxx.xxx.xxx". An empty value puts the form in new-subnet mode, where
    ''' the class combo and network octet boxes stay editable and SaveData builds the subnet from
    ''' the boxes.
    ''' </summary>
    Public Subnet As String = ""    'Set before form is loaded

    ''' <summary>
    ''' Reset on load. UpdateSettingsInDevices sets it after a device's mask and gateway were
    ''' rewritten in the database and SetBoxUpdateRequired returned True for that device.
    ''' </summary>
    Public AnyDeviceModified As Boolean     'To tell calling form if updates were saved

    ''' <summary>
    ''' These Entered values are filled by SaveData only after the subnet record has been written,
    ''' so the caller can read them. They stay empty when the user cancels or when no save succeeds.
    ''' </summary>
    Public EnteredSubnet As String
    Public EnteredSeq As String
    Public EnteredDesc As String
    Public EnteredNetMask As String
    Public EnteredGateway As String

    ''' <summary>
    ''' Set by SaveData as soon as the subnet record is stored, even if the address pool save then
    ''' fails. cmdOK_Click then closes the form anyway, and SaveData's Finally block uses the flag
    ''' to start the device update.
    ''' </summary>
    Dim DoCloseForm As Boolean

    ''' <summary>
    ''' Dirty flag. SaveData returns True at once when it is False, so OK with no edits closes
    ''' without touching the database.
    ''' </summary>
    Dim InfoChanged As Boolean
    ''' <summary>
    ''' True while code itself changes boxes or the combo. The TextChanged and SelectedIndexChanged
    ''' handlers then skip clearing, dirty marking and auto-tabbing.
    ''' </summary>
    Dim IgnoreClicks As Boolean
    ''' <summary>
    ''' True only while InitializeComponent runs, before the box arrays are filled; handlers raised
    ''' by designer property settings return early instead of indexing empty arrays.
    ''' </summary>
    Dim IsInitializing As Boolean
    ''' <summary>
    ''' View from dbAccess.GetIPViewForGrid. Its Table is the working copy of the pool that Add,
    ''' Delete and Delete All edit. It is Nothing if loading failed, and then cmdAdd_Click refuses
    ''' to add.
    ''' </summary>
    Dim dbViewForGrid As DataView

    ''' <summary>
    ''' Each index matches the Tag of its text box, which the TextChanged handlers read to find the
    ''' next box. The class decides what is shown: SelectedIndex+1 network boxes and 3-SelectedIndex
    ''' host boxes in the lower and upper rows. Mask and gateway always use all four boxes.
    ''' </summary>
    Dim SubnetBoxes(2) As TextBox
    Dim LowerBoxes(2) As TextBox
    Dim UpperBoxes(2) As TextBox
    Dim MaskBoxes(3) As TextBox
    Dim GatewayBoxes(3) As TextBox

    ''' <summary>
    ''' InitializeComponent runs with IsInitializing set, so change events raised while the designer
    ''' sets properties are ignored.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
    End Sub

    ''' <summary>
    ''' Load resets all state on each load. IgnoreClicks stays True for the whole routine so that
    ''' text and index changes made by FillBoxes neither clear anything nor mark the form dirty.
    ''' </summary>
    Private Sub frmSubnet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim hadError As Boolean
        Dim myMessage As String

        Try
            hadError = False
            IgnoreClicks = True
            DoCloseForm = False
            dbViewForGrid = Nothing
            AnyDeviceModified = False
            EnteredSubnet = ""
            EnteredSeq = ""
            EnteredDesc = ""
            EnteredNetMask = ""
            EnteredGateway = ""
            ' The arrays must be filled before FillBoxes runs, because FillBoxes and the class
            ' combo handler index them.
            SubnetBoxes(0) = txtSubnet0
            SubnetBoxes(1) = txtSubnet1
            SubnetBoxes(2) = txtSubnet2
            LowerBoxes(0) = txtLower0
            LowerBoxes(1) = txtLower1
            LowerBoxes(2) = txtLower2
            UpperBoxes(0) = txtUpper0
            UpperBoxes(1) = txtUpper1
            UpperBoxes(2) = txtUpper2
            MaskBoxes(0) = txtMask0
            MaskBoxes(1) = txtMask1
            MaskBoxes(2) = txtMask2
            MaskBoxes(3) = txtMask3
            GatewayBoxes(0) = txtGateway0
            GatewayBoxes(1) = txtGateway1
            GatewayBoxes(2) = txtGateway2
            GatewayBoxes(3) = txtGateway3

            'Fill text boxes with any available info
            Dim CallOK As Boolean
            ' A failure in FillBoxes or SetupDataGrid only produces a warning; the form still
            ' opens with whatever could be loaded.
            CallOK = FillBoxes(Subnet)
            If Not CallOK Then
                hadError = True
            End If

            'Setup data grid
            CallOK = SetupDataGrid(Subnet)
            If Not CallOK Then
                hadError = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            hadError = True
        Finally
            ' One warning covers a failure of either call or an exception.
            If hadError Then
                myMessage = "Errors occurred and all subnet data may not be available."
                MsgBox(myMessage, 48, "Errors Occurred")
            End If
            ' Clearing the dirty flag here means a form that is opened and then closed with OK
            ' performs no save.
            InfoChanged = False
            IgnoreClicks = False
        End Try
    End Sub


    ''' <summary>
    ''' Releases the grid's view when the form closes. Both the dispose call and the array releases
    ''' run inside one Try block.
    ''' </summary>
    Private Sub frmSubnet_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            If Not dbViewForGrid Is Nothing Then dbViewForGrid.Dispose()
            dbViewForGrid = Nothing
            SubnetBoxes = Nothing
            LowerBoxes = Nothing
            UpperBoxes = Nothing
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' When the user picks another class, the grid rows and every box are cleared, because
    ''' addresses typed for the old class no longer fit. The boxes are then re-laid out. Class A
    ''' shows one network box and three host boxes, B shows two and two, and C shows three and one.
    ''' Only the last visible upper box is enabled, so a range can vary only in the last host octet;
    ''' txtLower_TextChanged copies the earlier upper octets from the lower boxes.
    ''' </summary>
    Private Sub cboSubnetType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboSubnetType.SelectedIndexChanged
        Dim x As Integer

        Try
            ' Before Load the arrays hold no boxes, so indexing them here would throw.
            If IsInitializing Then Exit Sub

            ' FillBoxes sets the index under IgnoreClicks, so a loaded subnet keeps its box values
            ' and grid rows.
            If Not IgnoreClicks Then
                'Clear grid and boxes
                If Not dbViewForGrid Is Nothing Then
                    dbViewForGrid.Table.Rows.Clear()
                    dbViewForGrid.Table.AcceptChanges()
                End If
                ' x runs to 3 for the four mask and gateway boxes; the three-element arrays are
                ' only touched up to index 2.
                For x = 0 To 3
                    If x < 3 Then
                        SubnetBoxes(x).Text = ""
                        LowerBoxes(x).Text = ""
                        UpperBoxes(x).Text = ""
                    End If
                    MaskBoxes(x).Text = ""
                    GatewayBoxes(x).Text = ""
                Next x
                InfoChanged = True
            End If

            ' The layout is always applied, even under IgnoreClicks, so a loaded subnet shows the
            ' right boxes for its class.
            Select Case cboSubnetType.SelectedIndex
                Case 0      'Class A
                    SubnetBoxes(1).Visible = False
                    SubnetBoxes(2).Visible = False
                    imgSubDot1.Visible = False
                    imgSubDot2.Visible = False
                    LowerBoxes(1).Visible = True
                    LowerBoxes(2).Visible = True
                    imgLowerDot1.Visible = True
                    imgLowerDot2.Visible = True
                    UpperBoxes(1).Visible = True
                    UpperBoxes(2).Visible = True
                    imgUpperDot1.Visible = True
                    imgUpperDot2.Visible = True
                    ' Only the third upper box is editable here; the first two follow the lower
                    ' boxes.
                    UpperBoxes(0).Enabled = False
                    UpperBoxes(1).Enabled = False
                    UpperBoxes(2).Enabled = True
                Case 1      'Class B
                    SubnetBoxes(1).Visible = True
                    SubnetBoxes(2).Visible = False
                    imgSubDot1.Visible = True
                    imgSubDot2.Visible = False
                    LowerBoxes(1).Visible = True
                    LowerBoxes(2).Visible = False
                    imgLowerDot1.Visible = True
                    imgLowerDot2.Visible = False
                    UpperBoxes(1).Visible = True
                    UpperBoxes(2).Visible = False
                    imgUpperDot1.Visible = True
                    imgUpperDot2.Visible = False
                    UpperBoxes(0).Enabled = False
                    UpperBoxes(1).Enabled = True
                    UpperBoxes(2).Enabled = False
                Case Else       'Class C
                    SubnetBoxes(1).Visible = True
                    SubnetBoxes(2).Visible = True
                    imgSubDot1.Visible = True
                    imgSubDot2.Visible = True
                    LowerBoxes(1).Visible = False
                    LowerBoxes(2).Visible = False
                    imgLowerDot1.Visible = False
                    imgLowerDot2.Visible = False
                    UpperBoxes(1).Visible = False
                    UpperBoxes(2).Visible = False
                    imgUpperDot1.Visible = False
                    imgUpperDot2.Visible = False
                    UpperBoxes(0).Enabled = True
                    UpperBoxes(1).Enabled = False
                    UpperBoxes(2).Enabled = False
            End Select
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Discards unsaved box and grid edits; nothing in this path writes to the database or fills
    ''' the Entered values.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            InfoChanged = False
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OK first checks whether the user typed a full range but never pressed Add. Style 51 is
    ''' Yes/No/Cancel with a warning icon. Yes adds the range first, No saves without it, and Cancel
    ''' keeps the form open. The form then closes if SaveData reports success or the subnet record
    ''' was stored.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim I As Integer
        Dim myResult As Integer
        Dim myMessage As String
        Dim haveRange As Boolean

        Try
            'Check for changes and for any range specified on entry boxes
            haveRange = False
            ' haveRange ends True only when every visible lower box has text; the first empty
            ' visible box forces False. Example: Class B with "4" and an empty second box gives
            ' False, so no prompt appears.
            For I = 0 To 2
                If LowerBoxes(I).Visible Then
                    If LowerBoxes(I).Text = "" Then
                        haveRange = False
                        Exit For
                    Else
                        haveRange = True
                    End If
                End If
            Next I
            If haveRange Then
                myMessage = "Add IP addresses before accepting changes?"
                myResult = MsgBox(myMessage, 51, "Add Addresses?")
            Else
                ' No prompt means the flow continues as if the user answered No.
                myResult = 7        '7 = No
            End If
            If myResult = 6 Then                ' 6=Yes, 7=No, 2=Cancel
                ' cmdAdd_Click clears the last visible lower box only after a successful add; on
                ' any validation error it exits and leaves the text in place.
                cmdAdd_Click(cmdAdd, New System.EventArgs())
                'find last visible lower box and check whether it still has text in it
                For I = 2 To 0 Step -1
                    If LowerBoxes(I).Visible Then
                        If LowerBoxes(I).Text.Length > 0 Then
                            myResult = 2
                        End If
                        Exit For
                    End If
                Next I
            End If
            ' Cancel, or a failed add, stays on the form without saving.
            If myResult <> 2 Then
                Dim myUnloadFlag As Boolean
                myUnloadFlag = SaveData(Subnet)
                ' DoCloseForm also closes the form when the subnet record saved but the address
                ' pool did not.
                If myUnloadFlag Or DoCloseForm Then Me.Close()     'all values were validated
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub


    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim Subbase, NewIP, NewSeq As String
        Dim I, Lower, Upper As Integer
        Dim myRow As System.Data.DataRow
        Dim foundRows() As DataRow
        Dim myMessage As String

        Try
            If dbViewForGrid Is Nothing Then
                myMessage = "Unable to add addresses to the pool at this time."
                MsgBox(myMessage, 48, "Add Error")
            Else
                ' The form is disabled during the add. The Finally block restores the cursor and
                ' Enabled state on every early Exit Sub.
                Me.Enabled = False
                Me.Cursor = Cursors.WaitCursor

                'Validate and build subnet address
                Dim OldSubnet As String
                Dim AllValid As Boolean
                Dim DisplSub, strFilter2, tmpValueString As String
                Dim tmpPos, InfoLevel As Integer
                Dim CurrValid As Boolean

                OldSubnet = ""
                AllValid = True
                InfoLevel = cboSubnetType.SelectedIndex
                ' Each of the first InfoLevel+1 boxes is appended followed by ".". CInt drops
                ' leading zeros, so "010" becomes "10". An empty box adds only the dot, and
                ' non-digit text clears AllValid. Example: Class B "172" and "16" give "172.16."
                ' and DisplSub "172.16.xxx.xxx".
                For I = 0 To InfoLevel
                    If SubnetBoxes(I).Text.Length > 0 Then
                        If AllDigits(SubnetBoxes(I).Text) Then
                            OldSubnet = OldSubnet & CInt(SubnetBoxes(I).Text)
                        Else
                            AllValid = False
                        End If
                    End If
                    OldSubnet = OldSubnet & "."
                Next I
                ' The "xxx" form matches the subnet strings that FillBoxes parses and SaveData
                ' stores.
                If InfoLevel = 0 Then
                    DisplSub = OldSubnet & "xxx.xxx.xxx"
                ElseIf InfoLevel = 1 Then
                    DisplSub = OldSubnet & "xxx.xxx"
                Else
                    DisplSub = OldSubnet & "xxx"
                End If

                'Make sure subnet is valid before continuing
                CurrValid = False
                If AllValid Then
                    If ValidSubnet(DisplSub, InfoLevel) Then CurrValid = True
                End If
                If Not CurrValid Then
                    Me.Cursor = Cursors.Default
                    myMessage = "The subnet address is invalid."
                    MsgBox(myMessage, 48, "Invalid Subnet")
                    ' Focus is set only for a new subnet; in edit mode the network boxes are
                    ' disabled.
                    If Subnet = "" Then
                        Me.Enabled = True
                        SubnetBoxes(0).Focus()
                    End If
                    Exit Sub
                End If

                'Check host ID boxes for values
                Dim myHostID As String
                Dim HaveError As Boolean

                Lower = 0
                Upper = 0
                myHostID = Mid(OldSubnet, 1, Len(OldSubnet) - 1)
                tmpValueString = myHostID
                For tmpPos = 0 To 2
                    ' An empty or non-digit lower box appends nothing, which leaves fewer octets
                    ' for ValidIP to judge.
                    If LowerBoxes(tmpPos).Visible Then
                        If LowerBoxes(tmpPos).Text.Length > 0 Then
                            If AllDigits(LowerBoxes(tmpPos).Text) Then
                                Lower = CInt(LowerBoxes(tmpPos).Text)
                                myHostID = myHostID & "." & Lower
                                If UpperBoxes(tmpPos).Text = "" Then
                                    Upper = Lower
                                    tmpValueString = tmpValueString & "." & Upper
                                ElseIf AllDigits(UpperBoxes(tmpPos).Text) Then
                                    Upper = CInt(UpperBoxes(tmpPos).Text)
                                    tmpValueString = tmpValueString & "." & Upper
                                Else
                                    ' Non-digit upper text appends nothing and sets Upper to 0.
                                    Upper = 0
                                End If
                            End If
                        End If
                    End If
                Next tmpPos
                'Check for errors
                If Not ValidIP(myHostID, False) Then
                    Me.Cursor = Cursors.Default
                    myMessage = "The lower host ID is invalid."
                    MsgBox(myMessage, 48, "Invalid Data")
                    Me.Enabled = True
                    LowerBoxes(0).Focus()
                    Exit Sub
                Else
                    ' Both the upper address and the order are checked. Upper < Lower compares
                    ' only the last host octet's values, because earlier octets are fixed by the
                    ' copying in txtLower_TextChanged.
                    HaveError = False
                    If Not ValidIP(tmpValueString, False) Then
                        Me.Cursor = Cursors.Default
                        myMessage = "The upper host ID is invalid."
                        MsgBox(myMessage, 48, "Invalid Data")
                        Me.Enabled = True
                        HaveError = True
                    ElseIf Upper < Lower Then
                        Me.Cursor = Cursors.Default
                        myMessage = "Lower host ID must come before upper host ID."
                        MsgBox(myMessage, 48, "Invalid Range")
                        Me.Enabled = True
                        HaveError = True
                    End If
                    ' Focus returns to the single enabled upper box for the class.
                    If HaveError Then
                        If InfoLevel = 0 Then
                            UpperBoxes(2).Focus()
                        ElseIf InfoLevel = 1 Then
                            UpperBoxes(1).Focus()
                        Else
                            UpperBoxes(0).Focus()
                        End If
                        Exit Sub
                    End If
                End If

                'If we got this far then we are OK to add the addresses
                'Build a sequence number base for the addresses being added
                Subbase = BuildIPSeq(myHostID)
                ' Only the first nine characters of BuildIPSeq's result are kept. Each address
                ' then appends its last octet as three zero-padded digits, e.g. 7 becomes "007",
                ' giving the SeqNum column the grid sorts on.
                Subbase = Mid(Subbase, 1, 9)

                'Find the period before host address and truncate the rest
                Dim myPos As Integer
                myPos = InStrRev(myHostID, ".")
                Dim myHostNum As String
                myHostNum = Mid(myHostID, 1, myPos)         'Leave the trailing period

                'Step through all of the new addresses in the range
                Do While Lower <= Upper               'Lower is incremented in the loop
                    NewIP = myHostNum & Lower
                    NewSeq = Subbase & LeadingZeros(CStr(Lower), 3)
                    'Now see if the item already exists in the grid
                    strFilter2 = "IPAddress='" & NewIP & "'"
                    ' Looking up the exact address makes re-adding an overlapping range harmless;
                    ' existing rows are left as they are.
                    foundRows = dbViewForGrid.Table.Select(strFilter2)
                    'Add it to the table if it is not already there
                    If foundRows.Length = 0 Then
                        myRow = dbViewForGrid.Table.NewRow
                        myRow.Item("IPAddress") = NewIP
                        myRow.Item("SeqNum") = NewSeq
                        dbViewForGrid.Table.Rows.Add(myRow)
                        InfoChanged = True
                    End If
                    Lower = Lower + 1
                Loop
                ' InfoChanged may already be True from earlier edits, so AcceptChanges can run
                ' even when this range added no rows.
                If InfoChanged Then dbViewForGrid.Table.AcceptChanges()

                'Clear text in the upper and lower boxes
                'and set focus to the last visible lower address box
                For I = 2 To 0 Step -1
                    LowerBoxes(I).Text = ""
                    UpperBoxes(I).Text = ""
                    If LowerBoxes(I).Visible Then
                        Me.Enabled = True
                        LowerBoxes(I).Focus()
                        Exit For
                    End If
                Next I
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' FixGridScrollBars runs after every add attempt so the grid reflects the new row
            ' count.
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            FixGridScrollBars()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the address from column 0 of the current grid row and removes every table row with
    ''' that address. Because the grid is bound to the same table, the row disappears from view at
    ''' once; the database changes only when SaveData runs.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
        Try
            ' CurrentRowIndex is negative when the grid has no current row.
            If grdIP.CurrentRowIndex < 0 Then Exit Sub
            Dim myKey As String
            myKey = grdIP.Item(grdIP.CurrentRowIndex, 0)
            'Find the matching rows in the table
            Dim strFilter2 As String
            Dim foundRows() As DataRow
            Dim I As Integer
            strFilter2 = "IPAddress='" & myKey & "'"
            foundRows = dbViewForGrid.Table.Select(strFilter2)
            If foundRows.Length > 0 Then
                ' Removal runs from the end of the found array toward its start.
                For I = UBound(foundRows) To 0 Step -1
                    dbViewForGrid.Table.Rows.Remove(foundRows(I))
                Next I
                dbViewForGrid.Table.AcceptChanges()
                InfoChanged = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the working pool only; the stored addresses are deleted by SaveData when it rewrites
    ''' the pool.
    ''' </summary>
    Private Sub cmdDeleteAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteAll.Click
        Try
            'If there are no IP addresses then no need to delete anything
            If Not dbViewForGrid Is Nothing Then
                If dbViewForGrid.Table.Rows.Count > 0 Then
                    dbViewForGrid.Table.Rows.Clear()
                    dbViewForGrid.Table.AcceptChanges()
                    InfoChanged = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The Delete key uses the same path as the Delete button, and only while that button is
    ''' enabled.
    ''' </summary>
    Private Sub grdIP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdIP.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If cmdDelete.Enabled Then
                    cmdDelete_Click(cmdDelete, New System.EventArgs())
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the current row on every paint so it stays highlighted. Errors are dropped without
    ''' logging because this runs on each repaint.
    ''' </summary>
    Private Sub grdIP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdIP.Paint
        Try
            If grdIP.CurrentRowIndex >= 0 Then
                grdIP.Select(grdIP.CurrentRowIndex)
            End If
        Catch ex As Exception
            'Error occurred
        End Try
    End Sub


    ''' <summary>
    ''' Allow_ToolString_Only is given the key code; when it comes back as 0 the key is swallowed.
    ''' </summary>
    Private Sub txtDesc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesc.KeyPress
        Dim KeyAscii As Integer

        Try
            KeyAscii = Asc(e.KeyChar)
            Call Allow_ToolString_Only(KeyAscii)
            If KeyAscii = 0 Then e.Handled = True
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            e.Handled = True
        End Try
    End Sub

    ''' <summary>
    ''' A description edit counts as a change only when it comes from the user, not from FillBoxes.
    ''' </summary>
    Private Sub txtDesc_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDesc.TextChanged
        Try
            If Not IsInitializing And Not IgnoreClicks Then InfoChanged = True
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' All octet boxes share this digits-only filter, which uses the same convention: a key code
    ''' returned as 0 is discarded.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLower0.KeyPress, txtLower1.KeyPress, txtLower2.KeyPress, txtMask0.KeyPress, txtMask1.KeyPress, txtMask2.KeyPress, txtMask3.KeyPress, txtSubnet0.KeyPress, txtSubnet1.KeyPress, txtSubnet2.KeyPress, txtUpper0.KeyPress, txtUpper1.KeyPress, txtUpper2.KeyPress, txtGateway0.KeyPress, txtGateway1.KeyPress, txtGateway2.KeyPress, txtGateway3.KeyPress
        Dim KeyAscii As Integer

        Try
            KeyAscii = Asc(eventArgs.KeyChar)
            Call Allow_Digits_Only(KeyAscii)
            If KeyAscii = 0 Then eventArgs.Handled = True
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            eventArgs.Handled = True
        End Try
    End Sub


    ''' <summary>
    ''' Marks the form dirty. When a gateway box reaches MaxLength, focus moves to the next gateway
    ''' box; after the fourth box it moves to the first host box.
    ''' </summary>
    Private Sub txtGateway_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtGateway0.TextChanged, txtGateway1.TextChanged, txtGateway2.TextChanged, txtGateway3.TextChanged
        Dim Index As Integer

        Try
            If IsInitializing Or IgnoreClicks Then Exit Sub
            Dim eventSender2 As TextBox
            eventSender2 = CType(eventSender, TextBox)
            Index = CInt(eventSender2.Tag)
            InfoChanged = True
            If Len(eventSender2.Text) = eventSender2.MaxLength Then
                If Index < 3 Then
                    GatewayBoxes(Index + 1).Focus()
                Else
                    LowerBoxes(0).Focus()
                End If
            End If
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Typing in a lower box that is not the last host octet copies its text into the matching
    ''' upper box. The upper address therefore matches the lower one except in the last octet. Full
    ''' boxes then tab on. IgnoreClicks is held during the copy so txtUpper_TextChanged does not
    ''' jump focus to Add. ClearIgnore ensures the flag is released only by the call that set it.
    ''' </summary>
    Private Sub txtLower_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLower0.TextChanged, txtLower1.TextChanged, txtLower2.TextChanged
        Dim ClearIgnore As Boolean
        Dim Index As Integer
        Dim IsMaxLen As Boolean

        Try
            ClearIgnore = False
            If IsInitializing Or IgnoreClicks Then Exit Sub
            ClearIgnore = True
            IgnoreClicks = True
            Dim eventSender2 As TextBox
            eventSender2 = CType(eventSender, TextBox)
            Index = CInt(eventSender2.Tag)
            If Len(eventSender2.Text) = eventSender2.MaxLength Then
                IsMaxLen = True
            End If
            'Update Upper Boxes
            If Index = 0 Then
                ' A visible next lower box means this is not the last host octet (Class A or B),
                ' so the value is copied. Otherwise the box is Class C's only host octet, and a
                ' full box moves focus to its editable upper box.
                If LowerBoxes(1).Visible Then       'b-boxes are visible
                    UpperBoxes(0).Text = LowerBoxes(0).Text
                    If IsMaxLen = True Then LowerBoxes(1).Focus()
                Else        'Class C subnet
                    If IsMaxLen = True Then
                        UpperBoxes(0).Focus()
                    End If
                End If
            ElseIf Index = 1 Then
                If LowerBoxes(2).Visible Then       'c-boxes are visible
                    UpperBoxes(1).Text = LowerBoxes(1).Text
                    If IsMaxLen = True Then LowerBoxes(2).Focus()
                Else        'Class B subnet
                    If IsMaxLen = True Then
                        UpperBoxes(1).Focus()
                    End If
                End If
            Else        'Last lower box
                ' The third lower box exists only in Class A, where it is always the last octet,
                ' so nothing is copied.
                If IsMaxLen = True Then
                    UpperBoxes(2).Focus()
                End If
            End If
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        Finally
            If ClearIgnore Then IgnoreClicks = False
        End Try
    End Sub

    ''' <summary>
    ''' Marks the form dirty. Full mask boxes tab along, and the fourth moves focus to the first
    ''' gateway box.
    ''' </summary>
    Private Sub txtMask_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMask0.TextChanged, txtMask1.TextChanged, txtMask2.TextChanged, txtMask3.TextChanged
        Dim Index As Integer

        Try
            If IsInitializing Or IgnoreClicks Then Exit Sub
            Dim eventSender2 As TextBox
            eventSender2 = CType(eventSender, TextBox)
            Index = CInt(eventSender2.Tag)
            InfoChanged = True
            If Len(eventSender2.Text) = eventSender2.MaxLength Then
                If Index < 3 Then
                    MaskBoxes(Index + 1).Focus()
                Else
                    GatewayBoxes(0).Focus()
                End If
            End If
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Changing any network octet empties the working pool, because addresses built on the old
    ''' network no longer belong. A full box then tabs to the next visible network box, or to the
    ''' mask once the network part is complete.
    ''' </summary>
    Private Sub txtSubnet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSubnet0.TextChanged, txtSubnet1.TextChanged, txtSubnet2.TextChanged
        Dim Index As Integer

        Try
            If IsInitializing Or IgnoreClicks Then Exit Sub
            Dim eventSender2 As TextBox
            eventSender2 = CType(eventSender, TextBox)
            Index = CInt(eventSender2.Tag)
            If Not dbViewForGrid Is Nothing Then
                dbViewForGrid.Table.Rows.Clear()
                dbViewForGrid.Table.AcceptChanges()
            End If
            InfoChanged = True
            If Len(eventSender2.Text) = eventSender2.MaxLength Then
                If Index = 2 Then
                    MaskBoxes(0).Focus()
                Else
                    If SubnetBoxes(Index + 1).Visible Then
                        SubnetBoxes(Index + 1).Focus()
                    Else
                        MaskBoxes(0).Focus()
                    End If
                End If
            End If
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub

    ''' <summary>
    ''' A full upper box moves focus to the Add button, ready to add the range.
    ''' </summary>
    Private Sub txtUpper_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUpper0.TextChanged, txtUpper1.TextChanged, txtUpper2.TextChanged
        Try
            If IsInitializing Or IgnoreClicks Then Exit Sub
            Dim eventSender2 As TextBox
            eventSender2 = CType(eventSender, TextBox)
            If Len(eventSender2.Text) = eventSender2.MaxLength Then
                cmdAdd.Focus()
            End If
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
        End Try
    End Sub


    ''' <summary>
    ''' Resets the combo to the three classes with Class C selected and clears every box. For an
    ''' existing subnet it locks the class and network boxes, then peels dot-separated parts from
    ''' the subnet string. The position of the first "xxx" sets the class: "10.xxx.xxx.xxx" hits it
    ''' on part 2 and gives Class A, while "192.168.1.xxx" hits it on part 4 and gives Class C.
    ''' Description, mask and gateway then come from dbAccess.GetSubnet, and the mask and gateway
    ''' are split into four boxes each. It returns False only when an exception occurred.
    ''' </summary>
    Private Function FillBoxes(ByVal CurrSubnet As String) As Boolean
        Dim I As Integer
        Dim MySub, mySubString As String
        Dim CurrPos As Integer
        Dim CurrI As Integer
        Dim ThisSub As dbSubnet

        Try
            cboSubnetType.Items.Clear()
            cboSubnetType.Items.Add("Class A")
            cboSubnetType.Items.Add("Class B")
            cboSubnetType.Items.Add("Class C")
            txtDesc.Text = ""
            cboSubnetType.Enabled = True
            cboSubnetType.SelectedIndex = 2
            For I = 0 To 3
                If I < 3 Then
                    SubnetBoxes(I).Enabled = True
                    SubnetBoxes(I).Text = ""
                    LowerBoxes(I).Text = ""
                    UpperBoxes(I).Text = ""
                End If
                MaskBoxes(I).Text = ""
                GatewayBoxes(I).Text = ""
            Next I

            MySub = CurrSubnet
            If Len(MySub) > 0 Then
                cboSubnetType.Enabled = False
                For I = 0 To 2
                    SubnetBoxes(I).Enabled = False
                Next I
                For I = 1 To 4
                    If I = 4 Then
                        mySubString = MySub
                    Else
                        ' Each pass takes the text before the next dot and keeps the remainder;
                        ' the fourth pass takes what is left.
                        CurrPos = InStr(1, MySub, ".")
                        mySubString = Mid(MySub, 1, CurrPos - 1)
                        MySub = Mid(MySub, CurrPos + 1)
                    End If
                    ' Network boxes are filled before the class is set. Because IgnoreClicks is
                    ' True during Load, the class change only re-lays out the boxes and does not
                    ' clear them.
                    If mySubString = "xxx" Then
                        If I = 2 Then       'Class A network
                            cboSubnetType.SelectedIndex = 0
                        ElseIf I = 3 Then   'Class B network
                            cboSubnetType.SelectedIndex = 1
                        Else               'Class C network
                            cboSubnetType.SelectedIndex = 2
                        End If
                        Exit For
                    Else
                        SubnetBoxes(I - 1).Text = mySubString
                    End If
                Next I
                If dbAccess.GetSubnet(ThisSub, CurrSubnet) Then
                    txtDesc.Text = ThisSub.Description
                    For CurrI = 1 To 2
                        If CurrI = 1 Then
                            MySub = ThisSub.NetMask
                        Else
                            MySub = ThisSub.Gateway
                        End If
                        ' An empty stored mask or gateway leaves its four boxes blank.
                        If Len(MySub) > 0 Then
                            For I = 1 To 4
                                If I = 4 Then
                                    mySubString = MySub
                                Else
                                    CurrPos = InStr(1, MySub, ".")
                                    mySubString = Mid(MySub, 1, CurrPos - 1)
                                    MySub = Mid(MySub, CurrPos + 1)
                                End If
                                If CurrI = 1 Then
                                    MaskBoxes(I - 1).Text = mySubString
                                Else
                                    GatewayBoxes(I - 1).Text = mySubString
                                End If
                            Next I
                        End If
                    Next CurrI
                End If
            End If
            FillBoxes = True
        Catch Ex As Exception
            ErrorLog.WriteException(Ex)
            FillBoxes = False
        End Try
    End Function

    ''' <summary>
    ''' Sets the first column width one unit narrower and then back to its old value, so the column
    ''' keeps its width while the grid is given a width change to apply.
    ''' </summary>
    Private Sub FixGridScrollBars()
        Dim CurrWidth As Integer

        Try
            'Correct data grid scroll bars
            CurrWidth = grdIP.TableStyles(0).GridColumnStyles(0).Width
            grdIP.TableStyles(0).GridColumnStyles(0).Width = CurrWidth - 1
            grdIP.TableStyles(0).GridColumnStyles(0).Width = CurrWidth
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when there is nothing to save or everything saved. For an existing subnet the
    ''' stored subnet string is used and its sequence comes from BuildSubnetSeq. A new subnet is
    ''' built from the boxes, e.g. "192","168","1" give "192.168.1.xxx" with sequence "192168001".
    ''' The checks run in order: subnet format and uniqueness for new subnets, then mask, gateway
    ''' and description uniqueness. The first failure shows a message, focuses its box and stops the
    ''' later checks through CurrValid.
    ''' </summary>
    Private Function SaveData(ByVal CurrSubnet As String) As Boolean
        Dim I As Integer
        Dim CurrValid As Boolean
        Dim myMessage, myNetMask, myGateway, myDesc, myCurrSub, mySeq As String
        Dim myInfoLevel As Integer

        Try

            ' Returning True with no edits lets cmdOK_Click close the form directly.
            If Not InfoChanged Then
                SaveData = True
                Exit Function
            End If

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            ' The result stays False unless the subnet and address saves both succeed, or the
            ' no-subnet case below returns early.
            SaveData = False
            myCurrSub = ""
            mySeq = ""
            myInfoLevel = cboSubnetType.SelectedIndex
            Dim myRow As System.Data.DataRow
            Dim myIPItem() As dbIPPool
            If Len(CurrSubnet) > 0 Then
                'Have a subnet address already so build Subnets from this address
                myCurrSub = CurrSubnet
                mySeq = BuildSubnetSeq(myCurrSub, myInfoLevel)
                CurrValid = True
            Else
                'No subnet given so have to build the subnet
                'Build a base Subnet combining all text boxes into a period separated subnet
                'Build a sequence number for the subnet being added
                CurrValid = False
                ' CurrValid becomes True when any visible network box has text, even non-digit
                ' text; ValidSubnet then judges the built string.
                For I = 0 To myInfoLevel
                    If SubnetBoxes(I).Text.Length > 0 Then
                        If AllDigits(SubnetBoxes(I).Text) Then
                            myCurrSub = myCurrSub & CInt(SubnetBoxes(I).Text)
                            mySeq = mySeq & LeadingZeros(CStr(CInt(SubnetBoxes(I).Text)), 3)
                        End If
                        CurrValid = True
                    End If
                    myCurrSub = myCurrSub & "."
                Next I
                If myInfoLevel = 0 Then
                    myCurrSub = myCurrSub & "xxx.xxx.xxx"
                ElseIf myInfoLevel = 1 Then
                    myCurrSub = myCurrSub & "xxx.xxx"
                Else
                    myCurrSub = myCurrSub & "xxx"
                End If
            End If

            'Make sure we have real data to save
            If Not CurrValid Then
                ' With no network octet entered there is nothing to store. This returns True so OK
                ' closes, with the Entered values left empty.
                SaveData = True
                InfoChanged = False
                Exit Function
            End If

            'Validate and build net mask and gateway
            CurrValid = True

            'If this is a new subnet then validate it and make sure it is not already in database
            If CurrSubnet = "" Then
                ' Only new subnets are checked here, because an existing subnet's boxes are
                ' locked.
                If Not ValidSubnet(myCurrSub, myInfoLevel) Then
                    Me.Cursor = Cursors.Default
                    myMessage = "The subnet address is invalid."
                    MsgBox(myMessage, 48, "Invalid Subnet")
                    Me.Enabled = True
                    SubnetBoxes(0).Focus()
                    CurrValid = False
                End If
                If CurrValid Then
                    If dbAccess.SubnetExists(myCurrSub) Then
                        Me.Cursor = Cursors.Default
                        myMessage = "The entered subnet already exists."
                        MsgBox(myMessage, 48, "Duplicate Subnet")
                        Me.Enabled = True
                        SubnetBoxes(0).Focus()
                        CurrValid = False
                    End If
                End If
            End If
            If CurrValid Then
                myNetMask = ""
                For I = 0 To 3
                    If MaskBoxes(I).Text.Length > 0 Then
                        If AllDigits(MaskBoxes(I).Text) Then
                            myNetMask = myNetMask & CInt(MaskBoxes(I).Text)
                            If I <> 3 Then myNetMask = myNetMask & "."
                        End If
                    End If
                Next I
                If Not ValidSubnetMask(myNetMask) Then
                    Me.Cursor = Cursors.Default
                    myMessage = "A valid subnet mask must be entered for this subnet."
                    MsgBox(myMessage, 48, "Subnet Mask Required")
                    Me.Enabled = True
                    MaskBoxes(0).Focus()
                    CurrValid = False
                End If
            End If

            If CurrValid Then
                ' The gateway is built the same way and must pass ValidIP.
                myGateway = ""
                For I = 0 To 3
                    If GatewayBoxes(I).Text.Length > 0 Then
                        If AllDigits(GatewayBoxes(I).Text) Then
                            myGateway = myGateway & CInt(GatewayBoxes(I).Text)
                            If I <> 3 Then myGateway = myGateway & "."
                        End If
                    End If
                Next I
                If Not ValidIP(myGateway, False) Then
                    Me.Cursor = Cursors.Default
                    myMessage = "A valid gateway IP address must be entered for this subnet."
                    MsgBox(myMessage, 48, "Gateway Required")
                    Me.Enabled = True
                    GatewayBoxes(0).Focus()
                    CurrValid = False
                End If
            End If

            'Make sure description is unique
            If CurrValid Then
                ' The cleaned description is written back to the box. An empty description skips
                ' the uniqueness check.
                myDesc = FixStringForTool(txtDesc.Text)
                txtDesc.Text = myDesc
                If myDesc.Length > 0 Then
                    If Not dbAccess.SubnetDescUnique(myDesc, CurrSubnet) Then
                        Me.Cursor = Cursors.Default
                        myMessage = "This description is already in use by another subnet."
                        MsgBox(myMessage, 48, "Duplicate Description")
                        Me.Enabled = True
                        txtDesc.Focus()
                        CurrValid = False
                    End If
                End If
            End If

            'If all data is valid then save the information
            'Make sure to save ip addresses too
            Dim myRet As Boolean
            If CurrValid Then
                ' A new subnet gets a full record including GetSubnetData; an existing one updates
                ' only its description, mask and gateway.
                If CurrSubnet = "" Then
                    Dim mySubnet As dbSubnet = New dbSubnet
                    mySubnet.Subnet = myCurrSub
                    mySubnet.Description = myDesc
                    mySubnet.SeqNum = mySeq
                    mySubnet.SubnetData = GetSubnetData(myCurrSub)
                    mySubnet.NetMask = myNetMask
                    mySubnet.Gateway = myGateway
                    myRet = dbAccess.AddSubnet(mySubnet)
                Else
                    myRet = dbAccess.UpdateSubnetSettings(CurrSubnet, myDesc, myNetMask, myGateway)
                End If

                'If all subnet data was saved then see if we need to save IP address data
                If myRet Then
                    'Set the entered values to tell calling form what to do
                    DoCloseForm = True
                    ' These values are filled before the address pool is saved, so the caller and
                    ' the device update see them even if the pool save fails.
                    EnteredSubnet = myCurrSub
                    EnteredSeq = mySeq
                    EnteredDesc = myDesc
                    EnteredNetMask = myNetMask
                    EnteredGateway = myGateway
                End If

                'Save IP addresses for this subnet
                If myRet Then
                    ' The pool is replaced wholesale: the stored addresses for CurrSubnet are
                    ' deleted, and then every current grid row is added. With an empty grid only
                    ' the delete happens.
                    If Not dbViewForGrid Is Nothing Then
                        'Delete all IP addresses first
                        dbAccess.DeleteAllIPForSubnet(CurrSubnet)
                        If dbViewForGrid.Table.Rows.Count > 0 Then
                            ' One dbIPPool entry is made for each table row, copying its address
                            ' and sequence.
                            ReDim myIPItem(dbViewForGrid.Table.Rows.Count - 1)
                            For I = 0 To dbViewForGrid.Table.Rows.Count - 1
                                myRow = dbViewForGrid.Table.Rows.Item(I)
                                myIPItem(I) = New dbIPPool
                                myIPItem(I).IPAddr = CStr(myRow.Item("IPAddress"))
                                myIPItem(I).SeqNum = CStr(myRow.Item("SeqNum"))
                            Next
                            myRet = dbAccess.AddIPAddresses(myIPItem)
                        End If
                    End If
                    ' The result is AddIPAddresses' outcome when there were rows, otherwise the
                    ' subnet save result.
                    SaveData = myRet
                End If
            End If

            ' The dirty flag clears only after a full save, so a failed save can be retried with
            ' OK.
            If SaveData Then InfoChanged = False

            Exit Function
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Exit Function
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
            FixGridScrollBars()
            ' A Nothing string equals "" in VB, so the generic error appears only when no specific
            ' validation message was shown. Otherwise, once the subnet record saved, the new mask
            ' and gateway are offered to the devices. This runs in Finally, so it follows even the
            ' early returns.
            If Not SaveData And myMessage = "" Then
                myMessage = "Errors occurred and all subnet data may not have been saved correctly."
                MsgBox(myMessage, 48, "Data Error")
            ElseIf DoCloseForm Then
                UpdateSettingsInDevices(EnteredSubnet, EnteredNetMask, EnteredGateway)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adds one read-only column style bound to "IPAddress" in the "IPPOOL" table, then loads the
    ''' pool view for the subnet. The view allows edits because Add and Delete change rows through
    ''' its Table. Returns True only when the view loaded; the column style is added either way.
    ''' </summary>
    Private Function SetupDataGrid(ByVal CurrSubnet As String) As Boolean
        Dim NoDevs As Boolean
        Dim ts As New DataGridTableStyle()
        Dim aColumnTextColumn As New DataGridTextBoxColumn()

        Try
            NoDevs = False

            grdIP.CaptionVisible = False
            grdIP.ReadOnly = True
            ts.MappingName = "IPPOOL"
            ts.AllowSorting = False
            ts.ReadOnly = True
            ts.RowHeadersVisible = False

            aColumnTextColumn.MappingName = "IPAddress"
            aColumnTextColumn.HeaderText = "IP Address"
            aColumnTextColumn.NullText = ""
            ' The column is 20 narrower than the grid.
            aColumnTextColumn.Width = grdIP.Width - 20
            aColumnTextColumn.Alignment = System.Windows.Forms.HorizontalAlignment.Left
            aColumnTextColumn.ReadOnly = True
            ts.GridColumnStyles.Add(aColumnTextColumn)

            grdIP.TableStyles.Add(ts)

            If dbAccess.GetIPViewForGrid(dbViewForGrid, CurrSubnet) Then
                dbViewForGrid.AllowDelete = True
                dbViewForGrid.AllowEdit = True
                dbViewForGrid.AllowNew = True
                dbViewForGrid.Sort = "SeqNum ASC"
                grdIP.DataSource = dbViewForGrid
                NoDevs = True
            End If

            SetupDataGrid = NoDevs
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            SetupDataGrid = NoDevs
        End Try
    End Function

    ''' <summary>
    ''' Loads the network records for the subnet and, if any differs from the new mask or gateway,
    ''' asks once (style 36 is Yes/No with a question icon). On Yes, each differing device is
    ''' checked with IsSameSubnet against the new gateway and mask. A device that passes has its
    ''' settings written and is flagged as needing an update in the database and in the main form.
    ''' Devices not counted in AnyDeviceModified are listed in IPConflicts and shown in
    ''' frmIPConflicts. BadIPCombos tells that form whether any device failed the subnet test.
    ''' </summary>
    Private Sub UpdateSettingsInDevices(ByVal mySubnet As String, ByVal myNetMask As String, _
            ByVal myGateway As String)
        Dim msgResult As Integer
        Dim myMessage As String
        Dim hadErrors, doUpdate As Boolean
        Dim IPConflicts As ArrayList
        Dim IPError As frmIPConflicts
        Dim newIPItem As clsIPItem
        Dim myNetItem() As dbNetwork
        Dim maxCount, i As Integer

        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            'Get any devices on this subnet
            If dbAccess.GetNetworkDataForSubnet(myNetItem, maxCount, mySubnet) Then
                ' maxCount is the number of records returned for the subnet.
                If maxCount > 0 Then
                    'If these settings are different from the devices then ask
                    'to push the changes into the devices on this subnet
                    hadErrors = False
                    ' This first pass only detects a difference, so the prompt appears at most
                    ' once.
                    For i = 0 To maxCount - 1
                        If myNetItem(i).NetMask <> myNetMask Or _
                                myNetItem(i).Gateway <> myGateway Then
                            hadErrors = True
                            Exit For
                        End If
                    Next i
                    If hadErrors Then
                        'Possibly modify devices on this subnet
                        Me.Cursor = Cursors.Default
                        myMessage = "Modify the mask and gateway of static devices on this subnet to match these settings?" & vbCrLf & vbCrLf & _
                            "Note:  Settings will not be applied until the" & _
                            " modified devices are updated and reset."
                        msgResult = MsgBox(myMessage, 36, "Modify Device Settings")
                        ' 6 is Yes; any other answer leaves every device unchanged.
                        If msgResult = 6 Then ' 6=Yes, 7=No
                            'Let's modify the different settings in every network
                            Me.Cursor = Cursors.WaitCursor
                            IPConflicts = New ArrayList
                            doUpdate = False
                            For i = 0 To maxCount - 1
                                If myNetItem(i).NetMask <> myNetMask Or _
                                        myNetItem(i).Gateway <> myGateway Then
                                    Dim updateGotError As Boolean
                                    updateGotError = False
                                    'Make sure the ip address is allowed in this subnet
                                    'with the new settings.
                                    If Not IsSameSubnet(myNetItem(i).EditIP, _
                                            myGateway, myNetMask) Then
                                        ' A device whose address no longer fits keeps its old
                                        ' settings and ends up in the conflict list.
                                        doUpdate = True
                                    Else
                                        myNetItem(i).NetMask = myNetMask
                                        myNetItem(i).Gateway = myGateway
                                        'Write settings to the database
                                        If dbAccess.UpdateNetworkBoxData(myNetItem(i)) Then
                                            'set update required for all boxes
                                            If dbAccess.SetBoxUpdateRequired(True, myNetItem(i).MacNum) Then updateGotError = True
                                            ' The main form's default instance is flagged as well,
                                            ' so its state matches the database flag.
                                            frmMaine.DefInstance.SetUpdateRequired(True, myNetItem(i).MacNum)
                                        End If
                                    End If
                                    If updateGotError Then
                                        AnyDeviceModified = True
                                    Else
                                        newIPItem = New clsIPItem
                                        newIPItem.MacNum = myNetItem(i).MacNum
                                        newIPItem.IPAddr = myNetItem(i).EditIP
                                        IPConflicts.Add(newIPItem)
                                    End If
                                End If
                            Next
                            ' The conflict dialog is modal and is disposed as soon as it closes.
                            If IPConflicts.Count > 0 Then
                                'Show the error form so user can go fix the bad entries
                                Me.Cursor = Cursors.Default
                                IPError = New frmIPConflicts
                                IPError.ShowIPError = True
                                IPError.BadIPCombos = doUpdate
                                IPError.IPConflicts = IPConflicts
                                IPError.ShowDialog()
                                IPError.Dispose()
                                IPError = Nothing
                            End If

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' The cursor and Enabled state are restored on every path, including exceptions.
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try
    End Sub

End Class
