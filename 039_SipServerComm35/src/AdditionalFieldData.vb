' A plain record of public fields: three Long ids, a string Value, and a User with a DateTime.
Imports IxsaLix.Types

Public Class AdditionalFieldData
    Public FldId As Long
    Public DocId As Long
    Public MemId As Long
    Public LModUser As User
    Public LModTime As DateTime
    Public Value As String
End Class
