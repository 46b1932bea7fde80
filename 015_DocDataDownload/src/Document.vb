' Holds per-document download requests and their typed results, and drives the download of them. A
' Document carries a document id, an optional member id and a bit set of DownloadParameter flags,
' and XmlCreator builds a request from an array of them with one table per flag.
' DataDownloader.Download is called with such an array, a user and a language, and results are
' read back from each Document's Values dictionary, keyed by flag and holding DownloadValue
' subclasses. FullTextLoader and Itf wrap that call: the first caches the four text sections per
' id and exposes one selected document, the second runs downloads on a worker thread with retries
' and drops documents cancelled meanwhile.
Imports SipServerComm
Imports System.Drawing

Public Class Document
    ''' <summary>
    ''' MemId stays 0 when the two-argument constructor is used.
    ''' </summary>
    Public DocId As Long = 0
    Public MemId As Long = 0
    ''' <summary>
    ''' A document asks for every flag whose bit is set here, as XmlCreator and FullTextLoader test
    ''' with (Parameter And flag) = flag.
    ''' </summary>
    Public Parameter As DownloadParameter = DownloadParameter.None
    ''' <summary>
    ''' Readers below cast entries by key, so the Family entry must be a FamilyValue or DirectCast
    ''' throws InvalidCastException.
    ''' </summary>
    Public Values As New Dictionary(Of DownloadParameter, DownloadValue)

#Region "Constructors"
    Public Sub New()

    End Sub
    Public Sub New(ByVal inDocId As Long, ByVal inPar As DownloadParameter)
        SubNew(inDocId, 0, inPar)
    End Sub
    Public Sub New(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter)
        SubNew(inDocId, inMemId, inPar)
    End Sub
    Private Sub SubNew(ByVal inDocId As Long, ByVal inMemId As Long, ByVal inPar As DownloadParameter)
        DocId = inDocId : MemId = inMemId : Parameter = inPar
    End Sub
#End Region

    ''' <summary>
    ''' Looks up this document's own id in the Family value's member list and returns that member's
    ''' FullName; it gives an empty string both when no Family value is stored and when the list
    ''' lacks DocId.
    ''' </summary>
    Public Function GetDocNo() As String
        If Values.ContainsKey(DownloadParameter.Family) Then
            With DirectCast(Values(DownloadParameter.Family), FamilyValue)
                If .List.ContainsKey(DocId) Then Return .List(DocId).FullName
            End With
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Same Family lookup as GetDocNo, but yields the member's CC field.
    ''' </summary>
    Public ReadOnly Property CC() As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                With DirectCast(Values(DownloadParameter.Family), FamilyValue)
                    If .List.ContainsKey(DocId) Then Return .List(DocId).CC
                End With
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Returns the member's DocNo field, which is a separate field from the FullName that GetDocNo
    ''' returns.
    ''' </summary>
    Public ReadOnly Property DocNo() As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                With DirectCast(Values(DownloadParameter.Family), FamilyValue)
                    If .List.ContainsKey(DocId) Then Return .List(DocId).DocNo
                End With
            End If
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Same Family lookup, yielding the member's KD field.
    ''' </summary>
    Public ReadOnly Property KD() As String
        Get
            If Values.ContainsKey(DownloadParameter.Family) Then
                With DirectCast(Values(DownloadParameter.Family), FamilyValue)
                    If .List.ContainsKey(DocId) Then Return .List(DocId).KD
                End With
            End If
            Return ""
        End Get
    End Property


End Class

''' <summary>
''' Base of every result stored in Document.Values; most subclass constructors set Parameter to the
''' flag they answer, while TranslationValue and CommentValue leave it at None.
''' </summary>
Public Class DownloadValue
    Public Parameter As DownloadParameter = DownloadParameter.None
End Class

Public Class ImageValue : Inherits DownloadValue
    Public Image As Image = Nothing
    Public Sub New(ByVal img As Image)
        Image = img : Parameter = DownloadParameter.Image
    End Sub
End Class

