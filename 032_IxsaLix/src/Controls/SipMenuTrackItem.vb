' A menu item that works as a horizontal slider. Pressing inside the track area starts tracking,
' dragging maps the cursor's x position onto 0..MaxValue, and releasing reports the final value.
' OnMouseDown and OnMouseMove both call CalculateVal and raise ValueChange with the old and new
' values before storing the new one. OnMouseUp raises ValueChanged only when the press began
' inside the track, and canTrack carries that drag state between the handlers. IsInTrackArea
' repeats CalculateVal's geometry, so the two must change together, and both cast the owner to
' ToolStripDropDownMenu, so the item must sit in one.
Imports IxsaLix.Controls.Constants.Colors
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace Controls
Public Class SipMenuTrackItem
    Inherits ToolStripMenuItem

    Public Event ValueChange(sender As Object, oldVal As Int64, newVal As Int64)
    Public Event ValueChanged(sender As Object, newVal As Int64)

    ''' <summary>
    ''' These backing fields are public. Writing meValue directly, as the mouse handlers do, skips
    ''' the ValueChanged event that the Value setter raises.
    ''' </summary>
    Public meValue As Int64 = 3
    Public meMaxValue As Int64 = 10
    Public meShowCheck As Boolean = True
    ''' <summary>
    ''' True only between a press inside the track area and the next mouse up; OnMouseMove ignores
    ''' movement while it is False.
    ''' </summary>
    Private canTrack As Boolean = False

    Property Value() As Int64
        Get
            Return meValue
        End Get
        Set(value As Int64)
            meValue = value
            RaiseEvent ValueChanged(Me, value)
        End Set
    End Property

    Property MaxValue() As Int64
        Get
            Return meMaxValue
        End Get
        Set(value As Int64)
            meMaxValue = value
        End Set
    End Property

    Property ShowCheck() As Boolean
        Get
            Return meShowCheck
        End Get
        Set(value As Boolean)
            meShowCheck = value
        End Set
    End Property

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)

        ' A press outside the track leaves canTrack False, so neither dragging nor the mouse-up
        ' ValueChanged follows.
        If IsInTrackArea(Me) Then
            canTrack = True
            Dim newVal As Int32 = 0
            newVal = CalculateVal(Me)

            ' CalculateVal returns -1 for a point outside the track when not moving; any other
            ' result becomes the new value.
            If newVal > -1 Then
                RaiseEvent ValueChange(Me, meValue, newVal)
                meValue = newVal
            End If
        End If

    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If canTrack Then
            RaiseEvent ValueChanged(Me, Value)
        End If
        canTrack = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal mea As MouseEventArgs)
        MyBase.OnMouseMove(mea)
        Dim newVal As Int32 = 0

        If canTrack Then
            ' Passing isMove makes positions past either end clamp to 0 or MaxValue instead of
            ' returning -1, so dragging off the track still settles on a boundary.
            newVal = CalculateVal(Me, True)
            If newVal > -1 Then
                RaiseEvent ValueChange(Me, meValue, newVal)
                meValue = newVal
            End If
            ' Repaints only this item's rectangle on the owning menu so the drawn value follows
            ' the drag.
            Me.Owner.Invalidate(Me.Bounds)
        End If

    End Sub

    Private Function CalculateVal(itm As SipMenuTrackItem, Optional isMove As Boolean = False) As Int32
        Dim xcor As Int32 = 0
        Dim val As Double = 0
        Dim retVal As Int32 = 0
        ' Left offset of the track: 8 pixels, plus 25 for each margin the owning menu shows.
        Dim buffer As Int32 = 8
        Dim mesize As SizeF
        Using gra As Graphics = itm.Owner.CreateGraphics(), sf As New StringFormat(StringFormatFlags.NoWrap)
            mesize = gra.MeasureString(itm.MaxValue.ToString(), itm.Font, Me.Size, sf, itm.MaxValue.ToString().Length, 1)
        End Using

        If DirectCast(itm.Owner, ToolStripDropDownMenu).ShowImageMargin Then
            buffer = buffer + 25
        End If

        If DirectCast(itm.Owner, ToolStripDropDownMenu).ShowCheckMargin Then
            buffer = buffer + 25
        End If

        ' Track width is the item width minus the left offset, 18 pixels, and the measured width
        ' of MaxValue's text. Example: width 200, both margins shown (buffer 58) and text 20 wide
        ' give totWd 104.
        Dim totWd As Int32 = itm.Width - buffer - 18 - mesize.Width

        ' Reads the current cursor position instead of the event arguments and converts it into
        ' the owner's coordinates, the same frame as the left offset.
        Dim newLoc = itm.Owner.PointToClient(Cursor.Position)
        xcor = newLoc.X
        If xcor < buffer Then

            If isMove Then
                retVal = 0
            Else
                retVal = -1
            End If

        ElseIf xcor > buffer + totWd Then

            If isMove Then
                retVal = meMaxValue
            Else
                retVal = -1
            End If

        Else

            xcor = xcor - buffer
            ' Maps the offset to a percentage and then to a value. Continuing the example, cursor
            ' x 110 gives xcor 52, val 50, and 10/100*50 = 5 for MaxValue 10; the result is
            ' rounded when stored into the Int32.
            val = xcor / totWd * 100

            retVal = (itm.MaxValue / 100) * val

        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Uses the same offset and width as CalculateVal and reports whether the cursor x lies within
    ''' buffer..buffer+totWd, both ends included.
    ''' </summary>
    Private Function IsInTrackArea(itm) As Boolean
        Dim inTrack As Boolean = False
        Dim xcor As Int32 = 0
        Dim buffer As Int32 = 8
        Dim mesize As SizeF
        Using gra As Graphics = itm.Owner.CreateGraphics(), sf As New StringFormat(StringFormatFlags.NoWrap)
            mesize = gra.MeasureString(itm.MaxValue.ToString(), itm.Font, Me.Size, sf, itm.MaxValue.ToString().Length, 1)
        End Using

        If DirectCast(itm.Owner, ToolStripDropDownMenu).ShowImageMargin Then
            buffer = buffer + 25
        End If

        If DirectCast(itm.Owner, ToolStripDropDownMenu).ShowCheckMargin Then
            buffer = buffer + 25
        End If

        Dim totWd As Int32 = itm.Width - buffer - 18 - mesize.Width

        Dim newLoc = itm.Owner.PointToClient(Cursor.Position)
        xcor = newLoc.X
        If xcor < buffer Or xcor > buffer + totWd Then
            inTrack = False
        Else
            inTrack = True
        End If
        Return inTrack
    End Function

End Class

End Namespace
