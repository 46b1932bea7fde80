Imports ModelInterfaces
Imports IxsaLix.Diagnostics

Namespace Global.SipControls2

    ''' <summary>
    ''' Shows the nodes of a NodeTreeView as rows with columns. The hierarchy column shows the
    ''' levels and a +/- to open and close a node (click on it, double click, or the arrow keys).
    ''' Nodes can be dragged onto another tree, or within this one, where the target's view decides
    ''' whether and how to take them. The rows follow the view only when RebuildAndReloadRows is
    ''' called.
    ''' </summary>
    Public Class Tree
        Inherits UserControl

        ''' <summary>
        ''' Handlers set handled to True to keep the double click from opening or closing the node.
        ''' </summary>
        Public Event NodeDoubleClicked(ByVal nde As Node, ByRef handled As Boolean)
        ''' <summary>
        ''' Raised for selections made by the user, by SetSelected and by RemoveNodes, but not while
        ''' the tree rebuilds its rows or the grid moves its current cell by itself.
        ''' </summary>
        Public Event SelectionChanged()

        Protected m_view As NodeTreeView
        Protected m_columns As ColumnCollection
        ''' <summary>
        ''' WithEvents lets the grid's events reach the Handles clauses below.
        ''' </summary>
        Protected WithEvents m_grid As TreeGrid
        ''' <summary>The node of each row, in row order.</summary>
        Protected m_rows As New List(Of Node)
        ''' <summary>
        ''' Holds the nodes that the enabled filter greys; AddRows fills it and FillRow reads it.
        ''' </summary>
        Protected m_disabled As New HashSet(Of Node)
        ''' <summary>
        ''' When this is Nothing, no column shows levels, and no row gets the indent or the +/-.
        ''' </summary>
        Protected m_hierarchyColumn As Column
        Protected m_sortColumn As Column
        Protected m_sortDirection As SortingDirection = SortingDirection.None
        Protected m_filter As NodeFilter
        Protected m_enabledFilter As NodeFilter

        ''' <summary>
        ''' True while the tree itself changes rows or selection, so m_grid_SelectionChanged raises
        ''' no event for each single step.
        ''' </summary>
        Private m_rebuilding As Boolean
        ''' <summary>
        ''' A rectangle of the system drag size around the mouse-down point, and a drag starts only
        ''' when the pressed mouse leaves it; Empty means no drag is pending.
        ''' </summary>
        Private m_dragBox As Rectangle = Rectangle.Empty

        ''' <summary>
        ''' Blanks per level, so a node at level 2 is indented by 8 blanks.
        ''' </summary>
        Private Const IndentBlanks As Integer = 4

        ''' <summary>
        ''' The grid of the rows. A grid makes its first row current and selected when its handle is
        ''' made or its binding context changes; the tree keeps the rows the user selected.
        ''' </summary>
        Protected Class TreeGrid
            Inherits DataGridView

            ''' <summary>
            ''' True while the base class changes the current cell and selection by itself, so the
            ''' tree's selection handler ignores those changes.
            ''' </summary>
            Friend IsMovingByItself As Boolean

            Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
                IsMovingByItself = True
                Try
                    MyBase.OnHandleCreated(e)
                    CurrentCell = Nothing
                    ClearSelection()
                Finally
                    IsMovingByItself = False
                End Try
            End Sub

            Protected Overrides Sub OnBindingContextChanged(ByVal e As EventArgs)
                IsMovingByItself = True
                Try
                    MyBase.OnBindingContextChanged(e)
                    CurrentCell = Nothing
                    ClearSelection()
                Finally
                    IsMovingByItself = False
                End Try
            End Sub
        End Class

        ''' <summary>What one tree hands another in a drag.</summary>
        Private Class DragNodes
            ''' <summary>
            ''' Keeps the source tree, so the drop can tell a move within one tree from a copy and
            ''' can rebuild the source's rows afterwards.
            ''' </summary>
            Public Source As Tree
            Public Nodes() As Node
        End Class

        Public Sub New(ByVal view As NodeTreeView)
            MyBase.New()
            m_view = view
            m_columns = New ColumnCollection(Me)

            ' The grid is read-only and selects whole rows, several at once, and AllowDrop lets it
            ' receive DragOver and DragDrop; it has no columns until OnColumnAdded adds them.
            m_grid = New TreeGrid
            m_grid.Dock = DockStyle.Fill
            m_grid.ReadOnly = True
            m_grid.AllowUserToAddRows = False
            m_grid.AllowUserToDeleteRows = False
            m_grid.AllowUserToResizeRows = False
            m_grid.RowHeadersVisible = False
            m_grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            m_grid.MultiSelect = True
            m_grid.BackgroundColor = SystemColors.Window
            m_grid.BorderStyle = BorderStyle.None
            m_grid.CellBorderStyle = DataGridViewCellBorderStyle.None
            m_grid.AllowDrop = True
            Controls.Add(m_grid)
        End Sub

        Public ReadOnly Property View() As NodeTreeView
            Get
                Return m_view
            End Get
        End Property

        Public ReadOnly Property Columns() As ColumnCollection
            Get
                Return m_columns
            End Get
        End Property

        Friend Sub OnColumnAdded(ByVal col As Column)
            ' The first column added becomes the hierarchy column, and the rows are rebuilt
            ' because a grid without columns gets no rows.
            m_grid.Columns.Add(col.GridColumn)
            If m_hierarchyColumn Is Nothing Then m_hierarchyColumn = col
            RebuildAndReloadRows()
        End Sub

        ''' <summary>
        ''' Makes col the column that shows the levels (by default the first one).
        ''' </summary>
        Public Sub SetColH(ByVal col As Column, ByVal isHierarchy As Boolean)
            ' Clearing takes effect only for the current hierarchy column, so passing False for
            ' any other column changes nothing; reloading the values is enough, since only the
            ' indent text changes.
            If isHierarchy Then
                m_hierarchyColumn = col
            ElseIf m_hierarchyColumn Is col Then
                m_hierarchyColumn = Nothing
            End If
            ReloadRows()
        End Sub

#Region "Rows"

        ''' <summary>
        ''' Builds the rows anew from the view: the filter, the sort and the open nodes applied. The
        ''' selected nodes that still show stay selected.
        ''' </summary>
        Public Sub RebuildAndReloadRows()
            ' The selection is kept as nodes, because the rows those nodes stand in may move
            ' during the rebuild.
            Dim selected As New HashSet(Of Node)(GetSelected())
            ' The scroll position is kept by row number, not by node.
            Dim firstRow As Integer = m_grid.FirstDisplayedScrollingRowIndex

            m_rebuilding = True
            Try
                m_rows.Clear()
                m_disabled.Clear()
                ' A shown root is always open, or none of its children would show.
                If m_view.ShowRoot Then
                    m_rows.Add(m_view.Root)
                    m_view.Root.IsExpanded = True
                End If
                ' The root's children start with no matched or enabled parent, so each one is
                ' tested against the filters itself.
                AddRows(m_view.Root, False, False)

                m_grid.Rows.Clear()
                If m_rows.Count > 0 AndAlso m_grid.Columns.Count > 0 Then
                    ' Adds empty rows, one per node, which FillRow fills below; with no columns no
                    ' rows are added, and m_rows may then hold nodes that have no row.
                    m_grid.Rows.Add(m_rows.Count)
                End If
                ' the grid makes its first row current and selected by itself; only the nodes
                ' selected before stay so
                m_grid.CurrentCell = Nothing
                m_grid.ClearSelection()
                For i As Integer = 0 To m_grid.Rows.Count - 1
                    FillRow(i)
                    If selected.Contains(m_rows(i)) Then m_grid.Rows(i).Selected = True
                Next
                ' After filtering or closing a node there may be fewer rows, so an old index past
                ' the end is not restored.
                If firstRow >= 0 AndAlso firstRow < m_grid.Rows.Count Then
                    m_grid.FirstDisplayedScrollingRowIndex = firstRow
                End If
            Finally
                m_rebuilding = False
            End Try
        End Sub

        ''' <summary>
        ''' Shows the values of the nodes again, for rows whose nodes changed but stay in place.
        ''' </summary>
        Public Sub ReloadRows()
            ' Assumes the rows still match m_rows one to one; a change of filter, sort or open
            ' nodes needs RebuildAndReloadRows instead, and Invalidate repaints so that
            ' CellPainting runs again.
            For i As Integer = 0 To m_grid.Rows.Count - 1
                FillRow(i)
            Next
            m_grid.Invalidate()
        End Sub

        ''' <summary>
        ''' A node shows when it matches the filter, lies under a node that matches, or has a
        ''' loaded child that shows; its children show when it is open.
        ''' </summary>
        Private Sub AddRows(ByVal parent As Node, ByVal parentMatched As Boolean, ByVal parentEnabled As Boolean)
            ' For example, a filter matching B in A > B > C shows A, because its loaded child B
            ' matches, then B, and C once B is open, because matched passes down from B.
            For Each nde As Node In Sorted(parent.GetChilds())
                Dim matched As Boolean = parentMatched OrElse m_filter Is Nothing OrElse m_filter.Match(nde)
                ' With no filter, matched is already True, so the OrElse never calls
                ' HasMatchingChild with Nothing.
                If matched OrElse HasMatchingChild(nde, m_filter) Then
                    Dim enabled As Boolean = parentEnabled OrElse m_enabledFilter Is Nothing OrElse m_enabledFilter.Match(nde)
                    ' enabled can be False only when m_enabledFilter is set, and such a node stays
                    ' ungreyed when a loaded node below it matches.
                    If Not enabled AndAlso Not HasMatchingChild(nde, m_enabledFilter) Then m_disabled.Add(nde)
                    m_rows.Add(nde)
                    ' Children show only under an open node; matched and enabled pass down, so
                    ' everything under a match shows and everything under an enabled node stays
                    ' enabled.
                    If nde.IsExpanded Then AddRows(nde, matched, enabled)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Searches all loaded descendants, open or closed, depth first, and stops at the first
        ''' match; flt must not be Nothing.
        ''' </summary>
        Private Function HasMatchingChild(ByVal nde As Node, ByVal flt As NodeFilter) As Boolean
            For Each chld As Node In nde.GetChilds()
                If flt.Match(chld) OrElse HasMatchingChild(chld, flt) Then Return True
            Next
            Return False
        End Function

        Private Function Sorted(ByVal nodes() As Node) As IEnumerable(Of Node)
            ' Without a sort column or direction, the view's order stays; otherwise each set of
            ' siblings is sorted on its own, so the hierarchy is kept.
            If m_sortColumn Is Nothing OrElse m_sortDirection = SortingDirection.None Then Return nodes
            Dim cmp As New NodeComparer(m_sortColumn.ValueId)
            If m_sortDirection = SortingDirection.Desc Then
                Return nodes.OrderByDescending(Function(n) n, cmp)
            End If
            Return nodes.OrderBy(Function(n) n, cmp)
        End Function

        ''' <summary>
        ''' Numbers by their value, everything else as text whatever the case.
        ''' </summary>
        Private Class NodeComparer
            Implements IComparer(Of Node)
            Private m_valueId As Integer

            Public Sub New(ByVal valueId As Integer)
                m_valueId = valueId
            End Sub

            ''' <summary>
            ''' When either value is text or Nothing, both compare as text with case ignored and
            ''' Nothing as empty; otherwise both go through CDbl, so 9 sorts before 10, where as
            ''' text "10" would come first; a Boolean becomes -1 for True and 0 for False.
            ''' </summary>
            Public Function Compare(ByVal x As Node, ByVal y As Node) As Integer Implements IComparer(Of Node).Compare
                Dim a As Object = x.GetValue(m_valueId)
                Dim b As Object = y.GetValue(m_valueId)
                If TypeOf a Is String OrElse TypeOf b Is String OrElse a Is Nothing OrElse b Is Nothing Then
                    Return String.Compare(If(a Is Nothing, "", a.ToString()), If(b Is Nothing, "", b.ToString()), StringComparison.CurrentCultureIgnoreCase)
                End If
                Return CDbl(a).CompareTo(CDbl(b))
            End Function
        End Class

        Private Sub FillRow(ByVal i As Integer)
            ' The row index must be valid in both m_rows and the grid; the hierarchy column's
            ' value gets the indent in front, and CStr turns Nothing into an empty text.
            Dim nde As Node = m_rows(i)
            Dim row As DataGridViewRow = m_grid.Rows(i)
            For Each col As Column In m_columns
                Dim val As Object = col.GetCellValue(nde)
                If col Is m_hierarchyColumn Then val = Indent(nde) & CStr(val)
                row.Cells(col.Index).Value = val
            Next
            ' Both colours are set on every fill, and Color.Empty falls back to the grid's
            ' default, so a row reused for another node loses the colours it had before.
            If nde.IsHighlighted Then
                row.DefaultCellStyle.BackColor = Color.LightYellow
            Else
                row.DefaultCellStyle.BackColor = Color.Empty
            End If
            If m_disabled.Contains(nde) Then
                row.DefaultCellStyle.ForeColor = SystemColors.GrayText
            Else
                row.DefaultCellStyle.ForeColor = Color.Empty
            End If
        End Sub

        ''' <summary>
        ''' Blanks for the level, then "+ " for a closed node with children, "- " for an open one.
        ''' </summary>
        Private Function Indent(ByVal nde As Node) As String
            ' For example, an open node at level 1 with children gives four blanks and "- ", while
            ' a leaf gets two blanks so its text lines up with siblings that have a glyph; the
            ' shown root has level -1 and gets no blanks.
            Dim glyph As String = "  "
            If nde.HasChilds Then
                If nde.IsExpanded Then glyph = "- " Else glyph = "+ "
            End If
            Return New String(" "c, Math.Max(nde.Level, 0) * IndentBlanks) & glyph
        End Function

        Private Sub SetExpanded(ByVal nde As Node, ByVal expand As Boolean)
            ' Nothing is done when the node is already in the requested state or has nothing to
            ' open.
            If expand = nde.IsExpanded OrElse Not nde.HasChilds Then Return
            Try
                ' Children are loaded before the node is marked open, so a failed load leaves it
                ' closed; the error is reported and shown, and the rows are rebuilt either way.
                If expand Then nde.LoadChilds()
                nde.IsExpanded = expand
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
            RebuildAndReloadRows()
        End Sub

#End Region

#Region "Sort and filter"

        Public Sub Sort(ByVal colIndex As Integer, ByVal direction As SortingDirection)
            ' Only the column whose index matches gets the sort and the header glyph, and every
            ' other column loses its glyph; if no index matches, m_sortColumn stays Nothing and
            ' the rows keep the view's order.
            m_sortColumn = Nothing
            For Each col As Column In m_columns
                If col.Index = colIndex Then
                    m_sortColumn = col
                    col.SortDirection = direction
                    If direction = SortingDirection.Desc Then
                        col.GridColumn.HeaderCell.SortGlyphDirection = SortOrder.Descending
                    Else
                        col.GridColumn.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                    End If
                Else
                    col.GridColumn.HeaderCell.SortGlyphDirection = SortOrder.None
                End If
            Next
            m_sortDirection = direction
            RebuildAndReloadRows()
        End Sub

        ''' <summary>
        ''' Shows only the nodes down to maxLevel whose value of valueId contains text (and what
        ''' lies under them).
        ''' </summary>
        Public Sub Filter(ByVal valueId As Integer, ByVal text As String, ByVal maxLevel As Integer)
            ApplyFilter(New StringNodeFilter(valueId, text, maxLevel))
        End Sub

        ''' <summary>
        ''' Nothing shows every node.
        ''' </summary>
        Public Sub ApplyFilter(ByVal flt As NodeFilter)
            ' The filter only decides which rows show, while open and closed states stay on the
            ' nodes themselves.
            m_filter = flt
            RebuildAndReloadRows()
        End Sub

        ''' <summary>
        ''' Keeps every row but greys the nodes that do not match; Nothing greys none.
        ''' </summary>
        Public Sub ApplyFilterEnabled(ByVal flt As NodeFilter)
            m_enabledFilter = flt
            RebuildAndReloadRows()
        End Sub

#End Region

#Region "Selection"

        ''' <summary>
        ''' The nodes of the selected rows, in row order.
        ''' </summary>
        Public Function GetSelected() As Node()
            Dim lst As New List(Of Node)
            For i As Integer = 0 To m_grid.Rows.Count - 1
                ' The check on m_rows covers a grid whose row count is out of step with m_rows.
                If m_grid.Rows(i).Selected AndAlso i < m_rows.Count Then lst.Add(m_rows(i))
            Next
            Return lst.ToArray()
        End Function

        Public Sub SetSelected(ByVal nodes() As Node)
            ' Nodes without a row, because the filter hides them or they sit under a closed node,
            ' are skipped; the grid scrolls to the first selected row, and one SelectionChanged is
            ' raised at the end instead of one per row.
            Dim sel As New HashSet(Of Node)(nodes)
            Dim first As Integer = -1
            m_rebuilding = True
            Try
                m_grid.ClearSelection()
                For i As Integer = 0 To m_grid.Rows.Count - 1
                    If sel.Contains(m_rows(i)) Then
                        m_grid.Rows(i).Selected = True
                        If first < 0 Then first = i
                    End If
                Next
                If first >= 0 Then m_grid.FirstDisplayedScrollingRowIndex = first
            Finally
                m_rebuilding = False
            End Try
            RaiseEvent SelectionChanged()
        End Sub

        Public Sub SelectAll()
            ' The grid's own selection change reaches m_grid_SelectionChanged, which raises the
            ' tree's SelectionChanged.
            m_grid.SelectAll()
        End Sub

        Public Sub ClearSelection()
            m_grid.ClearSelection()
        End Sub

        ''' <summary>
        ''' Shows and selects a node that was just added to the view.
        ''' </summary>
        Public Sub AddAndScrollToNode(ByVal nde As Node)
            ' Rebuilding first gives the new node a row; if the filter hides it or its parent is
            ' closed, nothing gets selected.
            RebuildAndReloadRows()
            SetSelected(New Node() {nde})
        End Sub

        ''' <summary>
        ''' Takes the rows of the nodes, and of what lies under them, out of the tree; the view
        ''' keeps its nodes.
        ''' </summary>
        Public Sub RemoveNodes(ByVal nodes() As Node)
            Dim del As New HashSet(Of Node)(nodes)
            m_rebuilding = True
            Try
                ' The loop runs backwards so that RemoveAt does not shift rows still to be
                ' checked; each row's node and its parents are looked up in del, so removing A
                ' drops the rows of A, A > B and A > B > C, with grid row and m_rows entry removed
                ' together to stay aligned.
                For i As Integer = m_rows.Count - 1 To 0 Step -1
                    Dim nde As Node = m_rows(i)
                    While nde IsNot Nothing
                        If del.Contains(nde) Then
                            m_grid.Rows.RemoveAt(i)
                            m_rows.RemoveAt(i)
                            Exit While
                        End If
                        nde = nde.Parent
                    End While
                Next
            Finally
                m_rebuilding = False
            End Try
            RaiseEvent SelectionChanged()
        End Sub

        Private Sub m_grid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_grid.SelectionChanged
            If Not m_rebuilding AndAlso Not m_grid.IsMovingByItself Then RaiseEvent SelectionChanged()
        End Sub

#End Region

#Region "Mouse and keys"

        Private Function NodeAt(ByVal rowIndex As Integer) As Node
            ' Row index -1, which is the header, or any index past the last row gives Nothing.
            If rowIndex < 0 OrElse rowIndex >= m_rows.Count Then Return Nothing
            Return m_rows(rowIndex)
        End Function

        Private Sub m_grid_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles m_grid.CellMouseClick
            Dim nde As Node = NodeAt(e.RowIndex)
            ' Only left clicks on a node's row count.
            If nde Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim col As Column = m_columns.FirstOrDefault(Function(c) c.Index = e.ColumnIndex)
            If col Is Nothing Then Return
            If TypeOf col Is CheckBoxColumn Then
                ' SwapChecked reports whether the check changed, and only then is the row filled
                ' again.
                If DirectCast(col, CheckBoxColumn).SwapChecked(nde) Then FillRow(e.RowIndex)
            ElseIf col Is m_hierarchyColumn AndAlso nde.HasChilds Then
                ' a click on the +/- opens or closes the node
                Dim glyphEnd As Integer = TextRenderer.MeasureText(Indent(nde), m_grid.Font).Width
                ' The event's X is relative to the cell, so a click within the measured width of
                ' the indent text hits the +/-, while a click further right only selects.
                If e.X <= glyphEnd Then SetExpanded(nde, Not nde.IsExpanded)
            End If
        End Sub

        Private Sub m_grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_grid.CellDoubleClick
            Dim nde As Node = NodeAt(e.RowIndex)
            If nde Is Nothing Then Return
            Dim handled As Boolean = False
            RaiseEvent NodeDoubleClicked(nde, handled)
            ' Unless a handler set handled, the double click opens or closes the node.
            If Not handled Then SetExpanded(nde, Not nde.IsExpanded)
        End Sub

        Private Sub m_grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_grid.KeyDown
            If m_grid.CurrentCell Is Nothing Then Return
            Dim nde As Node = NodeAt(m_grid.CurrentCell.RowIndex)
            If nde Is Nothing Then Return
            ' Right opens and Left closes the current row's node, and Handled keeps the grid from
            ' also moving the current cell.
            If e.KeyCode = Keys.Right Then
                SetExpanded(nde, True)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Left Then
                SetExpanded(nde, False)
                e.Handled = True
            End If
        End Sub

        Private Sub m_grid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles m_grid.ColumnHeaderMouseClick
            Dim col As Column = m_columns.FirstOrDefault(Function(c) c.Index = e.ColumnIndex)
            If col Is Nothing OrElse Not col.IsSortable Then Return
            ' A click on the column sorted ascending sorts it descending; any other click,
            ' including one on a descending column, sorts ascending.
            If m_sortColumn Is col AndAlso m_sortDirection = SortingDirection.Asc Then
                Sort(e.ColumnIndex, SortingDirection.Desc)
            Else
                Sort(e.ColumnIndex, SortingDirection.Asc)
            End If
        End Sub

        ''' <summary>
        ''' Rows whose node cannot be checked show no check box.
        ''' </summary>
        Private Sub m_grid_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles m_grid.CellPainting
            Dim nde As Node = NodeAt(e.RowIndex)
            If nde Is Nothing Then Return
            Dim col As CheckBoxColumn = TryCast(m_columns.FirstOrDefault(Function(c) c.Index = e.ColumnIndex), CheckBoxColumn)
            ' Only the background is painted, in the selected colour when the row is selected, and
            ' Handled skips the grid's own check box.
            If col IsNot Nothing AndAlso Not col.Selection.CanCheck(nde) Then
                e.PaintBackground(e.CellBounds, m_grid.Rows(e.RowIndex).Selected)
                e.Handled = True
            End If
        End Sub

