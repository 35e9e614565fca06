' Keeps the main window's hardware tree, its side list view, the menus and toolbar buttons in step
' with the box data held by dbAccess. SetupHWTree builds or refreshes a three-level tree of
' subnet, device type and box nodes, and records every node in htForTree under its key so the
' other routines can find it by key. SelectCurrentNode and SetupDisplayForNode then decide whether
' the work area shows a box's tabs or a list of a container's children. The SetRescan, SetReset
' and SetUpdate routines can be called from worker threads; they marshal to the UI thread, then
' recolour one box's icon in both the tree and the list. SetMenuButtonStates recomputes which
' commands are enabled from database counts and conditions and from SnapshotMode.
Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

#Region "Constants"

#End Region

#Region "Interface - Delegates"

    ''' <summary>
    ''' Delegate signatures matching the three public state setters, so Me.Invoke can re-run each
    ''' one on the UI thread with the same arguments.
    ''' </summary>
    Delegate Function SetResetRequiredDelegate(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean
    Delegate Function SetRescanRequiredDelegate(ByVal MacNum As String) As Boolean
    Delegate Function SetUpdateRequiredDelegate(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean

#End Region

#Region "Variables"

#End Region

#Region "Controls"

#End Region

#Region "Interface - Functions (General)"

    ''' <summary>
    ''' Picks the node that should be selected and rebuilds the work area for it. It prefers
    ''' CurrNodeKey if that key is still in the tree, then the tree's own selection, then the first
    ''' root node. It returns False only if an exception was logged.
    ''' </summary>
    Private Function SelectCurrentNode() As Boolean

        Dim blnIgnore As Boolean
        Dim blnFound As Boolean
        Dim nodTemp As TreeNode

        Try
            ' The previous IgnoreClicks value is saved and restored in Finally, so a caller that
            ' had already set it keeps it set, and an exception cannot leave clicks ignored.
            blnIgnore = IgnoreClicks
            IgnoreClicks = True

            ' Counting with True includes all descendants. Zero means no subnet roots exist, so
            ' the saved key and expansion list are cleared and the display falls back to the empty
            ' state.
            If treeHW.GetNodeCount(True) = 0 Then
                'Tree is empty - close everything
                CurrNodeKey = ""
                ExpandedNodes = ""
                CloseCurrentForm()
                MainTabControl.SelectedIndex = 0
                SetupDisplayForNode("")
            Else
                'NOTE: If IgnoreClicks were false, this would be a recursive mess
                blnFound = False
                ' A stale CurrNodeKey can remain after a rebuild. DoesNodeExist guards the
                ' htForTree lookup so a removed node is never fetched.
                If Len(CurrNodeKey) > 0 AndAlso DoesNodeExist(CurrNodeKey) Then
                    blnFound = True
                End If

                If blnFound Then
                    nodTemp = CType(htForTree(CurrNodeKey), TreeNode)
                Else
                    If treeHW.SelectedNode Is Nothing Then
                        ' With nothing selected, the first root node is used. The tree has at
                        ' least one node here because the empty case was handled above.
                        nodTemp = treeHW.Nodes(0)
                    Else
                        nodTemp = treeHW.SelectedNode
                    End If
                End If

                ' Selecting the node programmatically raises the tree's selection events. The
                ' display is then set up explicitly from the node's Tag key, which is the same key
                ' used in htForTree.
                treeHW.SelectedNode = nodTemp
                SetupDisplayForNode(CType(nodTemp.Tag, String))
            End If

            SelectCurrentNode = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SelectCurrentNode = False
        Finally
            IgnoreClicks = blnIgnore
        End Try

    End Function

    ''' <summary>
    ''' Enables or disables every menu item and toolbar button from the current data. The rules are
    ''' layered: SnapshotMode first, then whether any boxes exist, then box state conditions, then
    ''' whether any box is loaded together with per-condition device checks. Returns False only when
    ''' an exception was logged.
    ''' </summary>
    Private Function SetMenuButtonStates() As Boolean

        Try
            ' Snapshot mode allows adding sample devices but not firmware work. Later blocks also
            ' turn off scanning and resetting in that mode.
            If SnapshotMode Then
                mnuAddSampleDevices.Enabled = True
                mnuFirmware.Enabled = False
            Else
                mnuAddSampleDevices.Enabled = False
                mnuFirmware.Enabled = True
            End If

            ' Commands that act on any listed box need at least one box in the database, whatever
            ' its scan state.
            If dbAccess.GetNumBoxes > 0 Then
                mnuProgramming.Enabled = True
                mnuSendMonitor.Enabled = True
                mnuRemoveAll.Enabled = True
                mnuRemoveSingle.Enabled = True
                mnuRemoveIgnore.Enabled = True
                mnuConflicts.Enabled = True
                tbButtonConflicts.Enabled = True
            Else
                mnuProgramming.Enabled = False
                mnuSendMonitor.Enabled = False
                mnuRemoveAll.Enabled = False
                mnuRemoveSingle.Enabled = False
                mnuRemoveIgnore.Enabled = False
                mnuConflicts.Enabled = False
                tbButtonConflicts.Enabled = False
            End If

            ' Assign IP depends on boxes meeting the StateForAssignIP condition, not on the plain
            ' box count. The same pattern is used for single scan and reset below.
            If dbAccess.BoxesExistForStateCondition(StateConditionTypes.StateForAssignIP) Then
                mnuAssignIP.Enabled = True
                tbButtonAssignIP.Enabled = True
            Else
                mnuAssignIP.Enabled = False
                tbButtonAssignIP.Enabled = False
            End If

            If SnapshotMode Then
                mnuScanMissing.Enabled = False
                mnuScanSingle.Enabled = False
            Else
                ' Scanning for missing boxes stays available outside snapshot mode even with no
                ' boxes. Single scan also needs a box meeting StateForSingleScan.
                mnuScanMissing.Enabled = True
                If dbAccess.BoxesExistForStateCondition(StateConditionTypes.StateForSingleScan) Then
                    mnuScanSingle.Enabled = True
                Else
                    mnuScanSingle.Enabled = False
                End If
            End If

            If SnapshotMode Then
                mnuResetAll.Enabled = False
                mnuResetSingle.Enabled = False
            Else
                If dbAccess.BoxesExistForStateCondition(StateConditionTypes.StateForReset) Then
                    mnuResetAll.Enabled = True
                    mnuResetSingle.Enabled = True
                Else
                    mnuResetAll.Enabled = False
                    mnuResetSingle.Enabled = False
                End If
            End If

            ' Only boxes in StateLoaded unlock the configuration commands. The update and reset
            ' flags are recalculated here with an empty MAC, so only the global flags and buttons
            ' change and no individual icon is touched.
            If dbAccess.GetNumBoxes(ScanStates.StateLoaded) > 0 Then
                If dbAccess.AnyBoxesRequireUpdate Then
                    SetUpdateRequired(True, "")
                Else
                    SetUpdateRequired(False, "")
                End If

                If dbAccess.AnyBoxesRequireReset Then
                    SetResetRequired(True, "")
                Else
                    SetResetRequired(False, "")
                End If

                mnuSystem.Enabled = True
                mnuDialCodeConflicts.Enabled = True
                mnuDialCodeLengthConflicts.Enabled = True
                mnuAssignNames.Enabled = True
                mnuAssignDialCodes.Enabled = True

                ' Each cache or group command pair (toolbar button and menu item) is enabled only
                ' when some box has the matching device condition.
                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.StaticCache) Then
                    tbButtonStaticCache.Enabled = True
                    mnuStaticCache.Enabled = True
                Else
                    tbButtonStaticCache.Enabled = False
                    mnuStaticCache.Enabled = False
                End If

                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.GroupCache) Then
                    tbButtonGroupCache.Enabled = True
                    mnuGroupCache.Enabled = True
                Else
                    tbButtonGroupCache.Enabled = False
                    mnuGroupCache.Enabled = False
                End If

                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.GroupMembers) Then
                    tbButtonGroupMember.Enabled = True
                    mnuGroupMember.Enabled = True
                Else
                    tbButtonGroupMember.Enabled = False
                    mnuGroupMember.Enabled = False
                End If

                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.CIDRinging) Then
                    tbButtonCID.Enabled = True
                    mnuCIDRinging.Enabled = True
                Else
                    tbButtonCID.Enabled = False
                    mnuCIDRinging.Enabled = False
                End If

                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.CodeTranslation) Then
                    tbButtonCodeTrans.Enabled = True
                    mnuCodeTranslation.Enabled = True
                Else
                    tbButtonCodeTrans.Enabled = False
                    mnuCodeTranslation.Enabled = False
                End If

                If dbAccess.BoxesExistForDevCondition(DevConditionTypes.RelayGroups) Then
                    tbButtonRelayGroups.Enabled = True
                    mnuRelayGroups.Enabled = True
                Else
                    tbButtonRelayGroups.Enabled = False
                    mnuRelayGroups.Enabled = False
                End If
            Else
                ' With no loaded boxes, update is marked impossible and both required flags are
                ' cleared before every configuration command is disabled. The loaded branch above
                ' leaves UpdatePossible as it was.
                SetUpdatePossible(False)
                SetUpdateRequired(False, "")
                SetResetRequired(False, "")
                mnuSystem.Enabled = False
                mnuDialCodeConflicts.Enabled = False
                mnuDialCodeLengthConflicts.Enabled = False
                mnuAssignNames.Enabled = False
                mnuAssignDialCodes.Enabled = False
                tbButtonStaticCache.Enabled = False
                mnuStaticCache.Enabled = False
                tbButtonGroupCache.Enabled = False
                mnuGroupCache.Enabled = False
                tbButtonGroupMember.Enabled = False
                mnuGroupMember.Enabled = False
                tbButtonCID.Enabled = False
                mnuCIDRinging.Enabled = False
                tbButtonCodeTrans.Enabled = False
                mnuCodeTranslation.Enabled = False
                tbButtonRelayGroups.Enabled = False
                mnuRelayGroups.Enabled = False
            End If

            SetMenuButtonStates = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetMenuButtonStates = False
        End Try

    End Function

    ''' <summary>
    ''' Marks one box as needing a rescan by turning its icon yellow in the tree and in the list. It
    ''' is safe to call from any thread because it re-invokes itself on the UI thread and returns
    ''' that call's result. An empty MacNum changes nothing but still returns True.
    ''' </summary>
    Public Function SetRescanRequired(ByVal MacNum As String) As Boolean
        'Called from multiple threads

        Dim strKey As String
        Dim nodTemp As TreeNode
        Dim nodAdjust As ListViewItem

        Try
            If Me.InvokeRequired Then
                Return CBool(Me.Invoke(New SetRescanRequiredDelegate(AddressOf SetRescanRequired), New Object() {MacNum}))
            Else
                If Len(MacNum) > 0 Then
                    strKey = BuildBoxKey(MacNum)
                    If DoesNodeExist(strKey) Then
                        nodTemp = CType(htForTree(strKey), TreeNode)
                        ' Only the plain, blue (update) and green (reset) icons are replaced.
                        ' Faded, red and already-yellow boxes keep their icon, and nothing here
                        ' turns a yellow box back.
                        If (nodTemp.ImageIndex = BoxImg) Or (nodTemp.ImageIndex = BoxBlueImg) Or (nodTemp.ImageIndex = BoxGreenImg) Then
                            nodTemp.ImageIndex = BoxYellowImg
                            ' SelectedImageIndex is set too, or the old icon would reappear while
                            ' the node is selected.
                            nodTemp.SelectedImageIndex = BoxYellowImg
                        End If
                    End If

                    ' The list only holds the children of the current container node, so a box
                    ' that is not shown there is simply not found. Each item's Tag is the node key
                    ' copied from the tree, so it is compared to the box key. Exit For stops at
                    ' the first match.
                    For Each nodAdjust In listHW.Items
                        If nodAdjust.Tag = strKey Then   'Object pointer is BOX key, not IP address
                            If (nodAdjust.ImageIndex = BoxImg) Or (nodAdjust.ImageIndex = BoxBlueImg) Or (nodAdjust.ImageIndex = BoxGreenImg) Then
                                nodAdjust.ImageIndex = BoxYellowImg
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If

            SetRescanRequired = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetRescanRequired = False
        End Try

    End Function

    ''' <summary>
    ''' Sets or clears the reset-required state, globally and for one box's icon. It re-invokes
    ''' itself on the UI thread when called from another thread.
    ''' </summary>
    Public Function SetResetRequired(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean

        Dim strKey As String
        Dim nodTemp As TreeNode
        Dim nodAdjust As ListViewItem

        Try
            If Me.InvokeRequired Then
                Return CBool(Me.Invoke(New SetResetRequiredDelegate(AddressOf SetResetRequired), New Object() {IsRequired, MacNum}))
            Else
                ' The global flag and the reset menu and toolbar button change when a reset
                ' becomes required, or when the call carries no MAC. Clearing a single box with a
                ' MAC leaves the global flag on, because other boxes may still need a reset. For
                ' example, (False, "") clears the flag, but (False, a MAC) only recolours that
                ' box.
                If IsRequired Or MacNum = "" Then       'Called with FALSE for MacNum to close the state loop
                    ResetRequired = IsRequired
                    mnuResetUpdated.Enabled = IsRequired
                    tbButtonReset.Enabled = IsRequired
                End If

                If Len(MacNum) > 0 Then
                    strKey = BuildBoxKey(MacNum)
                    If DoesNodeExist(strKey) Then
                        nodTemp = CType(htForTree(strKey), TreeNode)
                        If IsRequired Then
                            ' Green is applied only over the plain icon. A blue (update required)
                            ' box stays blue, so update takes precedence over reset, matching the
                            ' order SetupHWTree uses.
                            If nodTemp.ImageIndex = BoxImg Then
                                nodTemp.ImageIndex = BoxGreenImg
                                nodTemp.SelectedImageIndex = BoxGreenImg
                            End If
                        Else
                            ' Clearing only reverts a green icon, so yellow, blue, red or faded
                            ' boxes are left alone.
                            If nodTemp.ImageIndex = BoxGreenImg Then
                                nodTemp.ImageIndex = BoxImg
                                nodTemp.SelectedImageIndex = BoxImg
                            End If
                        End If
                    End If

                    ' The same recolouring is applied to the matching list item, if the box is
                    ' currently listed. List items have no SelectedImageIndex to keep in step.
                    For Each nodAdjust In listHW.Items
                        If nodAdjust.Tag = strKey Then
                            If IsRequired Then
                                If nodAdjust.ImageIndex = BoxImg Then
                                    nodAdjust.ImageIndex = BoxGreenImg
                                End If
                            Else
                                If nodAdjust.ImageIndex = BoxGreenImg Then
                                    nodAdjust.ImageIndex = BoxImg
                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If

            SetResetRequired = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetResetRequired = False
        End Try

    End Function

    ''' <summary>
    ''' Writes the status bar summary with singular or plural wording for each count. For example, 1
    ''' and 0 give "1 device listed, 0 devices loaded". Exceptions are logged and not rethrown.
    ''' </summary>
    Private Sub SetStatusText(ByVal NumDevices As Integer, ByVal NumLoaded As Integer)

        Dim strTemp As String

        Try
            If NumDevices = 1 Then
                strTemp = CStr(NumDevices) & " device listed"
            Else
                strTemp = CStr(NumDevices) & " devices listed"
            End If

            If NumLoaded = 1 Then
                strTemp = strTemp & ", " & CStr(NumLoaded) & " device loaded"
            Else
                strTemp = strTemp & ", " & CStr(NumLoaded) & " devices loaded"
            End If

            sbPanelMain.Text = strTemp
        Catch excError As Exception
            ErrorLog.WriteException(excError)
        End Try

    End Sub

    ''' <summary>
    ''' Stores whether an update can be performed and lets RefreshUpdateState redraw the update
    ''' controls. Unlike the other setters it does no InvokeRequired check.
    ''' </summary>
    Public Function SetUpdatePossible(ByVal IsPossible As Boolean) As Boolean

        Try
            UpdatePossible = IsPossible
            RefreshUpdateState()
            SetUpdatePossible = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetUpdatePossible = False
        End Try

    End Function

    ''' <summary>
    ''' Sets or clears update-required, globally and for one box's icon, with the same thread
    ''' marshalling and empty-MAC rule as SetResetRequired. The global change goes through
    ''' RefreshUpdateState instead of setting buttons directly.
    ''' </summary>
    Public Function SetUpdateRequired(ByVal IsRequired As Boolean, ByVal MacNum As String) As Boolean

        Dim strKey As String
        Dim nodTemp As TreeNode
        Dim nodAdjust As ListViewItem

        Try
            If Me.InvokeRequired Then
                Return CBool(Me.Invoke(New SetUpdateRequiredDelegate(AddressOf SetUpdateRequired), New Object() {IsRequired, MacNum}))
            Else
                If IsRequired Or MacNum = "" Then       'Called with FALSE for MacNum to close the state loop
                    UpdateRequired = IsRequired
                    RefreshUpdateState()
                End If

                If Len(MacNum) > 0 Then
                    strKey = BuildBoxKey(MacNum)
                    If DoesNodeExist(strKey) Then
                        nodTemp = CType(htForTree(strKey), TreeNode)
                        If IsRequired Then
                            ' Blue replaces both the plain and the green icon, because a pending
                            ' update outranks a pending reset.
                            If (nodTemp.ImageIndex = BoxImg) Or (nodTemp.ImageIndex = BoxGreenImg) Then
                                nodTemp.ImageIndex = BoxBlueImg
                                nodTemp.SelectedImageIndex = BoxBlueImg
                            End If
                        Else
                            ' Clearing returns a blue icon to the plain one, not to green. A box
                            ' that still needs a reset shows plain until its reset state is set
                            ' again or the tree is rebuilt.
                            If nodTemp.ImageIndex = BoxBlueImg Then
                                nodTemp.ImageIndex = BoxImg
                                nodTemp.SelectedImageIndex = BoxImg
                            End If
                        End If
                    End If

                    ' This mirrors the tree recolouring on the list item whose Tag equals the box
                    ' key, if that item is shown.
                    For Each nodAdjust In listHW.Items
                        If nodAdjust.Tag = strKey Then
                            If IsRequired Then
                                If (nodAdjust.ImageIndex = BoxImg) Or (nodAdjust.ImageIndex = BoxGreenImg) Then
                                    nodAdjust.ImageIndex = BoxBlueImg
                                End If
                            Else
                                If nodAdjust.ImageIndex = BoxBlueImg Then
                                    nodAdjust.ImageIndex = BoxImg
                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If

            SetUpdateRequired = True
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetUpdateRequired = False
        End Try

    End Function

    ''' <summary>
    ''' Configures the work area for the node with key NodeKey. An unknown or empty key hides
    ''' everything, a box key shows the tab control, and any other existing key fills the list view
    ''' with that node's direct children. Returns True for an empty key or a shown node, and False
    ''' for a non-empty key that is not in the tree.
    ''' </summary>
    Private Function SetupDisplayForNode(ByVal NodeKey As String) As Boolean

        Dim nodTemp As TreeNode
        Dim blnTemp As Boolean
        Dim blnNode As Boolean
        Dim nodSubTemp As TreeNode

        Try
            blnTemp = False

            blnNode = False
            ' An empty key counts as success even though nothing is shown. A key that is not in
            ' htForTree leaves both flags False.
            If NodeKey = "" Then
                blnTemp = True
            ElseIf DoesNodeExist(NodeKey) Then
                blnNode = True
            End If

            'Initialize things not needed on all screens
            SetUpdatePossible(False)

            ' CurrNodeKey is cleared here so that SelectCurrentNode will not try to reselect a key
            ' that has vanished.
            If Not blnNode Then
                'We did not get a valid node key. Hide everything
                CurrNodeKey = ""
                CloseCurrentForm()
                listHW.Items.Clear()
                listHW.Visible = False
                MainTabControl.Visible = False
                PanelWork.BackColor = SystemColors.Window
            ElseIf IsBoxNode(NodeKey) Then
                'Set up for BOX level
                listHW.Items.Clear()
                CurrNodeKey = NodeKey
                ' The tabs and info panel are filled for the box before the tab control is made
                ' visible. The list is emptied so stale items do not remain behind it.
                SetupTabsForBox(NodeKey)
                SetupInfoForBox(NodeKey)
                PanelWork.BackColor = SystemColors.Control
                listHW.Visible = False
                MainTabControl.Visible = True
                blnTemp = True
            Else
                'Not a valid BOX - fill a ListView with whatever nodes are under this node
                'Establish ListView
                PanelWork.BackColor = SystemColors.Window
                listHW.Visible = True
                MainTabControl.Visible = False

                listHW.Items.Clear()

                listHW.BeginUpdate()

                CurrNodeKey = NodeKey
                ' DoesNodeExist has already confirmed the key, so this htForTree lookup returns a
                ' node.
                nodTemp = CType(htForTree(NodeKey), TreeNode)

                'Determine which nodes should be listed in the container
                For Each nodSubTemp In nodTemp.Nodes
                    ' Only immediate children are listed; grandchildren are not. Each item copies
                    ' the child's text, icon and Tag key, which is what the state setters compare
                    ' against when recolouring list items.
                    Dim liTemp As New ListViewItem(nodSubTemp.Text)
                    liTemp.ImageIndex = nodSubTemp.ImageIndex
                    liTemp.Tag = nodSubTemp.Tag
                    listHW.Items.Add(liTemp)
                Next
                listHW.EndUpdate()
                blnTemp = True

                'Select the first element in the list
                If listHW.Items.Count > 0 Then
                    ' Selecting the first item gives the list a starting selection. An empty
                    ' container leaves nothing selected.
                    listHW.Items(0).Selected = True
                End If
            End If

            SetupDisplayForNode = blnTemp
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetupDisplayForNode = blnTemp
        Finally
            listHW.EndUpdate()
        End Try

    End Function

    ''' <summary>
    ''' Builds or updates the hardware tree from the database without clearing it. Existing nodes
    ''' are reused through htForTree, new ones are added under subnet and device-type parents, and
    ''' moved boxes are re-parented. Failed database reads set the result to False, but processing
    ''' goes on with whatever data came back.
    ''' </summary>
    Private Function SetupHWTree(ByVal ExpandAllNodes As Boolean) As Boolean

        Dim arrBoxData() As DataItems.dbBox
        Dim htDevTypes As Hashtable
        Dim blnIgnore As Boolean
        Dim arrSubnetData() As DataItems.dbSubnet

        Try
            SetupHWTree = True

            ' Clicks are suppressed while nodes are added and moved, and the previous value is
            ' restored in Finally.
            blnIgnore = IgnoreClicks
            IgnoreClicks = True
            Dim intNumBoxes As Integer = 0
            Dim intNumLoaded As Integer = 0

            If dbAccess.GetNumBoxes > 0 Then
                Dim intNumSubnets As Integer = 0
                ' The subnets are requested in descending sort order, and the first subnet in that
                ' order whose text prefixes a box's IP is used below, so that order decides ties.
                If Not dbAccess.GetSubnets(arrSubnetData, intNumSubnets, clsDataAccess.SortOrder.SortDescending) Then SetupHWTree = False
                intNumBoxes = 0
                If Not dbAccess.GetBoxes(arrBoxData, intNumBoxes, New DataItems.BoxConditions()) Then SetupHWTree = False
                treeHW.BeginUpdate()

                If intNumBoxes > 0 Then
                    'Get the Device Types information
                    If Not dbAccess.GetDeviceTypes(htDevTypes) Then SetupHWTree = False

                    Dim intBoxRow As Integer
                    For intBoxRow = 0 To (intNumBoxes - 1)
                        Dim nodSub As TreeNode = Nothing
                        Dim nodDev As TreeNode = Nothing
                        Dim nodBox As TreeNode = Nothing
                        Dim nodTempDel As TreeNode = Nothing
                        Dim nodTempLast As TreeNode = Nothing
                        Dim strMac As String = arrBoxData(intBoxRow).MacNum
                        Dim intType As Integer = arrBoxData(intBoxRow).DevType
                        Dim strIP As String = arrBoxData(intBoxRow).IPAddr
                        Dim intState As Integer = arrBoxData(intBoxRow).ScanState
                        Dim intImage As Integer
                        Dim strBoxText As String = arrBoxData(intBoxRow).BoxName

                        'If box name is blank, substitute the MAC address
                        If Trim(strBoxText) = "" Then strBoxText = strMac

                        'Get the subnet for the IP address
                        Dim intSubnet As Integer = -1
                        If intNumSubnets > 0 Then
                            Dim intSubnetRow As Integer
                            For intSubnetRow = 0 To (intNumSubnets - 1)
                                If InStr(1, strIP, arrSubnetData(intSubnetRow).SubnetData) = 1 Then
                                    intSubnet = intSubnetRow
                                    Exit For
                                End If
                            Next
                        End If

                        Dim strSubnetKey As String
                        Dim strSubnetText As String
                        ' Boxes with no matching subnet are grouped under a shared MISC root. The
                        ' spaces around its text are part of the label used when the tree is
                        ' sorted.
                        If intSubnet < 0 Then
                            'Not found - Miscellaneous
                            strSubnetKey = "MISC"
                            strSubnetText = " Miscellaneous "
                        Else
                            strSubnetKey = BuildSubnetKey(arrSubnetData(intSubnet).Subnet)
                            If arrSubnetData(intSubnet).Description = "" Then
                                strSubnetText = arrSubnetData(intSubnet).Subnet
                            Else
                                strSubnetText = arrSubnetData(intSubnet).Description
                            End If
                        End If

                        ' An existing subnet node keeps its place, but its text is refreshed in
                        ' case the description changed. A new node is added to the tree and to
                        ' htForTree together, so DoesNodeExist stays accurate.
                        If DoesNodeExist(strSubnetKey) Then
                            nodSub = CType(htForTree(strSubnetKey), TreeNode)
                            nodSub.Text = strSubnetText
                        Else
                            nodSub = New TreeNode(strSubnetText, NetImg, NetImg)
                            nodSub.Tag = strSubnetKey
                            treeHW.Nodes.Add(nodSub)
                            htForTree.Add(strSubnetKey, nodSub)
                        End If

                        ' Device type nodes are separate for each subnet because the key joins the
                        ' type with the subnet key. For example, type 3 under MISC gives "D3MISC".
                        Dim strDevTypeKey As String = "D" & CStr(intType) & strSubnetKey
                        If DoesNodeExist(strDevTypeKey) Then
                            nodDev = CType(htForTree(strDevTypeKey), TreeNode)
                        Else
                            ' intImage first holds the device type icon. It is reused below for
                            ' the box's state icon.
                            Select Case intType
                                Case DeviceTypes.DevPage
                                    intImage = PageImg
                                Case DeviceTypes.DevStation
                                    intImage = StnImg
                                Case DeviceTypes.DevTrunk
                                    intImage = TrunkImg
                                Case DeviceTypes.DevOWSpkr
                                    intImage = OWSpkrImg
                                Case DeviceTypes.DevTBSpkr
                                    intImage = TBSpkrImg
                                Case DeviceTypes.DevTieLine
                                    intImage = TieLineImg
                                Case DeviceTypes.DevIOUnit
                                    intImage = IOUnitImg
                                Case DeviceTypes.DevFeatureServer
                                    intImage = ServerImg
                                Case DeviceTypes.DevAsterisk
                                    intImage = AsteriskImg
                                Case Else
                                    ' Unknown device types fall back to BoxImg.
                                    intImage = BoxImg
                            End Select

                            Dim strTemp As String = ""
                            If htDevTypes IsNot Nothing Then
                                If htDevTypes.Contains(intType) Then
                                    strTemp = CType(htDevTypes(intType), DataItems.dbDevType).Description
                                End If
                            End If

                            If strTemp = "" Then
                                strTemp = "Box"
                            End If
                            ' New device type nodes go under the current subnet node and into
                            ' htForTree with the combined key.
                            nodDev = New TreeNode(strTemp, intImage, intImage)
                            nodDev.Tag = strDevTypeKey
                            nodSub.Nodes.Add(nodDev)
                            htForTree.Add(strDevTypeKey, nodDev)
                        End If

                        ' Maps scan state to an image. Only StateLoaded counts as loaded. Within
                        ' it, update-required takes precedence over reset-required.
                        If intState = ScanStates.StateUnknown Then
                            'Canceled box - Will be deleted after data is stable
                            intImage = BoxFadedImg
                        ElseIf intState = ScanStates.StateRescan Then
                            'Ignore box
                            intImage = BoxYellowImg
                        ElseIf intState = ScanStates.StateLoaded Then
                            'Configured box
                            intNumLoaded += 1   'Add to the number of loaded boxes for status display
                            ' Among loaded boxes, update-required wins over reset-required. For
                            ' example, a box with both flags set shows blue.
                            If arrBoxData(intBoxRow).UpdateRequired Then
                                intImage = BoxBlueImg
                            ElseIf arrBoxData(intBoxRow).ResetRequired Then
                                intImage = BoxGreenImg
                            Else
                                intImage = BoxImg
                            End If
                        Else
                            'not configured - show as disabled
                            intImage = BoxRedImg
                        End If

                        ' A new box is added under its device type node. An existing box keeps its
                        ' node object and has its text and icon overwritten, so any earlier
                        ' recolouring by the state setters is replaced by the stored state.
                        Dim strBoxKey As String = BuildBoxKey(strMac)
                        If Not DoesNodeExist(strBoxKey) Then
                            nodBox = New TreeNode(strBoxText, intImage, intImage)
                            nodBox.Tag = strBoxKey
                            nodDev.Nodes.Add(nodBox)
                            htForTree.Add(strBoxKey, nodBox)
                        Else
                            ' Existing box: its text and image are refreshed to the current state.
                            nodBox = CType(htForTree(strBoxKey), TreeNode)
                            nodBox.Text = strBoxText
                            nodBox.ImageIndex = intImage
                            nodBox.SelectedImageIndex = intImage
                            nodTempLast = nodBox.Parent
                            ' The parent's Tag is the device type key, which includes the subnet
                            ' key, so a change of either device type or subnet shows up as a
                            ' different key and triggers the move.
                            If strDevTypeKey <> nodTempLast.Tag Then
                                'Device type or subnet changed - move the node to new device type, subnet
                                nodBox.Remove()
                                nodDev.Nodes.Add(nodBox)

                                'Remove any higher-level empty nodes
                                If nodTempLast.GetNodeCount(True) = 0 Then
                                    'Last parent is empty. Remove it
                                    nodTempDel = nodTempLast.Parent
                                    Dim strDel As String = CStr(nodTempLast.Tag)
                                    nodTempLast.Remove()
                                    htForTree.Remove(strDel)

                                    If nodTempDel.GetNodeCount(True) = 0 Then
                                        'Next empty node found - remove it
                                        strDel = CStr(nodTempDel.Tag)
                                        nodTempDel.Remove()
                                        htForTree.Remove(strDel)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Sorting is switched on only after all nodes are in place, so siblings are
                ' ordered alphabetically by text.
                treeHW.Sorted = True

                'Set the proper boxes open
                If treeHW.GetNodeCount(True) > 0 Then
                    ' ExpandedNodes holds comma-delimited node keys. Each pass takes the text from
                    ' the second character up to the next comma as one key. For example, ",A,B,"
                    ' finds the comma at position 3 and gives "A".
                    Dim strNodes As String = ExpandedNodes
                    While Len(strNodes) > 0
                        Dim intFound As Integer = InStr(2, strNodes, ",")
                        If intFound = 0 Then
                            strNodes = ""
                        Else
                            Dim strIDNode As String = Mid(strNodes, 2, intFound - 2)
                            strNodes = Mid(strNodes, intFound + 1)
                            If DoesNodeExist(strIDNode) Then
                                Dim nodExpand As TreeNode
                                nodExpand = CType(htForTree(strIDNode), TreeNode)
                                nodExpand.Expand()
                            Else
                                'Remove invalid entries
                                Dim strSearch As String = "," & strIDNode & ","
                                ' Keys that no longer exist are removed from ExpandedNodes in
                                ' their ",key," form, so they are not retried on the next rebuild.
                                ExpandedNodes = Replace(ExpandedNodes, strSearch, "")
                            End If
                        End If
                    End While
                    ' Expanding everything clears the saved list, because ExpandTree opens every
                    ' node anyway.
                    If ExpandAllNodes Then
                        ExpandedNodes = ""
                        ExpandTree(treeHW.Nodes)
                    End If
                End If
            End If

            ' The status bar counts every box returned and the boxes found in StateLoaded. Both
            ' stay 0 when the database has no boxes.
            SetStatusText(intNumBoxes, intNumLoaded)
        Catch excError As Exception
            ErrorLog.WriteException(excError)
            SetupHWTree = False
        Finally
            ' EndUpdate and the IgnoreClicks restore run in Finally, so the tree is redrawn and
            ' clicks are re-enabled even if building failed.
            treeHW.EndUpdate()
            IgnoreClicks = blnIgnore
        End Try

    End Function

#End Region

End Class
