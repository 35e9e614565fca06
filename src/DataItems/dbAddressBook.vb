' Holds one address book entry as plain values: a numeric ID, a description, a host, a remote
' path, a user name and a default flag. Each value sits in a protected field behind a read/write
' property that stores whatever it is given without checks. The constructor starts every string
' empty, the ID at 0 and the flag False, so the getters return empty text rather than Nothing
' until a caller assigns Nothing.
Option Strict Off
Option Explicit On
Namespace DataItems
Public Class dbAddressBook

    Public Sub New()
        m_IDNum = 0
        m_Description = ""
        m_Host = ""
        m_RemotePath = ""
        m_UserName = ""
        m_IsDefault = False

    End Sub

    Protected m_IDNum As Integer

    Public Property IDNum() As Integer
        Get
            Return m_IDNum
        End Get
        Set(ByVal Value As Integer)
            m_IDNum = Value
        End Set
    End Property

    Protected m_Description As String

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    Protected m_Host As String

    Public Property Host() As String
        Get
            Return m_Host
        End Get
        Set(ByVal Value As String)
            m_Host = Value
        End Set
    End Property

    Protected m_RemotePath As String

    Public Property RemotePath() As String
        Get
            Return m_RemotePath
        End Get
        Set(ByVal Value As String)
            m_RemotePath = Value
        End Set
    End Property


    Protected m_UserName As String

    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
        End Set

    End Property


    ''' <summary>
    ''' Only this entry's flag is stored here, and nothing in this class clears it on other entries.
    ''' </summary>
    Protected m_IsDefault As Boolean

    Public Property IsDefault() As Boolean
        Get
            Return m_IsDefault
        End Get
        Set(ByVal Value As Boolean)
            m_IsDefault = Value
        End Set
    End Property

End Class
End Namespace
