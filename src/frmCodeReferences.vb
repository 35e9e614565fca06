' Offers four choices (cancel, clear, modify or preserve) and reports the user's pick through the
' public Result field. Each button handler stores its ReferenceResult value in Result and then
' closes the form, so the caller reads Result once the form has closed. Exceptions in the load and
' click handlers are written to ErrorLog instead of being raised.
Imports VIP102Tool.modVIP102
Public Class frmCodeReferences
    Inherits System.Windows.Forms.Form

#Region "Windows Generated Form Code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Enum ReferenceResult As Integer
        CancelChanges = 0
        ClearCodes = 1
        ModifyCodes = 2
        PreserveCodes = 3
    End Enum

    ''' <summary>
    ''' The default is CancelChanges, so closing the form without pressing any of the four buttons
    ''' reports a cancel.
    ''' </summary>
    Public Result As ReferenceResult = ReferenceResult.CancelChanges

    ''' <summary>
    ''' This copies the icon from frmMaine's default instance and passes the form to CenterScreen; a
    ''' failure here is only logged, and the form still opens.
    ''' </summary>
    Private Sub frmCodeReferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = frmMaine.DefInstance.Icon
            CenterScreen(Me)
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Result is set before Close so the value is already in place when the caller resumes
            ' after the form closes.
            Me.Result = ReferenceResult.CancelChanges
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            Me.Result = ReferenceResult.ClearCodes
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModify.Click
        Try
            Me.Result = ReferenceResult.ModifyCodes
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub cmdPreserve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPreserve.Click
        Try
            Me.Result = ReferenceResult.PreserveCodes
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

End Class
