Imports System.Runtime.InteropServices

' Comparer - A class to determine how alike two Word/Phrases are.
<ComVisible(False)> _
Public Class WordComparer

    ' Enumeration exposing the type of match
    Public Enum MatchTypes As Integer
        Fast = 1
        Accurate = 2
    End Enum

    ' Total points of similarity between two words.
    ' Each common substring found between two words
    ' adds its length to the score.  The score is reset
    ' each time a call to GetMatch is made.
    Private totalPointsValue As Integer
    Public ReadOnly Property TotalPoints() As Integer
        Get
            Return totalPointsValue
        End Get
    End Property

    Private matchTypeValue As MatchTypes
    ' Quality of match (MatchTypes.Fast or MatchType.Accurate).
    Public Property MatchType() As MatchTypes
        Get
            Return matchTypeValue
        End Get
        Set(ByVal value As MatchTypes)
            matchTypeValue = value
        End Set
    End Property

    Private minimumSubstringLengthValue As Integer
    ' Gets/Sets how short a substring match can be before it has no effect.
    Public Property MinimumSubstringLength() As Integer
        Get
            Return minimumSubstringLengthValue
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then
                minimumSubstringLengthValue = value
            Else
                Throw New ArgumentOutOfRangeException("Minimum substring length must be greater than zero.")
            End If
        End Set
    End Property

    Private ignoreCaseValue As Boolean
    ' Gets/sets whether not case matters
    Public Property IgnoreCase() As Boolean
        Get
            Return ignoreCaseValue
        End Get
        Set(ByVal value As Boolean)
            ignoreCaseValue = value
        End Set
    End Property


    ' Constructor. Takes one parameter - the kind of matching (Fast or Accurate)
    Public Sub New(ByVal matchType As MatchTypes)
        Me.MatchType = matchType
        ' default for minimumSubstringLength, IgnoreCase
        Me.MinimumSubstringLength = 4
        Me.IgnoreCase = True
    End Sub

    ''' <summary>
    ''' Score is 200 × common characters / combined length, from 0 to 100. For "abcdefgh" against
    ''' "abcdxyz" the shared "abcd" gives 4 × 200 / 15 ≈ 53.
    ''' </summary>
    Public Function GetMatch(ByVal word1 As String, ByVal word2 As String) As Integer
        If Me.IgnoreCase Then
            word1 = word1.ToLower()
            word2 = word2.ToLower()
        End If

        ' Identical strings score 100 without a substring search.
        If word1 = word2 Then Return 100

        ' In VB an empty string equals Nothing, so one empty side scores 0.
        If word1 = Nothing OrElse word2 = Nothing Then Return 0

        ' Reset here because FindCommon adds to this field throughout its recursion.
        Me.totalPointsValue = 0

        FindCommon(word1, word2)
        ' Convert.ToInt32 rounds a .5 result to the even integer.
        Return Convert.ToInt32((Me.TotalPoints * 200) / (word1.Length + word2.Length))
    End Function

    Public Function GetMatch(ByVal word1 As String, ByVal word2 As String, ByVal minimumScore As Integer) As Boolean
        Dim score As Integer = GetMatch(word1, word2)
        Return score >= minimumScore
    End Function

    ''' <summary>
    ''' Adds the length of the longest common substring of at least MinimumSubstringLength, then
    ''' recurses on the remainder until nothing that long is shared.
    ''' </summary>
    Private Sub FindCommon(ByVal word1 As String, ByVal word2 As String)
        ' Swap to ensure that Len(word1) >= Len(word2)
        If word1.Length < word2.Length Then
            Dim tmp As String = word2
            word2 = word1
            word1 = tmp
        End If

        Dim longestCommonSubstring As String = String.Empty
        Dim start As Integer = 0
        While start < word1.Length
            Dim len As Integer = Me.MinimumSubstringLength
            Dim maxLen As Integer
            maxLen = word1.Length - start
            maxLen = Math.Min(word2.Length, maxLen)
            ' Growth stops at the first length not found in word2, since no longer extension can
            ' be found either.
            While len <= maxLen
                Dim substr As String = word1.Substring(start, len)
                If word2.IndexOf(substr) < 0 Then
                    Exit While
                Else
                    ' Strict greater-than keeps the earliest of equally long matches.
                    If substr.Length > longestCommonSubstring.Length Then
                        longestCommonSubstring = substr
                    End If
                End If
                len = len + 1
            End While
            start = start + 1
        End While

        totalPointsValue += longestCommonSubstring.Length

        ' An empty result equals Nothing here, which ends the recursion.
        If longestCommonSubstring <> Nothing Then
            ' Note - This match method yielded better results than
            ' expected, but rarely chooses the same substrings that
            ' a human would.
            Select Case Me.MatchType
                Case MatchTypes.Fast
                    ' Fast cuts the match out and joins the ends, so new common substrings can
                    ' form across the cut.
                    FindCommon(word1.Remove(word1.IndexOf(longestCommonSubstring), longestCommonSubstring.Length), word2.Remove(word2.IndexOf(longestCommonSubstring), longestCommonSubstring.Length))
                    Exit Select
                Case MatchTypes.Accurate
                    ' Recurse into the parts before and after the common substring
                    FindCommon(word1.Substring(0, word1.IndexOf(longestCommonSubstring)), word2.Substring(0, word2.IndexOf(longestCommonSubstring)))
                    FindCommon(word1.Substring(word1.IndexOf(longestCommonSubstring) + longestCommonSubstring.Length), word2.Substring(word2.IndexOf(longestCommonSubstring) + longestCommonSubstring.Length))
                    Exit Select
            End Select
        End If
    End Sub

End Class
