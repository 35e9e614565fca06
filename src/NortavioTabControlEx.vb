Option Strict On
Option Explicit On

Namespace NortavioTabControlEx

    ''' <summary>
    ''' The main window's tab control: a TabControl that asks before the selected tab changes, so
    ''' the hosted form can save its data first and keep its tab when that fails.
    ''' </summary>
    Public Class NortavioTabControlEx
        Inherits System.Windows.Forms.TabControl

        ''' <summary>
        ''' Raised before the selected tab changes; setting Cancel keeps the current tab.
        ''' </summary>
        Public Event SelectedIndexChanging(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Protected Overrides Sub OnSelecting(ByVal e As System.Windows.Forms.TabControlCancelEventArgs)
            Dim Args As New System.ComponentModel.CancelEventArgs(e.Cancel)

            Try
                RaiseEvent SelectedIndexChanging(Me, Args)
                e.Cancel = Args.Cancel
            Catch ex As Exception
                ErrorLog.WriteException(ex)
            End Try
            MyBase.OnSelecting(e)
        End Sub

    End Class

End Namespace
