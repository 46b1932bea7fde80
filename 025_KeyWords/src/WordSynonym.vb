' Presents a Synonym as a Word: its Expression is the displayed text, its Style is the format, and
' a click opens its dialog. Each CntSyn call takes one SearchFormattedText and adds the score and
' count that text reports for the synonym. It also merges the per-version counts from
' GetVersionsFor into a list kept sorted by falling count. Totals change only through CntSyn,
' because the Score and Word setters throw and the WordCount setter ignores its value.
Imports BELTETO.TextHighlighting

Public Class WordSynonym
    Inherits Word

    Protected m_synonym As Synonym
    Protected m_score As Integer
    Protected m_wordCount As Integer
    Protected m_versions As New List(Of WordVersion)

    Public Sub New(ByVal syn As Synonym)
        m_synonym = syn
    End Sub

    ''' <summary>
    ''' Can be called once per text; every call adds to the totals rather than replacing them, so
    ''' the results span all texts passed in.
    ''' </summary>
    Public Sub CntSyn(ByVal text As SearchFormattedText, ByVal score As Integer)
        m_score += text.GetScore(m_synonym, score)
        m_wordCount += text.GetCount(m_synonym)
        AddVersions(text)
    End Sub
    Public ReadOnly Property Synonym() As Synonym
        Get
            Return m_synonym
        End Get
    End Property

    Public Overrides Sub Click()
        m_synonym.ShowDialog(True)
    End Sub

    Public Overrides Function GetStyle() As BELTETO.TextFormatting.FormatStyle
        Return m_synonym.Style
    End Function

    Public Overrides Property Score() As Integer
        Get
            Return m_score
        End Get
        Set(ByVal value As Integer)
            ' Throws so the score can only come from CntSyn.
            Throw New InvalidOperationException()
        End Set
    End Property
    Public Overrides Property Word() As String
        Get
            Return m_synonym.Expression
        End Get
        Set(ByVal value As String)
            Throw New InvalidOperationException()
        End Set
    End Property
    Public Overrides Property WordCount() As Integer
        Get
            Return m_wordCount
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
    ''' <summary>
    ''' Returns the constant 25 for every synonym entry.
    ''' </summary>
    Public Overrides ReadOnly Property IdentSpacing() As Integer
        Get
            Return 25
        End Get
    End Property
    ''' <summary>
    ''' Each version key is matched with plain string equality against existing entries. Its count
    ''' is added to the matching entry, or a new entry is created. For example, two texts each
    ''' reporting {"cars": 2} give one entry with count 4. Versions get only counts; their score
    ''' stays 0.
    ''' </summary>
    Private Sub AddVersions(ByVal text As SearchFormattedText)
        Dim vers As Dictionary(Of String, Integer) = text.GetVersionsFor(m_synonym)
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

        ' Re-sorted after every merge so GetVersions returns the most frequent version first.
        m_versions.Sort(New WordVersionSorter)
    End Sub
    Public Overrides Function GetVersions() As WordVersion()
        Return m_versions.ToArray
    End Function

End Class
