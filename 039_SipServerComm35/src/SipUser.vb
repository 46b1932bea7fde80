''' <summary>
''' Holds basic user data. Values are stored as given, with no checks. The parameterless constructor
''' leaves ID at 0 and the strings Nothing.
''' </summary>
Public Class SipUser
    ''' <summary>
    ''' The fields are Protected, so a derived class can change them directly without going through
    ''' the properties below.
    ''' </summary>
    Protected m_userId As Integer
    Protected m_userName As String
    Protected m_userPreName As String
    Protected m_userLastName As String
    Protected m_usermail As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies each argument into its field unchanged.
    ''' </summary>
    Public Sub New(ByVal usrId As Integer, ByVal userName As String, ByVal userPreName As String, ByVal userLastName As String, ByVal usermail As String)

        Me.m_userId = usrId
        Me.m_userName = userName
        Me.m_userPreName = userPreName
        Me.m_userLastName = userLastName
        Me.m_usermail = usermail

    End Sub

    ''' <summary>
    ''' The setter accepts any Integer, including 0 or negative values, so an ID of 0 does not show
    ''' whether a caller set it or left the default.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return Me.m_userId
        End Get
        Set(ByVal Value As Integer)
            Me.m_userId = Value

        End Set
    End Property

    ''' <summary>
    ''' The getter returns the last stored reference, so callers that compare or concatenate it must
    ''' allow for Nothing.
    ''' </summary>
    Public Property UserName() As String
        Get
            Return Me.m_userName
        End Get
        Set(ByVal Value As String)
            Me.m_userName = Value
        End Set
    End Property

    Public Property PreName() As String
        Get
            Return Me.m_userPreName
        End Get
        Set(ByVal Value As String)
            Me.m_userPreName = Value
        End Set
    End Property

    ''' <summary>
    ''' PreName and LastName are stored separately, and no combined name is built from them here.
    ''' </summary>
    Public Property LastName() As String
        Get
            Return Me.m_userLastName
        End Get
        Set(ByVal Value As String)
            Me.m_userLastName = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty or malformed address is kept and returned exactly as set.
    ''' </summary>
    Public Property EMail() As String
        Get
            Return Me.m_usermail
        End Get
        Set(ByVal Value As String)
            Me.m_usermail = Value
        End Set
    End Property

End Class
