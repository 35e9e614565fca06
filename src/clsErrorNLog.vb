''' <summary>
''' Two event-argument classes that carry data to event handlers. IPDataItem holds a set of network
''' address strings (MacNum, IPAddr, NetMask, Gateway, CurrentIP) plus a DataWasSet flag, all
''' through plain get/set properties. ScanEventArgs carries one status string given to its
''' constructor.
''' </summary>
Public Class IPDataItem
    Inherits EventArgs
    ''' <summary>
    ''' Every string field starts as an empty string rather than Nothing, so its getter returns ""
    ''' until a value is assigned.
    ''' </summary>
    Protected m_MacNum As String = ""
    Protected m_IPAddr As String = ""
    Protected m_NetMask As String = ""
    Protected m_Gateway As String = ""
    Protected m_CurrentIP As String = ""
    ''' <summary>
    ''' No setter here changes this flag, so callers must set DataWasSet themselves.
    ''' </summary>
    Protected m_DataWasSet As Boolean = False

    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal value As String)
            m_MacNum = value
        End Set
    End Property
    Public Property IPAddr() As String
        Get
            Return m_IPAddr
        End Get
        Set(ByVal value As String)
            m_IPAddr = value
        End Set
    End Property
    Public Property NetMask() As String
        Get
            Return m_NetMask
        End Get
        Set(ByVal value As String)
            m_NetMask = value
        End Set
    End Property
    Public Property Gateway() As String
        Get
            Return m_Gateway
        End Get
        Set(ByVal value As String)
            m_Gateway = value
        End Set
    End Property
    Public Property CurrentIP() As String
        Get
            Return m_CurrentIP
        End Get
        Set(ByVal value As String)
            m_CurrentIP = value
        End Set
    End Property
    Public Property DataWasSet() As Boolean
        Get
            Return m_DataWasSet
        End Get
        Set(ByVal value As Boolean)
            m_DataWasSet = value
        End Set
    End Property

End Class

Public Class ScanEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' A public field rather than a property, filled once by the constructor.
    ''' </summary>
    Public ScanStatus As String
    Public Sub New(ByVal StatusInfo As String)
        ' Any exception here goes to ErrorLog.WriteException and is not rethrown.
        Try
            ScanStatus = StatusInfo
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try

    End Sub
End Class
