''' <summary>
''' Measures milliseconds with Environment.TickCount. StartTimer records start and clears finish,
''' and StopTimer records finish.
''' </summary>
Public Class clsTimer
    Dim start As Int32
    Dim finish As Int32

    Public Sub StartTimer()
        Try
            start = Environment.TickCount
            finish = 0
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Sub StopTimer()
        Try
            finish = Environment.TickCount
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public ReadOnly Property Elapsed() As Int32
        Get
            Try
                ' Zero means StopTimer has not run, so the time so far is measured instead; start
                ' 1000 and finish 1500 give 500.
                If finish = 0 Then
                    Elapsed = Math.Abs(Environment.TickCount - start)
                Else
                    Elapsed = Math.Abs(finish - start)
                End If
            Catch ex As Exception
                ErrorLog.WriteException(ex)
                ' Int32.MaxValue is returned when the calculation fails.
                Return Int32.MaxValue
            End Try

        End Get
    End Property

End Class