''' <summary>
''' The flag comes in as an argument because FullTextLoader.Download casts the Title, Abstract,
''' Claims and Description entries all to this one type.
''' </summary>
Public Class FullTextValue : Inherits DownloadValue
    Public Text As String = ""
    Public OrgCC As String = ""
    Public OrgDocNO As String = ""
    Public OrgKD As String = ""
    Public OrgLg As String = ""
    Public LgList As New List(Of String)
    Public Sub New(ByVal inText As String, ByVal p As DownloadParameter)
        Text = inText
        Parameter = p
    End Sub
    ''' <summary>
    ''' Adds a language code once, so repeated calls keep LgList free of duplicates; the string
    ''' comparison is case-sensitive.
    ''' </summary>
    Public Sub SetLg(ByVal lg As String)
        If Not LgList.Contains(lg) Then LgList.Add(lg)
    End Sub
End Class
''' <summary>
''' No constructor sets Parameter here, so it stays None; status entries are keyed by a string and
''' both nested types carry a Lng code.
''' </summary>
Public Class TranslationValue : Inherits DownloadValue
    Public Class AvailableTranslationTexts
        Public Lng As String
        Public Title As String
        Public Abst As String
        Public Clm As String
        Public Dsc As String
        Public IsLight As Boolean
    End Class
    Public Class AvailableTranslationStatus
        Public Lng As String
        Public Title As Boolean
        Public Abst As Boolean
        Public Clm As Boolean
        Public Dsc As Boolean
        Public IsLight As Boolean
    End Class
    Public AvailTransStatus As New Dictionary(Of String, AvailableTranslationStatus)
    Public AvailTransText As New List(Of AvailableTranslationTexts)
End Class

Public Class FullTextLGValue : Inherits DownloadValue
    Public LgList As New Dictionary(Of TextType, List(Of String))
    Public Sub New()
        Parameter = DownloadParameter.FullTextLG
    End Sub
    ''' <summary>
    ''' Creates the list for a text type on first use, then adds the language once, so LgList(p)
    ''' exists for every type passed at least once.
    ''' </summary>
    Public Sub SetLg(ByVal p As TextType, ByVal lg As String)
        If Not LgList.ContainsKey(p) Then LgList.Add(p, New List(Of String))
        If Not LgList(p).Contains(lg) Then LgList(p).Add(lg)
    End Sub
End Class

Public Class AppInvValue : Inherits DownloadValue
    Public List As New Dictionary(Of Long, String)
    Public Sub New(ByVal p As DownloadParameter)
        Parameter = p
    End Sub
    ''' <summary>
    ''' The first text for an id wins; a later Add with the same id is ignored instead of replacing
    ''' it.
    ''' </summary>
    Public Sub Add(ByVal id As Long, ByVal txt As String)
        If Not List.ContainsKey(id) Then List.Add(id, txt)
    End Sub
End Class

