''' <summary>
''' A RGB color of a format style.
''' </summary>
''' <remarks></remarks>
Public Class FormatColor
  Protected m_r As Integer
  Protected m_g As Integer
  Protected m_b As Integer

  ''' <summary>
  ''' Creates a new black color.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Creates a new color.
  ''' </summary>
  ''' <param name="r">Red (0-255).</param>
  ''' <param name="g">Green (0-255).</param>
  ''' <param name="b">Blue (0-255).</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
    m_r = r
    m_g = g
    m_b = b
  End Sub

  ''' <summary>
  ''' Creates a new color from a color code.
  ''' </summary>
  ''' <param name="colorCode">The color code, e.g. "#FF0000".</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal colorCode As String)
    Me.ColorCode = colorCode
  End Sub

  ''' <summary>
  ''' Returns a new white color.
  ''' </summary>
  ''' <remarks>Each call gives a new instance, so changing it leaves other styles unchanged.</remarks>
  Public Shared ReadOnly Property White() As FormatColor
    Get
      Return New FormatColor(255, 255, 255)
    End Get
  End Property

  ''' <summary>
  ''' Returns a new black color.
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property Black() As FormatColor
    Get
      Return New FormatColor(0, 0, 0)
    End Get
  End Property

  Public Property R() As Integer
    Get
      Return m_r
    End Get
    Set(ByVal value As Integer)
      m_r = value
    End Set
  End Property

  Public Property G() As Integer
    Get
      Return m_g
    End Get
    Set(ByVal value As Integer)
      m_g = value
    End Set
  End Property

  Public Property B() As Integer
    Get
      Return m_b
    End Get
    Set(ByVal value As Integer)
      m_b = value
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the color as Visual Basic color number (red + green * 256 + blue * 65536).
  ''' </summary>
  ''' <remarks></remarks>
  Public Property ColorNumber() As Long
    Get
      Return CLng(m_r) + CLng(m_g) * 256 + CLng(m_b) * 65536
    End Get
    Set(ByVal value As Long)
      m_r = CInt(value And &HFF)
      m_g = CInt((value >> 8) And &HFF)
      m_b = CInt((value >> 16) And &HFF)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the color code "#RRGGBB". Setting a code that is no such code throws.
  ''' </summary>
  ''' <remarks></remarks>
  Public Property ColorCode() As String
    Get
      Return "#" & m_r.ToString("X2") & m_g.ToString("X2") & m_b.ToString("X2")
    End Get
    Set(ByVal value As String)
      Dim code As String = value.Trim.TrimStart("#"c)
      If code.Length <> 6 Then
        Throw New FormatException("Invalid color code: " & value)
      End If
      Dim n As Integer = Integer.Parse(code, Globalization.NumberStyles.HexNumber)
      m_r = (n >> 16) And &HFF
      m_g = (n >> 8) And &HFF
      m_b = n And &HFF
    End Set
  End Property

  ''' <summary>
  ''' Returns the color as System.Drawing.Color.
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property WindowsColor() As System.Drawing.Color
    Get
      Return System.Drawing.Color.FromArgb(m_r, m_g, m_b)
    End Get
  End Property

  Public ReadOnly Property isWhite() As Boolean
    Get
      Return m_r = 255 And m_g = 255 And m_b = 255
    End Get
  End Property

  Public ReadOnly Property isBlack() As Boolean
    Get
      Return m_r = 0 And m_g = 0 And m_b = 0
    End Get
  End Property

  ''' <summary>
  ''' Returns true if both colors have the same RGB values.
  ''' </summary>
  ''' <remarks></remarks>
  Public Function IsEqual(ByVal color As FormatColor) As Boolean
    If color Is Nothing Then
      Return False
    End If
    Return m_r = color.R And m_g = color.G And m_b = color.B
  End Function

  ''' <summary>
  ''' Returns the color as 0xRRGGBB.
  ''' </summary>
  ''' <remarks></remarks>
  Public Function ToInt32() As Integer
    Return (m_r << 16) Or (m_g << 8) Or m_b
  End Function

  ''' <summary>
  ''' Shows the color dialog. On OK the picked color is taken.
  ''' </summary>
  ''' <remarks></remarks>
  Public Function ShowDialog() As System.Windows.Forms.DialogResult
    Using dlg As New System.Windows.Forms.ColorDialog
      dlg.Color = WindowsColor
      Dim res As System.Windows.Forms.DialogResult = dlg.ShowDialog()
      If res = System.Windows.Forms.DialogResult.OK Then
        m_r = dlg.Color.R
        m_g = dlg.Color.G
        m_b = dlg.Color.B
      End If
      Return res
    End Using
  End Function

  Public Overrides Function ToString() As String
    Return ColorCode
  End Function
End Class
