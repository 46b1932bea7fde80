' Provides a column header panel that docks left in a row of headers and takes its starting width
' from a SipColumnInfo. It holds a header control that fills the panel and a 2-pixel splitter
' strip docked to its right edge. Dragging the strip changes the header's own Width as the mouse
' moves. Releasing the mouse raises SplitterMoved so a container can recompute widths. The info
' object is kept for callers but its Width is not updated here.
Namespace Controls
    Public Class SipListColumnHeader
        Inherits Panel
        
        Public Event SplitterMoved()
        Private mInfo As SipColumnInfo = Nothing
        Private mHeaderButton As Control = Nothing

        Public Sub New(ByVal ci As SipColumnInfo)
            mInfo = ci
            Init(ci)
        End Sub

        Private Sub Init(ByVal ci As SipColumnInfo)
            Name = ci.Index.ToString
            Dock = DockStyle.Left
            Width = ci.Width
            ' mResizePanel is already created here because field initializers run before the
            ' constructor body calls Init.
            mResizePanel.Width = 2
            mResizePanel.Dock = DockStyle.Right
            mResizePanel.BackColor = Color.FromArgb(255, 245, 245, 245)
            mResizePanel.Cursor = Cursors.VSplit
            ' A disabled strip receives no mouse events, so a column that is not resizable cannot
            ' be dragged.
            mResizePanel.Enabled = ci.Resizable
            mHeaderButton = CreateHeaderButton(ci)

            mHeaderButton.Dock = DockStyle.Fill
            ' The fill control is added before the right-docked strip, so the strip claims the
            ' right edge first and the button fills what remains.
            Controls.Add(mHeaderButton)
            Controls.Add(mResizePanel)
        End Sub

        ''' <summary>
        ''' Subclasses can override this to supply a different header control; Init docks whatever
        ''' is returned to Fill.
        ''' </summary>
        Protected Overridable Function CreateHeaderButton(ByVal ci As SipColumnInfo) As Control
            Dim ret As New ToolStripButtonControl
            ret.Name = ci.Index.ToString
            ret.Text = ci.Text
            ret.UseFixedBackColor = True
            ret.FixedBackColor = Color.White
            ret.Font = New Font("Verdana", 9.0!, FontStyle.Regular)
            Return ret
        End Function

        Public ReadOnly Property ColumnInfo() As SipColumnInfo
            Get
                Return mInfo
            End Get
        End Property

        Private WithEvents mResizePanel As New Panel
        Private mDown As Boolean = False
        Private mX As Integer = 0
        Private Sub mResizePanel_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseDown
            mDown = True
            mX = e.X
        End Sub

        Private Sub mResizePanel_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseUp
            mDown = False
            RaiseEvent SplitterMoved()
        End Sub

        Private Sub mResizePanel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mResizePanel.MouseMove
            If mDown Then
                ' e.X is relative to the strip, which moves with the right edge as Width changes,
                ' so each move adds only the offset since the last layout. For example, a press at
                ' x=1 and a move to x=6 widens the header by 5.
                Width += e.X - mX
            End If
        End Sub

    End Class

End Namespace
