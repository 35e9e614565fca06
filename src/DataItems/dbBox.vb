' Holds the stored description of one box: its MacNum and IP address, name, model, device type,
' channel, input and relay counts, software and tool version numbers, scan and update state, log
' level, dial code length, time zone and startup revision. Every value sits in a protected field
' behind a read/write property that stores its input unchanged. The constructor starts strings
' empty, numbers at 0 and flags False, and ToString picks a display label from BoxName, with
' MacNum as the fallback.
Option Strict Off
Option Explicit On
Namespace DataItems
Public Class dbBox
    ''' <summary>
    ''' Giving every string an empty starting value lets ToString read BoxName.Length on a fresh
    ''' instance without hitting Nothing.
    ''' </summary>
    Public Sub New()
        m_MacNum = ""
        m_IPAddr = ""
        m_BoxName = ""
        m_Model = ""
        m_DevType = 0
        m_Channels = 0
        m_Inputs = 0
        m_Relays = 0
        m_SoftwareMajor = 0
        m_SoftwareMinor = 0
        m_ToolVersMajor = 0
        m_ToolVersMinor = 0
        m_ScanState = 0
        m_UpdateRequired = False
        m_ResetRequired = False
        m_LastUpdateName = ""
        m_LastUpdateTime = ""
        m_LogLevel = 0
        m_DialCodeLength = 0
        m_BoxTimeZone = 0
        m_StartupRev = ""

    End Sub

    ''' <summary>
    ''' Returns BoxName when it has text, otherwise MacNum. For example, a BoxName of "Lobby" gives
    ''' "Lobby", while a BoxName of "" gives the MacNum. If BoxName has been set to Nothing, reading
    ''' Length throws and the Catch returns MacNum instead, so a missing name does not raise an
    ''' error; the result is Nothing only when the MacNum it falls back to is itself Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            If (Me.BoxName.Length = 0) Then
                Return Me.MacNum
            Else
                Return Me.BoxName
            End If
        Catch ex As Exception
            Return Me.MacNum
        End Try
    End Function

#Region "dbBox Fields"

    ''' <summary>
    ''' The fields are Protected, so a derived class can change them directly and bypass the
    ''' property setters.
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

    Protected m_IPAddr As String

    Public Property IPAddr() As String
        Get
            Return m_IPAddr
        End Get
        Set(ByVal Value As String)
            m_IPAddr = Value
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

    Protected m_Model As String

    Public Property Model() As String
        Get
            Return m_Model
        End Get
        Set(ByVal Value As String)
            m_Model = Value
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

    Protected m_Channels As Integer

    Public Property Channels() As Integer
        Get
            Return m_Channels
        End Get
        Set(ByVal Value As Integer)
            m_Channels = Value
        End Set
    End Property

    Protected m_Inputs As Integer

    Public Property Inputs() As Integer
        Get
            Return m_Inputs
        End Get
        Set(ByVal Value As Integer)
            m_Inputs = Value
        End Set
    End Property

    Protected m_Relays As Integer

    Public Property Relays() As Integer
        Get
            Return m_Relays
        End Get
        Set(ByVal Value As Integer)
            m_Relays = Value
        End Set
    End Property

    ''' <summary>
    ''' The software version is kept as two separate integers, so ordering versions means comparing
    ''' SoftwareMajor first and SoftwareMinor only when the majors match; for example, (3, 10) ranks
    ''' above (3, 9), whereas the texts "3.10" and "3.9" would sort the other way.
    ''' </summary>
    Protected m_SoftwareMajor As Integer

    Public Property SoftwareMajor() As Integer
        Get
            Return m_SoftwareMajor
        End Get
        Set(ByVal Value As Integer)
            m_SoftwareMajor = Value
        End Set
    End Property

    Protected m_SoftwareMinor As Integer

    Public Property SoftwareMinor() As Integer
        Get
            Return m_SoftwareMinor
        End Get
        Set(ByVal Value As Integer)
            m_SoftwareMinor = Value
        End Set
    End Property


    Protected m_ToolVersMajor As Integer

    Public Property ToolVersMajor() As Integer
        Get
            Return m_ToolVersMajor
        End Get
        Set(ByVal Value As Integer)
            m_ToolVersMajor = Value
        End Set
    End Property

    Protected m_ToolVersMinor As Integer

    Public Property ToolVersMinor() As Integer
        Get
            Return m_ToolVersMinor
        End Get
        Set(ByVal Value As Integer)
            m_ToolVersMinor = Value
        End Set
    End Property

    Protected m_ScanState As Integer

    Public Property ScanState() As Integer
        Get
            Return m_ScanState
        End Get
        Set(ByVal Value As Integer)
            m_ScanState = Value
        End Set
    End Property

    ''' <summary>
    ''' UpdateRequired and ResetRequired are independent flags, and setting one never changes the
    ''' other.
    ''' </summary>
    Protected m_UpdateRequired As Boolean

    Public Property UpdateRequired() As Boolean
        Get
            Return m_UpdateRequired
        End Get
        Set(ByVal Value As Boolean)
            m_UpdateRequired = Value
        End Set
    End Property

    Protected m_ResetRequired As Boolean

    Public Property ResetRequired() As Boolean
        Get
            Return m_ResetRequired
        End Get
        Set(ByVal Value As Boolean)
            m_ResetRequired = Value
        End Set
    End Property

    Protected m_LastUpdateName As String

    Public Property LastUpdateName() As String
        Get
            Return m_LastUpdateName
        End Get
        Set(ByVal Value As String)
            m_LastUpdateName = Value
        End Set
    End Property


    ''' <summary>
    ''' The last update time is kept as text rather than a DateTime, so no parsing or time zone
    ''' handling happens here, and sorting by this property orders by characters, not by time.
    ''' </summary>
    Protected m_LastUpdateTime As String

    Public Property LastUpdateTime() As String
        Get
            Return m_LastUpdateTime
        End Get
        Set(ByVal Value As String)
            m_LastUpdateTime = Value
        End Set
    End Property


    ''' <summary>
    ''' LogLevel, DialCodeLength and BoxTimeZone are plain integers with no range check, and each
    ''' starts at 0 from the constructor.
    ''' </summary>
    Protected m_LogLevel As Integer

    Public Property LogLevel() As Integer
        Get
            Return m_LogLevel
        End Get
        Set(ByVal Value As Integer)
            m_LogLevel = Value
        End Set
    End Property


    Protected m_DialCodeLength As Integer

    Public Property DialCodeLength() As Integer
        Get
            Return m_DialCodeLength
        End Get
        Set(ByVal Value As Integer)
            m_DialCodeLength = Value
        End Set
    End Property


    Protected m_BoxTimeZone As Integer

    Public Property BoxTimeZone() As Integer
        Get
            Return m_BoxTimeZone
        End Get
        Set(ByVal Value As Integer)
            m_BoxTimeZone = Value
        End Set
    End Property

    Protected m_StartupRev As String

    Public Property StartupRev() As String
        Get
            Return m_StartupRev
        End Get
        Set(ByVal Value As String)
            m_StartupRev = Value
        End Set
    End Property


#End Region
End Class
End Namespace
