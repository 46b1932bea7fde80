Imports IxsaLix.Data.XML

''' <summary>
''' Wraps the document-link requests for one user id. Every server call first checks that this
''' id is positive.
''' </summary>
Public Class DocumentLinkEditor

    ''' <summary>
    ''' Created on first access to Default and then reused for the rest of the process.
    ''' </summary>
    Private Shared m_default As DocumentLinkEditor

    Protected m_svr As SimpleInterface
    Protected m_userId As Integer
    Protected m_docNoDict As Generic.Dictionary(Of Integer, String)
    Protected m_userDict As Generic.Dictionary(Of Long, SipUser)

    Private Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        m_svr = simpleItf
        m_userId = usrId
        m_docNoDict = New Generic.Dictionary(Of Integer, String)
    End Sub

    Private Sub New()
        m_svr = New SimpleInterface
        m_docNoDict = New Generic.Dictionary(Of Integer, String)
        m_userDict = New Generic.Dictionary(Of Long, SipUser)
    End Sub

    Public Shared ReadOnly Property [Default]() As DocumentLinkEditor
        Get
            If m_default Is Nothing Then
                m_default = New DocumentLinkEditor
            End If
            Return m_default
        End Get
    End Property

    Public Property UserId() As Integer
        Get
            Return m_userId
        End Get
        Set(ByVal value As Integer)
            m_userId = value
            ' The value is stored before the check. An invalid id therefore stays set after
            ' the exception, and later calls keep throwing until a positive id is assigned.
            CheckUsrId()
        End Set
    End Property

    Public Function GetDocumentLinks(ByVal docId As Integer) As DocumentLink()
        'return array of documentlinks!
        CheckUsrId()
        Dim lSvrTime As Long
        Dim sresponse, inXml As String

        ' The -1 link id is not sent for this action.
        inXml = CreateXML(m_userId, Action.ViewLinksForDocument, -1, docId)
        sresponse = ""

        '###NOTE! in inXml we send docId as FamId and we get as result an XmlString also containing DocLinks only for the requested FamId
        '###So don't wonder that the methodname suggests to get all links of a documents family
        m_svr.ExecuteProcess(ServerObject.Type.SBODocumentLink, inXml, sresponse, lSvrTime)
        'Extract and remember the doc-/usr-info
        ParseDetails(sresponse)
        Return ParseXML(sresponse)
    End Function

    Public Function CreateDocumentLink(ByVal docid As Integer, ByVal title As String, ByVal href As String, ByVal info As String) As DocumentLink
        CheckUsrId()
        ' Length counts characters, not bytes. A Nothing argument throws
        ' NullReferenceException here.
        If title.Length > 1000 Then Throw New ArgumentException("title cannot be > 1000 B")
        If href.Length > 2000 Then Throw New ArgumentException("link-target cannot be > 2000 B")
        If info.Length > 8000 Then Throw New ArgumentException("link-target cannot be > 8000 B")

        Dim lSvrTime As Long
        Dim sresponse, inXml As String

        inXml = CreateXML(m_userId, Action.AddLink, -1, docid, title, href, info)
        sresponse = ""

        '###NOTE! in inXml we send docId for search and get as result an XmlString containing DocLinks with requested DocId
        m_svr.ExecuteProcess(ServerObject.Type.SBODocumentLink, inXml, sresponse, lSvrTime)
        Dim result() As DocumentLink = ParseXML(sresponse)
        ' Zero or several links in the response are both treated as failure.
        If result.Length = 1 Then
            Return result(0)
        Else
            'Everything for server-result is okay but did not return 1 DocumentLink?
            Throw New Exception("An Unknown Error occoured while creating a document link.")
        End If
    End Function

    Public Function UpdateLink(ByVal link As DocumentLink) As DocumentLink()
        CheckUsrId()
        Dim lSvrTime As Long
        Dim sresponse, inXml As String

        inXml = CreateXML(m_userId, Action.UpdateLink, link.LinkId, link.DocId, link.Title, link.Link, link.Info)
        sresponse = ""

        m_svr.ExecuteProcess(ServerObject.Type.SBODocumentLink, inXml, sresponse, lSvrTime)
        ' May return an empty array when the response is not valid XML.
        Return ParseXML(sresponse)
    End Function

    Public Sub DeleteLink(ByVal link As DocumentLink)
        CheckUsrId()
        Dim lSvrTime As Long
        Dim sresponse, inXml As String

        ' Only the link id is sent. The response is not inspected, so a failed delete raises
        ' nothing here.
        inXml = CreateXML(m_userId, Action.DeleteLink, link.LinkId)
        sresponse = ""

        m_svr.ExecuteProcess(ServerObject.Type.SBODocumentLink, inXml, sresponse, lSvrTime)
        'No action on successfull delete (test existance if you want to return something)
    End Sub

    Public Function GetCCDocnoKD(ByVal docId As Integer) As String
        'Return "CC DocNo KD" from laste request or if the related DocId has not been requested return in ""
        'An empty string indicates that the doc does not exist
        '(As long as we get fresh data on each GetDocumentLinks call)

        If m_docNoDict.ContainsKey(docId) Then
            Return m_docNoDict(docId)
        Else
            ' Caches "" for an unknown id, so later calls keep returning "" until the next
            ' GetDocumentLinks replaces the dictionary. A known id gives cc, docno and kd
            ' joined by single spaces, for example "A 123 X".
            If Not m_docNoDict.ContainsKey(docId) Then m_docNoDict.Add(docId, "")
            Return m_docNoDict(docId)
        End If
    End Function

    Public Function GetUser(ByVal usrid As Long) As SipUser
        'Return "user-structure" from laste request or fallback an SipUser with unknown user
        'Normally the usrer is the link-creator
        'NOTE dictionary might grow over the runtime

        If m_userDict.ContainsKey(usrid) Then
            Return m_userDict(usrid)    'UserDict filled?
        Else
            If Not m_userDict.ContainsKey(usrid) Then
                'or FallBackData
                Dim usr As New SipUser
                ' CInt throws OverflowException for ids outside the Integer range.
                usr.ID = CInt(usrid)
                usr.UserName = " Unknown User "
                ' The fallback user is cached and returned on later calls until ParseDetails
                ' builds a new dictionary.
                m_userDict.Add(usrid, usr)
            End If
            Return m_userDict(usrid)    'return the user
        End If
    End Function

    Protected Sub ParseDetails(ByVal xml As String)
        Dim docManager As New Manager(xml)
        Dim docNo As String
        Dim d As Integer
        Dim u As SipUser

        If docManager.IsValid Then
            docManager.SetTable("docIdinfo")
            ' Each call replaces both caches, so entries from earlier responses, including
            ' fallback users, are dropped. A repeated docid or usrid in one response makes Add
            ' throw ArgumentException.
            m_docNoDict = New Generic.Dictionary(Of Integer, String)
            While docManager.EOF = False
                d = CInt(docManager.ValNum("docid"))
                docNo = docManager.ValStr("cc") & " " & docManager.ValStr("docno") & " " & docManager.ValStr("kd")
                m_docNoDict.Add(d, docNo)
                docManager.MoveNext()
            End While

            docManager.SetTable("user")
            m_userDict = New Generic.Dictionary(Of Long, SipUser)
            While docManager.EOF = False
                u = New SipUser
                u.ID = CInt(docManager.ValNum("usrid"))
                u.UserName = docManager.ValStr("usrnme")
                u.PreName = docManager.ValStr("prenme")
                u.LastName = docManager.ValStr("nme")
                u.EMail = docManager.ValStr("email")
                m_userDict.Add(u.ID, u)
                docManager.MoveNext()
            End While

        Else
            ' An invalid response throws here. ParseXML on its own would just return an empty
            ' array.
            Throw New Exception("Server returned invalid xml: " & xml)
        End If
    End Sub

    '
    ' XML-Processing
    '

    Protected Enum Action
        ''' <summary>
        ''' Each member's numeric value is sent to the server as the action code, for example
        ''' ViewLinksForDocument = 2, AddLink = 3, UpdateLink = 4 and DeleteLink = 5. Reordering
        ''' or inserting members changes what the server is asked to do.
        ''' </summary>
        GetLinkDetails
        ViewAllLinks
        ViewLinksForDocument
        AddLink
        UpdateLink
        DeleteLink
        ViewLinksForFamily
    End Enum

    Protected Shared Function CreateXML(ByVal usrId As Integer, ByVal act As Action, _
                Optional ByVal linkId As Integer = -1, Optional ByVal docId As Integer = -1, Optional ByVal title As String = "", _
                Optional ByVal href As String = "", Optional ByVal info As String = "") As String
        'This string is first sent to the server
        'Server responds with another to be parsed as XML (see below)
        Dim infoManager As New Manager
        infoManager.AddTable("info")
        infoManager.AddField("usrid")
        infoManager.AddField("action")
        ' Each field is added under the same condition that later sets its value. Keep the two
        ' groups of conditions in step. UpdateLink never sends docid, even though the caller
        ' passes it.
        If act = Action.ViewLinksForDocument Or act = Action.AddLink Then infoManager.AddField("docid")
        If act = Action.AddLink Or act = Action.UpdateLink Then
            infoManager.AddField("title")
            infoManager.AddField("href")
            infoManager.AddField("info")
        End If
        If act = Action.DeleteLink Or act = Action.UpdateLink Then infoManager.AddField("linkid")

        infoManager.AddNew()
        infoManager.ValStr("usrid") = usrId.ToString
        ' The action goes out as its integer text, for example AddLink becomes "3".
        infoManager.ValStr("action") = CInt(act).ToString
        If act = Action.ViewLinksForDocument Or act = Action.AddLink Then infoManager.ValStr("docid") = docId.ToString
        If act = Action.AddLink Or act = Action.UpdateLink Then
            infoManager.ValStr("title") = title
            infoManager.ValStr("href") = href
            infoManager.ValStr("info") = info
        End If
        If act = Action.DeleteLink Or act = Action.UpdateLink Then infoManager.ValStr("linkid") = linkId.ToString

        Return infoManager.Source
    End Function

    Protected Function ParseXML(ByVal xmlResult As String) As DocumentLink()
        Dim links As New List(Of DocumentLink)


        Dim docManager As New Manager(xmlResult)
        If docManager.IsValid Then
            docManager.SetTable("DocumentLink")
            Dim tCr, tMod As DateTime
            Dim cUsr, mUsr As Long
            Dim docId, linkId As Integer
            While docManager.EOF = False
                linkId = CInt(docManager.ValNum("id"))
                docId = CInt(docManager.ValNum("docid"))
                cUsr = docManager.ValNum("crusr")
                mUsr = docManager.ValNum("lmodusr")
                tCr = docManager.ValDate("crtme")
                tMod = docManager.ValDate("lmodtme")

                ' Each link keeps a reference to this editor instance.
                Dim l As New DocumentLink(linkId, Me, cUsr, mUsr, tCr, tMod)
                l.DocId = docId
                l.Title = docManager.ValStr("title")
                l.Link = docManager.ValStr("dest")
                l.Info = docManager.ValStr("info")
                links.Add(l)
                docManager.MoveNext()
            End While
        End If

        ' Empty when the response is invalid or contains no DocumentLink rows.
        Return links.ToArray
    End Function

    Protected Sub CheckUsrId()
        ' Zero is the Integer default, so an id that was never set fails here.
        If (m_userId <= 0) Then _
            Throw New InvalidOperationException("Invalid UserId " & m_userId.ToString & " (UserId not set?)")
    End Sub
End Class
