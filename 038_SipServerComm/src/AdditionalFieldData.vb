' Holds one additional-field value with its field, document and member ids and the user and time
' of its last change; the constructor sets every field.
Imports IxsaLix.Types
Public Class AdditionalFieldData
    Public FldId As Long
    Public DocId As Long
    Public MemId As Long
    Public LModUser As User
    Public LModTime As Date
    Public Value As String

    Public Sub New(ByVal inFldId As Long, ByVal inValue As String, ByVal inDocId As Long, ByVal inMemId As Long, ByVal inLModUser As User, ByVal inLModTime As Date)
        FldId = inFldId
        Value = inValue
        DocId = inDocId
        MemId = inMemId
        LModUser = inLModUser
        LModTime = inLModTime
    End Sub
End Class
