Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMaine))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNetworks = New System.Windows.Forms.MenuItem
        Me.mnuLegend = New System.Windows.Forms.MenuItem
        Me.mnuFileBar1 = New System.Windows.Forms.MenuItem
        Me.mnuSnapshotMode = New System.Windows.Forms.MenuItem
        Me.mnuSaveSnapshot = New System.Windows.Forms.MenuItem
        Me.mnuLoadSnapshot = New System.Windows.Forms.MenuItem
        Me.mnuAddSampleDevices = New System.Windows.Forms.MenuItem
        Me.mnuFileBar2 = New System.Windows.Forms.MenuItem
        Me.mnuStartup = New System.Windows.Forms.MenuItem
        Me.mnuFileBar3 = New System.Windows.Forms.MenuItem
        Me.mnuIgnoreList = New System.Windows.Forms.MenuItem
        Me.mnuFileBar4 = New System.Windows.Forms.MenuItem
        Me.mnuClearFileCache = New System.Windows.Forms.MenuItem
        Me.mnuFileBar5 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuCommunications = New System.Windows.Forms.MenuItem
        Me.mnuScanAll = New System.Windows.Forms.MenuItem
        Me.mnuScanSingle = New System.Windows.Forms.MenuItem
        Me.mnuScanMissing = New System.Windows.Forms.MenuItem
        Me.mnuCommBar1 = New System.Windows.Forms.MenuItem
        Me.mnuUpdateChanged = New System.Windows.Forms.MenuItem
        Me.mnuUpdateSingle = New System.Windows.Forms.MenuItem
        Me.mnuCommBar2 = New System.Windows.Forms.MenuItem
        Me.mnuResetAll = New System.Windows.Forms.MenuItem
        Me.mnuResetSingle = New System.Windows.Forms.MenuItem
        Me.mnuResetUpdated = New System.Windows.Forms.MenuItem
        Me.mnuCommBar3 = New System.Windows.Forms.MenuItem
        Me.mnuRemoveAll = New System.Windows.Forms.MenuItem
        Me.mnuRemoveSingle = New System.Windows.Forms.MenuItem
        Me.mnuRemoveIgnore = New System.Windows.Forms.MenuItem
        Me.mnuCommBar4 = New System.Windows.Forms.MenuItem
        Me.mnuSendMonitor = New System.Windows.Forms.MenuItem
        Me.mnuCommBar5 = New System.Windows.Forms.MenuItem
        Me.mnuFirmware = New System.Windows.Forms.MenuItem
        Me.mnuProgramming = New System.Windows.Forms.MenuItem
        Me.mnuAssignIP = New System.Windows.Forms.MenuItem
        Me.mnuAssignNames = New System.Windows.Forms.MenuItem
        Me.mnuAssignDialCodes = New System.Windows.Forms.MenuItem
        Me.mnuSystem = New System.Windows.Forms.MenuItem
        Me.mnuDialCodeLength = New System.Windows.Forms.MenuItem
        Me.mnuNetworkSettings = New System.Windows.Forms.MenuItem
        Me.mnuSystemBar1 = New System.Windows.Forms.MenuItem
        Me.mnuStaticCache = New System.Windows.Forms.MenuItem
        Me.mnuGroupCache = New System.Windows.Forms.MenuItem
        Me.mnuGroupMember = New System.Windows.Forms.MenuItem
        Me.mnuCIDRinging = New System.Windows.Forms.MenuItem
        Me.mnuCodeTranslation = New System.Windows.Forms.MenuItem
        Me.mnuRelayGroups = New System.Windows.Forms.MenuItem
        Me.mnuConflicts = New System.Windows.Forms.MenuItem
        Me.mnuAllConflicts = New System.Windows.Forms.MenuItem
        Me.mnuDialCodeLengthConflicts = New System.Windows.Forms.MenuItem
        Me.mnuDialCodeConflicts = New System.Windows.Forms.MenuItem
        Me.mnuIPConflicts = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.tbToolbar = New System.Windows.Forms.ToolBar
        Me.tbButtonNetworks = New System.Windows.Forms.ToolBarButton
        Me.tbSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.tbButtonScan = New System.Windows.Forms.ToolBarButton
        Me.tbButtonUpdate = New System.Windows.Forms.ToolBarButton
        Me.tbButtonReset = New System.Windows.Forms.ToolBarButton
        Me.tbButtonAssignIP = New System.Windows.Forms.ToolBarButton
        Me.tbSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.tbButtonStaticCache = New System.Windows.Forms.ToolBarButton
        Me.tbButtonGroupCache = New System.Windows.Forms.ToolBarButton
        Me.tbButtonGroupMember = New System.Windows.Forms.ToolBarButton
        Me.tbButtonCID = New System.Windows.Forms.ToolBarButton
        Me.tbButtonCodeTrans = New System.Windows.Forms.ToolBarButton
        Me.tbButtonRelayGroups = New System.Windows.Forms.ToolBarButton
        Me.tbSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.tbButtonConflicts = New System.Windows.Forms.ToolBarButton
        Me.ToolbarImages = New System.Windows.Forms.ImageList(Me.components)
        Me.sbStatusBar = New System.Windows.Forms.StatusBar
        Me.sbPanelMain = New System.Windows.Forms.StatusBarPanel
        Me.sbPanelMsg = New System.Windows.Forms.StatusBarPanel
        Me.treeHW = New System.Windows.Forms.TreeView
        Me.NodeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.BoxContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuBoxContextScan = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextReset = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextUpdate = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextBar1 = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextAssignIP = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextBar2 = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextRemove = New System.Windows.Forms.MenuItem
        Me.mnuBoxContextRemoveIgnore = New System.Windows.Forms.MenuItem
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.PanelWork = New System.Windows.Forms.Panel
        Me.MainTabControl = New NortavioTabControlEx.NortavioTabControlEx
        Me.TabSummary = New System.Windows.Forms.TabPage
        Me.TabProperties = New System.Windows.Forms.TabPage
        Me.TabNetwork = New System.Windows.Forms.TabPage
        Me.TabChannels = New System.Windows.Forms.TabPage
        Me.TabInputs = New System.Windows.Forms.TabPage
        Me.TabRelays = New System.Windows.Forms.TabPage
        Me.TabGroups = New System.Windows.Forms.TabPage
        Me.listHW = New System.Windows.Forms.ListView
        Me.SFD1 = New System.Windows.Forms.SaveFileDialog
        Me.TimerStartup = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbPanelMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbPanelMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWork.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuCommunications, Me.mnuProgramming, Me.mnuSystem, Me.mnuConflicts, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNetworks, Me.mnuLegend, Me.mnuFileBar1, Me.mnuSnapshotMode, Me.mnuSaveSnapshot, Me.mnuLoadSnapshot, Me.mnuAddSampleDevices, Me.mnuFileBar2, Me.mnuStartup, Me.mnuFileBar3, Me.mnuIgnoreList, Me.mnuFileBar4, Me.mnuClearFileCache, Me.mnuFileBar5, Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuNetworks
        '
        Me.mnuNetworks.Index = 0
        Me.mnuNetworks.Text = "&Networks..."
        '
        'mnuLegend
        '
        Me.mnuLegend.Index = 1
        Me.mnuLegend.Text = "Le&gend..."
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Index = 2
        Me.mnuFileBar1.Text = "-"
        '
        'mnuSnapshotMode
        '
        Me.mnuSnapshotMode.Index = 3
        Me.mnuSnapshotMode.Text = "Enter Snapshot &Mode"
        '
        'mnuSaveSnapshot
        '
        Me.mnuSaveSnapshot.Index = 4
        Me.mnuSaveSnapshot.Text = "&Save Snapshot..."
        '
        'mnuLoadSnapshot
        '
        Me.mnuLoadSnapshot.Index = 5
        Me.mnuLoadSnapshot.Text = "&Load Snapshot..."
        '
        'mnuAddSampleDevices
        '
        Me.mnuAddSampleDevices.Index = 6
        Me.mnuAddSampleDevices.Text = "&Add Sample Devices..."
        '
        'mnuFileBar2
        '
        Me.mnuFileBar2.Index = 7
        Me.mnuFileBar2.Text = "-"
        '
        'mnuStartup
        '
        Me.mnuStartup.Index = 8
        Me.mnuStartup.Text = "&View Startup Screen"
        '
        'mnuFileBar3
        '
        Me.mnuFileBar3.Index = 9
        Me.mnuFileBar3.Text = "-"
        '
        'mnuIgnoreList
        '
        Me.mnuIgnoreList.Index = 10
        Me.mnuIgnoreList.Text = "&Ignore List..."
        '
        'mnuFileBar4
        '
        Me.mnuFileBar4.Index = 11
        Me.mnuFileBar4.Text = "-"
        '
        'mnuClearFileCache
        '
        Me.mnuClearFileCache.Index = 12
        Me.mnuClearFileCache.Text = "&Clear File Cache"
        '
        'mnuFileBar5
        '
        Me.mnuFileBar5.Index = 13
        Me.mnuFileBar5.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 14
        Me.mnuExit.Text = "E&xit"
        '
        'mnuCommunications
        '
        Me.mnuCommunications.Index = 1
        Me.mnuCommunications.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuScanAll, Me.mnuScanSingle, Me.mnuScanMissing, Me.mnuCommBar1, Me.mnuUpdateChanged, Me.mnuUpdateSingle, Me.mnuCommBar2, Me.mnuResetAll, Me.mnuResetSingle, Me.mnuResetUpdated, Me.mnuCommBar3, Me.mnuRemoveAll, Me.mnuRemoveSingle, Me.mnuRemoveIgnore, Me.mnuCommBar4, Me.mnuSendMonitor, Me.mnuCommBar5, Me.mnuFirmware})
        Me.mnuCommunications.Text = "&Communications"
        '
        'mnuScanAll
        '
        Me.mnuScanAll.Index = 0
        Me.mnuScanAll.Text = "&Scan All Devices"
        '
        'mnuScanSingle
        '
        Me.mnuScanSingle.Index = 1
        Me.mnuScanSingle.Text = "S&can Single Device"
        '
        'mnuScanMissing
        '
        Me.mnuScanMissing.Index = 2
        Me.mnuScanMissing.Text = "Scan &Missing Devices"
        '
        'mnuCommBar1
        '
        Me.mnuCommBar1.Index = 3
        Me.mnuCommBar1.Text = "-"
        '
        'mnuUpdateChanged
        '
        Me.mnuUpdateChanged.Index = 4
        Me.mnuUpdateChanged.Text = "&Update Changed Devices"
        '
        'mnuUpdateSingle
        '
        Me.mnuUpdateSingle.Index = 5
        Me.mnuUpdateSingle.Text = "U&pdate Single Device"
        '
        'mnuCommBar2
        '
        Me.mnuCommBar2.Index = 6
        Me.mnuCommBar2.Text = "-"
        '
        'mnuResetAll
        '
        Me.mnuResetAll.Index = 7
        Me.mnuResetAll.Text = "Reset &All Devices"
        '
        'mnuResetSingle
        '
        Me.mnuResetSingle.Index = 8
        Me.mnuResetSingle.Text = "Reset Single &Device"
        '
        'mnuResetUpdated
        '
        Me.mnuResetUpdated.Index = 9
        Me.mnuResetUpdated.Text = "&Reset Updated Devices"
        '
        'mnuCommBar3
        '
        Me.mnuCommBar3.Index = 10
        Me.mnuCommBar3.Text = "-"
        '
        'mnuRemoveAll
        '
        Me.mnuRemoveAll.Index = 11
        Me.mnuRemoveAll.Text = "Remo&ve All Devices"
        '
        'mnuRemoveSingle
        '
        Me.mnuRemoveSingle.Index = 12
        Me.mnuRemoveSingle.Text = "Rem&ove Single Device"
        '
        'mnuRemoveIgnore
        '
        Me.mnuRemoveIgnore.Index = 13
        Me.mnuRemoveIgnore.Text = "Remove And &Ignore"
        '
        'mnuCommBar4
        '
        Me.mnuCommBar4.Index = 14
        Me.mnuCommBar4.Text = "-"
        '
        'mnuSendMonitor
        '
        Me.mnuSendMonitor.Index = 15
        Me.mnuSendMonitor.Text = "Se&nd Monitor Data..."
        '
        'mnuCommBar5
        '
        Me.mnuCommBar5.Index = 16
        Me.mnuCommBar5.Text = "-"
        '
        'mnuFirmware
        '
        Me.mnuFirmware.Index = 17
        Me.mnuFirmware.Text = "Program &Firmware..."
        '
        'mnuProgramming
        '
        Me.mnuProgramming.Index = 2
        Me.mnuProgramming.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAssignIP, Me.mnuAssignNames, Me.mnuAssignDialCodes})
        Me.mnuProgramming.Text = "&Programming"
        '
        'mnuAssignIP
        '
        Me.mnuAssignIP.Index = 0
        Me.mnuAssignIP.Text = "Assign IP &Addresses..."
        '
        'mnuAssignNames
        '
        Me.mnuAssignNames.Index = 1
        Me.mnuAssignNames.Text = "Assign Device &Names..."
        '
        'mnuAssignDialCodes
        '
        Me.mnuAssignDialCodes.Index = 2
        Me.mnuAssignDialCodes.Text = "Assign &Dial Codes..."
        '
        'mnuSystem
        '
        Me.mnuSystem.Index = 3
        Me.mnuSystem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDialCodeLength, Me.mnuNetworkSettings, Me.mnuSystemBar1, Me.mnuStaticCache, Me.mnuGroupCache, Me.mnuGroupMember, Me.mnuCIDRinging, Me.mnuCodeTranslation, Me.mnuRelayGroups})
        Me.mnuSystem.Text = "&System"
        '
        'mnuDialCodeLength
        '
        Me.mnuDialCodeLength.Index = 0
        Me.mnuDialCodeLength.Text = "&Dial Code Length..."
        '
        'mnuNetworkSettings
        '
        Me.mnuNetworkSettings.Index = 1
        Me.mnuNetworkSettings.Text = "&Network Settings..."
        '
        'mnuSystemBar1
        '
        Me.mnuSystemBar1.Index = 2
        Me.mnuSystemBar1.Text = "-"
        '
        'mnuStaticCache
        '
        Me.mnuStaticCache.Index = 3
        Me.mnuStaticCache.Text = "&Phone Book..."
        '
        'mnuGroupCache
        '
        Me.mnuGroupCache.Index = 4
        Me.mnuGroupCache.Text = "&Audio Groups..."
        '
        'mnuGroupMember
        '
        Me.mnuGroupMember.Index = 5
        Me.mnuGroupMember.Text = "Audio Group &Membership..."
        '
        'mnuCIDRinging
        '
        Me.mnuCIDRinging.Index = 6
        Me.mnuCIDRinging.Text = "&CID Ringing..."
        '
        'mnuCodeTranslation
        '
        Me.mnuCodeTranslation.Index = 7
        Me.mnuCodeTranslation.Text = "Code &Translation..."
        '
        'mnuRelayGroups
        '
        Me.mnuRelayGroups.Index = 8
        Me.mnuRelayGroups.Text = "&Relay Groups..."
        '
        'mnuConflicts
        '
        Me.mnuConflicts.Index = 4
        Me.mnuConflicts.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAllConflicts, Me.mnuDialCodeLengthConflicts, Me.mnuDialCodeConflicts, Me.mnuIPConflicts})
        Me.mnuConflicts.Text = "Co&nflicts"
        '
        'mnuAllConflicts
        '
        Me.mnuAllConflicts.Index = 0
        Me.mnuAllConflicts.Text = "View &All Conflicts..."
        '
        'mnuDialCodeLengthConflicts
        '
        Me.mnuDialCodeLengthConflicts.Index = 1
        Me.mnuDialCodeLengthConflicts.Text = "Dial Code &Lengths..."
        '
        'mnuDialCodeConflicts
        '
        Me.mnuDialCodeConflicts.Index = 2
        Me.mnuDialCodeConflicts.Text = "&Dial Code Conflicts..."
        '
        'mnuIPConflicts
        '
        Me.mnuIPConflicts.Index = 3
        Me.mnuIPConflicts.Text = "&IP Address Conflicts..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 5
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 0
        Me.mnuAbout.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuAbout.Text = "&About..."
        '
        'tbToolbar
        '
        Me.tbToolbar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbToolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbButtonNetworks, Me.tbSeparator1, Me.tbButtonScan, Me.tbButtonUpdate, Me.tbButtonReset, Me.tbButtonAssignIP, Me.tbSeparator2, Me.tbButtonStaticCache, Me.tbButtonGroupCache, Me.tbButtonGroupMember, Me.tbButtonCID, Me.tbButtonCodeTrans, Me.tbButtonRelayGroups, Me.tbSeparator3, Me.tbButtonConflicts})
        Me.tbToolbar.DropDownArrows = True
        Me.tbToolbar.ImageList = Me.ToolbarImages
        Me.tbToolbar.Location = New System.Drawing.Point(0, 0)
        Me.tbToolbar.Name = "tbToolbar"
        Me.tbToolbar.ShowToolTips = True
        Me.tbToolbar.Size = New System.Drawing.Size(720, 44)
        Me.tbToolbar.TabIndex = 0
        '
        'tbButtonNetworks
        '
        Me.tbButtonNetworks.ImageIndex = 0
        Me.tbButtonNetworks.Tag = "Networks"
        Me.tbButtonNetworks.ToolTipText = "Networks"
        '
        'tbSeparator1
        '
        Me.tbSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbSeparator1.Tag = "Separator1"
        '
        'tbButtonScan
        '
        Me.tbButtonScan.ImageIndex = 1
        Me.tbButtonScan.Tag = "Scan"
        Me.tbButtonScan.ToolTipText = "Scan All Devices"
        '
        'tbButtonUpdate
        '
        Me.tbButtonUpdate.ImageIndex = 2
        Me.tbButtonUpdate.Tag = "Update"
        Me.tbButtonUpdate.ToolTipText = "Update Changed Devices"
        '
        'tbButtonReset
        '
        Me.tbButtonReset.ImageIndex = 3
        Me.tbButtonReset.Tag = "Reset"
        Me.tbButtonReset.ToolTipText = "Reset Updated Devices"
        '
        'tbButtonAssignIP
        '
        Me.tbButtonAssignIP.ImageIndex = 4
        Me.tbButtonAssignIP.Tag = "AssignIP"
        Me.tbButtonAssignIP.ToolTipText = "Assign IP Addresses"
        '
        'tbSeparator2
        '
        Me.tbSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbSeparator2.Tag = "Separator2"
        '
        'tbButtonStaticCache
        '
        Me.tbButtonStaticCache.ImageIndex = 5
        Me.tbButtonStaticCache.Tag = "StaticCache"
        Me.tbButtonStaticCache.ToolTipText = "Phone Book"
        '
        'tbButtonGroupCache
        '
        Me.tbButtonGroupCache.ImageIndex = 6
        Me.tbButtonGroupCache.Tag = "GroupCache"
        Me.tbButtonGroupCache.ToolTipText = "Audio Groups"
        '
        'tbButtonGroupMember
        '
        Me.tbButtonGroupMember.ImageIndex = 7
        Me.tbButtonGroupMember.Tag = "GroupMember"
        Me.tbButtonGroupMember.ToolTipText = "Audio Group Membership"
        '
        'tbButtonCID
        '
        Me.tbButtonCID.ImageIndex = 8
        Me.tbButtonCID.Tag = "CIDRinging"
        Me.tbButtonCID.ToolTipText = "CID Ringing"
        '
        'tbButtonCodeTrans
        '
        Me.tbButtonCodeTrans.ImageIndex = 9
        Me.tbButtonCodeTrans.Tag = "CodeTrans"
        Me.tbButtonCodeTrans.ToolTipText = "Code Translation"
        '
        'tbButtonRelayGroups
        '
        Me.tbButtonRelayGroups.ImageIndex = 10
        Me.tbButtonRelayGroups.Tag = "RelayGroups"
        Me.tbButtonRelayGroups.ToolTipText = "Relay Groups"
        '
        'tbSeparator3
        '
        Me.tbSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbSeparator3.Tag = "Separator3"
        '
        'tbButtonConflicts
        '
        Me.tbButtonConflicts.ImageIndex = 11
        Me.tbButtonConflicts.Tag = "Conflicts"
        Me.tbButtonConflicts.ToolTipText = "View All Conflicts"
        '
        'ToolbarImages
        '
        Me.ToolbarImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.ToolbarImages.ImageStream = CType(resources.GetObject("ToolbarImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'sbStatusBar
        '
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 433)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbPanelMain, Me.sbPanelMsg})
        Me.sbStatusBar.ShowPanels = True
        Me.sbStatusBar.Size = New System.Drawing.Size(720, 24)
        Me.sbStatusBar.TabIndex = 1
        '
        'sbPanelMain
        '
        Me.sbPanelMain.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbPanelMain.Width = 504
        '
        'sbPanelMsg
        '
        Me.sbPanelMsg.Width = 200
        '
        'treeHW
        '
        Me.treeHW.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeHW.HideSelection = False
        Me.treeHW.ImageList = Me.NodeImages
        Me.treeHW.Indent = 28
        Me.treeHW.ItemHeight = 18
        Me.treeHW.Location = New System.Drawing.Point(0, 44)
        Me.treeHW.Name = "treeHW"
        Me.treeHW.Size = New System.Drawing.Size(264, 389)
        Me.treeHW.Sorted = True
        Me.treeHW.TabIndex = 2
        '
        'NodeImages
        '
        Me.NodeImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.NodeImages.ImageStream = CType(resources.GetObject("NodeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.NodeImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'BoxContextMenu
        '
        Me.BoxContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBoxContextScan, Me.mnuBoxContextReset, Me.mnuBoxContextUpdate, Me.mnuBoxContextBar1, Me.mnuBoxContextAssignIP, Me.mnuBoxContextBar2, Me.mnuBoxContextRemove, Me.mnuBoxContextRemoveIgnore})
        '
        'mnuBoxContextScan
        '
        Me.mnuBoxContextScan.Index = 0
        Me.mnuBoxContextScan.Text = "&Scan Device"
        '
        'mnuBoxContextReset
        '
        Me.mnuBoxContextReset.Index = 1
        Me.mnuBoxContextReset.Text = "&Reset Device"
        '
        'mnuBoxContextUpdate
        '
        Me.mnuBoxContextUpdate.Index = 2
        Me.mnuBoxContextUpdate.Text = "&Update Device"
        '
        'mnuBoxContextBar1
        '
        Me.mnuBoxContextBar1.Index = 3
        Me.mnuBoxContextBar1.Text = "-"
        '
        'mnuBoxContextAssignIP
        '
        Me.mnuBoxContextAssignIP.Index = 4
        Me.mnuBoxContextAssignIP.Text = "&Assign IP Address..."
        '
        'mnuBoxContextBar2
        '
        Me.mnuBoxContextBar2.Index = 5
        Me.mnuBoxContextBar2.Text = "-"
        '
        'mnuBoxContextRemove
        '
        Me.mnuBoxContextRemove.Index = 6
        Me.mnuBoxContextRemove.Text = "Re&move Device"
        '
        'mnuBoxContextRemoveIgnore
        '
        Me.mnuBoxContextRemoveIgnore.Index = 7
        Me.mnuBoxContextRemoveIgnore.Text = "Remove And &Ignore"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(264, 44)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 389)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'PanelWork
        '
        Me.PanelWork.BackColor = System.Drawing.SystemColors.Window
        Me.PanelWork.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelWork.Controls.Add(Me.MainTabControl)
        Me.PanelWork.Controls.Add(Me.listHW)
        Me.PanelWork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelWork.DockPadding.All = 2
        Me.PanelWork.Location = New System.Drawing.Point(267, 44)
        Me.PanelWork.Name = "PanelWork"
        Me.PanelWork.Size = New System.Drawing.Size(453, 389)
        Me.PanelWork.TabIndex = 4
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.TabSummary)
        Me.MainTabControl.Controls.Add(Me.TabProperties)
        Me.MainTabControl.Controls.Add(Me.TabNetwork)
        Me.MainTabControl.Controls.Add(Me.TabChannels)
        Me.MainTabControl.Controls.Add(Me.TabInputs)
        Me.MainTabControl.Controls.Add(Me.TabRelays)
        Me.MainTabControl.Controls.Add(Me.TabGroups)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(2, 2)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(445, 381)
        Me.MainTabControl.TabIndex = 1
        Me.MainTabControl.Visible = False
        '
        'TabSummary
        '
        Me.TabSummary.AutoScroll = True
        Me.TabSummary.BackColor = System.Drawing.SystemColors.Control
        Me.TabSummary.Location = New System.Drawing.Point(4, 22)
        Me.TabSummary.Name = "TabSummary"
        Me.TabSummary.Size = New System.Drawing.Size(437, 355)
        Me.TabSummary.TabIndex = 0
        Me.TabSummary.Text = "Summary"
        '
        'TabProperties
        '
        Me.TabProperties.AutoScroll = True
        Me.TabProperties.Location = New System.Drawing.Point(4, 22)
        Me.TabProperties.Name = "TabProperties"
        Me.TabProperties.Size = New System.Drawing.Size(437, 355)
        Me.TabProperties.TabIndex = 6
        Me.TabProperties.Text = "Properties"
        '
        'TabNetwork
        '
        Me.TabNetwork.AutoScroll = True
        Me.TabNetwork.Location = New System.Drawing.Point(4, 22)
        Me.TabNetwork.Name = "TabNetwork"
        Me.TabNetwork.Size = New System.Drawing.Size(437, 355)
        Me.TabNetwork.TabIndex = 4
        Me.TabNetwork.Text = "Network"
        '
        'TabChannels
        '
        Me.TabChannels.AutoScroll = True
        Me.TabChannels.BackColor = System.Drawing.SystemColors.Control
        Me.TabChannels.Location = New System.Drawing.Point(4, 22)
        Me.TabChannels.Name = "TabChannels"
        Me.TabChannels.Size = New System.Drawing.Size(437, 355)
        Me.TabChannels.TabIndex = 1
        Me.TabChannels.Text = "Channels"
        '
        'TabInputs
        '
        Me.TabInputs.AutoScroll = True
        Me.TabInputs.Location = New System.Drawing.Point(4, 22)
        Me.TabInputs.Name = "TabInputs"
        Me.TabInputs.Size = New System.Drawing.Size(437, 355)
        Me.TabInputs.TabIndex = 2
        Me.TabInputs.Text = "Inputs"
        '
        'TabRelays
        '
        Me.TabRelays.AutoScroll = True
        Me.TabRelays.Location = New System.Drawing.Point(4, 22)
        Me.TabRelays.Name = "TabRelays"
        Me.TabRelays.Size = New System.Drawing.Size(437, 355)
        Me.TabRelays.TabIndex = 3
        Me.TabRelays.Text = "Relays"
        '
        'TabGroups
        '
        Me.TabGroups.AutoScroll = True
        Me.TabGroups.Location = New System.Drawing.Point(4, 22)
        Me.TabGroups.Name = "TabGroups"
        Me.TabGroups.Size = New System.Drawing.Size(437, 355)
        Me.TabGroups.TabIndex = 5
        Me.TabGroups.Text = "Group Membership"
        '
        'listHW
        '
        Me.listHW.BackColor = System.Drawing.SystemColors.Window
        Me.listHW.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listHW.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listHW.LargeImageList = Me.NodeImages
        Me.listHW.Location = New System.Drawing.Point(2, 2)
        Me.listHW.MultiSelect = False
        Me.listHW.Name = "listHW"
        Me.listHW.Size = New System.Drawing.Size(445, 381)
        Me.listHW.SmallImageList = Me.NodeImages
        Me.listHW.TabIndex = 0
        Me.listHW.View = System.Windows.Forms.View.List
        Me.listHW.Visible = False
        '
        'frmMaine
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 457)
        Me.Controls.Add(Me.PanelWork)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.treeHW)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Controls.Add(Me.tbToolbar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMaine"
        Me.Text = "VIP-102 IP Solutions Setup Tool"
        CType(Me.sbPanelMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbPanelMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWork.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
