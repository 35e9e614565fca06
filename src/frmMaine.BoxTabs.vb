' Manages how a selected hardware box is shown in the main window's tab control, how the window's
' saved size and position are restored, and how box and subnet nodes in treeHW are renamed.
' SetupTabsForBox decides which tab pages exist for a box, using its scan state and the channel,
' input and relay counts and device type from dbAccess. SetupInfoForBox hosts or reloads the child
' form for whichever tab is selected, so it works on the tab set that SetupTabsForBox left behind.
' The two share the CurrentForm field, which records the form currently embedded in a tab.
Option Strict Off
Option Explicit On

Partial Public Class frmMaine

    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Delegates"

    Private Delegate Function RefreshDisplayDelegate(ByVal ClearTreeFirst As Boolean, _
        ByVal RebuildTree As Boolean, ByVal RebuildMenus As Boolean, _
        ByVal SelectCurrent As Boolean) As Boolean

#End Region

#Region "Methods"

#Region "Windows Form Level"

    ''' <summary>
    ''' Returns True when the form for the selected tab was newly created and shown, or the result
    ''' of LoadData when that form was already hosted and only needed the new box number; returns
    ''' False if CloseCurrentForm fails, the tab name matches no case, or an exception occurs.
    ''' </summary>
    Private Function SetupInfoForBox(ByVal NodeKey As String) As Boolean
        Try
            Dim BoxNum As String
            Dim Success As Boolean
            ' Defaulting to False means any path that never assigns a result, including an
            ' exception before the final assignment, reports failure.
            SetupInfoForBox = False
            Dim IsLoaded As Boolean = False
            Dim CurrentTab As TabPage
            Dim FormName As String

            'set the mouse cursor to the wait cursor
            Me.Cursor = Cursors.WaitCursor

            CurrentTab = Me.MainTabControl.SelectedTab

            If IsBoxNode(NodeKey) Then
                ' The first character of the key is dropped, so a five-character key gives its
                ' last four characters; for a non-box key BoxNum stays Nothing and is still passed
                ' on as MacNum.
                BoxNum = Mid(NodeKey, 2)
            End If

            ' IsLoaded becomes True only when the hosted form's Name is the one that belongs to
            ' the selected tab; with no hosted form, or a form from another tab, it stays False.
            If Not (CurrentForm Is Nothing) Then
                FormName = CurrentForm.Name

                ' If no tab is selected CurrentTab is Nothing, so reading Name throws, and the
                ' Catch logs it and the function returns False.
                Select Case CurrentTab.Name
                    Case "TabSummary"
                        IsLoaded = FormName = "frmSummary"
                    Case "TabProperties"
                        IsLoaded = FormName = "frmProperties"
                    Case "TabNetwork"
                        IsLoaded = FormName = "frmNetworkBox"
                    Case "TabChannels"
                        IsLoaded = FormName = "frmChannels"
                    Case "TabInputs"
                        IsLoaded = FormName = "frmInputs"
                    Case "TabRelays"
                        IsLoaded = FormName = "frmRelays"
                    Case "TabGroups"
                        IsLoaded = FormName = "frmGroupsBox"
                End Select
            End If

            If IsLoaded Then
                Success = True
            Else
                ' A form from another tab must be closed before a new one is embedded; if closing
                ' fails, nothing is created and the function returns False.
                Success = CloseCurrentForm()
            End If

            If Success Then
                Select Case CurrentTab.Name
                    Case "TabSummary"
                        If IsLoaded Then
                            ' Reuse path: the existing form keeps its state and only gets the new
                            ' box number, and its LoadData result becomes this function's result.
                            With CType(CurrentForm, frmSummary)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData
                            End With
                        Else
                            Dim SumForm As New frmSummary

                            With SumForm
                                ' A Form must have TopLevel set to False before it can be added to
                                ' another control's Controls collection; WinForms throws
                                ' otherwise.
                                .TopLevel = False
                                .MacNum = BoxNum

                                CurrentTab.Controls.Add(SumForm)
                                .Show()

                                ' Recording the new form here is what lets the next call for the
                                ' same tab take the cheaper reuse path.
                                CurrentForm = SumForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabProperties"
                        If IsLoaded Then
                            With CType(CurrentForm, frmProperties)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData
                            End With
                        Else
                            Dim PropForm As New frmProperties

                            With PropForm
                                .TopLevel = False
                                .MacNum = BoxNum

                                CurrentTab.Controls.Add(PropForm)
                                .Show()

                                CurrentForm = PropForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabNetwork"
                        If IsLoaded Then
                            With CType(CurrentForm, frmNetworkBox)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData
                            End With
                        Else
                            Dim NetForm As New frmNetworkBox

                            With NetForm
                                .TopLevel = False
                                .MacNum = BoxNum

                                CurrentTab.Controls.Add(NetForm)
                                .Show()

                                CurrentForm = NetForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabChannels"
                        If IsLoaded Then
                            With CType(CurrentForm, frmChannels)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData
                            End With
                        Else
                            Dim ChanForm As New frmChannels

                            With ChanForm
                                .TopLevel = False
                                .MacNum = BoxNum
                                ' The starting channel is only set when the form is created; the
                                ' reuse path above leaves the form's channel as it was.
                                .ChannelNum = LAST_CHANNEL_NUM

                                CurrentTab.Controls.Add(ChanForm)
                                .Show()

                                CurrentForm = ChanForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabInputs"
                        If IsLoaded Then
                            With CType(CurrentForm, frmInputs)
                                .MacNum = BoxNum
                                ' Inputs and Relays are the tabs whose LoadData takes an argument,
                                ' and both reuse paths pass True.
                                SetupInfoForBox = .LoadData(True)
                            End With
                        Else
                            Dim InpForm As New frmInputs

                            With InpForm
                                .TopLevel = False
                                .MacNum = BoxNum
                                .InputNum = LAST_INPUT_NUM

                                CurrentTab.Controls.Add(InpForm)
                                .Show()

                                CurrentForm = InpForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabRelays"
                        If IsLoaded Then
                            With CType(CurrentForm, frmRelays)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData(True)
                            End With
                        Else
                            Dim RelForm As New frmRelays

                            With RelForm
                                .TopLevel = False
                                .MacNum = BoxNum
                                .RelayNum = LAST_RELAY_NUM

                                CurrentTab.Controls.Add(RelForm)
                                .Show()

                                CurrentForm = RelForm
                            End With

                            SetupInfoForBox = True
                        End If

                    Case "TabGroups"
                        If IsLoaded Then
                            With CType(CurrentForm, frmGroupsBox)
                                .MacNum = BoxNum
                                SetupInfoForBox = .LoadData
                            End With
                        Else
                            Dim GroupsForm As New frmGroupsBox

                            With GroupsForm
                                .TopLevel = False
                                .MacNum = BoxNum
                                ' The groups form is also given a ChannelNum, seeded from
                                ' LAST_GROUP_CHANNEL rather than LAST_CHANNEL_NUM.
                                .ChannelNum = LAST_GROUP_CHANNEL

                                CurrentTab.Controls.Add(GroupsForm)
                                .Show()

                                CurrentForm = GroupsForm
                            End With

                            SetupInfoForBox = True
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Whatever result was assigned before the exception stands; the Finally block restores
            ' the cursor on every path.
            ErrorLog.WriteException(ex)
        Finally
            'set the mouse cursor back to the default cursor
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Keeps the tab pages in the fixed order Summary, Properties, Network, Channels, Inputs,
    ''' Relays, Groups: since TabPages.Add appends at the end, each tab that must be added first
    ''' removes every tab after it, and the later checks add those back when they apply. For
    ''' example, with Channels and Relays shown, Inputs missing and NumInputs above zero, Groups and
    ''' Relays are removed, Inputs is appended, then Relays and Groups are re-added by their own
    ''' checks.
    ''' </summary>
    Private Function SetupTabsForBox(ByVal NodeKey As String) As Boolean
        Dim SaveIgnoreClicks As Boolean

        Try
            Dim BoxNum As String
            Dim NumChannels As Integer
            Dim NumInputs As Integer
            Dim NumRelays As Integer
            Dim DeviceType As Integer
            Dim CurrentTab As TabPage
            Dim ScanState As Integer

            ' IgnoreClicks is saved and forced True so the click events fired by adding, removing
            ' and selecting tabs are ignored; the Finally block restores the saved value even on
            ' error.
            SaveIgnoreClicks = IgnoreClicks
            IgnoreClicks = True

            'track what tab is selected
            'NOTE: If the tab is updated, a click event is fired
            CurrentTab = Me.MainTabControl.SelectedTab

            If IsBoxNode(NodeKey) Then
                BoxNum = Mid(NodeKey, 2)
            End If

            dbAccess.GetScanState(BoxNum, ScanState)

            ' Any scan state other than StateLoaded strips every tab except Summary. TabSummary is never
            ' removed here, so it is always available as the fallback below.
            Select Case ScanState
                Case Is <> ScanStates.StateLoaded
                    RemoveTab(TabGroups)
                    RemoveTab(TabRelays)
                    RemoveTab(TabInputs)
                    RemoveTab(TabChannels)

                    RemoveTab(TabNetwork)
                    RemoveTab(TabProperties)
                Case Else
                    ' Counts and device type are only read for a loaded box; a count of zero
                    ' removes the matching tab below.
                    NumChannels = dbAccess.GetNumChannels(BoxNum)
                    NumInputs = dbAccess.GetNumInputs(BoxNum)
                    NumRelays = dbAccess.GetNumRelays(BoxNum)
                    DeviceType = dbAccess.GetDeviceType(BoxNum)

                    'Add ALL default tabs (a pre-requisite for the following tests)
                    If Not Me.MainTabControl.TabPages.Contains(TabProperties) Then
                        '   Note - Have to remove these tabs BECAUSE of the template 'bug'
                        '   which results in a template squeeze when you add tabs in
                        '   other than the 'proper' order initially.
                        RemoveTab(TabGroups)
                        RemoveTab(TabRelays)
                        RemoveTab(TabInputs)
                        RemoveTab(TabChannels)
                        RemoveTab(TabNetwork)

                        'Add the tabs in correct order here:
                        Me.MainTabControl.TabPages.Add(TabProperties)
                    End If

                    If Not Me.MainTabControl.TabPages.Contains(TabNetwork) Then
                        '   Note - Have to remove these tabs BECAUSE of the template 'bug'
                        '   which results in a template squeeze when you add tabs in
                        '   other than the 'proper' order initially.
                        RemoveTab(TabGroups)
                        RemoveTab(TabRelays)
                        RemoveTab(TabInputs)
                        RemoveTab(TabChannels)

                        'Add the tabs in correct order here:
                        Me.MainTabControl.TabPages.Add(TabNetwork)
                    End If

                    ' Channels, Inputs and Relays each appear only when the box has at least one
                    ' such item; a missing tab is added only after the tabs that follow it are
                    ' removed.
                    If NumChannels = 0 Then
                        RemoveTab(TabChannels)
                    ElseIf Not Me.MainTabControl.TabPages.Contains(TabChannels) Then
                        'can add
                        RemoveTab(TabGroups)
                        RemoveTab(TabRelays)
                        RemoveTab(TabInputs)

                        Me.MainTabControl.TabPages.Add(TabChannels)
                    End If

                    If NumInputs = 0 Then
                        RemoveTab(TabInputs)
                    ElseIf Not Me.MainTabControl.TabPages.Contains(TabInputs) Then
                        RemoveTab(TabGroups)
                        RemoveTab(TabRelays)

                        Me.MainTabControl.TabPages.Add(TabInputs)
                    End If

                    If NumRelays = 0 Then
                        RemoveTab(TabRelays)
                    ElseIf Not Me.MainTabControl.TabPages.Contains(TabRelays) Then
                        RemoveTab(TabGroups)

                        Me.MainTabControl.TabPages.Add(TabRelays)
                    End If

                    'Only available if device firmware has been updated
                    If Not DEVINFO(DeviceType).HasGroupMembers Then
                        ' DEVINFO is indexed by the device type read above, and its
                        ' HasGroupMembers flag alone decides whether Groups is shown.
                        RemoveTab(TabGroups)
                    ElseIf Not Me.MainTabControl.TabPages.Contains(TabGroups) Then
                        ' Groups is the last tab, so it can be appended without removing anything.
                        Me.MainTabControl.TabPages.Add(TabGroups)
                    End If
            End Select

            ' When the earlier selection was removed, Summary is selected instead; this method
            ' never removes Summary, so the fallback always exists. These selection changes also
            ' happen while clicks are still ignored.
            If Me.MainTabControl.TabPages.Contains(CurrentTab) Then

                'make sure the current tab is still selected (in the same order as before)
                Me.MainTabControl.SelectedTab = CurrentTab
            Else
                Me.MainTabControl.SelectedTab = TabSummary
            End If

            ' True means the tabs were rebuilt; any exception is logged and reported as False.
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        Finally
            IgnoreClicks = SaveIgnoreClicks
        End Try
    End Function

    ''' <summary>
    ''' Restores the main window from settings saved under WhoAmITitle, falling back to 5/6 of the
    ''' primary screen's width and 3/4 of its height, centred. On a 1920x1080 screen that gives
    ''' width 1600, height 810, left 160 and top 135.
    ''' </summary>
    Private Function SizeFromRegistry() As Boolean
        Try
            Dim XLeft As Integer
            Dim YTop As Integer

            ' Width and height are set before the position defaults are worked out, because those
            ' defaults centre the window using the new size.
            Me.Width = CInt(GetSetting(WhoAmITitle, _
                "Settings", "MainWidthNET", System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * (5 / 6)))
            Me.Height = CInt(GetSetting(WhoAmITitle, _
                "Settings", "MainHeightNET", System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * (3 / 4)))

            XLeft = CInt(GetSetting(WhoAmITitle, _
                "Settings", "MainLeftNET", (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2))

            YTop = CInt(GetSetting(WhoAmITitle, _
                "Settings", "MainTopNET", (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2))

            ' A saved position left of or above the primary screen, or past its right or bottom
            ' edge, is reset to 0; the window's far edge is not checked.
            If XLeft < 0 Or XLeft > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                XLeft = 0
            End If

            If YTop < 0 Or YTop > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                YTop = 0
            End If

            Me.Left = XLeft
            Me.Top = YTop

            ' The stored value is an integer cast to the window state, which Option Strict Off
            ' allows; 2 is FormWindowState.Maximized. A non-numeric saved value makes CInt throw,
            ' so the function returns False after any size already applied.
            Me.WindowState = CInt(GetSetting(WhoAmITitle, _
                "Settings", "MainWinStateNET", 2)) 'default to MAXIMIZED

            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renames the tree node for a box, showing MacNum itself when the description is empty;
    ''' returns False when no node exists for the box's key or an exception occurs.
    ''' </summary>
    Public Function UpdateBoxDesc(ByVal MacNum As String, _
       ByVal BoxDesc As String) As Boolean
        Dim Success As Boolean

        Try
            Dim DescForDisp As String
            Dim FoundNode As System.Windows.Forms.TreeNode
            Dim BoxKey As String

            Success = False

            BoxKey = BuildBoxKey(MacNum)

            If DoesNodeExist(BoxKey) Then
                If BoxDesc = "" Then
                    DescForDisp = MacNum
                Else
                    DescForDisp = BoxDesc
                End If

                'NOTE: FindNodeByKey is REALLY slow, so use the hashtable to retrieve the node based on the NodeKey as the index for htForTree
                FoundNode = CType(htForTree.Item(BoxKey), TreeNode)

                ' The node comes from htForTree by key; if the table lacks the key, Item returns
                ' Nothing and this assignment throws, which the Catch logs and reports as False.
                FoundNode.Text = DescForDisp

                treeHW.Sorted = True

                Success = True
            End If

            UpdateBoxDesc = Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            UpdateBoxDesc = Success
        End Try
    End Function

    ''' <summary>
    ''' Same as UpdateBoxDesc but for subnet nodes: an empty description shows the subnet string
    ''' itself, and a missing node gives False.
    ''' </summary>
    Public Function UpdateSubnetDesc(ByVal Subnet As String, _
       ByVal SubnetDesc As String) As Boolean
        Dim Success As Boolean

        Try
            Dim DescForDisp As String
            Dim FoundNode As System.Windows.Forms.TreeNode
            Dim SubnetKey As String

            Success = False

            SubnetKey = BuildSubnetKey(Subnet)

            If DoesNodeExist(SubnetKey) Then
                If SubnetDesc = "" Then
                    DescForDisp = Subnet
                Else
                    DescForDisp = SubnetDesc
                End If

                'NOTE: FindNodeByKey is REALLY slow, so use the hashtable to retrieve the node based on the NodeKey as the index for htForTree
                FoundNode = CType(htForTree.Item(SubnetKey), TreeNode)

                ' As in UpdateBoxDesc, a key missing from htForTree makes this line throw, which
                ' ends in a logged False.
                FoundNode.Text = DescForDisp

                treeHW.Sorted = True

                Success = True
            End If

            UpdateSubnetDesc = Success
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            UpdateSubnetDesc = Success
        End Try
    End Function

#End Region

#End Region

End Class
