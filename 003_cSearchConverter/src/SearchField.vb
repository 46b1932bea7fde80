''' <summary>
''' Represents one condition of a saved search and hands its XML to a ConditionMaker. Setting Type
''' creates a new maker for that FieldType, and a value with no branch in SetCondMaker leaves the
''' maker Nothing. Type must be set before CreateXML or Op. CreateXML copies srchId and dbPath into
''' the maker just before running it. Op reports the maker's operator, which stays "and" until
''' CreateXML has read the row's flags. subSearches holds the nested SearchObject list for nested
''' fields and an empty list otherwise.
''' </summary>
Public Class SearchField
    Public srchId As Long, pos As Long, dbPath As String
    Private meType As FieldType
    Private condMaker As ConditionMaker

    Public Sub New()

    End Sub

    Public Property Type() As FieldType
        Get
            Return meType
        End Get
        Set(ByVal value As FieldType)
            meType = value
            condMaker = SetCondMaker(meType)
        End Set
    End Property

    Public Sub CreateXML(ByRef prs As Common.Parse)

        condMaker.srchId = srchId
        condMaker.dbPath = dbPath

        condMaker.CreateXML(prs, pos)
    End Sub

    Private Function SetCondMaker(ByVal inType As FieldType) As ConditionMaker
        Dim cMaker As ConditionMaker = Nothing

        If inType = FieldType.phrase Then
            cMaker = New CMPhrase
        ElseIf inType = FieldType.period Then
            cMaker = New CMPeriod
        ElseIf inType = FieldType.applicant Then
            cMaker = New CMApplicant
        ElseIf inType = FieldType.inventor Then
            cMaker = New CMInventor
        ElseIf inType = FieldType.country Then
            cMaker = New CMCountry
        ElseIf inType = FieldType.kd Then
            cMaker = New CMKindOfDoc
        ElseIf inType = FieldType.ls Then
            cMaker = New CMLegalStatus
        ElseIf inType = FieldType.ipc Then
            cMaker = New CMIPC
        ElseIf inType = FieldType.rs Then
            cMaker = New CMResultSet
        ElseIf inType = FieldType.sgt Then
            cMaker = New CMPublicSegments
        ElseIf inType = FieldType.lseval Then
            cMaker = New CMLSEval
        ElseIf inType = FieldType.eval Then
            cMaker = New CMEval
        ElseIf inType = FieldType.field Then
            cMaker = New CMAdditionalField
        ElseIf inType = FieldType.comment Then
            cMaker = New CMComment
        ElseIf inType = FieldType.nested Then
            cMaker = New CMNested
        End If

        Return cMaker
    End Function

    Public ReadOnly Property Op() As String
        Get
            Return condMaker.op
        End Get
    End Property

    Public subSearches As Collections.ArrayList
End Class
