''' <summary>
''' What frmCommentCompare shows of one patent: the document, the local comment and the server
''' comment with its user and time of change.
''' </summary>
Public Class DocumentCompareType
    Public famId As Long
    Public docId As Long
    Public memId As Long
    Public usrId As Long
    Public cc As String
    Public docNo As String
    Public title As String
    Public lclCmt As String
    Public svrCmt As String
    Public usrName As String
    Public lMod As Date
End Class
