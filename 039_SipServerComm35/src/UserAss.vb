' Client-side access to user-defined groups of terms and applicants held on a server. Each public
' operation builds a small request XML whose info table carries the user id and a numeric action
' code. It sends that request through the inherited m_svr.ExecuteProcess, under
' ServerObject.Type.UserAss, or ServerObject.Type.SBOAssCls for searches, and reads the reply back
' from the string passed in. Write operations then check a status row, while read operations parse
' the reply tables into the nested UserAssGroup, Ass, SipStdTerm, SipStdRef and GroupAndAss
' objects. UserAssGroup, Ass and SipStdTerm keep the UserAss that built them, so their getters
' send further requests with the same server interface and user id. Parsers index objects from
' earlier tables by id so that rows of later tables can be attached to them, which makes the order
' in which tables are read matter.
Imports IxsaLix
Imports IxsaLix.Data
Imports IxsaLix.Data.XML
Imports IxsaLix.Jobs.FactsProcesses

''' <summary>
''' holds List of assTerm
''' </summary>
Public Class UserAss
    Inherits ServerCommClass
    ''' <summary>
    ''' Stores the given server interface and user id; every request built later reads m_userId, so
    ''' this is the constructor to use when the caller already knows the user.
    ''' </summary>
    Public Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        MyBase.New()
        Me.m_svr = simpleItf
        Me.m_userId = usrId
    End Sub
    ''' <summary>
    ''' Creates its own SimpleInterface and assigns no user id here; GetAssFromAgids uses this
    ''' constructor and sets UserId before calling GetDetails.
    ''' </summary>
    Public Sub New()
        Me.m_svr = New SimpleInterface
    End Sub

    ''' <summary>
    ''' Sends action 20 with the auid rows and returns the raw reply without parsing it or calling
    ''' CheckUsrId; GetAtTermsByAuId is the caller that turns this reply into SipStdTerm objects
    ''' through ParseTerms.
    ''' </summary>
    Public Function GetTermAuidXML(ByVal auids As List(Of Int64)) As String
        Dim errCode As Int64
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetTermAuidXMLXML(auids, m_userId), rtn, errCode)
        Return rtn
    End Function

    ''' <summary>
    ''' Get all groups
    ''' </summary>
    ''' <param name="loadEnireTree">if true then will load inherited groups and their assterms</param>
    ''' <remarks>The sub groups are not se yet Use Getdetails to get subgroups of parent groups.</remarks>
    Public Function GetAll(Optional ByVal loadEnireTree As Object = False) As UserAssGroup()
        ' Two paths: with loadEnireTree the groups come from the action 5 request and ParseGroups,
        ' otherwise from action 1 and ParseAssGroups; only the second path reads the permission
        ' field, so IsPublic is False for every group on the first path.
        CheckUsrId()
        Dim AssGLst As String
        ' The parameter is typed Object, so its value is converted to Boolean for this test; a
        ' plain True or False behaves as expected.
        If loadEnireTree Then
            AssGLst = GetGroupsXMLFromServer(True, True)
            Return ParseGroups(AssGLst)
        End If
        Dim errCode As Int64
        AssGLst = ""
        ' The reply is read from AssGLst after the call; errCode is passed but not examined, so a
        ' server error surfaces only as invalid or unexpected XML in the parser.
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetAllAssGroupsXML(m_userId), AssGLst, errCode)

        Return ParseAssGroups(AssGLst)

    End Function

    ''' <summary>
    ''' Turns the action 1 reply into groups, one per row of the userassgrp table, in row order;
    ''' each group keeps a reference to this UserAss so its GetAss and GetSipStdTerms can send their
    ''' own requests later.
    ''' </summary>
    Protected Function ParseAssGroups(ByVal inXml As String) As UserAssGroup()
        Dim xmlMngr As New Data.XML.Manager(inXml)
        If xmlMngr.IsValid Then
            Dim AsssLst As New List(Of UserAssGroup)
            ' A reply that parses as XML but lacks the userassgrp table is treated the same as
            ' unparsable XML and raises an exception instead of returning an empty array.
            If xmlMngr.SetTable("userassgrp") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False
                Dim asgrp As UserAssGroup
                Dim id As Int64
                Dim name As String
                Dim pms As Int64
                Dim ispublic As Boolean = False

                id = xmlMngr.ValNum("id")
                name = xmlMngr.ValStr("name")
                pms = xmlMngr.ValNum("permission")
                ' Only a permission value of exactly 1 marks a group public; 0, 2 or any other
                ' number leaves IsPublic False.
                If pms = 1 Then
                    ispublic = True
                End If
                asgrp = New UserAssGroup(id, ispublic, name, Me)
                AsssLst.Add(asgrp)
                xmlMngr.MoveNext()
            End While
            Return AsssLst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function

    ''' <summary>
    ''' Sends action 2 for one group id and returns its members as Ass objects; there is no caching,
    ''' so each call, including every UserAssGroup.GetAss, makes a new server round trip.
    ''' </summary>
    Public Function GetDetails(ByVal agid As Int64) As Ass()
        CheckUsrId()
        Dim errCode As Int64
        Dim assSubGLst As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetAssGroupXML(m_userId, agid), assSubGLst, errCode)
        Return ParseDetails(assSubGLst)
    End Function

    ''' <summary>
    ''' Reads the assunis table of the action 2 reply into Ass objects, taking the id from auid and
    ''' the display name from the ass field, and keeps duplicates because no dictionary is used
    ''' here.
    ''' </summary>
    Protected Function ParseDetails(ByVal inXml As String) As Ass()
        Dim xmlMngr As New Data.XML.Manager(inXml)
        If xmlMngr.IsValid Then
            Dim asslst As New List(Of Ass)
            xmlMngr.SetTable("assunis")
            While xmlMngr.EOF = False


                Dim assa As Ass
                Dim auid As Int64
                Dim assName As String
                auid = xmlMngr.ValNum("auid")
                assName = xmlMngr.ValStr("ass")
                assa = New Ass(Me, auid, assName)
                asslst.Add(assa)
                xmlMngr.MoveNext()
            End While
            Return asslst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function

    ''' <summary>
    ''' Passes an empty auid list, so the two-argument form sends only the create request and never
    ''' the follow-up AddToGrp request.
    ''' </summary>
    Public Function CreateNew(ByVal groupName As String, ByVal netwPms As Int64) As Int64
        Dim auidLst As New List(Of Int64)
        Return CreateNew(groupName, netwPms, auidLst)
    End Function

    ''' <summary>
    ''' Creates the group first with action 3, reads the new group id from the assgroup table of the
    ''' reply, and only then adds the given auids with a second request, because AddToGrp needs that
    ''' id.
    ''' </summary>
    Public Function CreateNew(ByVal groupName As String, ByVal netwPms As Int64, ByVal auIdList As List(Of Int64)) As Int64
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetSaveAssGroupXml(m_userId, groupName, netwPms), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        Dim grpid As Int64
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("assgroup")
            grpid = xmlMngr.ValNum("id")
            ' CheckStatus is given the expected status word CREATED for this reply; the add below
            ' runs only after this check returns.
            Me.CheckStatus(xmlMngr, "CREATED")
        Else
            Throw New Exception(rtn)
        End If
        ' An empty list skips the second request; for a list such as {10, 11} one AddToGrp call
        ' sends both auids as assrel rows in a single action 6 request.
        If auIdList.Count > 0 Then
            AddToGrp(grpid, auIdList)
        End If
        Return grpid
    End Function

    ''' <summary>
    ''' Renames a group on the server and can change its network permission in the same action 10
    ''' request; UserAssGroup objects already handed out are not changed, so a caller holding one
    ''' calls its onRenamed to keep the name in step.
    ''' </summary>
    Public Sub RenameGroup(ByVal agid As Int64, ByVal newgroupName As String, ByVal netwPms As Int64)
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetRenameGroupXML(m_userId, agid, newgroupName, netwPms), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("status")
            Me.CheckStatus(xmlMngr, "RENAMED")
        Else
            Throw New Exception(rtn)
        End If
    End Sub

    ''' <summary>
    ''' Deletes one group with action 4 and expects DELETED in the assgroup table of the reply; a
    ''' reply that is not valid XML is raised as an exception whose message is the raw reply text.
    ''' </summary>
    Public Sub DeleteAssGroup(ByVal grpid As Int64)
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, DeleteAssGroupXML(m_userId, grpid), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("assgroup")
            Me.CheckStatus(xmlMngr, "DELETED")
        Else
            Throw New Exception(rtn)
        End If
    End Sub

#Region "xml"
    ''' <summary>
    ''' The request has two tables: info with the user id and action 4, and assgroup with a single
    ''' row holding the id of the group to delete.
    ''' </summary>
    Protected Function DeleteAssGroupXML(ByVal usrid As Int64, ByVal grpid As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddNew()
        mngr.ValNum("usrid") = UserId
        mngr.ValNum("action") = 4
        mngr.AddTable("assgroup")
        mngr.AddField("id")
        mngr.AddNew()
        mngr.ValNum("id") = grpid
        Return mngr.Source
    End Function

    ''' <summary>
    ''' The smallest request form: a single info row with the user id and action 1, and no further
    ''' tables.
    ''' </summary>
    Protected Shared Function GetAllAssGroupsXML(ByVal userId As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 1
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Adds the group id to the info row so that action 2 returns the members of that one group.
    ''' </summary>
    Protected Shared Function GetAssGroupXML(ByVal userId As Int64, ByVal agid As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 2
        mngr.ValNum("agid") = agid
        Return mngr.Source
    End Function

    ''' <summary>
    ''' The group name and the network permission travel as fields of the info row next to action 3;
    ''' the new id comes back in the reply, not from this request.
    ''' </summary>
    Protected Shared Function GetSaveAssGroupXml(ByVal userId As Int64, ByVal grpNme As String, ByVal netwPms As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("grpNme")
        mngr.AddField("netpms")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 3
        mngr.ValStr("grpNme") = grpNme
        mngr.ValNum("netpms") = netwPms
        Return mngr.Source
    End Function
#End Region
    ''' <summary>
    ''' Adds applicants by auid to an existing group with action 6 and expects the status OK;
    ''' compare AddAtToGrp, which adds terms by atid with action 7.
    ''' </summary>
    Public Sub AddToGrp(ByVal agid As Int64, ByVal auids As List(Of Int64))
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetAssToGrpXml(m_userId, agid, auids), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("status")
            Me.CheckStatus(xmlMngr, "OK")
        Else
            Throw New Exception(rtn)
        End If
    End Sub
    ''' <summary>
    ''' Copies the array into a list so that both overloads share one request path; an empty array
    ''' still sends a request whose assterm table has no rows.
    ''' </summary>
    Public Sub RemoveAtFromGrp(ByVal agid As Int64, ByVal atids() As Int64)
        Dim lst As New List(Of Int64)
        For Each id As Int64 In atids
            lst.Add(id)
        Next
        RemoveAtFromGrp(agid, lst)
    End Sub

    ''' <summary>
    ''' Removes terms by atid from a group with action 9 and expects REMOVED; RemoveAuidsFromGrp is
    ''' the counterpart that removes applicants by auid with action 18.
    ''' </summary>
    Public Sub RemoveAtFromGrp(ByVal agid As Int64, ByVal atlst As List(Of Int64))
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetRemoveXML(m_userId, agid, atlst), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("status")
            Me.CheckStatus(xmlMngr, "REMOVED")
        Else
            Throw New Exception(rtn)
        End If
    End Sub

    ''' <summary>
    ''' Builds the action 9 request: info carries the user id and group id, and an assterm table
    ''' follows with one atid row per list entry.
    ''' </summary>
    Private Function GetRemoveXML(ByVal usrid As Int64, ByVal agid As Int64, ByVal lst As List(Of Int64)) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("usrid") = usrid
        mngr.ValNum("action") = 9
        mngr.ValStr("agid") = agid

        ' The table is added even for an empty list, so the server receives an assterm table with
        ' no rows rather than no table.
        mngr.AddTable("assterm")
        mngr.AddField("atid")
        For Each atid As Int64 In lst
            mngr.AddNew()
            mngr.ValNum("atid") = atid
        Next
        Return mngr.Source
    End Function
    ''' <summary>
    ''' Array form of AddAtToGrp; it converts to a list and delegates, so the user id check and
    ''' status handling live only in the list overload.
    ''' </summary>
    Public Sub AddAtToGrp(ByVal agid As Int64, ByVal atids() As Int64)
        Dim lst As New List(Of Int64)
        For Each id As Int64 In atids
            lst.Add(id)
        Next
        AddAtToGrp(agid, lst)
    End Sub
    ''' <summary>
    ''' Adds terms by atid to a group with action 7 and, like AddToGrp, treats only the status OK as
    ''' success.
    ''' </summary>
    Public Sub AddAtToGrp(ByVal agid As Int64, ByVal atids As List(Of Int64))
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetAtToGrpXml(m_userId, agid, atids), rtn, errCode)
        Dim xmlMngr As New Data.XML.Manager(rtn)
        If xmlMngr.IsValid Then
            xmlMngr.SetTable("status")
            Me.CheckStatus(xmlMngr, "OK")
        Else
            Throw New Exception(rtn)
        End If
    End Sub

    ''' <summary>
    ''' Fetches the terms of one group with action 12 and parses them with ParseSipStdGroups;
    ''' UserAssGroup.GetSipStdTerms calls this with its own id.
    ''' </summary>
    Public Function GetStdTermsFromAgID(ByVal agid As Int64) As SipStdTerm()
        CheckUsrId()
        Dim errCode As Int64
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, GetStdTermsFromAgIDXml(m_userId, agid), rtn, errCode)
        Return ParseSipStdGroups(rtn)
    End Function

    ''' <summary>
    ''' Combines the action 20 request with ParseTerms, so the returned terms can already carry
    ''' applicants and partner terms from the AssRel and RefLst tables of the reply.
    ''' </summary>
    Public Function GetAtTermsByAuId(ByVal atids As List(Of Int64)) As SipStdTerm()
        Dim xml As String = GetTermAuidXML(atids)
        Return ParseTerms(xml, True)
    End Function

    ''' <summary>
    ''' Builds the single-row action 12 request with the user id and the group id.
    ''' </summary>
    Protected Function GetStdTermsFromAgIDXml(ByVal userId As Int64, ByVal agid As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 12
        mngr.ValStr("agid") = agid
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Builds the action 6 request: info carries the user id and group id, followed by an assrel
    ''' table with one auid row per list entry.
    ''' </summary>
    Protected Function GetAssToGrpXml(ByVal userId As Int64, ByVal agid As Int64, ByVal auidlist As List(Of Int64)) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 6
        mngr.ValStr("agid") = agid
        mngr.AddTable("assrel")
        mngr.AddField("auid")
        For Each auid As Int64 In auidlist
            mngr.AddNew()
            mngr.ValNum("auid") = auid
        Next
        Return mngr.Source
    End Function
    ''' <summary>
    ''' Action 7 adds terms, one assterm row per atid.
    ''' </summary>
    Protected Function GetAtToGrpXml(ByVal userId As Int64, ByVal agid As Int64, ByVal atidlist As List(Of Int64)) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("usrid") = userId
        mngr.ValNum("action") = 7
        mngr.ValStr("agid") = agid
        mngr.AddTable("assterm")
        mngr.AddField("atid")
        For Each atid As Int64 In atidlist
            mngr.AddNew()
            mngr.ValNum("atid") = atid
        Next
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Unlike most builders, the group id, new name and permission go into a second table named
    ''' RenameG, while info carries only the user and action 10.
    ''' </summary>
    Private Function GetRenameGroupXML(ByVal m_userId As Integer, ByVal agid As Int64, ByVal newgroupName As String, ByVal netwPms As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddNew()
        mngr.ValNum("usrid") = UserId
        mngr.ValNum("action") = 10
        mngr.AddTable("RenameG")
        mngr.AddField("agid")
        mngr.AddField("newName")
        mngr.AddField("netwPms")
        mngr.AddNew()
        mngr.ValNum("agid") = agid
        mngr.ValStr("newName") = newgroupName
        mngr.ValNum("netwPms") = netwPms
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Both flags are set to True on every call, so the action 20 reply is requested with them on
    ''' and parsed as such by ParseTerms.
    ''' </summary>
    Private Function GetTermAuidXMLXML(ByVal auids As List(Of Int64), ByVal usrId As Integer) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("withRef")
        mngr.AddField("withUni")
        mngr.AddNew()
        mngr.ValNum("usrid") = usrId
        mngr.ValNum("action") = 20
        mngr.ValBool("withRef") = True
        mngr.ValBool("withUni") = True
        mngr.AddTable("auids")
        mngr.AddField("auid")
        For Each auid As Int64 In auids
            mngr.AddNew()
            mngr.ValNum("auid") = auid
        Next
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Runs a search with action 1, limited to a single atId, and parses the reply with ParseTerms;
    ''' the sort argument passed there has no effect on the result.
    ''' </summary>
    Public Function Search(ByVal srchExp As String, ByVal atId As Int64) As SipStdTerm()
        Dim xml As String = Me.SvrSearch(srchExp, atId, 1)
        Return ParseTerms(xml, True)

    End Function

    ''' <summary>
    ''' Loads a server-side result set with action 8, capped by maxCnt, and parses it with
    ''' ParseResultTerms, which fills each term's result count from the rcnt field.
    ''' </summary>
    Public Function GetResultTerms(ByVal resultId As Int64, ByVal onlyRelated As Boolean, ByVal maxCnt As Int64, ByVal sort As Boolean) As SipStdTerm()

        Dim xml As String = Me.GetAppResultSet(resultId, onlyRelated, maxCnt)

        Return ParseResultTerms(xml, sort)
    End Function

    ''' <summary>
    ''' Sends the same request and uses the same parsing as GetResultTerms.
    ''' </summary>
    Public Function GetResultTerms2(ByVal resultId As Int64, ByVal onlyRelated As Boolean, ByVal maxCnt As Int64, ByVal sort As Boolean) As SipStdTerm()
        Dim xml As String = GetAppResultSet(resultId, onlyRelated, maxCnt)

        Return ParseResultTerms(xml, sort)
    End Function

    ''' <summary>
    ''' Collects the distinct applicants of several groups into a dictionary keyed by auid; it works
    ''' through a fresh UserAss for the given user, so this instance's own user id and server
    ''' interface are not used.
    ''' </summary>
    Public Function GetAssFromAgids(ByVal agIds() As Int64, ByVal usrId As Int64) As Dictionary(Of Int64, String)
        Dim AssLst As New Dictionary(Of Int64, String)
        Dim usrAss As New UserAss
        usrAss.UserId = usrId
        ' One GetDetails request per group id; for groups 1 and 2 where both hold auid 10 "X" and
        ' group 2 also holds 11 "Y", the result is {10: "X", 11: "Y"}, and the name seen first
        ' wins.
        For cnt As Integer = 0 To agIds.Count - 1
            Dim assLst2() As Ass

            assLst2 = usrAss.GetDetails(agIds(cnt))
            For Each ass1 As Ass In assLst2
                If AssLst.ContainsKey(ass1.AuId) = False Then
                    AssLst.Add(ass1.AuId, ass1.Name)
                End If
            Next
        Next
        Return AssLst
    End Function

    ''' <summary>
    ''' Builds terms from up to five reply tables and links them; every table is optional, and a
    ''' reply that is not valid XML yields an empty array instead of an exception.
    ''' </summary>
    Private Function ParseTerms(ByVal inxml As String, ByVal sort As Boolean) As SipStdTerm()
        Dim xmlMngr As New Data.XML.Manager(inxml)
        Dim assLst As New Dictionary(Of Int64, Ass)
        Dim termlst As New Dictionary(Of Int64, SipStdTerm)
        Dim reftermLst As New Dictionary(Of Int64, SipStdTerm)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("Terms") Then
                While xmlMngr.EOF = False
                    ' The first row for a repeated atid is kept and later rows with the same atid
                    ' are skipped.
                    If termlst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        termlst.Add(xmlMngr.ValNum("atid"), New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), 0))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            ' Reference terms go into their own dictionary and are never returned directly; they
            ' exist only to be attached as partners in the RefLst pass below.
            If xmlMngr.SetTable("RefTerms") Then
                While xmlMngr.EOF = False
                    If reftermLst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        reftermLst.Add(xmlMngr.ValNum("atid"), New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), 0))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("AssUni") Then
                While xmlMngr.EOF = False
                    ' As in the Terms and RefTerms loops, only the first row of a repeated auid is kept.
                    If assLst.ContainsKey(xmlMngr.ValNum("auid")) = False Then
                        assLst.Add(xmlMngr.ValNum("auid"), New Ass(Me, xmlMngr.ValNum("auid"), xmlMngr.ValStr("name")))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            ' This pass must come after Terms and AssUni are read, because it links existing
            ' objects by id; a row whose atid or auid was not seen earlier is ignored.
            If xmlMngr.SetTable("AssRel") Then
                While xmlMngr.EOF = False
                    Dim atid As Int64 = xmlMngr.ValNum("atid")
                    Dim auid As Int64 = xmlMngr.ValNum("auid")
                    If termlst.ContainsKey(atid) And assLst.ContainsKey(auid) Then
                        termlst(atid).AddApplicant(assLst(auid))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            ' Each RefLst row attaches a partner term with its shared count cnt to the term named
            ' by atid.
            If xmlMngr.SetTable("RefLst") Then
                While xmlMngr.EOF = False
                    Dim atid As Int64 = xmlMngr.ValNum("atid")
                    Dim refid As Int64 = xmlMngr.ValNum("refid")
                    Dim cnt As Integer = xmlMngr.ValNum("cnt")
                    ' A refid found in RefTerms is preferred; only when it is missing there is a
                    ' term from the main Terms table used as the partner, and if neither holds it
                    ' the row is dropped.
                    If termlst.ContainsKey(atid) And reftermLst.ContainsKey(refid) Then
                        termlst(atid).AddPartnerApplicant(reftermLst(refid), cnt)
                    ElseIf termlst.ContainsKey(atid) And termlst.ContainsKey(refid) Then
                        termlst(atid).AddPartnerApplicant(termlst(refid), cnt)
                    End If
                    xmlMngr.MoveNext()
                End While
            End If

        End If
        ' The array follows the dictionary's enumeration order of the Values collection.
        Dim stdTerms() As SipStdTerm = termlst.Values.ToArray()

        Return stdTerms
    End Function

    ''' <summary>
    ''' Like ParseTerms but for result sets: it reads Terms, RefTerms and AssUni and does not read
    ''' AssRel or RefLst, so the terms come back without applicants or partners attached here.
    ''' </summary>
    Private Function ParseResultTerms(ByVal inxml As String, ByVal sort As Boolean) As SipStdTerm()
        Dim xmlMngr As New Data.XML.Manager(inxml)
        Dim assLst As New Dictionary(Of Int64, Ass)
        Dim termlst As New Dictionary(Of Int64, SipStdTerm)
        Dim reftermLst As New Dictionary(Of Int64, SipStdTerm)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("Terms") Then
                While xmlMngr.EOF = False
                    If termlst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        ' Only this table passes rcnt as the result count; reference terms get 0,
                        ' which GetResultFamCnt then returns for them.
                        Dim trm As New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), xmlMngr.ValNum("rcnt"))

                        termlst.Add(xmlMngr.ValNum("atid"), trm)
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("RefTerms") Then
                While xmlMngr.EOF = False
                    If reftermLst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        reftermLst.Add(xmlMngr.ValNum("atid"), New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), 0))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("AssUni") Then
                While xmlMngr.EOF = False
                    If assLst.ContainsKey(xmlMngr.ValNum("auid")) = False Then
                        assLst.Add(xmlMngr.ValNum("auid"), New Ass(Me, xmlMngr.ValNum("auid"), xmlMngr.ValStr("name")))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
        End If
        Dim stdTerms() As SipStdTerm = termlst.Values.ToArray()
        If sort Then
            Throw New NotImplementedException
        End If

        Return stdTerms
    End Function

    ''' <summary>
    ''' Returns one UserAssGroup per row of the groups table, each with IsPublic False; an invalid
    ''' reply throws, and a valid reply without a groups table gives an empty array.
    ''' </summary>
    Public Function ParseGroups(ByVal xml As String) As UserAssGroup()
        Dim xmlMngr As New Data.XML.Manager(xml)
        Dim grpLst As New Dictionary(Of Int64, UserAssGroup)
        Dim termlst As New Dictionary(Of Int64, SipStdTerm)
        Dim reftermLst As New Dictionary(Of Int64, SipStdTerm)
        Dim assLst As New Dictionary(Of Int64, Ass)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("groups") Then
                While xmlMngr.EOF = False
                    Dim id As Int64 = xmlMngr.ValNum("id")
                    ' Dictionary.Add throws ArgumentException on a repeated group id, so a reply
                    ' listing the same id twice aborts the whole parse.
                    grpLst.Add(id, New UserAssGroup(id, False, xmlMngr.ValStr("name"), Me))
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("Terms") Then
                While xmlMngr.EOF = False
                    If termlst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        termlst.Add(xmlMngr.ValNum("atid"), New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), 0))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("RefTerms") Then
                While xmlMngr.EOF = False
                    If reftermLst.ContainsKey(xmlMngr.ValNum("atid")) = False Then
                        reftermLst.Add(xmlMngr.ValNum("atid"), New SipStdTerm(Me, xmlMngr.ValNum("atid"), xmlMngr.ValStr("name"), xmlMngr.ValNum("cnt"), 0))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
            If xmlMngr.SetTable("AssUni") Then
                While xmlMngr.EOF = False
                    Dim auid As Int64 = xmlMngr.ValNum("auid")
                    If assLst.ContainsKey(auid) = False Then
                        assLst.Add(auid, New Ass(Me, auid, xmlMngr.ValStr("name")))
                    End If
                    xmlMngr.MoveNext()
                End While
            End If
        Else
            Throw New Exception("Server returned invalid xml")
        End If
        Dim grps() As UserAssGroup = grpLst.Values.ToArray()
        Return grps
    End Function

