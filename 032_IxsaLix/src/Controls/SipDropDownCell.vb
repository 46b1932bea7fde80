' Draws a grid cell as a button that opens a context menu of items and shows the chosen item's
' text as the cell value. Paint records the cell's bounds in the me* fields, and OnClick,
' ShowDropDownList, MouseOnSmallArrowRect and the button drawing all rely on them, so they hold
' zero until the cell has been painted once. A click either opens the menu or re-selects the
' current item. Choosing a menu item goes through SelectItem, which sets Value, Image and
' meSelectedItem, repaints the cell and raises ItemSelected with a key parsed from the item's
' Name. Mouse moves and leaves toggle mHover, which widens the drawn button.
#Region " Imports "

Imports System.Windows.Forms
Imports IxsaLix.Diagnostics
Imports System.Drawing.Drawing2D

#End Region

Namespace Controls

    Partial Public Class SipDropDownCell
        Inherits DataGridViewTextBoxCell

#Region " Enumerations "

        Public Enum SipCellDropDownStyle
            DropDownButton = 1
            SplitButton = 2
        End Enum

#End Region

#Region " Properties and Variables "

        ''' <summary>
        ''' Owns the items shown by the drop-down, and Items exposes its collection. Its ItemClicked
        ''' event is the path by which a user choice reaches SelectItem.
        ''' </summary>
        Public WithEvents dropDownMenu As New SipContextMenu
        Public Event ItemSelected(ByVal sender As Object, ByVal key As Long)

        ''' <summary>
        ''' DropDownButton opens the menu on any click. SplitButton opens it only from the
        ''' right-hand 20 pixels, and a click elsewhere re-selects the current item.
        ''' </summary>
        Public DropDownStyle As SipCellDropDownStyle = SipCellDropDownStyle.DropDownButton
        Private meDropDownPos As Point

        Private meWidth As Integer = 0
        Private meHeight As Integer = 0
        Private meLeft As Integer = 0
        Private meTop As Integer = 0
        Private meImage As Image = Nothing
        Private meReadOnlyForeColor As Color = Color.Gray
        Private meSelectedItem As ToolStripItem = Nothing

        Private prevCursor As Cursor = Cursors.Arrow

        Private readOnlyforeColorSet As Boolean = False

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()

            ' The cell's style format is set to "s" for every new cell.
            Style.Format = "s"

            ' The margins are switched off and AutoSize is disabled, so ShowDropDownList sizes the
            ' menu itself. SelectItem copies item images only while ShowImageMargin is True.
            With dropDownMenu
                .AutoSize = False
                .ShowImageMargin = False
                .ShowCheckMargin = False
            End With

        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Returns early when the cell is not yet in a grid, so property setters can call it on a
        ''' detached cell.
        ''' </summary>
        Public Sub Refresh()

            If Not DataGridView Is Nothing Then
                Me.DataGridView.InvalidateCell(Me)
            End If

        End Sub

#End Region

