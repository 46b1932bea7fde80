' Pairs a year with its count for year-based analyses.
Namespace Types.Analise
Public Class YearAnaliseEntry
    Public year As Int16
    Public cnt As Int64
End Class
End Namespace
