''' <summary>
''' Manages one user's document links by building request XML, sending it to the server through
''' SimpleInterface.ExecuteProcess and turning the XML reply into DocumentLink objects.
''' GetDocumentLinks also refills two caches from the same reply: document number strings by
''' document id and users by user id, which GetCCDocnoKD and GetUser then read. Each server call
''' first checks that UserId is positive, so it must be set beforehand. The shared Default instance
''' is created on first access and starts with UserId zero.
''' </summary>
Public Class DocumentLinkEditor

    ''' <summary>
    ''' Filled on the first read of Default and shared by every caller after that.
    ''' </summary>
    Private Shared m_default As DocumentLinkEditor

    Protected m_userId As Integer
    ''' <summary>
    ''' Maps a document id to a "cc docno kd" string. ParseDetails replaces it as a whole.
    ''' </summary>
    Protected m_docNoDict As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps a user id to a user. ParseDetails replaces it as a whole, and GetUser adds placeholder
    ''' entries for ids it has not seen.
    ''' </summary>
    Protected m_userDict As Dictionary(Of Int64, SipUser)

    Private Sub New(simpleItf As SimpleInterface, usrid As Integer)
        m_userId = usrid
        m_docNoDict = New Dictionary(Of Integer, String)
    End Sub

    Private Sub New()
        m_docNoDict = New Dictionary(Of Integer, String)
        m_userDict = New Dictionary(Of Int64, SipUser)
    End Sub

    ''' <summary>
    ''' The parameterless constructor creates both caches, and UserId stays zero until a caller
    ''' assigns it.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As DocumentLinkEditor
        Get
            If m_default Is Nothing Then
                m_default = New DocumentLinkEditor()
            End If
            Return m_default
        End Get
    End Property

    Public Property UserId As Integer
        Get
            Return m_userId
        End Get
        Set(value As Integer)
            m_userId = value
            ' The check runs after the assignment, so a zero or negative value throws
            ' InvalidOperationException.
            CheckUsrId()
        End Set
    End Property

    Public Function GetDocumentLinks(docId As Integer) As DocumentLink()
        CheckUsrId()
        Dim xmlStr As String = CreateXML(m_userId, Action.ViewLinksForDocument, , docId)
        Dim resStr As String = ""
        Dim calLSecs As Int64
        ' The server's reply is written into resStr, and both parsers below read it.
        SimpleInterface.ExecuteProcess(ServerObject.Type.SBODocumentLink, xmlStr, resStr, calLSecs)
        ' ParseDetails runs first and throws on invalid XML, so a bad reply raises an exception
        ' rather than producing an empty array. It also replaces both caches.
        ParseDetails(resStr)
        Return ParseXML(resStr)
    End Function

    Public Function CreateDocumentLink(docid As Integer, title As String, href As String, info As String) As DocumentLink
        CheckUsrId()
        ' The limits count the string's characters, so lengths of exactly 1000, 2000 and 8000 are
        ' accepted.
        If title.Length > 1000 Then
            Throw New ArgumentException("title cannot be > 1000 B")
        End If
        If href.Length > 2000 Then
            Throw New ArgumentException("link-target cannot be > 2000 B")
        End If
        If info.Length > 8000 Then
            Throw New ArgumentException("link-target cannot be > 8000 B")
        End If
        Dim xmlStr As String = CreateXML(m_userId, Action.AddLink, , docid, title, href, info)
        Dim resStr As String = ""
        Dim calLSecs As Int64
        SimpleInterface.ExecuteProcess(ServerObject.Type.SBODocumentLink, xmlStr, resStr, calLSecs)
        ' A successful add must come back as exactly one DocumentLink row. Zero rows, including
        ' invalid XML that ParseXML turns into an empty array, or several rows reach the exception
        ' below.
        Dim links As DocumentLink() = ParseXML(resStr)
        If links.Length = 1 Then
            Return links(0)
        End If
        Throw New Exception("An Unknown Error occoured while creating a document link.")
    End Function

    Public Function UpdateLink(link As DocumentLink) As DocumentLink()
        CheckUsrId()
        ' For UpdateLink, CreateXML writes linkid, title, href and info but not docid, so a
        ' changed link.DocId is not sent.
        Dim xmlStr As String = CreateXML(m_userId, Action.UpdateLink, link.LinkId, link.DocId, link.Title, link.Link, link.Info)
        Dim resStr As String = ""
        Dim calLSecs As Int64
        SimpleInterface.ExecuteProcess(ServerObject.Type.SBODocumentLink, xmlStr, resStr, calLSecs)
        Return ParseXML(resStr)
    End Function

    Public Sub DeleteLink(link As DocumentLink)
        CheckUsrId()
        Dim xmlStr As String = CreateXML(m_userId, Action.DeleteLink, link.LinkId)
        Dim resStr As String = ""
        Dim calLSecs As Int64
        SimpleInterface.ExecuteProcess(ServerObject.Type.SBODocumentLink, xmlStr, resStr, calLSecs)
    End Sub

    ''' <summary>
    ''' Reads the cache from the last ParseDetails. An unknown id is stored with an empty string,
    ''' and that empty string is returned.
    ''' </summary>
    Public Function GetCCDocnoKD(docId As Integer) As String
        If m_docNoDict.ContainsKey(docId) Then
            Return m_docNoDict(docId)
        Else
            If Not m_docNoDict.ContainsKey(docId) Then
                m_docNoDict.Add(docId, "")
            End If
            Return m_docNoDict(docId)
        End If
    End Function

    ''' <summary>
    ''' An unknown id gets a placeholder user named " Unknown User ", which stays cached until the
    ''' next ParseDetails replaces the dictionary.
    ''' </summary>
    Public Function GetUser(usrid As Int64) As SipUser
        If m_userDict.ContainsKey(usrid) Then
            Return m_userDict(usrid)
        Else
            If Not m_userDict.ContainsKey(usrid) Then
                Dim usr As New SipUser
                usr.ID = usrid
                usr.UserName = " Unknown User "
                m_userDict.Add(usrid, usr)
            End If
            Return m_userDict(usrid)
        End If
    End Function

    ''' <summary>
    ''' Reads two tables from one reply. In docIdinfo, cc "a", docno "b" and kd "c" give "a b c",
    ''' and empty parts still leave their spaces.
    ''' </summary>
    Protected Sub ParseDetails(xml As String)
        Dim x As New IxsaLix.Data.XML.Manager(xml)
        If x.IsValid Then
            x.SetTable("docIdinfo")
            Dim docNo As String
            m_docNoDict = New Dictionary(Of Integer, String)
            Dim docid As Integer
            While Not x.EOF
                docid = x.ValNum("docid")
                docNo = x.ValStr("cc") & " " & x.ValStr("docno") & " " & x.ValStr("kd")
                ' Dictionary.Add throws ArgumentException if the reply repeats a docid, and the
                ' same holds for usrid below.
                m_docNoDict.Add(docid, docNo)
                x.MoveNext()
            End While

            x.SetTable("user")
            m_userDict = New Dictionary(Of Int64, SipUser)
            Dim usr As SipUser
            While Not x.EOF
                usr = New SipUser()
                usr.ID = x.ValNum("usrid")
                usr.UserName = x.ValStr("usrnme")
                usr.PreName = x.ValStr("prenme")
                usr.LastName = x.ValStr("nme")
                usr.EMail = x.ValStr("email")
                m_userDict.Add(usr.ID, usr)
                x.MoveNext()
            End While
        Else
            ' On invalid XML, both caches keep their previous contents.
            Throw New Exception("Server returned invalid xml: " & xml)
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-row info table whose columns depend on the action. For example, DeleteLink for
    ''' user 12 and link 7 gives only usrid "12", action "5" and linkid "7".
    ''' </summary>
    Protected Shared Function CreateXML(usrId As Integer, act As Action, Optional linkId As Integer = -1, Optional docId As Integer = -1, Optional title As String = "", Optional href As String = "", Optional info As String = "") As String
        Dim x As New IxsaLix.Data.XML.Manager
        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("action")
        If act = Action.ViewLinksForDocument Or act = Action.AddLink Then
            x.AddField("docid")
        End If
        If act = Action.AddLink Or act = Action.UpdateLink Then
            x.AddField("title")
            x.AddField("href")
            x.AddField("info")
        End If
        If act = Action.DeleteLink Or act = Action.UpdateLink Then
            x.AddField("linkid")
        End If
        x.AddNew()
        x.ValStr("usrid") = usrId.ToString()
        ' The enum's numeric value is sent as text, so renumbering Action changes what the server
        ' receives.
        x.ValStr("action") = CInt(act).ToString()
        If act = Action.ViewLinksForDocument Or act = Action.AddLink Then
            x.ValStr("docid") = docId.ToString()
        End If
        If act = Action.AddLink Or act = Action.UpdateLink Then
            x.ValStr("title") = title
            x.ValStr("href") = href
            x.ValStr("info") = info
        End If
        If act = Action.DeleteLink Or act = Action.UpdateLink Then
            x.ValStr("linkid") = linkId.ToString
        End If
        Return x.Source
    End Function

    ''' <summary>
    ''' Each row becomes a link that holds this editor. Invalid XML yields an empty array rather
    ''' than an exception.
    ''' </summary>
    Protected Function ParseXML(xmlResult As String) As DocumentLink()
        Dim results As New List(Of DocumentLink)
        Dim xm As New IxsaLix.Data.XML.Manager(xmlResult)
        If xm.IsValid Then
            xm.SetTable("DocumentLink")
            While Not xm.EOF
                Dim linkId As Int32 = CInt(xm.ValNum("id"))
                Dim docId As Int32 = CInt(xm.ValNum("docid"))
                Dim creUsr As Int64 = xm.ValNum("crusr")
                Dim lModUsr As Int64 = xm.ValNum("lmodusr")
                Dim creDate As Date = xm.ValDate("crtme")
                Dim lModDate As Date = xm.ValDate("lmodtme")
                Dim dokLnk As New DocumentLink(linkId, Me, creUsr, lModUsr, creDate, lModDate)
                dokLnk.DocId = docId
                dokLnk.Title = xm.ValStr("title")
                ' The server's dest column becomes the Link property.
                dokLnk.Link = xm.ValStr("dest")
                dokLnk.Info = xm.ValStr("info")
                results.Add(dokLnk)
                xm.MoveNext()
            End While
        End If
        Return results.ToArray()
    End Function

    Protected Sub CheckUsrId()
        If m_userId <= 0 Then
            Throw New InvalidOperationException("Invalid UserId " & m_userId.ToString & " (UserId not set?)")
        End If
    End Sub

    ''' <summary>
    ''' Of these values, only ViewLinksForDocument, AddLink, UpdateLink and DeleteLink are used
    ''' here.
    ''' </summary>
    Protected Enum Action
        GetLinkDetails = 0
        ViewAllLinks = 1
        ViewLinksForDocument = 2
        AddLink = 3
        UpdateLink = 4
        DeleteLink = 5
        ViewLinksForFamily = 6
    End Enum

End Class
