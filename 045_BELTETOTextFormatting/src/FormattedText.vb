''' <summary>
''' Stores the text and their format sections.
''' </summary>
''' <remarks></remarks>
Public Class FormattedText
  ''' <summary>
  ''' The text.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_text As String

  ''' <summary>
  ''' The delimitors of all format sections.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_formatDelimiter As List(Of FormatSectionDelimiter)

  ''' <summary>
  ''' Creates a new empty instance.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    m_text = ""
    m_formatDelimiter = New List(Of FormatSectionDelimiter)
  End Sub

  ''' <summary>
  ''' Creates a new instance.
  ''' </summary>
  ''' <param name="text">The text.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal text As String)
    m_text = text
    m_formatDelimiter = New List(Of FormatSectionDelimiter)
  End Sub

  ''' <summary>
  ''' Gets or sets the text. NOTE: When using this, the format sections may get corrupt. So you should first set the text and then add the format sections to add or use the RemoveAllFormats method.
  ''' </summary>
  ''' <value>The text.</value>
  ''' <remarks></remarks>
  Public Overridable Property Text() As String
    Get
      Return m_text
    End Get
    Set(ByVal value As String)
      ' Existing delimiters are not adjusted to the new text.
      m_text = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a array of delimiters.
  ''' </summary>
  ''' <returns>Array of delimiters</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetDelimiter() As FormatSectionDelimiter()
    ' The stored list is sorted in place, so it stays sorted afterwards.
    m_formatDelimiter.Sort()
    Return m_formatDelimiter.ToArray
  End Function

  ''' <summary>
  ''' Adds a section.
  ''' </summary>
  ''' <param name="section">FormatSection</param>
  ''' <remarks></remarks>
  Public Sub AddSection(ByVal section As FormatSection)
    AddSection(section, m_formatDelimiter)
  End Sub

  ''' <summary>
  ''' Returns an array of all sections.
  ''' </summary>
  ''' <returns>Array of FormatSection</returns>
  ''' <remarks></remarks>
  Public Function GetSections() As FormatSection()
    Dim ls As List(Of FormatSection) = New List(Of FormatSection)
    For Each d As FormatSectionDelimiter In m_formatDelimiter
      If d.isStart Then
        ls.Add(d.Section)
      End If
    Next
    Return ls.ToArray()
  End Function

  ''' <summary>
  ''' Adds a default section of the whole text.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub AddDefaultSection()
    Dim sec As FormatSection

    sec = New FormatSection
    sec.Start = 0
    ' On empty text AddSection drops this section, as Start is not below the text length.
    sec.Lenght = m_text.Length
    Dim style As New FormatStyle
    style.BackColor = FormatColor.White
    style.ForeColor = FormatColor.Black
    sec.Style = style
    AddSection(sec)

  End Sub

  ''' <summary>
  ''' Adds a section.
  ''' </summary>
  ''' <param name="section">The section.</param>
  ''' <param name="list">The delimiters list a new section should be added to.</param>
  ''' <remarks></remarks>
  Protected Sub AddSection(ByVal section As FormatSection, ByVal list As List(Of FormatSectionDelimiter))
    ' Sections that are empty, reversed, start at or after the end of the text, or end past it are
    ' dropped without notice.
    If section.Start >= section.End Then
      Exit Sub
    End If
    If section.Start >= m_text.Length Then
      Exit Sub
    End If
    If section.End > m_text.Length Then
      Exit Sub
    End If
    Dim d As FormatSectionDelimiter

    d = New FormatSectionDelimiter
    d.isStart = True
    d.Section = section
    ' A negative Start makes CULng throw.
    d.Position = CULng(section.Start)
    ' Each section gets one start and one end delimiter. They are only sorted when GetDelimiter is
    ' called.
    list.Add(d)

    d = New FormatSectionDelimiter
    d.isStart = False
    d.Section = section
    d.Position = CULng(section.End)
    list.Add(d)
  End Sub

  ''' <summary>
  ''' Removes a section.
  ''' </summary>
  ''' <param name="section">The section.</param>
  ''' <remarks></remarks>
  Public Sub RemoveSection(ByVal section As FormatSection)
    ' Each loop removes only the first match, so the two loops together remove both delimiters of
    ' the section. Exit For is needed because the list changes while it is being enumerated.
    For Each d As FormatSectionDelimiter In m_formatDelimiter
      If d.Section.Equals(section) Then
        m_formatDelimiter.Remove(d)
        Exit For
      End If
    Next
    For Each d As FormatSectionDelimiter In m_formatDelimiter
      If d.Section.Equals(section) Then
        m_formatDelimiter.Remove(d)
        Exit For
      End If
    Next
  End Sub


  Public Sub writeDebug()
    For Each d As FormatSectionDelimiter In m_formatDelimiter
      If d.isStart Then
        ' This prints Lenght - 2 dashes, so Lenght 5 gives "S---E". For Lenght below 2 the loop
        ' does not run and gives "SE".
        DebugOut.Writeline(d.Position.ToString & " S" & getCharN(d.Section.Lenght - 2, "-") & "E")
      End If
    Next
  End Sub

  Private Function getCharN(ByVal x As Integer, ByVal c As String) As String
    Dim repeated As String = ""
    For i As Integer = 1 To x
      repeated &= c
    Next
    Return repeated
  End Function

  ''' <summary>
  ''' Removes all sections.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub RemoveAllFormats()
    m_formatDelimiter = New List(Of FormatSectionDelimiter)
  End Sub

  ''' <summary>
  ''' Returns the format of the text as Rich Text Format (RTF).
  ''' </summary>
  ''' <returns>Rich Text Format (RTF).</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetRtf() As String
    ' Each call uses a new creator with a fresh default FormatStyle.
    Dim creator As New RtfFormatCreator(Me)

    Return creator.GetFormat
  End Function

  ''' <summary>
  ''' Returns the converted rtf format of the text.
  ''' </summary>
  ''' <returns>Rich Text Format (RTF).</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetConvertedRtf() As String
    Dim creator As New RtfFormatCreator(Me)
    ' An empty list instead of Nothing makes the creator ignore all sections, so the whole text
    ' gets the default style.
    creator.SetDelimiter(New List(Of FormatSectionDelimiter))
    Return creator.GetFormat
  End Function

End Class
