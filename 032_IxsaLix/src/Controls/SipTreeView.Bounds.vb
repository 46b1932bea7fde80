Namespace Controls
Partial Public Class SipTreeNode

  ''' <summary>
  ''' Lays the row out from the node's level: the plus/minus column (one indent wide), then the
  ''' icon, then the text. The row starts at Level * Indent, moved by the horizontal scroll
  ''' position. Example: level 1, indent 19, a 16-pixel icon and no scroll give the row at X 19,
  ''' the icon at 39 and the text at 57.
  ''' </summary>
  Private Sub SetBounds(ByVal g As System.Drawing.Graphics)
    If TreeView Is Nothing Then Exit Sub
    Dim b As Rectangle = Me.Bounds
    Dim indent As Integer = TreeView.Indent
    Dim x As Integer = Me.Level * indent - GetScrollPos(False)
    Dim iconX As Integer = x + indent + 1
    Dim iconWidth As Integer = CInt(GetIconWidth())
    Dim textX As Integer = iconX + iconWidth
    If iconWidth > 0 Then textX += 2

    Dim fnt As Font = Me.Font
    If fnt Is Nothing Then fnt = TreeView.Font
    Dim textSize As SizeF = g.MeasureString(Me.Text, fnt, New PointF(0, 0), New System.Drawing.StringFormat(StringFormatFlags.NoWrap))
    Dim textY As Integer = b.Y + CInt((b.Height - textSize.Height) / 2)

    meIconBounds = New Rectangle(iconX, b.Y, iconWidth, b.Height)
    meTextBounds = New Rectangle(textX, textY, CInt(textSize.Width) + 2, CInt(textSize.Height))
    meBounds = New Rectangle(x, b.Y, textX + CInt(textSize.Width) + 4 - x, b.Height)
  End Sub

End Class
End Namespace
