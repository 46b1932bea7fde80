''' <summary>
''' Per-user options stored on the server through ServerOptions with the user options request type,
''' plus one shared instance for the process. CreateOptions always replaces the shared instance and
''' fills it from the login reply XML. Init creates one only when none exists and loads it with
''' InitAllOptions. UserOptions throws until one of the two has run. The properties map fixed option
''' names onto the base ValNum, ValStr, ValBool and DefValBool accessors.
''' </summary>
Public Class ServerUserOptions
    Inherits ServerOptions

    Private Shared g_userOptions As ServerUserOptions = Nothing

    Public Shared ReadOnly Property UserOptions() As ServerUserOptions
        Get
            If g_userOptions Is Nothing Then Throw New InvalidOperationException("Options have not been initialised")
            Return g_userOptions
        End Get
    End Property

    ''' <summary>
    ''' Called after every completed login, so a new login discards the options of the previous
    ''' user.
    ''' </summary>
    Public Shared Sub CreateOptions(ByVal userid As Integer, ByVal xml As String)
        g_userOptions = New ServerUserOptions(userid)
        g_userOptions.InitFromXml(xml)
    End Sub

    ''' <summary>
    ''' Does nothing when an instance already exists, even one created for a different user id.
    ''' </summary>
    Public Shared Sub Init(ByVal usrId As Int64)
        If g_userOptions Is Nothing Then
            g_userOptions = New ServerUserOptions(usrId)
            g_userOptions.InitAllOptions()
        End If
    End Sub

    ''' <summary>
    ''' CInt narrows the user id and throws OverflowException beyond the Int32 range.
    ''' </summary>
    Public Sub New(ByVal usrId As Int64)
        MyBase.New(CInt(usrId), ServerObject.Type.SBOUserOptions)
    End Sub

    Public Sub New(ByVal usrId As Int64, ByVal inSimpleItf As SimpleInterface)
        MyBase.New(usrId, inSimpleItf, ServerObject.Type.SBOUserOptions)
    End Sub

    ''' <summary>
    ''' Stored under the option name "DefaultPubSgt" as a number.
    ''' </summary>
    Public Property DefaultPublicSegment() As Integer
        Get
            Return ValNum("DefaultPubSgt")
        End Get
        Set(ByVal value As Integer)
            ValNum("DefaultPubSgt") = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads through DefValBool while the setter writes through ValBool.
    ''' </summary>
    Public Overrides Property DownloadNetworkDistributedData() As Boolean
        Get
            Return DefValBool("DownloadNetworkDistributedData")
        End Get
        Set(ByVal value As Boolean)
            ValBool("DownloadNetworkDistributedData") = value
        End Set
    End Property

    Public Overrides Property InternServerOption() As String
        Get
            Return ValStr("InternServerOption")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerOption") = value
        End Set
    End Property

    Public Overrides Property InternServerAdr() As String
        Get
            Return ValStr("InternServerAdr")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerAdr") = value
        End Set
    End Property

    Public Overrides Property InternDbFilePath() As String
        Get
            Return ValStr("InternDbFilePath")
        End Get
        Set(ByVal value As String)
            ValStr("InternDbFilePath") = value
        End Set
    End Property

    Public Overrides Property InternServerServices() As String
        Get
            Return ValStr("InternServerServices")
        End Get
        Set(ByVal value As String)
            ValStr("InternServerServices") = value
        End Set
    End Property

End Class
