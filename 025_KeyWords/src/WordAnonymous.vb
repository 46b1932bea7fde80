' Keeps a free-standing word with running totals of occurrences and score, plus a list of its
' spelling versions, each with its own totals. CountVersion is the usual way to record a hit. It
' adds to the word's totals, then either bumps the version whose text matches ignoring case or
' creates a new one and passes it to AddVersion. AddVersion keeps the list sorted by falling
' count. The comparer classes below order any list of Word objects by count, by name or by score,
' each in two directions.
Imports System.Collections.Generic
Imports BELTETO.TextFormatting

Public Class WordAnonymous
    Inherits Word

    ''' <summary>
    ''' Count and score start at zero and the version list starts empty; the given word is not
    ''' itself added as a version.
    ''' </summary>
    Public Sub New(ByVal origWord As String)
        m_word = origWord
        m_versions = New List(Of WordVersion)
    End Sub

    Protected m_word As String
    Public Overrides Property Word() As String
        Get
            Return m_word
        End Get
        Set(ByVal value As String)
            m_word = value
        End Set
    End Property

    Protected m_count As Integer
    Public Overrides Property WordCount() As Integer
        Get
            Return m_count
        End Get
        Set(ByVal value As Integer)
            m_count = value
        End Set
    End Property
    Protected m_score As Integer
    Public Overrides Property Score() As Integer
        Get
            Return m_score
        End Get
        Set(ByVal value As Integer)
            m_score = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, so an anonymous word carries no formatting style.
    ''' </summary>
    Public Overrides Function GetStyle() As BELTETO.TextFormatting.FormatStyle
        Return Nothing
    End Function

    Protected m_versions As List(Of WordVersion)

    ''' <summary>
    ''' Versions are matched by comparing lowercased text, so "Foo" and "foo" share one entry. On a
    ''' match the incoming object's count and score are folded into the existing entry and the
    ''' incoming object is dropped. Only a newly added entry triggers a re-sort.
    ''' </summary>
    Public Sub AddVersion(ByVal version As WordVersion)
        Dim vers As String = version.Version.ToLower
        For Each ver As WordVersion In m_versions
            If ver.Version.ToLower = vers Then
                WordAnonymous.MergeVersions(ver, version)
                Exit Sub
            End If
        Next
        m_versions.Add(version)
        ' List.Sort is not stable, so versions with equal counts may swap places on every insert.
        m_versions.Sort(New WordVersionSorter)
    End Sub

    ''' <summary>
    ''' Adds version2's count and score onto version1 and leaves version2 unchanged.
    ''' </summary>
    Public Shared Sub MergeVersions(ByVal version1 As WordVersion, ByVal version2 As WordVersion)
        version1.AddCount(version2.Count, version2.Score)
    End Sub

    ''' <summary>
    ''' The word's totals are raised before the version lookup, so they grow whether the version is
    ''' new or already present. For example, with "Foo" already at count 2, CountVersion("foo", 3,
    ''' 5) adds 3 and 5 to the word's totals and lifts "Foo" to count 5, keeping the stored spelling
    ''' "Foo".
    ''' </summary>
    Public Sub CountVersion(ByVal version As String, ByVal count As Integer, ByVal score As Integer)
        m_count += count
        m_score += score
        For Each ver As WordVersion In m_versions
            If ver.Version.ToLower = version.ToLower Then
                ver.AddCount(count, score)
                Exit Sub
            End If
        Next

        ' AddVersion repeats the lowercase search, which finds nothing here, then adds the entry
        ' and sorts the list.
        Dim wordVer As New WordVersion(version)
        wordVer.AddCount(count, score)
        AddVersion(wordVer)
    End Sub
    ''' <summary>
    ''' Same as the overload above, but it also tracks Lng per version. A repeat arriving with a
    ''' different lng clears the entry's Lng to "", so for example "de" followed by "en" leaves "".
    ''' Once cleared it stays empty for any later non-empty lng.
    ''' </summary>
    Public Sub CountVersion(ByVal version As String, ByVal count As Integer, ByVal score As Integer, ByVal lng As String)
        m_count += count
        m_score += score
        For Each ver As WordVersion In m_versions
            If ver.Version.ToLower = version.ToLower Then
                ' Visual Basic string comparison treats Nothing as "", so an entry created without
                ' a Lng is only cleared when a non-empty lng arrives.
                If ver.Lng <> lng Then
                    ver.Lng = ""
                End If
                ver.AddCount(count, score)
                Exit Sub
            End If
        Next

        Dim wordVer As New WordVersion(version)
        wordVer.AddCount(count, score)
        wordVer.Lng = lng
        AddVersion(wordVer)
    End Sub

    ''' <summary>
    ''' ToArray copies the list, so reordering the returned array leaves the word untouched, but the
    ''' WordVersion objects are shared with it.
    ''' </summary>
    Public Overrides Function GetVersions() As WordVersion()
        Return m_versions.ToArray
    End Function

    ''' <summary>
    ''' Raises the totals without touching any version, so the word's count can end up above the sum
    ''' of its versions' counts.
    ''' </summary>
    Public Sub Count(ByVal count As Integer, ByVal score As Integer)
        m_count += count
        m_score += score
    End Sub
End Class

''' <summary>
''' Orders by higher WordCount first, and on equal counts by higher Score first. For example, counts
''' 5 and 3 put the 5 first; equal counts of 4 with scores 10 and 7 put the 10 first.
''' </summary>
Public Class WordSorter
    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        If (x.WordCount = y.WordCount) Then
            Return y.Score.CompareTo(x.Score)
        End If
        If (x.WordCount > y.WordCount) Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class

''' <summary>
''' Orders alphabetically with String.CompareTo, which follows the current culture. Equal words fall
''' back to higher count, then higher score.
''' </summary>
Public Class WordSorterAlph

    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        Dim cmp As Integer = x.Word.CompareTo(y.Word)
        If (cmp = 0) Then
            If (x.WordCount = y.WordCount) Then
                Return y.Score.CompareTo(x.Score)
            End If
            If (x.WordCount > y.WordCount) Then
                Return -1
            Else
                Return 1
            End If
        End If
        Return cmp
    End Function
End Class

''' <summary>
''' Orders by higher Score first, then higher WordCount, then ascending alphabetical Word.
''' </summary>
Public Class WordSorterScore
    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        If (x.Score = y.Score) Then
            If (x.WordCount = y.WordCount) Then
                Return x.Word.CompareTo(y.Word)
            End If
            If (x.WordCount > y.WordCount) Then
                Return -1
            Else
                Return 1
            End If
        End If
        If (x.Score > y.Score) Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class


''' <summary>
''' Mirrors WordSorterAlph completely: reverse alphabetical order, then lower count, then lower
''' score.
''' </summary>
Public Class WordSorterAlphDesc
    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        Dim cmp As Integer = y.Word.CompareTo(x.Word)
        If (cmp = 0) Then
            If (x.WordCount = y.WordCount) Then
                Return x.Score.CompareTo(y.Score)
            End If
            If (x.WordCount < y.WordCount) Then
                Return -1
            Else
                Return 1
            End If
        End If
        Return cmp
    End Function
End Class

''' <summary>
''' Mirrors WordSorter: lower WordCount first, and on equal counts lower Score first.
''' </summary>
Public Class WordSorterDesc
    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        If (x.WordCount = y.WordCount) Then
            Return x.Score.CompareTo(y.Score)
        End If
        If (x.WordCount < y.WordCount) Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class

''' <summary>
''' Puts lower Score first, then lower WordCount. When both are equal it still falls back to
''' ascending alphabetical order, the same last step as WordSorterScore.
''' </summary>
Public Class WordSorterScoreDesc
    Implements IComparer(Of Word)

    ' Methods
    Public Function Compare(ByVal x As Word, ByVal y As Word) As Integer Implements IComparer(Of Word).Compare
        If (x.Score = y.Score) Then
            If (x.WordCount = y.WordCount) Then
                Return x.Word.CompareTo(y.Word)
            End If
            If (x.WordCount < y.WordCount) Then
                Return -1
            Else
                Return 1
            End If
        End If
        If (x.Score < y.Score) Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class
