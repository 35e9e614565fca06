#Region "Option Blocks"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports VIP102Tool.DataItems
Imports System.Collections.Generic

#End Region

''' <summary>
''' Copies network settings from the MacNum device to the checked destination devices. CopyType and
''' MacNum must be set before the form loads. The copy runs on a background thread. m_AreCopying
''' locks the lists, Close and closing from Copy until Continue is pressed.
''' </summary>
Public Class frmCopySettings
    Inherits System.Windows.Forms.Form


#Region "Constant Declarations"

    ''' <summary>
    ''' These are the ItemVal of the From list entries and are matched in CopyNetwork.
    ''' </summary>
    Private Enum ItemsToCopy
        SyslogSettings = 1
        AdvancedNetwork = 2
        'Use other values for all other settings.
    End Enum

#End Region

#Region "Enumeration Declarations"

    ''' <summary>
    ''' CopyNone gives a dialog with column headers but no destination rows.
    ''' </summary>
    Public Enum CopyTypes
        CopyNone = 0
        CopyNetwork = 1
    End Enum

#End Region

#Region "Variable Declarations"

    Private NameCol As Integer
    Private MacCol As Integer
    Private TypeCol As Integer
    Private ResultCol As Integer

    Private m_MacNum As String
    Private m_CopyType As CopyTypes
    ''' <summary>
    ''' Stays True from Copy until Continue is pressed, not only while the background copy runs.
    ''' </summary>
    Private m_AreCopying As Boolean
    Private m_StopPressed As Boolean
    Private m_ItemDesc As String

    Private ListSorter As clsListViewSorter

    Private copyDeleg As CopyDelegate

    ''' <summary>
    ''' Checked settings and destination rows, captured on the UI thread before the copy starts.
    ''' </summary>
    Private m_FromItems As New List(Of clsItemForList)
    Private m_DestItems As New List(Of ListViewItem)
    Private m_DestMacs As New Dictionary(Of ListViewItem, String)

    'NOTE:  Color crimson and color firebrick work well for non-emphasized
    'error colors.
    Private CopyColor As Color = Color.RoyalBlue
    Private SuccessColor As Color = Color.ForestGreen
    Private FailColor As Color = Color.Firebrick
    Private NormalColor As Color = SystemColors.WindowText

#End Region

#Region "Form Events"

    Private Sub frmCopySettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Handles being loaded.

        Try

            'Center the form.
            CenterScreen(Me)
            ' The Finally block's SetEnvironmentNormal restores the cursor and sets the buttons
            ' from the row count, even if loading failed.
            Cursor = Cursors.WaitCursor

            'Set the icon.
            Icon = frmMaine.DefInstance.Icon

            'Set up the ListViewSorter.
            ListSorter = New clsListViewSorter()

            'Set the info in the From portion.
            SetFromValues()

            'Set the valid destination list.
            SetDestList()

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        Finally

            SetEnvironmentNormal()

        End Try

    End Sub

    Private Sub frmCopySettings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Handles the closing process.  Does not cancel until done.

        Try

            If m_AreCopying Then
                ' m_AreCopying lasts from Copy until Continue is pressed, so closing is refused
                ' for that whole span, not only while the background copy runs.
                e.Cancel = True
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Must be set before the form is shown. Load reads it to build both lists, and CopySettings
    ''' chooses the copy by it.
    ''' </summary>
    Public Property CopyType() As CopyTypes
        'Purpose:  Sets and retrieves the value for the CopyType variable.
        Get
            CopyType = m_CopyType
        End Get
        Set(ByVal Value As CopyTypes)
            m_CopyType = Value
        End Set
    End Property


    ''' <summary>
    ''' MAC of the source device. Must be set before Load, and it is excluded from the destination
    ''' list.
    ''' </summary>
    Public Property MacNum() As String
        'Purpose:  Sets and retrieves the value for the MacNum variable.
        Get
            MacNum = m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property

#End Region

#Region "Button Events"

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        'Purpose:  Sets all items in the To list to be selected.

        Try

            If Not m_AreCopying Then

                Dim li As ListViewItem

                For Each li In lv1.Items
                    li.Checked = True
                Next


            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        'Purpose:  Copies the selected data to the selected items in the To list.

        Dim DoCopy As Boolean
        Dim Msg As String
        Dim Res As IAsyncResult
        Dim ItemFont As Font
        Dim li As ListViewItem

        Try

            If Not m_AreCopying Then

                'Set all results to blank so the user won't be confused.
                'Set up the starting font.
                ItemFont = New Font(lv1.Font, FontStyle.Regular)

                'Set the text accordingly.
                For Each li In lv1.Items
                    ' Results are cleared before validation, so even a rejected copy leaves the
                    ' Result column blank.
                    li.SubItems(ResultCol).ForeColor = NormalColor
                    li.SubItems(ResultCol).Font = ItemFont
                    li.SubItems(ResultCol).Text = ""
                Next


                'We need to run some validation here to see if the user hasn't
                'selected any of the destination items.
                DoCopy = True

                If DoCopy Then
                    If lv1.CheckedItems.Count = 0 Then
                        DoCopy = False
                        Msg = "No " & m_ItemDesc & " have been selected to copy the settings to."
                        MsgBox(Msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Selections Required")
                    End If
                End If

                If DoCopy Then
                    ' The check applies only when the From list has items. With CopyNone it is
                    ' empty and the copy goes ahead, and CopySettings then returns False.
                    If clbFrom.Items.Count > 0 Then
                        If clbFrom.CheckedItems.Count = 0 Then
                            DoCopy = False
                            Msg = "No settings have been selected to be included in the copy."
                            MsgBox(Msg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Desired Settings Required")
                        End If
                    End If
                End If

                If DoCopy Then
                    'Set the environment state to starting.
                    SetEnvironmentStart()
                    CaptureSelections()

                    'NOTE:  This calls an asynchronous copy, which causes the
                    'actual copy to then occur in a different thread.  After this
                    'is done, the copy thread will call our procedure that will
                    'finish the copy stage of this process.
                    copyDeleg = New CopyDelegate(AddressOf CopySettings)

                    Try
                        ' CopySettings runs on a thread-pool thread, and CopyComplete is called on
                        ' that same thread when it ends, not on the UI thread.
                        Res = copyDeleg.BeginInvoke(AddressOf CopyComplete, Nothing)
                    Catch ex As Exception
                        'This is not a good thing if we can't seem to create it.
                        ErrorLog.WriteException(ex)
                        UpdateMsgText("The requested settings could not be copied at this time.", FailColor)
                        ' Shows Continue so the user can return to the normal state; m_AreCopying
                        ' stays True until then.
                        SetEnvironmentStop()
                    End Try

                End If

            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'Purpose:  Closes from form, assuming nothing is being done.

        Try

            If Not m_AreCopying Then
                Me.Close()
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click

        Try

            ' Continue is the only way back to the normal state after a copy. It clears
            ' m_AreCopying and unlocks the lists, sorting and Close.
            SetEnvironmentNormal()

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        'Purpose:  Sets all items in the To list to be unselected.

        Try

            If Not m_AreCopying Then

                Dim li As ListViewItem

                For Each li In lv1.Items
                    li.Checked = False
                Next


            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        'Purpose:  Handles the stopping of the copy.

        Try

            ' This only raises a flag that CopyNetwork checks before each device. Disabling the
            ' button stops repeat clicks.
            m_StopPressed = True
            cmdStop.Enabled = False

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

#End Region

#Region "Control Events"

    Private Sub clbFrom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbFrom.ItemCheck
        'Purpose:  Handles being checked or unchecked.

        Try

            If m_AreCopying Then
                ' Same lock as the destination list, so the chosen settings cannot change
                ' mid-copy.
                e.NewValue = e.CurrentValue
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick
        'Purpose:  Handles sorting.

        Try

            If Not m_AreCopying Then

                ListSorter.SortOnColumnClick(lv1, e.Column, False)

            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub lv1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lv1.ItemCheck
        'Purpose:  Keeps the checks from changing while copying.

        Try

            If m_AreCopying Then
                ' Reverting NewValue keeps the checks fixed while copying, since CopyNetwork reads
                ' the checked items of both lists during the run.
                e.NewValue = e.CurrentValue
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try
    End Sub

#End Region

#Region "Private Functions"

    Private Sub CopyComplete(ByVal ar As IAsyncResult)
        'Purpose:  Handles updates after the copy has been performed, in a thread-safe manner.

        Dim Msg As String
        Dim CopyResult As Boolean

        Try

            Try
                ' If EndInvoke throws, CopyResult stays False and the failure message is shown.
                CopyResult = copyDeleg.EndInvoke(ar)
            Catch ex As Exception
                'Something bad here, and can't do anything about it.
                ErrorLog.WriteException(ex)
            End Try

            'Refresh the parent.
            frmMaine.DefInstance.RefreshDisplay(False, True, True, True)

            If CopyResult Then
                Msg = "The requested settings were successfully copied to all selected " & m_ItemDesc & "."
                UpdateMsgText(Msg, SuccessColor)
            Else
                Msg = "The requested settings were not copied to all selected " & m_ItemDesc & "."
                UpdateMsgText(Msg, FailColor)
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        Finally
            ' This runs on the background thread; SetEnvironmentStop marshals itself to the UI
            ' thread.
            SetEnvironmentStop()
        End Try


    End Sub

    ''' <summary>
    ''' Runs on the background thread. Only CopyNetwork is handled; any other type returns False.
    ''' </summary>
    Private Function CopySettings() As Boolean
        'Purpose:  Copies the settings to the desired items.

        Dim ReturnVal As Boolean

        Try

            ReturnVal = False

            Select Case m_CopyType

                Case CopyTypes.CopyNetwork
                    ReturnVal = CopyNetwork()

                Case Else
                    ReturnVal = False

            End Select

            Return ReturnVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Reads the chosen settings from the source device once, then writes them to each checked
    ''' device and marks its row. Returns True only if every device succeeded and Stop was not
    ''' pressed.
    ''' </summary>
    Private Function CopyNetwork() As Boolean
        'Purpose:  Copies the Network values to the specified items.

        Dim ReturnVal As Boolean
        Dim SomeKindOfFailure As Boolean
        Dim NetData() As dbBroadSubnet
        Dim NumBroadSubnets As Integer
        Dim NoCopySuccess As Boolean
        Dim MacNum As String
        Dim UpdateOK As Boolean
        Dim TransInProgress As Boolean
        Dim DevType As Integer
        Dim DoAdvanced As Boolean
        Dim DoSyslog As Boolean
        Dim DoAdvStuff As Boolean
        Dim i As Integer
        Dim li As ListViewItem
        Dim AdvNetData As dbAdvNetwork
        Dim SyslogData As dbNetwork
        Dim NeedsReload As Boolean
        Dim obj As clsItemForList
        Dim CopyVal As Integer
        Dim NetSysData As dbSyslog

        Try

            'Set the initial values.
            SomeKindOfFailure = False

            DoAdvanced = False
            DoSyslog = False
            DoAdvStuff = False

            ' The source type decides which data sets are read and which update calls are used for
            ' every destination. Destinations are listed only when their Use848Values matches the
            ' source's.
            DevType = dbAccess.GetDeviceType(m_MacNum)

            'Get the stuff to copy.
            If m_FromItems.Count > 0 Then
                For i = 0 To m_FromItems.Count - 1

                    obj = m_FromItems(i)
                    CopyVal = obj.ItemVal

                    ' Values match the ItemVal given in SetFromValues; any other value is ignored.
                    Select Case CopyVal

                        Case ItemsToCopy.SyslogSettings
                            ' Either item sets DoAdvanced, which gates both the reads from the
                            ' source and the per-device transaction.
                            DoAdvanced = True
                            DoSyslog = True

                        Case ItemsToCopy.AdvancedNetwork
                            DoAdvanced = True
                            DoAdvStuff = True

                    End Select
                Next i
            End If

            'Get the data to copy, if called for.
            If DoAdvanced Then

                'Get the syslog stuff, but only if both boxes use the same stuff.
                If DEVINFO(DevType).Use848Values = False Then
                    'These are the older legacy serial network values.

                    'Get the syslog data, if applicable.
                    If DoSyslog Then
                        ' On this branch only syslog data is read. Advanced Settings is offered in
                        ' the From list only for devices using the 848 values.
                        If SomeKindOfFailure = False Then
                            'Do nothing more.
                            If dbAccess.GetNetworkData(SyslogData, m_MacNum) = False Then
                                SomeKindOfFailure = True
                            End If
                        End If
                    End If

                Else
                    'Use the 848 values.

                    'Get the syslog data, if applicable.
                    If DoSyslog Then
                        If SomeKindOfFailure = False Then
                            'Do nothing more.
                            If dbAccess.GetSyslog(NetSysData, m_MacNum) = False Then
                                SomeKindOfFailure = True
                            End If
                        End If
                    End If

                    If DoAdvStuff Then
                        'We will be doing advanced network and broadcast subnet
                        'information.

                        If SomeKindOfFailure = False Then
                            'Get the advanced network information.
                            If dbAccess.GetAdvNetwork(AdvNetData, m_MacNum) = False Then
                                SomeKindOfFailure = True
                            End If
                        End If

                        ' Subnets are read only after the advanced read succeeded. NumBroadSubnets
                        ' is the count used for every destination.
                        If SomeKindOfFailure = False Then
                            'Get the broadcast subnet information.
                            If dbAccess.GetBroadSubnets(NetData, NumBroadSubnets, m_MacNum) = False Then
                                SomeKindOfFailure = True
                            End If
                        End If

                    End If

                End If

            End If

            ' If reading the source settings failed, this is False and every checked device is
            ' marked Failed without any write being attempted.
            NoCopySuccess = Not SomeKindOfFailure

            'Okay, let's check each one to see if the user has selected it.
            For Each li In m_DestItems

                'Set some variables.
                NeedsReload = False
                ' These are reset per device, so a failure and the catch-block rollback refer only
                ' to the current device.
                TransInProgress = False

                If m_DestMacs.ContainsKey(li) Then

                    'It is selected for copy.
                    If m_StopPressed Then
                        'We need to stop.

                        SomeKindOfFailure = True
                        ' Stop is checked only between devices. A device already in its
                        ' transaction finishes first. Devices after it keep a blank result, and
                        ' the copy returns False.
                        Exit For

                    Else
                        If NoCopySuccess = False Then
                            NeedsReload = True
                        Else
                            'Let's let the gui update once and a while.
                            System.Threading.Thread.Sleep(5)

                            'Get the info.
                            MacNum = m_DestMacs(li)

                            'Get the desired info and copy it over.
                            UpdateOK = False

                            If DoAdvanced Then

                                ' Each device gets its own transaction. Every write below and the
                                ' update-required flag commit together or roll back together, so a
                                ' device never keeps only part of the copied settings.
                                If dbAccess.BeginTransaction() Then
                                    'Okay, we can start the transaction.

                                    TransInProgress = True

                                    'Do the syslog stuff here.
                                    If DEVINFO(DevType).Use848Values = False Then
                                        'These are the older legacy serial network values.

                                        'Write the syslog data, if applicable.
                                        If DoSyslog Then
                                            If NeedsReload = False Then
                                                'Do nothing more.
                                                SyslogData.MacNum = MacNum
                                                If dbAccess.UpdateNetworkSyslogData(SyslogData) = False Then
                                                    NeedsReload = True
                                                End If
                                            End If
                                        End If

                                    Else
                                        'This is the newer 848 values.

                                        'Write the syslog data, if applicable.
                                        If DoSyslog Then
                                            If NeedsReload = False Then
                                                'Do nothing more.
                                                NetSysData.MacNum = MacNum
                                                If dbAccess.UpdateSyslog(NetSysData) = False Then
                                                    NeedsReload = True
                                                End If
                                            End If
                                        End If

                                        'Do the network, if called for.
                                        If DoAdvStuff Then

                                            'Do the advanced network information
                                            If NeedsReload = False Then
                                                'Do nothing more.
                                                AdvNetData.MacNum = MacNum
                                                If dbAccess.UpdateAdvNetwork(AdvNetData) = False Then
                                                    NeedsReload = True
                                                End If
                                            End If

                                            'Do the broadcast subnet information.
                                            If NeedsReload = False Then
                                                'Delete the old entries.
                                                If dbAccess.DeleteBroadSubnets(MacNum) = False Then
                                                    ' The old subnets are deleted before the new ones
                                                    ' are added, inside the same transaction. A failed
                                                    ' add rolls back the delete too, so the device keeps
                                                    ' its previous list.
                                                    NeedsReload = True
                                                End If
                                            End If

                                            'Write the new entries, if appropriate.
                                            If NeedsReload = False Then
                                                ' With zero source subnets the delete has still run,
                                                ' so the destination ends with no subnets, matching
                                                ' the source.
                                                If NumBroadSubnets > 0 Then
                                                    'Write the values.
                                                    For i = 0 To NumBroadSubnets - 1
                                                        ' NetData is reused for every device, so each record
                                                        ' must be restamped with this destination's MAC
                                                        ' before the add.
                                                        NetData(i).MacNum = MacNum
                                                    Next i
                                                    'Set them, assuming all went well.
                                                    If dbAccess.AddBroadSubnets(NetData) = False Then
                                                        NeedsReload = True
                                                    End If
                                                End If
                                            End If

                                        End If

                                    End If

                                    ' The update-required flag is set only after all writes
                                    ' succeeded and in the same transaction, so a device is
                                    ' flagged only when its new settings are stored.
                                    If NeedsReload = False Then
                                        'Set the box for update.
                                        If dbAccess.SetBoxUpdateRequired(True, MacNum) = False Then
                                            NeedsReload = True
                                        End If
                                    End If

                                    If NeedsReload Then
                                        dbAccess.RollbackTransaction()
                                    Else
                                        dbAccess.CommitTransaction()
                                    End If
                                Else
                                    'We could not get the transaction to start, so
                                    'we need to fail this one.
                                    NeedsReload = True
                                End If

                            End If

                        End If

                        If NeedsReload Then
                            SomeKindOfFailure = True
                            UpdateItemResult(li, False)
                        Else
                            UpdateItemResult(li, True)
                        End If

                    End If
                End If

            Next li


            ReturnVal = Not SomeKindOfFailure

            'Return the proper values.
            Return ReturnVal

        Catch ex As Exception

            ' TransInProgress stays True after a commit until the next device starts.
            ' dbAccess.TransactionInProgress is also checked so nothing is rolled back when no
            ' transaction is open.
            If TransInProgress Then
                If dbAccess.TransactionInProgress Then
                    'We need to cancel this transaction or we have big problems.
                    dbAccess.RollbackTransaction()
                End If
            End If

            ErrorLog.WriteException(ex)
            Return False

        End Try
    End Function

    Private Sub CaptureSelections()
        'Purpose:  Captures the checked settings and destinations on the UI thread.

        m_FromItems.Clear()
        m_DestItems.Clear()
        m_DestMacs.Clear()

        For Each o As Object In clbFrom.CheckedItems
            m_FromItems.Add(CType(o, clsItemForList))
        Next

        For Each item As ListViewItem In lv1.CheckedItems
            m_DestItems.Add(item)
            m_DestMacs(item) = item.SubItems(MacCol).Text
        Next

    End Sub

    Private Function FillDestListForNetwork() As Boolean
        'Purpose:  Fills the destination list for the network.
        'PreCondition:  listview having the items.
        'PostCondition:  The listview having items for Network copy.

        Dim Boxes() As dbBox
        Dim CondObj As BoxConditions
        Dim Mac As String
        Dim DevNum As Integer
        Dim DevType As Integer
        Dim li As ListViewItem
        Dim dbDevs As Hashtable

        Dim i As Integer

        Try

            Dim ReturnVal As Boolean
            Dim Desc As String

            Dim NumToList As Integer

            ReturnVal = True

            'Set up the listview.
            lv1.BeginUpdate()
            lv1.Items.Clear()
            ' The sorter is removed so adding items does not re-sort the list on each insert.
            lv1.ListViewItemSorter = Nothing

            'Get the device type of the current device so we know which
            'devices to load into this list.
            DevType = dbAccess.GetDeviceType(m_MacNum)

            CondObj = New BoxConditions

            'Limit it to active devices.
            CondObj.UseScanState = True
            CondObj.ScanState = ScanStates.StateLoaded

            'Get the devices to be added to the list.

            If dbAccess.GetBoxes(Boxes, NumToList, CondObj) = False Then
                ReturnVal = False
            Else

                'Let's add them in.
                If NumToList > 0 Then

                    'Load a list of the box types.
                    dbAccess.GetDeviceTypes(dbDevs)

                    For i = 0 To NumToList - 1

                        Desc = ""

                        'Get the box information.
                        Mac = Boxes(i).MacNum
                        ' Rows are the responding devices, other than the source, whose
                        ' Use848Values matches the source's, since both sides must use the same
                        ' data sets.
                        DevNum = Boxes(i).DevType

                        'Make sure it is not our current device.
                        If Not (Mac = m_MacNum) Then

                            'Check to see if we are applicable.
                            If DEVINFO(DevNum).Use848Values = DEVINFO(DevType).Use848Values Then
                                'We can copy Network information to this box.

                                'Get the description.
                                If Not dbDevs Is Nothing Then
                                    ' A missing type description leaves Type blank instead of
                                    ' dropping the row.
                                    If dbDevs.Contains(DevNum) Then
                                        'Get the description.
                                        Desc = CType(dbDevs.Item(DevNum), dbDevType).Description
                                    End If
                                End If

                                'Add it to the list.
                                li = New ListViewItem(Boxes(i).BoxName)
                                ' Needed so the Result subitem can take its own colour and font.
                                li.UseItemStyleForSubItems = False
                                ' Subitem order must follow the Name, Mac Number, Type and Result
                                ' columns. MacCol reads the destination MAC back during the copy,
                                ' and the empty Result subitem must exist for result updates.
                                li.SubItems.Add(Mac)
                                li.SubItems.Add(Desc)
                                li.SubItems.Add("")
                                lv1.Items.Add(li)
                            End If

                        End If

                    Next i
                End If
            End If

            'Set the length of the result column.
            lv1.Columns(ResultCol).Width = -2

            Return ReturnVal

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return False

        Finally
            'Let's let the listview paint.
            lv1.EndUpdate()
        End Try

    End Function
    Private Function SetDestList() As Boolean
        'Purpose:  Sets up the destination list.

        Dim ReturnVal As Boolean

        Try

            ReturnVal = True

            Select Case m_CopyType
                Case CopyTypes.CopyNetwork

                    'Set up the column headers.
                    If SetDestListForDevice() = False Then ReturnVal = False

                    'Fill the list.
                    If FillDestListForNetwork() = False Then ReturnVal = False



                Case Else
                    If SetDestListForDevice() = False Then ReturnVal = False

            End Select

            Return ReturnVal

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try

    End Function

    Private Function SetDestListForDevice() As Boolean
        'Purpose:  Sets up the destination list for Device Settings.

        Dim ColWidth As Integer

        Try

            m_ItemDesc = "devices"

            ' These indexes must match the order in which the columns are added below.
            NameCol = 0
            MacCol = 1
            TypeCol = 2
            ResultCol = 3

            ' Each of the four columns starts at a quarter of the list width, e.g. 536 / 4 = 134.
            ColWidth = CInt(Me.lv1.Width / 4)

            lv1.Items.Clear()
            lv1.Columns.Clear()

            lv1.View = View.Details

            'The column header stuff here.
            lv1.Columns.Add("Name", ColWidth, HorizontalAlignment.Left)
            lv1.Columns.Add("Mac Number", ColWidth, HorizontalAlignment.Left)
            lv1.Columns.Add("Type", ColWidth, HorizontalAlignment.Left)
            lv1.Columns.Add("Result", ColWidth, HorizontalAlignment.Left)

            'Set the length of the result column.
            lv1.Columns(ResultCol).Width = -2


            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Private Function SetFromValues() As Boolean
        'Purpose:  Sets the From values on the form.

        Dim BoxName As String
        Dim DevType As Integer
        Dim obj As clsItemForList

        Try

            'Get the needed information.
            BoxName = dbAccess.GetBoxName(m_MacNum)
            DevType = dbAccess.GetDeviceType(m_MacNum)

            ' A box with no name is shown by its MAC number.
            If BoxName.Length = 0 Then
                lblFrom.Text = m_MacNum
            Else
                lblFrom.Text = BoxName
            End If

            'Clear out the list.
            clbFrom.Items.Clear()

            Select Case m_CopyType

                Case CopyTypes.CopyNetwork
                    Me.Text = "Copy Network Settings"
                    clbFrom.Visible = True

                    'Add the items.
                    obj = New clsItemForList(ItemsToCopy.SyslogSettings, "Syslog Settings")
                    ' Items are added checked, so by default every offered setting is copied.
                    clbFrom.Items.Add(obj, True)

                    'Add any others, if called for.
                    If DEVINFO(DevType).Use848Values Then

                        ' Offered only for devices using the 848 values; CopyNetwork reads no
                        ' advanced data for the legacy values.
                        obj = New clsItemForList(ItemsToCopy.AdvancedNetwork, "Advanced Settings")
                        clbFrom.Items.Add(obj, True)

                    End If

                Case Else
                    'Nothing here yet.
                    Me.Text = "Copy Settings"
                    clbFrom.Visible = False

            End Select

            Return True

        Catch ex As Exception

            ErrorLog.WriteException(ex)
            Return False

        End Try

    End Function

    Private Sub SetEnvironmentStart()
        'Purpose:  Sets the environment to starting up the process state.

        Try

            ' m_StopPressed is cleared so a Stop from an earlier run does not end this one at the
            ' first device.
            m_AreCopying = True
            m_StopPressed = False

            cmdClose.Enabled = False
            cmdAll.Enabled = False
            cmdNone.Enabled = False

            cmdCopy.Visible = False
            cmdCopy.Enabled = False

            cmdStop.Visible = True
            cmdStop.Enabled = True

            cmdContinue.Visible = False
            cmdContinue.Enabled = False


            UpdateMsgText("Please wait while settings are copied to the selected " & m_ItemDesc & "...", CopyColor)

            ' The message panel has the same location and size as the From group, so the two are
            ' swapped, never shown together.
            gbFrom.Visible = False
            lblMsg.Visible = True
            PanelMsg.Visible = True

            ' Refresh paints the wait message now, before the background copy is started and the
            ' handler returns.
            lblMsg.Refresh()
            PanelMsg.Refresh()

            If lv1.Items.Count > 0 Then
                lv1.Items(0).EnsureVisible()
            End If

            Cursor = Cursors.WaitCursor

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub SetEnvironmentStop()
        'Purpose:  Sets the environment to stopping process state.

        Try

            ' Called from CopyComplete on the background thread, so it re-invokes itself on the UI
            ' thread before touching controls.
            If Me.InvokeRequired Then
                Me.Invoke(New SetEnvStopDelegate(AddressOf SetEnvironmentStop))
            Else

                ' m_AreCopying is left True and the message panel stays up, so the final message
                ' remains and the lists stay locked until Continue.
                lblMsg.Visible = True

                cmdCopy.Visible = False
                cmdCopy.Enabled = False
                cmdStop.Visible = False
                cmdStop.Enabled = False
                cmdContinue.Visible = True
                cmdContinue.Enabled = True

                Cursor = Cursors.Default

            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub SetEnvironmentNormal()
        'Purpose:  Sets the environment to normal.

        Try

            m_AreCopying = False
            m_StopPressed = False

            cmdClose.Enabled = True

            ' With no destination rows, All, None and Copy stay disabled. This also covers
            ' CopyNone, which lists no rows.
            If lv1.Items.Count = 0 Then
                cmdAll.Enabled = False
                cmdNone.Enabled = False
                cmdCopy.Enabled = False
            Else
                cmdAll.Enabled = True
                cmdNone.Enabled = True
                cmdCopy.Enabled = True
            End If

            cmdCopy.Visible = True
            cmdStop.Visible = False
            cmdStop.Enabled = False
            cmdContinue.Visible = False
            cmdContinue.Enabled = False

            UpdateMsgText("", CopyColor)
            lblMsg.Visible = False
            PanelMsg.Visible = False
            gbFrom.Visible = True
            Cursor = Cursors.Default

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub UpdateItemResult(ByRef lvItem As ListViewItem, ByVal Result As Boolean)
        'Purpose:  Updates changes to the items in a thread-safe manner.

        Try

            ' Called once per device from the copy thread. Invoke waits until the row has been
            ' updated.
            If lv1.InvokeRequired Then
                lv1.Invoke(New UpdateItemResultDelegate(AddressOf UpdateItemResult), New Object() {lvItem, Result})
            Else

                Dim ItemFont As Font

                'Load the font.
                ItemFont = New Font(lv1.Font, FontStyle.Bold)

                If Result Then
                    ' Per-subitem colour and font take effect only because each row has
                    ' UseItemStyleForSubItems set to False.
                    lvItem.SubItems(ResultCol).ForeColor = SuccessColor
                    lvItem.SubItems(ResultCol).Font = ItemFont
                    lvItem.SubItems(ResultCol).Text = "Successful"
                Else
                    lvItem.SubItems(ResultCol).ForeColor = FailColor
                    lvItem.SubItems(ResultCol).Font = ItemFont
                    lvItem.SubItems(ResultCol).Text = "Failed"
                End If

                lvItem.EnsureVisible()

            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

    Private Sub UpdateMsgText(ByVal MsgText As String, ByVal MsgColor As Color)
        'Purpose:  Updates the message in a thread-safe manner.

        Try

            ' Called from both the UI thread and the copy thread.
            If lblMsg.InvokeRequired Then
                lblMsg.Invoke(New UpdateMsgTextDelegate(AddressOf UpdateMsgText), New Object() {MsgText, MsgColor})
            Else
                lblMsg.ForeColor = MsgColor
                lblMsg.Text = MsgText
            End If

        Catch ex As Exception

            ErrorLog.WriteException(ex)

        End Try

    End Sub

#End Region

#Region "Delegates"

    Private Delegate Function CopyDelegate() As Boolean
    Private Delegate Sub UpdateMsgTextDelegate(ByVal MsgText As String, ByVal MsgColor As Color)
    Private Delegate Sub UpdateItemResultDelegate(ByRef lvItem As ListViewItem, ByVal Result As Boolean)
    Private Delegate Sub SetEnvStopDelegate()

#End Region

End Class
