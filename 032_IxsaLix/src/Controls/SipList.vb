' Shows a scrollable list of rows under a header of columns and draws only the rows that fit in
' the visible area. Row data lives in RowValues and column data in ColValues, both read by index 0
' to Count-1. Row controls are pooled in mRowPanelList, and IsUsed marks which ones are on screen.
' Every scroll, resize or refresh goes through ScrollRows, which moves the shown rows, returns
' rows that left the view to the pool, fills any gaps from RowValues and then syncs the scroll
' bar. Mouse and key events from every child control are routed into one selection and scrolling
' path, using shared Shift and Control flags.
Imports IxsaLix.Collections

Namespace Controls
Public Class SipList
    Inherits UserControl

    '********* For Extension *********
    Public ColValues As New ColumnInfoList 'Contains ColumnInformations for displaying
    ''' <summary>
    ''' Most loops read RowValues(i) for i from 0 to Count-1, and neighbours are found by adding or
    ''' subtracting 1 from a key, so keys must run without gaps from 0.
    ''' </summary>
    Public RowValues As New RowInfoList 'Contains all RowInformations

    ''' <summary>
    ''' Pool of every row control created so far, both displayed and idle; GetUnusedRow takes idle
    ''' ones from it and ClearRowPanel disposes all of them.
    ''' </summary>
    Private mRowPanelList As New List(Of SipListRow) 'Contains all created RowPanels
    ''' <summary>
    ''' Controls that already got handlers in Ctrl_ControlAdded, so a pooled row that is added to
    ''' the panel again is not hooked twice.
    ''' </summary>
    Private mRowEventSetList As New List(Of Control) 'Contains all Controls which contains RowEventHandlers
    Private mFirstDisplayedIndex As Integer = 0
    ''' <summary>
    ''' Passed to Activator.CreateInstance, so it must be SipListRow or a subclass with a
    ''' parameterless constructor.
    ''' </summary>
    Private mRowType As Type = GetType(SipListRow)

    Private WithEvents mScrollBar As New VScrollBar 'ScrollBar for Displaying the Selection Position
    Protected WithEvents mColumnPanel As New SipListColumnPanel 'Represents the Column Panel containing Column Headers

    Protected mSeparatePanel As New Panel 'Panel for a Seperation Line between Column Header and Row Panel
    Protected mRowPanel As New Panel 'Represents the Panel containing all Row Panels

    ''' <summary>
    ''' Anchor for Shift range selection; only a plain click sets it, so arrow-key moves leave it
    ''' where it was.
    ''' </summary>
    Private mSelectedRow As Long = 0 'Index of SelectedRow (for SelectedRange if Shift-Key is pressed)
    Private mControl As Boolean = False 'is true if Control-Key is pressed
    Private mShift As Boolean = False 'is true if Shift-Key is pressed

    Public Sub New()
        MyBase.New()
        Init(mRowType)
    End Sub
    Public Sub New(ByVal inType As Type)
        MyBase.New()
        Init(inType)
    End Sub


    ''' <summary>
    ''' WinForms docks the last added control first, so the scroll bar takes the full right edge,
    ''' the header and separator stack at the top, and mRowPanel, added first, fills what is left.
    ''' </summary>
    Public Sub Init(ByVal inType As Type)
        mRowType = inType
        Me.BackColor = Color.White

        mColumnPanel.Dock = DockStyle.Top
        mColumnPanel.Height = 22
        mRowPanel.Dock = DockStyle.Fill
        mScrollBar.Dock = DockStyle.Right
        mSeparatePanel.Dock = DockStyle.Top
        mSeparatePanel.Height = 10
        mSeparatePanel.BackColor = Color.White

        Me.Controls.Add(mRowPanel)
        Me.Controls.Add(mSeparatePanel)
        Me.Controls.Add(mColumnPanel)
        Me.Controls.Add(mScrollBar)
    End Sub

    Public Sub SetBGImage(ByVal inImg As Image)
        mRowPanel.BackgroundImage = inImg
        mRowPanel.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Looks up ColValues by key from Count-1 down to 0 and rebuilds the header from scratch.
    ''' </summary>
    Public Sub InitColumns()
        mColumnPanel.Controls.Clear()
        For i As Integer = ColValues.Count - 1 To 0 Step -1
            mColumnPanel.Add(ColValues(i))
        Next
        mColumnPanel.PerformColumnResize()

    End Sub

    Public Sub Clear()
        ClearRowPanel()
        RowValues.Clear()
        SetScrollBar()
    End Sub
    ''' <summary>
    ''' Every pooled row is disposed, not just the shown ones, so the next GetRowPanel calls always
    ''' build fresh rows through CreateNewRow.
    ''' </summary>
    Private Sub ClearRowPanel()
        Dim rows() As SipListRow = mRowPanelList.ToArray()
        mRowPanelList.Clear()
        For Each r As SipListRow In rows
            r.Dispose()
            mRowPanel.Controls.Remove(r)
        Next
    End Sub
    ''' <summary>
    ''' Lays the rows out again without shifting them, for example after data or size changes.
    ''' </summary>
    Public Sub UpdateRows()
        ScrollRows(0)
    End Sub

    ''' <summary>
    ''' A positive px moves content down (view scrolls up) and a negative px moves it up. The steps
    ''' must run in this order: move first, then drop rows that left the view so they return to the
    ''' pool, then fill gaps with reused rows, and only then size the scroll bar from the final
    ''' positions.
    ''' </summary>
    Private Sub ScrollRows(ByVal px As Integer)
        MoveRows(px)
        RemoveRowsOutOfRange()
        AddRowsToEmptySpace()
        SetScrollBar()
        UpdateRowWidth()
        mColumnPanel.PerformColumnResize()
    End Sub


    Private Sub MoveRows(ByVal px As Integer)
        Dim top As Integer = 0

        ' Absolute size of the shift, used only to decide whether a jump is longer than one
        ' screen.
        Dim locpx As Integer = IIf(px < 0, px * -1, px)

        Dim moveRow As Boolean = True
        Dim rows() As SipListRow = GetRowList()
        ' For a jump longer than the panel, stepping the shown rows would leave nothing on screen,
        ' so the view is rebuilt around the target offset and the rows are not shifted again.
        If locpx > mRowPanel.Height Then
            ShowRowAtPosition(rows, px)
            rows = GetRowList()
            moveRow = False
        End If
        If rows.Length <= 0 Then
            Exit Sub
        End If
        ' All shown rows start at index 0 and fit inside the panel, so they stay pinned to the
        ' top.
        If GetAllRowsHeight() < mRowPanel.Height And rows(0).Index = 0 Then
            top = 0
        ElseIf (rows(0).Index = 0 And rows(0).Top + px > 0) Then
            top = 0
        ElseIf (IsEndOfList(rows) And rows(rows.Length - 1).Bottom + px < mRowPanel.Height) Then
            Dim r As SipListRow = rows(rows.Length - 1)
            If r.Top = mRowPanel.Height - RowValues(r.Index).Height Then
                Exit Sub
            End If
            ClearRowPanel()
            mRowPanel.Controls.Add(GetRowPanel(r.Index, mRowPanel.Height - RowValues(r.Index).Height))
            Exit Sub
        Else
            top = rows(0).Top + px
        End If
        ' Rows are placed one after another from the new top, and width and height are refreshed
        ' from the panel and RowValues.
        If moveRow Then
            For Each r As SipListRow In rows
                r.Top = top
                r.Width = mRowPanel.Width
                r.Height = RowValues(r.Index).Height
                top = top + r.Height
            Next
        End If

    End Sub

    ''' <summary>
    ''' Needs at least one shown row. actHeight becomes the pixels of content above the panel top,
    ''' and endHeight becomes that amount minus px. Example with 20 px rows, first shown row 3 at
    ''' Top -5 and px -300: actHeight is 60+5=65 and endHeight is 365. Row 18 is the first whose end
    ''' (380) passes 365, so it is placed alone at 360-365=-5.
    ''' </summary>
    Private Sub ShowRowAtPosition(ByVal rows() As SipListRow, ByVal px As Integer)
        Dim actHeight As Integer = 0
        Dim endHeight As Integer = 0
        Dim rowHeight As Integer = 0
        For i As Integer = 0 To RowValues.Count - 1
            Dim act As SipRowInfo = RowValues(i)
            If i < rows(0).Index Then
                actHeight += act.Height
            End If
            If i = rows(0).Index Then
                actHeight += rows(0).Top * -1
                endHeight = actHeight + (px * -1)
                Exit For
            End If
        Next

        For i As Integer = 0 To RowValues.Count - 1
            Dim act As SipRowInfo = RowValues(i)
            rowHeight += act.Height
            If rowHeight > endHeight Then
                ClearRowPanel()
                mRowPanel.Controls.Add(GetRowPanel(i, rowHeight - act.Height - endHeight))
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns how many pixels of content lie above the panel top, counted from the topmost shown
    ''' row, for example row 3 at Top -5 with 20 px rows gives 65. Needs at least one shown row.
    ''' </summary>
    Private Function GetActRowPos() As Integer
        Dim actHeight As Integer = 0
        Dim rows() As SipListRow = GetRowList()
        For i As Integer = 0 To RowValues.Count - 1
            Dim act As SipRowInfo = RowValues(i)
            If i < rows(0).Index Then
                actHeight += act.Height
            End If
            If i = rows(0).Index Then
                actHeight += rows(0).Top * -1
                Exit For
            End If
        Next
        Return actHeight
    End Function

    ''' <summary>
    ''' True when the bottom-most shown row is the last entry in RowValues.
    ''' </summary>
    Private Function IsEndOfList(ByVal rows() As SipListRow) As Boolean
        Return rows(rows.Length - 1).Index = RowValues.Count - 1
    End Function

    Private Sub RemoveRowsOutOfRange()
        Dim rows As SipListRow() = GetRowList()
        For Each r As SipListRow In rows
            ' A row is removed only when it is wholly outside the view: its top is below the panel
            ' or its bottom is at or above 0. It is marked unused so GetRowPanel can take it
            ' again.
            If r.Top > mRowPanel.Height Or r.Top + r.Height <= 0 Then
                r.IsUsed = False
                mRowPanel.Controls.Remove(r)
            End If
        Next
    End Sub

    Private Sub AddRowsToEmptySpace()
        AddRowsAbove()
        AddRowsBelow()
    End Sub

    ''' <summary>
    ''' The backward loop ends on rows(0), leaving top and idx at the topmost shown row. Rows with
    ''' lower keys are then stacked upward until the gap above is filled or key -1 is reached.
    ''' Nothing is added when no rows are shown.
    ''' </summary>
    Private Sub AddRowsAbove()
        Dim rows As SipListRow() = GetRowList()
        Dim top As Integer = mRowPanel.Height
        Dim idx As Integer = -1
        If rows.Length > 0 Then
            For i As Integer = rows.Length - 1 To 0 Step -1
                Dim r As SipListRow = rows(i)
                top = r.Top
                idx = r.Index
            Next
            While top > 0
                idx = idx - 1
                If Not RowValues.ContainsKey(idx) Then
                    Exit While
                Else
                    top = top - RowValues(idx).Height
                    mRowPanel.Controls.Add(GetRowPanel(idx, top))
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' top is advanced to the bottom of the last shown row and idx to that row's index. With no
    ''' rows shown, idx stays -1 and top 0, so an empty panel is filled from key 0 at the top.
    ''' </summary>
    Private Sub AddRowsBelow()
        Dim rows As SipListRow() = GetRowList()
        Dim idx As Integer = -1
        Dim top As Integer = 0
        If rows.Length > 0 Then
            top = rows(0).Top
        End If
        For Each r As SipListRow In rows
            top = top + r.Height
            idx = r.Index
        Next
        While top < mRowPanel.Height
            idx = idx + 1
            If Not RowValues.ContainsKey(idx) Then
                Exit While
            Else
                mRowPanel.Controls.Add(GetRowPanel(idx, top))
                top = top + RowValues(idx).Height
            End If
        End While
    End Sub

    ''' <summary>
    ''' Reuses an idle pooled row if there is one, otherwise builds a new one. A reused row gets its
    ''' cell widths from the current header, while a new row gets its cells from ColValues.
    ''' </summary>
    Private Function GetRowPanel(ByVal idx As Integer, ByVal top As Integer) As SipListRow
        Dim row As SipListRow = Nothing
        SyncLock Me
            row = GetUnusedRow()

            If row Is Nothing Then
                row = CreateNewRow(idx, top)
            Else
                row.Index = idx
                row.Top = top
                row.SetInfo(RowValues(idx))
                AjustRowCells(mColumnPanel.GetColumnInfos, New SipListRow() {row})
                mRowPanel.Controls.Add(row)
            End If

            row.IsUsed = True
        End SyncLock

        Return row
    End Function

    Private Function CreateNewRow(ByVal idx As Integer, ByVal top As Integer) As SipListRow
        ' The new row is only added to the pool here; the caller adds it to mRowPanel.
        Dim row As SipListRow = Activator.CreateInstance(mRowType)
        Dim rowInfo As SipRowInfo = RowValues(idx)

        row.Width = mRowPanel.Width
        row.Top = top
        row.Height = rowInfo.Height
        row.Index = idx
        row.InitCells(ColValues)

        row.SetInfo(rowInfo)

        mRowPanelList.Add(row)

        Return row
    End Function

    Private Function GetUnusedRow() As SipListRow
        For Each r As SipListRow In mRowPanelList
            If Not r.IsUsed Then
                Return r
            End If
        Next
        Return Nothing
    End Function

    Protected Overridable Function GetValidRowHight(ByVal ifo As SipRowInfo) As Integer
        Return ifo.Height
    End Function
    Private Sub UpdateRowWidth()
        Dim rows As SipListRow() = GetRowList()
        For Each r As SipListRow In rows
            r.Width = mRowPanel.Width
        Next
    End Sub
    ''' <summary>
    ''' Gathers the SipListRow children of mRowPanel, sorted by Top. Other methods rely on rows(0)
    ''' being the topmost and the last element being the bottom-most.
    ''' </summary>
    Private Function GetRowList() As SipListRow()
        Dim ctrls As New List(Of Control)
        For Each ctrl As Control In mRowPanel.Controls
            If TypeOf ctrl Is SipListRow Then
                ctrls.Add(ctrl)
            End If
        Next
        Dim sl As New IxsaLix.Collections.SortedList(ctrls, "Top", IxsaLix.Collections.SortedList.AttributeType.prop)
        Dim retList As New List(Of SipListRow)
        ' First and Next walk the sorted list until they return Nothing.
        Dim r As SipListRow = CType(sl.First, SipListRow)
        While Not r Is Nothing
            retList.Add(r)
            r = CType(sl.Next, SipListRow)
        End While
        Return retList.ToArray
    End Function
    Private Sub SetRowSelected(ByVal idx As Long)
        SetRowSelected(idx, 0)
    End Sub
    ''' <summary>
    ''' selType 0 selects only idx, 1 (Control) toggles idx and keeps the rest, 2 (Shift) selects
    ''' the inclusive range between mSelectedRow and idx and clears the rest, and 3 selects
    ''' everything. Shown rows are refreshed through SetInfo so they repaint.
    ''' </summary>
    Private Sub SetRowSelected(ByVal idx As Long, ByVal selType As Integer)
        Dim rows() As SipListRow = GetRowList()
        'Multiselection via Shift Key ClickPos -> idx
        If selType = 2 Then
            'ClickPos is lower than mSelectedRow
            If mSelectedRow > idx Then
                ' Range from idx up to the anchor, for example anchor 7 and click on 4 selects 4
                ' to 7.
                For Each ri As KeyValuePair(Of Long, SipRowInfo) In RowValues
                    If ri.Key <= mSelectedRow And ri.Key >= idx Then
                        ri.Value.Selected = True
                    Else
                        ri.Value.Selected = False
                    End If

                    If RowIsDisplayed(rows, ri.Key) Then
                        GetRow(rows, ri.Key).SetInfo(ri.Value)
                    End If

                Next
            Else
                For Each ri As KeyValuePair(Of Long, SipRowInfo) In RowValues
                    If ri.Key >= mSelectedRow And ri.Key <= idx Then
                        ri.Value.Selected = True
                    Else
                        ri.Value.Selected = False
                    End If
                    If RowIsDisplayed(rows, ri.Key) Then
                        GetRow(rows, ri.Key).SetInfo(ri.Value)
                    End If
                Next
            End If
        ElseIf selType = 3 Then
            ' idx is ignored here; every entry is selected and each shown row is refreshed.
            For Each ri As KeyValuePair(Of Long, SipRowInfo) In RowValues
                ri.Value.Selected = True
            Next
            For Each r As SipListRow In rows
                r.SetInfo(RowValues(r.Index))
            Next
        Else
            ' Modes 0 and 1; here the row at idx must be shown, because GetRow is used without a
            ' displayed check. Mode 1 leaves the other entries as they are.
            For Each ri As KeyValuePair(Of Long, SipRowInfo) In RowValues
                If ri.Key = idx Then 'ClickPos is idx
                    If mControl Then
                        ri.Value.Selected = Not ri.Value.Selected
                    Else
                        ri.Value.Selected = True
                    End If
                    GetRow(rows, idx).SetInfo(ri.Value)
                Else
                    If selType = 0 Then
                        ri.Value.Selected = False
                    End If
                    If RowIsDisplayed(rows, ri.Key) Then
                        GetRow(rows, ri.Key).SetInfo(ri.Value)
                    End If
                End If
            Next
        End If
    End Sub

    Protected Function RowIsDisplayed(ByVal idx As Long) As Boolean
        Return RowIsDisplayed(GetRowList(), idx)
    End Function

    Protected Function RowIsDisplayed(ByVal rows() As SipListRow, ByVal idx As Long) As Boolean
        Return (GetRow(rows, idx) IsNot Nothing)
    End Function

    Protected Function GetRow(ByVal idx As Integer) As SipListRow
        Return GetRow(GetRowList, idx)
    End Function
    Protected Function GetRow(ByVal rows() As SipListRow, ByVal idx As Integer) As SipListRow
        For Each r As SipListRow In rows
            If r.Index = idx Then
                Return r
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The bar works in 40 px units. For example, content of 1000 px in a 400 px panel gives max
    ''' 600, so Maximum is 15. When the content fits, the bar is hidden, and GetActRowPos, which the
    ''' Scroll handler calls, is only reached while there are shown rows.
    ''' </summary>
    Private Sub SetScrollBar()
        Dim max As Integer = 0
        Dim act As Integer = 0
        GetScrollInfos(max, act)
        If max > 0 Then
            mScrollBar.Maximum = CInt(max / 40)
            mScrollBar.Value = CInt(act / 40)
            If Not mScrollBar.Visible Then
                mScrollBar.Visible = True
            End If
        Else
            mScrollBar.Maximum = 0
            mScrollBar.Value = 0
            mScrollBar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' act is measured to the visible bottom: row heights up to the bottom-most shown row, clipped
    ''' at the panel edge, minus the panel height. Example with 20 px rows, last shown row 24 with
    ''' Bottom 410 and a 400 px panel: 480+10-400 = 90. The result is clamped to 0 to max.
    ''' </summary>
    Private Sub GetScrollInfos(ByRef max As Integer, ByRef act As Integer)
        Dim maxHeight As Integer = 0
        Dim actHeight As Integer = 0

        Dim rows As SipListRow() = GetRowList()
        Dim lastRow As SipListRow = Nothing
        If rows.Length > 0 Then
            lastRow = rows(rows.Length - 1)
        End If

        For i As Integer = 0 To RowValues.Count - 1
            Dim info As SipRowInfo = RowValues(i)

            maxHeight += info.Height

            If rows.Length > 0 Then

                If i < lastRow.Index Then
                    actHeight += info.Height
                End If

                If i = lastRow.Index Then
                    If lastRow.Bottom > mRowPanel.Height Then
                        actHeight += info.Height - (lastRow.Bottom - mRowPanel.Height)
                    Else
                        actHeight += info.Height
                    End If
                End If

            End If

        Next

        actHeight = actHeight - mRowPanel.Height
        maxHeight = maxHeight - mRowPanel.Height
        If actHeight > maxHeight Then
            actHeight = maxHeight
        ElseIf actHeight < 0 Then
            actHeight = 0
        End If

        max = maxHeight
        act = actHeight
    End Sub

    Private Function GetAllRowsHeight() As Integer
        Dim rows() As SipListRow = GetRowList()
        Dim height As Integer = 0
        For Each r As SipListRow In rows
            height += r.Height
        Next
        Return height
    End Function

    ''' <summary>
    ''' Puts row idx at the top and lets ScrollRows fill below it. Near the end of the list,
    ''' MoveRows re-anchors the last row to the bottom instead.
    ''' </summary>
    Private Sub SetFirstDisplayedIndex(ByVal idx As Integer)
        If Not RowValues.ContainsKey(idx) Then Exit Sub
        ClearRowPanel()
        mRowPanel.Controls.Add(GetRowPanel(idx, 0))
        ScrollRows(0)
    End Sub

    ''' <summary>
    ''' Aligns row idx with the panel bottom; AddRowsAbove fills the space above it.
    ''' </summary>
    Private Sub SetLastDisplayedIndex(ByVal idx As Integer)
        If Not RowValues.ContainsKey(idx) Then Exit Sub
        ClearRowPanel()
        mRowPanel.Controls.Add(GetRowPanel(idx, mRowPanel.Height - RowValues(idx).Height))

        ScrollRows(0)
    End Sub

    ''' <summary>
    ''' Indices come out in ascending order because keys are walked from 0 to Count-1.
    ''' </summary>
    Private Function GetSelectedRows() As Long()
        Dim retList As New List(Of Long)
        For i As Integer = 0 To RowValues.Count - 1
            If RowValues(i).Selected Then
                retList.Add(i)
            End If
        Next
        Return retList.ToArray
    End Function

    ''' <summary>
    ''' Returns 0 both for row 0 and for an empty selection; callers that need to tell these apart
    ''' check GetSelectedRows first.
    ''' </summary>
    Private Function GetFirstSelectedRow() As Long
        Dim rows() As Long = GetSelectedRows()
        If rows.Length > 0 Then
            Return rows(0)
        End If
        Return 0
    End Function

    Private Function GetLastSelectedRow() As Long
        Dim rows() As Long = GetSelectedRows()
        If rows.Length > 0 Then
            Return rows(rows.Length - 1)
        End If
        Return 0
    End Function

    Private Function GetFirstDisplayedRow() As Long
        Dim rows() As SipListRow = GetRowList()
        If rows.Length > 0 Then
            Return rows(0).Index
        End If
        Return 0
    End Function

    Private Function GetLastDisplayedRow() As Long
        Dim rows() As SipListRow = GetRowList()
        If rows.Length > 0 Then
            Return rows(rows.Length - 1).Index
        End If
        Return 0
    End Function


    ''' <summary>
    ''' Moves the selection one row and scrolls just enough to bring it fully into view. With
    ''' nothing selected, Up finds key -1 and does nothing, while Down selects row 0.
    ''' </summary>
    Private Sub ScrollOneRow(ByVal isUp As Boolean)
        If isUp Then
            Dim firstSelected As Long = GetFirstSelectedRow() - 1
            If Not RowValues.ContainsKey(firstSelected) Then Exit Sub
            If GetRow(firstSelected) Is Nothing Then
                Dim top As Integer = 0
                If Not GetRow(firstSelected + 1) Is Nothing Then
                    ' If the row below the target is shown at Top t, shifting by -t plus the
                    ' target's height puts the target's top at 0.
                    top = (GetRow(firstSelected + 1).Top * -1)
                End If
                top = top + RowValues(firstSelected).Height
                ScrollRows(top)
                If GetRow(firstSelected) Is Nothing Then
                    ' If the small scroll was not enough, the view jumps instead. A target below
                    ' the view goes to the bottom and one above goes to the top.
                    If GetFirstDisplayedRow() < firstSelected Then
                        SetLastDisplayedIndex(firstSelected)
                    Else
                        SetFirstDisplayedIndex(firstSelected)
                    End If
                End If
                SetRowSelected(firstSelected)

            Else
                ' The target is shown but cut off at the top, so it is shifted down until its top
                ' is at 0.
                If GetRow(firstSelected).Top < 0 Then
                    ScrollRows(GetRow(firstSelected).Top * -1)
                End If
                SetRowSelected(firstSelected)
            End If
        Else
            Dim lastSelected As Long = If(GetSelectedRows().Length > 0, GetLastSelectedRow() + 1, 0L)
            If Not RowValues.ContainsKey(lastSelected) Then Exit Sub
            If GetRow(lastSelected) Is Nothing Then
                Dim top As Integer = 0
                If Not GetRow(lastSelected - 1) Is Nothing Then
                    ' If the row above is shown with Bottom b, shifting by -(b - panel height +
                    ' target height) puts the target's bottom on the panel bottom.
                    top = GetRow(lastSelected - 1).Bottom - mRowPanel.Height
                End If
                top = top + RowValues(lastSelected).Height
                ScrollRows(top * -1)
                If GetRow(lastSelected) Is Nothing Then
                    If GetLastDisplayedRow() < lastSelected Then
                        SetLastDisplayedIndex(lastSelected)
                    Else
                        SetFirstDisplayedIndex(lastSelected)
                    End If
                End If
                SetRowSelected(lastSelected)
            Else
                If GetRow(lastSelected).Bottom > mRowPanel.Height Then
                    ScrollRows(mRowPanel.Height - GetRow(lastSelected).Bottom)
                End If
                SetRowSelected(lastSelected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scrolls one panel height minus 5 px, so a 400 px panel moves 395 px and a thin strip of the
    ''' old view stays visible.
    ''' </summary>
    Private Sub ScrollOnePage(ByVal isUp As Boolean)
        If isUp Then
            ScrollRows(mRowPanel.Height - 5)
        Else
            ScrollRows((mRowPanel.Height - 5) * -1)
        End If
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' One wheel notch (Delta 120) scrolls 40 px, the same as one scroll bar unit.
        ScrollRows(CInt(e.Delta / 120 * 40))
    End Sub

    Private Sub mScrollBar_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollBar.MouseWheel
        ScrollRows(CInt(e.Delta / 120 * 40))
    End Sub

    Private Sub mScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles mScrollBar.Scroll
        Dim newScrollValue As Integer = e.NewValue
        ' With the default LargeChange of 10, the largest value a user can reach is Maximum-9, so
        ' that value is treated as the very end.
        If mScrollBar.Maximum - newScrollValue = 9 Then
            newScrollValue = mScrollBar.Maximum
        End If
        ' Current offset minus target offset in pixels. For example, 200 px now and a new value of
        ' 3 (120 px) gives +80, which scrolls the content down by 80.
        Dim offsetDiff As Double = GetActRowPos() - (newScrollValue * 40)
        If offsetDiff <> 0 Then
            ScrollRows(CInt(offsetDiff))
        End If

    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        If RowValues.Count > 0 Then
            UpdateRows()
        End If
    End Sub

    Private Sub Row_MouseDown(ByVal row As SipListRow, ByVal srcCtrl As Control, ByVal e As MouseEventArgs)
        DoMouseDown(row)
    End Sub
    Private Sub Ctrl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        DoMouseDown(sender)
    End Sub
    Private Sub Row_KeyUp(ByVal row As SipListRow, ByVal srcCtrl As Control, ByVal e As KeyEventArgs)
        DoKeyUp(row, e)
    End Sub
    Private Sub Row_KeyDown(ByVal row As SipListRow, ByVal srcCtrl As Control, ByVal e As KeyEventArgs)
        DoKeyDown(row, e)
    End Sub
    Private Sub Ctrl_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        DoKeyUp(sender, e)
    End Sub
    Private Sub Ctrl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        DoKeyDown(sender, e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        DoKeyUp(Me, e)
    End Sub
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        DoKeyDown(Me, e)
    End Sub

    ''' <summary>
    ''' Every key is marked handled. Shift+arrow scrolls 5 px, Control+arrow scrolls 40 px, and a
    ''' plain arrow moves the selection.
    ''' </summary>
    Private Sub DoKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        e.Handled = True
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            If e.Shift Then
                ScrollRows(IIf(e.KeyCode = Keys.Up, 5, -5))
            ElseIf e.Control Then
                ScrollRows(IIf(e.KeyCode = Keys.Up, 40, -40))
            Else
                ScrollOneRow(IIf(e.KeyCode = Keys.Up, True, False))
            End If
        End If
        If e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown Then
            ScrollOnePage(IIf(e.KeyCode = Keys.PageUp, True, False))
        End If
        If e.KeyCode = Keys.A And e.Control Then
            SetRowSelected(-1, 3)
        End If
        If e.KeyCode = Keys.Home Then
            SetFirstDisplayedIndex(0)
        End If

        If e.KeyCode = Keys.End Then
            SetLastDisplayedIndex(RowValues.Count - 1)
        End If

        ' The modifier flags are set from the state of any key press and cleared only in DoKeyUp,
        ' so a click between the two uses them.
        If e.Shift Then
            mShift = True
        End If
        If e.Control Then
            mControl = True
        End If

    End Sub

    Private Sub DoKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' For the Shift key itself, KeyCode is ShiftKey; Keys.Shift is the modifier flag.
        If e.KeyCode = Keys.Shift Or e.KeyCode = Keys.ShiftKey Then
            mShift = False
        End If
        If e.KeyCode = Keys.Control Or e.KeyCode = Keys.ControlKey Then
            mControl = False
        End If

    End Sub

    ''' <summary>
    ''' Focus is taken so that key events for navigation reach OnKeyDown. Shift overrides Control,
    ''' and only a plain click moves the range anchor.
    ''' </summary>
    Private Sub DoMouseDown(ByVal sender As Object)
        Me.Focus()
        If TypeOf sender Is SipListRow Then
            Dim st As Integer = 0
            If mControl Then
                st = 1
            End If
            If mShift Then
                st = 2
            End If
            If st = 0 Then
                mSelectedRow = CType(sender, SipListRow).Index
            End If
            SetRowSelected(CType(sender, SipListRow).Index, st)
        End If
    End Sub

    ''' <summary>
    ''' Each added control gets its own ControlAdded handler, so the chain spreads downward.
    ''' mRowPanel is hooked when Init adds it, rows when they are added to mRowPanel, and their
    ''' children after that. Clicks and keys anywhere therefore reach the same handlers.
    ''' </summary>
    Private Sub Ctrl_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded
        If Not mRowEventSetList.Contains(e.Control) Then
            mRowEventSetList.Add(e.Control)
            AddHandler e.Control.ControlAdded, AddressOf Ctrl_ControlAdded
            AddHandler e.Control.MouseDown, AddressOf Ctrl_MouseDown
            AddHandler e.Control.KeyDown, AddressOf Ctrl_KeyDown
            AddHandler e.Control.KeyUp, AddressOf Ctrl_KeyUp
            AddHandler e.Control.Disposed, AddressOf Ctrl_Disposed
            If TypeOf e.Control Is SipListRow Then
                AddHandler CType(e.Control, SipListRow).RowMouseDown, AddressOf Row_MouseDown
                AddHandler CType(e.Control, SipListRow).RowKeyDown, AddressOf Row_KeyDown
                AddHandler CType(e.Control, SipListRow).RowKeyUp, AddressOf Row_KeyUp
            End If
        End If
    End Sub

    Private Sub Ctrl_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        mRowEventSetList.Remove(CType(sender, Control))
    End Sub

    Private Sub mColumnPanel_ColumnResize(ByVal ci() As SipColumnInfo) Handles mColumnPanel.ColumnResize
        AjustRowCells(ci, GetRowList)
    End Sub

    ''' <summary>
    ''' Sets, in each given row, the width of the cell at each column's index, so every row must
    ''' have a cell for every column index passed in.
    ''' </summary>
    Private Sub AjustRowCells(ByVal ci() As SipColumnInfo, ByVal rows() As SipListRow)
        For Each c As SipColumnInfo In ci
            For Each r As SipListRow In rows
                r.GetCellControl(c.Index).Width = c.Width
            Next
        Next
    End Sub
End Class

''' <summary>
''' Row data keyed by position; the list code reads keys 0 to Count-1.
''' </summary>
Public Class RowInfoList
    Inherits Dictionary(Of Long, SipRowInfo)
End Class

''' <summary>
''' Column data keyed by position; InitColumns reads keys 0 to Count-1.
''' </summary>
Public Class ColumnInfoList
    Inherits Dictionary(Of Long, SipColumnInfo)
End Class

End Namespace
