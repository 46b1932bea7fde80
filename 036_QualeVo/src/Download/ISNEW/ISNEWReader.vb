' Reads the ImageInfo XML from ISNEWClient.DocumentInquiry into an OPS load item and returns an
' error object. The result defaults to "document not found". It becomes ERR_NONE only after a
' valid document with at least one ImageInfo row has been copied into the item.
Imports IxsaLix.Data.XML

Namespace Download.ISNEW
Public Class ISNEWReader
    Friend Function ReadDocumentInqueryResponse(ByRef sres As String, ByRef opat As Ops.OpsLoadItem) As Ops.OpsException
        Dim xmlCtrl As New Manager(sres)
        Dim res As New Ops.OpsException

        res.pat = opat
        res.num = LoadException.ERR_REQUESTEDDOCNOTFOUND

        ' All three tests must pass, so an invalid string, a missing table or an empty table all
        ' leave the item untouched and the error set to not found.
        If xmlCtrl.IsValid AndAlso xmlCtrl.SetTable("ImageInfo") AndAlso Not xmlCtrl.EOF Then
            ' This source has no link, system or format, so these fields are blanked rather than
            ' left from an earlier load.
            opat.eLink = ""
            opat.eSystem = ""
            opat.eFormat = ""
            opat.pgCnt = xmlCtrl.ValNum("count")
            opat.repPos = xmlCtrl.ValNum("report")
            opat.bibPos = xmlCtrl.ValNum("bib")
            opat.abstPos = xmlCtrl.ValNum("abst")
            opat.clmPos = xmlCtrl.ValNum("clm")
            opat.dscPos = xmlCtrl.ValNum("dsc")
            opat.figPos = xmlCtrl.ValNum("fig")

            res.num = Ops.OpsException.ERR_NONE
        End If

        Return res
    End Function

End Class
End Namespace