#Region " Properties "

        Public Property ReadOnlyForeColor() As Color
            Get
                ' Until a colour is assigned, the getter copies the owning column's default
                ' ForeColor on every read, so later column changes are still picked up.
                If Me.readOnlyforeColorSet = False Then
                    meReadOnlyForeColor = Me.OwningColumn.DefaultCellStyle.ForeColor
                End If
                Return meReadOnlyForeColor
            End Get
            Set(ByVal value As Color)
                meReadOnlyForeColor = value
                readOnlyforeColorSet = True
                Refresh()
            End Set
        End Property

        Public Overrides Property [ReadOnly]() As Boolean
            Get
                Return MyBase.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                MyBase.ReadOnly = value
                Refresh()
            End Set
        End Property

        Public ReadOnly Property OwningColumn() As SipDropDownColumn
            Get
                Return CType(MyBase.OwningColumn, SipDropDownColumn)
            End Get
        End Property

        Public Property Image() As Image
            Get
                Return meImage
            End Get
            Set(ByVal value As Image)
                meImage = value
                Refresh()
            End Set
        End Property

        Public ReadOnly Property Items() As ToolStripItemCollection
            Get
                Return dropDownMenu.Items
            End Get
        End Property

        ''' <summary>
        ''' Returning Nothing means the grid hosts no editing control, so the value changes only
        ''' through SelectItem.
        ''' </summary>
        Public Overrides ReadOnly Property EditType() As System.Type
            Get
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub OnClick(ByVal e As DataGridViewCellEventArgs)
            ' The split point lies 20 pixels from the cell's right edge. For a 100-pixel cell it
            ' is 80, so a mouse-down at X=85 opens the list and X=30 re-selects the current item.
            Dim imageWidth As Integer = meWidth - 20

            If Me.DropDownStyle = SipCellDropDownStyle.DropDownButton Then

                ' A read-only cell ignores clicks in DropDownButton mode.
                If [ReadOnly] = False Then ShowDropDownList()

            ElseIf Me.DropDownStyle = SipCellDropDownStyle.SplitButton Then

                'Check if we have clicked on the smaller down button or the larger button on the left
                If TypeOf Me.DataGridView Is SipSimpleView Then
                    If CType(Me.DataGridView, SipSimpleView).cellMDownPos.X >= imageWidth Then
                        If [ReadOnly] = False Then ShowDropDownList()
                    Else
                        SelectItem(meSelectedItem)
                    End If
                Else
                    ' When the grid is not a SipSimpleView, there is no click position to test, so
                    ' the whole cell acts as the left button.
                    SelectItem(meSelectedItem)
                End If

            End If

        End Sub

        Protected Sub ShowDropDownList()

            Dim maxWidth As Integer
            Dim tmpWidth As Integer = 0
            Dim itm As ToolStripItem

            ' The menu is never narrower than the cell as last painted.
            maxWidth = Me.meWidth
            dropDownMenu.Height = 0
            For Each itm In dropDownMenu.Items
                tmpWidth = GetMaxItemWidth(itm)
                If tmpWidth > maxWidth Then maxWidth = tmpWidth
            Next

            ' Every item gets the same width and a fixed 20-pixel height, and the menu height is
            ' their sum plus 4. Five items give a menu 104 pixels tall.
            For Each itm In dropDownMenu.Items
                itm.AutoSize = False
                itm.Width = maxWidth
                itm.Height = 20
                dropDownMenu.Height += itm.Height
            Next

            dropDownMenu.Width = maxWidth
            dropDownMenu.Height += 4

            ' meDropDownPos is used as the grid-relative position where the menu appears.
            dropDownMenu.Show(Me.DataGridView, meDropDownPos)

        End Sub

        Protected Function GetMaxItemWidth(ByVal itm As ToolStripItem) As Integer

            ' The 17 pixels are added to the measured text width. Text measuring 63.4 pixels gives
            ' 80.4, which is rounded to 80 when stored in the Integer.
            Dim maxWidth As Integer = 17

            Using g As Graphics = itm.Owner.CreateGraphics, sf As New StringFormat(StringFormatFlags.NoWrap)
                ' The 10000-pixel width and the NoWrap flag keep the text on a single line, so
                ' only its full length is measured.
                Dim freeStringSpace As New SizeF(10000, 40)
                Dim size As SizeF = g.MeasureString(itm.Text, itm.Font, freeStringSpace, _
                                        sf, _
                                        itm.Text.Length, 1)

                maxWidth += size.Width
            End Using

            Return maxWidth

        End Function

#End Region

