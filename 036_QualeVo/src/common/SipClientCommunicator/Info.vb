Namespace common.SipClientCommunicator

  ''' <summary>
  ''' An immutable holder for the application name, version and base64 flag, exposed through
  ''' ClientCommunicator.appInfo.
  ''' </summary>
  Friend Class Info
    Private m_sAppName As String
    Private m_sAppVersion As String
    Private m_bBase64 As Boolean

    Public Sub New(sAppName As String, sAppVersion As String, bBase64 As Boolean)
      m_sAppName = sAppName
      m_sAppVersion = sAppVersion
      m_bBase64 = bBase64
    End Sub

    ''' <summary>
    ''' This property has no As clause, so it is typed Object.
    ''' </summary>
    Public ReadOnly Property appName()
      Get
        Return m_sAppName
      End Get
    End Property

    Public ReadOnly Property appVersion()
      Get
        Return m_sAppVersion
      End Get
    End Property

    Public ReadOnly Property base64() As Boolean
      Get
        Return m_bBase64
      End Get
    End Property
  End Class
End Namespace
