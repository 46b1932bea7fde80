' Picks the parser for an inquiry answer: the new image server's reader when that server is in
' use, and otherwise a reader chosen by the five-character prefix. For example, "REST:<xml>" goes
' to the REST reader as "<xml>", and any unprefixed answer becomes ERR_REQUESTFAILED carrying the
' raw text. Retrieval answers always use the REST reader.
Imports QualeVo.Download.ISNEW
Namespace Download.Ops
Friend Class OpsReader
    Public Function ReadDocumentInqueryResponse(ByRef sres As String, ByRef opat As OpsLoadItem) As OpsException
        Dim oex As New OpsException        
        If DorviRenGlob.UseNewImageServer Then
            Dim oReader As New ISNEW.ISNEWReader
            Return oReader.ReadDocumentInqueryResponse(sres, opat)
        Else
            If sres.StartsWith("REST:") Then
                Dim oReader As New OpsRESTReader
                Return oReader.ReadDocumentInqueryResponse(sres.Substring(5), opat)
            ElseIf sres.StartsWith("SOAP:") Then
                Return New OpsSOAPReader().ReadDocumentInqueryResponse(sres.Substring(5), opat)
            Else
                oex.num = OpsException.ERR_REQUESTFAILED
                oex.param = sres
                oex.pat = opat
                Return oex
            End If
        End If
    End Function

    Public Function ReadDocumentRetrievalResponse(ByRef sres As String, ByRef bAtt() As Byte, ByRef opat As OpsLoadItem, ByRef lrpgno As Integer)
        Dim oReader As New OpsRESTReader
        Return oReader.ReadDocumentRetrievalResponse(sres, bAtt, opat, lrpgno)
    End Function
End Class
End Namespace
