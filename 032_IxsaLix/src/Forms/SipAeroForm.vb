Imports IxsaLix.WindowsAPI
Imports IxsaLix.Diagnostics
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

Namespace Forms

Public Class SipAeroForm
    Inherits SipSimpleForm

#Region "Private Variables"
    ''' <summary>
    ''' This event shadows the inherited Paint, so handlers attached to it run after the glass
    ''' margins and glow texts are drawn and can paint on top.
    ''' </summary>
    Public Event Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    ''' <summary>
    ''' Every item must be a TextGlowType; any other object makes the For Each in
    ''' DrawTextGlowFromList throw on the next paint.
    ''' </summary>
    Private meTextGlowList As New ArrayList
    Private clientAreaLeft As Integer
    Private clientAreaRight As Integer
    Private clientAreaTop As Integer
    Private clientAreaBottom As Integer
    Private meMoveByBody As Boolean = False
    Private meAeroEnabled As Boolean = False

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' Zero margins extend no glass, and DrawClientArea then fills empty rectangles.
        Me.New(0, 0, 0, 0)
    End Sub

    Public Sub New(ByVal inLeft As Integer, ByVal inRight As Integer, ByVal inTop As Integer, ByVal inBottom As Integer)
        MyBase.New()

        Init(inLeft, inRight, inTop, inBottom)
    End Sub

    Public Sub Init(ByVal inLeft As Integer, ByVal inRight As Integer, ByVal inTop As Integer, ByVal inBottom As Integer)
        clientAreaLeft = inLeft
        clientAreaRight = inRight
        clientAreaTop = inTop
        clientAreaBottom = inBottom

        If Not DesignMode Then
            meAeroEnabled = DWM.AeroPossible()
            SetClientArea()
        End If
    End Sub

#End Region

#Region " Public Properties "

    Public Property MoveByBody() As Boolean
        Get
            Return meMoveByBody
        End Get
        Set(ByVal value As Boolean)
            meMoveByBody = value
        End Set
    End Property

    Public ReadOnly Property TextGlowList() As ArrayList
        Get
            Return meTextGlowList
        End Get
    End Property

    Public ReadOnly Property AeroEnabled() As Boolean
        Get
            Return meAeroEnabled
        End Get
    End Property
#End Region

#Region " Private Methods "

