''' <summary>
''' Pairs a conflict type with a human-readable description. Exceptions in the constructor are
''' logged, not raised.
''' </summary>
Public Class clsConflictItem

    Protected m_TypeID As ConflictTypes
    Protected m_Description As String = ""

    Public Sub New(ByVal TypeVal As ConflictTypes, ByVal DescVal As String)
        Try
            m_TypeID = TypeVal
            m_Description = DescVal
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Overrides Function ToString() As String
        ' Controls that display objects through ToString, such as a ListBox, show the description.
        Return Description
    End Function

    Public Property TypeID() As ConflictTypes
        Get
            Return m_TypeID
        End Get
        Set(ByVal Value As ConflictTypes)
            m_TypeID = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

End Class

' End of clsConflictItem.vb
