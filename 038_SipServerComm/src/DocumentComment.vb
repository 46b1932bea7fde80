Imports IxsaLix.Types
''' <summary>
''' Plain data holder; unset ids read 0, dates Date.MinValue, strings and users Nothing.
''' </summary>
Public Class DocumentComment
    Public CmtId As Long
    Public FamId As Long
    Public DocId As Long
    Public CC As String
    Public DocNo As String
    Public KD As String
    Public LMod As Date
    Public LModUsr As User
    Public CrDate As Date
    Public CrUsr As User
    Public StatId As Long
    Public Comment As String
End Class
