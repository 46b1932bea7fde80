' A scroll bar control made of two end buttons and a thumb inside a track panel that fills the
' remaining space. Setting Value, Maximum or WindowSize, and resizing the control, all lead to
' UpdateScrollButton, which sizes and places the thumb from those numbers. Dragging the thumb
' works the other way and turns its pixel offset back into mValue. End-button clicks step by
' SmallChange through DoScroll. A press in the track starts a ScrollHandler thread that repeats
' LargeChange steps every 100 ms, marshalled back to the UI thread with Invoke, until mouse-up
' cancels it.
Imports System.Windows.Forms

Namespace Controls
Public Class SipScrollBar
    Inherits UserControl
    ''' <summary>
    ''' Raised by thumb drags and by DoScroll; assigning the Value property in code does not raise
    ''' it.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As SipScrollBar)


    Public Enum ScrollDirection
        Vertical = 1
        Horizontal = 2
    End Enum


#Region "Private Variable"
    Private WithEvents mUp As New ScrollButton(Nothing)
    Private WithEvents mDown As New ScrollButton(Nothing)
    Private WithEvents mScroll As New SipSimpleButton()
    ''' <summary>
    ''' Protected so subclasses can reach the track; its Paint is routed to OnScrollPanelPaint.
    ''' </summary>
    Protected WithEvents mScrollPanel As New Panel()

    Private mDirection As ScrollDirection = ScrollDirection.Vertical

    Private mWindowSize As Integer = 0
    Private mMaximum As Integer = 100
    Private mValue As Integer = 0
    Private mSmallChange As Integer = 40
    Private mLargeChange As Integer = 200

    ''' <summary>
    ''' Set by the thumb's MouseDown and cleared by its MouseUp; mMouseP holds the grab point along
    ''' the scroll axis, in thumb coordinates.
    ''' </summary>
    Private mMouseDown As Boolean = False
    Private mMouseP As Integer = 0

    ''' <summary>
    ''' Declared WithEvents so its Scroll event reaches mScrollHandler_Scroll; StartScroll replaces
    ''' it, so at most one handler is referenced here at a time.
    ''' </summary>
    Private WithEvents mScrollHandler As ScrollHandler = Nothing

#End Region

#Region "Constructor"
    Public Sub New(ByVal inDirection As ScrollDirection)
        mDirection = inDirection
        InitGui(inDirection)
        UpdateScrollButton()
    End Sub
#End Region

