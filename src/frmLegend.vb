''' <summary>
''' Shows a legend window that reopens where it was last closed. On close, the window's left and top
''' are saved under the application's settings. On load, SetLocationFromRegistry reads them back.
''' Selection in its list is cleared as soon as it happens.
''' </summary>
Public Class frmLegend

    Private Sub frmLegend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.Icon = frmMaine.DefInstance.Icon

            SetLocationFromRegistry()

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub frmLegend_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Save screen position/size.
        Try
            ' These keys are the same ones SetLocationFromRegistry reads, so the next load
            ' restores this position.
            SaveSetting(WhoAmITitle, "Settings", "LegendLeft", CStr(Me.Left))
            SaveSetting(WhoAmITitle, "Settings", "LegendTop", CStr(Me.Top))
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Try
            ' Clearing any new selection at once stops rows from staying highlighted.
            ListView1.SelectedItems.Clear()

        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub
    Private Function SetLocationFromRegistry() As Boolean
        Try

            ' With no saved value the default centers the form on the primary screen; for example,
            ' a 1920-wide screen and a 400-wide form give (1920 - 400) / 2 = 760.
            Dim l As Integer = CInt(GetSetting(WhoAmITitle, "Settings", "LegendLeft", (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2.0#))
            Dim t As Integer = CInt(GetSetting(WhoAmITitle, "Settings", "LegendTop", (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2.0#))
            ' A saved corner outside the primary screen, such as -1200 from a monitor to its left,
            ' is reset to 0 so the window opens on screen.
            If l < 0 Or l > Screen.PrimaryScreen.Bounds.Width Then
                l = 0
            End If
            If t < 0 Or t > Screen.PrimaryScreen.Bounds.Height Then
                t = 0
            End If

            Me.Left = l
            Me.Top = t
            Return True
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Class
