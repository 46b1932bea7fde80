Imports IxsaLix.Types

''' <summary>
''' Unset dates stay Date.MinValue and unset users stay Nothing.
''' </summary>
Public Class FamilyComment
    Public FamId As Long
    Public Comment As String
    Public LastModified As Date
    Public Created As Date
    Public LastModUser As User
    Public CreationUser As User
End Class
