Namespace Controls
Partial Public Class SipContextMenu

    ''' <summary>
    ''' Items with a submenu get a small arrow pointing right at their right edge.
    ''' </summary>
    Private Sub DrawArrow(g As Graphics, itm As ToolStripItem)
        Dim tsmi As ToolStripMenuItem = TryCast(itm, ToolStripMenuItem)
        If tsmi Is Nothing OrElse tsmi.DropDownItems.Count = 0 Then Return

        Dim x As Integer = itm.Width - 12
        Dim y As Integer = CInt(itm.Height / 2)
        Dim arrowColor As Color = itm.ForeColor
        If Not itm.Enabled Then arrowColor = Color.Gray
        Dim pts() As Point = {New Point(x, y - 4), New Point(x + 4, y), New Point(x, y + 4)}
        Using arrowBrush As New SolidBrush(arrowColor)
            g.FillPolygon(arrowBrush, pts)
        End Using
    End Sub

End Class
End Namespace
