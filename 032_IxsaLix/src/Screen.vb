Imports System.Windows.Forms
Imports System.Drawing
Imports IxsaLix.WindowsAPI
Public Class Screen

#Region "Screen resolution"

  ''' <summary>
  ''' Returns the horizontal pixel resolution of the screen
  ''' </summary>
  Public Shared ReadOnly Property SCREEN_PIXEL_H() As Long
    Get
      ' Glob holds what TrySetResolutionSettings last stored, and this getter does not run that
      ' query, so it returns whatever Glob holds until SetResolutionSettings has run.
      Return Glob.SCREEN_PIXEL_H
    End Get
  End Property

  ''' <summary>
  ''' Returns the vertical pixel resoluton of the screen
  ''' </summary>
  Public Shared ReadOnly Property SCREEN_PIXEL_V() As Long
    Get
      Return Glob.SCREEN_PIXEL_V
    End Get
  End Property

  ''' <summary>
  ''' Returns the horizontal physical resolution of the screen
  ''' </summary>
  Public Shared ReadOnly Property SCREEN_MM_H() As Long
    Get
      Return Glob.SCREEN_MM_H
    End Get
  End Property

  ''' <summary>
  ''' Returns the vertical physical resolution of the screen
  ''' </summary>
  Public Shared ReadOnly Property SCREEN_MM_V() As Long
    Get
      Return Glob.SCREEN_MM_V
    End Get
  End Property

  Public Shared ReadOnly Property HMM_PER_INCH() As Long
    Get
      Return GlobalDeclarations.HMM_PER_INCH
    End Get
  End Property

  Public Shared ReadOnly Property TWIPS_PER_INCH() As Long
    Get
      Return GlobalDeclarations.TWIPS_PER_INCH
    End Get
  End Property

  Public Shared ReadOnly Property TWIPS_PER_PIXEL_H() As Long
    Get
      ' Unlike the plain getters, this one makes sure the resolution query has run first, so on
      ' repeated failure it can block for about five seconds.
      SetResolutionSettings()
      Return Glob.TWIPS_PER_PIXEL_H
    End Get
  End Property

  Public Shared ReadOnly Property TWIPS_PER_PIXEL_V() As Long
    Get
      SetResolutionSettings()
      Return Glob.TWIPS_PER_PIXEL_V
    End Get
  End Property

  Public Shared ReadOnly Property PIXEL_PER_INCH_H() As Long
    Get
      Return Glob.PIXEL_PER_INCH_H
    End Get
  End Property

  Public Shared ReadOnly Property PIXEL_PER_INCH_V() As Long
    Get
      Return Glob.PIXEL_PER_INCH_V
    End Get
  End Property

  ''' <summary>
  ''' Makes one attempt and, while it fails, up to ten more 500 ms apart: eleven tries and about
  ''' five seconds of sleeping before returning False. A success is cached, so later calls return
  ''' True at once unless force is set.
  ''' </summary>
  Public Shared Function SetResolutionSettings(Optional ByVal force As Boolean = False) As Boolean
    Dim tryCounter As Integer = 0
    Dim res As Boolean = TrySetResolutionSettings(force)
    ' 10 tryes before giving up
    Do While res = False
      System.Threading.Thread.Sleep(500)
      tryCounter += 1
      res = TrySetResolutionSettings(force)
      If tryCounter = 10 Then Exit Do
    Loop
    Return res
  End Function

  ''' <summary>
  ''' Queries the desktop device context and stores its metrics in Glob. The ResolutionSettingsSet
  ''' flag caches a success, so the query runs again only after a failure or when force clears the
  ''' flag.
  ''' </summary>
  Private Shared Function TrySetResolutionSettings(Optional ByVal force As Boolean = False) As Boolean
    Dim success As Boolean = False
    If force Then
      Glob.ResolutionSettingsSet = False
    End If
    If Glob.ResolutionSettingsSet = False Then
      Try
        Dim DC As IntPtr = Gdi32.GetDC(0)
        ' A zero handle means no device context was obtained, so success stays False, the flag is
        ' cleared and the next call retries.
        If DC.ToInt32() > 0 Then
          Glob.PIXEL_PER_INCH_H = Gdi32.GetDeviceCaps(DC, 88)
          Glob.PIXEL_PER_INCH_V = Gdi32.GetDeviceCaps(DC, 90)
          Glob.TWIPS_PER_PIXEL_H = Glob.PIXEL_PER_INCH_H / GlobalDeclarations.TWIPS_PER_INCH
          Glob.TWIPS_PER_PIXEL_V = Glob.PIXEL_PER_INCH_V / GlobalDeclarations.TWIPS_PER_INCH
          Glob.SCREEN_MM_H = Gdi32.GetDeviceCaps(DC, 4)
          Glob.SCREEN_MM_V = Gdi32.GetDeviceCaps(DC, 6)
          Glob.SCREEN_PIXEL_H = Gdi32.GetDeviceCaps(DC, 8)
          Glob.SCREEN_PIXEL_V = Gdi32.GetDeviceCaps(DC, 10)
          ' Success depends only on a positive horizontal pixels-per-inch value, and the other
          ' fields are stored either way.
          success = (Glob.PIXEL_PER_INCH_H > 0)
        End If
        Glob.ResolutionSettingsSet = success
      Catch ex As Exception
        ' The exception is reported and becomes a False result, which makes SetResolutionSettings
        ' try again.
        Diagnostics.ErrorReporting.ReportError(ex)
        success = False
      End Try
    Else
      success = True
    End If
    Return success
  End Function

