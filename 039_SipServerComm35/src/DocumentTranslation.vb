''' <summary>
'''  A helper class to store a translated document
''' </summary>
Public Class DocumentTranslation
    ''' <summary>
    ''' Stays NONE when the reply is invalid or carries no "info" row.
    ''' </summary>
    Public Status As DocTranslationStat = DocTranslationStat.NONE
    Public Title As String = ""
    Public [Abstract] As String = ""
    Public Claims As String = ""
    Public Description As String = ""
End Class

''' <summary>
'''  Do the translation on the server. This means send a request to the server and return
'''  the result.
''' </summary>
Public Class ServerDocTranslation
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    ''' <summary>
    ''' Sends one request built by CreateReqXML and fills a new DocumentTranslation from the reply.
    ''' If the reply is invalid or a table is empty, the matching fields keep their defaults (NONE
    ''' and empty strings), so a result is always returned instead of an error.
    ''' </summary>
    Public Function GetTranslation(ByVal docId As Long, ByVal targetLng As String, ByVal usrId As Long, ByVal reloadIfFailed As Boolean) As DocumentTranslation
        Dim res As New DocumentTranslation
        Dim response As String = meSimpleItf.GetServerResponse(ServerObject.Type.SBOTranslateFullText, _
                        CreateReqXML(docId, targetLng, usrId, reloadIfFailed))

        Dim mng As New IxsaLix.Data.XML.Manager(response)
        If mng.IsValid Then
            If mng.SetTable("info") AndAlso Not mng.EOF Then
                res.Status = mng.ValNum("status")
            End If
            ' The four text fields come only from the first "FullText" row; any later rows are
            ' ignored.
            If mng.SetTable("FullText") AndAlso Not mng.EOF Then
                res.Title = mng.ValStr("title").Trim
                res.Abstract = mng.ValStr("abst").Trim
                res.Claims = mng.ValStr("clm").Trim
                res.Description = mng.ValStr("dsc").Trim
                ' Trim runs before CorrectFT, so whitespace that appears only after entity
                ' conversion or tag removal is kept.
                CorrectFT(res.Title)
                CorrectFT(res.Abstract)
                CorrectFT(res.Claims)
                CorrectFT(res.Description)
            End If
        End If
        mng.Clear()

        Return res
    End Function

    ''' <summary>
    ''' Replaces the caller's field in place through ByRef. Entity conversion runs first, and tag
    ''' removal then works on the converted text.
    ''' </summary>
    Private Sub CorrectFT(ByRef ft As String)
        ft = IxsaLix.Data.XML.EntityConverter.Convert(ft, True)
        ft = IxsaLix.Data.XML.EntityConverter.RemoveXMLTags(ft)
    End Sub

    ''' <summary>
    ''' The request is a single "info" row holding the user id, the document id, the target language
    ''' and the reload flag.
    ''' </summary>
    Private Function CreateReqXML(ByVal docId As Long, ByVal targetLng As String, ByVal usrId As Long, ByVal reloadIfFailed As Boolean) As String
        Dim mng As New IxsaLix.Data.XML.Manager

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("docid")
        mng.AddField("lng")
        mng.AddField("reloadiffailed")

        mng.AddNew()
        mng.ValNum("usrid") = usrId
        mng.ValNum("docid") = docId
        mng.ValStr("lng") = targetLng
        mng.ValBool("reloadiffailed") = reloadIfFailed

        Return mng.Source
    End Function

End Class