#Region " Paint Methods "

    Private Sub Me_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If Not DesignMode AndAlso meAeroEnabled Then
            DrawClientArea(e.Graphics)
            DrawTextGlowFromList(e.Graphics)
        End If
        RaiseEvent Paint(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' The base handler runs first so m.Result already holds the default hit-test answer. Only
    ''' plain client hits are turned into caption hits, so borders and the real caption keep their
    ''' behaviour. Child controls do their own hit testing, so dragging works only on uncovered
    ''' parts of the form.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)

        If meMoveByBody And m.Msg = &H84 Then 'WM_NCHITTEST message
            If m.Result = CType(1, System.IntPtr) Then 'HTCLIENT (we are on the "normal client area")
                m.Result = CType(2, System.IntPtr) 'HTCAPTION (we pretend they are draging the caption bar)
            End If
        End If
    End Sub

#Region " ClientArea Methods "
    ''' <summary>
    ''' The frame margins belong to the window handle, so they are applied again whenever visibility
    ''' changes.
    ''' </summary>
    Private Sub Me_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not DesignMode Then
            SetClientArea()
        End If
    End Sub

    Private Sub SetClientArea()
        If meAeroEnabled Then
            Dim margins As New Structs.DWM_MARGINS(clientAreaLeft, clientAreaRight, clientAreaTop, clientAreaBottom)
            DWM.DwmExtendFrameIntoClientArea(Me.Handle, margins)
        End If
    End Sub

    Private Sub DrawClientArea(ByVal g As Graphics)
        ' Black is painted over the margins because the desktop compositor shows black pixels in
        ' an extended frame as glass. The rectangles follow the margins, e.g. width 284 with right
        ' margin 8 fills x 276..284.
        g.FillRectangle(Brushes.Black, New Rectangle(0, 0, clientAreaLeft, Me.ClientRectangle.Height))
        g.FillRectangle(Brushes.Black, New Rectangle(0, 0, Me.ClientRectangle.Width, clientAreaTop)) 'über dem Panel
        g.FillRectangle(Brushes.Black, New Rectangle(Me.ClientRectangle.Width - clientAreaRight, 0, clientAreaRight, Me.ClientRectangle.Height))
        g.FillRectangle(Brushes.Black, New Rectangle(0, Me.ClientRectangle.Height - clientAreaBottom, Me.ClientRectangle.Width, clientAreaBottom))
    End Sub
#End Region
#End Region

#Region " DrawText Methods "

    Public Class TextGlowType
        Public Sub New(ByVal inText As String, ByVal inLocation As Point)
            Me.New(inText, inLocation, Nothing)
        End Sub
        Public Sub New(ByVal inText As String, ByVal inLocation As Point, ByVal inFont As Font)
            Me.New(inText, inLocation, inFont, Color.Black)
        End Sub
        Public Sub New(ByVal inText As String, ByVal inLocation As Point, ByVal inFont As Font, ByVal inTextColor As Color)
            Text = inText
            Location = inLocation
            Font = inFont
            TextColor = inTextColor
        End Sub

        Public Text As String
        Public Location As Point
        Public Font As Font
        Public TextColor As Color
    End Class

    Private Sub DrawTextGlowFromList(ByVal g As Graphics)
        For Each t As TextGlowType In meTextGlowList
            Dim fnt As Font = t.Font
            ' A Nothing font falls back to the form's font at paint time, so it follows later
            ' changes to Me.Font.
            If fnt Is Nothing Then
                fnt = Me.Font
            End If
            DrawTextGlow(g, t.Text, fnt, t.TextColor, t.Location)
        Next t
    End Sub

    ''' <summary>
    ''' Draws a Text in a given Font and location with a glowing effect.
    ''' </summary>
    ''' <param name="g">the drawing surface</param>
    ''' <param name="inTxt">the text to draw</param>
    ''' <param name="textPos">the text location</param>
    ''' <remarks></remarks>
    Public Sub DrawTextGlow(ByVal g As Graphics, ByVal inTxt As String, ByVal textPos As Point)
        DrawTextGlow(g, inTxt, Me.Font, textPos)
    End Sub

    ''' <summary>
    ''' Draws a Text in a given Font and location with a black color and a glowing effect.
    ''' </summary>
    ''' <param name="g">the drawing surface</param>
    ''' <param name="inTxt">the text to draw</param>
    ''' <param name="inFnt">the Font to draw with</param>
    ''' <param name="textPos">the text location</param>
    ''' <remarks></remarks>
    Public Sub DrawTextGlow(ByVal g As Graphics, ByVal inTxt As String, ByVal inFnt As Font, ByVal textPos As Point)
        DrawTextGlow(g, inTxt, inFnt, Color.Black, textPos)
    End Sub

    ''' <summary>
    ''' Draws a Text in a given Font, Color and location with a glowing effect.
    ''' </summary>
    ''' <param name="g">the drawing surface</param>
    ''' <param name="inTxt">the text to draw</param>
    ''' <param name="inFnt">the Font to draw with</param>
    ''' <param name="txtClr">the Color</param>
    ''' <param name="textPos">the text location</param>
    ''' <remarks></remarks>
    Public Sub DrawTextGlow(ByVal g As Graphics, ByVal inTxt As String, ByVal inFnt As Font, ByVal txtClr As Color, ByVal textPos As Point)
        ' The measuring width is capped at font size times character count, e.g. 8.25pt and 10
        ' characters gives CInt(82.5) = 82.
        Dim textSize As SizeF = g.MeasureString(inTxt, inFnt, CInt(inFnt.Size * inTxt.Length))
        Dim bounds As New Rectangle(textPos.X, textPos.Y, CInt(textSize.Width), CInt(textSize.Height))
        DrawTextGlow(g, inTxt, inFnt, bounds, txtClr, 10, CType(-90089, TextFormatFlags))
    End Sub

    ''' <summary>
    ''' Draws a text in a given font, color and bounds
    ''' </summary>
    ''' <param name="g">the Graphics object to draw on</param>
    ''' <param name="inTxt">the text string</param>
    ''' <param name="inFnt">the font to draw the string with</param>
    ''' <param name="bounds">the bounds to draw the text</param>
    ''' <param name="txtClr">the color of the text</param>
    ''' <param name="glowSize">the "intensivity" of the glow-effect - 10 is a good value</param>
    ''' <remarks></remarks>
    Public Sub DrawTextGlow(ByVal g As Graphics, ByVal inTxt As String, ByVal inFnt As Font, ByVal bounds As Rectangle, ByVal txtClr As Color, Optional ByVal glowSize As Long = 10, Optional ByVal flags As TextFormatFlags = CType(-90089, TextFormatFlags))
        Dim oldBitmap As IntPtr = IntPtr.Zero
        Dim oldFont As IntPtr = IntPtr.Zero
        Dim MemhFont As IntPtr = IntPtr.Zero

        Dim g_hDC As IntPtr = g.GetHdc
        Dim m_dc As IntPtr = Gdi32.CreateCompatibleDC(g_hDC)

        Dim bmpInfo As New Structs.BITMAPINFO

        ' The memory bitmap is glowSize wider and taller than the text. For bounds (20,30,100,16)
        ' and glow 10 it is 110x26 at (0,0), and realRect copies it to (20,30)-(130,56). The glow
        ' therefore only has room to the right and below.
        Dim paintRect As New Structs.RECT(0, 0, CInt(bounds.Right - bounds.Left + glowSize), CInt(bounds.Bottom - bounds.Top + glowSize))
        Dim realRect As New Structs.RECT(bounds.Left, bounds.Top, CInt(bounds.Right + glowSize), CInt(bounds.Bottom + glowSize))

        ' ToHfont creates a GDI font that GDI+ does not track; it is released with DeleteObject
        ' below.
        MemhFont = inFnt.ToHfont

        Dim m_hBitmap As IntPtr = IntPtr.Zero

        Try
            ' The VisualStyleRenderer constructor throws when visual styles are unavailable; the
            ' Catch below then reports the error.
            Dim myVSR As New VisualStyleRenderer(VisualStyleElement.Window.Caption.Active)

            ' This value marks "no flags given" and is replaced by centered single-line text
            ' without prefix handling.
            If flags = CType(-90089, TextFormatFlags) Then
                'Set the default TextFlags
                flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix _
                Or TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter
            End If

            bmpInfo.bmiHeader.biSize = Marshal.SizeOf(bmpInfo.bmiHeader)
            bmpInfo.bmiHeader.biWidth = CInt(bounds.Width + glowSize)
            ' A negative height makes the DIB top-down, so row 0 is the top, matching paintRect's
            ' origin.
            bmpInfo.bmiHeader.biHeight = CInt(-bounds.Height - glowSize)
            bmpInfo.bmiHeader.biPlanes = 1
            bmpInfo.bmiHeader.biBitCount = 32
            m_hBitmap = Gdi32.CreateDIBSection(g_hDC, bmpInfo, CType(0, UInt32), 0, IntPtr.Zero, 0)

            ' oldBitmap receives the DC's original bitmap and oldFont its original font. They are
            ' restored in reverse order before DeleteDC, so the created font and bitmap are no
            ' longer selected when they are deleted.
            oldBitmap = Gdi32.SelectObject(m_dc, m_hBitmap)
            oldFont = Gdi32.SelectObject(m_dc, MemhFont)


            Dim uxFlags As New Structs.S_DTTOPTS()
            uxFlags.dwSize = Marshal.SizeOf(uxFlags)
            uxFlags.dwFlags = 1 Or 2048 Or 8192
            uxFlags.crText = ColorTranslator.ToWin32(txtClr)
            uxFlags.iGlowSize = CInt(glowSize)

            UxTheme.DrawThemeTextEx(myVSR.Handle, m_dc, 0, 0, inTxt, -1, CInt(flags), paintRect, uxFlags)

            Gdi32.BitBlt(g_hDC, realRect.Left, realRect.Top, realRect.Right - realRect.Left, realRect.Bottom - realRect.Top, m_dc, 0, 0, CType(13369376, System.UInt32))

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        Finally
            If oldFont <> IntPtr.Zero Then Gdi32.SelectObject(m_dc, oldFont)
            If oldBitmap <> IntPtr.Zero Then Gdi32.SelectObject(m_dc, oldBitmap)
            Gdi32.DeleteDC(m_dc)

            Gdi32.DeleteObject(MemhFont)
            If m_hBitmap <> IntPtr.Zero Then Gdi32.DeleteObject(m_hBitmap)

            ' While the HDC is held the Graphics object cannot be used for drawing.
            g.ReleaseHdc(g_hDC)
        End Try

    End Sub

#End Region

End Class
End Namespace
