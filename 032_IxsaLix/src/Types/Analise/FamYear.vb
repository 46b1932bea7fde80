' Pairs a family id with its priority year.
Namespace Types.Analise
Public Class FamYear
    Public FamId As Int64
    Public PrioYear As Int16
End Class
End Namespace
