' Holds a classification export row, whose TotalCnt is text, and a named option.
Namespace Types.Analise
Public Class ClassificationExport
    Public Cls As String
    Public Dsc As String
    Public Cnt As Int64
    Public TotalCnt As String
End Class

Public Class Options
    Public nme As String
    Public id As Int64
    Public hex As String
End Class

End Namespace
