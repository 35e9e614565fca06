' Edits the network and syslog settings of one device, identified by MacNum, and keeps the main
' form told whether there are unsaved changes. On load, LoadData reads the device type, picks the
' syslog layout and fills the controls from the database, then marks the form unchanged. User
' edits raise handlers that call SetChangedState(True), while IgnoreClicks stops code-driven
' control changes from counting as edits. SaveData runs VerifyData, then writes the network
' record, the syslog record for Use848Values devices, and the update-required flag in one
' transaction, and then refreshes the cached static IP data for the device's channels. The
' Advanced and Copy buttons save first and open their dialogs only when the save succeeds.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmNetworkBox
	Inherits System.Windows.Forms.Form

	'=========================================================================
	'
	' Network Box Form
	'
	' This form is used in the context of configuring settings for a specific
	' device. The passed data tells what device address will be configured.
	'
	'=========================================================================
	Private m_MacNum As String ' MAC of associated device
	''' <summary>
	''' Set by LoadData from the database and used to index DEVINFO, which decides which syslog
	''' controls and records apply.
	''' </summary>
	Private m_DevType As Integer ' Type of associated device
	Private m_StaticIP As String
	''' <summary>
	''' Changed only through SetChangedState. When it is False, SaveData touches nothing and reports
	''' success.
	''' </summary>
	Private InfoChanged As Boolean
	''' <summary>
	''' True while code sets controls, so that change handlers still update enabled states but do
	''' not mark the form as edited.
	''' </summary>
	Private IgnoreClicks As Boolean
	'
	Public Sub New()
		MyBase.New()

		' Designer property assignments can raise CheckedChanged and TextChanged, which would
		' otherwise call SetChangedState before the form is loaded.
		IgnoreClicks = True
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call
		IgnoreClicks = False
	End Sub

	Private Sub frmNetworkBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Try
			IgnoreClicks = True
			' Initialize
			SetChangedState(False)
			m_StaticIP = ""
			' Cleared before LoadData reads the real type, so DEVINFO is never indexed with a
			' stale value.
			m_DevType = 0
			' Calling the checkbox handlers directly brings the dependent fields' enabled state in
			' line with the initial checkbox values. This matters because a later assignment of
			' the same value raises no event.
			chkDHCP_CheckedChanged(chkDHCP, New System.EventArgs())
			chkSysLogD_CheckedChanged(chkSysLogD, New System.EventArgs())
			chkSendUnicast_CheckedChanged(chkSendUnicast, New System.EventArgs())
			chkSendMulticast_CheckedChanged(chkSendMulticast, New System.EventArgs())
			LoadData()
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		Finally
			IgnoreClicks = False
		End Try
	End Sub

	Public Property MacNum() As String
		Get
			MacNum = m_MacNum
		End Get
		Set(ByVal Value As String)
			m_MacNum = Value
		End Set
	End Property

	Private Sub cmdAdvanced_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdvanced.Click

		Dim MsgString As String
		Dim AdvNetwork As frmAdvNetwork
		Dim SaveSuccess As Boolean
		Dim MsgShown As Boolean

		Try
			' Pending edits are stored first so the dialog works from saved data. If nothing
			' changed, SaveData succeeds without touching the database.
			SaveSuccess = SaveData(MsgShown)
			If Not SaveSuccess Then
				' MsgShown is True when VerifyData already showed the reason, which avoids a
				' second message box.
				If Not MsgShown Then
					MsgString = "Modified network settings could not be saved at this time."
					MsgBox(MsgString, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Data Error")
				End If
				Exit Sub
			End If
			' Opened modally and disposed right after, so each click gets a fresh dialog bound to
			' this device.
			AdvNetwork = New frmAdvNetwork
			AdvNetwork.MacNum = m_MacNum
			AdvNetwork.ShowDialog()
			AdvNetwork.Dispose()
			AdvNetwork = Nothing
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try

	End Sub
	'
	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

		' Reset any changes by loading previous data
		Try
			' Rereading the database overwrites the edits, and the Finally block of LoadData
			' clears the changed state, which also disables Cancel again.
			LoadData()
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try

	End Sub
	'
	Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCopy.Click
		Dim CopySettings As frmCopySettings
		Dim MsgString As String
		Dim SaveSuccess As Boolean
		Dim MsgShown As Boolean
		Try
			SaveSuccess = SaveData(MsgShown)
			If Not SaveSuccess Then
				If Not MsgShown Then
					MsgString = "Modified network settings could not be saved at this time."
					MsgBox(MsgString, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Data Error")
				End If
				Exit Sub
			End If

			' Same save-first rule as Advanced. The copy dialog reads the stored network settings
			' of this device.
			CopySettings = New frmCopySettings
			CopySettings.CopyType = frmCopySettings.CopyTypes.CopyNetwork
			CopySettings.MacNum = m_MacNum
			CopySettings.ShowDialog()
			CopySettings.Dispose()
			CopySettings = Nothing
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
	End Sub

	Private Sub chkDHCP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDHCP.CheckedChanged

		Dim Enable As Boolean

		Try
			' The checkbox handlers all follow this pattern: flag an edit only for user actions,
			' then enable or disable the dependent label and text fields whatever the source of
			' the change.
			If Not IgnoreClicks Then
				SetChangedState(True)
			End If
			' Static IP section is enabled when DHCP is not selected
			Enable = Not chkDHCP.Checked
			lblIPAddr.Enabled = Enable
			lblNetMask.Enabled = Enable
			lblGateway.Enabled = Enable
			txtIPAddr.Enabled = Enable
			txtNetMask.Enabled = Enable
			txtGateway.Enabled = Enable
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
	End Sub

	Private Sub chkSendMulticast_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSendMulticast.CheckedChanged

		Try
			If Not IgnoreClicks Then
				SetChangedState(True)
			End If
			' Items enabled with checkbox
			Dim Checked_Renamed As Boolean = chkSendMulticast.Checked
			lblMulticastIP.Enabled = Checked_Renamed
			txtMulticastIP.Enabled = Checked_Renamed
			lblMulticastPort.Enabled = Checked_Renamed
			txtMulticastPort.Enabled = Checked_Renamed
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
		'
	End Sub
	'
	Private Sub chkSendUnicast_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSendUnicast.CheckedChanged

		Try
			If Not IgnoreClicks Then
				SetChangedState(True)
			End If
			' Items enabled with checkbox
			Dim Checked_Renamed As Boolean = chkSendUnicast.Checked
			lblUnicastIP.Enabled = Checked_Renamed
			txtUnicastIP.Enabled = Checked_Renamed
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
		'
	End Sub
	'
	Private Sub chkSysLogD_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSysLogD.CheckedChanged

		Try
			If Not IgnoreClicks Then
				SetChangedState(True)
			End If
			' Items enabled with checkbox
			Dim Checked_Renamed As Boolean = chkSysLogD.Checked
			lblSysLogDIP.Enabled = Checked_Renamed
			txtSysLogDIP.Enabled = Checked_Renamed
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
	End Sub
	'
	Private Sub Settings_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtGateway.GotFocus, txtNetMask.GotFocus

		Dim IP As String
		Dim Mask As String
		Dim Gateway As String

		' Auto-fills the mask and gateway when either box gets focus, but only if both are empty,
		' DHCP is off and the IP is valid. Fetched values are used only when both are non-empty
		' and the gateway falls in the IP's subnet under that mask.
		Try
			' If the gateway and mask are missing but the IP address
			' is valid, try to fetch the gateway info based on the IP
			If (Trim(txtNetMask.Text).Length = 0) And (Trim(txtGateway.Text).Length = 0) Then
				If Not chkDHCP.Checked Then
					IP = Trim(txtIPAddr.Text)
					If ValidIP(IP, False) Then
						IP = FixIP(IP)
						If dbAccess.GetSubnetSettingsForIP(IP, Mask, Gateway) Then
							If (Mask.Length > 0) And (Gateway.Length > 0) Then
								If IsSameSubnet(IP, Gateway, Mask) Then
									' IgnoreClicks is False here, so these assignments raise
									' FieldChanged and mark the form as edited.
									txtNetMask.Text = Mask
									txtGateway.Text = Gateway
								End If
							End If
						End If
					End If
				End If
			End If
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
	End Sub
	'
	Private Sub FieldChanged(ByVal eventSender As Object, ByVal e As EventArgs) Handles txtUnicastIP.TextChanged, txtTTL.TextChanged, txtSysLogDIP.TextChanged, txtNetMask.TextChanged, txtMulticastPort.TextChanged, txtMulticastIP.TextChanged, txtIPAddr.TextChanged, txtGateway.TextChanged, chkSendTerminal.CheckedChanged

		' Text and checkbox fields that enable no other controls share this handler, which only
		' flags an edit.
		Try
			If Not IgnoreClicks Then
				SetChangedState(True)
			End If
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
		End Try
		'
	End Sub


	Private Sub TextBoxKeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTTL.KeyPress

		Try

			Dim KeyAscii As Integer
			KeyAscii = Asc(e.KeyChar)
			' A zero KeyAscii after this call marks the key as rejected. Handled then keeps it out
			' of the TTL box, and any exception also discards the key.
			Call Allow_Digits_Only(KeyAscii)
			If KeyAscii = 0 Then
				e.Handled = True
			End If
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
			e.Handled = True
		End Try
	End Sub
	'
	Public Function LoadData() As Boolean

		' Success stays False unless a full set of records was read. For older devices that means
		' the network record; for Use848Values devices it means both the network and syslog
		' records.
		Dim Success As Boolean
		Dim AnyData As Boolean
		Dim Network As DataItems.dbNetwork
		Dim Syslog As DataItems.dbSyslog

		Try
			Success = False
			IgnoreClicks = True
			AnyData = False
			' The type must be read before anything else, because the panel layout and the records
			' loaded below depend on it.
			m_DevType = dbAccess.GetDeviceType(m_MacNum)
			' Set new device formatting if dealing with that type of device
			If DEVINFO(m_DevType).Use848Values Then
				PanelSyslogExt.Visible = True
				PanelSyslogNorm.Visible = False
				cmdAdvanced.Visible = True
			Else
				PanelSyslogExt.Visible = False
				PanelSyslogNorm.Visible = True
				cmdAdvanced.Visible = False
			End If
			' Clear out old data fields
			m_StaticIP = ""
			' Fields are cleared first so that a failed or partial read never leaves another
			' device's values on screen.
			txtIPAddr.Text = ""
			txtNetMask.Text = ""
			txtGateway.Text = ""
			txtSysLogDIP.Text = ""
			txtUnicastIP.Text = ""
			txtMulticastIP.Text = ""
			txtMulticastPort.Text = ""
			txtTTL.Text = ""
			' These resets can raise the checkbox handlers, which update the enabled states while
			' IgnoreClicks keeps the form unchanged.
			chkDHCP.Checked = False
			chkSysLogD.Checked = False
			chkSendUnicast.Checked = False
			chkSendMulticast.Checked = False
			chkSendTerminal.Checked = False
			' Load Network Box form data
			If m_MacNum = "" Then
				' No device selected: the blank form counts as a successful load.
				Success = True
			Else
				If dbAccess.GetNetworkData(Network, m_MacNum) Then
					AnyData = True
					If Network.EditDHCP Then
						chkDHCP.Checked = True
						m_StaticIP = "0.0.0.0"
					Else
						chkDHCP.Checked = False
						m_StaticIP = Network.EditIP
						If Network.EditIP <> "0.0.0.0" Then txtIPAddr.Text = Network.EditIP
						If Network.NetMask <> "0.0.0.0" Then txtNetMask.Text = Network.NetMask
						If Network.Gateway <> "0.0.0.0" Then txtGateway.Text = Network.Gateway
					End If
					' Syslog daemon data on older devices only
					If Not DEVINFO(m_DevType).Use848Values Then
						' For older devices, Success is set here once the network record is read.
						If Network.SysLogD Then
							chkSysLogD.Checked = True
							If Network.SysLogDIP <> "0.0.0.0" Then txtSysLogDIP.Text = Network.SysLogDIP
						Else
							chkSysLogD.Checked = False
						End If
						Success = True
					End If
				End If
				' For new device, load the syslog data here
				If DEVINFO(m_DevType).Use848Values Then
					' For Use848Values devices, success needs both reads. For example, if the
					' network read worked but this read fails, LoadData returns False.
					If dbAccess.GetSyslog(Syslog, m_MacNum) Then
						chkSendUnicast.Checked = Syslog.UnicastCtl
						chkSendMulticast.Checked = Syslog.MulticastCtl
						chkSendTerminal.Checked = Syslog.TerminalCtl
						txtUnicastIP.Text = IIf(Syslog.UnicastIP = "0.0.0.0", "", Syslog.UnicastIP)
						txtMulticastIP.Text = IIf(Syslog.MulticastIP = "0.0.0.0", "", Syslog.MulticastIP)
						txtMulticastPort.Text = CStr(Syslog.MulticastPort)
						txtTTL.Text = CStr(Syslog.TTL)
						' The port and TTL are shown as numbers, so a stored port of 0 appears as
						' "0" rather than blank.
						If AnyData = True Then Success = True
					End If
				End If
			End If

			LoadData = Success
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
			LoadData = Success
		Finally

			' Runs even on failure, so whatever was loaded counts as unchanged and the main form
			' is told no update is pending.
			SetChangedState(False)
			IgnoreClicks = False
		End Try
	End Function
	'
	Public Function SaveData(ByRef MsgShown As Boolean) As Boolean

		' Returns True when nothing changed or all writes committed. MsgShown tells callers
		' whether VerifyData already explained a failure.
		Dim InTransaction As Boolean
		Dim Success As Boolean
		Dim AnyChanged As Boolean
		Dim Network As DataItems.dbNetwork
		Dim PrevEditIP As String
		Dim IPString As String
		Dim PortString As String
		Dim Syslog As DataItems.dbSyslog
		Dim ValidOK As Boolean

		Try
			Success = False
			ValidOK = True
			MsgShown = False
			InTransaction = False
			' Validation runs only when there are edits, and it shows its own message on failure.
			If Not InfoChanged Then
				Success = True
			ElseIf Not VerifyData(MsgShown) Then
				ValidOK = False
			Else

				Me.Cursor = Cursors.WaitCursor

				If ValidOK Then
					' The existing record is read first, so fields this form does not edit keep
					' their stored values and only the fields below are overwritten.
					If Not dbAccess.GetNetworkData(Network, m_MacNum) Then
						ValidOK = False
					Else
						Network.MacNum = m_MacNum
						' DHCP stores zeros for the address fields, which LoadData later shows as
						' empty boxes.
						If chkDHCP.Checked Then
							Network.EditDHCP = True
							Network.EditIP = "0.0.0.0"
							Network.NetMask = "0.0.0.0"
							Network.Gateway = "0.0.0.0"
						Else
							Network.EditDHCP = False
							Network.EditIP = txtIPAddr.Text
							Network.NetMask = txtNetMask.Text
							Network.Gateway = txtGateway.Text
						End If
						If Not DEVINFO(m_DevType).Use848Values Then
							If chkSysLogD.Checked Then
								Network.SysLogD = True
								Network.SysLogDIP = txtSysLogDIP.Text
							Else
								Network.SysLogD = False
								Network.SysLogDIP = "0.0.0.0"
							End If
						Else
							If Not dbAccess.GetSyslog(Syslog, m_MacNum) Then
								ValidOK = False
							Else
								Syslog.MacNum = m_MacNum
								' VerifyData has already limited the TTL to digits from 1 to 255,
								' so Val cannot yield an out-of-range value here.
								Syslog.TTL = CInt(Val(txtTTL.Text))
								Syslog.TerminalCtl = chkSendTerminal.Checked
								IPString = txtUnicastIP.Text
								If chkSendUnicast.Checked Then
									Syslog.UnicastCtl = True
									Syslog.UnicastIP = IPString
								Else
									Syslog.UnicastCtl = False
									If Len(IPString) = 0 Then
										Syslog.UnicastIP = "0.0.0.0"
									Else
										If ValidIP(IPString, False) Then Syslog.UnicastIP = IPString
									End If
								End If
								IPString = txtMulticastIP.Text
								PortString = txtMulticastPort.Text
								If chkSendMulticast.Checked Then
									Syslog.MulticastCtl = True
									Syslog.MulticastIP = IPString
									Syslog.MulticastPort = CInt(Val(PortString))
								Else
									Syslog.MulticastCtl = False
									If Len(IPString) = 0 Then
										Syslog.MulticastIP = "0.0.0.0"
									Else
										If ValidMulticast(IPString) Then Syslog.MulticastIP = IPString
									End If
									If Len(PortString) = 0 Then
										Syslog.MulticastPort = 0
									Else
										If ValidPort(PortString) Then Syslog.MulticastPort = CInt(Val(PortString))
									End If
								End If
							End If
						End If
					End If
				End If

				If ValidOK Then
					' The network update, the syslog update and the update-required flag either
					' all commit or are all rolled back.
					If Not dbAccess.BeginTransaction Then
						ValidOK = False
					Else
						InTransaction = True
						If ValidOK Then
							If Not dbAccess.UpdateNetworkBoxData(Network) Then ValidOK = False
						End If
						' Update syslog data for new devices
						If ValidOK Then
							If DEVINFO(m_DevType).Use848Values Then
								If Not dbAccess.UpdateSyslog(Syslog) Then ValidOK = False
							End If
						End If
						' Force a device update before any configuration attempt
						If ValidOK Then
							If Not dbAccess.SetBoxUpdateRequired(True, m_MacNum) Then ValidOK = False
						End If

						If Not ValidOK Then
							Call dbAccess.RollbackTransaction()
						Else
							Call dbAccess.CommitTransaction()
							Success = True
							' Update the device status info for this device
							PrevEditIP = m_StaticIP
							' The previous IP is kept so the cache update can replace entries that
							' still use the old address.
							m_StaticIP = Network.EditIP
							frmMaine.DefInstance.SetUpdateRequired(True, m_MacNum)
							' Update the cached info for devices with this IP
							Call SetChangedState(False)
							' Success is already True here, so the result of the cache update does
							' not change what SaveData returns. AnyChanged only decides whether
							' the main display is refreshed.
							Call UpdateCacheFromNetwork(m_StaticIP, PrevEditIP, AnyChanged)
							If AnyChanged Then frmMaine.DefInstance.RefreshDisplay(False, True, True, True)
						End If
					End If
				End If
			End If

			SaveData = Success

		Catch ex As Exception
			' Rolls back only if this call opened the transaction and it is still open, since the
			' exception may come after a commit.
			If InTransaction Then
				If dbAccess.TransactionInProgress Then
					Call dbAccess.RollbackTransaction()
				End If
			End If
			ValidOK = False
			Call ErrorLog.WriteException(ex)
			SaveData = Success
		Finally

			Me.Cursor = Cursors.Default
		End Try
	End Function
	'
	Private Function SetChangedState(ByVal ChangedState As Boolean) As Boolean

		' The same flag drives the main form's update option, the Cancel button and InfoChanged,
		' so the three always change together.
		Try
			frmMaine.DefInstance.SetUpdatePossible(ChangedState)
			cmdCancel.Enabled = ChangedState
			InfoChanged = ChangedState

		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
			SetChangedState = False
		End Try
	End Function
	'
	Private Function UpdateCacheFromNetwork(ByVal StaticIP As String, ByVal OldIP As String, ByRef AnyChanged As Boolean) As Boolean

		' Each channel of this device with a non-empty DialCode gets its static cache entry moved
		' from the old IP to the new one. With zero channels the method returns True and
		' AnyChanged stays False.
		Dim ValidOK As Boolean
		Dim Changed As Boolean
		Dim Channels() As DataItems.dbChannel
		Dim DialCode As String
		Dim ChannelNum As Integer
		Dim I As Integer
		Dim ChannelCount As Integer

		Try
			ValidOK = True
			AnyChanged = False
			' Get the channel data
			If Not dbAccess.GetChannels(Channels, ChannelCount, m_MacNum) Then
				ValidOK = False
			Else
				If ChannelCount > 0 Then
					' Loop through all channels and update corresponding cache info
					For I = 0 To ChannelCount - 1
						Changed = False
						DialCode = Channels(I).DialCode
						ChannelNum = Channels(I).Channel
						If DialCode.Length > 0 Then
							' A failing channel sets the result to False, but the loop still goes
							' on to update the remaining channels.
							If Not ModifyStaticCache(DialCode, StaticIP, ChannelNum, m_DevType, DialCode, OldIP, Changed) Then
								ValidOK = False
							End If
							If Changed Then AnyChanged = True
						End If
					Next I
				End If
			End If

			UpdateCacheFromNetwork = ValidOK

		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
			UpdateCacheFromNetwork = False
		End Try
	End Function
	'
	Private Function VerifyData(ByRef MsgShown As Boolean) As Boolean

		' Checks run in a fixed order, and each runs only while MsgString is empty, so only the
		' first failure is reported. For example, an invalid static IP skips the in-use, mask and
		' gateway checks.
		Dim MsgString As String
		Dim Ok As Boolean
		Dim ErrControl As System.Windows.Forms.Control = Nothing
		Dim IP As String
		Dim Gateway As String
		Dim SubnetMask As String

		Try
			Me.Cursor = Cursors.WaitCursor
			Ok = False
			MsgShown = False
			MsgString = ""

			' Get the static IP address, mask and gateway info
			If Not chkDHCP.Checked Then
				If MsgString = "" Then
					Dim TmpData As String
					' Valid entries are normalized with FixIP and written back to the box, so the
					' saved text is the normalized form.
					TmpData = Trim(txtIPAddr.Text)
					If ValidIP(TmpData, False) Then
						IP = FixIP(TmpData)
						txtIPAddr.Text = IP
					Else
						MsgString = "A valid Static IP Address is required."
						ErrControl = txtIPAddr
					End If
				End If
				' Check the IP for consistency
				If MsgString = "" Then
					' Rejects an address already used by a different device. This device's own
					' address is excluded through m_MacNum.
					If dbAccess.IPAddressInUse(IP, m_MacNum) Then
						MsgString = "The entered Static IP Address is already in use by another device."
						ErrControl = txtIPAddr
					End If
				End If
				If MsgString = "" Then
					Dim TmpData As String
					TmpData = Trim(txtNetMask.Text)
					If ValidSubnetMask(TmpData) Then
						SubnetMask = FixIP(TmpData)
						txtNetMask.Text = SubnetMask
					Else
						MsgString = "A valid Subnet Mask is required."
						ErrControl = txtNetMask
					End If
				End If
				If MsgString = "" Then
					Dim TmpData As String
					TmpData = Trim(txtGateway.Text)
					If ValidIP(TmpData, False) Then
						Gateway = FixIP(TmpData)
						txtGateway.Text = Gateway
					Else
						MsgString = "A valid Gateway IP Address is required."
						ErrControl = txtGateway
					End If
				End If
				If MsgString = "" Then
					If Not IsSameSubnet(IP, Gateway, SubnetMask) Then
						MsgString = "The Gateway IP Address is invalid for the entered Static IP Address and Subnet Mask."
						ErrControl = txtGateway
					End If
				End If
			End If


			If Not DEVINFO(m_DevType).Use848Values Then
				' Get syslog daemon info if syslog daemon used
				If (MsgString = "") And (chkSysLogD.Checked) Then
					Dim TmpData As String
					TmpData = Trim(txtSysLogDIP.Text)
					If ValidIP(TmpData, False) Then
						txtSysLogDIP.Text = FixIP(TmpData)
					Else
						MsgString = "A valid Syslog Daemon IP Address is required."
						ErrControl = txtSysLogDIP
					End If
				End If
			Else
				' Get the new data fields
				If MsgString = "" Then
					Dim Valid As Boolean
					Dim IPCheck As String
					Valid = False
					IPCheck = Trim(txtUnicastIP.Text)
					' A valid unicast address is normalized even when unicast is off, but it is
					' required only when the checkbox is set.
					If ValidIP(IPCheck, False) Then
						Valid = True
						txtUnicastIP.Text = FixIP(IPCheck)
					End If
					If chkSendUnicast.Checked And Not Valid Then
						MsgString = "A valid Syslog Unicast IP Address is required."
						ErrControl = txtUnicastIP
					End If
				End If
				If MsgString = "" Then
					Dim Valid As Boolean
					Dim IPCheck As String
					Valid = False
					IPCheck = Trim(txtMulticastIP.Text)
					If ValidMulticast(IPCheck) Then
						Valid = True
						txtMulticastIP.Text = FixIP(IPCheck)
					End If
					If chkSendMulticast.Checked And Not Valid Then
						MsgString = "A valid Syslog Multicast Address is required."
						ErrControl = txtMulticastIP
					End If
				End If
				If MsgString = "" Then
					Dim Valid As Boolean
					Dim PortCheck As String
					Valid = False
					PortCheck = Trim(txtMulticastPort.Text)
					' The port is normalized through Val, so "0080" becomes "80".
					If ValidPort(PortCheck) Then
						Valid = True
						txtMulticastPort.Text = CStr(Val(PortCheck))
					End If
					If chkSendMulticast.Checked And Not Valid Then
						MsgString = "The Syslog Multicast Port must be a valid number between 0 and 65,535."
						ErrControl = txtMulticastPort
					End If
				End If
				' For Use848Values devices the TTL is always required, whatever the checkboxes
				' say. "007" passes and is rewritten as "7", while "0" or "300" is rejected.
				If MsgString = "" Then
					Dim TTLData As String
					TTLData = Trim(txtTTL.Text)
					If TTLData = "" Then
						MsgString = "A Time To Live for Syslog communications is required."
						ErrControl = txtTTL
					ElseIf Not AllDigits(TTLData) Then
						MsgString = "The Time to Live that was entered is invalid."
						ErrControl = txtTTL
					Else
						If Val(TTLData) < 1 Or Val(TTLData) > 255 Then
							MsgString = "The Time To Live must be a number between 1 and 255."
							ErrControl = txtTTL
						Else
							txtTTL.Text = CStr(Val(TTLData))
						End If
					End If
				End If
			End If

			If MsgString = "" Then
				Ok = True
			Else
				MsgShown = True
				' The wait cursor is reset before the message box appears. Focus goes to the
				' failing control only if it is enabled, because focusing a disabled control would
				' fail.
				Me.Cursor = Cursors.Default
				MsgBox(MsgString, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Invalid Data")
				If Not ErrControl Is Nothing Then
					If ErrControl.Enabled Then ErrControl.Focus()
				End If
			End If
			VerifyData = Ok
		Catch ex As Exception
			Call ErrorLog.WriteException(ex)
			VerifyData = Ok
		Finally
			Me.Cursor = Cursors.Default
		End Try
	End Function
End Class