#Region "xml string service"

    ''' <summary>
    ''' Builds the action 5 request used by GetAll with loadEnireTree; the two flags are taken from
    ''' the caller, and GetGroupsXMLFromServer passes True for both by default.
    ''' </summary>
    Private Function CreateGetGroupsXML(ByVal withstatic As Boolean, ByVal withUni As Boolean) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddField("withStatic")
        mngr.AddField("withUni")
        mngr.AddNew()
        mngr.ValNum("action") = 5
        mngr.ValNum("usrid") = m_userId
        mngr.ValBool("withStatic") = withstatic
        mngr.ValBool("withUni") = withUni
        Return mngr.Source
    End Function
    ''' <summary>
    ''' The action decides which field carries the term ids: action 1 fills atid with the first id
    ''' only, and any other action fills atidlst with all ids joined by commas.
    ''' </summary>
    Private Function CreateSearchXml(ByVal srchExp As String, ByVal atIds() As Int64, ByVal action As Integer) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("srchexp")
        mngr.AddField("atid")
        mngr.AddField("atidlst")
        mngr.AddField("useA")
        mngr.AddNew()
        mngr.ValNum("action") = action
        mngr.ValStr("srchexp") = srchExp
        mngr.ValNum("useA") = 1
        ' With action 1 an empty atIds array fails on atIds(0), so callers always pass at least
        ' one id on this path.
        If action = 1 Then
            mngr.ValNum("atid") = atIds(0)
        Else
            Dim lst As String = ""
            For Each id As Int64 In atIds
                lst = lst & id.ToString & ","
            Next
            ' The loop leaves a trailing comma, for example {3, 4} becomes "3,4," and the trim
            ' turns it into "3,4"; an empty array gives an empty string.
            mngr.ValStr("atidlst") = lst.Trim(",")
        End If

        Return mngr.Source
    End Function