#End Region

#Region "Drag and drop"

        Private Sub m_grid_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles m_grid.CellMouseDown
            If e.Button = MouseButtons.Left AndAlso e.RowIndex >= 0 Then
                ' The mouse position is taken in grid coordinates, since the event's X and Y are
                ' relative to the cell; header clicks and other buttons clear the box.
                Dim pt As Point = m_grid.PointToClient(Control.MousePosition)
                Dim sz As Size = SystemInformation.DragSize
                m_dragBox = New Rectangle(pt.X - sz.Width \ 2, pt.Y - sz.Height \ 2, sz.Width, sz.Height)
            Else
                m_dragBox = Rectangle.Empty
            End If
        End Sub

        Private Sub m_grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_grid.MouseUp
            ' Cleared so that a later move without a press starts no drag.
            m_dragBox = Rectangle.Empty
        End Sub

        Private Sub m_grid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_grid.MouseMove
            ' A drag starts once per press, because the box is cleared before DoDragDrop, which
            ' blocks until the drop ends; with nothing selected there is nothing to drag.
            If e.Button <> MouseButtons.Left OrElse m_dragBox.IsEmpty OrElse m_dragBox.Contains(e.Location) Then Return
            m_dragBox = Rectangle.Empty
            Dim nodes() As Node = GetSelected()
            If nodes.Length = 0 Then Return
            Dim data As New DragNodes
            data.Source = Me
            data.Nodes = nodes
            m_grid.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
        End Sub

        ''' <summary>
        ''' The target of a drop at a screen point: a row's node (before it in the row's upper
        ''' quarter, after it in the lower quarter, else on it), or the root below the rows.
        ''' </summary>
        Private Sub GetDropTarget(ByVal screenX As Integer, ByVal screenY As Integer, ByRef target As Node, ByRef pos As InsertPos)
            ' DragEventArgs give screen coordinates; for a row 20 pixels high starting at Y 100, Y
            ' 100 to 104 is before the node, 116 to 119 after it, and the rest on it, while any
            ' point off the rows, such as empty space or the header, targets the root with eOn.
            Dim pt As Point = m_grid.PointToClient(New Point(screenX, screenY))
            Dim hit As DataGridView.HitTestInfo = m_grid.HitTest(pt.X, pt.Y)
            target = NodeAt(hit.RowIndex)
            If target Is Nothing Then
                target = m_view.Root
                pos = InsertPos.eOn
                Return
            End If
            Dim rect As Rectangle = m_grid.GetRowDisplayRectangle(hit.RowIndex, False)
            If pt.Y < rect.Top + rect.Height \ 4 Then
                pos = InsertPos.eBefore
            ElseIf pt.Y > rect.Bottom - rect.Height \ 4 Then
                pos = InsertPos.eAfter
            Else
                pos = InsertPos.eOn
            End If
        End Sub

        Private Sub m_grid_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_grid.DragOver
            ' There is no effect unless the data is a DragNodes and this tree's view accepts the
            ' nodes at that target; a drop within one tree shows as a move, and one from another
            ' tree as a copy.
            e.Effect = DragDropEffects.None
            Dim data As DragNodes = TryCast(e.Data.GetData(GetType(DragNodes)), DragNodes)
            If data Is Nothing Then Return
            Dim target As Node = Nothing
            Dim pos As InsertPos
            GetDropTarget(e.X, e.Y, target, pos)
            If m_view.CanInsertNodes(target, pos, data.Nodes, data.Source.View) Then
                If data.Source Is Me Then e.Effect = DragDropEffects.Move Else e.Effect = DragDropEffects.Copy
            End If
        End Sub

        Private Sub m_grid_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles m_grid.DragDrop
            Dim data As DragNodes = TryCast(e.Data.GetData(GetType(DragNodes)), DragNodes)
            If data Is Nothing Then Return
            Dim target As Node = Nothing
            Dim pos As InsertPos
            GetDropTarget(e.X, e.Y, target, pos)
            Try
                ' The view does the insertion; an error is reported and shown, and both trees
                ' rebuild anyway, since the source's nodes may have moved.
                m_view.InsertNodesInto(target, pos, data.Nodes, data.Source.View)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
            RebuildAndReloadRows()
            If data.Source IsNot Me Then data.Source.RebuildAndReloadRows()
        End Sub

#End Region

    End Class

End Namespace
