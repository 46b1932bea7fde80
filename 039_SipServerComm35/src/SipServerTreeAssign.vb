' Builds XML requests that read, assign and de-assign segment members on the server, and sends
' them through the SimpleInterface given to the constructor. Each public method fills a Manager
' with an "info" table of user id and control values. Where ids are involved, it adds a second
' table with one row per id, then passes Manager.Source to ExecuteProcess or GetServerResponse.
' Assign and de-assign calls return the Boolean from ExecuteProcess and hand the server's reply
' back through resStr. The shared CreateXMLRequest is also used by SipServerTreeSegment to build
' its segment tree requests.
Imports System.Collections.Generic
Imports IxsaLix.Data.XML
Imports MsgComp

Public Class SipServerTreeAssign

    ''' <summary>
    ''' All server traffic of this class goes through this one instance.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    Public Function GetSegmentPatentsXML(ByVal usrId As Long, _
                                      ByVal sgtId As Long) As String

        ' With isMemRequest True the request carries sgtid instead of fstsgtid, and lvlcnt is left
        ' unwritten.
        Dim xmlReq As String = CreateXMLRequest(usrId, sgtId, True, False)
        Return meSimpleItf.GetServerResponse(ServerObject.Type.InGetPatLstFromSgt, xmlReq)

    End Function
    Public Function GetSegmentPatents(ByVal usrId As Long, _
                                      ByVal sgtId As Long) As Dictionary(Of Long, SipPatentMember)

        ' The raw reply from GetSegmentPatentsXML goes straight to ServerResultParser.Parse, which
        ' yields a dictionary keyed by Long.
        Return ServerResultParser.Parse(GetSegmentPatentsXML(usrId, sgtId))

    End Function

    ''' <summary>
    ''' Writes one famidlst row per id for the given segment; an empty ids array still sends the
    ''' info row, with no famidlst rows.
    ''' </summary>
    Public Function DeAssignMemIds(ByVal usrId As Long, _
                                   ByVal sgtId As Long, _
                                   ByVal ids() As Long, _
                                   ByRef resStr As String) As Boolean

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("isNewVersion")
        xmlManager.AddField("sgtid")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValBool("isNewVersion") = True
        xmlManager.ValNum("sgtid") = sgtId

        xmlManager.AddTable("famidlst")
        xmlManager.AddField("fid")

        For Each mItm As Long In ids
            xmlManager.AddNew()
            xmlManager.ValNum("fid") = mItm
        Next

        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InDeassignFam, xmlManager.Source, resStr)

    End Function
    Public Function DeAssignMemIdsFromMembasedSegment(ByVal usrId As Long, _
                                   ByVal sgtId As Long, _
                                   ByVal ids() As Long, _
                                   ByRef resStr As String) As Boolean

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("targetId")
        xmlManager.AddField("action")
        xmlManager.AddField("delCnt")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("targetId") = sgtId
        ' Action 2 is used here for removal and action 1 in AssignMemIdsToMembasedSegment; delCnt
        ' equals the number of memsgt rows written below, so three ids give delCnt 3 and three
        ' rows.
        xmlManager.ValNum("action") = 2
        xmlManager.ValNum("delCnt") = ids.Count

        xmlManager.AddTable("memsgt")
        xmlManager.AddField("memId")

        For Each mItm As Long In ids
            xmlManager.AddNew()
            xmlManager.ValNum("memId") = mItm
        Next

        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InMembasedSgt, xmlManager.Source, resStr)

    End Function
    ''' <summary>
    ''' ids is expected to have exactly two columns: column 0 of each row goes to field s and column
    ''' 1 to field m.
    ''' </summary>
    Public Function AssignMemIds(ByVal usrId As Long, _
                                 ByVal ids(,) As Long, _
                                 ByRef resStr As String) As Boolean

        Dim xmlManager As New Manager

        Dim i As Long = 0

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("isNewVersion")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValBool("isNewVersion") = True

        xmlManager.AddTable("famsgt")

        xmlManager.AddField("s")
        xmlManager.AddField("m")


        ' Length counts every element of the 2-D array, so halving it gives the row count: a 3x2
        ' array has Length 6, and the loop runs i = 0 to 2.
        For i = 0 To (ids.Length / 2) - 1

            xmlManager.AddNew()
            xmlManager.ValNum("s") = ids(i, 0)
            xmlManager.ValNum("m") = ids(i, 1)

        Next


        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InSetFamSgt, xmlManager.Source, resStr)

    End Function
    Public Function AssignMemIdsToMembasedSegment(ByVal usrId As Long, _
                                                  ByVal targetSgtId As Long, _
                                                  ByVal ids() As Long, _
                                                  ByRef resStr As String) As Boolean

        Dim xmlManager As New Manager

        Dim i As Long = 0

        xmlManager.AddTable("info")
        xmlManager.AddField("usrid")
        xmlManager.AddField("targetId")
        xmlManager.AddField("action")
        xmlManager.AddField("assignCnt")

        xmlManager.AddNew()
        xmlManager.ValNum("usrid") = usrId
        xmlManager.ValNum("targetId") = targetSgtId
        xmlManager.ValNum("action") = 1
        ' assignCnt matches the number of memsgt rows written below.
        xmlManager.ValNum("assignCnt") = ids.Length

        xmlManager.AddTable("memsgt")

        xmlManager.AddField("memId")

        For i = 0 To (ids.Length - 1)
            xmlManager.AddNew()
            xmlManager.ValNum("memId") = ids(i)
        Next

        Return meSimpleItf.ExecuteProcess(ServerObject.Type.InMembasedSgt, xmlManager.Source, resStr)

    End Function


    '*******************************************************************************************************
    '*******************************************************************************************************
    '*******************************************************************************************************
    Private Function CreateXMLRequest(ByVal usrId As Long, _
                                      ByVal ignorePms As Boolean) As String

        ' Whole-tree form: sgtId 0 with isMemRequest False produces fstsgtid 0 and lvlcnt 0.
        Return CreateXMLRequest(usrId, 0, False, ignorePms)

    End Function
    ''' <summary>
    ''' Shared so other classes can build the same request; the info row always has usrId, lvlcnt,
    ''' misspar and ignorepms, plus either sgtid or fstsgtid.
    ''' </summary>
    Public Shared Function CreateXMLRequest(ByVal usrId As Long, _
                                            ByVal sgtId As Long, _
                                            ByVal isMemRequest As Boolean, _
                                            ByVal ignorePms As Boolean) As String

        Dim xmlManager As New Manager

        xmlManager.AddTable("info")
        xmlManager.AddField("usrId")
        xmlManager.AddField("lvlcnt")
        xmlManager.AddField("misspar")
        xmlManager.AddField("ignorepms")

        If isMemRequest Then
            xmlManager.AddField("sgtid")
        Else
            xmlManager.AddField("fstsgtid")
        End If


        xmlManager.AddNew()

        xmlManager.ValNum("usrId") = usrId
        ' misspar is always True, while ignorepms follows the caller.
        xmlManager.ValBool("misspar") = True
        xmlManager.ValBool("ignorepms") = ignorePms

        ' There are three cases: a member request sets sgtid only and leaves lvlcnt unwritten; a
        ' positive sgtId such as 42 gives fstsgtid 42 and lvlcnt 1; zero or a negative id gives
        ' fstsgtid 0 and lvlcnt 0.
        If isMemRequest Then
            xmlManager.ValNum("sgtid") = sgtId

        ElseIf sgtId > 0 Then
            xmlManager.ValNum("fstsgtid") = sgtId
            xmlManager.ValNum("lvlcnt") = 1

        Else
            xmlManager.ValNum("fstsgtid") = 0
            xmlManager.ValNum("lvlcnt") = 0

        End If

        Return xmlManager.Source

    End Function


End Class