#End Region
    ''' <summary>
    ''' Reads the autoassgrps table of the action 12 reply into terms, taking the name from the assa
    ''' field and the family count from cnt; the result count is 0 for every term.
    ''' </summary>
    Private Function ParseSipStdGroups(ByVal inXml As String) As SipStdTerm()
        Dim xmlMngr As New Data.XML.Manager(inXml)
        If xmlMngr.IsValid Then
            Dim termLst As New List(Of SipStdTerm)
            Dim term_ As SipStdTerm
            Dim atid As Int64
            Dim name As String
            Dim cnt As Int32
            If xmlMngr.SetTable("autoassgrps") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False

                atid = xmlMngr.ValNum("atid")
                name = xmlMngr.ValStr("assa")
                cnt = xmlMngr.ValNum("cnt")
                term_ = New SipStdTerm(Me, atid, name, cnt, 0)
                termLst.Add(term_)
                xmlMngr.MoveNext()
            End While
            Return termLst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml")
        End If

    End Function

    ''' <summary>
    ''' Wraps a single atId into a one-element array so that both search forms share CreateSearchXml
    ''' with the chosen action.
    ''' </summary>
    Private Function SvrSearch(ByVal srchExp As String, ByVal atId As Int64, ByVal action As Integer) As String
        Return SvrSearch(srchExp, New Int64() {atId}, action)

    End Function

    ''' <summary>
    ''' Sends the action 5 request and returns the raw reply; this call passes no error-code
    ''' argument, so the only outcome is the returned string.
    ''' </summary>
    Private Function GetGroupsXMLFromServer(Optional ByVal withStatic As Boolean = True, Optional ByVal withUni As Boolean = True) As String
        Dim rtn As String = ""
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, CreateGetGroupsXML(withStatic, withUni), rtn)

        Return rtn

    End Function

    ''' <summary>
    ''' Search for terms and assigned applicant with the SBO search rules. ("tt*aa")
    ''' </summary>
    ''' <param name="atIds">list of atids for which the assterms are searched. This list restricts the search result. For a special case of the list {0} a complete search in the terms without a restriction is carried out.</param>
    Private Function SvrSearch(ByVal srchExp As String, ByVal atIds() As Int64, ByVal action As Integer) As String
        Dim rtn As String = ""

        ' Searches go to ServerObject.Type.SBOAssCls, not to UserAss like the other requests in
        ' this class.
        MyBase.m_svr.ExecuteProcess(ServerObject.Type.SBOAssCls, CreateSearchXml(srchExp, atIds, action), rtn)

        Return rtn

    End Function


    ''' <summary>
    ''' Sends the action 8 request and returns the raw reply for GetResultTerms and GetResultTerms2
    ''' to parse.
    ''' </summary>
    Private Function GetAppResultSet(ByVal resultSetId As Int64, ByVal onlyrelated As Boolean, ByVal maxCnt As Int64) As String
        Dim rtn As String = ""

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, CreateGetResultXml(resultSetId, onlyrelated, maxCnt), rtn)
        Return rtn

    End Function

    ''' <summary>
    ''' The result set id travels in the svrtabid field together with the flag and maxCnt as a
    ''' single info row.
    ''' </summary>
    Private Function CreateGetResultXml(ByVal resultSetId As Int64, ByVal onlyUnrelated As Boolean, ByVal maxCnt As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("action")
        mngr.AddField("svrtabid")
        mngr.AddField("onlyUnrelated")
        mngr.AddField("maxCnt")
        mngr.AddNew()
        mngr.ValNum("usrid") = m_userId
        mngr.ValNum("action") = 8
        mngr.ValNum("svrtabid") = resultSetId
        mngr.ValBool("onlyUnrelated") = onlyUnrelated
        mngr.ValNum("maxCnt") = maxCnt
        Return mngr.Source

    End Function
#Region "Client with Server Groups And Ass"

    ''' <summary>
    ''' Sends action 14 and returns every group of the user together with its applicants in one
    ''' round trip.
    ''' </summary>
    Public Function GetGroupsAndAss() As GroupAndAss()
        Dim rtn As String = ""
        Dim xml As String = GetGetGroupsAndAuidXML()

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)
        Return ParseGroupsAndAss(rtn)
    End Function

    Private Function GetGetGroupsAndAuidXML() As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddNew()
        mngr.ValNum("action") = 14
        mngr.ValNum("usrid") = m_userId
        Return mngr.Source
    End Function
    ''' <summary>
    ''' Used for both action 14 and action 19 replies, so both replies have to supply a groups table
    ''' and an assa table; missing either one throws.
    ''' </summary>
    Private Function ParseGroupsAndAss(ByVal inXml As String) As GroupAndAss()
        Dim xmlMngr As New Data.XML.Manager(inXml)

        If xmlMngr.IsValid Then
            Dim grpLst As New List(Of GroupAndAss)
            If xmlMngr.SetTable("groups") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            Dim grDic As New Dictionary(Of Int64, GroupAndAss)
            While xmlMngr.EOF = False
                Dim ispublic As Boolean = False
                Dim id As Int64 = xmlMngr.ValNum("id")
                Dim name As String = xmlMngr.ValStr("name")
                ' Here the permission is read from the pms field, not from the permission field
                ' that ParseAssGroups reads; a value of 1 still means public.
                Dim pms As Int64 = xmlMngr.ValNum("pms")
                If pms = 1 Then
                    ispublic = True
                End If
                Dim grpAss As New GroupAndAss
                grpAss.grp = New UserAssGroup(id, ispublic, name, Me)
                grpLst.Add(grpAss)
                ' grDic lets the assa rows below find their group by id; a repeated group id makes
                ' Dictionary.Add throw and aborts the parse.
                grDic.Add(id, grpAss)
                xmlMngr.MoveNext()


            End While

            ' The assa table is read only after every group has been created, because each of its
            ' rows names the group it belongs to.
            If xmlMngr.SetTable("assa") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False
                Dim ass_ As Ass
                Dim agid As Int64 = xmlMngr.ValNum("agid")
                Dim auid As Int64 = xmlMngr.ValNum("auid")
                Dim assName As String = xmlMngr.ValStr("assa")

                ass_ = New Ass(Me, auid, assName)
                ' A new Ass object is made for each row, so an applicant listed in two groups
                ' appears as two separate objects, and rows for unknown group ids are dropped.
                If grDic.ContainsKey(agid) Then
                    grDic(agid).ass.Add(ass_)
                End If
                xmlMngr.MoveNext()
            End While

            Return grpLst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function

