' Holds one applicant's yearly counts: nme and atid identify it, years lists the counts per year,
' and GetAllYearsCummulated totals them.
Namespace Types.Analise
Public Class AppPerYearAppEntry
    Public nme As String
    Public atid As Int64
    Public years As New List(Of AppPerYearYearEntry)
    ''' <summary>
    ''' Recomputed on each read. An empty years list gives 0, and each repeated year entry is added
    ''' again.
    ''' </summary>
    Public ReadOnly Property GetAllYearsCummulated() As Int64
        Get
            Dim tmp As Int64 = 0
            Dim aYear As AppPerYearYearEntry
            For Each aYear In years
                tmp += aYear.cnt
            Next
            Return tmp
        End Get

    End Property
    Public Class AppPerYearYearEntry
        Public year As Int64
        Public cnt As Int64
    End Class
End Class

End Namespace