Public Class IPCValue : Inherits DownloadValue
    Public List As New List(Of Long)
    Public Sub New()
        Parameter = DownloadParameter.IPC
    End Sub
    ''' <summary>
    ''' Keeps ids in first-insertion order without duplicates.
    ''' </summary>
    Public Sub Add(ByVal id As Long)
        If Not List.Contains(id) Then List.Add(id)
    End Sub
End Class

Public Class FamilyValue : Inherits DownloadValue
    Public List As New Dictionary(Of Long, SipPatentMember)
    Public Sub New()
        Parameter = DownloadParameter.Family
    End Sub
    ''' <summary>
    ''' Keys by pat.DocId, not by the docId argument, and a repeated id replaces the stored member,
    ''' so the last Add for an id wins.
    ''' </summary>
    Public Sub Add(ByVal docId As Long, ByVal pat As SipPatentMember)
        If List.ContainsKey(pat.DocId) Then List(pat.DocId) = pat Else List.Add(pat.DocId, pat)
    End Sub
    ''' <summary>
    ''' Collects each stored member's DocId in enumeration order; since the keys are those same ids,
    ''' the result matches the key set.
    ''' </summary>
    Public Function GetDocIds() As Long()
        Dim rVal As New List(Of Long)
        For Each p As SipPatentMember In List.Values
            rVal.Add(p.DocId)
        Next
        Return rVal.ToArray
    End Function
End Class

Public Class BiblioValue : Inherits DownloadValue
    Public Published As DateTime
    Public Filed As DateTime
    Public LegalState As Integer
    Public PrioCC As String
    Public PrioAppNo As String
    Public PrioKD As String
    Public PrioFiled As DateTime
    ''' <summary>
    ''' The shorter constructor leaves the priority strings at Nothing and PrioFiled at
    ''' DateTime.MinValue.
    ''' </summary>
    Public Sub New(ByVal pub As DateTime, ByVal fil As DateTime, ByVal ls As Integer)
        Parameter = DownloadParameter.Biblio
        Published = pub : Filed = fil : LegalState = ls
    End Sub
    Public Sub New(ByVal pub As DateTime, ByVal fil As DateTime, ByVal ls As Integer, ByVal pCC As String, ByVal pAppN As String, ByVal pKD As String, ByVal pFiled As DateTime)
        Parameter = DownloadParameter.Biblio
        Published = pub : Filed = fil : LegalState = ls
        PrioCC = pCC : PrioAppNo = pAppN : PrioKD = pKD : PrioFiled = pFiled
    End Sub
End Class

Public Class SegmentValue : Inherits DownloadValue
    Public SgtList As New List(Of Long)
    ''' <summary>
    ''' Maps a segment id to a two-element array, index 0 the text and index 1 the path, as read by
    ''' GetSgtText and GetSgtPath.
    ''' </summary>
    Private mSgtInfoList As New Dictionary(Of Long, String())
    Public Sub New()
        Parameter = DownloadParameter.Segment
    End Sub
    Public Sub Add(ByVal sgtId As Long)
        If Not SgtList.Contains(sgtId) Then SgtList.Add(sgtId)
    End Sub

    ''' <summary>
    ''' Locks the instance so concurrent adders don't corrupt the dictionary; the first info for an
    ''' id is kept and later ones are dropped.
    ''' </summary>
    Public Sub AddSgtInfo(ByVal sgtId As Long, sgtTxt As String, sgtPath As String)
        SyncLock Me
            If Not mSgtInfoList.ContainsKey(sgtId) Then mSgtInfoList.Add(sgtId, New String() {sgtTxt, sgtPath})
        End SyncLock
    End Sub
    Public Function GetSgtText(ByVal sgtId As Long) As String
        If mSgtInfoList.ContainsKey(sgtId) Then
            Return mSgtInfoList(sgtId)(0)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Falls back to the segment text when the stored path has length zero, so a segment added
    ''' without a path still yields its text; an unknown id yields an empty string.
    ''' </summary>
    Public Function GetSgtPath(ByVal sgtId As Long) As String
        If mSgtInfoList.ContainsKey(sgtId) Then
            Dim sgtPath As String = mSgtInfoList(sgtId)(1)
            If sgtPath.Length > 0 Then Return sgtPath Else Return GetSgtText(sgtId)
        End If
        Return ""
    End Function
End Class

''' <summary>
''' Call Download once to fill the cache, then LoadFulltext to select a document; the properties
''' below read only from the selected entry.
''' </summary>
Public Class FullTextLoader
    Private mFtValues As New Dictionary(Of Long, FTValue)
    ''' <summary>
    ''' Starts as an empty entry with id 0, so properties read before any LoadFulltext return empty
    ''' strings.
    ''' </summary>
    Private mActFtValue As New FTValue(0)

    Private m_usr As IxsaLix.Types.User
    Private m_language As String

    Private Class FTValue
        Public DocId As Long = 0
        Public Title As String = "" : Public Abstract As String = "" : Public Claims As String = "" : Public Description As String = ""
        Public TitleLG As String = "" : Public AbstractLG As String = "" : Public ClaimsLG As String = "" : Public DescriptionLG As String = ""
        Public Sub New(ByVal inDocId As Long)
            DocId = inDocId
        End Sub
        Public Sub New(ByVal inDocId As Long, ByVal t As String, ByVal a As String, ByVal c As String, ByVal d As String, ByVal tLg As String, ByVal aLg As String, ByVal cLg As String, ByVal dLg As String)
            DocId = inDocId : Title = t : Abstract = a : Claims = c : Description = d
            TitleLG = tLg : AbstractLG = aLg : ClaimsLG = cLg : DescriptionLG = dLg
        End Sub
    End Class


    ''' <summary>
    ''' Pre-creates one empty entry per id; a duplicate id in docIds makes Dictionary.Add throw
    ''' ArgumentException.
    ''' </summary>
    Public Sub New(ByVal docIds As Integer(), ByVal usr As IxsaLix.Types.User, ByVal language As String)
        m_usr = usr : m_language = language

        For Each docId As Integer In docIds
            mFtValues.Add(docId, New FTValue(docId))
        Next
    End Sub
    ''' <summary>
    ''' An id not given to the constructor gets a fresh empty entry that is not stored, so its
    ''' properties stay empty even after Download.
    ''' </summary>
    Public Sub LoadFulltext(ByVal docId As Integer)
        If mFtValues.ContainsKey(docId) Then mActFtValue = mFtValues(docId) Else mActFtValue = New FTValue(docId)

    End Sub

    Public ReadOnly Property AbstactLng() As String
        Get
            Return mActFtValue.AbstractLG
        End Get
    End Property

    Public ReadOnly Property Abstract As String
        Get
            Return mActFtValue.Abstract
        End Get
    End Property

    Public ReadOnly Property Claim As String
        Get
            Return mActFtValue.Claims
        End Get
    End Property
    Public ReadOnly Property ClaimLng() As String
        Get
            Return mActFtValue.ClaimsLG
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return mActFtValue.Description
        End Get
    End Property
    Public ReadOnly Property DescriptionLng() As String
        Get
            Return mActFtValue.DescriptionLG
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return mActFtValue.Title
        End Get
    End Property
    Public ReadOnly Property TitleLng() As String
        Get
            Return mActFtValue.TitleLG
        End Get
    End Property

    ''' <summary>
    ''' Copies each section's text and its OrgLg language into the cached entry. A section is taken
    ''' only if the document asked for it and Values holds it, so missing sections keep their
    ''' earlier values. mFtValues(d.DocId) always finds an entry because LoadFromServer builds
    ''' exactly one Document per cached id.
    ''' </summary>
    Public Sub Download()
        Dim pars As DownloadParameter() = New DownloadParameter() {DownloadParameter.Title, DownloadParameter.Abstract, DownloadParameter.Claims, DownloadParameter.Description}
        Dim docs As Document() = LoadFromServer()

        For Each d As Document In docs
            Dim ftValue As FTValue = mFtValues(d.DocId)
            For Each p As DownloadParameter In pars
                If (d.Parameter And p) = p And d.Values.ContainsKey(p) Then
                    With DirectCast(d.Values(p), FullTextValue)
                        If p = DownloadParameter.Title Then ftValue.Title = .Text : ftValue.TitleLG = .OrgLg
                        If p = DownloadParameter.Abstract Then ftValue.Abstract = .Text : ftValue.AbstractLG = .OrgLg
                        If p = DownloadParameter.Claims Then ftValue.Claims = .Text : ftValue.ClaimsLG = .OrgLg
                        If p = DownloadParameter.Description Then ftValue.Description = .Text : ftValue.DescriptionLG = .OrgLg
                    End With
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Builds one FullText request per cached id; the same Document objects passed to
    ''' DataDownloader.Download are returned, so whatever that call stores in their Values reaches
    ''' Download.
    ''' </summary>
    Private Function LoadFromServer() As Document()
        Dim DocList As New List(Of Document)
        For Each ff As FTValue In mFtValues.Values
            DocList.Add(New Document(ff.DocId, DownloadParameter.FullText))
        Next

        DataDownloader.Download(DocList.ToArray, m_usr, m_language)
        Return DocList.ToArray
    End Function

