' Builds comment requests and sends every one of them under the InCmt object type. A flag in the
' "info" row tells them apart: isgetcmtlst asks for a document list, getcmt for one member, and
' issrch runs a search. GetCommentList and ExecuteFamCmtSearch return the raw reply. GetComment
' passes the reply through ParseServerResponse to pull out a single comment. The request builders
' and the parser are Shared and need no SimpleInterface.
Imports IxsaLix.Data.XML

Public Class ServerFamComment
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    ''' <summary>
    ''' usrId arrives as text and is converted with CLng, which throws for non-numeric input.
    ''' </summary>
    Public Function GetCommentList(ByVal usrId As String, ByVal docLst() As Long) As String
        Dim req As String = GetCommentListXML(CLng(usrId), docLst)
        Return meSimpleItf.GetServerResponseF(ServerObject.Type.InCmt, req, False)
    End Function

    Public Function GetComment(ByVal usrId As Long, ByVal memId As Long) As String
        Dim req As String = GetFamCommentXML(usrId, memId)
        Return ParseServerResponse(meSimpleItf.GetServerResponseF(ServerObject.Type.InCmt, req, False))
    End Function

    ''' <summary>
    ''' Returns the "cmt" field of the first "cmtlst" row. It returns an empty string when the XML
    ''' is invalid or the table is missing or empty.
    ''' </summary>
    Public Shared Function ParseServerResponse(ByVal xml As String) As String
        Dim res As String
        Dim mng As New Manager(xml)
        res = ""
        If mng.IsValid AndAlso mng.SetTable("cmtlst") AndAlso Not mng.EOF Then
            res = mng.ValStr("cmt")
        End If
        Return res
    End Function

    Public Function ExecuteFamCmtSearch(ByVal xmlCond As String, ByVal usrId As Long) As String
        Return meSimpleItf.GetServerResponse(ServerObject.Type.InCmt, GetFamCmtSrchXml(xmlCond, usrId))
    End Function

    ''' <summary>
    ''' xmlCond is placed unchanged into the "cond" field of the single "info" row.
    ''' </summary>
    Private Function GetFamCmtSrchXml(ByVal xmlCond As String, ByVal usrId As Long) As String
        Dim mng As New Manager

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("issrch")
        mng.AddField("cond")

        mng.AddNew()
        mng.ValStr("usrid") = CStr(usrId)
        mng.ValStr("issrch") = "true"
        mng.ValStr("cond") = xmlCond

        Return mng.Source
    End Function

    ''' <summary>
    ''' docLst must not be Nothing. An empty array yields a "doclst" table with no rows.
    ''' </summary>
    Public Shared Function GetCommentListXML(ByVal usrId As Long, ByVal docLst() As Long) As String
        Dim mng As New Manager

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("isgetcmtlst")

        mng.AddNew()
        mng.ValNum("usrid") = usrId
        mng.ValBool("isgetcmtlst") = True

        mng.AddTable("doclst")
        mng.AddField("docid")
        For Each d As Long In docLst
            mng.AddNew()
            mng.ValNum("docid") = d
        Next

        Return mng.Source
    End Function

    Public Shared Function GetFamCommentXML(ByVal usrId As Long, ByVal memId As Long) As String
        Dim mng As New Manager

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("getcmt")

        mng.AddNew()
        mng.ValStr("usrid") = CStr(usrId)
        mng.ValStr("getcmt") = "true"

        mng.AddTable("memlst")
        mng.AddField("memid")
        mng.AddNew()
        mng.ValNum("memid") = memId

        Return mng.Source
    End Function
End Class
