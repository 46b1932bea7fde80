' A plain record of public fields: a Comment string with comment, family and document ids, three
' text codes, a status id and three DateTime fields, two of them paired with a User.
Imports IxsaLix.Types

Public Class DocumentComment
    Public CmtId As Long

    Public FamId As Long
    Public DocId As Long

    Public CC As String
    Public DocNo As String
    Public KD As String
    Public LMod As DateTime

    Public LModUsr As User
    Public CrDate As DateTime
    Public CrUsr As User

    Public StatId As Long

    Public Comment As String
End Class
