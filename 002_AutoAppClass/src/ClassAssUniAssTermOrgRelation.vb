' Groups name entries into shared organisation records by name similarity. Each entry gets a
' normalised compare name when it is added, using the ReplaceRules and ReplaceSpecialChars in
' force at that moment. CreateRelation then compares each pair once. For a similar pair it
' attaches one entry to the other's record, creates a new record, or merges two records.
' SetRelation counts entries per record in RelCnt and drops a record from LstAssTermOrg when its
' count reaches zero.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class ClassAssUniAssTermOrgRelation

    Public LstAssUni As New List(Of ClassAssignerUni)
    Public LstAssTermOrg As New List(Of ClassAssignerTermOrg)

    ''' <summary>
    ''' Applied in dictionary enumeration order, so a later key can match text produced by an
    ''' earlier value; ignored when ReplaceSpecialChars is False.
    ''' </summary>
    Public ReplaceRules As New Dictionary(Of String, String)
    Public ReplaceSpecialChars As Boolean = True

    Public Event ProgressChngd(ByVal Prog As Integer, ByVal ProgMax As Integer)

#Region "API"

    Public Sub AddAssUni(ByVal AssUniId As Integer, ByVal AssUniName As String)

        Dim NewAssUni As New ClassAssignerUni

        NewAssUni.AssId = AssUniId
        NewAssUni.AssName = AssUniName
        NewAssUni.AssCmpName = OptimizeForCompare(NewAssUni.AssName)
        Me.LstAssUni.Add(NewAssUni)
    End Sub

    Public Sub AddAssUni(ByVal AssUniId As Integer, ByVal AssUniName As String, ByVal AssUniCmpName As String)

        Dim NewAssUni As New ClassAssignerUni

        NewAssUni.AssId = AssUniId
        NewAssUni.AssName = AssUniName
        NewAssUni.AssCmpName = AssUniCmpName
        Me.LstAssUni.Add(NewAssUni)
    End Sub

    ''' <summary>
    ''' The caller's object itself is listed and its AssCmpName overwritten, so relations set later
    ''' are visible through the caller's reference.
    ''' </summary>
    Public Sub AddAssUni(ByRef NewAssUni As ClassAssignerUni)

        NewAssUni.AssCmpName = Me.OptimizeForCompare(NewAssUni.AssName)

        Me.LstAssUni.Add(NewAssUni)
    End Sub

    ''' <summary>
    ''' RelCnt stays as the caller set it; only SetRelation changes it, and a record is removed only
    ''' when that count reaches exactly zero.
    ''' </summary>
    Public Sub AddAssTermOrg(ByRef NewAssTermOrg As ClassAssignerTermOrg)

        Me.LstAssTermOrg.Add(NewAssTermOrg)
    End Sub

    Public Sub CreateRelation(ByVal MinScore As Integer)

        Dim ProgVal, ProgTotMax As Integer
        Dim AssUni1, AssUni2 As ClassAssignerUni
        ' This is half of n squared rather than the pair count: with 4 entries it is 8, while only
        ' 6 pair events are raised.
        ProgTotMax = CInt(0.5 * LstAssUni.Count * LstAssUni.Count)
        ProgVal = 0

        For ixAssUni1 As Integer = 0 To LstAssUni.Count - 1
            AssUni1 = LstAssUni.Item(ixAssUni1)
            If ixAssUni1 < LstAssUni.Count - 1 Then
                For ixAssUni2 As Integer = ixAssUni1 + 1 To LstAssUni.Count - 1
                    AssUni2 = LstAssUni.Item(ixAssUni2)


                    ProgVal += 1
                    RaiseEvent ProgressChngd(ProgVal, ProgTotMax)

                    ' A handler can set Cancel; returning here leaves later unmatched entries
                    ' without a record, and this class does not reset Cancel.
                    If Cancel Then
                        Exit Sub
                    End If

                    ' Pairs of two manual entries are left alone; a single manual entry can still
                    ' be moved or have its record merged.
                    If AssUni1.IsManualRelated And AssUni2.IsManualRelated Then
                        'Nehme an das beide manuelle Relationen korrekt sind ...
                    Else

                        If ChkSimilar(AssUni1, AssUni2) >= MinScore Then
                            'Both have an establishment?
                            If AssUni1.IsRelated Then
                                If AssUni2.IsRelated Then
                                    'Both have an Establishment: merge these to the more likely one
                                    MergeTermOrgs(AssUni1.RelatedTo, AssUni2.RelatedTo)
                                Else
                                    'Use the establishment of the first one
                                    SetRelation(AssUni2, AssUni1.RelatedTo)
                                End If
                            Else
                                If AssUni2.IsRelated Then
                                    'Use the establishment of the second one
                                    SetRelation(AssUni1, AssUni2.RelatedTo)
                                Else
                                    'NEW!
                                    AddToAssTermOrg(AssUni1)
                                    ' AddToAssTermOrg has just set AssUni1.RelatedTo, so AssUni2
                                    ' joins the new record and its RelCnt becomes 2.
                                    SetRelation(AssUni2, AssUni1.RelatedTo)
                                End If
                            End If
                        End If

                    End If
                Next
            End If

            'If not a relation to an establishment exists yet, create one!
            If AssUni1.IsRelated = False Then
                ' Unmatched entries get their own record, so after an uncancelled run every entry
                ' has RelatedTo set.
                AddToAssTermOrg(AssUni1)
            End If
        Next

        RaiseEvent ProgressChngd(10, 10)
    End Sub

