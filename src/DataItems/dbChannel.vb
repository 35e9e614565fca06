' Holds the settings of one channel on a box, carrying a MacNum and a channel number along with
' the dial code, automatic destination, caller ID name and number, codec type, busy and no-answer
' forwarding targets, ring count, a VOX flag and the receive and transmit volumes. Each value sits
' in a protected field behind a read/write property that stores its input without checks. Nothing
' here ties an instance to a dbBox object beyond sharing the MacNum text.
Option Strict Off
Option Explicit On
Namespace DataItems
Public Class dbChannel

    ''' <summary>
    ''' Strings start empty, numbers at 0 and VOX False, so a fresh channel has no forwarding
    ''' targets, no caller ID and a ring count of 0 until a caller fills them in.
    ''' </summary>
    Public Sub New()
        m_MacNum = ""
        m_Channel = 0
        m_DialCode = ""
        m_AutoDestination = ""
        m_CIDName = ""
        m_CIDNumber = ""
        m_CodecType = 0          'default
        m_FwdBusy = ""
        m_FwdNoAnswer = ""
        m_NumRings = 0
        m_VOX = False
        m_RecVol = 0
        m_XmtVol = 0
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

    ''' <summary>
    ''' Channel is only an integer, and nothing here checks it against the Channels count of a dbBox
    ''' with the same MacNum.
    ''' </summary>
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

    Protected m_AutoDestination As String

    Public Property AutoDestination() As String
        Get
            Return m_AutoDestination
        End Get
        Set(ByVal Value As String)
            m_AutoDestination = Value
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

    Protected m_CodecType As Integer

    Public Property CodecType() As Integer
        Get
            Return m_CodecType
        End Get
        Set(ByVal Value As Integer)
            m_CodecType = Value
        End Set
    End Property

    ''' <summary>
    ''' FwdBusy and FwdNoAnswer are separate strings, so emptying one clears only that case and
    ''' leaves the other as it was.
    ''' </summary>
    Protected m_FwdBusy As String

    Public Property FwdBusy() As String
        Get
            Return m_FwdBusy
        End Get
        Set(ByVal Value As String)
            m_FwdBusy = Value
        End Set
    End Property

    Protected m_FwdNoAnswer As String

    Public Property FwdNoAnswer() As String
        Get
            Return m_FwdNoAnswer
        End Get
        Set(ByVal Value As String)
            m_FwdNoAnswer = Value
        End Set
    End Property

    Protected m_NumRings As Integer

    Public Property NumRings() As Integer
        Get
            Return m_NumRings
        End Get
        Set(ByVal Value As Integer)
            m_NumRings = Value
        End Set
    End Property

    Protected m_VOX As Boolean

    Public Property VOX() As Boolean
        Get
            Return m_VOX
        End Get
        Set(ByVal Value As Boolean)
            m_VOX = Value
        End Set
    End Property

    ''' <summary>
    ''' RecVol and XmtVol are stored exactly as given, including negative values, because neither
    ''' setter applies a range.
    ''' </summary>
    Protected m_RecVol As Integer

    Public Property RecVol() As Integer
        Get
            Return m_RecVol
        End Get
        Set(ByVal Value As Integer)
            m_RecVol = Value
        End Set
    End Property

    Protected m_XmtVol As Integer

    Public Property XmtVol() As Integer
        Get
            Return m_XmtVol
        End Get
        Set(ByVal Value As Integer)
            m_XmtVol = Value
        End Set
    End Property


End Class
End Namespace
