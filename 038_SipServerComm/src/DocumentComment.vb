Imports IxsaLix.Types
''' <summary>
''' Plain data holder; unset ids read 0, dates Date.MinValue, strings and users Nothing.
''' </summary>
Public Class DocumentComment
    ''' <summary>
    ''' Holds one comment on a document with its family id, status and audit fields; the longer
    ''' constructor fills the core fields through the shorter one.
    ''' </summary>
    Public CmtId As Long
    Public FamId As Long
    Public DocId As Long
    ''' <summary>
    ''' Neither constructor sets CC, DocNo or KD, so they are assigned only through these public
    ''' fields.
    ''' </summary>
    Public CC As String
    Public DocNo As String
    Public KD As String
    Public LMod As Date
    Public LModUsr As User
    Public CrDate As Date
    Public CrUsr As User
    Public StatId As Long
    Public Comment As String

    ''' <summary>
    ''' Arguments take the document id before the family id, though FamId is declared first.
    ''' </summary>
    Public Sub New(ByVal inCmtId As Long, ByVal inDocId As Long, ByVal inFamId As Long, ByVal inStatId As Long, ByVal inComment As String)
        CmtId = inCmtId
        DocId = inDocId
        FamId = inFamId
        StatId = inStatId
        Comment = inComment
    End Sub

    Public Sub New(ByVal inCmtId As Long, ByVal inDocId As Long, ByVal inFamId As Long, ByVal inStatId As Long, ByVal inComment As String, ByVal inLMod As Date, ByVal inLModUsr As User, ByVal inCrDate As Date, ByVal inCrUsr As User)
        ' Delegating fills the five core fields before the audit dates and users are set.
        Me.New(inCmtId, inDocId, inFamId, inStatId, inComment)
        LMod = inLMod
        LModUsr = inLModUsr
        CrDate = inCrDate
        CrUsr = inCrUsr
    End Sub
End Class
