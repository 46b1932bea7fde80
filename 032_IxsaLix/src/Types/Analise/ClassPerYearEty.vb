' Holds per-year counts for one class entry keyed by id, with a use flag that defaults to False.
' GetAllYearsCummulated totals cnt across all years.
Namespace Types.Analise
Public Class ClassPerYearEty
    Public id As Int64
    Public years As New List(Of IpcYearEty)
    Public use As Boolean = False
    Public ReadOnly Property GetAllYearsCummulated() As Int64
        Get
            Dim tmp As Int64 = 0
            Dim aYear As IpcYearEty
            For Each aYear In years
                tmp += aYear.cnt
            Next
            Return tmp
        End Get

    End Property
    Public Class IpcYearEty
        Public year As Int16
        Public cnt As Int64
    End Class

End Class
End Namespace
