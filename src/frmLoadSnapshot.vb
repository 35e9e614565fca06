' Lets the user pick an Access .mdb snapshot and choose which kinds of data to bring in, then
' passes both to clsImportDB.LoadSnapshot and, on success, switches the main window into snapshot
' mode. The m_Loading flag is the shared state: SetLoadingState raises it and disables the
' controls, each button handler and the Closing handler check it, and SetNotLoadingState clears
' it. Progress events from the importer go through UpdateLoadStatus to UpdateStatusDisplay, which
' moves to the UI thread when needed. Files equal to DEFAULT_DB or SYSTEM_DB are refused both when
' browsing and when loading.
Imports System.Windows.Forms.Form
Imports System.Windows.Forms.DockStyle
Imports System.Windows.Forms.FormBorderStyle
Imports System.Drawing
Public Class frmLoadSnapshot

    ''' <summary>
    ''' True from SetLoadingState until SetNotLoadingState; while it is set, button clicks are
    ''' ignored and closing is cancelled.
    ''' </summary>
    Private m_Loading As Boolean
    ''' <summary>
    ''' Created anew for each load attempt and disposed when the form closes outside a load.
    ''' </summary>
    Private m_ImportDB As clsImportDB

    Public Sub New()
        InitializeComponent()
        ' The load button's click is wired here with AddHandler rather than with a Handles clause.
        AddHandler cmdLoad.Click, AddressOf cmdLoad_Click
    End Sub

#Region "Form Events"
    Private Sub frmLoadSnapshot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            ' Starts with the controls enabled and the progress widgets hidden; device data and
            ' subnets are the two options checked by default.
            SetNotLoadingState()
            CenterScreen(Me)
            chkDeviceData.Checked = True
            chkSubnets.Checked = True

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub frmLoadSnapshot_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If m_Loading Then
                ' Cancelling while a load runs keeps the form open until LoadSnapshot returns and
                ' the state is reset.
                e.Cancel = True
            ElseIf m_ImportDB IsNot Nothing Then
                m_ImportDB.Dispose()
                m_ImportDB = Nothing
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region

#Region "Form Controls"
    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        Try
            If Not m_Loading Then
                chkDeviceData.Checked = True
                chkSubnets.Checked = True
                chkNetSettings.Checked = True
                chkAddressBook.Checked = True
                chkIgnoreList.Checked = True
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            If Not m_Loading Then
                Dim sFile As String = ""
                With OFD1
                    .Title = "Select Snapshot File"
                    .Filter = "Microsoft Access Databases (*.mdb)|*.mdb"
                    .FilterIndex = 0
                    .CheckFileExists = True
                    ' Loops so that choosing a tool database reopens the dialog; cancelling exits
                    ' with sFile empty and leaves txtFile unchanged.
                    While sFile.Length = 0
                        .FileName = ""
                        If .ShowDialog <> DialogResult.OK Then
                            Exit While
                        End If
                        ' Plain string comparison against the tool's own database paths.
                        If .FileName = DEFAULT_DB Or .FileName = SYSTEM_DB Then
                            'A system database cannot be selected
                            Dim Msg1 As String = "The selected file is used by the tool and cannot be loaded.  Please select a different file."
                            MsgBox(Msg1, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Invalid File")
                        Else
                            sFile = .FileName
                        End If
                    End While
                End With
                If sFile.Length > 0 Then
                    txtFile.Text = sFile
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            If Not m_Loading Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' LoadSnapshot replaces SYSTEM_DB, so the program's own connection is closed during the load
    ''' and opened again afterwards, whatever the result.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sFile As String
        Dim Msg As String
        Dim ErrorMsg As String = ""
        Dim SnapToolVers As String = ""
        Dim Loaded As Boolean
        Try
            If m_Loading Then Exit Sub
            ' The text box can be typed into, so the path is checked again here: an empty path, a
            ' file missing on disk, or one of the tool's databases each shows a message and stops
            ' before any state changes.
            sFile = Trim(txtFile.Text)
            If sFile.Length = 0 Then
                Msg = "A snapshot file must be selected."
            ElseIf Not System.IO.File.Exists(sFile) Then
                Msg = "The selected file does not exist.  Please select a different file."
            ElseIf sFile = DEFAULT_DB Or sFile = SYSTEM_DB Then
                Msg = "The selected file is used by the tool and cannot be loaded.  Please select a different file."
            Else
                Msg = ""
            End If
            If Msg.Length > 0 Then
                MsgBox(Msg, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Invalid File")
                txtFile.Focus()
                Exit Sub
            End If

            SetLoadingState()
            m_ImportDB = New clsImportDB
            ' Progress events update the label and bar while LoadSnapshot runs.
            AddHandler m_ImportDB.LoadSnapshotProgress, AddressOf UpdateLoadStatus
            dbAccess.Disconnect()
            Try
                Loaded = m_ImportDB.LoadSnapshot(sFile, SYSTEM_DB, DEFAULT_DB, CURR_DB_VERSION, DB_PASSWD, _
                    chkDeviceData.Checked, chkSubnets.Checked, chkNetSettings.Checked, _
                    chkAddressBook.Checked, chkIgnoreList.Checked, ErrorMsg, SnapToolVers)
            Finally
                ' The reconnect runs even if LoadSnapshot throws; the exception then reaches the
                ' outer Catch and is logged, and no message box is shown.
                dbAccess.Connect()
            End Try

            If Loaded Then
                frmMaine.DefInstance.EnterSnapshotMode(sFile, SnapToolVers, True)
                ' Must come before Me.Close, otherwise the Closing handler sees m_Loading still
                ' True and cancels the close.
                SetNotLoadingState()
                Me.Close()
            Else
                SetNotLoadingState()
                ' LoadSnapshot fills ErrorMsg by reference; an empty one is replaced by a generic
                ' message.
                If ErrorMsg.Length = 0 Then ErrorMsg = "The snapshot file could not be loaded at this time."
                MsgBox(ErrorMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Load Snapshot")
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        Finally
            ' Resets the flag and controls after an exception; on the normal paths it repeats the
            ' earlier call.
            SetNotLoadingState()
        End Try
    End Sub
#End Region

#Region "Form Functions"
    Private Sub SetLoadingState()
        Try
            m_Loading = True
            cmdLoad.Enabled = False
            cmdCancel.Enabled = False
            gbFile.Enabled = False
            gbOptions.Enabled = False
            lblStatus.Visible = True
            ' Resetting to 0 keeps a previous run's position from showing.
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            Me.Cursor = Cursors.WaitCursor
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub SetNotLoadingState()
        Try
            m_Loading = False
            cmdLoad.Enabled = True
            cmdCancel.Enabled = True
            gbFile.Enabled = True
            gbOptions.Enabled = True
            lblStatus.Visible = False
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub UpdateLoadStatus(ByVal sender As Object, ByVal e As ProgressEventArgs)
        Try
            UpdateStatusDisplay(e.ProgressText, e.ProgressVal)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Delegate Sub UpdateStatusDelegate(ByVal StatusText As String, ByVal ProgressBarValue As Integer)
    Private Sub UpdateStatusDisplay(ByVal StatusText As String, ByVal ProgressBarValue As Integer)
        Try
            ' LoadSnapshotProgress may be raised off the UI thread; Invoke re-enters this method
            ' on the form's thread with the same arguments and waits until it finishes.
            If Me.InvokeRequired Then
                Me.Invoke(New UpdateStatusDelegate(AddressOf UpdateStatusDisplay), StatusText, ProgressBarValue)
            Else
                lblStatus.Text = StatusText
                ' Refresh repaints the label at once, because the UI thread may be busy inside
                ' LoadSnapshot and not handling paint messages.
                lblStatus.Refresh()
                ' A value outside the bar's Minimum to Maximum range makes the setter throw; the
                ' exception is caught and logged, and the label keeps its new text.
                ProgressBar1.Value = ProgressBarValue
            End If
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
#End Region

End Class
