''' <summary>
''' Carries a status message and a percentage with a progress event. The constructor sets both
''' values through the property setters and logs any exception instead of throwing it.
''' </summary>
Public Class ProgressEventArgs

    Inherits System.EventArgs

    Protected m_ProgressText As String = ""
    Protected m_ProgressVal As Integer = 0

    Public Sub New(ByVal ProgText As String, ByVal ProgVal As Integer)
        Try
            ProgressText = ProgText
            ProgressVal = ProgVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Property ProgressText() As String
        Get
            Return m_ProgressText
        End Get
        Set(ByVal Value As String)
            m_ProgressText = Value
        End Set
    End Property

    Public Property ProgressVal() As Integer
        Get
            Return m_ProgressVal
        End Get
        Set(ByVal Value As Integer)
            ' The value is clamped to 0–100, so -5 is stored as 0, 150 as 100, and 42 stays 42.
            If Value < 0 Then
                m_ProgressVal = 0
            ElseIf Value > 100 Then
                m_ProgressVal = 100
            Else
                m_ProgressVal = Value
            End If
        End Set
    End Property

End Class

' End of ProgressEventArgs.vb
