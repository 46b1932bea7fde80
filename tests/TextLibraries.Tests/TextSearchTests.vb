Imports BELTETO.TextHighlighting

''' <summary>
''' 042 and 046: terms found in a text by the searchers of the fulltext viewer. Without the
''' SipQueryParser component, wildcard terms go through RegExpSearch.
''' </summary>
Public Class TextSearchTests

    Private Const Text As String = "A valve, two Valves and a safetyvalve-unit."

    Private Shared Function Hits(ByVal searcher As TextSearcher) As String()
        Dim found As New List(Of String)
        While searcher.Next()
            found.Add(searcher.FoundStart & ":" & Text.Substring(searcher.FoundStart, searcher.FoundLenght))
        End While
        Return found.ToArray()
    End Function

    <Fact>
    Public Sub WildcardAndRegularExpressionTermsAreFound()
        Dim wc As New TextWCSearcher()
        wc.InitText(Text)
        ' Whole words starting with "valve"; and "valve" at a word end, marked without the rest of
        ' the word.
        wc.Search({New Term("valve*", True), New Term("*valve", False)})
        Assert.Equal({"2:valve", "13:Valves", "2:valve", "32:valve"}, Hits(wc))

        Dim rx As New TextRegexSearcher()
        rx.InitText(Text)
        rx.Search({New Term("valves?\b", False)})
        Assert.Equal({"2:valve", "13:Valves", "32:valve"}, Hits(rx))
    End Sub

    <Fact>
    Public Sub EmptyTermsAndTermsWithoutMatchFindNothing()
        Dim wc As New TextWCSearcher()
        wc.InitText(Text)
        wc.Search({New Term("", True), New Term("*", True), New Term("pump*", True)})
        Assert.Equal(0, wc.HitCount)
        Assert.False(wc.Next())
    End Sub

End Class
