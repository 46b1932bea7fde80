Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix.Diagnostics

Namespace Controls

Partial Public Class SipContextMenu
    Inherits ContextMenuStrip

    ''' <summary>
    ''' Shadows the base event so handlers also receive SourceControl, the control the menu was
    ''' opened on; it is raised only from Item_Click.
    ''' </summary>
    Public Shadows Event ItemClicked(sender As Object, srcCtrl As Windows.Forms.Control, e As ToolStripItemClickedEventArgs)
    ''' <summary>
    ''' Raised whenever an item's check state is toggled by a click or by Space, whether or not the
    ''' menu closes.
    ''' </summary>
    Public Event CheckClicked(sender As Object, e As ToolStripItemClickedEventArgs)
    ''' <summary>
    ''' Default style for every item that has no entry in meSpecificItemCheckStyle.
    ''' </summary>
    Public CheckStyle As CheckType = CheckType.Check
    Public meSpecificItemCheckStyle As New Dictionary(Of ToolStripItem, CheckType)
    Public Enum CheckType
        NoCheck = 0
        Check = 1
        Radio = 2
        Image = 3
        ' Other parts' names for these check styles.
        None = NoCheck
        ''' <summary>
        ''' Aliases share the numeric values above, so a test against NoCheck also matches None and
        ''' DownArrow.
        ''' </summary>
        DownArrow = NoCheck
        CheckBox = Check
        RadioButton = Radio
    End Enum

    ''' <summary>
    ''' Only items added directly to this menu are wired here; items inside submenus are wired later
    ''' by itm_DropDownOpening.
    ''' </summary>
    Protected Overrides Sub OnItemAdded(e As System.Windows.Forms.ToolStripItemEventArgs)
        MyBase.OnItemAdded(e)
        If TypeOf e.Item Is ToolStripMenuItem Then
            Dim tsmi = DirectCast(e.Item, ToolStripMenuItem)
            AddHandler tsmi.DropDownOpening, AddressOf itm_DropDownOpening
            AddHandler tsmi.Click, AddressOf Item_Click
        End If
        AddHandler e.Item.Paint, AddressOf Item_Paint
    End Sub

    ''' <summary>
    ''' Left empty so the base does not act on clicks by itself; Item_Click calls
    ''' MyBase.OnItemClicked only when the menu should close.
    ''' </summary>
    Protected Overrides Sub OnItemClicked(e As ToolStripItemClickedEventArgs)
    End Sub


    ''' <summary>
    ''' Space toggles every selected checkable item in this menu's own Items and raises CheckClicked for it.
    ''' It is not passed to the base, so it does not activate the item.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Space Then
            For Each itm As ToolStripItem In Me.Items
                If TypeOf itm Is ToolStripMenuItem AndAlso itm.Selected AndAlso IsCheckVisible(itm) Then
                    DirectCast(itm, ToolStripMenuItem).Checked = Not DirectCast(itm, ToolStripMenuItem).Checked
                    ' Toggling happens before SetRadioChecks, so in Radio style a newly checked
                    ' item clears its siblings.
                    SetRadioChecks(DirectCast(itm, ToolStripMenuItem))
                    RaiseEvent CheckClicked(itm, New ToolStripItemClickedEventArgs(itm))
                End If
            Next
        Else
            MyBase.OnKeyDown(e)
        End If

    End Sub

    ''' <summary>
    ''' Decides between toggling a check and closing the menu. An item with a drop-down or a track
    ''' item never closes the menu; a visible check toggles first and then closes only when the
    ''' click was outside the check column.
    ''' </summary>
    Protected Overridable Sub Item_Click(sender As Object, e As System.EventArgs)
        Dim ce = New ToolStripItemClickedEventArgs(DirectCast(sender, ToolStripItem))
        Dim doMenuClose = False
        Dim hasDropDown = False
        Try
            ' A sender that is not a ToolStripMenuItem makes this cast throw; the error is
            ' reported and the item is treated as having no drop-down.
            Dim tti = DirectCast(sender, ToolStripMenuItem)
            If tti.DropDownItems.Count = 0 Then
                hasDropDown = False
            Else
                hasDropDown = True
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            hasDropDown = False
        End Try

        If ShowCheckMargin And GetItemCheckStyle(sender) <> CheckType.NoCheck Then
            If IsCheckVisible(sender) Then
                Dim itm = DirectCast(sender, ToolStripMenuItem)
                If itm.Checked Then
                    itm.Checked = False
                Else
                    itm.Checked = True
                End If
                SetRadioChecks(itm)
                RaiseEvent CheckClicked(sender, ce)
                ' Only the X position is tested, so any click with X between 6 and 18 counts as a
                ' click on the check box and leaves the menu open.
                If Not InCheckArea(DirectCast(sender, ToolStripItem), True) Then
                    If Not hasDropDown And Not IsSipTrackToolItem(sender) Then
                        doMenuClose = True
                        RaiseEvent ItemClicked(sender, SourceControl, ce)
                    End If
                End If
            Else
                If Not hasDropDown And Not IsSipTrackToolItem(sender) Then
                    doMenuClose = True
                    RaiseEvent ItemClicked(sender, SourceControl, ce)
                End If
            End If
        Else
            If Not hasDropDown And Not IsSipTrackToolItem(sender) Then
                doMenuClose = True
                RaiseEvent ItemClicked(sender, SourceControl, ce)
            End If
        End If

        If doMenuClose Then
            ' Letting the base class handle the click is what closes the menu.
            MyBase.OnItemClicked(ce)
        End If

    End Sub

    ''' <summary>
    ''' Runs after a toggle whether the item ended checked or unchecked, and only in menu-wide Radio
    ''' style. A top-level item's siblings are this menu's Items; a nested item's siblings are its
    ''' parent's DropDownItems.
    ''' </summary>
    Private Sub SetRadioChecks(inItm As ToolStripMenuItem)
        Try
            If CheckStyle = CheckType.Radio Then
                If inItm.OwnerItem Is Nothing Then
                    For Each itm As ToolStripItem In Me.Items
                        If Not itm Is inItm And TypeOf itm Is ToolStripMenuItem Then
                            If IsRadioItem(itm) Then
                                DirectCast(itm, ToolStripMenuItem).Checked = False
                            End If
                        End If
                    Next
                ElseIf TypeOf inItm.OwnerItem Is ToolStripMenuItem Then
                    Dim tsmi = DirectCast(inItm.OwnerItem, ToolStripMenuItem)
                    For Each itm As ToolStripItem In tsmi.DropDownItems
                        If Not itm Is inItm And TypeOf itm Is ToolStripMenuItem Then
                            If IsRadioItem(itm) Then
                                DirectCast(itm, ToolStripMenuItem).Checked = False
                            End If
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Function IsRadioItem(itm As ToolStripItem) As Boolean
        Dim isRadio As Boolean = True
        If SpecificItemCheckStyle.ContainsKey(itm) Then
            If SpecificItemCheckStyle(itm) <> CheckType.Radio Then
                isRadio = False
            End If
        End If
        Return isRadio
    End Function


    ''' <summary>
    ''' Runs on every opening, so each handler is removed before it is added again; this keeps one
    ''' subscription per item no matter how often the submenu opens.
    ''' </summary>
    Private Sub itm_DropDownOpening(sender As Object, e As System.EventArgs)
        Dim tsmi = DirectCast(sender, ToolStripMenuItem)

        For Each itm As ToolStripItem In tsmi.DropDownItems
            TryAddHandler(itm)
            RemoveHandler itm.Paint, AddressOf Item_Paint
            AddHandler itm.Paint, AddressOf Item_Paint
            RemoveHandler itm.Click, AddressOf Item_Click
            AddHandler itm.Click, AddressOf Item_Click
        Next
    End Sub

    ''' <summary>
    ''' Only nested ToolStripMenuItems get the opening handler, so deeper submenus are wired when
    ''' they open in turn.
    ''' </summary>
    Private Sub TryAddHandler(itm As ToolStripItem)
        Try
            Dim tsmi As ToolStripMenuItem = TryCast(itm, ToolStripMenuItem)
            If tsmi Is Nothing Then Return
            RemoveHandler tsmi.DropDownOpening, AddressOf itm_DropDownOpening
            AddHandler tsmi.DropDownOpening, AddressOf itm_DropDownOpening
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Paints in a fixed order: clear to light gray, separator (then stop), selection highlight and
    ''' border, check or radio glyph, image, then track or text, then the arrow. Later steps draw
    ''' over earlier ones.
    ''' </summary>
    Private Sub Item_Paint(sender As Object, e As PaintEventArgs)
        Dim itm As Object = sender
        Dim checkStyle = GetItemCheckStyle(itm)
        Using bgBrush As New SolidBrush(Color.FromArgb(255, 240, 240, 240))
            e.Graphics.FillRectangle(bgBrush, e.ClipRectangle)
        End Using

        If IsSepItem(itm) Then
            DrawSeparatror(e.Graphics, DirectCast(itm, ToolStripSeparator))
            Return
        End If

        If itm.Selected Then
            DrawBackground(e.Graphics, e.ClipRectangle)
            DrawRowBorder(e.Graphics, e.ClipRectangle)

        End If

        If checkStyle = CheckType.Check Then
            ' Check and radio glyphs assume a ToolStripMenuItem; the Image style draws nothing
            ' here and is handled by DrawImage.
            DrawCheck(e.Graphics, DirectCast(itm, ToolStripMenuItem))
        ElseIf checkStyle = CheckType.Radio Then
            DrawRadio(e.Graphics, DirectCast(itm, ToolStripMenuItem))
        End If

        DrawImage(e.Graphics, DirectCast(itm, ToolStripItem))
        If IsSipTrackToolItem(itm) Then
            DrawTrack(e.Graphics, DirectCast(itm, SipMenuTrackItem))
        Else
            DrawText(e.Graphics, DirectCast(itm, ToolStripItem))
        End If
        DrawArrow(e.Graphics, DirectCast(itm, ToolStripItem))
    End Sub

    ''' <summary>
    ''' DrawLine takes an end point, so the line runs from X 8 to X Width-16 at mid-height; a
    ''' 100-pixel-wide separator gets a line from 8 to 84.
    ''' </summary>
    Private Sub DrawSeparatror(g As Graphics, itm As ToolStripSeparator)
        Dim x As Integer = 8
        Dim w As Integer = itm.Width - 16
        Dim y As Integer = itm.Height / 2
        Dim itmPen As Pen
        If itm.Enabled Then
            itmPen = Pens.Gray
        Else
            itmPen = Pens.Gray
        End If
        g.DrawLine(itmPen, x, y, w, y)
    End Sub

    ''' <summary>
    ''' Draws a 4-pixel-high bar, a 3x10 cursor along it at a position proportional to
    ''' Value/MaxValue, and the current value right-aligned. The text width is measured from
    ''' MaxValue so the bar length stays the same as Value changes.
    ''' </summary>
    Private Sub DrawTrack(g As Graphics, itm As SipMenuTrackItem)

        Dim imgSpace As Integer = 8
        Dim y As Integer = itm.Height / 2 - 2
        Dim textSize As SizeF
        Dim drawColor As Color = Color.Black
        Dim x As Integer
        Dim h As Integer
        Dim trackRect As Rectangle

        Dim w As Integer = 0
        Dim cursorX As Integer = 0

        Using sf As New StringFormat(StringFormatFlags.NoWrap)
            textSize = g.MeasureString(itm.MaxValue.ToString(), itm.Font, Me.Size, sf, itm.MaxValue.ToString().Length, 1)
        End Using

        drawColor = Color.Black
        If itm.Enabled Then
            drawColor = Color.Black
        Else
            drawColor = Color.Gray
        End If

        If ShowImageMargin Then
            ' Each visible margin shifts the bar right by 25 pixels, matching the offsets used in
            ' DrawText.
            imgSpace += 25
        End If

        If ShowCheckMargin Then
            imgSpace += 25
        End If
        ' Example: both margins shown (imgSpace 58), width 200, text width 20 gives bar width
        ' 200-58-18-20 = 104 and text X 166.
        w = (itm.Width - imgSpace - 18 - textSize.Width)
        x = itm.Width - 14 - textSize.Width
        h = itm.Height / 2 - (textSize.Height / 2)

        ' The division is floating-point: bar width 104, MaxValue 100, Value 50 gives (102/100)*50
        ' = 51, so the cursor is drawn at X 58+51 = 109.
        cursorX = ((w - 2) / itm.MaxValue) * itm.Value
        trackRect.Location = New Point(imgSpace + cursorX, itm.Height / 2 - 5)
        trackRect.Size = New Size(3, 10)

        Using trackPen As New Pen(drawColor), trackBrush As New SolidBrush(drawColor)
            g.DrawRectangle(trackPen, imgSpace, y, w, 4)
            g.DrawString(itm.Value.ToString(), itm.Font, trackBrush, x, h)
            g.FillRectangle(trackBrush, trackRect)
        End Using

    End Sub

    Private Sub DrawRadio(g As Graphics, itm As ToolStripMenuItem)
        Dim x As Integer = 5
        ' Centres the 16-pixel glyph vertically: a 22-pixel item puts its top at Y 3.
        Dim y As Integer = itm.Height / 2 - 8
        If IsCheckVisible(itm) Then
            Dim img As Bitmap = Nothing
            ' Four images cover the combinations of selected (hover) and checked.
            If itm.Selected And itm.Checked Then
                img = GlobMain.Glob.Image.RadioBoxCheckedAct
            ElseIf itm.Selected Then
                img = GlobMain.Glob.Image.RadioBoxUncheckedAct
            ElseIf itm.Checked Then
                img = GlobMain.Glob.Image.RadioBoxCheckedNorm
            Else
                img = GlobMain.Glob.Image.RadioBoxUncheckedNorm
            End If
            g.DrawImage(img, x, y, img.Width, img.Height)
        End If
    End Sub

    Protected Overridable Sub DrawCheck(g As Graphics, itm As ToolStripMenuItem)
        Dim x As Integer = 5
        Dim y As Integer = itm.Height / 2 - 8
        If IsCheckVisible(itm) Then
            Dim img As Bitmap = Nothing
            If itm.Selected And itm.Checked Then
                img = GlobMain.Glob.Image.CheckBoxCheckedAct
            ElseIf itm.Selected Then
                img = GlobMain.Glob.Image.CheckBoxUncheckedAct
            ElseIf itm.Checked Then
                img = GlobMain.Glob.Image.CheckBoxCheckedNorm
            Else
                img = GlobMain.Glob.Image.CheckBoxUncheckedNorm
            End If
            g.DrawImage(img, x, y, img.Width, img.Height)
        End If
    End Sub

    ''' <summary>
    ''' In Image style the item's image sits at X 6, in the check column. Otherwise it goes 25
    ''' pixels further right when the check margin is shown, and is drawn only when the image margin
    ''' is shown.
    ''' </summary>
    Private Sub DrawImage(g As Graphics, itm As ToolStripItem)
        Dim x As Integer = 6

        If GetItemCheckStyle(itm) = CheckType.Image Then
            If Not itm.Image Is Nothing Then
                g.DrawImage(itm.Image, x, 2, itm.Image.Width, itm.Image.Height)
            End If
        Else
            If ShowCheckMargin Then
                x += 25
            End If
            If Not itm.Image Is Nothing AndAlso ShowImageMargin Then
                g.DrawImage(itm.Image, x, 2, itm.Image.Width, itm.Image.Height)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Text starts at X 8 plus 25 for each visible margin, so X 58 with both margins, and is
    ''' centred vertically from its measured height.
    ''' </summary>
    Private Sub DrawText(g As Graphics, itm As ToolStripItem)

        Dim textSize As SizeF
        Dim itmBrush As Brush
        Dim itmPen As Pen
        Dim x As Integer = 8
        Dim y As Integer
        Dim utStr As String
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)


        utStr = ConvertText(itm.Text)

        textSize = g.MeasureString(utStr,
                                   itm.Font,
                                   Me.Size,
                                   sf,
                                   utStr.Length,
                                   1)

        y = itm.Height / 2 - textSize.Height / 2
        If itm.Enabled Then
            itmPen = New Pen(itm.ForeColor)
            itmBrush = New SolidBrush(itm.ForeColor)
        Else
            ' Disabled items use the shared gray pen and brush, which must not be disposed; that
            ' is why the dispose step below runs only for enabled items.
            itmPen = Pens.Gray
            itmBrush = Brushes.Gray
        End If

        If ShowImageMargin Then
            x += 25
        End If

        If ShowCheckMargin Then
            x += 25
        End If

        ' This exact text is drawn as ")" followed by five line segments: a short tick at the top
        ' right, a vertical stroke down 9 pixels, and a short foot with two angled strokes at its
        ' end.
        If utStr.Equals("#rbrckt#") Then
            utStr = ")"
            textSize = g.MeasureString(utStr,
                                       itm.Font,
                                       Me.Size,
                                       sf,
                                       utStr.Length,
                                       1)
            y = itm.Height / 2 - textSize.Height / 2
            g.DrawString(utStr, itm.Font, itmBrush, New Point(x, y - 1))
            g.DrawLine(itmPen, (x + textSize.Width) - 3, ((y) + 1) + textSize.Height / 3, x + textSize.Width, ((y) + 1) + textSize.Height / 3)
            g.DrawLine(itmPen, x + textSize.Width, ((y) + 1) + textSize.Height / 3, x + textSize.Width, ((y) + 10) + textSize.Height / 3)
            g.DrawLine(itmPen, (x + textSize.Width) - 6, ((y) + 10) + textSize.Height / 3, x + textSize.Width, ((y) + 10) + textSize.Height / 3)
            g.DrawLine(itmPen, (x + textSize.Width) - 6, ((y) + 10) + textSize.Height / 3, (x + textSize.Width) - 4, ((y) + 8) + textSize.Height / 3)
            g.DrawLine(itmPen, (x + textSize.Width) - 6, ((y) + 10) + textSize.Height / 3, (x + textSize.Width) - 4, ((y) + 12) + textSize.Height / 3)
        Else
            g.DrawString(utStr, itm.Font, itmBrush, New Point(x, y))
        End If
        sf.Dispose()
        If itm.Enabled Then
            itmPen.Dispose()
            itmBrush.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Turns Nothing into an empty string so that measuring and drawing never receive a null
    ''' string.
    ''' </summary>
    Private Function ConvertText(inText As String) As String
        If inText = Nothing Then
            inText = ""
        End If
        Return inText
    End Function


    Private Sub DrawBackground(g As Graphics, r As Rectangle)
        Dim tc As Color = Color.FromArgb(255, 255, 255, 240)
        Dim bc As Color = Color.FromArgb(255, 255, 255, 215)
        Dim lc As Color = Color.FromArgb(255, 255, 254, 175)
        Dim rc As Color = Color.FromArgb(255, 252, 254, 160)
        RectangleFiller.FillRectangle(g, r, tc, bc, lc, rc)
    End Sub

    ''' <summary>
    ''' Draws only the top and bottom edges of the highlighted row, both in item coordinates.
    ''' </summary>
    Private Sub DrawRowBorder(g As Graphics, r As Rectangle)
        Using rowPen = New Pen(Color.FromArgb(244, 225, 100))
            g.DrawLine(rowPen, 0, 0, r.Width, 0)
            g.DrawLine(rowPen, 0, r.Height - 1, r.Width, r.Height - 1)
        End Using

    End Sub

    ''' <summary>
    ''' Tests both axes, a box roughly 14 by 16 pixels around the check glyph.
    ''' </summary>
    Private Function InCheckArea(itm As ToolStripItem) As Boolean
        Return InCheckArea(itm, False)
    End Function

    ''' <summary>
    ''' Reads the current cursor position relative to the owner. The item's top is taken as the sum
    ''' of the heights of the owner's items before it, which assumes items are stacked from the
    ''' owner's client top with no gaps.
    ''' </summary>
    Protected Function InCheckArea(itm As ToolStripItem, checkOnlyX As Boolean) As Boolean
        Dim retVal As Boolean
        ' Example: a 22-pixel item gives checkY 4, so Y must be between 5 and 19 and X between 6
        ' and 18 when both axes are tested.
        Dim checkY As Integer = itm.Height / 2 - 7
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim yOffset As Integer = 0
        Dim i As Integer
        x = itm.Owner.PointToClient(Cursor.Position).X

        For i = 0 To itm.Owner.Items.Count - 1
            If itm Is itm.Owner.Items(i) Then
                Exit For
            Else
                yOffset += itm.Owner.Items(i).Height
            End If
        Next
        y = itm.Owner.PointToClient(Cursor.Position).Y - yOffset

        retVal = False
        If checkOnlyX Then
            retVal = x > 5 And x < 19
        Else
            retVal = x > 5 And x < 19 And (y > checkY And y < checkY + 16)
        End If

        Return retVal

    End Function

    Public ReadOnly Property SpecificItemCheckStyle As Dictionary(Of ToolStripItem, CheckType)
        Get
            Return meSpecificItemCheckStyle
        End Get
    End Property

    Private Function GetItemCheckStyle(itm As ToolStripItem) As CheckType
        If meSpecificItemCheckStyle.ContainsKey(itm) Then
            Return meSpecificItemCheckStyle(itm)
        Else
            Return CheckStyle
        End If
    End Function

    ''' <summary>
    ''' True only for Check or Radio style with the check margin shown; a track item also needs its
    ''' ShowCheck flag set.
    ''' </summary>
    Private Function IsCheckVisible(itm As Object) As Boolean
        Dim retVal As Boolean = False
        If GetItemCheckStyle(itm) = CheckType.Check Or GetItemCheckStyle(itm) = CheckType.Radio Then
            If ShowCheckMargin Then
                retVal = True
                If TypeOf itm Is SipMenuTrackItem Then
                    If DirectCast(itm, SipMenuTrackItem).ShowCheck Then
                        retVal = True
                    Else
                        retVal = False
                    End If
                End If
            Else
                retVal = False
            End If
        Else
            retVal = False
        End If
        Return retVal
    End Function

#Region "Functional helper methods"
    Private Function IsSipTrackToolItem(itm As Object) As Boolean
        Dim retVal As Boolean = False
        If TypeOf itm Is SipMenuTrackItem Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

    Private Function IsSepItem(itm As Object) As Boolean
        Dim retVal As Boolean = False
        If TypeOf itm Is ToolStripSeparator Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

#End Region


End Class

End Namespace