#Region "Public Property"
    Public Property Direction() As ScrollDirection
        Get
            Return mDirection
        End Get
        Set(ByVal value As ScrollDirection)
            ' Only the layout is rebuilt here; the thumb geometry is recomputed on the next Resize
            ' or Maximum/Value/WindowSize assignment.
            mDirection = value
            InitGui(value)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Both control collections are cleared and refilled, so this can run again on a direction
    ''' change; the Fill panel is added first, so it takes the space left after the docked end
    ''' buttons.
    ''' </summary>
    Private Sub InitGui(ByVal inDirection As ScrollDirection)
        mScroll.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal
        mScrollPanel.Dock = DockStyle.Fill

        If inDirection = ScrollDirection.Vertical Then
            mUp.Image = Nothing
            mDown.Image = Nothing
            mUp.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.arrowUp
            mDown.ButtonStyle = SipSimpleButton.SipSimpleButtonStyle.arrowDown
            mUp.Dock = DockStyle.Top
            mDown.Dock = DockStyle.Bottom

            mUp.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal
            mDown.BackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal

            ' The 15 px button length and control thickness match the 15 px minimum thumb length
            ' used in UpdateScrollButton.
            mUp.Height = 15
            mDown.Height = 15

            Me.Width = 15
        Else
            mUp.Image = Nothing
            mDown.Image = Nothing
            mUp.Dock = DockStyle.Left
            mDown.Dock = DockStyle.Right
            mUp.Width = 15
            mDown.Width = 15

            Me.Height = 15
        End If
        mScrollPanel.Controls.Clear()

        Me.Controls.Clear()
        mScrollPanel.Controls.Add(mScroll)

        Me.Controls.Add(mScrollPanel)
        Me.Controls.Add(mUp)
        Me.Controls.Add(mDown)

    End Sub

    ''' <summary>
    ''' Thumb length is the track length times WindowSize/Maximum. For example, a 200 px track with
    ''' window 50 and maximum 100 gives 100 px. When vertical and Maximum &lt; WindowSize, the ratio
    ''' becomes WindowSize/(Maximum+WindowSize), so window 150 and maximum 100 give 200*150/250 =
    ''' 120 px.
    ''' </summary>
    Private Sub UpdateScrollButton()
        Dim lenScroll As Integer = 15
        Dim lenTop As Integer = 0
        If Direction = ScrollDirection.Vertical Then
            ' A Maximum of zero or less skips both ratios, which also avoids dividing by it, and
            ' leaves a 15 px thumb at offset 0.
            If mMaximum > 0 Then
                If mWindowSize > 0 Then
                    If mMaximum < mWindowSize Then
                        lenScroll = CInt(mScrollPanel.Height * (mWindowSize / (mMaximum + mWindowSize)))
                    Else
                        lenScroll = CInt(mScrollPanel.Height * (mWindowSize / mMaximum))
                    End If
                End If

                If lenScroll < 15 Then lenScroll = 15

                ' Offset is proportional to Value over the free travel. Value 25, maximum 100,
                ' track 200 and thumb 40 give 0.25*160 = 40 px. This uses the thumb length that
                ' this call is about to apply.
                lenTop = CInt((mValue / mMaximum) * (mScrollPanel.Height - lenScroll))
            End If

            ' A track shorter than the thumb shrinks the thumb to the track; for example, a 10 px
            ' track gives a 10 px thumb at the top.
            If lenScroll > mScrollPanel.Height Then
                lenScroll = mScrollPanel.Height
                lenTop = 0
            End If

            ' Value is not clamped by its setter, so this keeps the thumb inside the track; value
            ' 150, maximum 100, track 200 and thumb 40 give 240 px, which is pulled back to 160.
            If (lenTop + lenScroll) > mScrollPanel.Height Then lenTop = mScrollPanel.Height - lenScroll

            mScroll.Width = mScrollPanel.Width
            mScroll.Height = lenScroll
            mScroll.Top = lenTop
            mScroll.Left = 0
        Else
            If mMaximum > 0 Then
                If mWindowSize > 0 Then
                    ' The horizontal branch always uses WindowSize/Maximum, so a window larger
                    ' than Maximum is cut back by the track-length check below.
                    lenScroll = CInt(mScrollPanel.Width * (mWindowSize / mMaximum))
                End If

                If lenScroll < 15 Then lenScroll = 15

                lenTop = CInt((mValue / mMaximum) * (mScrollPanel.Width - lenScroll))
            End If

            If lenScroll > mScrollPanel.Width Then
                lenScroll = mScrollPanel.Width
                lenTop = 0
            End If

            If (lenTop + lenScroll) > mScrollPanel.Width Then lenTop = mScrollPanel.Width - lenScroll

            mScroll.Height = mScrollPanel.Height
            mScroll.Width = lenScroll
            mScroll.Left = lenTop
            mScroll.Top = 0
        End If
    End Sub

#Region "Public Event"
    Public Property Maximum() As Integer
        Get
            Return mMaximum
        End Get
        Set(ByVal Value As Integer)
            ' mValue is not reclamped here, so a Value above the new Maximum is only limited
            ' visually.
            mMaximum = Value
            UpdateScrollButton()
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal Value As Integer)
            ' Stored without clamping and without raising ValueChanged.
            mValue = Value
            UpdateScrollButton()
        End Set
    End Property

    Public Property WindowSize() As Integer
        Get
            Return mWindowSize
        End Get
        Set(ByVal Value As Integer)
            mWindowSize = Value
            UpdateScrollButton()
        End Set
    End Property

    Public Property SmallChange() As Integer
        Get
            Return mSmallChange
        End Get
        Set(ByVal Value As Integer)
            ' Read only when an end button is clicked, so no redraw is needed.
            mSmallChange = Value
        End Set
    End Property

    Public Property LargeChange() As Integer
        Get
            Return mLargeChange
        End Get
        Set(ByVal Value As Integer)
            mLargeChange = Value
        End Set
    End Property
#End Region

    Private Sub ScrollBar_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        UpdateScrollButton()
    End Sub
#Region "Scroll Event"

    Private Sub mScroll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseDown
        mMouseDown = True
        If Direction = ScrollDirection.Vertical Then
            ' MouseMove reports positions relative to the thumb, which moves with the drag, so the
            ' difference from this grab point is the movement since the last event.
            mMouseP = e.Y
        Else
            mMouseP = e.X
        End If
    End Sub

    Private Sub mScroll_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseUp
        mMouseDown = False
    End Sub

    Private Sub mScroll_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScroll.MouseMove

        If mMouseDown Then
            Dim calcTop As Integer
            Dim calcLeft As Integer

            If Direction = ScrollDirection.Vertical Then
                ' For example, thumb top 40, grabbed at 10 and mouse now at 25 in thumb
                ' coordinates gives a new top of 55.
                calcTop = mScroll.Top + e.Y - mMouseP
                If calcTop < 0 Then calcTop = 0
                If calcTop + mScroll.Height > mScrollPanel.Height Then calcTop = mScrollPanel.Height - mScroll.Height
                mScroll.Top = calcTop

                ' The far end snaps to Maximum so rounding cannot leave it short; when the free
                ' travel is zero, calcTop is 0 and equals it, so the division below is never
                ' reached.
                If calcTop = (mScrollPanel.Height - mScroll.Height) Then
                    mValue = mMaximum
                Else
                    ' For example, top 40 over 160 px of free travel with maximum 100 gives 25.
                    mValue = CInt((calcTop / (mScrollPanel.Height - mScroll.Height)) * mMaximum)
                End If
            Else
                calcLeft = mScroll.Left + e.X - mMouseP
                If calcLeft < 0 Then calcLeft = 0
                If (calcLeft + mScroll.Width) > mScrollPanel.Width Then calcLeft = mScrollPanel.Width - mScroll.Width
                mScroll.Left = calcLeft

                If calcLeft = (mScrollPanel.Width - mScroll.Width) Then
                    mValue = mMaximum
                Else
                    mValue = CInt((calcLeft / (mScrollPanel.Width - mScroll.Width)) * mMaximum)
                End If
            End If


            ' Raised on every move while the button is pressed, even when the value did not
            ' change.
            RaiseEvent ValueChanged(Me)
        End If


    End Sub

    Private Sub mScrollPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollPanel.MouseDown
        ' IIf returns Object, so the comparison is late-bound. A press before the thumb scrolls
        ' backward, and a press at or after it scrolls forward; presses on the thumb itself go to
        ' the thumb's own handlers.
        If IIf(Direction = ScrollDirection.Vertical, mScroll.Top, mScroll.Left) > IIf(Direction = ScrollDirection.Vertical, e.Y, e.X) Then
            StartScroll(mLargeChange * -1)
        Else
            StartScroll(mLargeChange)
        End If
    End Sub

    Private Sub mScrollPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mScrollPanel.MouseUp
        CancelScroll()
    End Sub


    Private Sub mUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mUp.Click, mUp.DoubleClick
        DoScroll(mSmallChange * -1)
    End Sub

    Private Sub mDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDown.Click, mDown.DoubleClick
        DoScroll(mSmallChange)
    End Sub

    Private Sub StartScroll(ByVal plusValue As Integer)
        ' Cancelling first keeps only one repeating thread active per press.
        CancelScroll()
        mScrollHandler = New ScrollHandler(plusValue)
        mScrollHandler.Start()
    End Sub

    Private Sub CancelScroll()
        If mScrollHandler IsNot Nothing Then
            ' Cancel only sets a flag, so the thread stops at its next loop check, up to one 100
            ' ms sleep later.
            mScrollHandler.Cancel()
            mScrollHandler = Nothing
        End If
    End Sub

    Private Sub mScrollHandler_Scroll(ByVal plusValue As Integer) Handles mScrollHandler.Scroll
        ' Scroll is raised on the worker thread; Invoke runs DoScroll synchronously on the
        ' control's UI thread.
        Me.Invoke(New Handlers.OneParameterHandler(AddressOf DoScroll), plusValue)
    End Sub

    ''' <summary>
    ''' Clamps the result to 0..Maximum; value 90 plus 40 with maximum 100 gives 100. ValueChanged
    ''' is raised even when clamping leaves the value unchanged.
    ''' </summary>
    Private Sub DoScroll(ByVal plusValue As Integer)
        mValue += plusValue
        If mValue < 0 Then mValue = 0
        If mValue > mMaximum Then mValue = mMaximum
        UpdateScrollButton()
        RaiseEvent ValueChanged(Me)
    End Sub
#End Region
#Region "Paint Event"

    Private Sub mScrollPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mScrollPanel.Paint
        OnScrollPanelPaint(sender, e)
    End Sub

    ''' <summary>
    ''' An empty hook that subclasses override to draw on the track.
    ''' </summary>
    Protected Overridable Sub OnScrollPanelPaint(ByVal sender As Object, ByVal e As PaintEventArgs)

    End Sub
