' Holds a family id's comment text with creation and modification times and users; the constructor
' sets only the id and text.
Imports IxsaLix.Types

Public Class FamilyComment
    Public FamId As Long
    Public Comment As String
    Public LastModified As Date
    Public Created As Date
    Public LastModUser As User
    Public CreationUser As User

    Public Sub New(ByVal inFamId As Long, ByVal inComment As String)
        FamId = inFamId
        Comment = inComment
    End Sub
End Class
