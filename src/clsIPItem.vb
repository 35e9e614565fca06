''' <summary>
''' Holds a MAC number and an IP address as a string pair. Both start as empty strings rather than
''' Nothing.
''' </summary>
Public Class clsIPItem

    Protected m_MacNum As String
    Protected m_IPAddr As String

    Public Sub New()
        m_MacNum = ""
        m_IPAddr = ""
    End Sub

    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property

    Public Property IPAddr() As String
        Get
            Return m_IPAddr
        End Get
        Set(ByVal Value As String)
            m_IPAddr = Value
        End Set
    End Property

End Class

' End of clsIPItem.vb
