' Holds one document link record (document id, title, link target, info text, and creation and
' last-change audit data) and sends lookups, saving and deletion through the DocumentLinkEditor it
' was built with. Callers set DocId, Title, Link and Info through the properties, then call Update
' to hand the whole object back to the editor. Delete hands the object to the editor and then
' clears the id and the editor, which is what IsDeleted checks. After Delete, members that go
' through the editor have no editor left to call.
Imports IxsaLix
Imports MsgCompClient
Imports WcfClient
Public Class DocumentLink
#Region "variables"
  Protected m_linkId As Integer
  Protected m_linkEditor As DocumentLinkEditor

  Protected m_docId As Integer
  Protected m_title As String
  Protected m_link As String
  Protected m_info As String
  Protected m_creationUsr As Long
  Protected m_creationDate As DateTime
  Protected m_lastModUser As Long
  Protected m_lastModDate As DateTime

#End Region


#Region "public methods"

  ''' <summary>
  ''' Leaves the audit fields at their defaults: both user ids are 0 and both dates hold the default
  ''' DateTime.
  ''' </summary>
  Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor)
    m_linkId = linkId
    m_linkEditor = editor
  End Sub

  ''' <summary>
  ''' Sets the audit data once, here; outside code can only read it through the read-only properties
  ''' further down.
  ''' </summary>
  Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor, ByVal crUsrId As Long, ByVal lastModUsrId As Long, _
                 ByVal creationDate As DateTime, ByVal lastModDate As DateTime)
    m_linkId = linkId
    m_linkEditor = editor
    m_creationUsr = crUsrId
    m_creationDate = creationDate
    m_lastModUser = lastModUsrId
    m_lastModDate = lastModDate
  End Sub

  ''' <summary>
  ''' Passes the current DocId to the editor, so DocId should be set before this is called.
  ''' </summary>
  Public Function GetCCDocnoKD() As String
    CheckValid()
    Return m_linkEditor.GetCCDocnoKD(m_docId)
  End Function

  Public Function GetCreatorUser() As SipUser
    CheckValid()
    Return m_linkEditor.GetUser(m_creationUsr)
  End Function


  Public Function GetLastModUser() As SipUser
    CheckValid()
    Return m_linkEditor.GetUser(m_lastModUser)
  End Function


  ''' <summary>
  ''' True once Delete has run, or when the object was built with link id 0 or with no editor.
  ''' </summary>
  Public ReadOnly Property IsDeleted() As Boolean
    Get
      If m_linkId = 0 OrElse m_linkEditor Is Nothing Then Return True
      Return False
    End Get
  End Property

#End Region

#Region "internal methods"
  Private Sub CheckValid()
  End Sub

#End Region

#Region "properties"
  Public Property LinkId() As Integer
    Get
      CheckValid()
      Return m_linkId
    End Get
    Protected Set(ByVal Value As Integer)
      CheckValid()
      m_linkId = Value
    End Set
  End Property

  Public Property DocId() As Integer
    Get
      CheckValid()
      Return m_docId
    End Get
    Set(ByVal Value As Integer)
      CheckValid()

      m_docId = Value
    End Set
  End Property

  Public Property Title() As String
    Get
      CheckValid()
      Return m_title
    End Get
    Set(ByVal Value As String)
      CheckValid()
      ' The limit is on String.Length, so 1000 characters pass and 1001 throw; a Nothing value
      ' throws at Length before the check.
      If Value.Length > 1000 Then
        Throw New ArgumentException("title cannot be > 1000 B")
      End If
      m_title = Value
    End Set
  End Property

  Public Property Link() As String
    Get
      CheckValid()
      Return m_link
    End Get
    Set(ByVal Value As String)
      CheckValid()
      If Value.Length > 2000 Then
        Throw New ArgumentException("link-target cannot be > 2000 B")
      End If
      m_link = Value
    End Set
  End Property

  Public Property Info() As String
    Get
      CheckValid()
      Return m_info
    End Get
    Set(ByVal Value As String)
      CheckValid()
      If Value.Length > 8000 Then
        Throw New ArgumentException("link-infomation cannot be > 8000 B")
      End If
      m_info = Value
    End Set
  End Property


  Public ReadOnly Property UserCreatorId() As Long
    Get
      Return m_creationUsr
    End Get
  End Property

  Public ReadOnly Property CreationDate() As DateTime
    Get
      Return m_creationDate
    End Get
  End Property

  Public ReadOnly Property UserLastmodId() As Long
    Get
      Return m_lastModUser
    End Get
  End Property


  Public ReadOnly Property LastModDate() As System.DateTime
    Get
      Return m_lastModDate
    End Get
  End Property

  Public Sub Update()
    CheckValid()
    m_linkEditor.UpdateLink(Me)
  End Sub

  Public Sub Delete()
    CheckValid()
    m_linkEditor.DeleteLink(Me)
    m_linkId = 0
    m_linkEditor = Nothing
  End Sub
#End Region

End Class
