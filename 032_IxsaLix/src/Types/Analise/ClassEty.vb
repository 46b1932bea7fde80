' Holds one classification code's count, a maximum and a use flag.
Namespace Types.Analise
Public Class ClassEty
    Public ipc As String
    Public cnt As Int32
    Public max As Int32
    Public use As Boolean
End Class

End Namespace
