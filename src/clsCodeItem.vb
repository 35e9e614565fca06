''' <summary>
''' Describes one code entry: its dial code, code type, current code, device MAC and IP address,
''' channel and device type. The constructor sets every string to empty, the type to UnknownCode,
''' the channel to 0 and the device type to -1. Implementing IComparable lets collections of these
''' items be sorted by dial code.
''' </summary>
Public Class clsCodeItem

    Implements IComparable

    Protected m_DialCode As String
    Protected m_CodeType As CodeTypes
    Protected m_CurrentCode As String
    Protected m_MacNum As String
    Protected m_IPAddr As String
    Protected m_Channel As Integer
    Protected m_DevType As Integer

    Public Sub New()
        m_DialCode = ""
        m_CodeType = CodeTypes.UnknownCode
        m_CurrentCode = ""
        m_MacNum = ""
        m_IPAddr = ""
        m_Channel = 0
        m_DevType = -1 ' Not specified
    End Sub

    Public Property DialCode() As String
        Get
            Return m_DialCode
        End Get
        Set(ByVal Value As String)
            m_DialCode = Value
        End Set
    End Property

    Public Property CodeType() As CodeTypes
        Get
            Return m_CodeType
        End Get
        Set(ByVal Value As CodeTypes)
            m_CodeType = Value
        End Set
    End Property

    Public Property CurrentCode() As String
        Get
            Return m_CurrentCode
        End Get
        Set(ByVal Value As String)
            m_CurrentCode = Value
        End Set
    End Property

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

    Public Property Channel() As Integer
        Get
            Return m_Channel
        End Get
        Set(ByVal Value As Integer)
            m_Channel = Value
        End Set
    End Property

    Public Property DevType() As Integer
        Get
            Return m_DevType
        End Get
        Set(ByVal Value As Integer)
            m_DevType = Value
        End Set
    End Property

    ''' <summary>
    ''' Items are ordered by DialCode using a case-insensitive text comparison, so "abc" against
    ''' "ABD" gives -1 and "abc" against "ABC" gives 0.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim ci As clsCodeItem
        Dim lRet As Integer

        Try
            If obj Is Nothing Then
                ' A Nothing argument ranks below any item, so it comes first in an ascending sort.
                lRet = 1
                Exit Try
            End If

            ci = DirectCast(obj, clsCodeItem)
            lRet = StrComp(Me.DialCode, ci.DialCode, CompareMethod.Text)

        Catch ex As Exception
            ErrorLog.WriteException(ex)
            ' An argument that is not a clsCodeItem fails the DirectCast. The failure is logged
            ' and the pair is reported as equal instead of throwing, so a sort keeps going.
            lRet = 0
        End Try
        Return lRet
    End Function

End Class

' End of clsCodeItem.vb
