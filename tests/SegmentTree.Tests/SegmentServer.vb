Imports IxsaLix.Data.XML
Imports MessageCompClient
Imports SipServerComm

''' <summary>
''' The segment server of the tests, set as SipServerComm's intern server object for the segment
''' requests: it keeps a small public segment tree with the user's own folder, two stored searches
''' and the notification setting, and answers the requests of the tree, the add/move/delete calls,
''' the details, the notification and the stored-search list in the form the client reads them.
''' Every other request (the user options) gets an empty result.
''' </summary>
Public Class SegmentServer
    Implements IMessageComp

    Public Class Sgt
        Public Id As Long
        Public ParId As Long
        Public Pms As Long
        Public Txt As String
        Public Dsc As String = ""
        Public Cmt As String = ""
        Public SrchId As Long
        Public FamCnt As Long
    End Class

    Public Const PublicTop As Long = 100000010
    Public Const Patents As Long = 100000011
    Public Const Archive As Long = 100000012
    Public Const ReadOnlyFolder As Long = 100000013
    Public Const MyFolder As Long = 100000020

    Public ReadOnly Segments As New Dictionary(Of Long, Sgt)
    Public ReadOnly Searches As New Dictionary(Of Long, String) From {{7, "Solar cells"}, {9, "Wind turbines"}}
    Public ReadOnly Requests As New List(Of ServerObject.Type)
    Public NotifyOn As Boolean = False
    Public NotifyPeriod As Integer = 0
    ''' <summary>
    ''' While set, the stored-search request is answered with text that is no XML list.
    ''' </summary>
    Public BrokenSearchList As Boolean = False
    Private nextId As Long = 100000100

    Public Shared ReadOnly Procedures As Integer() = {ServerObject.Type.InGetSgtTree, ServerObject.Type.InAddSgtTree,
        ServerObject.Type.InDeleteSgtTree, ServerObject.Type.InSgtDetail, ServerObject.Type.InNtfyOnSgtAss,
        ServerObject.Type.InGlobalSearch6, ServerObject.Type.SBOUserOptions}

    Public Sub New()
        Add(PublicTop, 100000001, 8, "Public", 0)
        Add(Patents, PublicTop, 8, "Patents", 3)
        Add(Archive, PublicTop, 8, "Archive", 0)
        Add(ReadOnlyFolder, PublicTop, 1, "Read only", 2)
        Add(MyFolder, 0, -101, "My folder", 0)
    End Sub

    Private Sub Add(id As Long, parId As Long, pms As Long, txt As String, famCnt As Long)
        Segments(id) = New Sgt With {.Id = id, .ParId = parId, .Pms = pms, .Txt = txt, .FamCnt = famCnt}
    End Sub

    ''' <summary>
    ''' Routes the segment requests of SipServerComm to this server.
    ''' </summary>
    Public Sub Register()
        SimpleInterface.SetInternServerObject(Me)
        SimpleInterface.SetInternServerServices(Procedures)
    End Sub

    Public Property UserId As Integer Implements IMessageComp.UserId

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        Dim req As New Manager(inXML)
        Dim res As New Manager()
        SyncLock Me
            Requests.Add(CType(procNo, ServerObject.Type))
            Select Case CType(procNo, ServerObject.Type)
                Case ServerObject.Type.InGetSgtTree
                    Tree(req, res)
                Case ServerObject.Type.InAddSgtTree
                    AddOrMove(req, res)
                Case ServerObject.Type.InDeleteSgtTree
                    req.SetTable("info")
                    Segments.Remove(req.ValNum("sgtid"))
                Case ServerObject.Type.InSgtDetail
                    Detail(req, res)
                Case ServerObject.Type.InNtfyOnSgtAss
                    Notify(req, res)
                Case ServerObject.Type.InGlobalSearch6
                    If BrokenSearchList Then Return New MessageCompResponse With {.ReturnStr = "server busy"}
                    res.AddTable("srch")
                    res.AddField("id")
                    res.AddField("name")
                    For Each srch In Searches
                        res.AddNew()
                        res.ValNum("id") = srch.Key
                        res.ValStr("name") = srch.Value
                    Next
            End Select
        End SyncLock
        Return New MessageCompResponse With {.ReturnStr = res.Source}
    End Function

    ''' <summary>
    ''' The whole tree, or with fstsgtid the segment and its children.
    ''' </summary>
    Private Sub Tree(req As Manager, res As Manager)
        req.SetTable("info")
        Dim fstId As Long = req.ValNum("fstsgtid")
        res.AddTable("info")
        res.AddField("issuperadmin")
        res.AddField("notRelId")
        res.AddNew()
        res.ValBool("issuperadmin") = False
        res.ValNum("notRelId") = -1
        res.AddTable("sgt")
        For Each fld As String In New String() {"id", "parid", "pms", "txt", "dsc", "cmt", "famcnt", "srchId"}
            res.AddField(fld)
        Next
        For Each s As Sgt In Segments.Values
            If fstId = 0 OrElse s.Id = fstId OrElse s.ParId = fstId Then
                res.AddNew()
                res.ValNum("id") = s.Id
                res.ValNum("parid") = s.ParId
                res.ValNum("pms") = s.Pms
                res.ValStr("txt") = s.Txt
                res.ValStr("dsc") = s.Dsc
                res.ValStr("cmt") = s.Cmt
                res.ValNum("famcnt") = s.FamCnt
                res.ValNum("srchId") = s.SrchId
            End If
        Next
    End Sub

    ''' <summary>
    ''' Id 1234 asks for a new segment under parid; any other id moves that segment there.
    ''' </summary>
    Private Sub AddOrMove(req As Manager, res As Manager)
        req.SetTable("newsgt")
        Dim id As Long = req.ValNum("id")
        Dim parId As Long = req.ValNum("parid")
        If id = 1234 Then
            nextId += 1
            Add(nextId, parId, Segments(parId).Pms, req.ValStr("txt"), 0)
            res.AddTable("newsgt")
            res.AddField("newid")
            res.AddField("newparid")
            res.AddNew()
            res.ValNum("newid") = nextId
            res.ValNum("newparid") = parId
        Else
            Segments(id).ParId = parId
        End If
    End Sub

    ''' <summary>
    ''' procid 2 stores the details of a segment; any other request reads the users and filters
    ''' of the segment's group (one user, one filter, filter 0 active).
    ''' </summary>
    Private Sub Detail(req As Manager, res As Manager)
        req.SetTable("info")
        If req.ValNum("procid") = 2 Then
            req.SetTable("sgt")
            Dim s As Sgt = Segments(req.ValNum("sgtid"))
            If req.ValNum("dtlchg") = 1 Then
                s.Txt = req.ValStr("title")
                s.Cmt = req.ValStr("cmt")
                s.Dsc = req.ValStr("dsc")
            End If
            If req.ValNum("srchchg") = 1 Then s.SrchId = req.ValNum("srchid")
            res.AddTable("result")
            res.AddField("return")
            res.AddNew()
            res.ValStr("return") = "ok"
        Else
            res.AddTable("usr")
            For Each fld As String In New String() {"usrId", "usrNme", "email", "nme", "preNme"}
                res.AddField(fld)
            Next
            res.AddNew()
            res.ValNum("usrId") = 1
            res.ValStr("usrNme") = "tester"
            res.ValStr("nme") = "Tester"
            res.AddTable("fltnet")
            res.AddField("filterid")
            res.AddField("name")
            res.AddNew()
            res.ValNum("filterid") = 3
            res.ValStr("name") = "EP only"
        End If
    End Sub

    Private Sub Notify(req As Manager, res As Manager)
        req.SetTable("info")
        If req.ValStr("ntfyproc") = "set" Then
            NotifyOn = req.ValBool("ntfy")
            NotifyPeriod = req.ValNum("prd")
        Else
            res.AddTable("result")
            res.AddField("ntfy")
            res.AddField("prd")
            res.AddNew()
            res.ValBool("ntfy") = NotifyOn
            res.ValNum("prd") = NotifyPeriod
        End If
    End Sub

End Class
