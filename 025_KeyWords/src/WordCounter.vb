' Counts keywords in text. Each line is split into tokens, and tokens that are short or stop words
' in the current language are dropped. The rest are lower-cased, reduced to letters and digits,
' stemmed and scored into a temporary profile. When synonyms or synonym groups are shown, the same
' raw line is also searched once per line, and every synonym and group wrapper built at
' construction from the default schema counts its hits. Lng must be set before any ProcessText
' call, or ProcessLine throws. GetTextProfile then builds a Textprofile from the accumulated
' counts, and the counts are never reset between calls.
Imports BELTETO.TextHighlighting

Public Class WordCounter
    ''' <summary>
    ''' Apostrophes, hyphens and slashes split tokens, so "non-stop" is counted as "non" and "stop",
    ''' and each part is tested separately.
    ''' </summary>
    Protected m_wordseperator As String = " ,.;:-""'()/" & vbTab & vbLf & vbCr
    Protected m_trimChars As String = "_'#~+*`´?=[]{}""_"
    Protected m_tmpProfile As New TempTextprofile()
    Protected m_lng As String
    Protected m_showAnonymousWords As Boolean = True
    Protected m_showSynonyms As Boolean = True
    Protected m_showSynoymGroups As Boolean = True

    Protected m_synGrpMapping As New Dictionary(Of SynonymGroup, WordSynonymGroup)
    Protected m_synMapping As New Dictionary(Of Synonym, WordSynonym)

    ''' <summary>
    ''' A synonym reached through several groups gets one shared WordSynonym, because of the
    ''' ContainsKey checks.
    ''' </summary>
    Public Sub New()
        Dim sch As Schema = Schema.Default
        Dim sgArr As SynonymGroup() = sch.GetAllSynonymGroups()
        Dim sg As SynonymGroup
        Dim sArr As Synonym()
        Dim s As Synonym

        For Each sg In sgArr
            If Not m_synGrpMapping.ContainsKey(sg) Then
                m_synGrpMapping.Add(sg, New WordSynonymGroup(sg))
            End If
            sArr = sg.GetSynonyms()
            For Each s In sArr
                If Not m_synMapping.ContainsKey(s) Then
                    m_synMapping.Add(s, New WordSynonym(s))
                End If
            Next
        Next
    End Sub

    Public Property Lng As String
        Get
            Return Me.m_lng
        End Get
        Set(value As String)
            Me.m_lng = value
        End Set
    End Property

    Public Property ShowAnonymousWords As Boolean
        Get
            Return Me.m_showAnonymousWords
        End Get
        Set(value As Boolean)
            Me.m_showAnonymousWords = value
        End Set
    End Property

    Public Property ShowSynonymGroups As Boolean
        Get
            Return Me.m_showSynoymGroups
        End Get
        Set(value As Boolean)
            Me.m_showSynoymGroups = value
        End Set
    End Property


    Public Property ShowSynonyms As Boolean
        Get
            Return Me.m_showSynonyms
        End Get
        Set(value As Boolean)
            Me.m_showSynonyms = value
        End Set
    End Property


    ''' <summary>
    ''' Empty or Nothing text is ignored, so it cannot make ProcessLine throw, even when Lng is
    ''' unset.
    ''' </summary>
    Public Sub ProcessText(text As String, score As Integer)
        If Not String.IsNullOrEmpty(text) Then
            ProcessLine(text, Me.m_tmpProfile, score)
        End If
    End Sub

    ''' <summary>
    ''' Each line is processed on its own, so a synonym phrase broken across a line break is not
    ''' matched. Disposing the reader also closes the passed stream.
    ''' </summary>
    Public Sub ProcessText(stream As System.IO.Stream, score As Integer)
        Using sr As New System.IO.StreamReader(stream)

            Do Until sr.EndOfStream
                Dim line As String = sr.ReadLine

                ProcessLine(line, Me.m_tmpProfile, score)

            Loop
            sr.Close()
        End Using
    End Sub

    ''' <summary>
    ''' mergeContainWords changes the temporary profile itself, so the merge stays in effect for
    ''' later calls. Anonymous words and keyword entries are added only when their Show flags are
    ''' on.
    ''' </summary>
    Public Function GetTextProfile(Optional mergeAnonToTh As Boolean = True, Optional mergeContainWords As Boolean = False) As Textprofile
        If mergeContainWords Then
            Me.m_tmpProfile.MergeWords()
        End If

        Dim tp As New Textprofile()

        If Me.m_showAnonymousWords Then
            tp.AddWords(Me.m_tmpProfile)
        End If
        If m_showSynonyms Or m_showSynoymGroups Then
            MergeKeyWords(tp, mergeAnonToTh)
        End If

        Return tp
    End Function

    Protected Sub ProcessLine(line As String, profile As TempTextprofile, score As Integer)
        If Me.m_lng Is Nothing Then
            Throw New InvalidOperationException("Language was not set.")
        End If

        ' Split keeps empty entries between adjacent separators; the length checks below drop
        ' them.
        Dim arr() As String = line.Split(Me.m_wordseperator.ToCharArray())

        Dim swCache As StopWordCache = WordList.Default.GetCache(Me.m_lng)

        For Each word As String In arr
            Dim originVersion As String = word

            ' The length test runs on the raw token, before lower-casing and trimming, and again
            ' on the trimmed word.
            If IsNullOrTooShort(word) Then Continue For
            Tolower(word)
            TrimWord(word)
            ' For example, "#ab#" has 4 characters and passes the first check, but trimming leaves
            ' "ab", which this check drops.
            If IsNullOrTooShort(word) Then Continue For

            ' The stop-word test runs on the cleaned word before stemming, so stop lists must hold
            ' full forms, not stems.
            If swCache.IsStopword(word) Then Continue For

            Dim stem As String = WordStemmer.StemWord(word, Me.m_lng)
            ' The raw token is passed along with the stem as the word's original form, and later
            ' anonymous-word merging is matched against such forms.
            profile.CountWord(stem, originVersion, score, m_lng)
        Next

        ' Synonym counting uses the unfiltered line, so it also finds phrases made of short words
        ' or stop words.
        If m_showSynonyms Or m_showSynoymGroups Then
            Dim sft As New BELTETO.TextHighlighting.SearchFormattedText()
            sft.Text = line
            sft.SearchIfNeeded()
            For Each sg In m_synGrpMapping
                sg.Value.CntSyn(sft, score)
            Next
            For Each s In Me.m_synMapping
                s.Value.CntSyn(sft, score)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only words of four or more characters count; "able" passes, "the" does not.
    ''' </summary>
    Protected Function IsNullOrTooShort(str As String) As Boolean
        If String.IsNullOrEmpty(str) Then Return True
        If str = "" Then Return True

        If str.Length <= 3 Then Return True
        Return False
    End Function

    Protected Sub Tolower(ByRef word As String)
        word = word.ToLower()
    End Sub

    Protected Sub TrimWord(ByRef word As String)
        Dim chLst As String = ""
        ' Char.IsLetterOrDigit accepts Unicode letters, so "daß" or "été" keep their accented
        ' characters.
        For Each ch As Char In word.ToCharArray()
            If Char.IsLetterOrDigit(ch) Then
                chLst &= ch
            End If
        Next
        word = chLst
    End Sub

    ''' <summary>
    ''' For each synonym group, when mergeAnonToTh is set, anonymous words whose form matches a form
    ''' found for the group or its synonyms are removed, so text is not listed both as anonymous and
    ''' as a keyword.
    ''' </summary>
    Private Sub MergeKeyWords(textProfile As Textprofile, mergeAnonToTh As Boolean)
        Dim words() As WordVersion
        For Each sgw As KeyValuePair(Of SynonymGroup, WordSynonymGroup) In Me.m_synGrpMapping
            Dim sg As SynonymGroup = sgw.Key
            Dim wsg As WordSynonymGroup = sgw.Value

            If mergeAnonToTh Then
                words = wsg.GetVersions()
                For Each v As WordVersion In words
                    ' Look for anonymous phrases containing this word
                    Dim anonWord = textProfile.GetWordByVersion(v.Version)
                    If anonWord IsNot Nothing Then
                        textProfile.RemoveWord(anonWord)
                    End If
                Next
            End If

            For Each sy As Synonym In sg.GetSynonyms()
                If Me.m_synMapping.ContainsKey(sy) Then
                    Dim ws As WordSynonym = Me.m_synMapping(sy)
                    If mergeAnonToTh Then
                        words = ws.GetVersions()
                        For Each v As WordVersion In words
                            ' Look for anonymous phrases containing this word
                            Dim anonWord = textProfile.GetWordByVersion(v.Version)
                            If anonWord IsNot Nothing Then
                                textProfile.RemoveWord(anonWord)
                            End If
                        Next
                    End If
                    ' A synonym gets its own entry only if its group has more than one member or
                    ' groups are hidden. For a one-member group with groups shown, only the group
                    ' entry appears.
                    If Me.m_showSynonyms AndAlso (sg.Count > 1 Or Not Me.m_showSynoymGroups) Then
                        textProfile.AddWord(ws)
                    End If
                End If
            Next
            ' The group entry is added after its synonyms, even when no synonym entry was added.
            If Me.m_showSynoymGroups Then
                textProfile.AddWord(wsg)
            End If
        Next

    End Sub
End Class
