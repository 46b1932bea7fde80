Imports BELTETO.TextFormatting
Imports SipTextSearch
Imports IxsaLix.Diagnostics

''' <summary>
''' A text whose format sections are the hits of the synonyms of a schema (HlSchema, by default
''' Schema.Default), each in the style and priority of its synonym. Wildcard synonyms are searched
''' with TextWCSearcher, regular expressions with TextRegexSearcher. The search runs when needed:
''' after the text or the schema was set, before the RTF or the counts are read.
''' </summary>
Public Class SearchFormattedText
    Inherits FormattedText

    Protected m_hlSchema As Schema = Schema.Default
    Protected m_needResearch As Boolean = True
    Protected m_needReformat As Boolean = True
    Protected m_rtf As String
    Protected m_hits As New Dictionary(Of Synonym, List(Of FormatSection))

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            m_needResearch = True
        End Set
    End Property

    ''' <summary>
    ''' The schema whose synonyms are highlighted. Nothing highlights nothing.
    ''' </summary>
    Public Property HlSchema() As Schema
        Get
            Return m_hlSchema
        End Get
        Set(ByVal value As Schema)
            m_hlSchema = value
            m_needResearch = True
        End Set
    End Property

    Public Property NeedResearch() As Boolean
        Get
            Return m_needResearch
        End Get
        Set(ByVal value As Boolean)
            m_needResearch = value
        End Set
    End Property

    ''' <summary>
    ''' Marks the RTF to be made anew on the next GetRtf.
    ''' </summary>
    Protected Sub SetNeedReformat(ByVal value As Boolean)
        m_needReformat = value
    End Sub

    ''' <summary>
    ''' Drops the hits; with removeFormats also their format sections.
    ''' </summary>
    Public Sub ClearResults(ByVal removeFormats As Boolean)
        m_hits = New Dictionary(Of Synonym, List(Of FormatSection))
        If removeFormats Then
            RemoveAllFormats()
        End If
        m_needReformat = True
    End Sub

    Public Sub SearchIfNeeded()
        If m_needResearch Then
            Search()
        End If
    End Sub

    Public Sub Search()
        ClearResults(True)
        m_needResearch = False
        If m_hlSchema Is Nothing OrElse String.IsNullOrEmpty(m_text) Then
            Return
        End If
        Dim wcExpr As New List(Of ISearchExpr)
        Dim rxExpr As New List(Of ISearchExpr)
        For Each grp As SynonymGroup In m_hlSchema.GetAllSynonymGroups()
            For Each syn As Synonym In grp.GetSynonyms()
                ' An empty expression would hit everywhere.
                If String.IsNullOrEmpty(syn.Expression) Then
                    Continue For
                End If
                If syn.IsRegex Then
                    rxExpr.Add(syn)
                Else
                    wcExpr.Add(syn)
                End If
            Next
        Next
        AddHits(New TextWCSearcher(), wcExpr)
        AddHits(New TextRegexSearcher(), rxExpr)
    End Sub

    ''' <summary>
    ''' A failing search (an invalid regular expression) is reported and ends only the search of
    ''' its searcher.
    ''' </summary>
    Protected Sub AddHits(ByVal searcher As TextSearcher, ByVal expressions As List(Of ISearchExpr))
        If expressions.Count = 0 Then
            Return
        End If
        Try
            searcher.InitText(m_text)
            searcher.Search(expressions.ToArray())
            While searcher.Next()
                Dim syn As Synonym = CType(searcher.CurExpr, Synonym)
                Dim sec As New FormatSection()
                sec.Start = searcher.FoundStart
                sec.Lenght = searcher.FoundLenght
                sec.Style = syn.Style
                sec.Priority = syn.Priority
                sec.Visible = syn.Visible AndAlso syn.Group.Visible
                If Not m_hits.ContainsKey(syn) Then
                    m_hits.Add(syn, New List(Of FormatSection))
                End If
                m_hits(syn).Add(sec)
                AddSection(sec)
            End While
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The RTF is kept until the text, the schema or the sections change.
    ''' </summary>
    Public Overrides Function GetRtf() As String
        SearchIfNeeded()
        If m_needReformat OrElse m_rtf Is Nothing Then
            m_rtf = MyBase.GetRtf()
            m_needReformat = False
        End If
        Return m_rtf
    End Function

    Public Function GetCount(ByVal syn As Synonym) As Integer
        SearchIfNeeded()
        If m_hits.ContainsKey(syn) Then
            Return m_hits(syn).Count
        End If
        Return 0
    End Function

    Public Function GetCount(ByVal synGrp As SynonymGroup) As Integer
        Dim cnt As Integer = 0
        For Each syn As Synonym In synGrp.GetSynonyms()
            cnt += GetCount(syn)
        Next
        Return cnt
    End Function

    ''' <summary>
    ''' Each hit counts score.
    ''' </summary>
    Public Function GetScore(ByVal syn As Synonym, ByVal score As Integer) As Integer
        Return GetCount(syn) * score
    End Function

    Public Function GetScore(ByVal synGrp As SynonymGroup, ByVal score As Integer) As Integer
        Return GetCount(synGrp) * score
    End Function

    ''' <summary>
    ''' The words hit, as written in the text, with their number of hits.
    ''' </summary>
    Public Function GetVersionsFor(ByVal syn As Synonym) As Dictionary(Of String, Integer)
        Dim vers As New Dictionary(Of String, Integer)
        AddVersions(syn, vers)
        Return vers
    End Function

    Public Function GetVersionsFor(ByVal synGrp As SynonymGroup) As Dictionary(Of String, Integer)
        Dim vers As New Dictionary(Of String, Integer)
        For Each syn As Synonym In synGrp.GetSynonyms()
            AddVersions(syn, vers)
        Next
        Return vers
    End Function

    Private Sub AddVersions(ByVal syn As Synonym, ByVal vers As Dictionary(Of String, Integer))
        SearchIfNeeded()
        If Not m_hits.ContainsKey(syn) Then
            Return
        End If
        For Each sec As FormatSection In m_hits(syn)
            Dim word As String = m_text.Substring(sec.Start, sec.Lenght)
            If vers.ContainsKey(word) Then
                vers(word) += 1
            Else
                vers.Add(word, 1)
            End If
        Next
    End Sub
End Class
