' Extends the search-highlighting formatter with a second, separately managed list of format
' delimiters that can sit alongside or replace the inherited ones. Added sections become
' delimiters through the inherited AddSection, and each change flags the text for reformatting.
' GetDelimiter merges both lists when asked, while GetConvertedRtf passes only the additional list
' to the RTF creator.
Imports BELTETO.TextFormatting

Public Class SearchFormattedTextWS
    Inherits SearchFormattedText

    Protected m_additionalDelims As New List(Of FormatSectionDelimiter)
    ''' <summary>
    ''' False by default, so GetDelimiter returns the additional and inherited delimiters together.
    ''' </summary>
    Protected m_useOnlyAdditionalFormats As Boolean = False

    Public Property UseOnlyAdditionalFormats() As Boolean
        Get
            Return m_useOnlyAdditionalFormats
        End Get
        Set(ByVal value As Boolean)
            m_useOnlyAdditionalFormats = value
        End Set
    End Property

    Public Sub AddAdditionalSection(section As FormatSection)
        AddSection(section, m_additionalDelims)
        SetNeedReformat(True)
    End Sub

    Public Sub AddAdditionalSection(start As Integer,
                                    lenght As Integer,
                                    bold As Boolean,
                                    Optional underlined As Boolean = False,
                                    Optional italic As Boolean = False,
                                    Optional strikeout As Boolean = False,
                                    Optional foreColor As String = "#000000",
                                    Optional backColor As String = "#FFFFFF"
                                    )
        Dim sec = New FormatSection()
        sec.Start = start
        sec.Lenght = lenght
        sec.Style.Bold = bold
        sec.Style.Underlined = underlined
        sec.Style.Italic = italic
        sec.Style.StrikeOut = strikeout
        sec.Style.ForeColor = New FormatColor(foreColor)
        sec.Style.BackColor = New FormatColor(backColor)
        ' Each section built by this overload gets the same fixed priority and is always visible.
        sec.Priority = -255
        sec.Visible = True
        AddAdditionalSection(sec)
    End Sub

    Public Sub AddAdditionalSections(sections As FormatSection())
        For Each sec In sections
            ' All sections are added first and the reformat flag is set once afterwards.
            AddSection(sec, m_additionalDelims)
        Next
        SetNeedReformat(True)
    End Sub

    Public Sub RemoveAllAdditionalFormats()
        ' Only the additional list is replaced; the inherited delimiters stay as they are.
        m_additionalDelims = New List(Of FormatSectionDelimiter)
        SetNeedReformat(True)
    End Sub

    Public Overrides Function GetDelimiter() As FormatSectionDelimiter()
        Dim delims As New List(Of FormatSectionDelimiter)
        delims.AddRange(m_additionalDelims)
        If Not m_useOnlyAdditionalFormats Then
            delims.AddRange(MyBase.GetDelimiter())
        End If
        ' The merged list is sorted with the delimiters' default comparison, so the result does
        ' not depend on which list an entry came from.
        delims.Sort()
        Return delims.ToArray()
    End Function

    Public Overrides Function GetConvertedRtf() As String
        Dim f As New RtfFormatCreator(Me)
        f.SetDelimiter(m_additionalDelims)
        Return f.GetFormat()
    End Function

End Class
