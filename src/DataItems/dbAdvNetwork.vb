' Holds advanced network settings for one MacNum: a multicast control method as text and two ARP
' flags, each behind a read/write property with no validation.
Option Strict Off
Option Explicit On
Namespace DataItems
Public Class dbAdvNetwork

    Public Sub New()
        m_MacNum = ""
        ' New instances start with the text "UNICAST" and both ARP flags False; the setter accepts
        ' any string, so nothing here limits the value to a fixed set of methods.
        m_MultiCtlMethod = "UNICAST"
        m_MulticastArps = False
        m_SubnetArps = False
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


    Protected m_MultiCtlMethod As String

    Public Property MultiCtlMethod() As String
        Get
            Return m_MultiCtlMethod
        End Get
        Set(ByVal Value As String)
            m_MultiCtlMethod = Value
        End Set
    End Property


    Protected m_MulticastArps As Boolean

    Public Property MulticastArps() As Boolean
        Get
            Return m_MulticastArps
        End Get
        Set(ByVal Value As Boolean)
            m_MulticastArps = Value
        End Set
    End Property


    Protected m_SubnetArps As Boolean

    Public Property SubnetArps() As Boolean
        Get
            Return m_SubnetArps
        End Get
        Set(ByVal Value As Boolean)
            m_SubnetArps = Value
        End Set
    End Property
End Class
End Namespace
