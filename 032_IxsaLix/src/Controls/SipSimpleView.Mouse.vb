Namespace Controls
Partial Public Class SipSimpleView

    ''' <summary>
    ''' A left press in a cell arms the drag in Me_CellMouseMove. The position is relative to the
    ''' cell, as SipDropDownCell reads it for its arrow strip.
    ''' </summary>
    Private Sub Me_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        cellMDownPos = New Point(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Left And e.RowIndex > -1 Then
            cellMDown = True
        End If
    End Sub

End Class
End Namespace