#End Region

#Region "Support Functions"

    ''' <summary>
    ''' Scores range from 0 to 100. Example: "abcdefgh" and "abcdxyz" share only "abcd"
    ''' (WordComparer's minimum substring length is 4), giving 4*200/(8+7) = 53.33, rounded to 53.
    ''' </summary>
    Protected Function ChkSimilar(ByRef AssUni1 As ClassAssignerUni, ByRef AssUni2 As ClassAssignerUni) As Integer
        'If One is null: Not similar
        If String.IsNullOrEmpty(AssUni1.AssCmpName) Or String.IsNullOrEmpty(AssUni2.AssCmpName) Then Return 0

        'If both have the same establishment.
        If AssUni1.IsRelated And AssUni2.IsRelated Then
            ' ClassAssignerTermOrg defines no Equals, so this checks that both entries point at
            ' the same record object.
            If AssUni1.RelatedTo.Equals(AssUni2.RelatedTo) = True Then Return 100
        End If

        'If one starts with the other and is longer: treat them as the same
        If AssUni1.AssCmpName.Length > AssUni2.AssCmpName.Length Then
            ' The prefix test is case-sensitive, while WordComparer lowercases: "north campus"
            ' scores 100 against "north" here, but against "North" it falls through to the fuzzy
            ' score.
            If AssUni1.AssCmpName.StartsWith(AssUni2.AssCmpName) Then Return 100
        End If
        If AssUni2.AssCmpName.Length > AssUni1.AssCmpName.Length Then
            If AssUni2.AssCmpName.StartsWith(AssUni1.AssCmpName) Then Return 100
        End If

        'Do a more detailed 'sounds-like'-Comparition
        Dim s As New WordComparer(WordComparer.MatchTypes.Accurate)
        Return s.GetMatch(AssUni1.AssCmpName, AssUni2.AssCmpName)

    End Function

    Private Sub AddToAssTermOrg(ByVal AssUni As ClassAssignerUni)
        Dim NewAssTermOrg As New ClassAssignerTermOrg
        NewAssTermOrg.CreatedFrom = AssUni
        Me.LstAssTermOrg.Add(NewAssTermOrg)
        SetRelation(AssUni, NewAssTermOrg)
    End Sub

    ''' <summary>
    ''' Records are matched by CmpIdx. Moving an entry off a record decrements that record's RelCnt,
    ''' and the last entry moved off removes it from LstAssTermOrg.
    ''' </summary>
    Public Sub SetRelation(ByVal AssUni As ClassAssignerUni, ByVal AssTermOrg As ClassAssignerTermOrg)
        If AssUni.IsRelated Then
            If AssUni.RelatedTo.CmpIdx = AssTermOrg.CmpIdx Then
                Exit Sub 'Nothing to do
            Else
                'Have to remove/release the other AssTermOrg
                AssUni.RelatedTo.RelCnt -= 1
                If AssUni.RelatedTo.RelCnt = 0 Then
                    Me.LstAssTermOrg.Remove(AssUni.RelatedTo)
                End If
            End If
        End If

        AssUni.RelatedTo = AssTermOrg
        AssTermOrg.RelCnt += 1
    End Sub

    ''' <summary>
    ''' Survivor rule: a manual record wins, with org1 checked first. Otherwise the one whose
    ''' CreatedFrom has more AssRelDocuments wins. On a tie, the shorter CreatedFrom name wins, and
    ''' org2 is kept when the lengths match. Non-manual records need CreatedFrom set.
    ''' </summary>
    Public Sub MergeTermOrgs(ByVal AssTermOrg1 As ClassAssignerTermOrg, ByVal AssTermOrg2 As ClassAssignerTermOrg)
        If AssTermOrg1.CmpIdx = AssTermOrg2.CmpIdx Then Exit Sub 'Nothing to do

        'First decide whether to keep org1 as root or org2
        If AssTermOrg1.IsManualRelated Then

            'Nothing else to do
            MergeTermOrg(AssTermOrg1, AssTermOrg2)
        ElseIf AssTermOrg2.IsManualRelated Then

            'Nothing else to do
            MergeTermOrg(AssTermOrg2, AssTermOrg1)
        Else

            'Use the more likely one:
            If AssTermOrg1.CreatedFrom.AssRelDocuments = AssTermOrg2.CreatedFrom.AssRelDocuments Then
                'Compare the length
                If AssTermOrg1.CreatedFrom.AssName.Length >= AssTermOrg2.CreatedFrom.AssName.Length Then
                    ' Example: equal counts with names of 12 and 8 characters; 12 >= 8, so org2
                    ' survives and org1 is merged into it.
                    MergeTermOrg(AssTermOrg2, AssTermOrg1)
                Else
                    MergeTermOrg(AssTermOrg1, AssTermOrg2)
                End If
            ElseIf AssTermOrg1.CreatedFrom.AssRelDocuments > AssTermOrg2.CreatedFrom.AssRelDocuments Then
                MergeTermOrg(AssTermOrg1, AssTermOrg2)
            Else
                MergeTermOrg(AssTermOrg2, AssTermOrg1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans every entry and moves those on ObsTermOrg by CmpIdx, manual ones included; the last
    ''' move lets SetRelation delete ObsTermOrg.
    ''' </summary>
    Public Sub MergeTermOrg(ByVal NewTermOrg As ClassAssignerTermOrg, ByVal ObsTermOrg As ClassAssignerTermOrg)
        If NewTermOrg.CmpIdx = ObsTermOrg.CmpIdx Then Exit Sub 'Nothing to do

        'Move every AssUni of the obsolete TermOrg to the new one
        For Each AssUni As ClassAssignerUni In Me.LstAssUni
            If AssUni.IsRelated = True Then
                If AssUni.RelatedTo.CmpIdx = ObsTermOrg.CmpIdx Then
                    SetRelation(AssUni, NewTermOrg)
                End If
            End If
        Next

    End Sub

    Private Function OptimizeForCompare(ByVal Word As String) As String

        Dim NewWord As String = Word

        'First do the replacements
        If ReplaceSpecialChars Then
            For Each KeyPair As KeyValuePair(Of String, String) In Me.ReplaceRules
                If NewWord.Contains(KeyPair.Key) Then
                    NewWord = NewWord.Replace(KeyPair.Key, KeyPair.Value)
                End If
            Next
        End If


        ' Runs after the rules, so their output is stripped too: "St.-Martin's" becomes "St
        ' Martins".
        If ReplaceSpecialChars Then
            NewWord = NewWord.Replace("'", "")
            NewWord = NewWord.Replace(".", "")
            NewWord = NewWord.Replace(",", "")
            NewWord = NewWord.Replace("-", " ")
        End If

        Return NewWord
    End Function

#End Region

#Region "IO"

    Public Cancel As Boolean = False

#End Region
End Class
