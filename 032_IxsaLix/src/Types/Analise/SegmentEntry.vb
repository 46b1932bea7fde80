' Holds segment records: SegmentEntryWithRs carries a segment's total and per-status counts, while
' SegmentEntry keeps per-year counts and sums them.
Namespace Types.Analise
Public Class SegmentEntryWithRs
    Public sgtId As Int64
    Public sgtNme As String
    Public cnt As Int64
    Public dead As Int64
    Public granted As Int64
    Public pub As Int64
    Public utility As Int64
End Class
Public Class SegmentEntry
    Public sgtId As Int64
    Public sgtNme As String
    Public years As New List(Of SegmentEntryYearCnt)
    ''' <summary>
    ''' Each yearly Int32 cnt is added into an Int64 total, which stays 0 for an empty list.
    ''' </summary>
    Public ReadOnly Property GetAllYearsCummulated() As Int64
        Get
            Dim tmp As Int64 = 0
            Dim aYear As SegmentEntryYearCnt
            For Each aYear In years
                tmp += aYear.cnt
            Next
            Return tmp
        End Get

    End Property
    Public Class SegmentEntryYearCnt
        Public year As Int16
        Public cnt As Int32
    End Class

End Class
End Namespace
