' Holds the per-document state of one OPS download item on top of the shared load item: the
' document id, system and format used for retrieval, the original link, and whether the inquiry is
' finished. LoadNow folds that inquiry flag into the base readiness flag.
Namespace Download.Ops
Friend Class OpsLoadItem
    Inherits LoadItemSep
    Private m_seDocId As String
    Private m_seSystem As String
    Private m_seFormat As String

    ' link attribute of OPS document response
    Private m_seLink As String

    ' Initialize property data on creation
    Public Sub New(ByVal oRelatedDoc As DownloadDocument)
        MyBase.New(oRelatedDoc)
        ' MyBase.New runs first, so only fields still Nothing afterwards are set to an empty
        ' string; m_seLink gets no default and can stay Nothing.
        If (m_seDocId Is Nothing) Then
            m_seDocId = ""
        End If
        If m_seSystem Is Nothing Then
            m_seSystem = ""
        End If
        If m_seFormat Is Nothing Then
            m_seFormat = ""
        End If
    End Sub

    Protected Overrides Sub copyPersistendData(ByVal oLoadItem As LoadItem)
        MyBase.copyPersistendData(oLoadItem)
        ' The cast assumes the source is also an OpsLoadItem, and the link is not among the copied
        ' fields.
        Dim oth As OpsLoadItem = oLoadItem
        Me.m_seDocId = oth.m_seDocId
        Me.m_seSystem = oth.m_seSystem
        Me.m_seFormat = oth.m_seFormat
        If m_seDocId.Length > 0 Then
            inqDone = inqDone
        End If
    End Sub

    Public Overrides ReadOnly Property loaderId() As Integer
        Get
            Return OpsDownload.iGlobalId
        End Get
    End Property

    Public Property eDocId() As String
        Get
            eDocId = m_seDocId
        End Get
        Set(ByVal Value As String)
            m_seDocId = Value
        End Set
    End Property

    Public Property eSystem() As String
        Get
            eSystem = m_seSystem
        End Get
        Set(ByVal Value As String)
            m_seSystem = Value
        End Set
    End Property

    Public Property eFormat() As String
        Get
            eFormat = m_seFormat
        End Get
        Set(ByVal Value As String)
            m_seFormat = Value
        End Set
    End Property

    ' the original link attribute of the OPS response 
    ' for a document
    Public Property eLink() As String
        Get
            eLink = Me.m_seLink
        End Get
        Set(ByVal Value As String)
            Me.m_seLink = Value
        End Set
    End Property

    Public ReadOnly Property LoadNow() As Boolean
        Get
            ' True only while the base reports the item ready and the inquiry has not yet
            ' completed.
            LoadNow = MyBase.loadNow And Not inqDone
        End Get
    End Property
End Class
End Namespace
