''' <summary>
''' Creates a RTF string of a formatted text.
''' </summary>
''' <remarks></remarks>
Public Class RtfFormatCreator

  ''' <summary>
  ''' The formatted text.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_formatText As FormattedText
  ''' <summary>
  ''' The string builder for RTF string creation.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_stringBuilder As System.Text.StringBuilder
  ''' <summary>
  ''' Current position within the text.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_appendedPos As Long
  ''' <summary>
  ''' Visible sections whose start has been passed but not their end, in start order. The strongest
  ''' of them is the current section.
  ''' </summary>
  Protected m_formatSections As List(Of FormatSection)
  ''' <summary>
  ''' Current format.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_currentformatSection As FormatSection
  ''' <summary>
  ''' Already used fonts.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_fontTbl As List(Of String)
  ''' <summary>
  ''' Already used colors.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_colorTbl As List(Of FormatColor)
  ''' <summary>
  ''' The default style.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_defaultStyle As FormatStyle
  ''' <summary>
  ''' The delimiters. If nothing, the delimiters of formatted text will be used.
  ''' </summary>
  ''' <remarks></remarks>
  Protected m_delimiter As List(Of FormatSectionDelimiter)

  ''' <summary>
  ''' Creates a new instance.
  ''' </summary>
  ''' <param name="formatText">The formatted text. The resulting rtf file will be created from this.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal formatText As FormattedText)
    m_formatText = formatText
    m_defaultStyle = New FormatStyle
  End Sub

  ''' <summary>
  ''' Gets or sets the default style.
  ''' </summary>
  ''' <value>The default style.</value>
  ''' <remarks></remarks>
  Public Property DefaultStyle() As FormatStyle
    Get
      Return m_defaultStyle
    End Get
    Set(ByVal value As FormatStyle)
      m_defaultStyle = value
    End Set
  End Property

  ''' <summary>
  ''' Sets a new delimiter array for the output rtf file.
  ''' </summary>
  ''' <param name="delimiter">The delimiters.</param>
  ''' <remarks></remarks>
  Public Sub SetDelimiter(ByVal delimiter As List(Of FormatSectionDelimiter))
    m_delimiter = delimiter
  End Sub

  ''' <summary>
  ''' Returns the RTF string.
  ''' </summary>
  ''' <returns>RTF string.</returns>
  ''' <remarks></remarks>
  Public Function GetFormat() As String
    DebugOut.Writeline(Me.GetType.ToString & " get Format")
    m_fontTbl = New List(Of String)
    m_colorTbl = New List(Of FormatColor)

    ' The default style's colours and font are registered first, so they take the lowest table
    ' indices before any section adds its own.
    AddStyleToHdr(m_defaultStyle)
    m_stringBuilder = New System.Text.StringBuilder

    ' The body is built first because GetChangeTag fills the font and colour tables while it runs.
    ' The header is then written from those tables and inserted in front, and the footer closes
    ' the group.
    AppendBody()
    InsertHeader()
    AppendFooter()

    Return m_stringBuilder.ToString
  End Function

  ''' <summary>
  ''' Adds the style to the RTF header.
  ''' </summary>
  ''' <param name="style">The style.</param>
  ''' <remarks></remarks>
  Protected Sub AddStyleToHdr(ByVal style As FormatStyle)
    GetColorIdx(style.ForeColor)
    GetColorIdx(style.BackColor)
    GetFontIdx(style.FontName)
  End Sub

  ''' <summary>
  ''' Inserts the header in the RTF string.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Sub InsertHeader()
    Dim header As String = "{\rtf1"
    header &= "{\fonttbl"
    Dim i As Integer = 0
    ' Fonts are numbered from \f0 in the order they were first requested.
    For Each font As String In m_fontTbl
      header &= "{\f" & i.ToString & "\fnil\fcharset0 " & font & ";}"
      i += 1
    Next
    header &= "}" & vbNewLine
    ' The leading ';' is an empty entry at index 0, the auto colour, so written colours start at
    ' index 1.
    header &= "{\colortbl ;"
    For Each color As FormatColor In m_colorTbl
      header &= "\red" & color.R.ToString & "\green" & color.G.ToString & "\blue" & color.B.ToString & ";"
    Next
    header &= "}" & vbNewLine

    ' The document defaults are set here, so the body only needs tags where a style differs from
    ' the default style.
    header &= "\viewkind4\uc1\pard\fs" & m_defaultStyle.Height.ToString & "\sl" & m_defaultStyle.LineSpace.ToString & " "

    m_stringBuilder.Insert(0, header, 1)
  End Sub

  ''' <summary>
  ''' Appends the body of the text.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Sub AppendBody()
    Dim delimiter As FormatSectionDelimiter()
    ' A list given by SetDelimiter is used as it is and must already be in ascending position
    ' order. The text's own list is sorted by GetDelimiter.
    If m_delimiter Is Nothing Then
      delimiter = m_formatText.GetDelimiter()
    Else
      delimiter = m_delimiter.ToArray
    End If

    m_appendedPos = 0

    m_formatSections = New List(Of FormatSection)

    Dim textLen As Integer = m_formatText.Text.Length
    For Each formatDelimiter As FormatSectionDelimiter In delimiter
      ' In sorted order every later delimiter is past the end as well, so the loop can stop here.
      If formatDelimiter.Position > textLen Then
        Exit For
      End If
      ' The text up to the delimiter is written before its tag, so the tag applies from that
      ' position on. A position behind m_appendedPos gives Substring a negative length, and
      ' Substring throws.
      m_stringBuilder.Append(ReplaceSpecialChars(m_formatText.Text.Substring(CInt(m_appendedPos), CInt(formatDelimiter.Position - m_appendedPos))))
      m_appendedPos = CLng(formatDelimiter.Position)

      ' A failing delimiter is reported and skipped, so the remaining text is still written.
      Try
        ProcessDelimiter(formatDelimiter)
      Catch ex As Exception
        IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
      End Try
    Next

    ' This is the rest after the last delimiter. It is empty when the last delimiter sits at the
    ' end of the text.
    m_stringBuilder.Append(ReplaceSpecialChars(m_formatText.Text.Substring(CInt(m_appendedPos))))
  End Sub

  ''' <summary>
  ''' Replaces the special characters.
  ''' </summary>
  ''' <param name="text">The text.</param>
  ''' <returns>The modified text.</returns>
  ''' <remarks></remarks>
  Protected Function ReplaceSpecialChars(ByVal text As String) As String
    ' Backslashes are doubled first, or the backslashes added by the later replacements would be
    ' doubled too.
    text = text.Replace("\", "\\")
    text = text.Replace(Chr(13), "\par ")
    ' A CR LF pair therefore gives one paragraph break. A bare LF becomes a space.
    text = text.Replace(Chr(10), " ")
    ' Unescaped braces would open or close RTF groups.
    text = text.Replace("{", "\{")
    text = text.Replace("}", "\}")

    ' UMLAUTE
    text = text.Replace("ä", "\'e4")
    text = text.Replace("ö", "\'f6")
    text = text.Replace("ü", "\'fc")
    text = text.Replace("Ä", "\'c4")
    text = text.Replace("Ö", "\'d6")
    text = text.Replace("Ü", "\'dc")
    text = text.Replace("ß", "\'df")
    text = text.Replace("§", "\'a7")

    ' Only the characters above are turned into \'hh escapes, with their Latin-1 codes. Any other
    ' non-ASCII character is returned unchanged.
    Return text
  End Function

  ''' <summary>
  ''' Appends the footer of the text.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Sub AppendFooter()
    ' This closes the last paragraph and the outer group opened by {\rtf1 in the header.
    m_stringBuilder.Append("\par" & "}")
  End Sub

  ''' <summary>
  ''' Processes one format delimiter.
  ''' </summary>
  ''' <param name="del">The delimiter.</param>
  ''' <remarks></remarks>
  Protected Sub ProcessDelimiter(ByVal del As FormatSectionDelimiter)
    If del.isStart Then
      FormatStart(del)
    Else
      FormatEnd(del)
    End If
  End Sub

  ''' <summary>
  ''' Formats the start tag.
  ''' </summary>
  ''' <param name="delimiter">The delimiter.</param>
  ''' <remarks></remarks>
  Protected Sub FormatStart(ByVal delimiter As FormatSectionDelimiter)
    Dim format As FormatSection = delimiter.Section
    ' Invisible sections are skipped at both start and end, so they never enter m_formatSections.
    If Not format.Visible Then
      Exit Sub
    End If
    ' A weaker section is still recorded, so it can take over when the stronger one ends.
    m_formatSections.Add(format)
    If m_currentformatSection Is Nothing Then
      m_currentformatSection = format
      m_stringBuilder.Append(GetStartTag(format.Style))
    ElseIf m_currentformatSection.Priority <= format.Priority Then
      m_stringBuilder.Append(GetChangeTag(format.Style, m_currentformatSection.Style))
      m_currentformatSection = format
    End If
  End Sub

  ''' <summary>
  ''' Formats the end tag.
  ''' </summary>
  ''' <param name="delimiter">The delimiter.</param>
  ''' <remarks></remarks>
  Protected Sub FormatEnd(ByVal delimiter As FormatSectionDelimiter)
    Dim format As FormatSection = delimiter.Section
    If Not format.Visible Then
      Exit Sub
    End If
    m_formatSections.Remove(format)
    ' Ending a section that is not the current one writes nothing.
    If m_currentformatSection.Equals(format) Then
      If m_formatSections.Count > 0 Then
        Dim best As FormatSection = GetBestSection()

        m_stringBuilder.Append(GetChangeTag(best.Style, m_currentformatSection.Style))
        m_currentformatSection = best
      Else
        ' The last active section has ended, so the text returns to the default style.
        m_stringBuilder.Append(GetEndTag(m_currentformatSection.Style))
        m_currentformatSection = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns the section with the best priority of all active sections.
  ''' </summary>
  ''' <returns>The best section.</returns>
  ''' <remarks></remarks>
  Protected Function GetBestSection() As FormatSection
    Dim prio As Integer = Integer.MinValue
    Dim currentSection As FormatSection = Nothing
    For Each section As FormatSection In m_formatSections
      ' Because of >=, the last of several equally strong sections wins, which is the one started
      ' most recently. The result is Nothing only for an empty list.
      If section.Priority >= prio Then
        currentSection = section
        prio = currentSection.Priority
      End If
    Next
    Return currentSection
  End Function

  ''' <summary>
  ''' Returns the start tag for a style.
  ''' </summary>
  ''' <param name="newStyle">The style.</param>
  ''' <returns>The start tag.</returns>
  ''' <remarks></remarks>
  Protected Function GetStartTag(ByVal newStyle As FormatStyle) As String
    Return GetChangeTag(newStyle, m_defaultStyle)
  End Function

  ''' <summary>
  ''' Returns the changetag for two styles.
  ''' </summary>
  ''' <param name="newStyle">The new style.</param>
  ''' <param name="oldStyle">The old style.</param>
  ''' <returns>The change tag.</returns>
  ''' <remarks></remarks>
  Protected Function GetChangeTag(ByVal newStyle As FormatStyle, ByVal oldStyle As FormatStyle) As String
    ' A missing style is treated as the default style.
    If newStyle Is Nothing Then
      newStyle = m_defaultStyle
    End If
    If oldStyle Is Nothing Then
      oldStyle = m_defaultStyle
    End If

    ' Control words are put in front of this space. It ends the last control word, so the
    ' following text is not read as part of it. Example: bold on and italic off gives "\i0\b ".
    Dim changeTag As String = " "
    If newStyle.Bold <> oldStyle.Bold Then
      If newStyle.Bold Then
        changeTag = "\b" & changeTag
      Else
        changeTag = "\b0" & changeTag
      End If
    End If
    If newStyle.Italic <> oldStyle.Italic Then
      If newStyle.Italic Then
        changeTag = "\i" & changeTag
      Else
        changeTag = "\i0" & changeTag
      End If
    End If
    If newStyle.Underlined <> oldStyle.Underlined Then
      If newStyle.Underlined Then
        changeTag = "\ul" & changeTag
      Else
        changeTag = "\ul0" & changeTag
      End If
    End If
    If newStyle.StrikeOut <> oldStyle.StrikeOut Then
      If newStyle.StrikeOut Then
        changeTag = "\strike" & changeTag
      Else
        changeTag = "\strike0" & changeTag
      End If
    End If

    If newStyle.FontName <> oldStyle.FontName Then
      changeTag = "\f" & GetFontIdx(newStyle.FontName).ToString & changeTag
    End If

    If newStyle.Height <> oldStyle.Height Then
      ' RTF reads \fs in half-points. Height is written unchanged.
      changeTag = "\fs" & newStyle.Height.ToString & changeTag
    End If

    If newStyle.LineSpace <> oldStyle.LineSpace Then
      ' RTF reads \sl in twips.
      changeTag = "\sl" & newStyle.LineSpace.ToString & changeTag
    End If

    If newStyle.BackColor.ColorNumber <> oldStyle.BackColor.ColorNumber Then
      ' Index 0 is the auto colour of the table. It is used for a white background here and for
      ' black text below, so these need no table entry.
      If newStyle.BackColor.isWhite Then
        changeTag = "\highlight0" & changeTag
      Else
        changeTag = "\highlight" & GetColorIdx(newStyle.BackColor).ToString & changeTag
      End If
    End If
    If newStyle.ForeColor.ColorNumber <> oldStyle.ForeColor.ColorNumber Then
      If newStyle.ForeColor.isBlack Then
        changeTag = "\cf0" & changeTag
      Else
        changeTag = "\cf" & GetColorIdx(newStyle.ForeColor).ToString & changeTag
      End If
    End If

    ' With no difference, an empty string is returned instead of a lone space, which would appear
    ' in the text.
    If changeTag = " " Then
      changeTag = ""
    End If

    Return changeTag
  End Function

  ''' <summary>
  ''' Returns the end tag for a style.
  ''' </summary>
  ''' <param name="oldStyle">The style.</param>
  ''' <returns>The end tag.</returns>
  ''' <remarks></remarks>
  Protected Function GetEndTag(ByVal oldStyle As FormatStyle) As String
    Return GetChangeTag(m_defaultStyle, oldStyle)
  End Function

  ''' <summary>
  ''' Returns the color index for a color.
  ''' </summary>
  ''' <param name="color">The color.</param>
  ''' <returns>The color index.</returns>
  ''' <remarks></remarks>
  Protected Function GetColorIdx(ByVal color As FormatColor) As Integer
    ' The index is 1-based, since entry 0 of the written table is the empty auto colour. A colour
    ' already present (IsEqual) keeps its index. A new one is appended and gets Count, e.g. 3 when
    ' two colours were listed.
    For i As Integer = 1 To m_colorTbl.Count
      Dim listedColor As FormatColor = m_colorTbl(i - 1)
      If color.IsEqual(listedColor) Then
        Return i
      End If
    Next
    m_colorTbl.Add(color)
    Return m_colorTbl.Count
  End Function

  ''' <summary>
  ''' Returns the font index for a font.
  ''' </summary>
  ''' <param name="font">The font.</param>
  ''' <returns>The font index.</returns>
  ''' <remarks></remarks>
  Protected Function GetFontIdx(ByVal font As String) As Long
    ' This is the 0-based position in m_fontTbl, as the header numbers the fonts from \f0, and an
    ' unknown font is appended. Example: with two fonts listed, a new font gets 2.
    Dim idx As Long = 0
    For Each listedFont As String In m_fontTbl
      If listedFont = font Then
        Return idx
      End If
      idx += 1
    Next
    m_fontTbl.Add(font)
    Return CLng(m_fontTbl.Count - 1)
  End Function
End Class
