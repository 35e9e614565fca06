' Shows the stored subnets when it loads and lets the user pick a starting action with radio
' buttons. The caller reads SelectedOption and HideNextTime after the form closes. Load resets
' both values, and OK maps the checked button to an option. Closing copies the hide checkbox into
' HideNextTime on every close path, including Cancel.
Option Strict On
Option Explicit On

Public Class frmStartup
    Inherits System.Windows.Forms.Form
#Region " Private Class Variables "
    ''' <summary>
    ''' Set only when the form closes, from the hide checkbox.
    ''' </summary>
    Public HideNextTime As Boolean = False
    Public Enum StartupOptions As Integer
        NoneSelected = 0
        PerformScan = 1
        EditNetworks = 2
        LoadSnapshot = 3
        EnterSnapshotMode = 4
    End Enum
    ''' <summary>
    ''' Stays NoneSelected after Cancel or closing the window, because only the OK handler changes
    ''' it.
    ''' </summary>
    Public SelectedOption As StartupOptions = StartupOptions.NoneSelected
#End Region
#Region " Constructor "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region
#Region " Private Event Handlers "
    Private Sub frmStartup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            Me.Text = WhoAmITitle
            FillSubnetBox()
            ' Reset here so a reused instance does not report an earlier choice.
            SelectedOption = StartupOptions.NoneSelected
            HideNextTime = False
        Catch Except As Exception
            ErrorLog.WriteException(Except)
        End Try
    End Sub

    Private Sub frmStartup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            HideNextTime = Me.chkHide.Checked
        Catch Except As Exception
            ErrorLog.WriteException(Except)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch Except As Exception
            ErrorLog.WriteException(Except)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If Me.rbScan.Checked = True Then
                SelectedOption = StartupOptions.PerformScan
            ElseIf Me.rbNetworks.Checked = True Then
                SelectedOption = StartupOptions.EditNetworks
            ElseIf Me.rbLoad.Checked = True Then
                SelectedOption = StartupOptions.LoadSnapshot
            ElseIf Me.rbSnapshot.Checked = True Then
                SelectedOption = StartupOptions.EnterSnapshotMode
            Else
                ' Reached when no radio button is checked.
                SelectedOption = StartupOptions.NoneSelected
            End If

        Catch Except As Exception
            ErrorLog.WriteException(Except)
        Finally
            ' Closing in Finally shuts the dialog even if reading the buttons throws, and Closing
            ' then records HideNextTime.
            Me.Close()
        End Try
    End Sub
#End Region
#Region " Private Class Methods "
    Private Function FillSubnetBox() As Boolean
        Dim mySubnets() As DataItems.dbSubnet
        Dim intLoop As Integer
        Dim intSubnetCount As Integer
        Dim bOK As Boolean

        Try
            bOK = False
            Me.lbSubnets.Items.Clear()
            ' GetSubnets fills both the array and the count. A False result leaves the list empty
            ' and makes this return False.
            If dbAccess.GetSubnets(mySubnets, intSubnetCount, clsDataAccess.SortOrder.SortAscending) = True Then
                If intSubnetCount > 0 Then
                    ' Loops by the returned count, not by the array length.
                    For intLoop = 0 To intSubnetCount - 1
                        Me.lbSubnets.Items.Add(mySubnets(intLoop).ToString)
                    Next intLoop
                End If
                bOK = True
            End If
            Return bOK
        Catch Except As Exception
            ErrorLog.WriteException(Except)
            Return bOK
        End Try
    End Function
#End Region
End Class
