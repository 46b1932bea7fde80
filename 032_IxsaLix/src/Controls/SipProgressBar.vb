' Draws a three-segment progress bar with green, red and gray percentages. It comes in two forms,
' a Panel and a ToolStripStatusLabel, and both paint through SipProgressBarDesigner.Draw. The
' panel can animate the gray value. When OneStepTimeMS is positive, setting GrayPercent starts a
' worker thread that moves the value toward the target in 500 ms ticks. Each update is marshalled
' to the UI thread with Invoke. The designer fills the whole bar with an inactive gradient,
' overlays the three left-anchored segments, and then draws a border.
Imports System.Threading
Imports IxsaLix.Controls.Constants

Namespace Controls
    Public Class SipProgressBar
        Inherits Panel

        Private meGreenPercent As Integer = 0
        Private meRedPercent As Integer = 0
        Private meGrayPercent As Integer = 0
        ''' <summary>
        ''' Zero turns animation off. A positive value is roughly the total time the gray value
        ''' takes to reach a new target.
        ''' </summary>
        Private meOneStepTimeMS As Integer = 0

        Public Property OneStepTimeMS() As Integer
            Get
                Return meOneStepTimeMS
            End Get
            Set(ByVal value As Integer)
                meOneStepTimeMS = value
            End Set
        End Property

        Public Property GrayPercent() As Integer
            Get
                Return meGrayPercent
            End Get
            Set(ByVal value As Integer)
                ' In the animated path the field is not set here, so the getter returns the old
                ' value until the worker thread's ticks catch up.
                If meOneStepTimeMS > 0 Then
                    StartDynamicDrawing(value)
                Else
                    If meGrayPercent <> value Then
                        meGrayPercent = value
                        Refresh()
                    End If
                End If
            End Set
        End Property

        Public Property GreenPercent() As Integer
            Get
                Return meGreenPercent
            End Get
            Set(ByVal value As Integer)
                ' Green and red are never animated. OneStepTimeMS only decides whether setting an
                ' unchanged value still repaints.
                If meOneStepTimeMS > 0 Then
                    meGreenPercent = value
                    Refresh()
                Else
                    If meGreenPercent <> value Then
                        meGreenPercent = value
                        Refresh()
                    End If
                End If
            End Set
        End Property

        Public Property RedPercent() As Integer
            Get
                Return meRedPercent
            End Get
            Set(ByVal value As Integer)
                If meOneStepTimeMS > 0 Then
                    meRedPercent = value
                    Refresh()
                Else
                    If meRedPercent <> value Then
                        meRedPercent = value
                        Refresh()
                    End If
                End If
            End Set
        End Property

        Private Sub SetGrayPercent(ByVal val As Integer)
            ' Invoke blocks the worker until the UI thread has stored the value and repainted, so
            ' ticks never pile up ahead of drawing.
            Invoke(New Handlers.OneParameterHandler(AddressOf INVOKE_SetGrayPercent), val)
        End Sub
        Private Sub INVOKE_SetGrayPercent(ByVal val As Integer)
            meGrayPercent = val
            Refresh()
        End Sub
        
        Private Sub StartDynamicDrawing(ByVal newVal As Integer)
            ' Every animated set starts its own thread with the target passed as the start
            ' argument.
            Dim th As New Thread(AddressOf TH_StartDynamicDrawing)
            th.Start(newVal)
        End Sub
        Private Sub TH_StartDynamicDrawing(ByVal newVal As Integer)
            Try
                Const WaitMS As Integer = 500

                Dim grayDiff As Integer = newVal - meGrayPercent
                ' The number of ticks is about OneStepTimeMS/500, so the whole change takes about
                ' OneStepTimeMS. For example, going from 0 to 60 with 1000 ms gives 60/1000*500 =
                ' 30 per tick, so two ticks: 30, then 60.
                Dim tickStep As Integer = CInt((grayDiff / meOneStepTimeMS) * WaitMS)
                ' A small difference over a long time can round to 0. For example, a difference of
                ' 2 over 5000 ms gives 0.2, which becomes 0. The step is then raised to 1 so the
                ' loop still advances.
                If tickStep < 1 Then tickStep = 1
                While meGrayPercent < newVal
                    ' Math.Min stops the last tick from overshooting the target.
                    SetGrayPercent(Math.Min(GrayPercent + tickStep, newVal))
                    Thread.Sleep(WaitMS)
                End While

                If GrayPercent < newVal Then SetGrayPercent(newVal)
            Catch ex As Exception
                ' Exceptions on the worker, such as Invoke failing once the control's handle is
                ' gone, are reported instead of ending the process.
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            SipProgressBarDesigner.Draw(e.Graphics, Me.ClientRectangle, meGreenPercent, meRedPercent, meGrayPercent)
        End Sub
    End Class

    ''' <summary>
    ''' Offers the same bar as a status strip item. It has no animation, and every set repaints even
    ''' when the value is unchanged.
    ''' </summary>
    Public Class ToolStripProgressBar
        Inherits ToolStripStatusLabel

        Private meGreenPercent As Integer = 0
        Private meRedPercent As Integer = 0
        Private meGrayPercent As Integer = 0

        Public Property GrayPercent() As Integer
            Get
                Return meGrayPercent
            End Get
            Set(ByVal value As Integer)
                meGrayPercent = value
                Refresh()
            End Set
        End Property

        Public Property GreenPercent() As Integer
            Get
                Return meGreenPercent
            End Get
            Set(ByVal value As Integer)
                meGreenPercent = value
                Refresh()
            End Set
        End Property

        Public Property RedPercent() As Integer
            Get
                Return meRedPercent
            End Get
            Set(ByVal value As Integer)
                meRedPercent = value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Invalidates only this item's area on the owning strip. While the item is not hosted,
        ''' nothing is repainted.
        ''' </summary>
        Private Sub Refresh()
            If Not (Parent Is Nothing) Then
                Parent.Invalidate(Bounds)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            If IsNothing(e.Graphics) Then Exit Sub
            ' Trimming one pixel from the width and height keeps the border's right and bottom
            ' lines inside the item.
            SipProgressBarDesigner.Draw(e.Graphics, New Rectangle(0, 0, Width - 1, Height - 1), meGreenPercent, meRedPercent, meGrayPercent)
        End Sub
    End Class


    Public Class SipProgressBarDesigner
        ''' <summary>
        ''' The border is drawn after the fill so it stays on top of the segments.
        ''' </summary>
        Public Shared Sub Draw(ByVal g As Graphics, ByVal rect As Rectangle, ByVal greenPercent As Integer, ByVal redPercent As Integer, ByVal grayPercent As Integer)
            If IsNothing(g) Then Exit Sub
            DrawProgressBackground(g, rect, greenPercent, redPercent, grayPercent)
            DrawProgressBorder(g, rect)
        End Sub

        Private Shared Sub DrawProgressBorder(ByVal g As Graphics, ByVal inRect As Rectangle)
            ' x2 and y2 are the last pixel column and row inside the rectangle.
            Dim x2 As Integer = inRect.Width + inRect.X - 1
            Dim y2 As Integer = inRect.Height + inRect.Y - 1
            Dim x1 As Integer = inRect.X
            Dim y1 As Integer = inRect.Y
            Dim clrPen As New Pen(Color.Gray)
            Dim clrBrush As New SolidBrush(Color.FromArgb(145, 145, 145))
           
            ' Each line stops one pixel short of both ends, so the four corner pixels are left
            ' undrawn.
            g.DrawLine(clrPen, x1 + 1, y1, (x2 - 1), y1)
            g.DrawLine(clrPen, x2, y1 + 1, x2, (y2 - 1))
            g.DrawLine(clrPen, x1, y1 + 1, x1, (y2 - 1))
            g.DrawLine(clrPen, x1 + 1, y2, (x2 - 1), y2)
            clrPen.Dispose()
            clrBrush.Dispose()
        End Sub

        Private Shared Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal greenPercent As Integer, ByVal redPercent As Integer, ByVal grayPercent As Integer)
            Dim clrInactive As Constants.Colors.ButtonColor = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressGray, Constants.MouseState.down, True)
            Dim clrInactive2 As Constants.Colors.ButtonColor = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressGray, Constants.MouseState.down, False)
            ' The inactive fill is inset one pixel on the left and right, inside the border's side
            ' lines.
            Dim rect As New Rectangle(inRect.X + 1, inRect.Y, inRect.Width - 2, inRect.Height)
            Dim percentVal As Integer = 0

            If IsNothing(g) Then Exit Sub
            DrawProgressBackground(g, rect, clrInactive, clrInactive2)

            ' Every segment starts at the left edge, and later segments paint over earlier ones.
            ' For example, with green 80, red 30 and gray 10, the bar shows gray over 0–10, red
            ' over 10–30 and green over 30–80.
            For i As Integer = 1 To 3
                Dim percent As Integer = 0
                Dim clr1 As Constants.Colors.ButtonColor = Nothing
                Dim clr2 As Constants.Colors.ButtonColor = Nothing
                If i = 1 Then
                    percent = greenPercent
                    clr1 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.green, Constants.MouseState.down, True)
                    clr2 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.green, Constants.MouseState.down, False)
                ElseIf i = 2 Then
                    percent = redPercent
                    clr1 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.red, Constants.MouseState.down, True)
                    clr2 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.red, Constants.MouseState.down, False)
                ElseIf i = 3 Then
                    percent = grayPercent
                    clr1 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressDimGray, Constants.MouseState.down, True)
                    clr2 = Constants.Colors.GetColor(Constants.Colors.ColorStyle.progressDimGray, Constants.MouseState.down, False)
                End If

                ' Values above 100 are capped. Zero or negative values produce a width of 0 or
                ' less, so that segment is skipped.
                If percent > 100 Then percent = 100
                ' The pixel width is (width-2)/100 × percent. For example, a 52-pixel bar at 50%
                ' gives 25 pixels.
                percentVal = CInt(((Convert.ToDouble(inRect.Width - 2) / Convert.ToDouble(100)) * Convert.ToDouble(percent)))
                If percentVal > inRect.Width Then percentVal = inRect.Width
                ' Any positive percent shows at least one pixel. For example, 1% of a 52-pixel bar
                ' is 0.5, which rounds to 0 and is then raised to 1.
                If percent > 0 And percentVal < 1 Then percentVal = 1

                ' The segment starts one pixel in from the left, matching the inset of the
                ' inactive fill.
                Dim r As New Rectangle(inRect.X + 1, inRect.Y, percentVal, inRect.Height)
                If r.Width > 0 Then DrawProgressBackground(g, r, clr1, clr2)
            Next
        End Sub

        Private Shared Sub DrawProgressBackground(ByVal g As Graphics, ByVal inRect As Rectangle, ByVal clr1 As Constants.Colors.ButtonColor, ByVal clr2 As Constants.Colors.ButtonColor)
            RectangleFiller.FillRectangle(g, inRect, clr1.Color1, clr1.Color2, clr2.Color1, clr2.Color2)
        End Sub
    End Class

End Namespace
