''' <summary>
''' A section of a text with its style.
''' </summary>
''' <remarks></remarks>
Public Class FormatSection
  Protected m_start As Integer
  Protected m_lenght As Integer
  Protected m_style As New FormatStyle
  ''' <summary>
  ''' Where sections overlap, the one with the higher priority is shown.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_priority As Integer
  Protected m_visible As Boolean = True

  Public Property Start() As Integer
    Get
      Return m_start
    End Get
    Set(ByVal value As Integer)
      m_start = value
    End Set
  End Property

  Public Property Lenght() As Integer
    Get
      Return m_lenght
    End Get
    Set(ByVal value As Integer)
      m_lenght = value
    End Set
  End Property

  ''' <summary>
  ''' The position after the last character of the section.
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly Property [End]() As Integer
    Get
      Return m_start + m_lenght
    End Get
  End Property

  Public Property Style() As FormatStyle
    Get
      Return m_style
    End Get
    Set(ByVal value As FormatStyle)
      m_style = value
    End Set
  End Property

  Public Property Priority() As Integer
    Get
      Return m_priority
    End Get
    Set(ByVal value As Integer)
      m_priority = value
    End Set
  End Property

  Public Property Visible() As Boolean
    Get
      Return m_visible
    End Get
    Set(ByVal value As Boolean)
      m_visible = value
    End Set
  End Property
End Class
