' Builds comment queries and sends them to the server with the InCmt request type: a comment list
' for documents, one member's comment, and a search with caller-supplied conditions. Each public
' call pairs one XML builder with one SimpleInterface call. Only GetComment parses the reply,
' through ParseServerResponse; GetCommentList and ExecuteFamCmtSearch return the raw response XML.
' Every method except GetCommentList is Shared.
#Region " Imports "

#End Region

Public Class ServerFamComment

#Region " Public methods "

    ''' <summary>
    ''' usrId arrives as text and is converted with CLng, which throws for text that is not a
    ''' number, such as "".
    ''' </summary>
    Public Function GetCommentList(ByVal usrId As String, ByVal docLst() As Int64) As String
        Dim xmlCond As String = GetCommentListXML(CLng(usrId), docLst)

        Return SimpleInterface.GetServerResponseF(ServerObject.Type.InCmt, xmlCond, False)
    End Function

    Public Shared Function GetComment(ByVal usrId As Int64, ByVal memId As Int64) As String
        Dim xmlCond As String = GetFamCommentXML(usrId, memId)

        Return ParseServerResponse(SimpleInterface.GetServerResponseF(ServerObject.Type.InCmt, xmlCond, False))
    End Function

    ''' <summary>
    ''' Returns the "cmt" value of the first "cmtlst" row only, and "" when the XML is invalid or
    ''' the table is missing or empty.
    ''' </summary>
    Public Shared Function ParseServerResponse(ByVal xml As String) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager(xml)
        Dim cmt As String = ""

        If xmlMan.IsValid Then
            If xmlMan.SetTable("cmtlst") Then
                If Not xmlMan.EOF Then
                    cmt = xmlMan.ValStr("cmt")
                End If
            End If
        End If

        Return cmt

    End Function


    ''' <summary>
    ''' The caller's condition XML is placed as a string value in the "cond" field of a single
    ''' "info" row marked issrch.
    ''' </summary>
    Public Shared Function ExecuteFamCmtSearch(ByVal xmlCond As String, ByVal usrId As Int64) As String
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InCmt, GetFamCmtSrchXml(xmlCond, usrId))
    End Function

#End Region


#Region "Private Methods"


    Private Shared Function GetFamCmtSrchXml(ByVal xmlCond As String, ByVal usrId As Int64) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrid")
        xmlMan.AddField("issrch")
        xmlMan.AddField("cond")

        xmlMan.AddNew()
        xmlMan.ValStr("usrid") = CStr(usrId)
        xmlMan.ValStr("issrch") = "true"
        xmlMan.ValStr("cond") = xmlCond

        Return xmlMan.Source

    End Function

    ''' <summary>
    ''' docLst must not be Nothing, since For Each over Nothing throws. It adds one "doclst" row per
    ''' id in array order, and an empty array gives an empty table.
    ''' </summary>
    Public Shared Function GetCommentListXML(ByVal usrId As Int64, ByVal docLst() As Int64) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrid")
        xmlMan.AddField("isgetcmtlst")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = usrId
        xmlMan.ValBool("isgetcmtlst") = True

        xmlMan.AddTable("doclst")
        xmlMan.AddField("docid")

        For Each nr As Int64 In docLst
            xmlMan.AddNew()
            xmlMan.ValNum("docid") = nr
        Next

        Return xmlMan.Source
    End Function

    ''' <summary>
    ''' Asks for exactly one member: the user id is sent as text and the member id as a number in a
    ''' one-row "memlst" table.
    ''' </summary>
    Public Shared Function GetFamCommentXML(ByVal usrId As Int64, ByVal memId As Int64) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrid")
        xmlMan.AddField("getcmt")

        xmlMan.AddNew()
        xmlMan.ValStr("usrid") = CStr(usrId)
        xmlMan.ValStr("getcmt") = "true"

        xmlMan.AddTable("memlst")
        xmlMan.AddField("memid")

        xmlMan.AddNew()
        xmlMan.ValNum("memid") = memId

        Return xmlMan.Source
    End Function

#End Region
End Class
