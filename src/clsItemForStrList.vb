''' <summary>
''' Pairs a string value with its display text and an optional string tag. Exceptions in either
''' constructor are logged, not raised.
''' </summary>
Public Class clsItemForStrList

    Protected m_ItemVal As String = ""
    Protected m_ItemDesc As String = ""
    Protected m_ItemTag As String = ""

    Public Sub New(ByVal Value As String, ByVal Description As String)
        Try
            m_ItemVal = Value
            m_ItemDesc = Description
            ' The two-argument form leaves the tag empty instead of Nothing.
            m_ItemTag = ""
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Sub New(ByVal Value As String, ByVal Description As String, ByVal Tag As String)
        Try
            m_ItemVal = Value
            m_ItemDesc = Description
            m_ItemTag = Tag
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Overrides Function ToString() As String
        ' List controls that render items through ToString show the description, not the value or
        ' the tag.
        Return ItemDesc
    End Function

    Public Property ItemVal() As String
        Get
            Return m_ItemVal
        End Get
        Set(ByVal Value As String)
            m_ItemVal = Value
        End Set
    End Property

    Public Property ItemDesc() As String
        Get
            Return m_ItemDesc
        End Get
        Set(ByVal Value As String)
            m_ItemDesc = Value
        End Set
    End Property

    Public Property ItemTag() As String
        Get
            Return m_ItemTag
        End Get
        Set(ByVal Value As String)
            m_ItemTag = Value
        End Set
    End Property

End Class

' End of clsItemForStrList.vb
