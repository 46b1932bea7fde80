''' <summary>
''' Orders UserListViewItems by the text in one column, either as plain text or, when sortNumeric is
''' set, as Long values. Compare returns m_order when x is greater, so passing 1 sorts ascending and
''' passing -1 sorts descending.
''' </summary>
Public Class UserListViewSorter(Of t As IUserObject)
    Implements IComparer

    Protected m_col As Integer
    Protected m_order As Integer
    Protected m_sortNumeric As Boolean

    Public Sub New(column As Integer, SortOrder As Integer, Optional sortNumeric As Boolean = False)
        m_col = column
        m_order = SortOrder
        m_sortNumeric = sortNumeric
    End Sub


    Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim listx As UserListViewItem(Of t) = TryCast(x, UserListViewItem(Of t))
        ' A non-list x sorts after y; a row that lacks the column counts as equal to anything, and
        ' this is checked before y is examined.
        If listx Is Nothing Then
            Return 1
        End If
        If listx.SubItems.Count <= m_col Then
            Return 0                    'return equal if no subitem at index
        End If

        Dim listy As UserListViewItem(Of t) = TryCast(y, UserListViewItem(Of t))
        If listy Is Nothing Then
            Return -1
        End If
        If listy.SubItems.Count <= m_col Then
            Return 0                    'return equal if no subitem at index
        End If

        Dim sx As String = listx.SubItems(m_col).Text
        Dim sy As String = listy.SubItems(m_col).Text

        Dim numx As Boolean = False
        Dim numy As Boolean = False
        If m_sortNumeric Then
            Dim ix As Long = 0
            Dim iy As Long = 0
            ' Texts that are a Long sort numerically and ahead of texts that are not; those sort
            ' as text. Numerically 9 < 10, but as text "10" < "9".
            numx = Long.TryParse(sx, ix)
            numy = Long.TryParse(sy, iy)
            ' With m_order = 1, comparing 25 with 100 returns -1; comparing 10 with abc also
            ' returns -1, because only x parses.
            If numx AndAlso numy Then
                If ix > iy Then
                    Return m_order
                ElseIf ix = iy Then
                    Return 0
                ElseIf ix < iy Then
                    Return m_order * -1
                End If
            ElseIf numx Then
                Return m_order * -1
            ElseIf numy Then
                Return m_order
            End If
        End If

        ' Reached when numeric sorting is off or neither text parses; uses VB string operators,
        ' which follow the project's Option Compare setting.
        If Not (numx OrElse numy) Then

            If sx > sy Then
                Return m_order
            ElseIf sx = sy Then
                Return 0
            ElseIf sx < sy Then
                Return m_order * -1
            End If
        End If

        Return 0                    'alles gleich

    End Function


End Class
