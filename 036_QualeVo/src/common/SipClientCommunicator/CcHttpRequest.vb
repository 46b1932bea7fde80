' Sends a POST or GET to one fixed URL and returns the response body as text. An empty string
' means failure, and the successful property tells an empty body apart from a failure. Each
' attempt builds a fresh request through getRequest, and readTextResponseContent reads and closes
' the response.
Imports System.Net
Imports WcfClient

Namespace common.SipClientCommunicator
Friend Class CcHttpRequest

    Private m_sUrl As String
    Private m_bSuccessful As Boolean = False

    Public Sub New(ByVal sUrl As String)
        m_sUrl = sUrl
    End Sub

    Public Overridable Sub Close()
        ' close communicator
    End Sub

    Public ReadOnly Property successful() As Boolean
        Get
            Return m_bSuccessful
        End Get

    End Property

    ''' <summary>
    ''' Makes up to two attempts, 100 ms apart. A timeout stops retrying at once. Other
    ''' WebExceptions, including HTTP error statuses raised by GetResponse, use up one attempt. Any
    ''' other exception propagates to the caller.
    ''' </summary>
    Public Function sendPost(ByVal sData As String) As String
        Dim iStartLoopCount As Integer
        Dim oRequest As HttpWebRequest
        Dim oStreamOutput As System.IO.StreamWriter
        Dim oResponse As HttpWebResponse = Nothing

        ' send post
        iStartLoopCount = 2
        m_bSuccessful = False

        While iStartLoopCount > 0 And m_bSuccessful = False
            Try
                ' Create the request
                oRequest = getRequest("POST")
                oRequest.ContentType = "text/xml"
                ' Write the data into the request stream
                oStreamOutput = New System.IO.StreamWriter(oRequest.GetRequestStream())
                Try
                    oStreamOutput.Write(sData)
                Finally
                    oStreamOutput.Close()
                End Try

                oResponse = CType(oRequest.GetResponse(), HttpWebResponse)
                m_bSuccessful = True
            Catch ex As System.Net.WebException
                If ex.Status = WebExceptionStatus.Timeout Then
                    iStartLoopCount = 0
                Else
                    iStartLoopCount -= 1
                End If
                System.Threading.Thread.Sleep(100)
            End Try
        End While

        If m_bSuccessful Then
            Try
                ' readTextResponseContent turns read errors into an empty string, so a failed read
                ' returns an empty body while successful stays True.
                Return readTextResponseContent(oResponse)
            Catch ex As System.Net.WebException
                sendPost = ""
                m_bSuccessful = False
            End Try
        Else
            Return ""
        End If


    End Function

    Public Function sendGet() As String
        Dim oRequest As HttpWebRequest
        Dim oResponse As HttpWebResponse = Nothing

        ' send get
        oRequest = getRequest("GET")

        Dim iLoopCount As Int32 = 3

        ' Makes up to 3 attempts, each on a new request object, with no pause, and any exception
        ' counts as a failed attempt.
        While iLoopCount > 0
            Try
                oResponse = CType(oRequest.GetResponse(), HttpWebResponse)
                iLoopCount = 0
                m_bSuccessful = True
            Catch ex As Exception
                iLoopCount = iLoopCount - 1
                If iLoopCount > 0 Then oRequest = getRequest("GET")
            End Try
        End While

        If m_bSuccessful Then
            Return readTextResponseContent(oResponse)
        Else
            Return ""
        End If

    End Function

    '   ###   P R I V A T E   ##################################################################

    Private Function getRequest(ByVal sMethod As String) As HttpWebRequest
        Dim oReq As HttpWebRequest

        ' init request
        oReq = CType(System.Net.WebRequest.Create(m_sUrl), HttpWebRequest)
        'Sets the User-Agent HTTP header
        oReq.UserAgent = "Sip ClientCommunicator 2.0"

        oReq.Method = sMethod
        ' get active proxy
        Dim oProx As New WcfClient.ProxyManager()
        ' SetProxy(True) is tried only when SetProxy(False) returns False. Either way the request
        ' takes the shared ProxyManager.proxy.
        If oProx.SetProxy(False) = False Then
            oProx.SetProxy(True)
        End If

        oReq.Proxy = ProxyManager.proxy


        ' set header settings
        oReq.KeepAlive = True
        ' standard setting - not visible for the user
        oReq.Timeout = 10000
        ' With this no-cache policy every attempt goes to the server, and no response is stored.
        Dim oCC As New System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.NoCacheNoStore)
        oReq.CachePolicy = oCC

        Return oReq

    End Function

    ''' <summary>
    ''' Reads the whole body, and any error gives an empty string. The reader and the response are
    ''' closed in Finally.
    ''' </summary>
    Private Function readTextResponseContent(ByVal oRsp As HttpWebResponse) As String
        ' Get the response stream into a reader.
        Dim oReader As System.IO.StreamReader = Nothing
        Dim s As String

        Try
            oReader = New System.IO.StreamReader(oRsp.GetResponseStream())
            s = oReader.ReadToEnd
        Catch ex As Exception
            s = ""
        Finally
            If oReader IsNot Nothing Then oReader.Close()
            oRsp.Close()
        End Try
        Return s
    End Function

End Class
End Namespace
