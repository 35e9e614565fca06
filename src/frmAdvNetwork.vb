' Edits one device's advanced network settings (the multicast control method and the multicast and
' subnet ARP flags) and its list of subnet broadcast addresses, all keyed by MacNum, which must be
' set before the form loads. Load fills the dropdown, then LoadData reads both record sets through
' dbAccess and clears the two change flags. Changes to the checkboxes or dropdown set
' m_MainChanged, and adding or deleting an address sets m_BroadChanged. OK calls SaveData, which
' writes only the changed parts inside one transaction, replaces the whole address list, flags the
' device for update, and rolls back on any failure.
Option Strict On
Option Explicit On

Imports VIP102Tool.DataItems

Public Class frmAdvNetwork
    ''' <summary>
    ''' Identifies the device in every dbAccess call, so it must be assigned through MacNum before
    ''' the form is shown.
    ''' </summary>
    Private m_MacNum As String
    ''' <summary>
    ''' True once any main setting has changed since loading; SaveData builds and writes the
    ''' dbAdvNetwork record only when it is set.
    ''' </summary>
    Private m_MainChanged As Boolean
    ''' <summary>
    ''' True once the address list has changed; when it is set, SaveData deletes and re-adds every
    ''' address for the device.
    ''' </summary>
    Private m_BroadChanged As Boolean

    Private Sub frmAdvNetwork_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            CenterScreen(Me)

            'setup dropdown
            cboMultiCtl.Items.Clear()
            ' Each item pairs a stored value with display text; LoadData selects an item by stored
            ' value and SaveData reads ItemVal back.
            cboMultiCtl.Items.Add(New clsItemForStrList("UNICAST", "Unicast"))
            cboMultiCtl.Items.Add(New clsItemForStrList("BROADCAST", "Broadcast"))
            cboMultiCtl.Items.Add(New clsItemForStrList("MULTICAST", "Multicast"))
            cboMultiCtl.Items.Add(New clsItemForStrList("MULTIBROAD", "Multicast and Broadcast"))
            ' Setting this raises SelectedIndexChanged and so sets m_MainChanged, which the
            ' Finally blocks here and in LoadData clear again.
            cboMultiCtl.SelectedIndex = 0

            ' On failure OK is disabled, so partly loaded values cannot be saved over the stored
            ' ones.
            If Not LoadData() Then
                MsgBox("The Advanced Network Settings could not be loaded at this time.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Data Error")
                cmdOK.Enabled = False
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' The assignments made during loading raise the change events, so without this reset,
            ' opening the form and pressing OK would rewrite unchanged settings.
            m_MainChanged = False
            m_BroadChanged = False
        End Try
    End Sub

    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property

    ''' <summary>
    ''' Rejects input in a fixed order: the count limit, then the IP format, then the all-zero
    ''' address, then duplicates. Each rejection shows a message and leaves the list unchanged.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim sVal As String
        Dim sMsg As String

        Try
            sVal = Trim(txtBroadAddr.Text)
            ' Blank input is ignored without a message.
            If Len(sVal) > 0 Then
                ' SetButtonStates already disables Add at the limit; this check also covers calls
                ' made from the Enter key and the OK button.
                If lbBroadAddr.Items.Count >= MAX_BROAD_SUBNETS Then
                    sMsg = "A max of " & MAX_BROAD_SUBNETS & " subnet broadcast addresses can be used."
                    MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Max Reached")
                    Exit Try
                End If

                If Not ValidIP(sVal, True) Then
                    sMsg = "The entered value is not a valid subnet broadcast address."
                    MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid Data")
                    txtBroadAddr.Focus()
                    Exit Try
                Else
                    ' The normalized text is written back to the box, so the zero check, the
                    ' duplicate check and the stored list all use the FixIP form.
                    sVal = FixIP(sVal)
                    txtBroadAddr.Text = sVal

                    If sVal = "0.0.0.0" Then
                        sMsg = "The entered value is not a valid subnet broadcast address."
                        MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Invalid Data")
                        txtBroadAddr.Focus()
                        Exit Try
                    End If
                End If

                ' Contains compares strings exactly, so a duplicate is caught only when its
                ' normalized text matches.
                If lbBroadAddr.Items.Contains(sVal) Then
                    sMsg = "The entered subnet broadcast address is already present in this device."
                    MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Duplicate Address")
                    txtBroadAddr.Focus()
                    Exit Try
                Else
                    lbBroadAddr.Items.Add(sVal)
                    m_BroadChanged = True
                    SetButtonStates()
                    ' Clearing the box matters because cmdOK saves only when the box is empty.
                    txtBroadAddr.Text = ""
                    If txtBroadAddr.Enabled Then txtBroadAddr.Focus()
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected entry and keeps a nearby row selected, so repeated Delete presses step
    ''' through the list.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim idx As Integer

        Try
            idx = lbBroadAddr.SelectedIndex
            If idx >= 0 Then
                lbBroadAddr.Items.RemoveAt(idx)
                m_BroadChanged = True
                SetButtonStates()
                If lbBroadAddr.Items.Count > 0 Then
                    ' Deleting the last row makes idx equal the new count. For example, with 3
                    ' items, deleting index 2 leaves 2 items and selects index 1, while deleting
                    ' index 0 selects the new index 0.
                    If idx = lbBroadAddr.Items.Count Then
                        lbBroadAddr.SelectedIndex = idx - 1
                    Else
                        lbBroadAddr.SelectedIndex = idx
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim bVal As Boolean
        Dim sMsg As String

        Try
            ' When text is pending, Yes tries to add it, No discards it, and Cancel leaves it in
            ' place.
            If Trim(txtBroadAddr.Text).Length > 0 Then
                sMsg = "Add the entered Subnet Broadcast Address before continuing?"
                Select Case MsgBox(sMsg, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Add Address")
                    Case MsgBoxResult.Yes
                        cmdAdd_Click(cmdAdd, New System.EventArgs)
                    Case MsgBoxResult.No
                        txtBroadAddr.Text = ""
                End Select
            End If

            ' Saving happens only with an empty box, so after Cancel, or after a Yes whose add
            ' failed validation, the form stays open and nothing is saved.
            If Trim(txtBroadAddr.Text).Length = 0 Then
                bVal = SaveData()
                ' On failure the form stays open so the user can retry.
                If Not bVal Then
                    sMsg = "The Advanced Network Settings could not be saved at this time."
                    MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Data Error")
                Else
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub lbBroadAddr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbBroadAddr.KeyDown
        Try
            ' The Delete key goes through the same enabled state as the button, so it does nothing
            ' on an empty list.
            If e.KeyCode = Keys.Delete Then
                If cmdDelete.Enabled Then
                    cmdDelete_Click(cmdDelete, New System.EventArgs)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub txtBroadAddr_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBroadAddr.KeyDown
        Try
            ' Enter adds the address only while SetButtonStates keeps Add enabled, that is, below
            ' the limit.
            If e.KeyCode = Keys.Enter Then
                If cmdAdd.Enabled Then
                    cmdAdd_Click(cmdAdd, New System.EventArgs)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all three main-setting controls.
    ''' </summary>
    Private Sub SetMainChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMulticastArps.CheckedChanged, chkBroadcastArps.CheckedChanged, cboMultiCtl.SelectedIndexChanged
        Try
            m_MainChanged = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if either read fails, but still attempts the other read, so the addresses load
    ''' even when the main settings do not.
    ''' </summary>
    Private Function LoadData() As Boolean
        Dim BroadSubs() As dbBroadSubnet
        Dim dAdvNetwork As dbAdvNetwork
        Dim lSubCount As Integer
        Dim i As Integer

        Try
            LoadData = True

            ' If this read fails, the controls keep the defaults set in Load.
            If Not dbAccess.GetAdvNetwork(dAdvNetwork, m_MacNum) Then
                LoadData = False
            Else
                SelectStrComboByValue(cboMultiCtl, dAdvNetwork.MultiCtlMethod)
                chkMulticastArps.Checked = dAdvNetwork.MulticastArps
                chkBroadcastArps.Checked = dAdvNetwork.SubnetArps
            End If

            ' The list is cleared before the read, so a failed read leaves it empty.
            lbBroadAddr.Items.Clear()
            If Not dbAccess.GetBroadSubnets(BroadSubs, lSubCount, m_MacNum) Then
                LoadData = False
            Else
                ' Only the first lSubCount array entries are used.
                If lSubCount > 0 Then
                    For i = 0 To lSubCount - 1
                        lbBroadAddr.Items.Add(BroadSubs(i).BroadAddr)
                    Next i
                End If
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            LoadData = False
        Finally
            ' Runs even after an exception, so the flags and button states always match what is
            ' displayed.
            m_MainChanged = False
            m_BroadChanged = False
            SetButtonStates()
        End Try
    End Function

    Private Function SaveData() As Boolean
        Dim BroadSubs() As dbBroadSubnet
        Dim dAdvNetwork As dbAdvNetwork
        Dim bRetVal As Boolean
        Dim TransStarted As Boolean
        Dim i As Integer
        Dim sAddr As String

        Try
            bRetVal = True
            Me.Cursor = Cursors.WaitCursor

            ' The record is built only when main settings changed; otherwise dAdvNetwork stays
            ' Nothing and UpdateAdvNetwork is skipped.
            If m_MainChanged Then
                dAdvNetwork = New dbAdvNetwork
                dAdvNetwork.MacNum = m_MacNum
                dAdvNetwork.MultiCtlMethod = CType(cboMultiCtl.SelectedItem, clsItemForStrList).ItemVal
                dAdvNetwork.MulticastArps = chkMulticastArps.Checked
                dAdvNetwork.SubnetArps = chkBroadcastArps.Checked
            End If

            If m_BroadChanged Then
                ' The array grows by one element per entry, so its length equals the list count;
                ' an emptied list builds no array.
                If lbBroadAddr.Items.Count > 0 Then
                    For i = 0 To lbBroadAddr.Items.Count - 1
                        sAddr = CType(lbBroadAddr.Items(i), String)
                        ReDim Preserve BroadSubs(i)
                        BroadSubs(i) = New dbBroadSubnet
                        BroadSubs(i).MacNum = MacNum
                        BroadSubs(i).BroadAddr = sAddr
                        ' SeqNum is derived from the address text by BuildIPSeq.
                        BroadSubs(i).SeqNum = BuildIPSeq(sAddr)
                    Next
                End If
            End If

            ' With no changes, no transaction is opened and True is returned, so OK simply closes
            ' the form.
            If m_MainChanged Or m_BroadChanged Then
                If Not dbAccess.BeginTransaction() Then
                    bRetVal = False
                Else
                    TransStarted = True

                    ' Each later step runs only while bRetVal is still True, so the first failure
                    ' skips the rest and leads to rollback.
                    If (m_MainChanged And bRetVal) Then
                        If Not dbAccess.UpdateAdvNetwork(dAdvNetwork) Then bRetVal = False
                    End If

                    If (m_BroadChanged And bRetVal) Then
                        ' Deleting and then re-adding replaces the whole set, so removals are
                        ' saved without comparing rows.
                        If Not dbAccess.DeleteBroadSubnets(m_MacNum) Then
                            bRetVal = False
                        Else
                            If Not dbAccess.AddBroadSubnets(BroadSubs) Then bRetVal = False
                        End If
                    End If

                    If bRetVal Then
                        ' The update flag is written in the same transaction, so it is committed
                        ' only together with the settings.
                        If Not dbAccess.SetBoxUpdateRequired(True, m_MacNum) Then bRetVal = False
                    End If

                    If bRetVal Then
                        dbAccess.CommitTransaction()
                        ' The main form is notified only after a successful commit.
                        frmMaine.DefInstance.SetUpdateRequired(True, m_MacNum)
                    Else
                        dbAccess.RollbackTransaction()
                    End If
                End If
            End If

            SaveData = bRetVal

        Catch ex As Exception
            ' TransStarted prevents a rollback when the exception happened before BeginTransaction
            ' succeeded.
            If TransStarted AndAlso dbAccess.TransactionInProgress() Then
                dbAccess.RollbackTransaction()
            End If
            bRetVal = False
            ErrorLog.WriteException(ex)
            SaveData = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Delete is enabled only while the list has entries; at exactly MAX_BROAD_SUBNETS, Add and the
    ''' text box are disabled.
    ''' </summary>
    Private Sub SetButtonStates()
        Try
            'setup buttons
            If lbBroadAddr.Items.Count = 0 Then
                cmdDelete.Enabled = False
            Else
                cmdDelete.Enabled = True
            End If

            If lbBroadAddr.Items.Count = MAX_BROAD_SUBNETS Then
                cmdAdd.Enabled = False
                txtBroadAddr.Enabled = False
                ' Clearing the disabled box lets cmdOK proceed to save, since it requires an empty
                ' box.
                txtBroadAddr.Text = ""
            Else
                cmdAdd.Enabled = True
                txtBroadAddr.Enabled = True
            End If

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
End Class