#End Region
#Region "Groups Client"
    ''' <summary>
    ''' Use this function to get the groups an updated structure. The Groups are returned without assterms
    ''' </summary>
    Public Function GetGroups() As UserAssGroup()
        ' Sends action 15 and returns the groups with their public flag taken from pms, without
        ' any members attached.
        Dim rtn As String = ""
        Dim xml As String = GetGetGroupsXML()

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)
        Return ParseGroups2(rtn)
    End Function
    Private Function GetGetGroupsXML() As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddNew()
        mngr.ValNum("action") = 15
        mngr.ValNum("usrid") = m_userId
        Return mngr.Source
    End Function
    ''' <summary>
    ''' Same row handling as the groups part of ParseGroupsAndAss; the exception for invalid XML
    ''' includes the raw reply to help diagnose it.
    ''' </summary>
    Private Function ParseGroups2(ByVal inXml As String) As UserAssGroup()
        Dim xmlMngr As New Data.XML.Manager(inXml)

        If xmlMngr.IsValid Then
            Dim grpLst As New List(Of UserAssGroup)
            If xmlMngr.SetTable("groups") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False
                Dim ispublic As Boolean = False
                Dim id As Int64 = xmlMngr.ValNum("id")
                Dim name As String = xmlMngr.ValStr("name")
                Dim pms As Int64 = xmlMngr.ValNum("pms")
                If pms = 1 Then
                    ispublic = True
                End If
                grpLst.Add(New UserAssGroup(id, ispublic, name, Me))
                xmlMngr.MoveNext()
            End While
            Return grpLst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml " & inXml)
        End If
    End Function

    ''' <summary>
    ''' To Query a result use an assatid with 0
    ''' </summary>
    Public Function GetResultTerms3(ByVal resultid As Int64) As SipStdTerm()
        ' Sends action 16 for a stored result set and returns ranked terms together with the group
        ' ids each term belongs to.
        Dim rtn As String = ""
        Dim xml As String = GetGetResultTerms3XML(resultid)

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)
        Return ParseSipStdAndRel(rtn)
    End Function


    ''' <summary>
    ''' Single-row request: action 16, the user id and the result set id in svrtabid.
    ''' </summary>
    Private Function GetGetResultTerms3XML(ByVal resultid As Int64) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddField("svrtabid")
        mngr.AddNew()
        mngr.ValNum("action") = 16
        mngr.ValNum("usrid") = m_userId
        mngr.ValNum("svrtabid") = resultid
        Return mngr.Source
    End Function
    ''' <summary>
    ''' Needs both a Terms and a relations table; the first gives the terms in server order and the
    ''' second adds group memberships to them.
    ''' </summary>
    Private Function ParseSipStdAndRel(ByVal inXml As String) As SipStdTerm()
        Dim xmlMngr As New Data.XML.Manager(inXml)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("Terms") = False Then
                Throw New Exception("Server returned invalid xml")
            End If

            ' Rank follows row order starting at 1, so three Terms rows get ranks 1, 2 and 3.
            Dim rank As Integer = 1
            Dim termLst As New List(Of SipStdTerm)
            Dim tidLst As New Dictionary(Of Integer, SipStdTerm)
            While xmlMngr.EOF = False
                Dim atid As Int64 = xmlMngr.ValNum("atid")
                Dim name As String = xmlMngr.ValStr("name")
                Dim cnt As Int32 = xmlMngr.ValNum("cnt")
                Dim rcnt As Int32 = xmlMngr.ValNum("rcnt")
                Dim term_ As New SipStdTerm(Me, atid, name, cnt, rcnt)
                term_.Rank = rank
                termLst.Add(term_)
                ' The key type is Integer, so each atid is narrowed from Int64; a repeated atid
                ' makes Dictionary.Add throw ArgumentException.
                tidLst.Add(atid, term_)
                rank += 1
                xmlMngr.MoveNext()
            End While

            ' Each relations row adds its agid to the term with the same atid; rows for atids not
            ' present in Terms are ignored.
            If xmlMngr.SetTable("relations") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False
                Dim agid As String
                Dim atid As Int64 = xmlMngr.ValNum("atid")
                agid = xmlMngr.ValNum("agid")

                If tidLst.ContainsKey(atid) Then
                    tidLst(atid).AddRel(agid)
                End If
                xmlMngr.MoveNext()
            End While

            Return termLst.ToArray()
        Else
            Throw New Exception("Server returned: " & inXml)
        End If
    End Function

    ''' <summary>
    ''' Sends action 17 for one term and returns its applicants, each with the groups it belongs to;
    ''' SipStdTerm.GetAss calls this every time with no caching.
    ''' </summary>
    Public Function GetAssAndRelFromAtId(ByVal atid As Integer) As Ass()
        Dim rtn As String = ""
        Dim xml As String = GetGetAssRFromAtIdXML(atid)

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)
        Return ParseAssAndRel(rtn)
    End Function
    Private Function GetGetAssRFromAtIdXML(ByVal atid As Integer) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddField("atid")
        mngr.AddNew()
        mngr.ValNum("action") = 17
        mngr.ValNum("usrid") = m_userId
        mngr.ValNum("atid") = atid
        Return mngr.Source
    End Function

    ''' <summary>
    ''' Reads an Ass table and then a relations table, following the same two-pass pattern as
    ''' ParseSipStdAndRel but keyed by auid.
    ''' </summary>
    Private Function ParseAssAndRel(ByVal inXml As String) As Ass()
        Dim xmlMngr As New Data.XML.Manager(inXml)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("Ass") = False Then
                Throw New Exception("Server returned invalid xml")
            End If

            Dim assLst As New List(Of Ass)
            Dim auIdLst As New Dictionary(Of Integer, Ass)
            While xmlMngr.EOF = False
                Dim auid As Int64 = xmlMngr.ValNum("auid")
                Dim assa As String = xmlMngr.ValStr("assa")
                Dim Ass_ As New Ass(Me, auid, assa)
                assLst.Add(Ass_)
                ' A repeated auid in the Ass table throws ArgumentException from Dictionary.Add,
                ' and the key is narrowed to Integer.
                auIdLst.Add(auid, Ass_)
                xmlMngr.MoveNext()
            End While

            If xmlMngr.SetTable("relations") = False Then
                Throw New Exception("Server returned invalid xml")
            End If
            While xmlMngr.EOF = False
                Dim agid As String
                Dim auid As Int64 = xmlMngr.ValNum("auid")
                agid = xmlMngr.ValNum("agid")

                If auIdLst.ContainsKey(auid) Then
                    auIdLst(auid).AddRel(agid)
                End If
                xmlMngr.MoveNext()
            End While

            Return assLst.ToArray()
        Else
            Throw New Exception("Server returned invalid xml")
        End If
    End Function

#End Region
#Region "All Functions"

    ''' <summary>
    ''' Removes applicants by auid from a group with action 18 and expects REMOVED; unlike the other
    ''' group writes it does not call CheckUsrId first.
    ''' </summary>
    Public Sub RemoveAuidsFromGrp(ByVal agid As Int64, ByVal auidList As List(Of Int64))
        Dim rtn As String = ""
        Dim mngr As Manager
        Dim xml As String = GetRemoveAuidsFromGrp(agid, auidList)

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)

        mngr = New Manager(rtn)
        If mngr.IsValid Then
            mngr.SetTable("status")
            Me.CheckStatus(mngr, "REMOVED")
        Else
            Throw New Exception(rtn)
        End If
    End Sub

    ''' <summary>
    ''' Builds info with action, user id and group id, then an ass table with one auid row per list
    ''' entry.
    ''' </summary>
    Private Function GetRemoveAuidsFromGrp(ByVal agid As Int64, ByVal auidList As List(Of Int64)) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddField("agid")
        mngr.AddNew()
        mngr.ValNum("action") = 18
        mngr.ValNum("usrid") = m_userId
        mngr.ValNum("agid") = agid
        mngr.AddTable("ass")
        mngr.AddField("auid")
        For Each auid As Int64 In auidList
            mngr.AddNew()
            mngr.ValNum("auid") = auid
        Next
        Return mngr.Source
    End Function
#End Region
#Region "Search Groups"
    ''' <summary>
    ''' Sends action 19 with the search expression and parses the reply exactly like
    ''' GetGroupsAndAss.
    ''' </summary>
    Public Function SearchGroups(ByVal searchExpr As String) As GroupAndAss()
        Dim rtn As String = ""
        Dim xml As String = GetSearchGroupsXML(searchExpr)

        MyBase.m_svr.ExecuteProcess(ServerObject.Type.UserAss, xml, rtn)
        Return ParseGroupsAndAss(rtn)
    End Function
    ''' <summary>
    ''' The search expression goes as text into the search field of the single info row.
    ''' </summary>
    Private Function GetSearchGroupsXML(ByVal searchExpr As String) As String
        Dim mngr As New XML.Manager
        mngr.AddTable("info")
        mngr.AddField("action")
        mngr.AddField("usrid")
        mngr.AddField("search")
        mngr.AddNew()
        mngr.ValNum("action") = 19
        mngr.ValNum("usrid") = m_userId
        mngr.ValStr("search") = searchExpr
        Return mngr.Source
    End Function


