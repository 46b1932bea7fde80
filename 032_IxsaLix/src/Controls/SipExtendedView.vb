' Provides a grid that keeps a keyed row collection mirrored into the base DataGridView rows and
' can overlay a per-row "sub text" panel spanning a range of columns. The keyed collection raises
' add, insert, remove and clear events; the handlers below forward them to the base rows and
' detach sub-text panels and their handlers. When ShowSubText is on, each row post-paint adds the
' row's panel as a child control the first time, then recolors, resizes and positions it from
' column widths and the row's top. Mouse input on a panel's child controls is shifted into grid
' coordinates and replayed into the base mouse handling. Clicks on columns listed in
' ContentClickIndexList raise ContentClick instead of the normal selection handling.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix.Handlers

Namespace Controls
    Public Class SipExtendedView
        Inherits SipSimpleView

        ''' <summary>
        ''' Raised when a child control of a row's sub-text panel is double-clicked, with the owning
        ''' row and the control-relative mouse args.
        ''' </summary>
        Public Event SubTextDoubleClick(ByVal row As SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs)
        ''' <summary>
        ''' Raised on mouse down in a sub-text control, after the base grid has handled a copy of
        ''' the event shifted to grid coordinates; e keeps the original control-relative position.
        ''' </summary>
        Public Event SubTextClick(ByVal row As SipViewRow, ByVal e As System.Windows.Forms.MouseEventArgs)
        ''' <summary>
        ''' Raised by OnMouseDown for a left click on a cell whose column index is in
        ''' ContentClickIndexList; row is Nothing for non-image cells, because IsContentClick sets
        ''' outRow only on an image hit.
        ''' </summary>
        Public Event ContentClick(ByVal cell As DataGridViewCell, ByVal row As SipViewRow)


        ''' <summary>
        ''' Flat fill for selected rows when gradient selection is off; it is also the sub-text
        ''' panel colour for every selected row.
        ''' </summary>
        Public selectionColor As Color = Color.FromArgb(255, 252, 254, 186)
        Public meColorGradientSelection As Boolean = True

        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below receive its RowAdd, RowInsert,
        ''' RowRemove and RowsClear events.
        ''' </summary>
        Private WithEvents meRows As New SipRowCollection(Me)
        ''' <summary>
        ''' Replaced by InitRowTemplate with an instance of meRowType.
        ''' </summary>
        Private meRowTemplate As New SipViewRow
        ''' <summary>
        ''' Column indexes treated as content-click columns; they are matched against
        ''' cell.ColumnIndex in OnMouseDown and OnDoubleClick.
        ''' </summary>
        Private meContentClickIndexList As New List(Of Long)
        ''' <summary>
        ''' Must be a type Activator.CreateInstance can build without arguments and that converts to
        ''' SipViewRow.
        ''' </summary>
        Private meRowType As Type = GetType(SipViewRow)
        Private meRowHeight As Integer = 20
        ''' <summary>
        ''' Sub-text geometry: the panel is meSubTextHeight minus 3 pixels tall, placed
        ''' meSubTextPositionY plus 2 pixels below the row top, and spans from the sum of the column
        ''' widths before the start column to the sum before the end column.
        ''' </summary>
        Private meSubTextHeight As Integer = 0
        Private meSubTextPositionY As Integer = 0
        Private meSubTextStartColumn As Integer = 0
        Private meSubTextEndColumn As Integer = 0
        Private meShowSubText As Boolean = False
        ''' <summary>
        ''' When True, rows without their own colour alternate between two light greys.
        ''' </summary>
        Private meVariantRowMarking As Boolean = False
        Private meAllowUserToDeleteRows As Boolean = False


        ''' <summary>
        ''' The base initialisation runs first, then the template is built from the current row
        ''' type.
        ''' </summary>
        Public Overrides Sub Init()
            MyBase.Init()
            InitRowTemplate()
        End Sub

        ''' <summary>
        ''' Rebuilds the template at once; rows already in the grid are not touched.
        ''' </summary>
        Public Sub SetRowType(ByVal inType As Type)
            meRowType = inType
            InitRowTemplate()
        End Sub

        ''' <summary>
        ''' The height is applied after the new instance is created, because the fresh template
        ''' would not carry the earlier value.
        ''' </summary>
        Private Sub InitRowTemplate()
            meRowTemplate = Activator.CreateInstance(meRowType)
            ' RowTemplate here is this class's property, so the height goes onto meRowTemplate.
            RowTemplate.Height = meRowHeight
            MyBase.Font = New Font("Verdana", 9)
        End Sub

        Public Sub SortNumber(ByVal inCol As DataGridViewColumn)
            SortNumber(inCol, SortOrder.Ascending)
        End Sub

        ''' <summary>
        ''' Sorting is delegated to the base Sort with a comparer built from the column and
        ''' direction; the one-argument overload sorts ascending.
        ''' </summary>
        Public Sub SortNumber(ByVal inCol As DataGridViewColumn, ByVal sortDirection As SortOrder)
            MyBase.Sort(New SipViewNumberComaprer(inCol, sortDirection))
        End Sub

        ''' <summary>
        ''' Returns the live list, so callers register content-click columns by adding to it.
        ''' </summary>
        Public ReadOnly Property ContentClickIndexList() As List(Of Long)
            Get
                Return meContentClickIndexList
            End Get
        End Property

        Public Property ColorGradientSelection() As Boolean
            Get
                Return meColorGradientSelection
            End Get
            Set(ByVal value As Boolean)
                meColorGradientSelection = value
            End Set
        End Property

        ''' <summary>
        ''' The setter updates the template height straight away; rows already present keep their
        ''' height.
        ''' </summary>
        Public Property RowHeight() As Integer
            Get
                Return meRowHeight
            End Get
            Set(ByVal n As Integer)
                meRowHeight = n
                RowTemplate.Height = meRowHeight
            End Set
        End Property

        Public Property SubTextHeight() As Integer
            Get
                Return meSubTextHeight
            End Get
            Set(ByVal n As Integer)
                meSubTextHeight = n
            End Set
        End Property

        Public Property SubTextPositionY() As Integer
            Get
                Return meSubTextPositionY
            End Get
            Set(ByVal n As Integer)
                meSubTextPositionY = n
            End Set
        End Property

        Public Property SubTextStartColumn() As Integer
            Get
                Return meSubTextStartColumn
            End Get
            Set(ByVal n As Integer)
                meSubTextStartColumn = n
            End Set
        End Property

        Public Property SubTextEndColumn() As Integer
            Get
                Return meSubTextEndColumn
            End Get
            Set(ByVal n As Integer)
                meSubTextEndColumn = n
            End Set
        End Property

        Public Property ShowSubText() As Boolean
            Get
                Return meShowSubText
            End Get
            Set(ByVal b As Boolean)
                meShowSubText = b
            End Set
        End Property

        ''' <summary>
        ''' The flag is stored on the row collection rather than on this control.
        ''' </summary>
        Public Property SubTextMultiline() As Boolean
            Get
                Return Rows.SubTextMultiline
            End Get
            Set(ByVal b As Boolean)
                Rows.SubTextMultiline = b
            End Set
        End Property

        Public Property VariantRowMarking() As Boolean
            Get
                Return meVariantRowMarking
            End Get
            Set(ByVal b As Boolean)
                meVariantRowMarking = b
            End Set
        End Property

        ''' <summary>
        ''' The base collection, indexed by display position; code below uses it wherever it needs
        ''' rows by index.
        ''' </summary>
        Public ReadOnly Property RowsOrg() As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property

        ''' <summary>
        ''' Hides the base Rows; adding through it raises RowAdd, which Rows_Add forwards to the
        ''' base collection.
        ''' </summary>
        Public ReadOnly Property Rows() As SipRowCollection
            Get
                Return meRows
            End Get

        End Property

        Public ReadOnly Property RowTemplate() As SipViewRow
            Get
                Return meRowTemplate
            End Get
        End Property

        ''' <summary>
        ''' The getter returns keys in SelectedRows order. The setter clears the selection first, so
        ''' keys that are not found end up unselected; each item must convert to Long.
        ''' </summary>
        Public Property SelectedKeys() As ArrayList
            Get
                Dim al As New ArrayList
                If SelectedRows.Count > 0 Then
                    For Each sv As SipViewRow In SelectedRows
                        al.Add(sv.Key())
                    Next
                End If
                Return al
            End Get
            Set(ByVal value As ArrayList)
                ClearSelection()
                If value IsNot Nothing Then
                    For Each l As Long In value
                        If Rows.ContainsKey(l) Then Rows(l).Selected = True
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only a checkbox column yields rows; any other column type gives an empty list. A cell
        ''' whose Value is Nothing converts to False.
        ''' </summary>
        Public Property CheckedRows(ByVal column As Integer) As ArrayList
            Get
                Dim al As New ArrayList
                If DesignMode Then
                    Return al
                End If
                If TypeOf Me.Columns(column) Is DataGridViewCheckBoxColumn Then
                    For Each r As SipViewRow In Rows
                        If Convert.ToBoolean(r.Cells(column).Value) Then al.Add(r)
                    Next
                End If
                Return al
            End Get
            Set(ByVal value As ArrayList)
                If DesignMode Then
                    Return
                End If
                For Each r As SipViewRow In value
                    Dim viewRow As SipViewRow = Rows(r.Key)
                    If viewRow IsNot Nothing Then
                        viewRow.Cells(column).Value = True
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Keys of the rows CheckedRows returns, so a non-checkbox column again gives an empty
        ''' list.
        ''' </summary>
        Public Property CheckedKeys(ByVal column As Integer) As ArrayList
            Get
                Dim al As New ArrayList
                Dim rowList As ArrayList = Me.CheckedRows(column)
                For Each r As SipViewRow In rowList
                    al.Add(r.Key)
                Next
                Return al
            End Get
            Set(ByVal value As ArrayList)
                If DesignMode Then
                    Return
                End If
                For Each keyValue As Long In value
                    Dim viewRow As SipViewRow = Rows(keyValue)
                    If viewRow IsNot Nothing Then
                        viewRow.Cells(column).Value = True
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Unchecks the column on every row in the keyed collection.
        ''' </summary>
        Public Sub ClearCheck(ByVal column As Integer)
            For Each r As SipViewRow In Rows
                r.Cells(column).Value = False
            Next
        End Sub

        ''' <summary>
        ''' Wires only the direct children of an already created panel. ShowSubTextControls calls
        ''' this once, when the panel first joins the grid's controls, so the handlers are not
        ''' attached twice.
        ''' </summary>
        Private Sub AddSubTextControlHandlers(ByVal r As SipViewRow)
            If r.SubTextPanelCreated Then
                For Each con As Control In r.SubTextPanel.Controls
                    AddHandler con.MouseDoubleClick, AddressOf SubTextControl_MouseDoubleClick
                    AddHandler con.MouseWheel, AddressOf SubTextControl_MouseWheel
                    AddHandler con.MouseDown, AddressOf SubTextControl_MouseDown
                    AddHandler con.MouseUp, AddressOf SubTextControl_MouseUp
                    AddHandler con.DragEnter, AddressOf SubTextControl_DragEnter
                    AddHandler con.DragOver, AddressOf SubTextControl_DragOver
                    AddHandler con.DragLeave, AddressOf SubTextControl_DragLeave
                    AddHandler con.DragDrop, AddressOf SubTextControl_DragDrop
                Next
            End If
        End Sub

        ''' <summary>
        ''' Mirror of AddSubTextControlHandlers; it must run before a panel is dropped, or its
        ''' controls would keep raising into this grid.
        ''' </summary>
        Private Sub RemoveSubTextControlHandlers(ByVal r As SipViewRow)
            If r.SubTextPanelCreated Then
                For Each con As Control In r.SubTextPanel.Controls
                    RemoveHandler con.MouseDoubleClick, AddressOf SubTextControl_MouseDoubleClick
                    RemoveHandler con.MouseWheel, AddressOf SubTextControl_MouseWheel
                    RemoveHandler con.MouseDown, AddressOf SubTextControl_MouseDown
                    RemoveHandler con.MouseUp, AddressOf SubTextControl_MouseUp
                    RemoveHandler con.DragEnter, AddressOf SubTextControl_DragEnter
                    RemoveHandler con.DragOver, AddressOf SubTextControl_DragOver
                    RemoveHandler con.DragLeave, AddressOf SubTextControl_DragLeave
                    RemoveHandler con.DragDrop, AddressOf SubTextControl_DragDrop
                Next
            End If
        End Sub

        ''' <summary>
        ''' Drag events are forwarded unchanged because DragEventArgs carries screen coordinates,
        ''' which need no shifting.
        ''' </summary>
        Private Sub SubTextControl_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
            MyBase.OnDragDrop(e)
        End Sub

        Private Sub SubTextControl_DragLeave(ByVal sender As Object, ByVal e As EventArgs)
            MyBase.OnDragLeave(e)
        End Sub

        Private Sub SubTextControl_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            MyBase.OnDragOver(e)
        End Sub

        Private Sub SubTextControl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
            MyBase.OnDragEnter(e)
        End Sub

        ''' <summary>
        ''' The owning row is found through the collection; events from controls with no known
        ''' parent row are ignored.
        ''' </summary>
        Private Sub SubTextControl_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim r As SipViewRow = Rows.GetParentRow(sender)
            If r IsNot Nothing Then
                RaiseEvent SubTextDoubleClick(r, e)
            End If
        End Sub

        ''' <summary>
        ''' The base grid receives coordinates shifted to the grid, so selection behaves as if the
        ''' row itself had been clicked.
        ''' </summary>
        Private Sub SubTextControl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim r As SipViewRow = Rows.GetParentRow(sender)
            If r IsNot Nothing Then
                MyBase.OnMouseDown(GetMouseEvents(r, e))
                If r IsNot Nothing Then RaiseEvent SubTextClick(r, e)
            End If
        End Sub

        Private Sub SubTextControl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim r As SipViewRow = Rows.GetParentRow(sender)
            If r IsNot Nothing Then
                MyBase.OnMouseUp(GetMouseEvents(r, e))
            End If
        End Sub

        ''' <summary>
        ''' Only moves focus to the grid; the wheel event itself is not forwarded.
        ''' </summary>
        Private Sub SubTextControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Focus()
        End Sub

        ''' <summary>
        ''' Adds up Left and Top from the row's SubTextControl up through its parents, stopping
        ''' after the SipRowSubTextPanel, which sits directly in the grid. Example: control at (4,
        ''' 2) in a panel at (133, 60), click at (10, 5) gives (147, 67).
        ''' </summary>
        Private Function GetMouseEvents(ByVal r As SipViewRow, ByVal e As MouseEventArgs) As MouseEventArgs
            Dim controlX As Integer = 0
            Dim controlY As Integer = 0

            Dim c As Control = r.SubTextControl
            Do
                controlX += c.Left
                controlY += c.Top
                If TypeOf c Is SipRowSubTextPanel Then Exit Do
                c = c.Parent
            Loop While c IsNot Nothing

            controlX += e.X
            controlY += e.Y

            Return New MouseEventArgs(e.Button, e.Clicks, controlX, controlY, e.Delta)
        End Function

        Private Sub Rows_Add(ByVal row As SipViewRow) Handles meRows.RowAdd
            MyBase.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The position is converted to Int32, so a value outside that range throws an
        ''' OverflowException.
        ''' </summary>
        Private Sub Rows_Insert(ByVal pos As Long, ByVal row As SipViewRow) Handles meRows.RowInsert
            MyBase.Rows.Insert(Convert.ToInt32(pos), row)
        End Sub

        ''' <summary>
        ''' Handlers are detached only if a SubTextControl exists; the panel is taken out of the
        ''' grid's controls before the row leaves the base collection and its sub text is discarded.
        ''' </summary>
        Private Sub Rows_Remove(ByVal row As SipViewRow) Handles meRows.RowRemove
            If row IsNot Nothing Then
                If row.SubTextControl IsNot Nothing Then
                    RemoveSubTextControlHandlers(row)
                End If
                Me.Controls.Remove(row.SubTextPanel)
                MyBase.Rows.Remove(row)
                row.KillSubText()
            End If
        End Sub

        ''' <summary>
        ''' Tears down sub text for every base row, then removes every SipRowSubTextPanel child,
        ''' walking backwards so RemoveAt does not shift indexes still to be visited, and clears the
        ''' base rows last.
        ''' </summary>
        Private Sub meRows_RowsClear() Handles meRows.RowsClear
            For Each vr As SipViewRow In RowsOrg
                RemoveSubTextControlHandlers(vr)
                vr.KillSubText()
            Next
            For t As Integer = Me.Controls.Count - 1 To 0 Step -1
                If TypeOf Me.Controls(t) Is SipRowSubTextPanel Then
                    Me.Controls.RemoveAt(t)
                End If
            Next
            MyBase.Rows.Clear()
        End Sub

        ''' <summary>
        ''' Selected rows get the base gradient or the flat selection colour. Unselected rows use
        ''' their own BackColor when its alpha is not 0, otherwise the alternating colour when
        ''' marking is on, and otherwise nothing is filled here.
        ''' </summary>
        Protected Overrides Sub DrawRowBackGround(ByVal g As Graphics, ByVal rowBounds As Rectangle, ByVal rowIndex As Integer, ByVal isSel As Boolean)
            If isSel Then
                If meColorGradientSelection Then
                    MyBase.DrawRowBackGround(g, rowBounds, rowIndex, isSel)
                Else
                    Using b As New SolidBrush(selectionColor)
                        g.FillRectangle(b, rowBounds)
                    End Using
                End If
            Else
                Dim r As SipViewRow = Rows.ItemByIndex(rowIndex)
                If r.BackColor.A = 0 Then
                    If meVariantRowMarking Then
                        Using b As New SolidBrush(RowBackColor(rowIndex))
                            g.FillRectangle(b, rowBounds)
                        End Using
                    End If
                Else
                    Using b As New SolidBrush(r.BackColor)
                        g.FillRectangle(b, rowBounds)
                    End Using
                End If
            End If
            ' The painted bounds are stored on the row for later use.
            Rows.ItemByIndex(rowIndex).Bounds = rowBounds
        End Sub

        ''' <summary>
        ''' An alpha of 0 means the row has no colour of its own. Example: row 3 with no colour and
        ''' marking on gives 3 Mod 2 = 1, so (240, 240, 240); with marking off it gives
        ''' BackgroundColor.
        ''' </summary>
        ReadOnly Property RowBackColor(ByVal rowIndex As Integer) As Color
            Get
                Dim r As SipViewRow = RowsOrg.Item(rowIndex)
                If r.BackColor.A <> 0 Then Return r.BackColor
                If meVariantRowMarking Then
                    If rowIndex Mod 2 = 0 Then
                        Return Color.FromArgb(255, 248, 248, 248)
                    Else
                        Return Color.FromArgb(255, 240, 240, 240)
                    End If
                Else
                    Return BackgroundColor
                End If
            End Get
        End Property

        ''' <summary>
        ''' Runs after the base post-paint, so the panel is placed over a row that is already drawn.
        ''' </summary>
        Protected Overrides Sub OnRowPostPaint(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
            MyBase.OnRowPostPaint(e)

            If meShowSubText Then
                ShowSubTextControls(e)
            End If
        End Sub

        ''' <summary>
        ''' Hides panels of off-screen rows first, then skips rows whose SubText is blank after
        ''' trimming; SubText must not be Nothing, since Trim is called on it. Colour, font, size
        ''' and location are reapplied on every paint.
        ''' </summary>
        Protected Overridable Sub ShowSubTextControls(ByVal e As DataGridViewRowPostPaintEventArgs)
            Dim r As SipViewRow = MyBase.Rows(e.RowIndex)

            HideNotDisplayedSubTextControls()

            If String.IsNullOrEmpty(r.SubText.Trim()) Then Exit Sub

            If Not Me.Controls.Contains(r.SubTextPanel) Then
                Me.Controls.Add(r.SubTextPanel)
                AddSubTextControlHandlers(r)
            End If

            If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                r.SubTextPanel.BackColor = selectionColor
                r.SubTextControl.BackColor = selectionColor
            Else
                r.SubTextPanel.BackColor = RowBackColor(e.RowIndex)
                r.SubTextControl.BackColor = RowBackColor(e.RowIndex)
            End If
            r.SubTextPanel.Font = New Font("Verdana", 9)
            r.SubTextPanel.Size = GetSubTextSize()
            r.SubTextPanel.Location = GetSubTextLocation(e.RowBounds.Y)
            r.SubTextPanel.Visible = True
            r.SubTextPanel.Refresh()
            r.EnableSubText()
        End Sub

        ''' <summary>
        ''' Hiding applies to every row, while showing applies only to displayed rows.
        ''' </summary>
        Private Sub SetSubTextControlsVisible(ByVal inVisible As Boolean)
            For Each r As SipViewRow In Rows
                If r.Displayed Or inVisible = False Then
                    r.SubTextPanel.Visible = inVisible
                End If
            Next
        End Sub

        ''' <summary>
        ''' When called off the UI thread the work is queued with BeginInvoke and runs later,
        ''' asynchronously.
        ''' </summary>
        Private Sub HideNotDisplayedSubTextControls()
            If Me.InvokeRequired Then
                Me.BeginInvoke(New NoParameterHandler(AddressOf INVOKE_HideNotDisplayedSubTextControls))
            Else
                INVOKE_HideNotDisplayedSubTextControls()
            End If
        End Sub

        ''' <summary>
        ''' Walks the base rows by index and hides the sub text of each row that is not displayed.
        ''' </summary>
        Private Sub INVOKE_HideNotDisplayedSubTextControls()
            For i As Integer = 0 To Me.RowsOrg.Count - 1
                If Not Me.RowsOrg(i).Displayed Then
                    CType(Me.RowsOrg(i), SipViewRow).HideSubText()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Example: start column 2 with visible widths 50 and 80 gives left 130, so x is 133; a row
        ''' top of 40 with offset 18 gives y 60.
        ''' </summary>
        Private Function GetSubTextLocation(ByVal rowTop As Integer) As Point
            GetSubTextLocation = New Point(GetSubTextLeft() + 3, rowTop + meSubTextPositionY + 2)
        End Function

        ''' <summary>
        ''' Since r is Width minus the right edge, w works out to right minus left minus 6, less the
        ''' scrollbar width when it shows. Example: left 130, right 400 gives 264.
        ''' </summary>
        Private Function GetSubTextSize() As Size
            Dim w As Integer = 0
            Dim r As Integer = Me.Width - GetSubTextRight()
            Dim l As Integer = GetSubTextLeft()
            w = Me.Width - l - r - 6
            If VScrollBarVisible Then w -= GetVScrollBar().Width
            GetSubTextSize = New Size(w, meSubTextHeight - 3)
        End Function


        ''' <summary>
        ''' Sums the visible column widths below the start column, skipping hidden ones; the start
        ''' column must not exceed the column count.
        ''' </summary>
        Private Function GetSubTextLeft() As Integer
            GetSubTextLeft = 0
            For c As Integer = 0 To meSubTextStartColumn - 1
                If Me.Columns(c).Visible Then
                    GetSubTextLeft += Me.Columns(c).Width
                End If
            Next
        End Function

        ''' <summary>
        ''' Same sum up to the end column, clamped to the control width so the right margin in
        ''' GetSubTextSize never goes negative.
        ''' </summary>
        Private Function GetSubTextRight() As Integer
            GetSubTextRight = 0
            For c As Integer = 0 To meSubTextEndColumn - 1
                If Me.Columns(c).Visible Then
                    GetSubTextRight += Me.Columns(c).Width
                End If
            Next
            If GetSubTextRight > Me.Width Then
                GetSubTextRight = Me.Width
            End If
        End Function

        ''' <summary>
        ''' Hides the base property and only stores the flag read by the KeyDown handler; the base
        ''' grid's own setting is not changed here.
        ''' </summary>
        Public Property AllowUserToDeleteRows() As Boolean
            Get
                Return meAllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                meAllowUserToDeleteRows = value
            End Set
        End Property

        ''' <summary>
        ''' Keys are collected first, because removing rows while looping over SelectedRows would
        ''' change that collection mid-loop.
        ''' </summary>
        Private Sub SipExtendedView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            If AllowUserToDeleteRows Then
                If e.KeyCode = Keys.Delete Then
                    Dim keyList As New List(Of Long)
                    For Each r As SipViewRow In SelectedRows
                        keyList.Add(r.Key)
                    Next
                    For Each key As Long In keyList
                        Rows.Remove(key)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The cursor position is converted to client coordinates; double-clicks on content-click
        ''' columns do not reach the base handler.
        ''' </summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
            Dim p As Point = Me.PointToClient(Cursor.Position)
            Dim cell As DataGridViewCell = Nothing, row As SipViewRow = Nothing
            Dim passToBase As Boolean = True
            If IsContentClick(p.X, p.Y, cell, row) Then
                If meContentClickIndexList.Contains(cell.ColumnIndex) Then
                    passToBase = False
                End If
            End If
            If passToBase Then MyBase.OnDoubleClick(e)
        End Sub

        ''' <summary>
        ''' A left click on a content-click column raises ContentClick and skips the base handling,
        ''' so the selection stays as it was; every other click goes to the base.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

            Dim cell As DataGridViewCell = Nothing
            Dim isContent As Boolean
            Dim row As SipViewRow = Nothing

            isContent = IsContentClick(e.X, e.Y, cell, row)
            If isContent Then
                If meContentClickIndexList.Contains(cell.ColumnIndex) And e.Button = Windows.Forms.MouseButtons.Left Then
                    RaiseEvent ContentClick(cell, row)
                Else
                    MyBase.OnMouseDown(e)
                End If
            Else
                MyBase.OnMouseDown(e)
            End If

        End Sub

        Private Function IsContentClick(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim cell As System.Windows.Forms.DataGridViewCell = Nothing
            Dim row As SipViewRow = Nothing
            Return IsContentClick(x, y, cell, row)
        End Function

        ''' <summary>
        ''' On an image cell the point must fall inside ImageBounds, edges included, and those
        ''' bounds are compared directly with client coordinates. Any other cell counts anywhere,
        ''' but outRow is left unset.
        ''' </summary>
        Private Function IsContentClick(ByVal x As Integer, ByVal y As Integer, ByRef outCell As System.Windows.Forms.DataGridViewCell, ByRef outRow As SipViewRow) As Boolean
            Dim cellIdx As Integer
            Dim row As SipViewRow = GetRowUnder(x, y, cellIdx)
            IsContentClick = False
            If row IsNot Nothing Then
                If TypeOf row.Cells(cellIdx) Is SipImageCell Then
                    Dim imageBounds As Rectangle = CType(row.Cells(cellIdx), SipImageCell).ImageBounds
                    If x >= imageBounds.X And x <= imageBounds.X + imageBounds.Width And _
                        y >= imageBounds.Y And y <= imageBounds.Y + imageBounds.Height Then
                        outCell = row.Cells(cellIdx)
                        outRow = row
                        Return True
                    End If
                Else
                    outCell = row.Cells(cellIdx)
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Scans displayed rows in collection order and returns the first whose ContainsPoint
        ''' matches, which also sets outCell; it returns Nothing when no row matches.
        ''' </summary>
        Public Function GetRowUnder(ByVal x As Integer, ByVal y As Integer, ByRef outCell As Integer) As SipViewRow
            For Each r As SipViewRow In Rows
                If r.Displayed Then
                    If r.ContainsPoint(x, y, outCell) Then
                        Return r
                    End If
                End If
            Next
            Return Nothing
        End Function

        Private Sub SipExtendedView_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            ResizeSubText()
        End Sub

        ''' <summary>
        ''' Loops to the keyed collection's count but indexes the base rows, which hold the same
        ''' rows. Only the size is updated; the next paint sets the location.
        ''' </summary>
        Private Sub ResizeSubText()
            For i As Integer = 0 To Rows.Count - 1
                Dim row As SipViewRow = Me.RowsOrg(i)
                If row.Displayed And row.Visible Then
                    If row.SubTextPanel IsNot Nothing Then
                        row.SubTextPanel.Size = GetSubTextSize()
                    End If
                End If
            Next
        End Sub

    End Class
End Namespace
