''' <summary>
''' Pairs an integer value with its display text. Controls that show items through ToString display
''' the text, while ItemVal keeps the value.
''' </summary>
Public Class clsItemForList

    Protected m_ItemVal As Integer = 0
    Protected m_ItemDesc As String = ""

    Public Sub New(ByVal Value As Integer, ByVal Description As String)
        Try
            m_ItemVal = Value
            m_ItemDesc = Description
        Catch ex As Exception
            ErrorLog.WriteException(ex)
        End Try
    End Sub

    Public Overrides Function ToString() As String
        ' Returning the description lets a list control show the text while the code reads ItemVal
        ' from the selected item.
        Return ItemDesc
    End Function

    Public Property ItemVal() As Integer
        Get
            Return m_ItemVal
        End Get
        Set(ByVal Value As Integer)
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

End Class

' End of clsItemForList.vb
