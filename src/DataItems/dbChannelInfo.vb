' Holds a flattened view of one channel together with details of its box: the MacNum, box name,
' device type and static IP alongside the channel number, dial code and caller ID name and number.
' It repeats property names from dbBox and dbChannel but keeps no reference to either class, so
' changing one of those objects does not change an instance of this one; values must be copied in
' by whoever builds it.
Option Strict Off
Option Explicit On
Namespace DataItems
Public Class dbChannelInfo

    ''' <summary>
    ''' Every string starts empty, and DevType and Channel start at 0.
    ''' </summary>
    Public Sub New()
        m_MacNum = ""
        m_BoxName = ""
        m_DevType = 0
        m_StaticIP = ""
        m_Channel = 0
        m_DialCode = ""
        m_CIDName = ""
        m_CIDNumber = ""
    End Sub

    Protected m_MacNum As String

    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property


    Protected m_BoxName As String

    Public Property BoxName() As String
        Get
            Return m_BoxName
        End Get
        Set(ByVal Value As String)
            m_BoxName = Value
        End Set
    End Property


    Protected m_DevType As Integer

    Public Property DevType() As Integer
        Get
            Return m_DevType
        End Get
        Set(ByVal Value As Integer)
            m_DevType = Value
        End Set
    End Property


    ''' <summary>
    ''' The IP is held under the name StaticIP, where dbBox uses IPAddr, so code moving values
    ''' between the two must map those names by hand.
    ''' </summary>
    Protected m_StaticIP As String

    Public Property StaticIP() As String
        Get
            Return m_StaticIP
        End Get
        Set(ByVal Value As String)
            m_StaticIP = Value
        End Set
    End Property


    Protected m_Channel As Integer

    Public Property Channel() As Integer
        Get
            Return m_Channel
        End Get
        Set(ByVal Value As Integer)
            m_Channel = Value
        End Set
    End Property


    Protected m_DialCode As String

    Public Property DialCode() As String
        Get
            Return m_DialCode
        End Get
        Set(ByVal Value As String)
            m_DialCode = Value
        End Set
    End Property

    Protected m_CIDName As String

    Public Property CIDName() As String
        Get
            Return m_CIDName
        End Get
        Set(ByVal Value As String)
            m_CIDName = Value
        End Set
    End Property


    Protected m_CIDNumber As String

    Public Property CIDNumber() As String
        Get
            Return m_CIDNumber
        End Get
        Set(ByVal Value As String)
            m_CIDNumber = Value
        End Set
    End Property

End Class
End Namespace
