' Holds one country's numeric id, name and count.
Namespace Types.Analise
Public Class CountrySimple
    Public ccId As Int16
    Public cnt As Int32
    Public ccNme As String
End Class
End Namespace