End Class

''' <summary>
''' Init must run before any download, since meUsr is handed to DataDownloader as is. Blocking
''' overloads return DataDownloader's result; async overloads start a thread and report through
''' DownloadReady.
''' </summary>
Public Class Itf
    Public Event DownloadReady(ByVal dd As Document(), ByVal requestedLng As String)
    Private meCancelList As New List(Of Long)
    Private meUsr As IxsaLix.Types.User = Nothing

    Public Sub Init(ByVal inUsr As IxsaLix.Types.User)
        meUsr = inUsr
    End Sub
    ''' <summary>
    ''' Download document
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks>Download in registered client language</remarks>
    Public Sub Download(ByVal d As Document)
        Download(New Document() {d})
    End Sub
    Public Sub Download(ByVal d As Document, ByVal inLng As String)
        Download(New Document() {d}, inLng)
    End Sub

    ''' <summary>
    ''' Download documents
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks>Download in registered client language</remarks>
    Public Function Download(ByVal d As Document()) As Boolean
        Return Download(d, "")
    End Function
    Public Function Download(ByVal d As Document(), ByVal inLng As String) As Boolean
        Return DataDownloader.Download(d, meUsr, inLng)
    End Function
    ''' <summary>
    ''' Download single document
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks>Download in registered client language</remarks>
    Public Sub DownloadAsync(ByVal d As Document)
        DownloadAsync(New Document() {d})
    End Sub
    Public Sub DownloadAsync(ByVal d As Document, ByVal inLng As String)
        DownloadAsync(New Document() {d}, inLng)
    End Sub

    ''' <summary>
    ''' Download multiple documents
    ''' </summary>
    ''' <param name="d"></param>
    ''' <remarks>Download in registered client language</remarks>
    Public Function DownloadAsync(ByVal d As Document()) As Boolean
        DownloadAsync(d, "")
    End Function
    ''' <summary>
    ''' The array and language travel packed in one Object array because Thread.Start takes a single
    ''' argument; THREAD_DownloadAsync unpacks them in the same order.
    ''' </summary>
    Public Function DownloadAsync(ByVal d As Document(), ByVal inLng As String) As Boolean
        Dim thDownload As New System.Threading.Thread(AddressOf THREAD_DownloadAsync)
        Dim pars As Object() = New Object() {d, inLng}
        thDownload.Name = "Download"
        thDownload.Start(pars)
    End Function
    Private Sub THREAD_DownloadAsync(ByVal par As Object())
        Try
            Dim dd As Document() = par(0)
            Dim inLng As String = par(1)
            Dim isDown As Boolean

            ' Clears earlier cancellations of these ids first, so a document cancelled on a
            ' previous request can be delivered again.
            RemFromCancelList(DocListToIdList(dd))

            'Download
            For ii As Int32 = 1 To 5
                Dim outXml As String = ""
                isDown = DataDownloader.Download(dd, meUsr, inLng, outXml)
                If isDown And outXml.Trim.Length <> 0 Then Exit For
                System.Threading.Thread.Sleep(200)
            Next

            ' Ids cancelled while the download ran are filtered out, so handlers only get
            ' documents still wanted; the event is raised on the worker thread, not the caller's.
            RaiseEvent DownloadReady(GetValidDocList(dd), inLng)

        Catch ex As Exception
            ' Errors are reported and swallowed, and DownloadReady is then not raised.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling only affects which documents DownloadReady delivers; it does not stop a download
    ''' already running.
    ''' </summary>
    Public Sub Cancel(ByVal docId As Long)
        AddToCancelList(New Long() {docId})
    End Sub
    Private Sub AddToCancelList(ByVal ids As Long())
        ' meCancelList is shared with the worker thread, so every access goes through SyncLock on
        ' the list itself.
        SyncLock meCancelList
            For Each id As Long In ids
                If Not meCancelList.Contains(id) Then meCancelList.Add(id)
            Next
        End SyncLock
    End Sub

    Private Sub RemFromCancelList(ByVal ids As Long())
        SyncLock meCancelList
            For Each id As Long In ids
                If meCancelList.Contains(id) Then meCancelList.Remove(id)
            Next
        End SyncLock
    End Sub
    Private Function DocListToIdList(ByVal dd As Document()) As Long()
        Dim rVal As New List(Of Long)
        For Each d As Document In dd
            rVal.Add(d.DocId)
        Next
        Return rVal.ToArray
    End Function
    Private Function GetValidDocList(ByVal dd As Document()) As Document()
        Dim rVal As New List(Of Document)
        SyncLock meCancelList
            For Each d As Document In dd
                If Not meCancelList.Contains(d.DocId) Then rVal.Add(d)
            Next
        End SyncLock
        Return rVal.ToArray
    End Function
