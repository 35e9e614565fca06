''' <summary>
''' Keeps ListView sort state: the column, the direction, and whether the column holds numbers. It
''' applies that state by installing a ListViewItemComparer built from it. SortOnColumnClick is for
''' column-click handlers. It updates the state in PerformSortOnColumnClick, then calls
''' SortListView, which checks the column and installs or clears the comparer. The property setters
''' normalise their input.
''' </summary>
Public Class clsListViewSorter

    Protected m_ColumnForSort As Integer = 0
    Protected m_OrderForSort As SortOrder = SortOrder.Ascending
    Protected m_IsNumericColumn As Boolean = False

    Public Sub New()
        Try
            ColumnForSort = 0
            OrderForSort = SortOrder.Ascending
            IsNumericColumn = False
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder, ByVal numericCol As Boolean)
        Try
            ColumnForSort = column
            OrderForSort = order
            IsNumericColumn = numericCol
        Catch ex As Exception

        End Try
    End Sub

    Public Property ColumnForSort() As Integer
        Get
            Return m_ColumnForSort
        End Get
        Set(ByVal Value As Integer)
            ' A negative index is clamped to 0. An index past the last column is kept here and
            ' rejected later by SortListView.
            If Value < 0 Then
                m_ColumnForSort = 0
            Else
                m_ColumnForSort = Value
            End If
        End Set
    End Property

    Public Property IsNumericColumn() As Boolean
        Get
            Return m_IsNumericColumn
        End Get
        Set(ByVal Value As Boolean)
            m_IsNumericColumn = Value
        End Set
    End Property

    Public Property OrderForSort() As SortOrder
        Get
            Return m_OrderForSort
        End Get
        Set(ByVal Value As SortOrder)
            ' Any value outside the three named members, such as CType(7, SortOrder), is stored as
            ' None.
            If Value = SortOrder.Ascending _
                Or Value = SortOrder.Descending _
                Or Value = SortOrder.None _
            Then
                m_OrderForSort = Value
            Else
                m_OrderForSort = SortOrder.None
            End If
        End Set
    End Property

    Public Function SortListView(ByRef lv As ListView) As Boolean
        Dim fRet As Boolean

        Try
            fRet = False

            ' A ListView with no columns, or a sort column at or beyond Columns.Count (for example
            ' 3 when there are three columns), gets no comparer.
            If lv.Columns.Count > 0 _
                AndAlso ColumnForSort < lv.Columns.Count _
            Then
                ' Assigning a new comparer makes the ListView re-sort its items with the current
                ' column, order and numeric flag.
                lv.ListViewItemSorter = New ListViewItemComparer(ColumnForSort, OrderForSort, IsNumericColumn)
                fRet = True
            End If

            ' On failure the sorter is cleared, which removes any comparer left from an earlier
            ' valid sort.
            If Not fRet Then _
                lv.ListViewItemSorter = Nothing

            Return fRet
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Public Function SortOnColumnClick(ByRef lv As ListView, ByVal clickedColumn As Integer) As Boolean
        Dim result As Boolean

        Try
            result = PerformSortOnColumnClick(lv, clickedColumn, False)

            Return result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    Public Function SortOnColumnClick(ByRef lv As ListView, ByVal clickedColumn As Integer, _
                                      ByVal numericCol As Boolean) As Boolean
        Dim result As Boolean

        Try
            result = PerformSortOnColumnClick(lv, clickedColumn, numericCol)

            Return result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clicking a new column starts it ascending, and clicking the current sort column toggles it.
    ''' For example, after sorting on column 0, three clicks on column 2 give ascending, descending,
    ''' ascending. A stored order of None on the same column becomes Ascending.
    ''' </summary>
    Private Function PerformSortOnColumnClick(ByRef lv As ListView, ByVal clickedColumn As Integer, _
                                             ByVal numericCol As Boolean) As Boolean
        Dim result As Boolean = False

        Try

            IsNumericColumn = numericCol
            If clickedColumn <> ColumnForSort Then
                ColumnForSort = clickedColumn
                OrderForSort = SortOrder.Ascending
            ElseIf OrderForSort = SortOrder.Ascending Then
                OrderForSort = SortOrder.Descending
            Else
                OrderForSort = SortOrder.Ascending
            End If

            result = SortListView(lv)
            Return result
        Catch ex As Exception
            ErrorLog.WriteException(ex)
            Return False
        End Try
    End Function

End Class

Public Class ListViewItemComparer
    Implements IComparer

    Private m_col As Integer = 0
    Private m_order As SortOrder = SortOrder.Ascending
    Private m_numericCol As Boolean = False

    Public Sub New()
        ' nothing to do
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder, ByVal numericCol As Boolean)
        m_col = column
        m_order = order
        m_numericCol = numericCol
    End Sub

    ''' <summary>
    ''' Compares the two rows' sub-item text and negates the result for Descending. An order of None
    ''' compares as ascending. Both arguments must be ListViewItem, because GetSubItemText casts
    ''' them directly.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim result As Integer = -1
        Dim tempResult As Integer = -1
        If m_numericCol Then
            ' Val reads leading numeric text, so "12abc" counts as 12 and empty or non-numeric
            ' cells count as 0. "9" then sorts before "10", unlike in the text branch.
            tempResult = Decimal.Compare(CDec(Val(GetSubItemText(x))), CDec(Val(GetSubItemText(y))))
        Else
            tempResult = String.Compare(GetSubItemText(x), GetSubItemText(y))
        End If
        If m_order = SortOrder.Descending Then
            tempResult *= -1
        End If
        result = tempResult
        Return result
    End Function

    ''' <summary>
    ''' A row with fewer sub-items than the sort column sorts as an empty cell.
    ''' </summary>
    Private Function GetSubItemText(ByVal item As Object) As String
        Dim lvi As ListViewItem = DirectCast(item, ListViewItem)
        If m_col < lvi.SubItems.Count Then
            Return lvi.SubItems(m_col).Text
        End If
        Return String.Empty
    End Function
End Class

' End of clsListViewSorter.vb
