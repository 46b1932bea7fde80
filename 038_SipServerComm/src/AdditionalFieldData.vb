Imports IxsaLix.Types
''' <summary>
''' Value is kept as a String; an unset LModUser stays Nothing.
''' </summary>
Public Class AdditionalFieldData
    Public FldId As Long
    Public DocId As Long
    Public MemId As Long
    Public LModUser As User
    Public LModTime As Date
    Public Value As String
End Class
