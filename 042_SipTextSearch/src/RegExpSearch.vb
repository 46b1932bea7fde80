Imports System.Text
Imports System.Text.RegularExpressions
Imports IxsaLix.Diagnostics

''' <summary>
''' Wildcard search without the SipQueryParser component. "*" stands for any letters or digits,
''' "?" for one; separators (as SipQParserSearch.DoReplace) between the words of a term match any
''' separators in the text. Terms match whole words: "valve" does not hit "valves", "valve*" does.
''' With MarkWholeWord the hit is the whole word(s), else a leading or trailing "*" may reach into
''' a word and only the written part is marked ("*valve*" marks "valve" in "safetyvalves").
''' Hits come grouped by expression, in the order given.
''' </summary>
Public Class RegExpSearch

    Public Shared Function Search(ByVal inText As String, ByVal inExp() As ISearchExpr) As Match()
        Dim lRet As New List(Of Match)
        If inText Is Nothing Or inExp Is Nothing Then Return lRet.ToArray

        For Each lExp As ISearchExpr In inExp
            Try
                Dim lPattern As String = CreatePattern(lExp)
                ' Empty terms (or a lone "*") would hit everywhere and are skipped.
                If lPattern Is Nothing Then Continue For
                Dim lOpt As RegexOptions = RegexOptions.None
                If Not lExp.CaseSensitive Then lOpt = RegexOptions.IgnoreCase
                For Each lM As System.Text.RegularExpressions.Match In Regex.Matches(inText, lPattern, lOpt)
                    lRet.Add(New Match(lExp, lM.Value, lM.Index, lM.Length))
                Next
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        Next
        Return lRet.ToArray
    End Function

    Private Shared Function CreatePattern(ByVal inExp As ISearchExpr) As String
        If inExp.Expression Is Nothing Then Return Nothing
        Dim lWords() As String = SipQParserSearch.DoReplace(inExp.Expression).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If lWords.Length = 0 Then Return Nothing
        Dim lLead As Boolean = lWords(0).StartsWith("*")
        Dim lTrail As Boolean = lWords(lWords.Length - 1).EndsWith("*")
        lWords(0) = lWords(0).TrimStart("*"c)
        lWords(lWords.Length - 1) = lWords(lWords.Length - 1).TrimEnd("*"c)

        Dim lCore As New StringBuilder
        For i As Integer = 0 To lWords.Length - 1
            If i > 0 Then lCore.Append("\W+")
            lCore.Append(Regex.Escape(lWords(i)).Replace("\*", "\w*").Replace("\?", "\w"))
        Next
        If lCore.ToString.Replace("\W+", "").Replace("\w*", "").Length = 0 Then Return Nothing

        If inExp.MarkWholeWord Then
            Return "(?<!\w)" & IIf(lLead, "\w*", "") & lCore.ToString & IIf(lTrail, "\w*", "") & "(?!\w)"
        Else
            Return IIf(lLead, "", "(?<!\w)") & lCore.ToString & IIf(lTrail, "", "(?!\w)")
        End If
    End Function
End Class
