' Presents a SynonymGroup as a Word: the group's Name is the displayed text, its Style is the
' format, and a click opens its dialog. CntSyn adds the score and count a SearchFormattedText
' reports for the group. It then merges that text's per-version counts into a list kept sorted by
' falling count. The Score and Word setters throw and the WordCount setter discards its value, so
' totals grow only through repeated CntSyn calls.
Imports BELTETO.TextHighlighting

Public Class WordSynonymGroup
    Inherits Word
    Protected m_synGrp As SynonymGroup
    Protected m_score As Integer
    Protected m_wordCount As Integer

    Public Sub New(ByVal synGrp As SynonymGroup)
        m_synGrp = synGrp
        m_versions = New List(Of WordVersion)
    End Sub

    ''' <summary>
    ''' GetScore and GetCount run before AddVersions, so the SearchIfNeeded call inside AddVersions
    ''' comes only after those two have read the text.
    ''' </summary>
    Public Sub CntSyn(ByVal text As SearchFormattedText, ByVal score As Integer)
        m_score += text.GetScore(m_synGrp, score)
        m_wordCount += text.GetCount(m_synGrp)
        AddVersions(text)
    End Sub

    ''' <summary>
    ''' Returns the constant 25 for every group entry.
    ''' </summary>
    Public ReadOnly Overrides Property IdentSpacing() As Integer
        Get
            Return 25
        End Get
    End Property

    Public Overrides Function GetStyle() As BELTETO.TextFormatting.FormatStyle
        Return m_synGrp.Style
    End Function

    Public Overrides Sub Click()
        m_synGrp.ShowDialog(True)
    End Sub

    Public ReadOnly Property SynonymGroup() As SynonymGroup
        Get
            Return m_synGrp
        End Get
    End Property
    Public Overrides Property Score() As Integer
        Get
            Return m_score
        End Get
        Set(ByVal value As Integer)
            ' Throws so the score can only be built up by CntSyn.
            Throw New InvalidOperationException
        End Set
    End Property
    Public Overrides Property Word() As String
        Get
            Return m_synGrp.Name
        End Get
        Set(ByVal value As String)
            Throw New InvalidOperationException
        End Set
    End Property
    Public Overrides Property WordCount() As Integer
        Get
            Return m_wordCount
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Protected m_versions As List(Of WordVersion)
    ''' <summary>
    ''' Matches each version key with plain string equality against existing entries, adds its count
    ''' to the match or creates a new entry, and leaves each version's score at 0.
    ''' </summary>
    Private Sub AddVersions(ByVal text As SearchFormattedText)

        ' Called before GetVersionsFor so the text has run its search before its versions are
        ' read.
        text.SearchIfNeeded()
        Dim vers As Dictionary(Of String, Integer) = text.GetVersionsFor(m_synGrp)
        For Each kvp As KeyValuePair(Of String, Integer) In vers
            Dim ver As WordVersion = Nothing
            For Each version As WordVersion In m_versions
                If version.Version = kvp.Key Then
                    ver = version
                    Exit For
                End If
            Next
            If ver Is Nothing Then
                ver = New WordVersion(kvp.Key)
                m_versions.Add(ver)
            End If
            ver.AddCount(kvp.Value, 0)
        Next
        ' Sorted after each merge, so GetVersions lists the most frequent version first.
        m_versions.Sort(New WordVersionSorter)
    End Sub

    Public Overrides Function GetVersions() As WordVersion()
        Return m_versions.ToArray
    End Function
End Class