#End Region
#Region "Result Structures"
    ''' <summary>
    ''' Client copy of one group, holding its id, public flag, name and the UserAss used to fetch
    ''' its contents on demand.
    ''' </summary>
    Public Class UserAssGroup
        Protected m_id As Int64
        Protected m_isPublic As Boolean
        Protected m_name As String
        Protected m_userAss As UserAss

        Public Sub New(ByVal id As Int64, ByVal ispublic As Boolean, ByVal name As String, ByVal userAss As UserAss)
            m_id = id
            m_isPublic = ispublic
            m_userAss = userAss
            m_name = name
        End Sub
        Public ReadOnly Property ID() As Int64
            Get
                Return Me.m_id
            End Get
        End Property
        Public ReadOnly Property IsPublic() As Boolean
            Get
                Return Me.m_isPublic
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property
        ''' <summary>
        ''' Changes only the local name; it sends nothing to the server, so the server-side rename
        ''' has to go through RenameGroup.
        ''' </summary>
        Public Sub onRenamed(ByVal newName As String)
            Me.m_name = newName
        End Sub
        ''' <summary>
        ''' Each call sends a new action 2 request through the owning UserAss, so repeated calls
        ''' reflect the current server state.
        ''' </summary>
        Public Function GetAss() As Ass()
            Return m_userAss.GetDetails(m_id)
        End Function

        ''' <summary>
        ''' Delegates to GetStdTermsFromAgID with this group's id, which means another server round
        ''' trip with action 12.
        ''' </summary>
        Public Function GetSipStdTerms() As SipStdTerm()
            Return Me.m_userAss.GetStdTermsFromAgID(Me.m_id)
        End Function
    End Class
    ''' <summary>
    ''' Pairs a partner term with the number of families it shares with the term that holds it;
    ''' ParseTerms fills the count from the cnt field of RefLst.
    ''' </summary>
    Public Class SipStdRef
        Protected m_sharedFamCnt As Integer
        Protected m_assTerm As SipStdTerm
        Public Sub New(ByVal assTerm As SipStdTerm, ByVal sharedFamCnt As Integer)
            m_sharedFamCnt = sharedFamCnt
            m_assTerm = assTerm
        End Sub
        Public Property SharedFamCnt() As Integer
            Get
                Return m_sharedFamCnt
            End Get
            Set(ByVal value As Integer)
                m_sharedFamCnt = value
            End Set
        End Property
        Public Property AssTerm() As SipStdTerm
            Get
                Return m_assTerm
            End Get
            Set(ByVal value As SipStdTerm)
                m_assTerm = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One applicant, identified by auid and name, with an optional list of group ids filled by
    ''' ParseAssAndRel.
    ''' </summary>
    Public Class Ass
        Protected m_userass As UserAss
        Protected m_auid As Int64
        Protected m_ass As String
        ''' <summary>
        ''' Group ids this applicant belongs to; it is created empty in the constructor and may
        ''' contain the same id more than once.
        ''' </summary>
        Protected m_rel As List(Of Integer)
        Public Sub New(ByVal userass As UserAss, ByVal auid As Int64, ByVal ass As String)
            m_userass = userass
            m_auid = auid
            m_ass = ass
            m_rel = New List(Of Integer)
        End Sub


        Public ReadOnly Property AuId() As Int64
            Get
                Return m_auid

            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return m_ass
            End Get
        End Property

        Public Sub AddRel(ByVal agid As Integer)
            m_rel.Add(agid)
        End Sub
        ''' <summary>
        ''' True once at least one group id has been added through AddRel.
        ''' </summary>
        Public Function IsRel() As Boolean
            Return m_rel.Count > 0
        End Function
        ''' <summary>
        ''' Appends to the caller's list without clearing it first, so calling it for several
        ''' applicants gathers all their group ids, duplicates included.
        ''' </summary>
        Public Sub CopyAgidRelToList(ByVal relLst As List(Of Integer))
            For Each rel As Integer In m_rel
                relLst.Add(rel)
            Next
        End Sub
        ''' <summary>
        ''' List.Remove drops one occurrence per call and returns False when none is left, so the
        ''' loop removes every copy of the id.
        ''' </summary>
        Public Sub RemoveRel(ByVal agid As Int64)
            Do While m_rel.Remove(agid)
            Loop

        End Sub
    End Class

    ''' <summary>
    ''' One term with its family count, result count, rank, group ids, applicants and partner terms;
    ''' the applicants list is filled either by the parsers or lazily from the server.
    ''' </summary>
    Public Class SipStdTerm
        Protected m_userass As UserAss
        Protected m_atid As Int32
        Protected m_name As String
        Protected m_famcnt As Integer
        ''' <summary>
        ''' Result-set count, filled from rcnt by ParseResultTerms and ParseSipStdAndRel; every
        ''' other constructor call passes 0.
        ''' </summary>
        Protected m_resultCnt As Integer
        Protected m_rank As Integer

        Protected m_rel As List(Of Integer)
        ''' <summary>
        ''' Left as Nothing by the constructor; this is how GetApplicants tells that no applicants
        ''' have been supplied yet.
        ''' </summary>
        Protected m_applicants As List(Of Ass)
        Protected m_partnerApplicants As List(Of SipStdRef)
        Public Sub New(ByVal userass As UserAss, ByVal atid As Int32, ByVal name As String, ByVal famcnt As Integer, ByVal resultCnt As Integer)
            m_userass = userass
            m_atid = atid
            m_name = name
            m_famcnt = famcnt
            m_resultCnt = resultCnt

            m_rel = New List(Of Integer)

            m_partnerApplicants = New List(Of SipStdRef)
        End Sub

        Public Property AtId() As Integer
            Get
                Return m_atid
            End Get
            Set(ByVal value As Integer)
                m_atid = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property


        Public Property FamCnt() As Integer
            Get
                Return m_famcnt
            End Get
            Set(ByVal value As Integer)
                m_famcnt = value
            End Set
        End Property

        ''' <summary>
        ''' If no applicant was added through AddApplicant, the first call searches the server for
        ''' this atid and caches the result; a term given applicants by ParseTerms returns only
        ''' those and never asks the server.
        ''' </summary>
        Public Function GetApplicants() As Ass()
            If m_applicants Is Nothing Then
                Dim atl(0) As Int64
                atl(0) = Me.m_atid
                m_applicants = New List(Of Ass)
                m_applicants.AddRange(Me.m_userass.GetAssFromAtId(atl))
            End If
            Return m_applicants.ToArray()
        End Function

        ''' <summary>
        ''' Creates the list on first use, which also stops GetApplicants from fetching applicants
        ''' from the server later.
        ''' </summary>
        Public Sub AddApplicant(ByVal a As Ass)
            If m_applicants Is Nothing Then
                m_applicants = New List(Of Ass)
            End If
            Me.m_applicants.Add(a)


        End Sub

        Public Function GetPartnerApplicants() As SipStdRef()
            Return m_partnerApplicants.ToArray()
        End Function

        ''' <summary>
        ''' The list is already created in the constructor; the Nothing check only matters if that
        ''' ever changes.
        ''' </summary>
        Public Sub AddPartnerApplicant(ByVal assterm As SipStdTerm, ByVal sharedFamCnt As Integer)
            If m_partnerApplicants Is Nothing Then
                m_partnerApplicants = New List(Of SipStdRef)
            End If
            m_partnerApplicants.Add(New SipStdRef(assterm, sharedFamCnt))
        End Sub

        ''' <summary>
        ''' Returns the count given as resultCnt at construction: rcnt for result-set terms and 0
        ''' for the others.
        ''' </summary>
        Public Function GetResultFamCnt() As Integer
            Return Me.m_resultCnt
        End Function

        Public Property Rank() As Integer
            Get
                Return Me.m_rank
            End Get
            Set(ByVal value As Integer)
                Me.m_rank = value
            End Set
        End Property

        Public Sub AddRel(ByVal agid As Integer)
            m_rel.Add(agid)
        End Sub
        Public Function IsRel() As Boolean
            Return m_rel.Count > 0
        End Function
        Public Sub CopyAgidRelToList(ByVal relLst As List(Of Integer))
            For Each rel As Integer In m_rel
                relLst.Add(rel)
            Next
        End Sub

        ''' <summary>
        ''' Unlike GetApplicants, this always sends action 17 and returns applicants that carry
        ''' their group relations.
        ''' </summary>
        Public Function GetAss() As Ass()
            Return m_userass.GetAssAndRelFromAtId(Me.m_atid)
        End Function

        Public Sub RemoveRel(ByVal agid As Int64)
            Do While m_rel.Remove(agid)
            Loop
        End Sub

    End Class

    ''' <summary>
    ''' Pairs a group with its applicants; the constructor creates the list so that
    ''' ParseGroupsAndAss can add to it directly, while grp is assigned after construction.
    ''' </summary>
    Public Class GroupAndAss
        Public grp As UserAssGroup
        Public ass As List(Of Ass)

        Public Sub New()
            ass = New List(Of Ass)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Runs one search over all the given atids and removes repeated applicants by auid, keeping
    ''' the first name seen; the result is empty when the reply is invalid.
    ''' </summary>
    Public Function GetAssFromAtIds(ByVal atIds() As Int64) As Dictionary(Of Int64, String)
        Dim AssLst As New Dictionary(Of Int64, String)
        Dim assLst2() As Ass

        assLst2 = GetAssFromAtId(atIds)
        For Each ass1 As Ass In assLst2
            If AssLst.ContainsKey(ass1.AuId) = False Then
                AssLst.Add(ass1.AuId, ass1.Name)
            End If
        Next


        Return AssLst
    End Function
    ''' <summary>
    ''' Returns the applicants of one term as two strings, a comma-separated auid list and a
    ''' sequence of auid#name## entries; for auids 5 and 7 the id list is "5,7".
    ''' </summary>
    Public Sub GetAssLstFromAtId(ByVal atId As Int64, ByRef outIdLst As String, ByRef outIdNmeLst As String)
        Dim assLst() As Ass = GetAssFromAtId(New Int64() {atId})
        Dim idLst As New System.Text.StringBuilder
        Dim idNmeLst As New System.Text.StringBuilder
        For Each ass1 As Ass In assLst
            ' The name passes through EntityConverter.Convert, and then every # is replaced by
            ' &$35;, so a # inside a name cannot be confused with the # and ## separators.
            idNmeLst.Append(ass1.AuId.ToString() & "#" & Data.XML.EntityConverter.Convert(ass1.Name).Replace("#", "&$35;") & "##")
            idLst.Append("," & ass1.AuId.ToString())
        Next
        ' Each id is written with a leading comma, giving ",5,7", and the trim removes that
        ' leading comma.
        outIdLst = idLst.ToString().Trim(",")
        outIdNmeLst = idNmeLst.ToString()
    End Sub
    ''' <summary>
    ''' Searches with an empty expression and action 2, so all atids are sent in atidlst, and builds
    ''' one Ass per AssUni row without removing duplicates; an invalid reply or a missing table
    ''' gives an empty array.
    ''' </summary>
    Private Function GetAssFromAtId(ByVal atIds() As Int64) As Ass()

        Dim xmlMngr As New Data.XML.Manager(Me.SvrSearch("", atIds, 2))
        Dim assLst As New List(Of Ass)
        If xmlMngr.IsValid Then
            If xmlMngr.SetTable("AssUni") Then
                While xmlMngr.EOF = False
                    assLst.Add(New Ass(Me, xmlMngr.ValNum("auid"), xmlMngr.ValStr("name")))
                    xmlMngr.MoveNext()
                End While
            End If
        End If

        Return assLst.ToArray()
    End Function
End Class
