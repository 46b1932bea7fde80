''' <summary>
''' The style of a format section.
''' </summary>
''' <remarks>The default is Verdana 9 pt, black on white.</remarks>
Public Class FormatStyle
  Protected m_bold As Boolean
  Protected m_italic As Boolean
  Protected m_underlined As Boolean
  Protected m_strikeOut As Boolean
  Protected m_fontName As String = "Verdana"
  ''' <summary>
  ''' The font height in half-points, as RTF's \fs.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_height As Integer = 18
  ''' <summary>
  ''' The line space in twips, as RTF's \sl. 0 is single line space.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_lineSpace As Integer = 0
  Protected m_foreColor As FormatColor = FormatColor.Black
  Protected m_backColor As FormatColor = FormatColor.White

  Public Property Bold() As Boolean
    Get
      Return m_bold
    End Get
    Set(ByVal value As Boolean)
      m_bold = value
    End Set
  End Property

  Public Property Italic() As Boolean
    Get
      Return m_italic
    End Get
    Set(ByVal value As Boolean)
      m_italic = value
    End Set
  End Property

  Public Property Underlined() As Boolean
    Get
      Return m_underlined
    End Get
    Set(ByVal value As Boolean)
      m_underlined = value
    End Set
  End Property

  Public Property StrikeOut() As Boolean
    Get
      Return m_strikeOut
    End Get
    Set(ByVal value As Boolean)
      m_strikeOut = value
    End Set
  End Property

  Public Property FontName() As String
    Get
      Return m_fontName
    End Get
    Set(ByVal value As String)
      m_fontName = value
    End Set
  End Property

  Public Property Height() As Integer
    Get
      Return m_height
    End Get
    Set(ByVal value As Integer)
      m_height = value
    End Set
  End Property

  Public Property LineSpace() As Integer
    Get
      Return m_lineSpace
    End Get
    Set(ByVal value As Integer)
      m_lineSpace = value
    End Set
  End Property

  Public Property ForeColor() As FormatColor
    Get
      Return m_foreColor
    End Get
    Set(ByVal value As FormatColor)
      m_foreColor = value
    End Set
  End Property

  Public Property BackColor() As FormatColor
    Get
      Return m_backColor
    End Get
    Set(ByVal value As FormatColor)
      m_backColor = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a font of the family and size of the given font with the attributes of this style.
  ''' </summary>
  ''' <param name="baseFont">The font to start from.</param>
  ''' <remarks></remarks>
  Public Function GetWindowsFont(ByVal baseFont As System.Drawing.Font) As System.Drawing.Font
    Dim fs As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
    If m_bold Then fs = fs Or System.Drawing.FontStyle.Bold
    If m_italic Then fs = fs Or System.Drawing.FontStyle.Italic
    If m_underlined Then fs = fs Or System.Drawing.FontStyle.Underline
    If m_strikeOut Then fs = fs Or System.Drawing.FontStyle.Strikeout
    Return New System.Drawing.Font(baseFont, fs)
  End Function
End Class
