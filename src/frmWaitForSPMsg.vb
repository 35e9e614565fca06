''' <summary>
''' A fixed wait message with no control box. It closes itself on the first timer tick and does not
''' track the installer's state.
''' </summary>
Public Class frmWaitForSPMsg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub frmWaitForSPMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Display dialog message
            Label1.Text = ("Please wait while the .NET Framework Service Pack prepares to run." _
                & vbNewLine & vbNewLine _
                & "This may take several minutes.")

            ' Start timer
            Timer1.Interval = 8000
            ' The interval is 8000 ms, so the dialog shows for about 8 seconds, the same value the
            ' designer sets.
            Timer1.Enabled = True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' Hide dialog
            Timer1.Enabled = False
            Me.Close()
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

End Class

' End of frmWaitForSPMsg.vb
