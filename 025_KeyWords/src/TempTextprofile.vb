' Word occurrences are gathered here under their stemmed form. Each WordAnonymous entry keeps the
' original spellings as versions, each with its own count, score and optional language. MergeWords
' folds each shorter key into every longer key that contains it. GetWords returns all entries in
' sorted key order, and Textprofile.AddWords consumes them.
Imports BELTETO.TextFormatting

Public Class TempTextprofile
    Protected m_dict As SortedDictionary(Of String, WordAnonymous) = New SortedDictionary(Of String, WordAnonymous)

    Public Sub New()
        m_dict = New SortedDictionary(Of String, WordAnonymous)
    End Sub

    ''' <summary>
    ''' The first original spelling seen for a stem seeds the entry. Every call then counts one
    ''' occurrence of orgWord with the given score.
    ''' </summary>
    Public Sub CountWord(ByVal stemmedWord As String, ByVal orgWord As String, ByVal score As Integer)
        If Not m_dict.ContainsKey(stemmedWord) Then
            m_dict.Add(stemmedWord, New WordAnonymous(orgWord))
        End If
        m_dict(stemmedWord).CountVersion(orgWord, 1, score)
    End Sub
    Public Sub CountWord(ByVal stemmedWord As String, ByVal orgWord As String, ByVal score As Integer, ByVal lng As String)
        If Not m_dict.ContainsKey(stemmedWord) Then
            m_dict.Add(stemmedWord, New WordAnonymous(orgWord))
        End If
        m_dict(stemmedWord).CountVersion(orgWord, 1, score, lng)
    End Sub

    Public Function GetWords() As List(Of Word)
        Dim swList As List(Of Word) = New List(Of Word)
        For Each kvp As KeyValuePair(Of String, WordAnonymous) In m_dict
            swList.Add(kvp.Value)
        Next
        Return swList
    End Function

    ''' <summary>
    ''' Every pair of keys is compared once, and keys of equal length are never merged. The shorter
    ''' entry stays in the dictionary, so it is still returned by GetWords and can feed several
    ''' longer keys. For example, with "run", "runn" and "running", "run" is added into both longer
    ''' keys.
    ''' </summary>
    Public Sub MergeWords()
        Dim keys As String() = m_dict.Keys.ToArray()
        For i As Integer = 0 To keys.Length - 1
            For j As Integer = i + 1 To keys.Length - 1
                If keys(i).Length > keys(j).Length Then
                    If keys(i).Contains(keys(j)) Then
                        MergeWords(m_dict(keys(i)), m_dict(keys(j)))
                    End If
                ElseIf keys(i).Length < keys(j).Length Then
                    If keys(j).Contains(keys(i)) Then
                        MergeWords(m_dict(keys(j)), m_dict(keys(i)))
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The big word takes the small word's totals plus fresh copies of its versions, so the two
    ''' entries never share WordVersion objects.
    ''' </summary>
    Protected Sub MergeWords(ByVal bigword As WordAnonymous, ByVal smallword As WordAnonymous)
        bigword.Count(smallword.WordCount, smallword.Score)
        For Each version As WordVersion In smallword.GetVersions()
            Dim copy As New WordVersion(version.Version)
            copy.AddCount(version.Count, version.Score)
            copy.Lng = version.Lng
            bigword.AddVersion(copy)
        Next
    End Sub

End Class
