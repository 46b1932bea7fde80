Imports IxsaLix.Types
Imports IxsaLix.Data.XML
Imports IxsaLix.Search
Imports IxsaLix.Diagnostics

Public Class SipServerTreeAssign

#Region "Public Functions"

    ''' <summary>
    ''' Returns the raw reply listing one segment's members. isMemRequest True sends sgtid instead
    ''' of fstsgtid.
    ''' </summary>
    Public Function GetSegmentPatentsXML(usrId As Long, sgtId As Long) As String
        Dim reqStr As String = CreateXMLRequest(usrId, sgtId, True, False)
        Return SimpleInterface.GetServerResponse(ServerObject.Type.InGetPatLstFromSgt, reqStr)
    End Function

    Public Function GetSegmentPatents(usrId As Long, sgtId As Long) As Dictionary(Of Long, SipPatentMember)
        Return ServerResultParser.Parse(GetSegmentPatentsXML(usrId, sgtId))
    End Function

    ''' <summary>
    ''' This Function deassigns the given List of Famids from the given tie node
    ''' </summary>
    ''' <param name="usrId">id of the user who made the call</param>
    ''' <param name="sgtId">id of the tree node to which the members should be assigned</param>
    ''' <param name="ids">array of member/docids the contain the information to assign</param>
    ''' <returns>return flag which indicates if the call could be executed successfully</returns>
    ''' <remarks>the id can be if the docids the memids depending on the list content</remarks>
    Public Function DeAssignMemIds(usrId As Long, sgtId As Long, ids() As Long, ByRef resStr As String) As Boolean
        ' Every id becomes one fid row, and an empty array sends the info row alone.
        Dim xmlMng As New Manager
        xmlMng.AddTable("info")
        xmlMng.AddField("usrid")
        xmlMng.AddField("isNewVersion")
        xmlMng.AddField("sgtid")

        xmlMng.AddNew()
        xmlMng.ValNum("usrid") = usrId
        xmlMng.ValBool("isNewVersion") = True
        xmlMng.ValNum("sgtid") = sgtId

        xmlMng.AddTable("famidlst")
        xmlMng.AddField("fid")

        For Each tmpId As Long In ids
            xmlMng.AddNew()
            xmlMng.ValNum("fid") = tmpId
        Next

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.InDeassignFam, xmlMng.Source, resStr)
    End Function

    Public Function DeAssignMemIdsFromMembasedSegment(usrId As Long, sgtId As Long, ids() As Long, ByRef resStr As String) As Boolean
        ' Same request shape as AssignMemIdsToMembasedSegment, but with action 2. delCnt must
        ' equal the number of memsgt rows that follow.
        Dim xmlMng As New Manager
        xmlMng.AddTable("info")
        xmlMng.AddField("usrid")
        xmlMng.AddField("targetId")
        xmlMng.AddField("action")
        xmlMng.AddField("delCnt")

        xmlMng.AddNew()
        xmlMng.ValNum("usrid") = usrId
        xmlMng.ValNum("targetId") = sgtId
        xmlMng.ValNum("action") = 2
        xmlMng.ValNum("delCnt") = ids.Count

        xmlMng.AddTable("memsgt")
        xmlMng.AddField("memId")

        For Each tmpId As Long In ids
            xmlMng.AddNew()
            xmlMng.ValNum("memId") = tmpId
        Next

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.InMembasedSgt, xmlMng.Source, resStr)
    End Function

    ''' <summary>
    '''  Assign the given list of Members-Segment relations on the server. 
    '''  The passed array must therefore have the following structure: segmentid, memberid
    ''' </summary>
    ''' <param name="usrId">id of the user who made the call</param>
    ''' <param name="ids">multi dimensional array which contains segmentid, memberid pairs</param>
    ''' <returns>return flag which indicates if the call could be executed successfully</returns>
    Public Function AssignMemIds(usrId As Long, ids As Long(,), ByRef resStr As String) As Boolean

        ' ids must be an n by 2 array of segment id and member id pairs.
        Dim xmlMng As New Manager
        xmlMng.AddTable("info")
        xmlMng.AddField("usrid")
        xmlMng.AddField("isNewVersion")

        xmlMng.AddNew()
        xmlMng.ValNum("usrid") = usrId
        xmlMng.ValBool("isNewVersion") = True

        xmlMng.AddTable("famsgt")
        xmlMng.AddField("s")
        xmlMng.AddField("m")

        ' Length counts every element, so halving it gives the number of pairs. For example, 3
        ' pairs have Length 6, and the loop runs i = 0 to 2.
        For i As Long = 0 To ids.Length / 2 - 1
            xmlMng.AddNew()
            xmlMng.ValNum("s") = ids(i, 0)
            xmlMng.ValNum("m") = ids(i, 1)
        Next

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.InSetFamSgt, xmlMng.Source, resStr)
    End Function

    ''' <summary>
    '''  Assign the given list of Memids relations to the membased segment
    ''' </summary>
    ''' <param name="usrId">id of the user who made the call</param>
    ''' <param name="targetSgtId">id of the target segment</param>
    ''' <param name="ids">array of member ids which should be assigned to the segment</param>
    ''' <returns>return flag which indicates if the call could be executed successfully</returns>
    Public Function AssignMemIdsToMembasedSegment(usrId As Long, targetSgtId As Long, ids() As Long, ByRef resStr As String) As Boolean
        Dim xmlMng As New Manager
        xmlMng.AddTable("info")
        xmlMng.AddField("usrid")
        xmlMng.AddField("targetId")
        xmlMng.AddField("action")
        xmlMng.AddField("assignCnt")

        xmlMng.AddNew()
        xmlMng.ValNum("usrid") = usrId
        xmlMng.ValNum("targetId") = targetSgtId
        xmlMng.ValNum("action") = 1
        ' assignCnt matches the number of memsgt rows built below.
        xmlMng.ValNum("assignCnt") = ids.Length

        xmlMng.AddTable("memsgt")
        xmlMng.AddField("memId")

        For i As Long = 0 To ids.Length - 1
            xmlMng.AddNew()
            xmlMng.ValNum("memId") = ids(i)
        Next

        Return SimpleInterface.ExecuteProcess(ServerObject.Type.InMembasedSgt, xmlMng.Source, resStr)
    End Function

    ''' <summary>
    ''' Passes sgtId 0 and a tree request, so fstsgtid and lvlcnt are both sent as 0.
    ''' </summary>
    Private Function CreateXMLRequest(ByVal usrId As Long, ByVal ignorePms As Boolean) As String
        Return CreateXMLRequest(usrId, 0, False, ignorePms)
    End Function

    ''' <summary>
    ''' With isMemRequest True, asks for a segment's members by sgtid and leaves lvlcnt unset.
    ''' Otherwise sends fstsgtid, with lvlcnt 1 when sgtId &gt; 0 and 0 for the top. misspar is
    ''' always True.
    ''' </summary>
    Public Shared Function CreateXMLRequest(ByVal usrId As Long, ByVal sgtId As Long, ByVal isMemRequest As Boolean, ByVal ignorePms As Boolean) As String

        Dim xmlMng As New Manager

        xmlMng.AddTable("info")
        xmlMng.AddField("usrId")
        xmlMng.AddField("lvlcnt")
        xmlMng.AddField("misspar")
        xmlMng.AddField("ignorepms")

        If isMemRequest Then
            xmlMng.AddField("sgtid")
        Else
            xmlMng.AddField("fstsgtid")
        End If

        xmlMng.AddNew()
        xmlMng.ValNum("usrId") = usrId
        xmlMng.ValBool("misspar") = True
        xmlMng.ValBool("ignorepms") = ignorePms

        If isMemRequest Then
            xmlMng.ValNum("sgtid") = sgtId
        Else
            If sgtId > 0 Then
                xmlMng.ValNum("fstsgtid") = sgtId
                xmlMng.ValNum("lvlcnt") = 1
            Else
                xmlMng.ValNum("fstsgtid") = 0
                xmlMng.ValNum("lvlcnt") = 0
            End If
        End If

        Return xmlMng.Source

    End Function

#End Region

End Class
