' A synonym with its own format style, filled at construction as a copy of the parent group's
' style. The colors are rebuilt from their RGB parts as new FormatColor objects, so later edits to
' the group's colors do not reach this synonym.
Imports BELTETO.TextFormatting

Public Class SynonymOwnStyle
    Inherits Synonym

    Protected m_style As FormatStyle

    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        MyBase.New(parent, expression, isRegex)

        m_style = New FormatStyle()

        ' The parent and its Style must not be Nothing, since every style value is read from them.
        m_style.ForeColor = New FormatColor(parent.Style.ForeColor.R, parent.Style.ForeColor.G, parent.Style.ForeColor.B)
        m_style.BackColor = New FormatColor(parent.Style.BackColor.R, parent.Style.BackColor.G, parent.Style.BackColor.B)
        m_style.Height = parent.Style.Height
        m_style.Underlined = parent.Style.Underlined
        m_style.Italic = parent.Style.Italic
        m_style.StrikeOut = parent.Style.StrikeOut
        m_style.Bold = parent.Style.Bold
    End Sub

    Public Overrides Property Style() As TextFormatting.FormatStyle
        Get
            Return m_style
        End Get
        Set(ByVal Value As TextFormatting.FormatStyle)
            m_style = Value
        End Set
    End Property
End Class
