Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix.Diagnostics
Imports IxsaLix.Controls.Constants

Namespace Controls
Partial Public Class SipSimpleView
    Inherits DataGridView
    Implements System.ComponentModel.ISupportInitialize ' Use this interface because we didn't need tell users EndInit() like .Net Framework DataGridView

    ' DragDrop Event
    Public Event PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects, ByVal control As Boolean, ByVal shift As Boolean, ByVal alt As Boolean)

    ' This variable is used for Derived Class to know if Init() is done
    Public initDone As Boolean = False

    ' Automatic set a checkbox column to be checked
    ' Property name and Event name were the same so I followed the same way
    Public AutomaticCheck As Boolean = True
    ' ---- Keep Column Header MouseState according to MouseClick and MouseHover ----
    Private headerMouseStateList As System.Collections.Hashtable = New Hashtable() ' Row Highlight control
    ''' <summary>
    ''' Cleared on mouse up and as soon as drag feedback starts, so one press starts at most one
    ''' drag even though CellMouseMove keeps firing during the drag.
    ''' </summary>
    Private cellMDown As Boolean ' for Drag Drop
    Public cellMDownPos As Point

    ''' <summary>
    ''' Snapshot of the rows that were selected when the button went down. It lets a drag carry a
    ''' multi-row selection that the base click handling has already narrowed.
    ''' </summary>
    Private tmpSelList As ArrayList  ' Used for DragDrop

    Private meBorderColor As Color = Color.Gray


    ''' <summary>
    ''' The standard settings are applied before any column or row exists, so designer or caller
    ''' settings made afterwards override them.
    ''' </summary>
    Sub New()
        SetStdSettings()
        AddHandler CellMouseDown, AddressOf Me_CellMouseDown
    End Sub
    Protected Sub SetStdSettings()
        RowHeadersVisible = False
        BackgroundColor = Color.White
        ' The grid lines take the background colour, which hides them.
        GridColor = BackgroundColor
        DefaultCellStyle.ForeColor = Color.Black
        ' Selected text keeps the normal fore colour because the selection highlight is painted by
        ' DrawRowBackGround rather than by the base selection colours.
        DefaultCellStyle.SelectionForeColor = DefaultCellStyle.ForeColor
        ' Do Not Allow User changing Rows
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        AllowUserToOrderColumns = False
        AllowUserToResizeRows = False
        ' Users can never enter edit mode. Check box cells are toggled by OnCellClick instead.
        EditMode = DataGridViewEditMode.EditProgrammatically
        SelectionMode = DataGridViewSelectionMode.FullRowSelect
        BorderStyle = BorderStyle.None
    End Sub

    Private shiftDown As Boolean
    Private controlDown As Boolean
    Private altDown As Boolean
    ''' <summary>
    ''' In design mode Init never runs. Otherwise initDone is set before anything else, so Init runs
    ''' at most once per instance however often EndInit is called.
    ''' </summary>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        If Not (Me.DesignMode Or initDone) Then  ' initDone set by CLASS, not developer, to ensure the EndInit and Init results will be done once
            initDone = True
            BaseEndInit()

            Init()
        End If
    End Sub
    Private Sub BaseEndInit()
        Dim map As System.Reflection.InterfaceMapping = GetType(DataGridView).GetInterfaceMap(GetType(System.ComponentModel.ISupportInitialize))
        For i As Integer = 0 To map.InterfaceMethods.Length - 1
            If map.InterfaceMethods(i).Name = "EndInit" Then map.TargetMethods(i).Invoke(Me, Nothing)
        Next
    End Sub
    ''' <summary>
    ''' Override point for derived classes. It is called once, after initialisation, outside the
    ''' designer.
    ''' </summary>
    Overridable Sub Init()

    End Sub

    ' This records which column will be resized when AutoResizeCols = True
    Private meResizeColumn As Integer = -1
    ''' <summary>
    ''' Setting this re-applies the size modes at once, and ColumnAdded re-applies them for columns
    ''' added later.
    ''' </summary>
    Public Property ResizeColumn As Integer
        Get
            Return meResizeColumn
        End Get
        Set(ByVal value As Integer)
            meResizeColumn = value
            SetColAutoSizeMode(meResizeColumn, False)
        End Set
    End Property
    ''' <summary>
    ''' Only the column at colIdx gets Fill and every other column gets NotSet. An index of -1
    ''' matches no column, so all columns become NotSet. Nothing changes unless AutoResizeCols is on
    ''' or bForce is True.
    ''' </summary>
    Private Sub SetColAutoSizeMode(ByVal colIdx As Integer, ByVal bForce As Boolean)
        If Me.AutoResizeCols Or bForce Then
            For Each col As DataGridViewColumn In Me.Columns
                If col.Index = colIdx Then
                    ' The fill column is always left unfrozen, and it is made read-only when that
                    ' happens.
                    If col.Frozen Then
                        col.Frozen = False
                        col.ReadOnly = True
                    End If
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Else
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                End If
            Next
        End If
    End Sub

    ' Property Name and function Name are the same. So I Follow the same way.
    Private meParent As Control = Nothing
    ' If AutoResizeCols=FASLE. set all col AutoSizeMode = NoAuto (NOT FILL)
    Private meAutoResizeCols As Boolean = True
    Public Property AutoResizeCols() As Boolean
        Get
            Return meAutoResizeCols
        End Get
        Set(ByVal value As Boolean)
            meAutoResizeCols = value
            ' Turning the property back on does not restore Fill; that happens only when
            ' ResizeColumn is set again or a column is added.
            If Not meAutoResizeCols Then
                SetColAutoSizeMode(-1, True)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Check whether the DataGriadView has Visible VScroll
    ''' </summary>
    Public ReadOnly Property VScrollBarVisible() As Boolean
        Get
            Dim bVis As Boolean = False
            If Me.GetVScrollBar IsNot Nothing Then
                bVis = True
            End If
            Return bVis
        End Get
    End Property


    ''' <summary>
    ''' Check whether the DataGriadView has Visible HScroll
    ''' </summary>
    Public ReadOnly Property HScrollBarVisible() As Boolean
        Get
            Dim bVis As Boolean = False
            If Me.GetHScrollBar IsNot Nothing Then
                bVis = True
            End If
            Return bVis
        End Get
    End Property

    ''' <summary>
    ''' Only a visible child scroll bar counts, so this returns Nothing while the grid does not need
    ''' to scroll.
    ''' </summary>
    Protected Function GetVScrollBar() As VScrollBar
        Dim vs As VScrollBar = Nothing
        For Each c As Control In Controls
            If TypeOf c Is VScrollBar Then
                If c.Visible Then vs = c
            End If
        Next
        Return vs
    End Function

    Protected Function GetHScrollBar() As HScrollBar
        Dim hs As HScrollBar = Nothing
        For Each c As Control In Controls
            If TypeOf c Is HScrollBar Then
                If c.Visible Then hs = c
            End If
        Next
        Return hs
    End Function

    ''' <summary>
    ''' Border of the control to be drawn. If not specified, border will be gray.
    ''' </summary>
    Public Property BorderColor() As System.Drawing.Color
        Get
            Return meBorderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            meBorderColor = value
        End Set
    End Property


    ''' <summary>
    ''' Gets vertical scroll bar maximum value.
    ''' </summary>
    ''' <value></value>
    Public ReadOnly Property ScrollMaximum() As Integer
        Get
            Dim vscbar As System.Windows.Forms.VScrollBar = Me.GetVScrollBar
            Dim value As Integer = 0
            If Not vscbar Is Nothing Then
                value = vscbar.Maximum
            End If
            Return value
        End Get
    End Property


    ''' <summary>
    ''' Gets or sets vertical scroll bar value.
    ''' </summary>
    ''' <value></value>
    Public Property ScrollPosition() As Integer
        Get
            ' With no visible vertical bar the position reads as 0 and a set is ignored.
            ' ScrollBar.Value throws for values outside Minimum..Maximum.
            Dim vscbar As System.Windows.Forms.VScrollBar = Me.GetVScrollBar
            Dim value As Integer = 0
            If Not vscbar Is Nothing Then
                value = vscbar.Value
            End If
            Return value
        End Get
        Set(ByVal value As Integer)
            Dim vscbar As System.Windows.Forms.VScrollBar = Me.GetVScrollBar
            If Not vscbar Is Nothing Then vscbar.Value = value
        End Set
    End Property

    ' Sets the first displayed row.
    '  (2) scroll doesn't work after focus,keydown,lost focus. So I need this function like KeyDown function with 40, DataGridView will called it.
    Public Sub ScrollToRow(ByVal idx As Integer)
        ' idx must be the index of a visible row; out-of-range values throw.
        Me.FirstDisplayedScrollingRowIndex = idx
    End Sub

    Public Sub ScrollToEnd()
        If Me.Rows.Count > 0 Then
            ' Making the last row's first cell current scrolls it into view. An empty grid is left
            ' alone.
            Me.CurrentCell = Me.Rows(Me.Rows.Count - 1).Cells(0)
        End If
    End Sub


    ''' <summary>
    ''' return true if column is hidden or null.
    ''' </summary>
    ''' <param name="colIdx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ColumnIsNullOrHidden(ByVal colIdx As Integer) As Boolean
        Dim ret As Boolean = False
        ' Any index outside 0..Columns.Count-1, including -1, counts as null.
        If colIdx < Me.Columns.Count And colIdx > -1 Then
            If Not Me.Columns(colIdx).Visible Then
                ret = True
            End If
        Else
            ret = True
        End If
        Return ret
    End Function

    Private Function GetVisibleColumnWidth() As Integer
        Dim currentWidth As Integer = 0
        For Each col As DataGridViewColumn In Me.Columns
            If col.Visible Then
                currentWidth += col.Width
            End If
        Next
        Return currentWidth
    End Function

    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)
        cellMDown = False

        MyBase.OnGiveFeedback(gfbevent)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        cellMDown = False
    End Sub


    ''' <summary>
    ''' row and cell are left untouched when this returns False. It can return True with cell still
    ''' Nothing when the point is on a row but outside any column. Exceptions are reported and turn
    ''' into False.
    ''' </summary>
    Public Function GetFromPoint(ByVal p As Point, ByRef row As DataGridViewRow, ByRef cell As DataGridViewCell) As Boolean
        Dim ret As Boolean = False
        Try
            Dim hti As DataGridView.HitTestInfo = Me.HitTest(p.X, p.Y)
            If hti Is Nothing Then
                ret = False
                Exit Function
            End If

            If hti.RowIndex > -1 Then
                row = Me.Rows(hti.RowIndex)
                If hti.ColumnIndex > -1 Then cell = row.Cells(hti.ColumnIndex)
                ret = True
            End If
        Catch ex As Exception
            ' handles the case where we click on the vertical scroll bar
            ErrorReporting.ReportError(ex)
            ret = False
        End Try
        Return ret

    End Function

    ' for Drag Drop
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim row As DataGridViewRow = Nothing
        Dim cell As DataGridViewCell = Nothing

        ' Initialize before reuse it
        If tmpSelList Is Nothing Then
            tmpSelList = New ArrayList
        End If
        ' Emptied on every press so rows from an earlier press are never reselected.
        tmpSelList.Clear()

        If Me.GetFromPoint(New Point(e.X, e.Y), row, cell) Then
            ' The selection is kept only when the press lands on a row that is already selected.
            ' Pressing an unselected row starts a fresh selection instead.
            If row.Selected Then
                For Each rrow As DataGridViewRow In SelectedRows
                    tmpSelList.Add(rrow)
                Next
            End If
        End If

        ' The snapshot must be taken before the base call, which changes the selection.
        MyBase.OnMouseDown(e)
    End Sub

    ''' <summary>
    ''' Moves the modifier-key handlers from the previous parent to the new one so they are never
    ''' subscribed twice.
    ''' </summary>
    Private Sub SipSimpleView_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        If meParent IsNot Nothing Then
            RemoveHandler meParent.KeyDown, AddressOf Me_KeyDown
            RemoveHandler meParent.KeyUp, AddressOf Me_KeyUp
        End If
        If Me.Parent IsNot Nothing Then
            AddHandler Me.Parent.KeyDown, AddressOf Me_KeyDown
            AddHandler Me.Parent.KeyUp, AddressOf Me_KeyUp
        End If
        meParent = Me.Parent
    End Sub


    ' Keep record for: Ctrl, Shift, Alt
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' These flags are handed to PreDragDrop to choose the allowed drag effects.
        controlDown = e.Control
        shiftDown = e.Shift
        altDown = e.Alt
    End Sub

    ' Keep record for: Ctrl, Shift, Alt
    Private Sub Me_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        controlDown = e.Control
        shiftDown = e.Shift
        altDown = e.Alt
    End Sub

    ' For Drag Drop
    Private Sub Me_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.CellMouseMove
        Try
            If cellMDown Then
                Dim OffsetX As Integer = e.X - cellMDownPos.X
                Dim OffsetY As Integer = e.Y - cellMDownPos.Y

                ' Offsets are compared as absolute values. Pressing at (10,10) and moving to
                ' (4,12) gives 6 and 2 and starts nothing; moving to (18,10) gives 8 and starts
                ' the drag.
                If OffsetX < 0 Then OffsetX = -OffsetX
                If OffsetY < 0 Then OffsetY = -OffsetY

                ' Start DragDrop when OffsetX > 7 or OffsetY > 7
                If OffsetX > 7 Or OffsetY > 7 Then
                    If Me.SelectedRows.Count > 0 Then
                        ' DataGridView clear the selected row when MouseMove. Let it back. Then Drag/Drop action will be better.
                        If tmpSelList IsNot Nothing Then
                            For Each row As DataGridViewRow In tmpSelList
                                row.Selected = True
                            Next
                        End If

                        '++ Based on whether Ctrl/Shift/Alt is pressed to decide allowedEffect
                        Dim data As DataObject = GetClipboardContent()
                        ' Handlers receive data and the effects ByRef. They may narrow the effects
                        ' from All, replace the data, or set it to Nothing to cancel the drag.
                        Dim allowEffect As DragDropEffects = DragDropEffects.All
                        RaiseEvent PreDragDrop(data, allowEffect, controlDown, shiftDown, altDown)

                        ' If None is returned, we do not drag the object.
                        If data IsNot Nothing Then Me.DoDragDrop(data, allowEffect)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    '(3) GetClipboardContent() has problem when multiselect = false and clipboardcopymode<>None Bug.
    '----- Bug Info----
    'From MSDN: Inheritance: Applies to BaseClass Object -> Component ->Control -> DatagridViews -> 
    ' So GetClipboardContent() is Datagridview.GetClipboardContent(), not from dataGridView.GetClipboardContent();
    Public Overrides Function GetClipboardContent() As DataObject
        ' The base call will not produce content while copying is disabled, and no content means
        ' no drag. Copying is enabled just for this call, and the caller's mode is then put back.
        Dim mode As DataGridViewClipboardCopyMode = Me.ClipboardCopyMode
        If mode = Windows.Forms.DataGridViewClipboardCopyMode.Disable Then Me.ClipboardCopyMode = Windows.Forms.DataGridViewClipboardCopyMode.EnableWithAutoHeaderText
        Dim ret As DataObject = MyBase.GetClipboardContent()
        Me.ClipboardCopyMode = mode
        Return ret

    End Function

    ' Click the CheckBox to take action when clicking the cell. For Keyboard Press. This is normal things, but datagridView doesn't handle.
    ' CellContentClick/CellContentDoubleClick Event not working, so we have to handle normal CellClick.
    Protected Overrides Sub OnCellClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellClick(e)

        ' Header clicks (row -1) never toggle anything, and AutomaticCheck = False turns toggling
        ' off altogether.
        If e.RowIndex > -1 AndAlso AutomaticCheck Then
            Dim cell As DataGridViewCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
            If TypeOf cell Is DataGridViewCheckBoxCell AndAlso Not cell.ReadOnly Then
                ' An empty value converts to False, so the first click on an unset box checks it.
                If Not IsDBNull(cell.Value) AndAlso CType(cell.Value, Boolean) Then ' It is an aliasing usage. cell.value is not boolean value itself. It should be Object/String/whatever value
                    cell.Value = False
                Else
                    cell.Value = True
                End If
            End If
        End If
    End Sub

    ' Mono's check box cell toggles itself as well on a click on its box (and on the space key), in an edit that it
    ' begins though users never edit here. That edit is dropped, so that the toggle of OnCellClick stands.
    Protected Overrides Sub OnCellContentClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        Dim cell As IDataGridViewEditingCell = TryCast(Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
        If cell IsNot Nothing AndAlso EditMode = DataGridViewEditMode.EditProgrammatically Then
            cell.EditingCellValueChanged = False
            CancelEdit()
        End If
    End Sub

    Protected Overrides Sub OnScroll(ByVal e As System.Windows.Forms.ScrollEventArgs)
        MyBase.OnScroll(e)
    End Sub

    ''' <summary>
    ''' Keep track of the mouse button states over columns. Used to implement custom column drawing
    ''' and user visual feedback.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnCellMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseDown(e)
        ' Header visual state: pressed on button down, hover on release or move, normal after a
        ' click or when the mouse leaves.
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = MouseState.down
        End If
    End Sub
    Protected Overrides Sub OnCellMouseUp(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseUp(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = MouseState.hover
        End If
    End Sub
    Protected Overrides Sub OnCellMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseClick(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = MouseState.normal
        End If
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
Protected Overrides Sub OnCellMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseMove(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = MouseState.hover
        End If
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
Protected Overrides Sub OnCellMouseLeave(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellMouseLeave(e)
        If e.RowIndex = -1 Then
            Me.HeaderMouseState(e.ColumnIndex) = MouseState.normal
        End If
    End Sub
    ''' <summary>
    ''' Get or set the mouse state of a particular column.
    ''' </summary>
    ''' <param name="colIdx"></param>
    ''' <remarks></remarks>
    Private Property HeaderMouseState(ByVal colIdx As Integer) As MouseState
        Get
            ' Columns with no recorded state are treated as normal.
            If Me.headerMouseStateList.Item(colIdx) Is Nothing Then
                Return MouseState.normal
            Else
                Return CType(Me.headerMouseStateList.Item(colIdx), MouseState)
            End If
        End Get
        Set(ByVal value As MouseState)
            ' Remove first because Hashtable.Add throws on an existing key.
            Me.headerMouseStateList.Remove(colIdx)
            Me.headerMouseStateList.Add(colIdx, value)
        End Set
    End Property


    ''' <summary>
    ''' The highlight is inset 1 px at top and left and spans only the visible columns. A row at
    ''' (0,40) of height 22 with visible columns 100 and 150 wide gives (1,41,250,20).
    ''' </summary>
    Private Function GetMyRowBounds(ByVal inRowBounds As Rectangle) As Rectangle
        Return New Rectangle(inRowBounds.X + 1, inRowBounds.Y + 1, _
        Me.GetVisibleColumnWidth, inRowBounds.Height - 2)
    End Function

    ''' <summary>
    ''' DrawRectangle covers width+1 by height+1 pixels, so shrinking keeps the header border inside
    ''' the cell. An 80x24 cell gives a 79x22 rectangle.
    ''' </summary>
    Private Function GetMyCellBounds(ByVal inRowBounds As Rectangle) As Rectangle
        Return New Rectangle(inRowBounds.X, inRowBounds.Y, inRowBounds.Width - 1, inRowBounds.Height - 2)
    End Function

    Protected Overrides Sub OnRowPrePaint(ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs)
        Dim sel As Boolean = False
        MyBase.OnRowPrePaint(e)
        ' The base background, including its selection colour, is suppressed. Every row is first
        ' cleared to BackgroundColor, and only then is the overridable highlight drawn.
        e.PaintParts = e.PaintParts And (Not DataGridViewPaintParts.Background)
        Using br As New SolidBrush(Me.BackgroundColor)
            e.Graphics.FillRectangle(br, e.RowBounds)
        End Using
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            sel = True
        End If
        ' virtual method to handle the selection backColor
        Me.DrawRowBackGround(e.Graphics, Me.GetMyRowBounds(e.RowBounds), e.RowIndex, sel)
    End Sub
    Protected Overrides Sub OnRowPostPaint(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        MyBase.OnRowPostPaint(e)
        If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
            ' virtual method to handle the border
            Me.DrawRowBorder(e.Graphics, Me.GetMyRowBounds(e.RowBounds))
        End If
    End Sub
    ''' <summary>
    ''' Header cells are painted entirely here: background, then border, then the base content on
    ''' top. Handled stops the default header painting.
    ''' </summary>
    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        If e.RowIndex = -1 Then
            Me.DrawHeaderBackGround(e.Graphics, e.ColumnIndex, e.CellBounds)
            Me.DrawHeaderBorder(e.Graphics, e.ColumnIndex, Me.GetMyCellBounds(e.CellBounds))
            e.PaintContent(e.CellBounds)
            e.Handled = True
        End If
    End Sub
    Private Sub SipSimpleView_ColumnAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles MyBase.ColumnAdded
        ' to set the resizeable col 
        Me.SetColAutoSizeMode(meResizeColumn, False)
    End Sub

    ' makes it easier to customize the look of the 
    ' grid without overspecializing 
    Protected Overridable Sub DrawRowBackGround(ByVal g As System.Drawing.Graphics, ByVal rowBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal isSel As Boolean)
        ' Unselected rows keep the plain background laid down in OnRowPrePaint.
        If isSel Then
            Dim ul As Color = Color.FromArgb(255, 255, 255, 240)
            Dim ur As Color = Color.FromArgb(255, 255, 255, 215)
            Dim ll As Color = Color.FromArgb(255, 255, 254, 175)
            Dim lr As Color = Color.FromArgb(255, 252, 254, 160)
            RectangleFiller.FillRectangle(g, rowBounds, ul, ur, ll, lr)
        End If
    End Sub
    Protected Overridable Sub DrawRowBorder(ByVal g As System.Drawing.Graphics, ByVal rowBounds As System.Drawing.Rectangle)
        Using p As New Pen(Color.FromArgb(244, 225, 155))
            g.DrawRectangle(p, rowBounds)
        End Using
    End Sub
    Protected Overridable Sub DrawHeaderBackGround(ByVal g As System.Drawing.Graphics, ByVal colIdx As Integer, ByVal cellBounds As System.Drawing.Rectangle)
        Dim ms As MouseState = Me.HeaderMouseState(colIdx)
        Dim ulColor As Color = Color.Transparent
        Dim urColor As Color = Color.Transparent
        Dim llColor As Color = Color.Transparent
        Dim lrColor As Color = Color.Transparent
        ' The True call supplies the upper corners and the False call the lower ones, giving a
        ' four-corner gradient that follows the header's mouse state.
        ulColor = IxsaLix.Controls.Constants.Colors.GetColor(Colors.ColorStyle.blue, ms, True).Color1
        urColor = IxsaLix.Controls.Constants.Colors.GetColor(Colors.ColorStyle.blue, ms, True).Color2
        llColor = IxsaLix.Controls.Constants.Colors.GetColor(Colors.ColorStyle.blue, ms, False).Color1
        lrColor = IxsaLix.Controls.Constants.Colors.GetColor(Colors.ColorStyle.blue, ms, False).Color2
        RectangleFiller.FillRectangle(g, cellBounds, ulColor, urColor, llColor, lrColor)
    End Sub
    Protected Overridable Sub DrawHeaderBorder(ByVal g As Graphics, ByVal colIdx As Integer, _
    ByVal cellBounds As System.Drawing.Rectangle)
        Dim ms As MouseState = Me.HeaderMouseState(colIdx)
        ' Pressed draws an outer frame plus one inset 1 px; hover draws a single frame; normal
        ' draws no border.
        If ms = MouseState.down Then
            Using p1 As New Pen(Color.FromArgb(132, 163, 187))
                g.DrawRectangle(p1, cellBounds)
            End Using
            Using p2 As New Pen(Color.FromArgb(170, 206, 225))
                g.DrawRectangle(p2, _
                cellBounds.Left + 1, cellBounds.Top + 1, cellBounds.Width - 2, cellBounds.Height - 2)
            End Using
        ElseIf ms = MouseState.hover Then
            Using p3 As New Pen(Color.FromArgb(72, 215, 251))
                g.DrawRectangle(p3, cellBounds)
            End Using
        End If
    End Sub


End Class
End Namespace