#End Region

#Region "Screen size"
  ''' <summary>
  ''' Gives the rightmost edge (Left plus Width) over all screens, starting from zero. Two 1920-wide
  ''' monitors side by side, the second at Left 1920, give 3840.
  ''' </summary>
  Public Shared ReadOnly Property Width() As Integer
    Get
      Dim maxWidth As Integer = 0
      Dim screenWidth As Integer
      For Each scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        screenWidth = scr.Bounds.Width + scr.Bounds.Left
        If screenWidth > maxWidth Then
          maxWidth = screenWidth
        End If
      Next
      Return maxWidth
    End Get
  End Property

  ''' <summary>
  ''' Same scheme vertically: the largest Top plus Height over all screens, never below zero.
  ''' </summary>
  Public Shared ReadOnly Property Height() As Integer
    Get
      Dim maxHeight As Integer = 0
      Dim screenHeight As Integer
      For Each scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        screenHeight = scr.Bounds.Height + scr.Bounds.Top
        If screenHeight > maxHeight Then
          maxHeight = screenHeight
        End If
      Next
      Return maxHeight
    End Get
  End Property

  ''' <summary>
  ''' Both edges count as inside, so a point on a shared edge matches two screens and the later one
  ''' in AllScreens wins. With screens at Left 0 and 1920, both 1920 wide, X 1920 picks the second.
  ''' With no match it returns an empty rectangle at the origin.
  ''' </summary>
  Public Shared ReadOnly Property ActiveMonitor() As Monitor
    Get
      Dim mousePos As Point = Cursor.Position
      Dim myRect As New Rectangle(0, 0, 0, 0)
      Dim retMon As New Monitor(myRect)
      For Each scr As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
        If mousePos.X >= scr.Bounds.Left And mousePos.X <= scr.Bounds.Left + scr.Bounds.Width And _
            mousePos.Y >= scr.Bounds.Top And mousePos.Y <= scr.Bounds.Top + scr.Bounds.Height Then
          retMon = New Monitor(scr.Bounds)
        End If
      Next
      Return retMon
    End Get
  End Property

  ''' <summary>
  ''' Copy of one screen's bounds, read-only after creation.
  ''' </summary>
  Public Class Monitor
    Private meRect As Rectangle

    Public Sub New(ByVal inRect As Rectangle)
      meRect = inRect
    End Sub

    Public ReadOnly Property Width() As Integer
      Get
        Return meRect.Width
      End Get
    End Property

    Public ReadOnly Property Height() As Integer
      Get
        Return meRect.Height
      End Get
    End Property
    Public ReadOnly Property Left() As Integer
      Get
        Return meRect.Left
      End Get
    End Property
    Public ReadOnly Property Top() As Integer
      Get
        Return meRect.Top
      End Get
    End Property
  End Class
#End Region


End Class
