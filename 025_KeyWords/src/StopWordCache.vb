''' <summary>
''' Builds a case-insensitive set of stop words. SetStopwords lower-cases each word and keeps only
''' the first Stopword per key. IsStopword must come after SetStopwords, because the dictionary is
''' Nothing until then.
''' </summary>
Public Class StopWordCache
    Protected m_swDict As SortedDictionary(Of String, Stopword)

    Public Sub SetStopwords(swLst As List(Of Stopword))
        m_swDict = New SortedDictionary(Of String, Stopword)

        For Each sw As Stopword In swLst
            Dim index As String = sw.StopWord.ToLower
            If m_swDict.ContainsKey(index) Then
                Continue For
            Else
                m_swDict.Add(index, sw)
            End If
        Next
    End Sub

    Public Function IsStopword(sw As String) As Boolean
        Return m_swDict.ContainsKey(sw.ToLower)
    End Function
End Class
