' Shared defaults for new synonym groups and synonyms: colors and whether to randomize them, font
' flags and size, priority and whole-word marking. BackColor has no initializer, so it stays
' Nothing until it is assigned.
Imports BELTETO.TextFormatting

Public Class SynonymGroupTemplate
    Public Shared RandomForeColor As Boolean = False
    Public Shared ForeColor As FormatColor = New FormatColor(0, 0, 0)
    Public Shared RandomBackColor As Boolean = True
    Public Shared BackColor As FormatColor
    Public Shared Bold As Boolean = True
    Public Shared Italic As Boolean = False
    Public Shared Underlined As Boolean = False
    Public Shared Strikeout As Boolean = False
    Public Shared FontSize As Integer = 24
End Class

Public Class SynonymTemplate
    Public Shared Priority As Integer = 15
    Public Shared MarkWholeWord As Boolean = True
End Class
