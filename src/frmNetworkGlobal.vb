' Lets the user view and set one set of network settings for every loaded device: V1 control port
' and multicast address, V2 control port and multicast address, and V2 audio port and multicast
' address. On load, LoadData reads each device's stored settings, lists them, and compares every
' device against the first one listed. Fields that agree fill the text boxes. If any field
' differs, the form grows to show the list, with the differing columns colored. OK runs SaveData,
' which validates through VerifyData, writes the entered values to each listed device whose stored
' values differ, and flags those devices as needing an update. IgnoreClicks keeps code-driven text
' changes from counting as user edits.
Option Strict Off
Option Explicit On

Imports VIP102Tool.DataItems

Public Class frmNetworkGlobal
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Subitem indices of a lvConflicts row. They must match the order LoadData adds subitems:
	''' device name at 0, the six settings, then the MAC last at 7.
	''' </summary>
	Const DevCol As Integer = 0
	Const V1CtlPortCol As Integer = 1
	Const V1McastCol As Integer = 2
	Const V2CtlPortCol As Integer = 3
	Const V2CtlMcastCol As Integer = 4
	Const V2AudioPortCol As Integer = 5
	Const V2AudioMcastCol As Integer = 6
	Const MacCol As Integer = 7

	''' <summary>
	''' Form height used when there are no conflicts, computed at load from GroupBox1's position.
	''' </summary>
	Dim NormalHeight As Integer
	''' <summary>
	''' Height of the form as designed, which includes the conflicts list. SetConflictState switches
	''' between this and NormalHeight.
	''' </summary>
	Dim ConflictsHeight As Integer
	''' <summary>
	''' Starts True so that TextChanged events raised during InitializeComponent do not set
	''' InfoChanged. LoadData also raises it while filling the boxes.
	''' </summary>
	Dim IgnoreClicks As Boolean = True
	''' <summary>
	''' Set by user edits. SaveData writes nothing unless this is True or the conflicts list is
	''' visible.
	''' </summary>
	Dim InfoChanged As Boolean
	''' <summary>
	''' When True, OK reports failure even if the save itself succeeded, because some devices could
	''' not be read.
	''' </summary>
	Dim LoadFailed As Boolean
	Dim ListSorter As clsListViewSorter
	Dim ConflictColor As Drawing.Color = Drawing.Color.Firebrick

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        IgnoreClicks = False
    End Sub

    Private Sub frmNetworkGlobal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            ' The height must be captured before SetConflictState(False) shrinks the form.
            ' Example: GroupBox1 Top 8 and Height 200 give a NormalHeight of 200 + 32 = 232.
            ConflictsHeight = Me.Height()
            NormalHeight = GroupBox1.Height + (GroupBox1.Top * 4)
            SetConflictState(False)
            ' The form is centered again after LoadData, because LoadData may switch to the taller
            ' conflicts height.
            CenterScreen(Me)

            'init others
            ListSorter = New clsListViewSorter

            ' LoadData returns False when a query fails or a device has no network record. Rows
            ' are still shown for the devices that were read.
            LoadFailed = Not LoadData()

            CenterScreen(Me)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            IgnoreClicks = False
        End Try
    End Sub

    ''' <summary>
    ''' Closes without saving; typed values are discarded.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
            Exit Sub
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Exit Sub
        End Try
    End Sub

	''' <summary>
	''' Setting the text raises TextBoxChanged, which marks InfoChanged, so OK will save these
	''' values to every listed device.
	''' </summary>
	Private Sub cmdDefaults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDefaults.Click
		Try

			txtV1CtlPort.Text = "4096"
			txtV1Mcast.Text = "239.1.1.1"
			txtV2CtlPort.Text = "4097"
			txtV2CtlMcast.Text = "239.1.1.2"
			txtV2AudioPort.Text = "4098"
			txtV2AudioMcast.Text = "239.1.1.3"

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			Exit Sub
		End Try
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		Try

			Dim SaveOK As Boolean
			Dim MsgShown As Boolean
			Dim AnyChanged As Boolean
			Dim s As String

			' SaveData is the left operand, so it always runs and may write to devices even when
			' LoadFailed is True. The result is then still reported as a failure.
			SaveOK = SaveData(MsgShown, AnyChanged) AndAlso Not LoadFailed
			If SaveOK Then
				If AnyChanged Then
					s = "After devices are updated and reset, be sure your local settings match the" & vbCrLf & "V2 Control Port and V2 Control Multicast Address or communctions errors" & vbCrLf & "may occur.  These settings can be found in the Networks screen."
					MsgBox(s, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
				End If
				Me.Close()
			Else
				' When VerifyData already showed a validation message, the form stays open with
				' focus on the bad field. Any other failure gets this generic message and the form
				' closes.
				If Not MsgShown Then
					s = "The network settings could not be set for all available devices."
					MsgBox(s, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Data Error")
					Me.Close()
				End If
			End If

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			Exit Sub

		End Try

	End Sub

	''' <summary>
	''' Copies the first selected row's six values into the text boxes, which marks InfoChanged.
	''' Nothing happens if no row is selected.
	''' </summary>
	Private Sub cmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
		Try

			If lvConflicts.SelectedItems.Count > 0 Then
				txtV1CtlPort.Text = lvConflicts.SelectedItems(0).SubItems(V1CtlPortCol).Text
				txtV1Mcast.Text = lvConflicts.SelectedItems(0).SubItems(V1McastCol).Text
				txtV2CtlPort.Text = lvConflicts.SelectedItems(0).SubItems(V2CtlPortCol).Text
				txtV2CtlMcast.Text = lvConflicts.SelectedItems(0).SubItems(V2CtlMcastCol).Text
				txtV2AudioPort.Text = lvConflicts.SelectedItems(0).SubItems(V2AudioPortCol).Text
				txtV2AudioMcast.Text = lvConflicts.SelectedItems(0).SubItems(V2AudioMcastCol).Text
			End If

		Catch ex As Exception
			ErrorLog.WriteException(ex)

		End Try

	End Sub

	Private Sub lvConflicts_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvConflicts.ColumnClick
		Try

			Select Case e.Column
				' The three port columns pass True to the sorter, and the address, name and MAC
				' columns pass False.
				Case V1CtlPortCol, V2CtlPortCol, V2AudioPortCol
					ListSorter.SortOnColumnClick(lvConflicts, e.Column, True)

				Case Else
					ListSorter.SortOnColumnClick(lvConflicts, e.Column, False)

			End Select

		Catch ex As Exception
			ErrorLog.WriteException(ex)

		End Try
	End Sub

	Private Sub TextBoxChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles txtV1CtlPort.TextChanged, txtV1Mcast.TextChanged, txtV2CtlPort.TextChanged, txtV2CtlMcast.TextChanged, txtV2AudioPort.TextChanged, txtV2AudioMcast.TextChanged
		Try

			If Not IgnoreClicks Then
				InfoChanged = True
			End If

		Catch ex As Exception
			ErrorLog.WriteException(ex)

		End Try
	End Sub

	''' <summary>
	''' Only the three port boxes are filtered; the address boxes need dots. A zero KeyAscii after
	''' Allow_Digits_Only means the key was rejected, so e.Handled drops the character.
	''' </summary>
	Private Sub TextBoxKeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtV1CtlPort.KeyPress, txtV2CtlPort.KeyPress, txtV2AudioPort.KeyPress
		Try

			Dim KeyAscii As Integer

			KeyAscii = Asc(e.KeyChar)
			Allow_Digits_Only(KeyAscii)
			If KeyAscii = 0 Then
				e.Handled = True
			End If

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			e.Handled = True

		End Try
	End Sub

	''' <summary>
	''' Returns True only when every query succeeded and every device had a network record. With
	''' zero devices, it adds no rows, reports no error and leaves the text boxes unchanged.
	''' </summary>
	Private Function LoadData() As Boolean
		Dim OldIgnoreClicks As Boolean

		Try

			' The old value is restored in Finally, so text assignments here never mark
			' InfoChanged, whatever the caller's state.
			OldIgnoreClicks = IgnoreClicks
			IgnoreClicks = True
			Dim HasConflict As Boolean = False
			Dim HasError As Boolean = False
            Dim CondReturn As Boolean
			Dim V1CtlPort As Integer
			Dim V1CtlPortConflict As Boolean
			Dim V1Mcast As String
			Dim V1McastConflict As Boolean
			Dim V2CtlPort As Integer
			Dim V2CtlPortConflict As Boolean
			Dim V2CtlMcast As String
			Dim V2CtlMcastConflict As Boolean
			Dim V2AudioPort As Integer
			Dim V2AudioPortConflict As Boolean
			Dim V2AudioMcast As String
			Dim V2AudioMcastConflict As Boolean
			Dim Boxes() As dbBox = Nothing
			Dim BoxCount As Integer
			Dim Mac As String
			Dim BoxName As String
			Dim i As Integer
			Dim Network As dbNetwork
			Dim NetworkHash As Hashtable
			Dim DataFound As Boolean
            Dim Conditions As BoxConditions
			Dim item As ListViewItem

			lvConflicts.BeginUpdate()
			' The sorter is detached while rows are added and the list is sorted once at the end
			' by SortListView.
			lvConflicts.ListViewItemSorter = Nothing
			lvConflicts.Items.Clear()

            ' Only devices whose scan state is StateLoaded are listed and later updated.
            Conditions = New BoxConditions()
            Conditions.UseScanState = True
            Conditions.ScanState = ScanStates.StateLoaded

			'get list of all boxes from db
			CondReturn = dbAccess.GetBoxes(Boxes, BoxCount, Conditions)
            If Not CondReturn Then
                HasError = True

            ElseIf BoxCount > 0 Then

                'get global info from db
                CondReturn = dbAccess.GetAllNetworkData(NetworkHash)
                If Not CondReturn Then
                    HasError = True

                Else
                    For i = 0 To BoxCount - 1
                        Mac = Boxes(i).MacNum
                        BoxName = Boxes(i).BoxName
                        If BoxName = "" Then
                            BoxName = Mac
                        End If

                        DataFound = False

                        ' NetworkHash is keyed by MAC. A device missing from it, or a Nothing
                        ' hash, sets HasError and gets no row.
                        If NetworkHash IsNot Nothing Then
                            If NetworkHash.Contains(Mac) Then
                                Network = DirectCast(NetworkHash.Item(Mac), dbNetwork)
                                DataFound = True
                            End If
                        End If

                        If Not DataFound Then
                            HasError = True
                        Else
                            ' The first device given a row becomes the baseline. Later devices are
                            ' compared only against it. Example: ports 4096, 4097, 4096 set
                            ' V1CtlPortConflict at the second device. Each flag covers a whole
                            ' column, so it stays set once raised.
                            If lvConflicts.Items.Count = 0 Then
                                V1CtlPort = Network.V1CtlPort
                                V1Mcast = Network.V1Mcast
                                V2CtlPort = Network.V2CtlPort
                                V2CtlMcast = Network.V2CtlMcast
                                V2AudioPort = Network.V2AudioPort
                                V2AudioMcast = Network.V2AudioMcast
                            Else
                                If V1CtlPort <> Network.V1CtlPort Then
                                    V1CtlPortConflict = True
                                    HasConflict = True
                                End If
                                If V1Mcast <> Network.V1Mcast Then
                                    V1McastConflict = True
                                    HasConflict = True
                                End If
                                If V2CtlPort <> Network.V2CtlPort Then
                                    V2CtlPortConflict = True
                                    HasConflict = True
                                End If
                                If V2CtlMcast <> Network.V2CtlMcast Then
                                    V2CtlMcastConflict = True
                                    HasConflict = True
                                End If
                                If V2AudioPort <> Network.V2AudioPort Then
                                    V2AudioPortConflict = True
                                    HasConflict = True
                                End If
                                If V2AudioMcast <> Network.V2AudioMcast Then
                                    V2AudioMcastConflict = True
                                    HasConflict = True
                                End If
                            End If

                            item = New ListViewItem(BoxName)
                            ' This must be False, or the per-subitem ForeColor set in the conflict
                            ' loop below would be ignored.
                            item.UseItemStyleForSubItems = False
                            item.SubItems.Add(CStr(Network.V1CtlPort))
                            item.SubItems.Add(Network.V1Mcast)
                            item.SubItems.Add(CStr(Network.V2CtlPort))
                            item.SubItems.Add(Network.V2CtlMcast)
                            item.SubItems.Add(CStr(Network.V2AudioPort))
                            item.SubItems.Add(Network.V2AudioMcast)
                            item.SubItems.Add(Mac)

                            lvConflicts.Items.Add(item)
                        End If
                    Next i

                    ' Only fields on which all devices agree are copied to the text boxes. A
                    ' conflicting field keeps its existing text, so the user must type a value or
                    ' pick a row.
                    If Not V1CtlPortConflict Then
                        txtV1CtlPort.Text = CStr(V1CtlPort)
                    End If
                    If Not V1McastConflict Then
                        txtV1Mcast.Text = V1Mcast
                    End If
                    If Not V2CtlPortConflict Then
                        txtV2CtlPort.Text = CStr(V2CtlPort)
                    End If
                    If Not V2CtlMcastConflict Then
                        txtV2CtlMcast.Text = V2CtlMcast
                    End If
                    If Not V2AudioPortConflict Then
                        txtV2AudioPort.Text = CStr(V2AudioPort)
                    End If
                    If Not V2AudioMcastConflict Then
                        txtV2AudioMcast.Text = V2AudioMcast
                    End If

                End If
            End If

			Dim col As ColumnHeader
			For Each col In lvConflicts.Columns
				' A width of -2 makes WinForms size each column to fit the larger of its header
				' and its contents.
				col.Width = -2
			Next col

			SetConflictState(HasConflict)

			If HasConflict Then
				'set conflict colors
				For Each item In lvConflicts.Items
					' The whole column is colored, including the baseline row, because the
					' conflict is between devices rather than in one row.
					If V1CtlPortConflict Then
						item.SubItems(V1CtlPortCol).ForeColor = ConflictColor
					End If
					If V1McastConflict Then
						item.SubItems(V1McastCol).ForeColor = ConflictColor
					End If
					If V2CtlPortConflict Then
						item.SubItems(V2CtlPortCol).ForeColor = ConflictColor
					End If
					If V2CtlMcastConflict Then
						item.SubItems(V2CtlMcastCol).ForeColor = ConflictColor
					End If
					If V2AudioPortConflict Then
						item.SubItems(V2AudioPortCol).ForeColor = ConflictColor
					End If
					If V2AudioMcastConflict Then
						item.SubItems(V2AudioMcastCol).ForeColor = ConflictColor
					End If
				Next item

			End If

			'sort after populating
			ListSorter.SortListView(lvConflicts)

			' Exit Function still runs Finally, so EndUpdate and the IgnoreClicks restore always
			' happen.
			LoadData = Not HasError
			Exit Function

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			LoadData = False

		Finally
			lvConflicts.EndUpdate()
			IgnoreClicks = OldIgnoreClicks

		End Try
	End Function

	''' <summary>
	''' MsgShown reports whether VerifyData showed a message. AnyChanged is True once at least one
	''' device was written and flagged. It returns True without writing when nothing was edited and
	''' there is no conflict.
	''' </summary>
	Private Function SaveData(ByRef MsgShown As Boolean, ByRef AnyChanged As Boolean) As Boolean

		Try

            Dim CondReturn As Boolean
			Dim HasError As Boolean
			Dim item As ListViewItem
			Dim Mac As String
			Dim Network As dbNetwork
			Dim Changed As Boolean

			HasError = False
			MsgShown = False
			AnyChanged = False

			' A visible list means the devices disagree, so saving is needed even if the user
			' typed nothing.
			If InfoChanged Or lvConflicts.Visible Then
				If Not VerifyData(MsgShown) Then
					HasError = True
				Else
					Me.Cursor = Cursors.WaitCursor

					Network = New dbNetwork
					' VerifyData has already normalized these boxes, so Val here reads a plain
					' number.
					Network.V1CtlPort = CInt(Val(txtV1CtlPort.Text))
					Network.V1Mcast = txtV1Mcast.Text
					Network.V2CtlPort = CInt(Val(txtV2CtlPort.Text))
					Network.V2CtlMcast = txtV2CtlMcast.Text
					Network.V2AudioPort = CInt(Val(txtV2AudioPort.Text))
					Network.V2AudioMcast = txtV2AudioMcast.Text

					' One dbNetwork object is reused for every device, so MacNum must be
					' reassigned before each update.
					For Each item In lvConflicts.Items
						Changed = False
						Mac = item.SubItems(MacCol).Text
						Network.MacNum = Mac

						' Each row holds that device's stored values. A device matching the
						' entered values in all six fields is skipped, so only differing devices
						' are written and flagged.
						If Network.V1CtlPort <> Val(item.SubItems(V1CtlPortCol).Text) Then
							Changed = True
						End If
						If Network.V1Mcast <> item.SubItems(V1McastCol).Text Then
							Changed = True
						End If
						If Network.V2CtlPort <> Val(item.SubItems(V2CtlPortCol).Text) Then
							Changed = True
						End If
						If Network.V2CtlMcast <> item.SubItems(V2CtlMcastCol).Text Then
							Changed = True
						End If
						If Network.V2AudioPort <> Val(item.SubItems(V2AudioPortCol).Text) Then
							Changed = True
						End If
						If Network.V2AudioMcast <> item.SubItems(V2AudioMcastCol).Text Then
							Changed = True
						End If

						If Changed Then
                            ' Steps run in order: store the settings, set the update-required flag
                            ' in the database, then mark it on the main form. A failed step sets
                            ' HasError, skips the rest for that device, and the loop moves on to
                            ' the next device.
                            CondReturn = dbAccess.UpdateNetworkGlobalData(Network)
							If Not CondReturn Then
								HasError = True
							Else
                                CondReturn = dbAccess.SetBoxUpdateRequired(True, Mac)
								If Not CondReturn Then
									HasError = True
								Else
									'update ui
									frmMaine.DefInstance.SetUpdateRequired(True, Mac)
									AnyChanged = True
								End If
							End If
						End If
					Next item

				End If
			End If

			SaveData = Not HasError

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			SaveData = False

		Finally
			' The wait cursor is reset here on both the normal and the exception path.
			Me.Cursor = Cursors.Default

		End Try
	End Function

	''' <summary>
	''' Shows or hides the label, list and Select button together and switches the form between the
	''' two saved heights. Callers in this form ignore the returned value.
	''' </summary>
	Private Function SetConflictState(ByVal ConflictState As Boolean) As Boolean

		Try

			If ConflictState Then
				lblConflicts.Visible = True
				lvConflicts.Visible = True
				cmdSelect.Visible = True
				Me.Height = ConflictsHeight
			Else
				lblConflicts.Visible = False
				lvConflicts.Visible = False
				cmdSelect.Visible = False
				Me.Height = NormalHeight
			End If

			SetConflictState = True

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			SetConflictState = False

		End Try
	End Function

	''' <summary>
	''' Checks the six fields in a fixed order, and each check runs only while s is still empty, so
	''' only the first failure is reported. Valid entries are written back normalized: " 0080" trims
	''' to "0080" and Val gives "80". Addresses are written back through FixIP. These writes raise
	''' TextChanged and set InfoChanged.
	''' </summary>
	Private Function VerifyData(ByRef MsgShown As Boolean) As Boolean

		Dim BadInfo As System.Windows.Forms.Control
		Dim InfoOK As Boolean
		Dim s As String
		Dim Value As String

		Try

			Me.Cursor = Cursors.WaitCursor
			InfoOK = False
			MsgShown = False
			s = ""

			'validate v1 ctl port
			If s = "" Then
				Value = Trim(txtV1CtlPort.Text)

				If ValidPort(Value) Then
					txtV1CtlPort.Text = CStr(Val(Value))
				Else
					s = "The V1 Control Port must be a valid number between 0 and 65,535."
					BadInfo = txtV1CtlPort

				End If
			End If

			'validate v1 mcast addr
			If s = "" Then
				Value = Trim(txtV1Mcast.Text)

				If ValidMulticast(Value) Then
					txtV1Mcast.Text = FixIP(Value)
				Else
					s = "A valid V1 Multicast Address is required."
					BadInfo = txtV1Mcast

				End If
			End If

			'validate v2 ctl port
			If s = "" Then
				Value = Trim(txtV2CtlPort.Text)

				If ValidPort(Value) Then
					txtV2CtlPort.Text = CStr(Val(Value))
				Else
					s = "The V2 Control Port must be a valid number between 0 and 65,535."
					BadInfo = txtV2CtlPort

				End If
			End If

			'validate v2 ctl mcast addr
			If s = "" Then
				Value = Trim(txtV2CtlMcast.Text)

				If ValidMulticast(Value) Then
					txtV2CtlMcast.Text = FixIP(Value)
				Else
					s = "A valid V2 Control Multicast Address is required."
					BadInfo = txtV2CtlMcast

				End If
			End If

			'validate v2 audio port
			If s = "" Then
				Value = Trim(txtV2AudioPort.Text)

				If ValidPort(Value) Then
					txtV2AudioPort.Text = CStr(Val(Value))
				Else
					s = "The V2 Audio Port must be a valid number between 0 and 65,535."
					BadInfo = txtV2AudioPort

				End If
			End If

			'validate v2 audio mcast addr
			If s = "" Then
				Value = Trim(txtV2AudioMcast.Text)

				If ValidMulticast(Value) Then
					txtV2AudioMcast.Text = FixIP(Value)
				Else
					s = "A valid V2 Audio Multicast Address is required."
					BadInfo = txtV2AudioMcast

				End If
			End If

			If s = "" Then
				InfoOK = True
			Else
				MsgShown = True
				' The cursor is reset before the modal message so the wait cursor does not show
				' during it.
				Me.Cursor = Cursors.Default
				MsgBox(s, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid Data")
				' Focus moves to the offending box only when it is enabled.
				If Not BadInfo Is Nothing Then
					If BadInfo.Enabled Then
						BadInfo.Focus()
					End If
				End If
			End If

			VerifyData = InfoOK

		Catch ex As Exception
			ErrorLog.WriteException(ex)
			' On an exception this returns InfoOK as it stood, which is False unless all checks
			' had already passed.
			VerifyData = InfoOK

		Finally
			Me.Cursor = Cursors.Default

		End Try

	End Function

End Class
