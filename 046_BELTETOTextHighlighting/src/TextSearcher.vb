' Defines a cursor over search hits. The caller calls InitText, then Search with the expressions,
' then Next repeatedly, and after each True the start, length, end and expression describe one
' hit. The regex implementation collects all hits expression by expression, and the other
' delegates matching to SipTextSearch's TextSearch. CurrentHit counts the hits consumed so far,
' and HitCount gives the total from the last Search.
Imports IxsaLix.Diagnostics
Imports System.Text.RegularExpressions
Imports SipTextSearch

Public MustInherit Class TextSearcher

    Public MustOverride Function [Next]() As Boolean

    Public MustOverride Sub InitText(ByVal text As String)

    Public MustOverride Sub Search(ByVal expressions() As ISearchExpr)

    Public MustOverride ReadOnly Property CurExpr() As ISearchExpr

    Public MustOverride ReadOnly Property FoundStart() As Integer

    Public MustOverride ReadOnly Property FoundLenght() As Integer

    Public MustOverride ReadOnly Property FoundEnd() As Integer

    Public MustOverride ReadOnly Property HitCount() As Integer

    Public MustOverride ReadOnly Property CurrentHit() As Integer

End Class

Public Class TextRegexSearcher
    Inherits TextSearcher

    Protected m_text As String
    ''' <summary>
    ''' Filled by Search. Hits are grouped by expression in the order of the array, not sorted by
    ''' text position.
    ''' </summary>
    Private m_matches As List(Of Match)
    Protected m_current As Integer
    Protected m_foundPos As Integer
    Protected m_foundLenght As Integer
    Protected m_currentExpr As ISearchExpr

    Private Class Match
        Public expr As ISearchExpr
        Public start As Integer
        Public lenght As Integer
    End Class

    Public Overrides Sub InitText(ByVal text As String)
        m_text = text
    End Sub

    Public Overrides Sub Search(ByVal expressions() As ISearchExpr)
        m_matches = New List(Of Match)
        m_current = 0
        m_foundPos = 0
        m_foundLenght = 0
        m_currentExpr = Nothing
        Dim rgx As Regex
        Dim matchCol As MatchCollection
        Dim options As RegexOptions
        Dim regexMatch As System.Text.RegularExpressions.Match
        Dim newMatch As Match

        For Each expr As ISearchExpr In expressions
            options = RegexOptions.None

            If Not expr.CaseSensitive Then
                options = options Or RegexOptions.IgnoreCase
            End If

            ' Each expression's text is used as a regex pattern, so an invalid pattern throws
            ' here. IsValidRegex can test a pattern beforehand.
            rgx = New Regex(expr.Expression, options)
            matchCol = rgx.Matches(m_text)

            ' For example, with the text "a b a" and the expressions "a" then "b", the hits are
            ' (0,1,"a"), (4,1,"a") and (2,1,"b"), in that order.
            For Each regexMatch In matchCol
                newMatch = New Match()
                newMatch.expr = expr
                newMatch.start = regexMatch.Index
                newMatch.lenght = regexMatch.Length
                m_matches.Add(newMatch)
            Next
        Next

        m_current = 0
    End Sub

    Public Overrides Function [Next]() As Boolean
        If (m_matches.Count = 0) Then
            Return False
        End If

        ' m_current is the index of the next hit. After a True result it points one past the
        ' reported hit, so CurrentHit is the 1-based number of the current hit.
        If (m_current >= m_matches.Count) Then
            Return False
        End If

        Dim curMatch As Match

        curMatch = m_matches(m_current)
        m_foundPos = curMatch.start
        m_foundLenght = curMatch.lenght
        m_currentExpr = curMatch.expr
        m_current = m_current + 1

        Return True
    End Function

    Public Overrides ReadOnly Property CurExpr As ISearchExpr
        Get
            Return m_currentExpr
        End Get
    End Property

    Public Overrides ReadOnly Property FoundStart As Integer
        Get
            Return m_foundPos
        End Get
    End Property

    Public Overrides ReadOnly Property FoundLenght As Integer
        Get
            Return m_foundLenght
        End Get
    End Property

    Public Overrides ReadOnly Property FoundEnd As Integer
        Get
            ' The end is exclusive: start 4 with length 1 gives 5.
            Return m_foundPos + m_foundLenght
        End Get
    End Property

    Public Shared Function IsValidRegex(ByVal regexPattern As String, ByRef errMsg As String) As Boolean
        Dim rgx As Regex

        Try
            ' The Regex is built only to see whether construction throws, and the object is then
            ' dropped. On failure the error is reported and its message is returned through
            ' errMsg. errMsg is left untouched on success.
            rgx = New Regex(regexPattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
            Return True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            errMsg = ex.Message
            Return False
        End Try
    End Function

    Public Overrides ReadOnly Property CurrentHit As Integer
        Get
            Return m_current
        End Get
    End Property

    Public Overrides ReadOnly Property HitCount As Integer
        Get
            Return m_matches.Count
        End Get
    End Property
End Class

Public Class TextWCSearcher
    Inherits TextSearcher

    Protected m_text As String
    Protected m_currentMatchIdx As Integer
    Protected m_foundStart As Integer
    Protected m_foundLen As Integer
    Protected m_expr As ISearchExpr
    Protected m_TextSearch As TextSearch
    Protected m_matchList() As SipTextSearch.Match
    ''' <summary>
    ''' Shared by all instances, and copied into TextSearch at the start of each Search, so a change
    ''' takes effect on the next search.
    ''' </summary>
    Private Shared m_TryUseBeltetoQParser As Boolean = True

    Public Sub New()
        m_TextSearch = New TextSearch()
        ' An empty array lets Next return False and HitCount return 0 before any Search.
        ReDim m_matchList(-1)
        m_text = Nothing
    End Sub


    Public Overrides Sub InitText(ByVal text As String)
        m_text = text
    End Sub

    Public Shared Property TryUseBeltetoQParser() _
        As Boolean

        Get
            Return m_TryUseBeltetoQParser
        End Get

        Set(ByVal value As Boolean)
            m_TryUseBeltetoQParser = value
        End Set
    End Property


    Public Overrides Sub Search(ByVal expressions() As ISearchExpr)
        m_TextSearch.TryUseSipQParser = TryUseBeltetoQParser
        ' The text set by InitText is passed as is, so InitText must come before Search.
        m_matchList = m_TextSearch.Search(m_text, expressions)
        m_currentMatchIdx = 0
    End Sub

    Public Overrides Function [Next]() As Boolean
        If m_currentMatchIdx >= m_matchList.Length Then
            Return False
        End If
        ' If reading a hit throws, the error is reported and the index is advanced past that hit.
        ' Return Nothing converts to False, and the previous hit's values stay in place.
        Try
            With m_matchList(m_currentMatchIdx)
                m_foundStart = .Start
                m_foundLen = .Length
                m_expr = .Expression
            End With
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            m_currentMatchIdx += 1
            Return Nothing
        End Try
        m_currentMatchIdx += 1
        Return True
    End Function

    Public Overrides ReadOnly Property FoundStart() As Integer
        Get
            Return m_foundStart
        End Get
    End Property

    Public Overrides ReadOnly Property FoundLenght() As Integer
        Get
            Return m_foundLen
        End Get
    End Property

    Public Overrides ReadOnly Property FoundEnd() As Integer
        Get
            Return m_foundStart + m_foundLen
        End Get
    End Property

    Public Overrides ReadOnly Property CurExpr() As ISearchExpr
        Get
            Return m_expr
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentHit As Integer
        Get
            Return m_currentMatchIdx
        End Get
    End Property

    Public Overrides ReadOnly Property HitCount As Integer
        Get
            Return m_matchList.Length
        End Get
    End Property
End Class
