Imports BELTETO.TextFormatting

''' <summary>
''' A RichTextBox that shows a FormattedText as RTF. With HighlightingEnabled the text's format
''' sections (for a SearchFormattedText the hits of the schema) are shown, else only what
''' GetConvertedRtf keeps. While TextFormattingEnabled is off the box shows what is set from
''' outside; either way SomethingChanged tells that the default schema changed, so the owner can
''' show its text anew.
''' </summary>
Public Class ShRtfBox
    Inherits RichTextBox

    Protected m_formattedText As FormattedText
    Protected m_textFormattingEnabled As Boolean = True
    Protected m_highlightingEnabled As Boolean = True
    Protected WithEvents m_schema As Schema = Schema.Default

    Public Event TextFormatted()
    Public Event HighlightingEnabledChanged()
    Public Event SomethingChanged()

    Public Property FormattedText() As FormattedText
        Get
            Return m_formattedText
        End Get
        Set(ByVal value As FormattedText)
            m_formattedText = value
            RefreshText()
        End Set
    End Property

    Public Property TextFormattingEnabled() As Boolean
        Get
            Return m_textFormattingEnabled
        End Get
        Set(ByVal value As Boolean)
            m_textFormattingEnabled = value
            RefreshText()
        End Set
    End Property

    Public Property HighlightingEnabled() As Boolean
        Get
            Return m_highlightingEnabled
        End Get
        Set(ByVal value As Boolean)
            If value = m_highlightingEnabled Then
                Return
            End If
            m_highlightingEnabled = value
            RefreshText()
            RaiseEvent HighlightingEnabledChanged()
        End Set
    End Property

    ''' <summary>
    ''' Shows the formatted text as RTF, if there is one and formatting is on.
    ''' </summary>
    Public Sub RefreshText()
        If SetFormattedRtf() Then
            RaiseEvent TextFormatted()
        End If
    End Sub

    Private Function SetFormattedRtf() As Boolean
        If m_formattedText Is Nothing OrElse Not m_textFormattingEnabled Then
            Return False
        End If
        If m_highlightingEnabled Then
            Rtf = m_formattedText.GetRtf()
        Else
            Rtf = m_formattedText.GetConvertedRtf()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scrolls the character at idx into view and puts the caret there.
    ''' </summary>
    Public Sub ScrollToCharIdx(ByVal idx As Integer)
        [Select](Math.Min(idx, TextLength), 0)
        ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Shows the highlighting dialog of the default schema.
    ''' </summary>
    Public Sub EditSchema()
        Schema.Default.ShowDialog(False, FindForm())
    End Sub

    Private Sub m_schema_Changed() Handles m_schema.SynonymAdded, m_schema.SynonymRemoved, m_schema.SynonymExpressionChanged, m_schema.SynonymGroupAdded, m_schema.SynonymGroupRemoved, m_schema.SynonymGroupStyleChanged
        Dim sft As SearchFormattedText = TryCast(m_formattedText, SearchFormattedText)
        If sft IsNot Nothing Then
            sft.NeedResearch = True
        End If
        RefreshText()
        RaiseEvent SomethingChanged()
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' Mono shows RTF that was set before the box had its window without the formats, so it is
        ' set again.
        BeginInvoke(New MethodInvoker(AddressOf SetFormattedRtf))
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The default schema lives on, so its events must not reach a disposed box.
        m_schema = Nothing
        MyBase.Dispose(disposing)
    End Sub
End Class
