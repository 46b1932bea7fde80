' A plain record of a family id and a comment string, with two User and DateTime pairs.
Imports IxsaLix.Types

Public Class FamilyComment
    Public FamId As Long
    Public Comment As String
    Public LastModified As DateTime
    Public Created As DateTime
    Public LastModUser As User
    Public CreationUser As User
End Class
