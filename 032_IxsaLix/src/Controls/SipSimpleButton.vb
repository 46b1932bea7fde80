' A button built on Panel that paints all of itself: a two-part gradient or flat background, a
' border, and then a foreground picked by ButtonStyle (a small vector icon, a check image, or an
' optional image with text). Mouse and keyboard handlers set the mDown and mHover flags, and
' MState derives the current state from them; nearly every setter and handler then calls
' PaintWithOwnGraphics, which draws at once on a CreateGraphics surface, while OnPaint runs the
' same PaintButton path. PaintButton draws background, then border, then foreground, so each layer
' covers the one before. Clicking a check, radio or toggle style flips Checked and raises
' CheckedChanged. With AllowDrag, moving more than 7 pixels from mDownPos raises PreDragDrop so
' the host can supply drag data.
Imports System.ComponentModel
Imports IxsaLix.Controls.Constants.Colors
Imports IxsaLix.Diagnostics

Namespace Controls
    Partial Public Class SipSimpleButton
    Inherits Panel
    Implements ISupportInitialize


#Region "Constructor & Init"

''' <summary>
''' Only this constructor turns on user painting and double buffering. Text goes through the
''' overridden Text setter, which stores meText and repaints. The MouseDown handler is attached here
''' with AddHandler rather than with a Handles clause.
''' </summary>
Public Sub New(inButtonText As String)
    SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    Me.DoubleBuffered = True
    Text = inButtonText
    Init()
    AddHandler Me.MouseDown, AddressOf Me_MouseDown
End Sub

''' <summary>
''' Parameterless form used by the designer; it skips SetStyle, so the Panel's default paint flags
''' stay in effect.
''' </summary>
Public Sub New()
    Init()
    AddHandler Me.MouseDown, AddressOf Me_MouseDown
End Sub

Private Sub Init()
    ' Nothing for the Color structure is Color.Empty, which the base control treats as no explicit
    ' color, so the background follows the parent until one is set.
    Me.BackColor = Nothing
    Me.Font = New Font("Verdana", 8, FontStyle.Regular)
End Sub

#End Region '/Constructor & Init

#Region "Public properties"


    'Get/set the checked state (for toggle/radio/check buttons)
    Public Property Checked() As Boolean
        Get
            Return meChecked
        End Get
        Set(ByVal value As Boolean)
            ' The setter always raises CheckedChanged, even when the new value equals the old one.
            SetChecked(value, True)
        End Set
    End Property

    ''' <summary>
    ''' Lets callers change the state silently (doRaiseEvent False), for example to sync a group of
    ''' buttons without re-entering their handlers. The event fires before the repaint, so a handler
    ''' sees the new state while the old look is still on screen.
    ''' </summary>
    Public Sub SetChecked(inChecked As Boolean, doRaiseEvent As Boolean)
        meChecked = inChecked
        If doRaiseEvent Then RaiseEvent CheckedChanged(meChecked)
        PaintWithOwnGraphics()
    End Sub

    'Will the control handle adragging of itsself
    Public Property AllowDrag() As Boolean
        Get
            Return meAllowDrag
        End Get
        Set(ByVal value As Boolean)
            ' Read only by the MouseMove handler when it decides whether a drag may start.
            meAllowDrag = value
        End Set
    End Property

    'Should the focus be displayed or not
    Public Property ShowFocus As Boolean
        Get
            Return meShowFocus
        End Get
        Set(ByVal value As Boolean)
            ' Checked in DrawBorder, where a focused control swaps to the focus pen and brush.
            ' Setting it does not repaint.
            meShowFocus = value
        End Set
    End Property

    'Should be move glow be displayed or not
    Public Property GlowEnabled As Boolean
        Get
            Return meGlowEnabled
        End Get
        Set(ByVal value As Boolean)
            ' The glow is drawn only while hovering and only from the gradient background path.
            meGlowEnabled = value
        End Set
    End Property

    'Should the powerful edge on the corners be drawn or not
    Public Property DrawEdge As Boolean
        Get
            Return meDrawEdge
        End Get
        Set(ByVal value As Boolean)
            ' Corner pixels are drawn only when the border itself is drawn.
            meDrawEdge = value
        End Set
    End Property


    'Should the powerful border be drawn or not
    Public Property PaintBorder As Boolean
        Get
            Return meDrawBorder
        End Get
        Set(ByVal value As Boolean)
            ' The border is still drawn in design mode or while focused, whatever this value is.
            meDrawBorder = value
        End Set
    End Property

    'Allow fixing the mouse-state so the backgroun gradient is 
    'drawn as it were pressed in.
    Public Property FixedMStat As Constants.MouseState
        Get
            Return meFixedMState
        End Get
        Set(ByVal value As Constants.MouseState)
            ' Takes effect only while the real state is normal and the value is greater than none;
            ' unlike the plain Boolean flags, it repaints at once.
            meFixedMState = value
            PaintWithOwnGraphics()
        End Set
    End Property

    'Use a fixed backcolor for regular background instad of a gradient
    Public Property UseFixedBackColor As Boolean
        Get
            Return meUseFixedBackColor
        End Get
        Set(ByVal value As Boolean)
            ' When true and the state is normal, the background is a flat fill in BackColor. If
            ' BackColor is also Transparent, PaintButton skips background and border and has the
            ' parent repaint the area instead.
            meUseFixedBackColor = value
        End Set
    End Property

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
    Public Property BackgroundGradientStyle As Drawing2D.LinearGradientMode
        Get
            Return meBackgroundGradientStyle
        End Get
        Set(ByVal value As Drawing2D.LinearGradientMode)
            meBackgroundGradientStyle = value
        End Set
    End Property

    'This is our own background color but we have named it fixed because maybe 
    'UseFixedBackColor ;-)
    Public Property FixedBackColor As Color
        Get
            ' Shares storage with BackColor, so setting either one changes both.
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property

    'Get/set the image that ids to be displayed
    Public Property Image() As Image
        Get
            Return meImage
        End Get
        Set(ByVal value As Image)
            ' Setting the image does not repaint; the next paint picks it up.
            meImage = value
        End Set
    End Property

    'Get/set the button's style
    Public Property ButtonStyle() As SipSimpleButtonStyle
        Get
            Return meButtonStyle
        End Get
        Set(ByVal value As SipSimpleButtonStyle)
            ' The close style forces the red color style. The ColorStyle setter repaints once,
            ' then the line below repaints again with the new style.
            meButtonStyle = value
            If value = SipSimpleButtonStyle.close Then _
                ColorStyle = Constants.Colors.ColorStyle.red
            PaintWithOwnGraphics()
        End Set
    End Property

    'Get/set the text-align needed if image is also visible
    Public Property TextAlign() As SipButtonTextAlign
        Get
            Return meTextAlign
        End Get
        Set(ByVal value As SipButtonTextAlign)
            meTextAlign = value
            PaintWithOwnGraphics()
        End Set
    End Property

    'Get/set the image-align needed if image and text is also visible
    Public Property ImageAlign() As SipButtonImageAlign
        Get
            Return meImageAlign
        End Get
        Set(ByVal value As SipButtonImageAlign)
            meImageAlign = value
            PaintWithOwnGraphics()
        End Set
    End Property

    ''' <summary>
    ''' Chooses the gradient colors and the pressed and focus border colors.
    ''' </summary>
    Public Property ColorStyle As ColorStyle
        Get
            Return meColorStyle
        End Get
        Set(ByVal value As ColorStyle)
            meColorStyle = value
            PaintWithOwnGraphics()
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the base Text storage, which is separate from meText. The overridden Text
    ''' property and DrawText use meText, so the two properties can hold different strings.
    ''' </summary>
    Public Overridable Property ButtonText() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The ToolTip component is created on the first non-blank value and reused after that.
    ''' </summary>
    Public Property ToolTip As String
        Get
            Return Me.meToolTip
        End Get
        Set(ByVal value As String)
            ' Blank or whitespace-only input, such as "  ", only clears the tip shown on screen;
            ' meToolTip keeps its previous value, so the getter still returns it.
            If value.Trim.Length = 0 Then
                If meToolTipHandler IsNot Nothing Then meToolTipHandler.SetToolTip(Me, "")
            Else
                If meToolTipHandler Is Nothing Then meToolTipHandler = New ToolTip()
                meToolTip = value
                meToolTipHandler.SetToolTip(Me, meToolTip)
            End If
        End Set
    End Property

    <Browsable(True), EditorBrowsable(EditorBrowsableState.Always)>
    Public Overrides Property Text() As String
        Get
            Return Me.meText
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as "" so DrawText can call meText.Length and Equals without a null
            ' check.
            If value Is Nothing Then value = ""
            meText = value
            PaintWithOwnGraphics()
        End Set
    End Property

    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
            ' A Nothing font is ignored, but the control still repaints.
            If value IsNot Nothing Then MyBase.Font = value
            PaintWithOwnGraphics()
        End Set
    End Property

    ''' <summary>
    ''' Pressed takes priority over hover. After MouseLeave clears mHover while the button is held,
    ''' the state stays down.
    ''' </summary>
    Protected ReadOnly Property MState() As Constants.MouseState
        Get
            'Returns the current mouse state (it calculates it)
            If Me.mDown Then
                Return Constants.MouseState.down
            ElseIf Me.mHover Then
                Return Constants.MouseState.hover
            Else
                Return Constants.MouseState.normal
            End If
        End Get
    End Property

