' Holds one link record: a document id, title, link target, info text and creation/last-change
' audit values. Lookups and persistence go through the DocumentLinkEditor passed to the
' constructor. Setters only change fields in memory, and Update hands the whole instance to the
' editor. Delete removes the link through the editor and then detaches the object, which is what
' IsDeleted reports.
Imports System

Public Class DocumentLink
    Protected m_linkId As Integer
    Protected m_linkEditor As DocumentLinkEditor

    Protected m_docId As Integer
    Protected m_title As String
    Protected m_link As String
    Protected m_info As String
    Protected m_creationUsr As Long
    Protected m_creationDate As System.DateTime
    Protected m_lastModUser As Long
    Protected m_lastModDate As System.DateTime

    ''' <summary>
    ''' The two-argument form leaves the audit fields at their defaults: user ids 0 and dates at
    ''' DateTime's zero value. Only the six-argument form fills them.
    ''' </summary>
    Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor)
        m_linkId = linkId
        m_linkEditor = editor
    End Sub

    Public Sub New(ByVal linkId As Integer, ByVal editor As DocumentLinkEditor, ByVal crUsrId As Long, ByVal lastModUsrId As Long, ByVal creationDate As System.DateTime, ByVal lastModDate As System.DateTime)
        m_linkId = linkId
        m_linkEditor = editor
        m_creationUsr = crUsrId
        m_creationDate = creationDate
        m_lastModUser = lastModUsrId
        m_lastModDate = lastModDate
    End Sub

    ''' <summary>
    ''' Uses DocId as it is at call time, so a DocId changed through the setter is what the editor
    ''' receives.
    ''' </summary>
    Public Function GetCCDocnoKD() As String
        CheckValid()
        Return m_linkEditor.GetCCDocnoKD(m_docId)
    End Function

    ''' <summary>
    ''' Passes the stored creator id to the editor. After the two-argument constructor that id is 0.
    ''' </summary>
    Public Function GetCreatorUser() As SipUser
        CheckValid()
        Return m_linkEditor.GetUser(m_creationUsr)
    End Function
    Public Function GetLastModUser() As SipUser
        CheckValid()
        Return m_linkEditor.GetUser(m_lastModUser)
    End Function

    ''' <summary>
    ''' Delete clears both fields, so True here means the link was deleted or was never given an id
    ''' or editor.
    ''' </summary>
    Public ReadOnly Property IsDeleted() As Boolean
        Get
            Return (m_linkId = 0) OrElse (m_linkEditor Is Nothing)
        End Get
    End Property

    Private Sub CheckValid()
    End Sub

    Public Property LinkId() As Integer
        Get
            CheckValid()
            Return m_linkId
        End Get
        Protected Set(ByVal value As Integer)
            CheckValid()
            m_linkId = value
        End Set
    End Property
    Public Property DocId() As Integer
        Get
            CheckValid()
            Return m_docId
        End Get
        Set(ByVal value As Integer)
            CheckValid()
            m_docId = value
        End Set
    End Property
    Public Property Title() As String
        Get
            CheckValid()
            Return m_title
        End Get
        Set(ByVal value As String)
            CheckValid()
            ' The limit is checked against String.Length, so 1000 characters pass and 1001 throw
            ' ArgumentException, leaving the previous title in place.
            If value.Length > 1000 Then Throw New ArgumentException("title cannot be > 1000 B")
            m_title = value
        End Set
    End Property
    Public Property Link() As String
        Get
            CheckValid()
            Return m_link
        End Get
        Set(ByVal value As String)
            CheckValid()
            ' Same rule as Title, with a limit of 2000 characters.
            If value.Length > 2000 Then Throw New ArgumentException("link-target cannot be > 2000 B")
            m_link = value
        End Set
    End Property
    Public Property Info() As String
        Get
            CheckValid()
            Return m_info
        End Get
        Set(ByVal value As String)
            CheckValid()
            ' Same rule as Title, with a limit of 8000 characters.
            If value.Length > 8000 Then Throw New ArgumentException("link-infomation cannot be > 8000 B")
            m_info = value
        End Set
    End Property
    ''' <summary>
    ''' The audit getters read fields directly without CheckValid. Delete does not clear these
    ''' fields, so they keep their values after it.
    ''' </summary>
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
    Public ReadOnly Property LastModDate() As DateTime
        Get
            Return m_lastModDate
        End Get
    End Property

    ''' <summary>
    ''' Until this call, changes made through the setters exist only in this object's fields.
    ''' </summary>
    Public Sub Update()
        CheckValid()
        m_linkEditor.UpdateLink(Me)
    End Sub

    Public Sub Delete()
        CheckValid()
        m_linkEditor.DeleteLink(Me)
        ' Clearing the id and the editor after DeleteLink is what makes IsDeleted return True.
        m_linkId = 0
        m_linkEditor = Nothing
    End Sub
End Class