#End Region


    Private Class ScrollButton
        Inherits SipSimpleButton
        Public Sub New(ByVal inImage As Drawing.Image)
            Me.Image = inImage
        End Sub

        ''' <summary>
        ''' Centers the image; with no image, nothing is drawn. Width 15 and image width 9 give x =
        ''' 7.5 - 4.5 = 3.
        ''' </summary>
        Protected Overrides Sub DrawImage(ByVal g As System.Drawing.Graphics)
            Dim x, y As Integer
            If Me.Image IsNot Nothing Then
                x = CInt((Me.Width / 2) - (Me.Image.Width / 2))
                y = CInt((Me.Height / 2) - (Me.Image.Height / 2))
                g.DrawImage(Image, x, y)
            End If
        End Sub
    End Class

    Private Class ScrollHandler

        Public Event Scroll(ByVal plusValue As Integer)
        ''' <summary>
        ''' The thread is created with the instance, so each handler can be started only once;
        ''' StartScroll creates a new handler for every press.
        ''' </summary>
        Private mThread As New System.Threading.Thread(AddressOf TH_Scroll)
        Private mCancelled As Boolean = False

        Private mPlusValue As Integer = 0

        Public Sub New(ByVal inPlusValue As Integer)
            mPlusValue = inPlusValue
        End Sub

        Public Sub Start()
            mThread.Start()
        End Sub

        Public Sub Cancel()
            mCancelled = True
        End Sub

        Private Sub TH_Scroll()
            ' The first step fires at once, then one step follows every 100 ms until Cancel.
            While Not mCancelled
                RaiseEvent Scroll(mPlusValue)

                System.Threading.Thread.Sleep(100)
            End While
        End Sub


    End Class
End Class
End Namespace
