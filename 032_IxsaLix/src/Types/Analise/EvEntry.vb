' Holds a named entry with its own cnt and per-year counts. GetAllYearsCummulated sums only the
' yearly cnt values and ignores the entry's own cnt.
Namespace Types.Analise
Public Class EvEntry
    Public nme As String
    Public cnt As Int64
    Public years As New List(Of EvEntryYears)
    Public ReadOnly Property GetAllYearsCummulated() As Int64
        Get
            Dim tmp As Int64 = 0
            Dim aYear As EvEntryYears
            For Each aYear In years
                tmp += aYear.cnt
            Next
            Return tmp
        End Get

    End Property
    Public Class EvEntryYears
        Public cnt As Int64
        Public year As Int64
    End Class
End Class
End Namespace