#End Region '/Public properties

#Region "Private: Me"

    ''' <summary>
    ''' GiveFeedback fires on the source while DoDragDrop runs. Clearing mDown ends the pressed look
    ''' once a drag is under way, and it also stops MouseMove from starting another drag.
    ''' </summary>
    Private Sub Me_GiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles Me.GiveFeedback
        'Not down anymore
        mDown = False
    End Sub

    ''' <summary>
    ''' Radio buttons flip on every click just like check and toggle buttons, so clicking a checked
    ''' radio unchecks it. The change goes through the Checked setter, so CheckedChanged is raised.
    ''' </summary>
    Private Sub Me_Click(sender As Object, e As MouseEventArgs) Handles Me.Click
        If (Me.ButtonStyle = SipSimpleButtonStyle.check) Or (Me.ButtonStyle = SipSimpleButtonStyle.radio) Or (Me.ButtonStyle = SipSimpleButtonStyle.toggle) Then
            If Me.Checked Then
                Me.Checked = False
            Else
                Me.Checked = True
            End If
        End If
    End Sub

    'Set hovering false (telling we'are not hovering)
    Private Sub Me_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        mHover = False
        'Not hovering anymore repaint
        If Not mDown Then PaintWithOwnGraphics()
        ' Overridable hook that runs after the hover state is cleared.
        MouseLeft()
    End Sub

    'Set hovering true (telling we'are hovering)
    <DebuggerStepThrough()> _
    Private Sub Me_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        mHover = True
        'Hovering, repaint
        If Not mDown Then PaintWithOwnGraphics()
    End Sub

    'Set mouse up (telling the that not down anymore)
    Private Sub Me_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        mDown = False
        'Up again
        PaintWithOwnGraphics()
    End Sub

    ''' <summary>
    ''' Starts a drag once the pointer has moved past a per-axis threshold from the press point.
    ''' Example: pressed at (10,10) and moved to (14,19) gives dx 4 and dy 9; 9 &gt; 7, so a drag
    ''' starts.
    ''' </summary>
    Private Sub SipSimpleButton_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Try
            If mDown And meAllowDrag Then
                Dim dist_X As Integer = e.X - mDownPos.X
                Dim dist_Y As Integer = e.Y - mDownPos.Y
                ' Absolute values; the threshold applies to each axis separately, not to the
                ' straight-line distance.
                If dist_X < 0 Then dist_X = 0 - dist_X
                If dist_Y < 0 Then dist_Y = 0 - dist_Y
                If dist_X > 7 Or dist_Y > 7 Then
                    'We want to drag
                    Dim ido As DataObject = Nothing
                    Dim idde As DragDropEffects
                    idde = DragDropEffects.All
                    ' Both arguments are ByRef. A handler must assign the data to start the drag,
                    ' and it may narrow the effects, which start as All.
                    RaiseEvent PreDragDrop(ido, idde)

                    ' If no handler supplied data, nothing happens, and each further move past the
                    ' threshold asks again.
                    If ido IsNot Nothing Then
                        Me.DoDragDrop(ido, idde)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions, including ones thrown by PreDragDrop handlers, are reported here and do
            ' not leave the mouse event.
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub Me_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        PaintWithOwnGraphics()
    End Sub

    ''' <summary>
    ''' The base OnPaint is not called, so Paint event subscribers are not raised. Passing
    ''' calledFromPaint True skips the branch in PaintButton that invalidates the control and its
    ''' parent; running it from inside a paint would queue another paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        PaintButton(pevent.Graphics, True)
    End Sub

    ''' <summary>
    ''' Repaints on focus changes so DrawBorder can switch to or from the focus colors.
    ''' </summary>
    Private Sub Me_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        PaintWithOwnGraphics()
    End Sub
    Private Sub Me_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        PaintWithOwnGraphics()
    End Sub

    Private Sub SipSimpleButton_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Space Then
            ' Raises the MouseDown event directly with a left press at (0,0), so the MouseDown
            ' handler attached in the constructor gives keyboard users the same pressed feedback.
            MyBase.OnMouseDown(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End If
    End Sub

    ''' <summary>
    ''' Turns a double click into a second Click, so two quick clicks flip a toggle twice.
    ''' DoubleClick itself is not raised because the base method is not called.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnClick(e)
    End Sub

    Private Sub SipSimpleButton_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Space Then
            ' Space clicks on key up, after the press that KeyDown simulated; Enter has no press
            ' step and only clicks. Both go through Click, so checkable styles flip.
            MyBase.OnClick(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        ElseIf e.KeyCode = Keys.Enter Then
            MyBase.OnClick(New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End If
        PaintWithOwnGraphics()
    End Sub

#End Region '/Private: Me

#Region "Protected subs & functions"

    'Little help to check the mouse state
    Protected Overridable Sub MouseLeft()
    End Sub

    Protected Overridable Sub MousePickedUp()
    End Sub

    ''' <summary>
    ''' On failure the error is reported and Nothing is returned. PaintButton checks for Nothing,
    ''' and a VB Using block skips Dispose on a Nothing resource, so a failed CreateGraphics just
    ''' makes the paint do nothing.
    ''' </summary>
    <DebuggerStepThrough()> Protected Function GetGraphicsObject() As Graphics
        Try
            Return Me.CreateGraphics
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Draws at once, outside the normal paint cycle, straight onto the screen surface; the next
    ''' OnPaint draws over it.
    ''' </summary>
    Private Sub PaintWithOwnGraphics()
        Using g As Graphics = GetGraphicsObject()
            PaintButton(g)
        End Using
    End Sub

    ''' <summary>
    ''' With False, every PaintButton call returns at once. Setting it back to True does not repaint
    ''' by itself, so a repainting setter or Invalidate is needed afterward.
    ''' </summary>
    Public Sub SetRepaintEnabled(isEnabled As Boolean)
        mRepaintEnabled = isEnabled
    End Sub

    ''' <summary>
    ''' Otherwisw base will be null
    ''' </summary>
    ''' <param name="g"></param>
    <DebuggerStepThrough()> Protected Overridable Sub PaintButton(g As Graphics, Optional calledFromPaint As Boolean = False)
        If mRepaintEnabled = False Then Return

        ' Cleared only in the transparent fixed-background case below, and design mode turns it
        ' back on.
        Dim doBackDraw = True

        If g IsNot Nothing Then

            ' Needs all three conditions: fixed color, Transparent BackColor, and normal state.
            ' The control and the parent area under its bounds are invalidated so the parent shows
            ' through. Background and border are skipped now because they would land on stale
            ' pixels.
            If calledFromPaint = False Then
                ' Ensure to force a repaint of the containing control (if any) in order
                ' to not get strange edges!
                If Me.UseFixedBackColor = True And Me.BackColor = Color.Transparent And Me.MState = Constants.MouseState.normal Then
                    If Me.Parent IsNot Nothing AndAlso (Me.DesignMode = False) Then
                        Me.Invalidate(Me.Bounds, True)
                        Me.Parent.Invalidate(Me.Bounds, True)
                    End If
                    doBackDraw = False
                End If
            End If
            ' In the designer the background is always drawn so the control stays visible on the
            ' design surface.
            If Me.DesignMode = True Then doBackDraw = True

            If doBackDraw Then
                ' The toggle look sets mDown only while drawing; the real pressed state is kept.
                Dim wasDown As Boolean = mDown
                DrawBackGround(g)
                DrawBorder(g)
                mDown = wasDown
            End If

            ' The foreground is drawn even when the background was skipped.
            DrawForeground(g)
        End If
    End Sub

    ''' <summary>
    ''' Each style draws one thing, and only the check, radio, normal and toggle styles draw text.
    ''' Styles with no branch here, such as clear, fall to the final Else and draw nothing, because
    ''' that branch handles only normal and toggle. Alias names in the enum share a value with the
    ''' style they equal, so they draw like it.
    ''' </summary>
    Protected Overridable Sub DrawForeground(g As Graphics)
        If meButtonStyle = SipSimpleButtonStyle.plus Then
            DrawPlusImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.minus Then
            DrawMinusImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.drag Then
            DrawDragImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.close Then
            DrawCloseImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.save Then
            DrawSaveImg(g)
            ' The tooltip is assigned again on every paint of this style; the setter hands it to
            ' the ToolTip component each time.
            ToolTip = "save"
        ElseIf meButtonStyle = SipSimpleButtonStyle.copy Then
            DrawCopyImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.image Then
            ' The image style uses the picture-frame variant of the save drawing.
            DrawSaveImg(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.separator Then
            DrawSepImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.edit Then
            DrawEditImg(g)
            ToolTip = "edit"
        ElseIf meButtonStyle = SipSimpleButtonStyle.check Then
            DrawCheck(g)
            ' DrawText treats any positive textPosition as an absolute x, so the text starts at 24
            ' whatever the alignment.
            DrawText(g, 24) 'Extra 20 for checkbox+2
        ElseIf meButtonStyle = SipSimpleButtonStyle.radio Then
            DrawRadio(g)
            DrawText(g, 24) 'Extra 20 for checkbox+2
        ElseIf meButtonStyle = SipSimpleButtonStyle.play Then
            DrawPlayImg(g)
        ElseIf meButtonStyle = SipSimpleButtonStyle.pause Then
            DrawPauseImg(g, False)
        ElseIf meButtonStyle = SipSimpleButtonStyle.stop Then
            DrawPauseImg(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.arrowUp Then
            DrawArrow(g, True)
        ElseIf meButtonStyle = SipSimpleButtonStyle.arrowDown Then
            DrawArrow(g, False)
        Else
            If meButtonStyle = SipSimpleButtonStyle.normal Or meButtonStyle = SipSimpleButtonStyle.toggle Then
                DrawImage(g)
                ' Example: a 16 px wide image aligned left is drawn at x=2, so the text starts at
                ' 16 + 4 = 20, which leaves a 2 px gap after the image ends at 18.
                If Me.Image IsNot Nothing Then
                    ' frontOfImage centers the text over the image.
                    If TextAlign = SipButtonTextAlign.frontOfImage Then
                        DrawText(g)
                    Else
                        If ImageAlign = SipButtonImageAlign.left Then
                            DrawText(g, Image.Width + 4)
                        Else
                            ' With a centered or right-aligned image, the text is centered and may
                            ' overlap the image.
                            DrawText(g)
                        End If
                    End If
                Else
                    DrawText(g)
                End If
            End If
        End If
    End Sub

#End Region '/Protected subs & functions

#Region "Event delecrations"

    ''' <summary>
    ''' Carries the new state. It is raised from SetChecked even when the value did not change.
    ''' </summary>
    Public Event CheckedChanged(newCheckState As Boolean)
    ''' <summary>
    ''' Raised by MouseMove before a drag. Handlers fill data by reference and may reduce
    ''' allowedEffects.
    ''' </summary>
    Public Event PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects)

#End Region '/Event declarations

#Region "Enums"

    ''' <summary>
    ''' The alias names share values with the three base members, so Enum.ToString on a value may
    ''' return any name that has it. VB names are case-insensitive, so Left and left are the same
    ''' member.
    ''' </summary>
    Public Enum SipButtonImageAlign As Integer
        center = 1
        Left = 2
        right = 3
        ' Other parts' names for these alignments.
        [Default] = Left
        MiddleLeft = Left
        ImageLeft = Left
        ImageAlignLeft = Left
        LeftTop = Left
        West = Left
        CenterVertImageLeft = Left
        MiddleCenter = center
        BtnImgAlign_MiddleCenter = center
        sipCenter = center
        Only_Image = center
        MiddleRight = right
        Image_Right = right
    End Enum

    ''' <summary>
    ''' Center, Centered and the other aliases are one value; code that writes center or Center
    ''' refers to the same member.
    ''' </summary>
    Public Enum SipButtonTextAlign As Integer
        Center = 1
        left = 2
        rigthOfImage = 3
        frontOfImage = 4
        ' Other parts' names for these alignments.
        Centered = Center
        CenterText = Center
        MiddleCenter = Center
        Middle_Center = Center
        sipCenter = Center
        TextAlignCenter = Center
        MiddleLeft = left
        BtnTxtAlign_MiddleLeft = left
    End Enum

    ''' <summary>
    ''' Aliases map other names onto a base style and draw the same way. clear has no branch in
    ''' DrawForeground, so it draws no foreground.
    ''' </summary>
    Public Enum SipSimpleButtonStyle As Integer
        plus = 1
        minus = 2
        drag = 3
        close = 4
        save = 5
        check = 6
        separator = 7
        image = 8
        toggle = 9
        edit = 10
        play = 11
        pause = 12
        [stop] = 13
        copy = 14
        arrowUp = 15
        arrowDown = 16
        radio = 17
        clear = 18
        normal = 1024
        ' Other parts' names for button styles; each draws as the style it equals.
        CheckBox = check
        EmailBtn = normal
        Flat = normal
        UserDefined = normal
        Grad_Rect_normal = normal
        Office12 = normal
        SipDefaultButton = normal
        ButtonStyle_UsePaintColor = normal
        ButtonX = normal
        BUTTON_CUSTOM_STYLE = normal
        BUTTON_RECT = normal
        ColoredNoFrame = normal
        LeftRoundedTransparent = toggle
        LeftRoundedTransparentFix = toggle
        lfButtonNoMenu = normal
        NoEdgeSizeable25 = normal
        Rectangular = normal
        RoundedRectangle = normal
        ShrinkText = normal
        SIP2_BUTTONONLY = normal
        Transparent = normal
        WhiteRoundRect = normal
    End Enum

#End Region '/Enums

#Region "Private declarations"

    Protected meButtonStyle As SipSimpleButtonStyle = SipSimpleButtonStyle.normal
    Protected meColorStyle As Constants.Colors.ColorStyle = Constants.Colors.ColorStyle.blue
    Protected meTextAlign As SipButtonTextAlign = SipButtonTextAlign.center
    Protected meImageAlign As SipButtonImageAlign = SipButtonImageAlign.left
    ''' <summary>
    ''' none means no fixed state; DrawGradientBackGround uses this value only when it is greater
    ''' than none.
    ''' </summary>
    Protected meFixedMState As Constants.MouseState = Constants.MouseState.none
    Protected meText As String = ""
    Protected meImage As Image
    Protected meCheckRectangle As Rectangle = Rectangle.Empty

    ''' <summary>
    ''' Used by MouseMove as the origin for the drag distance.
    ''' </summary>
    Protected mDownPos As Point
    ''' <summary>
    ''' Also overwritten during a toggle background paint and restored by PaintButton.
    ''' </summary>
    Protected mDown As Boolean 'Is mouse down
    Protected mHover As Boolean 'Is mouse hovering

    ''' <summary>
    ''' Only Vertical and Horizontal build the lower half. Any other mode leaves that rectangle
    ''' empty, so its fill is skipped, and the upper half uses the horizontal layout.
    ''' </summary>
    Private meBackgroundGradientStyle As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical

    Private meAllowDrag As Boolean = False
    Private meDrawEdge As Boolean = True
    Private meDrawBorder As Boolean = True
    Private meUseFixedBackColor As Boolean = False
    Private meShowFocus As Boolean = True

    Private meChecked As Boolean = False
    Private meGlowEnabled As Boolean = False
    Private meToolTip As String = ""
    Private meToolTipHandler As ToolTip = Nothing

    ''' <summary>
    ''' Set only while GetColorFromPoint captures the control, so the hover glow does not tint the
    ''' sampled pixel.
    ''' </summary>
    Private doNoGlowPaint As Boolean = False
    ''' <summary>
    ''' Checked first in PaintButton; toggled through SetRepaintEnabled.
    ''' </summary>
    Private mRepaintEnabled As Boolean = True

#End Region '/Private declarations

#Region "Color definitions"

    ''' <summary>
    ''' The color style is ignored here; the normal border is always gray.
    ''' </summary>
    Protected Overridable Shadows ReadOnly Property NormalBorderPen(inStyle As ColorStyle) As Pen
        Get
            Return New Pen(Color.Gray)
        End Get
    End Property
    Protected Overridable Shadows ReadOnly Property NormalBorderBrush(inStyle As ColorStyle) As Brush
        Get
            Return New SolidBrush(Color.FromArgb(145, 145, 145))
        End Get
    End Property

    ''' <summary>
    ''' Only blue, red and green have a color. Other styles return Nothing, which DrawBorder
    ''' replaces with Transparent, so no pressed border is drawn for them.
    ''' </summary>
    Protected Overridable Shadows ReadOnly Property MDownBorderPen(inStyle As ColorStyle) As Pen
        Get


            Dim tmpPen As Pen = Nothing

            If inStyle = Constants.Colors.ColorStyle.blue Then
                tmpPen = New Pen(Color.FromArgb(72, 215, 251))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                tmpPen = New Pen(Color.FromArgb(255, 140, 80))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                tmpPen = New Pen(Color.FromArgb(0, 191, 20))
            End If
            Return tmpPen
        End Get
    End Property

    Protected Overridable Shadows ReadOnly Property MDownBorderBrush(inStyle As ColorStyle) As Brush
        Get
            Dim tmpBrush As Brush = Nothing

            If inStyle = Constants.Colors.ColorStyle.blue Then
                tmpBrush = New SolidBrush(Color.FromArgb(140, 215, 251))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                tmpBrush = New SolidBrush(Color.FromArgb(255, 170, 90))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                tmpBrush = New SolidBrush(Color.FromArgb(0, 211, 40))
            End If
            Return tmpBrush
        End Get
    End Property

    ''' <summary>
    ''' Uses the same colors as the pressed border. Focus overrides the state colors in DrawBorder.
    ''' </summary>
    Protected Overridable Shadows ReadOnly Property FocusBorderPen(inStyle As ColorStyle) As Pen
        Get
            Dim tmpPen As Pen = Nothing

            If inStyle = Constants.Colors.ColorStyle.blue Then
                tmpPen = New Pen(Color.FromArgb(72, 215, 251))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                tmpPen = New Pen(Color.FromArgb(255, 140, 80))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                tmpPen = New Pen(Color.FromArgb(0, 191, 20))
            End If
            Return tmpPen
        End Get
    End Property

    Protected Overridable Shadows ReadOnly Property FocusBorderBrush(inStyle As ColorStyle) As Brush
        Get
            Dim tmpBrush As Brush = Nothing

            If inStyle = Constants.Colors.ColorStyle.blue Then
                tmpBrush = New SolidBrush(Color.FromArgb(140, 215, 251))
            ElseIf inStyle = Constants.Colors.ColorStyle.red Then
                tmpBrush = New SolidBrush(Color.FromArgb(255, 170, 90))
            ElseIf inStyle = Constants.Colors.ColorStyle.green Then
                tmpBrush = New SolidBrush(Color.FromArgb(0, 211, 40))
            End If
            Return tmpBrush
        End Get
    End Property

    ''' <summary>
    ''' The hover border matches the normal border; hover feedback comes only from the gradient and
    ''' the glow.
    ''' </summary>
    Protected Overridable Shadows ReadOnly Property MHoverBorderPen(inStyle As ColorStyle) As Pen
        Get
            Return New Pen(Color.Gray)
        End Get
    End Property

    Protected Overridable Shadows ReadOnly Property MHoverBorderBrush(inStyle As ColorStyle) As Brush
        Get
            Return New SolidBrush(Color.FromArgb(145, 145, 145))
        End Get
    End Property

#End Region

#Region "Protected Subs that draws"

    'Draws the background of the button
    Protected Overridable Sub DrawBackGround(g As Graphics, Optional border As Integer = 1)
        ' A toggle shows its checked state as pressed. Example: a checked toggle with the mouse
        ' away gets mDown True, so MState is down and both the gradient and the border use the
        ' down colors. PaintButton restores mDown afterward.
        If meButtonStyle = SipSimpleButtonStyle.toggle Then
            If meChecked Then
                mDown = True
            Else
                mDown = False
            End If
        End If

        ' The flat fill applies only in the normal state, so hover and press still show the
        ' gradient as feedback.
        If UseFixedBackColor And MState = Constants.MouseState.normal Then
            DrawSimpleBackGround(g, border)
        Else
            DrawGradientBackGround(g, border)
        End If
    End Sub

    Protected Overridable Sub DrawSimpleBackGround(g As Graphics, Optional border As Integer = 1)
        ' Inset by border on every side. Example: an 80x24 control with border 1 fills
        ' (1,1,78,22).
        Dim backRect As New Rectangle(border, border, Me.Width - border * 2, Me.Height - border * 2)
        Using backBrush As New SolidBrush(Me.BackColor)
            g.FillRectangle(backBrush, backRect)
        End Using
    End Sub

    ''' <summary>
    ''' Fills the lower half first and the upper half second, each with its own color pair from
    ''' Constants.Colors.GetColor (False for the lower half, True for the upper). The two rectangles
    ''' overlap by about a pixel, and the upper one covers the seam.
    ''' </summary>
    Protected Overridable Sub DrawGradientBackGround(g As Graphics, Optional border As Integer = 1)
        Dim gradBrush As Brush
        Dim color1 As Color
        Dim color2 As Color
        Dim gradRect As Rectangle = Nothing
        Dim state As Constants.MouseState = MState

        If meFixedMState > Constants.MouseState.none AndAlso state = Constants.MouseState.normal Then state = meFixedMState

        'Lower half
        If meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Vertical Then
            ' Vertical example with Height 24 and border 1: the lower rectangle starts at y=11 and
            ' is 14 high, so it runs past the bottom edge and gets clipped. CInt uses banker's
            ' rounding, so Height 25 gives CInt(12.5)=12 and Height 23 gives CInt(11.5)=12.
            gradRect = New Rectangle(border, CInt(Me.Height / 2) - 1, Me.Width - border * 2, CInt(Me.Height / 2) + 1 + border)
        ElseIf meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Horizontal Then
            ' Horizontal example with Width 80 and border 1: the lower part starts at x=38 and is
            ' 41 wide; the upper part below is (1,1,39,Height-2).
            gradRect = New Rectangle(CInt(Me.Width / 2) - 1 - border, border, CInt(Me.Width / 2) + 1, Me.Height - border * 2)
        End If

        color1 = Constants.Colors.GetColor(meColorStyle, state, False).Color1
        color2 = Constants.Colors.GetColor(meColorStyle, state, False).Color2

        ' LinearGradientBrush throws on a zero-width or zero-height rectangle. This check also
        ' skips the empty rectangle left by unsupported gradient modes and by tiny controls.
        If gradRect.Width > 0 And gradRect.Height > 0 Then
            gradBrush = New Drawing2D.LinearGradientBrush(gradRect, color1, color2, meBackgroundGradientStyle)
            g.FillRectangle(gradBrush, gradRect)
            gradBrush.Dispose()
        End If

        'Upper half
        If meBackgroundGradientStyle = Drawing2D.LinearGradientMode.Vertical Then
            gradRect = New Rectangle(border, border, Me.Width - border * 2, CInt(Me.Height / 2) - border)
        Else
            gradRect = New Rectangle(border, border, CInt(Me.Width / 2) - border, Me.Height - border * 2)
        End If

        color1 = Constants.Colors.GetColor(meColorStyle, state, True).Color1
        color2 = Constants.Colors.GetColor(meColorStyle, state, True).Color2

        If gradRect.Width > 0 And gradRect.Height > 0 Then
            gradBrush = New Drawing2D.LinearGradientBrush(gradRect, color1, color2, meBackgroundGradientStyle)
            g.FillRectangle(gradBrush, gradRect)
            gradBrush.Dispose()
        End If

        ' The glow needs hover, GlowEnabled, and no GetColorFromPoint capture in progress.
        If MState = Constants.MouseState.hover And Not doNoGlowPaint AndAlso GlowEnabled Then
            DrawBottomGlow(g, border)
        End If
    End Sub

    ''' <summary>
    ''' Fades from transparent at the top to translucent white at the bottom, over the bottom
    ''' quarter of the control. Example: Height 24 and border 1 give a 6 px band starting at y=17.
    ''' </summary>
    Protected Overridable Sub DrawBottomGlow(g As Graphics, border As Integer)
        Dim glowBrush As Brush
        Dim colorTop As Color
        Dim colorBottom As Color
        Dim glowRect As Rectangle
        Dim glowHeight As Integer = CInt(Me.Height / 4)

        glowRect = New Rectangle(border, Me.Height - glowHeight - border, Me.Width - border * 2, glowHeight)
        colorBottom = Color.Transparent
        colorTop = Color.Transparent

        If MState = Constants.MouseState.hover Then
            colorBottom = Color.FromArgb(170, 255, 255, 255)
        Else
            colorBottom = Color.FromArgb(160, 255, 255, 255)
        End If

        glowBrush = New Drawing2D.LinearGradientBrush(glowRect, colorTop, colorBottom, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(glowBrush, glowRect)
        glowBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the whole control into a bitmap and reads one pixel. DrawToBitmap runs the paint
    ''' path, and doNoGlowPaint keeps the glow out for the length of the capture.
    ''' </summary>
    Private Function GetColorFromPoint(x As Integer, y As Integer) As Color
        Dim bmp As Bitmap
        Dim pixelColor As Color

        bmp = New Bitmap(Me.Size.Width, Me.Size.Height)
        pixelColor = Color.Transparent
        doNoGlowPaint = True
        Me.DrawToBitmap(bmp, Me.ClientRectangle)
        pixelColor = bmp.GetPixel(x, y)
        doNoGlowPaint = False
        Return pixelColor
    End Function

    ''' <summary>
    ''' Centers the image vertically; an image taller than the control is pinned at y=2. Example:
    ''' Height 24 and a 16x16 image give y=4; with Width 80, right alignment gives x=62 and center
    ''' gives x=32.
    ''' </summary>
    Protected Overridable Sub DrawImage(g As Graphics)
        If Image IsNot Nothing Then
            Dim imgX As Integer
            Dim imgY As Integer = CInt(Me.Height / 2 - Image.Height / 2)
            imgX = 2
            If imgY < 0 Then imgY = 2

            If meImageAlign = SipButtonImageAlign.left Then
                imgX = 2
            ElseIf meImageAlign = SipButtonImageAlign.right Then
                imgX = Me.Width - 2 - Image.Width
            ElseIf meImageAlign = SipButtonImageAlign.center Then
                imgX = CInt(Me.Width / 2 - Image.Width / 2)
            End If

            g.DrawImage(Image, imgX, imgY, Image.Width, Image.Height)
        End If
    End Sub

    ''' <summary>
    ''' Measures the text on one line within the control size, then centers it. A positive
    ''' textPosition overrides x, and the left alignment uses x=2. Example: Width 80 and text 40
    ''' wide give x=20. The text is gray when disabled.
    ''' </summary>
    Protected Overridable Sub DrawText(g As Graphics, Optional textPosition As Integer = 0)
        If meText IsNot Nothing Then
            Dim textBrush As SolidBrush
            Dim btnHeight As Integer
            Dim textX As Integer
            Dim textY As Integer
            Dim textSize As SizeF
            Dim btnWidth As Integer
            Dim bracketText As String

            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                ' The last two arguments are output counts (characters fitted and lines filled);
                ' their results are not used.
                textSize = g.MeasureString(meText, MyBase.Font, Me.Size, sf, meText.Length, 1)
            End Using
            btnWidth = Me.Width
            btnHeight = Me.Height
            textX = CInt(btnWidth / 2) - CInt(textSize.Width / 2)
            textY = CInt(btnHeight / 2) - CInt(textSize.Height / 2)

            textBrush = New SolidBrush(If(Me.Enabled, Me.ForeColor, Color.Gray))

            If textPosition > 0 Then
                textX = textPosition
            Else
                If meTextAlign = SipButtonTextAlign.left Then textX = 2
                If meTextAlign = SipButtonTextAlign.center Or meTextAlign = SipButtonTextAlign.frontOfImage Then textX = textX
            End If

            ' The marker string draws a closing bracket followed by a hooked return arrow instead
            ' of the literal text. This marker is always drawn in black.
            If meText.Equals("#rbrckt#") Then
                'Draw a bracket with a return arrow
                bracketText = ")"
                textSize = g.MeasureString(bracketText, MyBase.Font, Me.Size, New StringFormat(StringFormatFlags.NoWrap), bracketText.Length, 1)
                textY = CInt(btnHeight / 2) - CInt(textSize.Height / 2)
                g.DrawString(bracketText, MyBase.Font, New SolidBrush(Color.Black), New Point(textX, textY - 1))
                ' Strokes: a short stub right of the bracket, a 9 px drop, a 6 px line back to the
                ' left, then two short strokes forming the arrowhead at its left end.
                g.DrawLine(New Pen(Color.Black), textX + textSize.Width - 3, textY + 1 + textSize.Height / 3, textX + textSize.Width, textY + 1 + textSize.Height / 3)
                g.DrawLine(New Pen(Color.Black), textX + textSize.Width, textY + 1 + textSize.Height / 3, textX + textSize.Width, textY + 10 + textSize.Height / 3)
                g.DrawLine(New Pen(Color.Black), textX + textSize.Width - 6, textY + 10 + textSize.Height / 3, textX + textSize.Width, textY + 10 + textSize.Height / 3)
                g.DrawLine(New Pen(Color.Black), textX + textSize.Width - 6, textY + 10 + textSize.Height / 3, textX + textSize.Width - 4, textY + 8 + textSize.Height / 3)
                g.DrawLine(New Pen(Color.Black), textX + textSize.Width - 6, textY + 10 + textSize.Height / 3, textX + textSize.Width - 4, textY + 12 + textSize.Height / 3)
            Else
                g.DrawString(meText, MyBase.Font, textBrush, textX, textY)
            End If
            textBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Works in a square whose side is Height-12, placed at (6,6); Width is not used. Example:
    ''' Height 24 gives a 12x12 stop square. For pause, that gives two bars 4 px wide, at x=6 and
    ''' x=CInt(6+7.8)=14.
    ''' </summary>
    Private Sub DrawPauseImg(g As Graphics, isStop As Boolean)
        Dim pauseBrush As SolidBrush
        Dim barHeight As Integer
        Dim leftPos As Integer = 6
        Dim topPos As Integer = 6
        barHeight = Me.Height - topPos * 2
        Dim barWidth As Integer = barHeight
        pauseBrush = New SolidBrush(Color.FromArgb(68, 68, 68))

        If isStop Then
            g.FillRectangle(pauseBrush, New Rectangle(leftPos, topPos, barWidth, barHeight))
        Else
            g.FillRectangle(pauseBrush, New Rectangle(leftPos, topPos, CInt(barWidth / 3), barHeight))
            g.FillRectangle(pauseBrush, New Rectangle(CInt(leftPos + barWidth * 0.65), topPos, CInt(barWidth / 3), barHeight))
        End If
    End Sub

    ''' <summary>
    ''' Outlines a slanted pencil from near the top-left corner down to one third of the width, with
    ''' a short stroke under its tip. Offsets are fixed pixels, so the shape stays small on large
    ''' buttons.
    ''' </summary>
    Private Sub DrawEditImg(g As Graphics)
        Dim btnHeight As Integer
        Dim editPen As Pen
        Dim btnWidth As Integer = Me.Width
        btnHeight = Me.Height
        editPen = New Pen(Color.FromArgb(68, 68, 68))

        g.DrawLine(editPen, 3, 5, 6, 3)
        g.DrawLine(editPen, 3, 5, CInt(btnWidth / 3), btnHeight - 8)
        g.DrawLine(editPen, 6, 3, CInt(btnWidth / 3) + 3, btnHeight - 8)
        g.DrawLine(editPen, CInt(btnWidth / 3) + 3, btnHeight - 8, CInt(btnWidth / 3) + 3, btnHeight - 6)
        g.DrawLine(editPen, CInt(btnWidth / 3), btnHeight - 8, CInt(btnWidth / 3) + 3, btnHeight - 6)
        g.DrawLine(editPen, CInt(btnWidth / 3) + 4, btnHeight - 5, CInt(btnWidth / 3) + 8, btnHeight - 5)
    End Sub

    ''' <summary>
    ''' Example: on a 21x21 button, 21/3.5 = 6, so both lines run from 6 to 15, crossing at
    ''' CInt(10.5)=10 because of banker's rounding.
    ''' </summary>
    Private Sub DrawPlusImg(g As Graphics)
        Dim lineBottom As Integer
        Dim btnHeight As Integer
        Dim lineLeft As Integer
        Dim plusPen As Pen
        Dim lineRight As Integer
        Dim lineTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = Me.Height
        plusPen = New Pen(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then plusPen = New Pen(Color.Gray)

        lineTop = CInt(btnHeight / 3.5)
        lineBottom = btnHeight - CInt(btnHeight / 3.5)
        lineLeft = CInt(btnWidth / 3.5)
        lineRight = btnWidth - CInt(btnWidth / 3.5)

        g.DrawLine(plusPen, CInt(btnWidth / 2), lineTop, CInt(btnWidth / 2), lineBottom)
        g.DrawLine(plusPen, lineLeft, CInt(btnHeight / 2), lineRight, CInt(btnHeight / 2))
    End Sub

    ''' <summary>
    ''' A centered vertical line. When either side is under 21 px, it uses 4 px margins instead; for
    ''' example, Height 16 gives a line from 4 to 12.
    ''' </summary>
    Private Sub DrawSepImg(g As Graphics)
        Dim lineBottom As Integer
        Dim btnHeight As Integer
        Dim sepPen As Pen
        Dim lineTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = Me.Height
        sepPen = New Pen(Color.Gray)

        lineTop = CInt(btnHeight / 3.5)
        lineBottom = btnHeight - CInt(btnHeight / 3.5)
        If Me.Width < 21 Or Me.Height < 21 Then
            lineBottom = btnHeight - 4
            lineTop = 4
        End If

        g.DrawLine(sepPen, CInt(btnWidth / 2), lineTop, CInt(btnWidth / 2), lineBottom)
    End Sub

    ''' <summary>
    ''' Only the horizontal bar is drawn, spanning the middle third of the width.
    ''' </summary>
    Private Sub DrawMinusImg(g As Graphics)
        Dim lineBottom As Integer
        Dim btnHeight As Integer
        Dim lineLeft As Integer
        Dim minusPen As Pen
        Dim lineRight As Integer
        Dim lineTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = Me.Height
        minusPen = New Pen(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then minusPen = New Pen(Color.Gray)

        lineTop = CInt(btnHeight / 3)
        lineBottom = btnHeight - CInt(btnHeight / 3)
        lineLeft = CInt(btnWidth / 3)
        lineRight = btnWidth - CInt(btnWidth / 3)

        g.DrawLine(minusPen, lineLeft, CInt(btnHeight / 2), lineRight, CInt(btnHeight / 2))
    End Sub

    Private Sub DrawCloseImg(g As Graphics)
        Dim lineBottom As Integer
        Dim btnHeight As Integer
        Dim lineLeft As Integer
        Dim closePen As Pen
        Dim lineRight As Integer
        Dim lineTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = btnWidth
        closePen = New Pen(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then closePen = New Pen(Color.Gray)

        lineTop = CInt(btnHeight / 3.5)
        lineBottom = btnHeight - CInt(btnHeight / 3.5) - 1
        lineLeft = CInt(btnWidth / 3.5)
        lineRight = btnWidth - CInt(btnWidth / 3.5) - 1

        g.DrawLine(closePen, lineLeft - 1, lineTop, lineRight - 1, lineBottom)
        g.DrawLine(closePen, lineLeft, lineTop, lineRight, lineBottom)
        g.DrawLine(closePen, lineRight - 1, lineTop, lineLeft - 1, lineBottom)
        g.DrawLine(closePen, lineRight, lineTop, lineLeft, lineBottom)
    End Sub

    ''' <summary>
    ''' Places 2x2 dots, since DrawRectangle with size 1x1 covers 2x2 pixels, every 3 px inside the
    ''' middle half. Example 16x16: columns x=4,7,10 and rows y=4,7,10 make a 3x3 grid. The loop
    ''' also ends as soon as a row count or column count reaches 6.
    ''' </summary>
    Private Sub DrawDragImg(g As Graphics)
        Dim lastRow As Integer
        Dim btnHeight As Integer
        Dim firstCol As Integer
        Dim dotX As Integer
        Dim dotY As Integer
        Dim dragPen As Pen
        Dim lastCol As Integer
        Dim firstRow As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = Me.Height
        dragPen = New Pen(Color.FromArgb(68, 68, 68))
        Dim colCount As Integer = 0
        Dim rowCount As Integer = 0
        If Not Me.Enabled Then dragPen = New Pen(Color.Gray)

        firstRow = CInt(btnHeight / 4)
        lastRow = btnHeight - CInt(btnHeight / 4) - 1
        firstCol = CInt(btnWidth / 4)
        lastCol = btnWidth - CInt(btnWidth / 4) - 1

        dotX = firstCol
        dotY = firstRow
        Do
            If dotX <= lastCol Then
                g.DrawRectangle(dragPen, dotX, dotY, 1, 1)
                dotX += 3
                colCount += 1
            Else
                If dotY + 3 > lastRow Then Exit Do
                colCount = 0
                dotX = firstCol
                rowCount += 1
                dotY += 3
            End If
        Loop Until rowCount = 6 Or colCount = 6
    End Sub

    ''' <summary>
    ''' Picks one of four images from hover or pressed and checked. It is drawn at x=5, with y =
    ''' Height/2 - 8 (for example, 4 when the control is 24 high).
    ''' </summary>
    Private Sub DrawCheck(g As Graphics)
        Dim checkImg As Bitmap
        Dim imgX As Integer = 5
        Dim imgY As Integer = CInt(Me.Height / 2 - 8)
        checkImg = Nothing

        If (mHover Or mDown) And meChecked Then
            checkImg = GlobMain.Glob.Image.CheckBoxCheckedAct
        ElseIf mHover Or mDown Then
            checkImg = GlobMain.Glob.Image.CheckBoxUncheckedAct
        ElseIf meChecked Then
            checkImg = GlobMain.Glob.Image.CheckBoxCheckedNorm
        Else
            checkImg = GlobMain.Glob.Image.CheckBoxUncheckedNorm
        End If

        g.DrawImage(checkImg, imgX, imgY, checkImg.Width, checkImg.Height)
    End Sub

    ''' <summary>
    ''' Two 8x10 sheets, with the second offset by 3,3 and drawn last. Its white fill hides the
    ''' first sheet's lines underneath. The sizes are fixed and do not follow the control size.
    ''' </summary>
    Private Sub DrawCopyImg(g As Graphics)
        Dim rectBottom As Integer
        Dim btnHeight As Integer
        Dim rectLeft As Integer
        Dim copyPen As Pen
        Dim rectRight As Integer
        Dim rectTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = btnWidth
        copyPen = New Pen(Color.FromArgb(68, 68, 68))

        rectTop = 4
        rectBottom = rectTop + 10
        rectLeft = 4
        rectRight = rectLeft + 8

        For i As Integer = 0 To 1
            If i = 1 Then
                rectRight += 3
                rectLeft += 3
                rectTop += 3
                rectBottom += 3
            End If
            g.FillRectangle(Brushes.White, New Rectangle(rectLeft, rectTop, rectRight - rectLeft, rectBottom - rectTop))
            g.DrawLine(copyPen, rectLeft, rectTop, rectRight, rectTop)
            g.DrawLine(copyPen, rectLeft, rectTop, rectLeft, rectBottom)
            g.DrawLine(copyPen, rectLeft, rectTop, rectLeft, rectBottom)
            g.DrawLine(copyPen, rectRight, rectTop, rectRight, rectBottom)
            g.DrawLine(copyPen, rectLeft, rectBottom, rectRight, rectBottom)
        Next
    End Sub

    Private Sub DrawSaveImg(g As Graphics)
        DrawSaveImg(g, False)
    End Sub

    ''' <summary>
    ''' Height is taken from Width. Example: Width 20 gives a box from 5 to 14. The floppy's top
    ''' edge stops at x=10, a diagonal from (11,5) to (14,8) clips the corner, and the right edge
    ''' starts at y=9. isImage instead draws a picture frame with a small circle (at x=9, size 2,
    ''' using CInt(2.5)=2) and a baseline.
    ''' </summary>
    Private Sub DrawSaveImg(g As Graphics, isImage As Boolean)
        Dim lineBottom As Integer
        Dim btnHeight As Integer
        Dim lineLeft As Integer
        Dim savePen As Pen
        Dim lineRight As Integer
        Dim lineTop As Integer
        Dim btnWidth As Integer = Me.Width
        btnHeight = btnWidth
        savePen = New Pen(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then savePen = New Pen(Color.Gray)

        lineTop = CInt(btnHeight / 4)
        lineBottom = btnHeight - CInt(btnHeight / 4) - 1
        lineLeft = CInt(btnWidth / 4)
        lineRight = btnWidth - CInt(btnWidth / 4) - 1

        If isImage Then
            g.DrawLine(savePen, lineLeft, lineTop, lineRight, lineTop)
            g.DrawLine(savePen, lineLeft, lineTop, lineLeft, lineBottom)
            g.DrawLine(savePen, lineRight, lineTop, lineRight, lineBottom)
            g.DrawLine(savePen, lineLeft, lineBottom, lineRight, lineBottom)
            g.DrawEllipse(savePen, lineRight - lineLeft + 2 - CInt(lineLeft / 2), lineTop + 2, CInt(lineLeft / 2), CInt(lineLeft / 2))
            g.DrawLine(savePen, lineLeft, lineBottom - 2, lineRight, lineBottom - 2)
        Else
            g.DrawLine(savePen, lineLeft, lineTop, lineRight - lineLeft + 1, lineTop)
            g.DrawLine(savePen, lineLeft, lineTop, lineLeft, lineBottom)
            g.DrawLine(savePen, lineRight, lineTop + lineLeft - 1, lineRight, lineBottom)
            g.DrawLine(savePen, lineLeft, lineBottom, lineRight, lineBottom)
            g.DrawLine(savePen, lineRight - lineLeft + 2, lineTop, lineRight, lineTop + lineLeft - 2)
            g.DrawLine(savePen, lineLeft + 2, CInt(btnHeight / 2) + 1, lineLeft + 2, lineBottom - 2)
            g.DrawLine(savePen, lineLeft + 2, CInt(btnHeight / 2) + 1, lineRight - 2, CInt(btnHeight / 2) + 1)
            g.DrawLine(savePen, lineRight - 2, CInt(btnHeight / 2) + 1, lineRight - 2, lineBottom - 2)
            g.DrawLine(savePen, lineLeft + 2, lineBottom - 2, lineRight - 2, lineBottom - 2)
            g.DrawRectangle(savePen, lineRight - lineLeft + 2 - CInt(lineLeft / 2), lineTop + 2, CInt(lineLeft / 2), CInt(lineLeft / 2))
        End If
    End Sub

    'Draws the border of the button
    Protected Overridable Sub DrawBorder(g As Graphics)
        ' Pressed beats hover, which beats normal, and focus with ShowFocus overrides all three.
        ' Each side stops one pixel short of the corners, and the corners are filled separately
        ' with the brush for a rounded look. Example 80x24: the top line runs from x=1 to 78 at
        ' y=0.
        Dim maxBWidth As Integer = Me.Width - 1
        Dim maxBHeight As Integer = Me.Height - 1

        Dim pen As Pen = Pens.Transparent
        Dim brush As SolidBrush = Brushes.Transparent

        If mDown Then
            pen = Me.MDownBorderPen(meColorStyle)
            brush = Me.MDownBorderBrush(meColorStyle)
        ElseIf mHover Then
            pen = Me.MHoverBorderPen(meColorStyle)
            brush = Me.MHoverBorderBrush(meColorStyle)
        Else
            pen = Me.NormalBorderPen(meColorStyle)
            brush = Me.NormalBorderBrush(meColorStyle)
        End If

        If Me.Focused And meShowFocus Then
            pen = Me.FocusBorderPen(meColorStyle)
            brush = Me.FocusBorderBrush(meColorStyle)
        End If

        ' A Nothing from an unsupported color style becomes Transparent, so the draw calls below
        ' never get Nothing.
        If pen Is Nothing Then pen = Pens.Transparent
        If brush Is Nothing Then brush = Brushes.Transparent

        ' Focus forces the border even when PaintBorder is False.
        If meDrawBorder = True Or Me.DesignMode = True Or Me.Focused Then
            g.DrawLine(pen, 1, 0, maxBWidth - 1, 0)
            g.DrawLine(pen, maxBWidth, maxBHeight - 1, maxBWidth, 1)
            g.DrawLine(pen, 0, 1, 0, maxBHeight - 1)
            g.DrawLine(pen, 1, maxBHeight, maxBWidth - 1, maxBHeight)
            ' Each corner gets three pixels: the two next to the corner and the diagonal one
            ' inside it.
            If meDrawEdge Then
                g.FillRectangle(brush, 1, 0, 1, 1)
                g.FillRectangle(brush, 0, 1, 1, 1)
                g.FillRectangle(brush, 1, 1, 1, 1)
                g.FillRectangle(brush, maxBWidth - 1, 0, 1, 1)
                g.FillRectangle(brush, maxBWidth, 1, 1, 1)
                g.FillRectangle(brush, maxBWidth - 1, 1, 1, 1)

                g.FillRectangle(brush, maxBWidth, maxBHeight - 1, 1, 1)
                g.FillRectangle(brush, maxBWidth - 1, maxBHeight, 1, 1)
                g.FillRectangle(brush, maxBWidth - 1, maxBHeight - 1, 1, 1)
                g.FillRectangle(brush, 0, maxBHeight - 1, 1, 1)
                g.FillRectangle(brush, 1, maxBHeight, 1, 1)
                g.FillRectangle(brush, 1, maxBHeight - 1, 1, 1)
            End If
        End If
    End Sub

#End Region '/Protected Subs that draws


#Region "ISuportInitialize"

    ''' <summary>
    ''' Designer-generated code calls BeginInit and EndInit around property assignments. Both are
    ''' empty, so nothing is deferred and each setter still repaints at once.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit

    End Sub

#End Region

End Class

End Namespace
