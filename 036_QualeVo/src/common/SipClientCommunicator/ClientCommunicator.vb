Namespace common.SipClientCommunicator

  ''' <summary>
  ''' Sends XML requests to a server by HTTP POST. The server address is resolved lazily by fetching
  ''' text from a fixed URL, and the scheme comes from an ini setting. The last known server status
  ''' and messages are cached.
  ''' </summary>
  Friend Class ClientCommunicator

    ' -- Allowed Responses
    '    - 1 SUCCESS
    '    - -1 ERROR 

    '--- delegate for response
    Delegate Sub gotResponse(oResponse As Response)

    Public Event serverWentOnline()

    Private m_oAppInfo As Info
    Private m_oDefaultOnFinish As gotResponse
    Private m_sUrl As String = ""
    ''' <summary>
    ''' The body fetched from this address is used as the host part of the handler URL.
    ''' </summary>
    Private Const ADR_GETIPADR As String = "http://www.ipserver.example/ipadris_2.txt"


    '--- predefined request typ ids
    Private Const RQID_SERVERSTATUS As Integer = 93
    ''' <summary>
    ''' A response whose restype is -1 carries an error node with a message.
    ''' </summary>
    Private Const RQID_SERVERERROR As Integer = -1


    ''' <summary>
    ''' A TickCount value before which isOnline will not re-query the server while it is offline.
    ''' </summary>
    Private m_lNextRegainStatus As Integer = 0
    Private m_bServerAvailable As Boolean = False
    Private m_sServerShortStatusMsg As String = ""
    Private m_sServerStatusMsg As String = ""


    ''' <summary>
    ''' On the first call, it resolves the address, chooses http or https from the ini file, builds
    ''' m_sUrl and returns the first status check. Later calls go through isOnline. It returns False
    ''' when the address fetch fails or returns nothing.
    ''' </summary>
    Private Function initConnection() As Boolean

      '--- set connection
      If m_sUrl.Length = 0 Then

        '--- get url where to send post/get
        Dim sUrl As String = ADR_GETIPADR
        Dim http As New CcHttpRequest(sUrl)
        Dim sAdr As String = http.sendGet
        Dim oFtls As New FileTools
        If http.successful And Not String.IsNullOrEmpty(sAdr) Then

          Dim sIni As String
          Try
            ' Any failure here, such as a missing registry key, leaves sIni empty for the ini
            ' reader.
            sIni = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ValteTor\InventionNavigator").GetValue("DataPath"))
            sIni += "\MessageComp\MessageComp.ini"
            ' The first character is kept so a UNC prefix survives while doubled separators are
            ' collapsed. For example, "\\srv\\d" becomes "\\srv\d".
            sIni = sIni.Substring(0, 1) & sIni.Substring(1).Replace("\\", "\")
          Catch e As Exception
            'ignore
            sIni = ""
          End Try

          Dim pps As New PrivateProfileString(sIni)
          Dim bSSL As Boolean = pps.getValueBool("Security", "useSSL", False)

          If bSSL = True Then
            m_sUrl = "https://"
          Else
            m_sUrl = "http://"
          End If
          m_sUrl += sAdr & "/WebServerCommunicator/handle.aspx"

          ' m_sUrl is set before this call, so regainServerStatus does not route back into
          ' initConnection.
          Return regainServerStatus()

        End If
        Return False
      ElseIf isOnline = False Then
        ' Once the URL is known, an offline server blocks the request. isOnline re-checks at most
        ' every 5 seconds.
        Return False
      Else
        Return m_sUrl.Length > 0
      End If
    End Function

    Public Sub New(oAppInfo As Info, iThreadCount As Integer)
      m_oAppInfo = oAppInfo
    End Sub
    Public Overridable Sub Close()
      'ignore
    End Sub
    Public ReadOnly Property appInfo() As Info
      Get
        Return m_oAppInfo
      End Get
    End Property
    Public Shared ReadOnly Property commName() As String
      Get
        Return "ClientCommunicator"
      End Get
    End Property
    Public Shared ReadOnly Property commVersion() As String
      Get
        Return ".Net2.0 (2.0.0)"
      End Get
    End Property
    ''' <summary>
    ''' Once the server is seen as available, this getter stops re-checking; only regainServerStatus
    ''' can clear the flag. While offline, it re-queries when the throttle has expired. It raises
    ''' serverWentOnline whenever a call here finds the flag set.
    ''' </summary>
    Public ReadOnly Property isOnline() As Boolean
      Get
        If m_bServerAvailable Then
          Return m_bServerAvailable
        Else
          ' m_lNextRegainStatus starts at 0, so the first offline call queries at once, and the
          ' next query waits 5000 ms.
          If m_lNextRegainStatus < Environment.TickCount Then
            regainServerStatus()
            m_lNextRegainStatus = Environment.TickCount + 5000
          End If
          If m_bServerAvailable Then
            RaiseEvent serverWentOnline()
          End If
          Return m_bServerAvailable
        End If
      End Get
    End Property
    Public ReadOnly Property shortStatusMsg() As String
      Get
        Return m_sServerShortStatusMsg
      End Get
    End Property
    Public ReadOnly Property statusMsg() As String
      Get
        Return m_sServerStatusMsg
      End Get
    End Property
    Public Function regainServerStatus() As Boolean
      Dim oRq As New Request(RQID_SERVERSTATUS)
      If m_sUrl.Length = 0 Then
        ' With no URL yet, initConnection resolves the address and calls back into this method.
        Return initConnection()
      End If

      Dim sResp As String

      Dim oHTTPRqs As New CcHttpRequest(m_sUrl)
      sResp = oHTTPRqs.sendPost(oRq.xmlSource)
      Dim oResp As Response
      If oHTTPRqs.successful Then
        oResp = New Response(sResp)
      Else
        oResp = Nothing
      End If

      If oResp Is Nothing Then
        m_sServerShortStatusMsg = "server down"
        m_sServerStatusMsg = "Server is offline"
        m_bServerAvailable = False

      ElseIf oResp.resTyp = RQID_SERVERSTATUS Then
        ' Only an exact "1" in the response node counts as online.
        If oResp.getSubNodeValue("response") = "1" Then
          m_sServerShortStatusMsg = "online"
          m_sServerStatusMsg = "Server is online"
          m_bServerAvailable = True
        Else
          m_sServerShortStatusMsg = "server down"
          m_sServerStatusMsg = "Server is offline"
          m_bServerAvailable = False
        End If

      ElseIf oResp.resTyp = RQID_SERVERERROR Then
        ' The message is read from the error child node.
        oResp.move("error")
        m_sServerStatusMsg = oResp.getSubNodeValue("message")
        m_sServerShortStatusMsg = "server error"
        m_bServerAvailable = False


      Else
        m_sServerShortStatusMsg = "server error"
        m_sServerStatusMsg = "Server responded with an unknown response typ"
        m_bServerAvailable = False
      End If
      Return m_bServerAvailable
    End Function

    ''' <summary>
    ''' Returns Nothing when the connection cannot be set up, the server is considered offline, or
    ''' the HTTP post fails. Otherwise the body is parsed into a Response.
    ''' </summary>
    Public Function sendSync(oRequest As Request) As Response

      If initConnection() = False Then
        Return Nothing
      End If

      Dim sResp As String
      Dim oHTTPRqs As New CcHttpRequest(m_sUrl)
      sResp = oHTTPRqs.sendPost(oRequest.xmlSource)
      If oHTTPRqs.successful = True Then
        Return New Response(sResp)
      Else
        Return Nothing
      End If
    End Function

    Public Function sendASync(oRequest As [Request]) As Boolean
      Dim oTls As New iNavTools

      '--- check if we are in asynchronous operation, ohterwise requeste is not allowed
      oTls.ThrowException("ClientCommunicator not initialized for asynchronous operation.")

      '--- check if callback is available
      If m_oDefaultOnFinish Is Nothing Or oRequest.onFinish Is Nothing Then
        oTls.ThrowException("No callback delegate served. Asynchronous operation not possible.")
      End If

      '--- set connection, otherwise do nothing
      initConnection()

      sendSync(oRequest)

      Return False
    End Function

  End Class
End Namespace
