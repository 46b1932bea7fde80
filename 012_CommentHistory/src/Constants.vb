''' <summary>
''' The server procedures that DataDownload asks in one batch: the document comments and their
''' statuses, the family comment and the additional field values.
''' </summary>
Friend Class Constants
    Public Const cCRFamily As Integer = SipServerComm.ServerObject.Type.InDocComment
    Public Const cCRFamCmt As Integer = SipServerComm.ServerObject.Type.InCmt
    Public Const cCRDocField As Integer = SipServerComm.ServerObject.Type.InAddFldNew
End Class
