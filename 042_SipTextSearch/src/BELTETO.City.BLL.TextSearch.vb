''' <summary>
''' Defines a search expression and lets TextSearch choose between the external parser search and a
''' regular-expression fallback.
''' </summary>
Public Interface ISearchExpr
    ReadOnly Property Expression() As String
    ReadOnly Property CaseSensitive() As Boolean
    ReadOnly Property MarkWholeWord() As Boolean
End Interface

Public Class TextSearch
    Private mTryUseSipQParser As Boolean = True
    Public Property TryUseSipQParser() As Boolean
        Get
            Return mTryUseSipQParser
        End Get
        Set(ByVal value As Boolean)
            mTryUseSipQParser = value
        End Set
    End Property
    Public Function Search(ByVal inText As String, ByVal inExp() As ISearchExpr) As Match()
        ' The external parser is used only when it is reported installed and TryUseSipQParser is
        ' still True, its default. Otherwise RegExpSearch handles the search.
        If GlobMain.Glob.IsSipQParserInstalled And mTryUseSipQParser Then
            Return SipQParserSearch.Search(inText, inExp)
        Else
            Return RegExpSearch.Search(inText, inExp)
        End If
    End Function
End Class
