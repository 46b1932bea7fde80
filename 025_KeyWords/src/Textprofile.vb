''' <summary>
''' A list of Word entries can be filled from a TempTextprofile or one word at a time. It can look
''' up the word owning a given spelling, and it returns the words ranked by WordSorter.
''' </summary>
Public Class Textprofile
    Protected m_list As List(Of Word)

    Public Sub New()
        m_list = New List(Of Word)
    End Sub


    Public Sub AddWords(ByVal tempProfile As TempTextprofile)
        For Each wrd As Word In tempProfile.GetWords()
            m_list.Add(wrd)
        Next
    End Sub

    Public Sub AddWord(ByVal w As Word)
        m_list.Add(w)
    End Sub
    Public Sub RemoveWord(ByVal w As Word)
        m_list.Remove(w)
    End Sub

    ''' <summary>
    ''' This is a linear search over every version of every word, returning the first word with an
    ''' equal version string. It returns Nothing when none matches.
    ''' </summary>
    Public Function GetWordByVersion(ByVal word As String) As Word
        For Each w As Word In m_list
            Dim versions As WordVersion() = w.GetVersions()
            For Each version As WordVersion In versions
                If (version.Version = word) Then
                    Return w
                End If
            Next
        Next
        Return Nothing
    End Function


    Public Sub PrintTop(ByVal count As Integer)
        Dim cnt As Integer = 0
        For Each w As Word In m_list
            cnt += 1
            If cnt = count Then Return
        Next
    End Sub

    ''' <summary>
    ''' The stored list itself is sorted by WordSorter. A count of -1, or any count that is zero,
    ''' negative or larger than the list, returns every word, because cnt never equals it.
    ''' </summary>
    Public Function GetTop(Optional ByVal count As Integer = -1) As Word()
        Dim cnt As Integer = 0
        Dim swList As List(Of Word) = New List(Of Word)
        m_list.Sort(New WordSorter())
        For Each w As Word In m_list
            swList.Add(w)
            cnt += 1
            If cnt = count Then Exit For
        Next
        Return swList.ToArray()
    End Function
End Class
