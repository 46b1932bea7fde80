' Extends the Windows list view with keyed column definitions, comparer-based sorting and child
' controls placed over individual cells. Columns are first registered with addStaticColumn and
' only become real headers in buildHeaders, after which the key-to-index table drives the cell
' accessors, sorting and embedding. Sorting goes through one ColumnSorter that header clicks,
' sortColumn, sortNow and setCellData all adjust; while a nested BeginUpdate/EndUpdate block is
' open, a requested sort is only flagged and then runs at the outermost EndUpdate. Embedded
' controls are held in a list guarded by a mutex and are repositioned from cell bounds whenever
' painting detects scrolling, columns change width or a sort finishes.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing
Imports System.ComponentModel

Namespace common

Friend Class SipListViewExt
    Inherits System.Windows.Forms.ListView

    ''' <summary>
    ''' Vertical placement of an embedded control inside its cell; FILL takes the full cell height.
    ''' </summary>
    Enum tVerticalDock
        FILL
        TOP
        MIDDLE
        BOTTOM
    End Enum

    ''' <summary>
    ''' Horizontal placement of an embedded control inside its cell; FILL takes the full cell width.
    ''' </summary>
    Enum tHorizontalDock
        FILL
        LEFT
        CENTER
        RIGHT
    End Enum
    Private Const LVM_FIRST As Integer = &H1000
    ''' <summary>
    ''' Asks the native list view for the display order of its columns, which differs from their
    ''' index order after the user drags headers.
    ''' </summary>
    Private Const LVM_GETCOLUMNORDERARRAY As Integer = LVM_FIRST + 59
    Private Const WM_PAINT = &HF
    Private Const WM_ERASEBKGND = &H14
    ''' <summary>
    ''' Guards m_oEmbeddedControls; the mutex is owned per thread and re-entrant, so a nested
    ''' WaitOne on the same thread works as long as each is paired with its own ReleaseMutex.
    ''' </summary>
    Private m_oEmbeddedAccess As New Mutex(False)
    Private m_oEmbeddedControls As New ArrayList
    ''' <summary>
    ''' Cached column display order; set to Nothing whenever the order may have changed so
    ''' getColumnOrder queries it again.
    ''' </summary>
    Private m_oColumnOrder() As Integer = Nothing
    Private m_bLastColumnMax As Boolean
    ''' <summary>
    ''' Maps a caller's column key to the index returned by m_oMyColumns.Add, which is also the
    ''' column and subitem index once buildHeaders has run.
    ''' </summary>
    Private m_oMyColumnKeys As New Hashtable
    Private m_oMyColumns As New ArrayList
    Private m_bTagSort As Boolean = False
    Private m_bHeaderSort As Boolean = False
    Private m_bAutoSort As Boolean = False
    ''' <summary>
    ''' Nesting depth of BeginUpdate calls; only the outermost pair reaches the base control.
    ''' </summary>
    Private m_iInUpdateCnt As Integer
    ''' <summary>
    ''' Set when a sort is requested during an update block, so EndUpdate can run it once at the
    ''' end.
    ''' </summary>
    Private m_bPendingSort As Boolean = False

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wPar As IntPtr, ByVal lPar As IntPtr) As Integer
    End Function

    Public Sub New()
        ' Double buffering together with the suppressed background erase in WndProc reduces
        ' flicker while embedded controls are moved.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        ' The native automatic sort stays off; ordering happens only through ColumnSorter inside
        ' sortColumnNow.
        Sorting = SortOrder.None
    End Sub
    Public Property sortByTags() As Boolean
        Get
            Return m_bTagSort
        End Get
        Set(ByVal value As Boolean)
            m_bTagSort = value
            ' The comparer exists only while headerSort is on, so the flag is stored here and
            ' handed over when headerSort creates a new comparer.
            If (m_oSortComparer IsNot Nothing) Then
                m_oSortComparer.sortByTags = m_bTagSort
            End If
        End Set
    End Property
    Public Property autoSort() As Boolean
        Get
            Return m_bAutoSort
        End Get
        Set(ByVal value As Boolean)
            ' Sorts once when auto sorting is switched on, before the flag is set; afterwards
            ' setCellData re-sorts on edits to the sort column.
            If (Not m_bAutoSort) And value Then
                sortNow()
            End If
            m_bAutoSort = value
        End Set
    End Property
    Public Property headerSort() As Boolean
        Get
            Return m_bHeaderSort
        End Get
        Set(ByVal value As Boolean)
            If m_bHeaderSort = value Then Return
            m_bHeaderSort = value
            If m_bHeaderSort Then
                ' A fresh comparer starts on column 0 in ascending order; turning headerSort off
                ' discards the comparer, so its column and order are lost.
                m_oSortComparer = New ColumnSorter(0, m_bTagSort)
            Else
                m_oSortComparer = Nothing
            End If
        End Set
    End Property


    Private m_oSortComparer As ColumnSorter
    Public WriteOnly Property sortColumn() As String
        Set(ByVal value As String)
            ' Turns header sorting on first, so a comparer exists before sortColumnNow uses it.
            headerSort = True
            If Not m_oMyColumnKeys.ContainsKey(value) Then
                Throw New Exception("Sort column key not found!")
            End If
            ' An explicit Ascending order is passed, so this never toggles the direction, unlike a
            ' header click.
            sortColumnNow(CInt(m_oMyColumnKeys(value)), SortOrder.Ascending)

        End Set
    End Property
    ''' <summary>
    ''' Compares two items by the text, or the tag as a string, of one subitem, and flips the sign
    ''' for descending order.
    ''' </summary>
    Private Class ColumnSorter
        Implements System.Collections.IComparer

        ' Specifies the column to be sorted 
        Private m_iColumn As Integer
        ' Specifies the order in which to sort (i.e. 'Ascending'). 
        Private m_tSortOrder As SortOrder = SortOrder.Ascending
        Private m_bTagSort As Boolean = False
        ' Class constructor 
        Public Sub New(ByVal iColumn As Integer, ByVal bTagSort As Boolean)
            m_iColumn = iColumn
            m_bTagSort = bTagSort
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim iResult As Integer
            Dim oListX As ListViewItem = CType(x, ListViewItem)
            Dim oListY As ListViewItem = CType(y, ListViewItem)
            Try
                If m_bTagSort Then
                    ' Example: with Descending, items "a" and "b" give -1 * Compare("a","b") = -1
                    ' * -1 = 1, so "b" is placed first.
                    iResult = IIf(m_tSortOrder = SortOrder.Ascending, 1, -1) * [String].Compare(CStr(oListX.SubItems(m_iColumn).Tag), CStr(oListY.SubItems(m_iColumn).Tag))
                Else
                    iResult = IIf(m_tSortOrder = SortOrder.Ascending, 1, -1) * [String].Compare(oListX.SubItems(m_iColumn).Text, oListY.SubItems(m_iColumn).Text)
                End If
            Catch ex As Exception
                ' A missing subitem or a failed cast makes the pair compare as equal instead of
                ' aborting the sort.
                iResult = 0
            End Try
            Return iResult
        End Function
        Property column() As Integer
            Get
                Return m_iColumn
            End Get
            Set(ByVal value As Integer)
                m_iColumn = value
            End Set
        End Property
        Property order() As SortOrder
            Get
                Return m_tSortOrder
            End Get
            Set(ByVal value As SortOrder)
                m_tSortOrder = value
            End Set
        End Property
        Property sortByTags() As Boolean
            Get
                Return m_bTagSort
            End Get
            Set(ByVal value As Boolean)
                m_bTagSort = value
            End Set
        End Property
    End Class

 
    ''' <summary>
    ''' Measures vertical scrolling as the top of the first item minus a fixed 24, so WndProc can
    ''' tell whether the content has moved since the last paint.
    ''' </summary>
    Public ReadOnly Property scrollState() As Integer
        Get
            ' Static value kept across calls, returned unchanged while the list is empty or an
            ' update block is open.
            Static iState As Integer = 0
            If (Items.Count = 0) Or inUpdate Then Return iState
            Try
                iState = Items(0).Bounds.Top - 24
            Catch ex As Exception

            End Try
            Return iState
        End Get
    End Property

    ''' <summary>
    ''' Only registers the column definition; it does not appear in the control until buildHeaders
    ''' is called. The returned value is its index among registered columns.
    ''' </summary>
    Public Function addStaticColumn(ByVal sKey As String, ByVal sText As String, ByVal eTextAlign As HorizontalAlignment, ByVal lWidth As Integer) As Integer
        Dim lRet As Integer
        Dim oCh As New ColumnHeader
        oCh.Text = sText
        oCh.TextAlign = eTextAlign
        oCh.Width = lWidth
        lRet = m_oMyColumns.Add(oCh)
        ' For a duplicate key the first index is kept, but the column header is still added.
        If Not m_oMyColumnKeys.ContainsKey(sKey) Then
            m_oMyColumnKeys.Add(sKey, lRet)
        End If
        Return lRet
    End Function

    ''' <summary>
    ''' Returns an empty string for an unknown key; the item must have a subitem at the key's index.
    ''' </summary>
    Public Function getCellData(ByVal oLi As ListViewItem, ByVal sKey As String) As String
        If Not m_oMyColumnKeys.ContainsKey(sKey) Then Return ""
        Dim oLs As ListViewItem.ListViewSubItem = oLi.SubItems(m_oMyColumnKeys(sKey))
        Return oLs.Text
    End Function

    Public Function getCellTag(ByVal oLi As ListViewItem, ByVal sKey As String) As String
        If Not m_oMyColumnKeys.ContainsKey(sKey) Then Return ""
        Dim oLs As ListViewItem.ListViewSubItem = oLi.SubItems(m_oMyColumnKeys(sKey))
        Return CStr(oLs.Tag)
    End Function

    ''' <summary>
    ''' The default "#UNSET#" makes the tag mirror the text, so tag sorting matches text sorting
    ''' unless a tag is passed.
    ''' </summary>
    Public Sub setCellData(ByVal oLi As ListViewItem, ByVal sKey As String, ByVal sText As String, Optional ByVal sTag As String = "#UNSET#")
        If Not m_oMyColumnKeys.ContainsKey(sKey) Then Return
        Dim oLs As ListViewItem.ListViewSubItem = oLi.SubItems(m_oMyColumnKeys(sKey))
        ' An unchanged text returns early, so a differing tag is not stored and no re-sort
        ' happens.
        If oLs.Text = sText Then Return
        If sTag = "#UNSET#" Then sTag = sText
        oLs.Text = sText
        oLs.Tag = sTag
        ' Re-sorts only when the edited cell lies in the column currently sorted and auto sorting
        ' is on.
        If m_bAutoSort AndAlso m_oSortComparer IsNot Nothing AndAlso
            m_oSortComparer.column = m_oMyColumnKeys(sKey) Then
            Me.sortNow()
        End If
    End Sub

    Public Sub sortNow()
        If (m_oSortComparer IsNot Nothing) Then
            sortColumnNow(m_oSortComparer.column, m_oSortComparer.order)
        End If
    End Sub
    ''' <summary>
    ''' When headers already exist, Clear removes the embedded controls, items and columns and then
    ''' calls back here; with zero columns the registered headers are added, so a second call
    ''' rebuilds rather than appends.
    ''' </summary>
    Public Sub buildHeaders()
        If (Columns.Count > 0) Then
            Clear()
            Return
        End If
        ' A new set of columns invalidates the cached display order.
        m_oColumnOrder = Nothing
        For Each oCh As ColumnHeader In m_oMyColumns
            Columns.Add(oCh)
        Next
    End Sub
    ''' <summary>
    ''' Drops all column definitions; the Clear call then rebuilds with nothing to add, leaving the
    ''' list empty.
    ''' </summary>
    Public Sub clearHeaders()
        m_oMyColumns.Clear()
        m_oMyColumnKeys.Clear()
        Clear()
    End Sub


    Public Property sizeLastColumnMax() As Boolean
        Get
            Return m_bLastColumnMax
        End Get
        Set(ByVal value As Boolean)
            If m_bLastColumnMax = value Then Return
            m_bLastColumnMax = value
            If m_bLastColumnMax Then _sizeLastColumnMax()
        End Set
    End Property
    Protected Sub _sizeLastColumnMax()
        If Columns.Count > 0 Then
            ' A width of -2 makes the native control size the last column to fill the remaining
            ' client width; Resize repeats this while the flag is on.
            Columns(Columns.Count - 1).Width = -2
        End If
    End Sub
    ''' <summary>
    ''' Counts nested calls so inner pairs do not end the native update early.
    ''' </summary>
    Public Shadows Sub BeginUpdate()
        m_iInUpdateCnt += 1
        If m_iInUpdateCnt = 1 Then
            MyBase.BeginUpdate()
        End If
    End Sub
    Public Shadows Sub EndUpdate()
        m_iInUpdateCnt -= 1
        ' Extra EndUpdate calls are clamped at zero instead of making the count negative.
        If m_iInUpdateCnt < 0 Then m_iInUpdateCnt = 0
        If m_iInUpdateCnt = 0 Then
            MyBase.EndUpdate()
            ' Runs the sort deferred by sortColumnNow once the last update block closes, with the
            ' comparer's current column and order.
            If m_bPendingSort And (m_oSortComparer IsNot Nothing) Then
                m_bPendingSort = False
                With m_oSortComparer
                    sortColumnNow(.column, .order)
                End With
            End If
        End If
    End Sub
    Public Property inUpdate() As Boolean
        Get
            Return m_iInUpdateCnt > 0
        End Get
        Set(ByVal value As Boolean)
            ' Assigning any value forces the update state closed: the count becomes 1 and
            ' EndUpdate takes it to 0, running a pending sort.
            m_iInUpdateCnt = 1
            EndUpdate()
        End Set
    End Property
    Private Sub SipListViewExt_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles MyClass.ColumnClick
        If m_bHeaderSort = False Then Return
        ' No order is passed, so clicking the sorted column again toggles its direction and a new
        ' column starts ascending.
        sortColumnNow(e.Column)
    End Sub
    Private Shadows Sub Sort()
        MyBase.Sort()
    End Sub
    ''' <summary>
    ''' With SortOrder.None the direction is chosen by toggling: if the comparer is on column 2
    ''' ascending and iIdx is 2, it becomes descending; if iIdx is 3, it becomes ascending. The
    ''' comparer must exist, i.e. headerSort must be on.
    ''' </summary>
    Private Sub sortColumnNow(ByVal iIdx As Integer, Optional ByVal oSortOrder As SortOrder = SortOrder.None)
        With m_oSortComparer
            If oSortOrder = SortOrder.None Then
                If .column = iIdx Then
                    If .order = SortOrder.Ascending Then
                        .order = SortOrder.Descending
                    Else
                        .order = SortOrder.Ascending
                    End If
                Else
                    .order = SortOrder.Ascending
                End If
            Else
                .order = oSortOrder
            End If
            .column = iIdx
            ' Inside an update block the sort is only flagged; EndUpdate runs it later.
            If Me.inUpdate Then
                Me.m_bPendingSort = True
            Else
                Me.BeginUpdate()
                ' The comparer is attached only for this one sort and detached again, so later
                ' inserts are not auto-ordered by the control.
                Me.ListViewItemSorter = m_oSortComparer
                Me.Sort()
                Me.ListViewItemSorter = Nothing
                Me.EndUpdate()
                ' Sorting moves rows, so embedded controls have to follow their items.
                Me.refreshVisibleEmbedded()
            End If
        End With
    End Sub

    Private Sub SipListViewExt_ColumnReordered(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnReorderedEventArgs) Handles MyClass.ColumnReordered
        ' The user dragged a header; the cached display order is stale and is reloaded on next
        ' use.
        m_oColumnOrder = Nothing
    End Sub

    Private Sub SipListViewExt_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles MyClass.ColumnWidthChanged
        refreshVisibleEmbedded()
    End Sub

    Private Sub SipListViewExt_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Resize
        If m_bLastColumnMax Then _sizeLastColumnMax()
    End Sub

    <DefaultValue(View.Details)> Overloads Property View() As View
        Get
            Return MyBase.View
        End Get
        Set(ByVal value As View)
            ' Assigning the current view skips the mutex and the visibility loop.
            If value = MyBase.View Then
                MyBase.View = value
                Return
            End If
            m_oEmbeddedAccess.WaitOne()
            For Each oEc As EmbeddedControl In m_oEmbeddedControls
                ' Embedded controls are shown only in Details view, the only view with cells to
                ' place them in.
                oEc.Control.Visible = (value = View.Details)
            Next
            m_oEmbeddedAccess.ReleaseMutex()
            MyBase.View = value
        End Set
    End Property

    ''' <summary>
    ''' Detaches and removes every embedded control before clearing items and columns, then rebuilds
    ''' the registered headers.
    ''' </summary>
    Public Overloads Sub Clear()
        Dim oEC As EmbeddedControl
        m_oEmbeddedAccess.WaitOne()
        For Each oEC In m_oEmbeddedControls
            RemoveHandler oEC.Control.MouseClick, AddressOf _embeddedControl_MouseClick
            Controls.Remove(oEC.Control)
        Next
        m_oEmbeddedControls.Clear()
        m_oEmbeddedAccess.ReleaseMutex()
        MyBase.Clear()
        buildHeaders()
    End Sub

    ''' <summary>
    ''' Returns the column display order, using the cache if present, or Nothing if the native call
    ''' fails; the unmanaged buffer is freed on both paths.
    ''' </summary>
    Protected Function getColumnOrder() As Int32()
        If m_oColumnOrder Is Nothing Then
            'get pointer to memory, store a list of integers
            Dim vPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Int32)) * Columns.Count)
            'send the LVM_GETCOLUMNORDERARRAY message to the ListView 
            Dim res As IntPtr = SendMessage(Handle, LVM_GETCOLUMNORDERARRAY, New IntPtr(Columns.Count), vPtr)
            ' The message returns zero on failure.
            If res.ToInt32() = 0 Then
                Marshal.FreeHGlobal(vPtr)
                Return Nothing
            Else
                'copy the data from the unmanaged mempory pointer, into our local int array
                ReDim m_oColumnOrder(Columns.Count - 1)
                Marshal.Copy(vPtr, m_oColumnOrder, 0, Columns.Count)
                Marshal.FreeHGlobal(vPtr)
            End If
        End If
        Return m_oColumnOrder
    End Function
    ''' <summary>
    ''' Computes a subitem's rectangle by walking columns in display order and summing the widths of
    ''' those shown to its left. Example: display order [2,0,1] with widths 50, 80, 60 for columns
    ''' 0, 1, 2 and item left 0; for subitem 1 the sum is 60 + 50 = 110, giving left 110 and width
    ''' 80.
    ''' </summary>
    Protected Function getSubItemBounds(ByVal Item As ListViewItem, ByVal SubItem As Int32) As Drawing.Rectangle
        Dim SubItemRect As Rectangle = Rectangle.Empty
        Dim Bounds As Rectangle
        Dim ColOff As Integer
        Dim iColumnIndex As Integer
        Dim CurColumn As ColumnHeader

        If Item Is Nothing Then Throw New ArgumentNullException("Item")
        Dim colOrder() As Int32 = getColumnOrder()
        ' Without a column order, an empty rectangle is returned.
        If colOrder Is Nothing Then Return SubItemRect
        If (SubItem >= colOrder.Length) Then Throw New IndexOutOfRangeException("SubItem " & SubItem & " out of range")

        'retrieve the bounds of the entire ListViewItem (all subitems)
        Bounds = Item.GetBounds(ItemBoundsPortion.Entire)
        ' Starts from the item's left edge, which already reflects horizontal scrolling.
        ColOff = Bounds.Left

        'Iterate the displayed columns in order, until the index of the subitem is encountered. 
        'Accumulate the width of each column into ColOff, which represents the 'left' value
        'of the subitem bounds
        Dim bContinue As Boolean = True
        iColumnIndex = 0

        While ((bContinue) And (iColumnIndex < colOrder.Length))
            CurColumn = Columns(colOrder(iColumnIndex))
            If (CurColumn.Index = SubItem) Then
                bContinue = False
            Else
                ColOff += CurColumn.Width
                iColumnIndex += 1
            End If
        End While

        'Retrieve the bounds of the subitem, using the accumulated column offset. The top and
        'bottom of the bounds rectangle are the same as the top and bottom of the ListViewItem
        SubItemRect = New Rectangle(ColOff, Bounds.Top, Columns(colOrder(iColumnIndex)).Width, Bounds.Height)
        Return SubItemRect
    End Function

    ''' <summary>
    ''' One embedded control with its column, docking and the item it belongs to; lookups use
    ''' Item.Index, so the control follows its item after sorting.
    ''' </summary>
    Private Structure EmbeddedControl
        Public Control As Control
        Public Column As Int32
        Public Row As Int32
        Public hDock As SipListViewExt.tHorizontalDock
        Public vDock As SipListViewExt.tVerticalDock
        Public Item As ListViewItem ' for later reference 
    End Structure
    Private Delegate Sub _addToControlDelegate(ByVal c1 As Control)
    ''' <summary>
    ''' Docks the control to fill the whole cell.
    ''' </summary>
    Public Sub addEmbeddedControl(ByVal oLi As ListViewItem, ByVal sKey As String, ByVal c As Control)
        addEmbeddedControl(oLi, sKey, c, tHorizontalDock.FILL, tVerticalDock.FILL)
    End Sub
    Public Sub addEmbeddedControl(ByVal oLi As ListViewItem, ByVal sKey As String, ByVal c As Control,
                                  ByVal oDocHoriz As tHorizontalDock, ByVal oDocVert As tVerticalDock)
        ' An unknown key silently adds nothing.
        If Not m_oMyColumnKeys.ContainsKey(sKey) Then Return
        addEmbeddedControl(c, CInt(m_oMyColumnKeys(sKey)), oLi.Index, oDocHoriz, oDocVert)
    End Sub
    Public Sub addEmbeddedControl(ByVal c As Control, ByVal col As Int32, ByVal row As Int32,
                                  ByVal oDocHoriz As tHorizontalDock, ByVal oDocVert As tVerticalDock)
        If c Is Nothing Then Throw New ArgumentNullException
        ' Negative indexes are not checked here; Items(row) below rejects a negative row.
        If col >= Me.Columns.Count Or row >= Me.Items.Count Then Throw New ArgumentOutOfRangeException
        Dim ec As EmbeddedControl
        ec.Control = c
        ec.Column = col
        ec.Row = row
        ec.hDock = oDocHoriz
        ec.vDock = oDocVert
        ec.Item = Me.Items(row)
        m_oEmbeddedAccess.WaitOne()
        Try
            m_oEmbeddedControls.Add(ec)
            AddHandler c.MouseClick, AddressOf _embeddedControl_MouseClick
        Finally
            m_oEmbeddedAccess.ReleaseMutex()
        End Try
        ' The control is parented before its first placement; if that fails it is removed from the
        ' list again.
        addToControl(c)
        ' Placement touches control bounds, so it is marshalled to the UI thread when called from
        ' another thread.
        If InvokeRequired Then
            Invoke(New MethodInvoker(Sub() refreshEmbedded(ec)))
        Else
            refreshEmbedded(ec)
        End If
    End Sub
    Private Sub addToControl(ByVal c1 As Control)
        Dim o(0) As Object
        o(0) = c1
        Try
            ' Invoke passes the array's single element as the delegate's argument.
            If InvokeRequired Then
                Invoke(New _addToControlDelegate(AddressOf _addToControl), o)
            Else
                _addToControl(c1)
            End If
        Catch ex As Exception
            removeEmbeddedControl(c1)
        End Try
    End Sub
    Private Sub _addToControl(c1 As Control)
        ' Parks the control below the visible area so it does not flash at the origin before
        ' refreshEmbedded positions it.
        c1.Top = Me.Height + 10
        Me.Controls.Add(c1)
    End Sub
    ''' <summary>
    ''' Removes the first entry holding this exact control reference; an unknown control is ignored.
    ''' </summary>
    Public Sub removeEmbeddedControl(ByVal c As Control)
        If c Is Nothing Then Return
        Dim i As Int32
        m_oEmbeddedAccess.WaitOne()
        For i = 0 To m_oEmbeddedControls.Count - 1
            Dim e As EmbeddedControl = CType(m_oEmbeddedControls(i), EmbeddedControl)
            If (Object.ReferenceEquals(e.Control, c)) Then
                RemoveHandler c.MouseClick, AddressOf _embeddedControl_MouseClick
                Me.Controls.Remove(c)
                m_oEmbeddedControls.RemoveAt(i)
                ' The mutex is released before returning from inside the loop, as in the other
                ' lookups here.
                m_oEmbeddedAccess.ReleaseMutex()
                c.Hide()
                Return
            End If
        Next
        m_oEmbeddedAccess.ReleaseMutex()
    End Sub
    ''' <summary>
    ''' Returns the first control registered for this item, whatever its column, or Nothing.
    ''' </summary>
    Public Function getEmbeddedControl(ByVal oLi As ListViewItem) As Control
        m_oEmbeddedAccess.WaitOne()
        For Each o As EmbeddedControl In m_oEmbeddedControls
            If (Object.ReferenceEquals(o.Item, oLi)) Then
                m_oEmbeddedAccess.ReleaseMutex()
                Return o.Control
            End If
        Next
        m_oEmbeddedAccess.ReleaseMutex()
        Return Nothing
    End Function
    Public Function getEmbeddedControl(ByVal col As Int32, ByVal row As Int32) As Control
        m_oEmbeddedAccess.WaitOne()
        For Each ec As EmbeddedControl In m_oEmbeddedControls
            ' Matches on the item's current index rather than the stored row, so the result
            ' follows sorting.
            If row = ec.Item.Index And col = ec.Column Then
                m_oEmbeddedAccess.ReleaseMutex()
                Return ec.Control
            End If
        Next
        m_oEmbeddedAccess.ReleaseMutex()
        Return Nothing
    End Function
    ''' <summary>
    ''' Clicking an embedded control selects only its row, as a click on the cell itself would.
    ''' </summary>
    Private Sub _embeddedControl_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        m_oEmbeddedAccess.WaitOne()
        For Each oEc As EmbeddedControl In m_oEmbeddedControls
            If Object.ReferenceEquals(oEc.Control, sender) Then
                Me.SelectedItems.Clear()
                oEc.Item.Selected = True
                m_oEmbeddedAccess.ReleaseMutex()
                Return
            End If
        Next
        m_oEmbeddedAccess.ReleaseMutex()
    End Sub
    ''' <summary>
    ''' Places controls whose rows are on screen and hides the others.
    ''' </summary>
    Protected Sub refreshVisibleEmbedded()
        Dim b As Rectangle

        m_oEmbeddedAccess.WaitOne()
        For Each oEc As EmbeddedControl In m_oEmbeddedControls
            ' An item no longer in the list view loses its control; the scan restarts because
            ' removal changed the list being enumerated. The recursive call takes and releases the
            ' mutex again on the same thread.
            If oEc.Item.ListView Is Nothing Then
                Me.removeEmbeddedControl(oEc.Control)
                refreshVisibleEmbedded()
                m_oEmbeddedAccess.ReleaseMutex()
                Return
            End If
            b = oEc.Item.Bounds
            ' Rows with top at 0 or less, or below the control's height, count as off screen.
            If b.Top > 0 And oEc.Item.Bounds.Top < Me.Bounds.Height Then
                refreshEmbedded(oEc)
            Else
                oEc.Control.Hide()
            End If
        Next
        m_oEmbeddedAccess.ReleaseMutex()
    End Sub
    ''' <summary>
    ''' Fits the control into its cell rectangle according to the docking; a control larger than the
    ''' cell is shrunk to the cell.
    ''' </summary>
    Private Sub refreshEmbedded(ByVal ec As EmbeddedControl)
        Dim r As Rectangle = getSubItemBounds(ec.Item, ec.Column)
        ' A row reaching up into the header area, judged by the font height, is hidden so the
        ' control does not cover the header.
        If (Me.HeaderStyle <> ColumnHeaderStyle.None And r.Top < Me.Font.Height) Then
            ec.Control.Visible = False
            Return
        Else
            ec.Control.Visible = True
        End If

        Select Case ec.hDock
            Case tHorizontalDock.FILL

            Case tHorizontalDock.CENTER
                ' Example: cell width 100, control width 40 gives offset (100 - 40) / 2 = 30 and
                ' width 40; a 120-wide control gets offset 0 and width 100.
                r.Offset(CInt((r.Width - Math.Min(ec.Control.Width, r.Width)) / 2), 0)
                r.Width = Math.Min(ec.Control.Width, r.Width)

            Case tHorizontalDock.LEFT
                r.Width = Math.Min(ec.Control.Width, r.Width)

            Case tHorizontalDock.RIGHT
                ' Example: cell width 100, control width 40 moves the rectangle right by 60.
                r.Offset(r.Width - Math.Min(ec.Control.Width, r.Width), 0)
                r.Width = Math.Min(ec.Control.Width, r.Width)
        End Select

        Select Case ec.vDock
            Case tVerticalDock.FILL

            Case tVerticalDock.BOTTOM
                ' Example: cell height 20, control height 14 moves the rectangle down by 6 and
                ' sets height 14.
                r.Offset(0, r.Height - Math.Min(r.Height, ec.Control.Height))
                r.Height = Math.Min(r.Height, ec.Control.Height)

            Case tVerticalDock.MIDDLE
                r.Offset(0, CInt((r.Height - Math.Min(r.Height, ec.Control.Height)) / 2))
                r.Height = Math.Min(r.Height, ec.Control.Height)

            Case tVerticalDock.TOP
                r.Height = Math.Min(r.Height, ec.Control.Height)
        End Select

        ec.Control.Bounds = r
        ec.Control.Show()
    End Sub

    ''' <summary>
    ''' Handles paint-related messages before handing every message to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Last scroll state seen; -1 guarantees the first Details paint repositions the controls.
        Static iScrollState As Integer = -1
        Dim iState As Integer
        Select Case m.Msg
            Case WM_ERASEBKGND
                ' Reports the background as erased without drawing it, to reduce flicker; the
                ' message is not passed on.
                m.Result = New IntPtr(1)
                Return
            Case WM_PAINT
                If (View = View.Details) Then
                    iState = scrollState
                    ' Embedded controls are repositioned only when the scroll position changed
                    ' since the previous paint.
                    If iState <> iScrollState Then
                        iScrollState = iState
                        refreshVisibleEmbedded()
                    End If
                End If

        End Select

        If Object.ReferenceEquals(m, Nothing) Then Return

        'pass all WMs you don't care about to the default handler in .NET
        MyBase.WndProc(m)

    End Sub

End Class

End Namespace