End Class

Public Class XmlCreator
    ''' <summary>
    ''' Builds the request of the document download: the info table (language, highlight, user id)
    ''' and one list table per single parameter flag, with a row (docId, memId) for each document
    ''' whose Parameter contains that flag.
    ''' </summary>
    Public Shared Function Create(ByVal dd As Document(), ByVal usr As IxsaLix.Types.User, ByVal lng As String) As String
        Dim x As New IxsaLix.Data.XML.Manager
        Dim p As DownloadParameter = DownloadParameter.Image

        x.AddTable("info")
        x.AddField("language")
        x.AddField("highlight")
        x.AddField("usrId")
        x.AddNew()
        x.ValStr("language") = lng
        x.ValStr("highlight") = ""
        x.ValNum("usrId") = usr.Id

        ' Walks the single-bit flags from Image (1) up to MaxValue (131072), giving 18 tables in
        ' enum order, each added even when no document asks for that flag. For example a Document
        ' with Parameter FullText (30) gets a row in titleLst, abstLst, clmLst and dscLst.
        While p <= DownloadParameter.MaxValue
            x.AddTable(GetTabName(p))
            x.AddField("docId")
            x.AddField("memId")
            For Each d As Document In dd
                If (d.Parameter And p) = p Then
                    x.AddNew()
                    x.ValNum("docId") = d.DocId
                    x.ValNum("memId") = d.MemId
                End If
            Next
            ' Doubling moves to the next bit; once p passes MaxValue the loop ends.
            p = CType(p * 2, DownloadParameter)
        End While

        Return x.Source
    End Function

    Private Shared Function GetTabName(ByVal p As DownloadParameter) As String
        Select Case p
            Case DownloadParameter.Image : Return "imgLst"
            Case DownloadParameter.Title : Return "titleLst"
            Case DownloadParameter.Abstract : Return "abstLst"
            Case DownloadParameter.Claims : Return "clmLst"
            Case DownloadParameter.Description : Return "dscLst"
            Case DownloadParameter.Applicant : Return "assLst"
            Case DownloadParameter.Inventor : Return "invLst"
            Case DownloadParameter.IPC : Return "ipcLst"
            Case DownloadParameter.Family : Return "memLst"
            Case DownloadParameter.Biblio : Return "bibLst"
            Case DownloadParameter.Comment : Return "cmtLst"
            Case DownloadParameter.Segment : Return "sgtRefLst"
            Case DownloadParameter.DocCmtStat : Return "docCmtLst"
            Case DownloadParameter.AddFldVal : Return "addFldLst"
            Case DownloadParameter.FullTextLG : Return "ftLgLst"
            Case DownloadParameter.DocumentLink : Return "docLinkLst"
            Case DownloadParameter.SegmentAssignment : Return "sgtAsgLst"
            ' Translation is the only other value Create's loop reaches, so it lands here.
            Case Else : Return "transLst"
        End Select
    End Function
End Class

''' <summary>
''' Values are distinct powers of two so they can be combined with Or and tested with And; FullText
''' is 2 Or 4 Or 8 Or 16 = 30. A new single flag must be the next power of two with MaxValue moved
''' to it, or XmlCreator.Create never emits its table.
''' </summary>
Public Enum DownloadParameter
    None = 0
    Image = 1
    Title = 2
    [Abstract] = 4
    Claims = 8
    Description = 16
    Applicant = 32
    Inventor = 64
    IPC = 128
    Family = 256
    Biblio = 512
    Comment = 1024
    Segment = 2048
    DocCmtStat = 4096
    AddFldVal = 8192
    FullTextLG = 16384
    DocumentLink = 32768
    SegmentAssignment = 65536
    Translation = 131072
    FullText = Title Or [Abstract] Or Claims Or Description

    ' HEIGHEST VALUE IN ENUM LIST !!!
    ' OBSERVE: Set to hightest value !
    MaxValue = Translation
End Enum

''' <summary>
''' Keys of FullTextLGValue.LgList; plain sequential values, not flags.
''' </summary>
Public Enum TextType As Integer
    Title = 1
    [Abstract] = 2
    Claims = 3
    [Description] = 4
End Enum

''' <summary>
''' Plain record of one comment; no constructor sets Parameter, so it stays None.
''' </summary>
Public Class CommentValue : Inherits DownloadValue
    Public DocId As Long
    Public MemId As Long
    Public FamId As Long
    Public [Comment] As String
    Public UsrId As Long
    Public UsrName As String
    Public EMail As String
    Public LMod As Date
End Class