#Region " Selected Item Handling "

        Public Property SelectedItem() As ToolStripItem
            Get
                Return meSelectedItem
            End Get
            Set(ByVal value As ToolStripItem)
                SelectItem(value)
            End Set
        End Property

        ''' <summary>
        ''' Clicking a menu item selects it just as setting SelectedItem does.
        ''' </summary>
        Private Sub dropDownMenu_ItemClicked(ByVal sender As Object, ByVal srcCtrl As Control, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles dropDownMenu.ItemClicked

            SelectItem(e.ClickedItem)

        End Sub

#End Region

        Public Sub SelectItem(ByVal itm As ToolStripItem)
            ' The key stays -1 when the item is Nothing or its Name is not a whole number in the Long range.
            Dim key As Long = -1

            If itm Is Nothing Then
                meSelectedItem = Nothing
                Me.Image = Nothing
                Me.Value = ""
            Else

                ' The item's image is carried over only while the menu shows an image margin.
                If dropDownMenu.ShowImageMargin = True Then
                    Me.Image = itm.Image
                Else
                    Me.Image = Nothing
                End If

                meSelectedItem = itm
                Me.Value = itm.Text
                ' Names are expected to hold numeric keys. An item named "42" raises key 42, and a
                ' name such as "abc" leaves the key at -1.
                If Not Long.TryParse(itm.Name, key) Then key = -1
            End If

            ' The cell is repainted before ItemSelected is raised, so handlers already see the new
            ' text when the cell is in a grid.
            Refresh()

            RaiseEvent ItemSelected(Me, key)

        End Sub

#Region " Painting and drawing interface "

        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

            ' The row colour comes from the grid as a SipExtendedView. It is filled only for
            ' unselected rows, so selected rows keep the grid's own selection painting.
            Dim bgColor As Color = CType(Me.DataGridView, SipExtendedView).RowBackColor(Me.RowIndex)
            Dim selected As Boolean = Me.OwningRow.Selected

            ' These cached bounds are what the click, sizing and hover code later measure against.
            meWidth = cellBounds.Width
            meHeight = cellBounds.Height
            meLeft = cellBounds.Left
            meTop = cellBounds.Top

            If selected = False Then
                Using bgBrush As New SolidBrush(bgColor)
                    graphics.FillRectangle(bgBrush, cellBounds)
                End Using
            End If

            ' The arrow is painted before the text, so the text is drawn on top of it.
            DrawArrow(graphics)
            DrawText(graphics, selected)

        End Sub

        Private Function GetFont() As Font
            ' Falls back to the grid's font when the column has none. On any error it reports the
            ' exception and returns a new 8.5-point Arial font.
            Try
                If Me.OwningColumn.DefaultCellStyle.Font Is Nothing Then
                    Return Me.DataGridView.Font
                Else
                    Return Me.OwningColumn.DefaultCellStyle.Font
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return New Font("Arial", 8.5F, FontStyle.Regular)
            End Try
        End Function

#Region " DrawArrow Methods "

        Public Function MouseOnSmallArrowRect() As Boolean
            Dim ret As Boolean = False
            Dim mPoint As New Point(0, 0)

            Try

                mPoint = CType(Me.DataGridView, SipSimpleView).cellMDownPos

                ' Both ends of the range count. For a 100-pixel cell, X from 80 to 100 returns
                ' True, and a failed cast reports the error and returns False.
                If mPoint.X >= meWidth - 20 And mPoint.X <= meWidth Then
                    ret = True
                End If

            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                ret = False
            End Try

            Return ret

        End Function

        Private Sub DrawArrowBackGround(ByVal g As Graphics)
            Dim buttonTop As Integer = meTop + 4
            Dim butonBottom As Integer = meTop + 4 + 16
            Dim buttonLeft As Integer = meLeft + 4
            Dim buttonRight As Integer = meLeft + meWidth - 4

            Dim buttonBorder As New Pen(Color.FromArgb(72, 215, 251))
            Dim btnGradientColor1 As Color = Color.FromArgb(232, 246, 253)
            Dim btnGradientColor2 As Color = Color.FromArgb(169, 219, 246)
            Dim linBrush As Brush

            ' Without hover, the button covers only the right-hand 16 pixels (from width-20 to
            ' width-4). While hovering, it spans from 4 pixels in on the left.
            If mHover = False Then buttonLeft = meLeft + meWidth - 20
            ' The button is normally 16 pixels tall from 4 below the top. In an 18-pixel-high
            ' cell, its bottom is clamped to top+15 so it stays inside the cell.
            If butonBottom > meTop + meHeight - 3 Then butonBottom = meTop + meHeight - 3

            Dim btnRect As Rectangle = New Rectangle(buttonLeft, buttonTop, buttonRight - buttonLeft, butonBottom - buttonTop)

            linBrush = New LinearGradientBrush(btnRect, btnGradientColor1, btnGradientColor2, LinearGradientMode.Vertical)

            g.FillRectangle(linBrush, btnRect)

            ' The four border lines sit one pixel outside the filled rectangle on the top and
            ' left, on its bottom row, and on its right edge.
            g.DrawLine(buttonBorder, buttonLeft, buttonTop - 1, buttonRight - 1, buttonTop - 1)
            g.DrawLine(buttonBorder, buttonLeft, butonBottom, buttonRight - 1, butonBottom)
            g.DrawLine(buttonBorder, buttonLeft - 1, buttonTop, buttonLeft - 1, butonBottom - 1)
            g.DrawLine(buttonBorder, buttonRight, buttonTop, buttonRight, butonBottom - 1)

            linBrush.Dispose()
            buttonBorder.Dispose()

        End Sub

#End Region

        Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
            ' Because prevCursor is reset to Arrow on every enter, leaving the cell always
            ' restores the arrow cursor, not whatever cursor the grid had before.
            prevCursor = Cursors.Arrow
            Me.DataGridView.Cursor = Me.OwningColumn.Cursor
            MyBase.OnMouseEnter(rowIndex)
        End Sub

        Protected Overrides Function MouseLeaveUnsharesRow(ByVal rowIndex As Integer) As Boolean
            ' The cursor is restored here because this override is called when the mouse leaves
            ' the cell.
            Me.DataGridView.Cursor = prevCursor
            Return MyBase.MouseLeaveUnsharesRow(rowIndex)
        End Function

        Private WriteOnly Property MouseOver() As Boolean
            Set(ByVal value As Boolean)
                ' The grid is invalidated only when the hover state actually changes, so repeated
                ' mouse moves inside the cell do not cause repaints.
                If value <> mHover Then
                    Me.DataGridView.InvalidateRow(Me.RowIndex)
                    Me.DataGridView.InvalidateCell(Me)
                End If
                mHover = value
            End Set
        End Property

        ''' <summary>
        ''' Read by DrawArrowBackGround to choose between the narrow and the wide button.
        ''' </summary>
        Private mHover As Boolean

        Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
            MyBase.OnMouseLeave(rowIndex)
            ' The base handler runs before the hover state changes, in both this method and
            ' OnMouseMove.
            MouseOver = False
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
            MyBase.OnMouseMove(e)
            MouseOver = True

        End Sub


#End Region

    End Class

End Namespace
