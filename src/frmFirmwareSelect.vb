' Lists devices from the database whose scan state allows firmware programming and lets the user
' pick a firmware file plus either the checked devices (by MAC) or a single typed IP address. Both
' program buttons run the same file checks, then a Yes/No warning, then hand the file and targets
' to a modal frmFirmwareProgram and close this form once it returns. The column index fields tie
' the list columns built in LoadDevices to the reads in the program and sort handlers, so those
' must stay in step.
Imports VIP102Tool.DataItems
Imports VB = Microsoft.VisualBasic

Public Class frmFirmwareSelect
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'NOTE: The procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
#End Region


	''' <summary>
	''' Indices follow the order LoadDevices adds subitems: name, MAC, type, revision. MacCol is
	''' read when collecting checked rows and RevCol when sizing the last column.
	''' </summary>
	Private NameCol As Integer = 0
	Private MacCol As Integer = 1
	Private TypeCol As Integer = 2
	Private RevCol As Integer = 3
	''' <summary>
	''' Created in the Load handler, which runs before the form is shown, so it exists before any
	''' column header can be clicked.
	''' </summary>
	Private ListSorter As clsListViewSorter

	Private Sub frmFirmwareSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Me.Icon = frmMaine.DefInstance.Icon

			ListSorter = New clsListViewSorter

			' The Boolean result is ignored; whether the group box is enabled depends only on how
			' many rows were added.
			Call LoadDevices()
			' In snapshot mode, on a failed query, or when no device qualifies, the list is empty,
			' so the device controls are disabled.
			If lv1.Items.Count > 0 Then
				GroupBoxDevices.Enabled = True
			Else
				GroupBoxDevices.Enabled = False
			End If

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
		Dim li As ListViewItem

		Try

			For Each li In lv1.Items
				li.Checked = True
			Next

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
		Try
			OFD1.Title = "Select Firmware File"
			OFD1.Filter = "All Files (*.*)|*.*"
			OFD1.FilterIndex = 0
			OFD1.CheckFileExists = True
			If OFD1.ShowDialog = Windows.Forms.DialogResult.OK Then
				txtFile.Text = OFD1.FileName
			End If

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Try
			Me.Close()

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
		Dim li As ListViewItem

		Try

			For Each li In lv1.Items
				li.Checked = False
			Next

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdProgramDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProgramDevice.Click
		Dim filename As String
		Dim li As ListViewItem
		Dim MACs As ArrayList
		Dim msg As String
		Dim rc As Integer
		Dim pfrm As frmFirmwareProgram

		Try
			' Trimming makes a path of only spaces count as empty, so it is rejected here rather
			' than by the file-exists check.
			filename = Trim(txtFile.Text)
			If filename = "" Then
				msg = "A valid file must be selected that contains the firmware."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "File Required")
				txtFile.Focus()
				Exit Sub
			End If

			If Not System.IO.File.Exists(filename) Then
				msg = "The file that was entered could not be found."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid File")
				txtFile.Focus()
				Exit Sub
			End If

			MACs = New ArrayList
			' Only checked rows count; checking two rows yields two MAC strings taken from the MAC
			' column.
			For Each li In lv1.CheckedItems
				MACs.Add(li.SubItems(MacCol).Text)
			Next

			If MACs.Count = 0 Then
				msg = "No devices were selected for programming."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Devices Required")
				lv1.Focus()
				Exit Sub
			End If

			msg = "You are about to program the firmware in the selected devices." & vbCrLf & _
			"This action should be performed with extreme caution." & vbCrLf & vbCrLf & "Do you want to continue?"
			' DefaultButton2 makes No the default, so pressing Enter cancels the programming.
			rc = MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, "Warning")
			If rc = MsgBoxResult.Yes Then
				pfrm = New frmFirmwareProgram
				' The programming form gets a reference back to this form; ShowDialog blocks until
				' it closes, and this form then closes whether or not programming succeeded.
				pfrm.SelectForm = Me
				pfrm.SetProgramByMac(filename, MACs)
				pfrm.ShowDialog()
				pfrm.Dispose()
				pfrm = Nothing
				Me.Close()
			End If

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub cmdProgramIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProgramIP.Click
		Dim filename As String
		Dim ip As String
		Dim msg As String
		Dim rc As Integer
		Dim pfrm As frmFirmwareProgram

		Try
			filename = Trim(txtFile.Text)
			If filename = "" Then
				msg = "A valid file must be selected that contains the firmware."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "File Required")
				txtFile.Focus()
				Exit Sub
			End If

			If Not System.IO.File.Exists(filename) Then
				msg = "The file that was entered could not be found."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid File")
				txtFile.Focus()
				Exit Sub
			End If

			ip = Trim(txtIP.Text)
			If Not ValidIP(ip, False) Then
				msg = "A valid IP Address must be entered to perform the programming."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid IP Address")
				txtIP.Focus()
				Exit Sub
			End If

			' The normalized address is written back to the text box, and the conflict check below
			' uses this normalized form.
			ip = FixIP(ip)
			txtIP.Text = ip

			' Programming stops if the database reports other devices sharing this address.
			If dbAccess.BoxesExistWithIPConflict(ip) Then
				msg = "A device with this IP Address has been detected that conflicts with other devices." & vbCrLf & _
				"IP Address conflicts must be resolved before programming can continue."
				MsgBox(msg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "IP Address Conflict")
				Exit Sub
			End If

			msg = "You are about to program the firmware in the entered device." & vbCrLf & _
			"This action should be performed with extreme caution." & vbCrLf & vbCrLf & "Do you want to continue?"
			rc = MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, "Warning")
			If rc = MsgBoxResult.Yes Then
				pfrm = New frmFirmwareProgram
				pfrm.SelectForm = Me
				pfrm.SetProgramByIP(filename, ip)
				pfrm.ShowDialog()
				pfrm.Dispose()
				pfrm = Nothing
				Me.Close()
			End If

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Sub lv1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lv1.ColumnClick
		Try
			ListSorter.SortOnColumnClick(lv1, e.Column)

		Catch exc As Exception
			ErrorLog.WriteException(exc)

		End Try
	End Sub

	Private Function LoadDevices() As Boolean
		Dim Boxes() As dbBox
		Dim Types As Hashtable
		Dim li As ListViewItem
		Dim bOK As Boolean
		Dim txt As String
		Dim typ As String
		Dim i As Integer
		Dim bc As BoxConditions
		Dim boxCount As Integer

		Try
			bOK = False
			lv1.BeginUpdate()
			' With no sorter attached, rows stay in the order they are added until a column header
			' is clicked.
			lv1.ListViewItemSorter = Nothing ' turn off sorting
			lv1.Items.Clear()
			' Snapshot mode skips the database entirely, leaving the list empty and the result
			' False.
			If Not frmMaine.DefInstance.SnapshotMode Then
				bc = New BoxConditions
				If dbAccess.GetBoxes(Boxes, boxCount, bc) Then
					If boxCount > 0 Then
						Call dbAccess.GetDeviceTypes(Types)
						For i = 0 To boxCount - 1
							If StateAllowsFirmware(Boxes(i).ScanState) Then
								' Type text stays empty when the type table could not be loaded or
								' lacks this device type, so the row still appears with a blank
								' type.
								typ = ""
								If Not Types Is Nothing Then
									If Types.Contains(Boxes(i).DevType) Then
										typ = CType(Types.Item(Boxes(i).DevType), dbDevType).Description
									End If
								End If

								li = New ListViewItem(Boxes(i).BoxName)
								li.SubItems.Add(Boxes(i).MacNum)
								li.SubItems.Add(typ)
								txt = FixBoxVersion(Boxes(i).SoftwareMajor, Boxes(i).SoftwareMinor)
								li.SubItems.Add(txt)
								lv1.Items.Add(li)
							End If
						Next i
					End If
					' Set whenever GetBoxes succeeded, even if it returned no boxes or every box
					' was filtered out.
					bOK = True
				End If
			End If
			' A width of -2 auto-sizes the last column to its header, and as the last column it
			' also fills the remaining width.
			lv1.Columns(RevCol).Width = -2

			LoadDevices = bOK

		Catch exc As Exception
			ErrorLog.WriteException(exc)
			LoadDevices = False

		Finally
			' In Finally so that the repainting suspended by BeginUpdate resumes even after an
			' exception.
			lv1.EndUpdate()

		End Try
	End Function

End Class
