' Holds one broadcast address entry as three string fields, each exposed through a plain get/set
' property with no checks or conversion.
Option Strict Off
Option Explicit On
Namespace DataItems
''' <summary>
''' One broadcast address entry. SeqNum is a string, so sorting by it is textual: "10" sorts before
''' "2".
''' </summary>
Public Class dbBroadSubnet

    ''' <summary>
    ''' Starts every field as an empty string, so properties read before assignment return "" rather
    ''' than Nothing.
    ''' </summary>
    Public Sub New()
        m_MacNum = ""
        m_BroadAddr = ""
        m_SeqNum = ""
    End Sub

    ''' <summary>
    ''' The backing fields are Protected, so a subclass can change them without going through the
    ''' setters.
    ''' </summary>
    Protected m_MacNum As String

    Public Property MacNum() As String
        Get
            Return m_MacNum
        End Get
        Set(ByVal Value As String)
            m_MacNum = Value
        End Set
    End Property

    Protected m_BroadAddr As String

    Public Property BroadAddr() As String
        Get
            Return m_BroadAddr
        End Get
        Set(ByVal Value As String)
            m_BroadAddr = Value
        End Set
    End Property

    Protected m_SeqNum As String

    Public Property SeqNum() As String
        Get
            Return m_SeqNum
        End Get
        Set(ByVal Value As String)
            ' Stores the value as given, so Nothing can still be assigned after construction.
            m_SeqNum = Value
        End Set
    End Property

End Class
End Namespace
