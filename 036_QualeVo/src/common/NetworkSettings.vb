' Supplies process-wide network settings from MessageComp.ini: a proxy for web requests and a set
' of HTTP request headers. GetProxy and SetHeader each find the INI through GetMsgIni and parse it
' only on their own first call. They keep the results in shared fields that every later call
' reuses, even if the file changes. GetProxy also installs its result as
' WebRequest.DefaultWebProxy, which affects requests created anywhere in the process afterwards.
Imports System
Imports Microsoft.Win32
Imports System.Net
Imports IxsaLix.Diagnostics
Imports IxsaLix.config


Namespace Common
Friend Class NetworkSettings

#Region "Properties for settings from Ini"

    Private Shared m_oWebProxy As System.Net.IWebProxy
    ''' <summary>
    ''' Both flags are set after the first attempt even when no INI path was found, so neither
    ''' method looks for the file again for the rest of the process.
    ''' </summary>
    Private Shared bProxyAlreadyRead As Boolean = False
    Private Shared bHeaderAlreadyRead As Boolean = False
    ' Header - Settings - declaration
    Private Shared m_sDeUserAgent As String
    Private Shared m_sDeAccept As String
    Private Shared m_sDeEncoding As String
    Private Shared m_sDeCharset As String
    Private Shared m_sDeLanguage As String
    Private Shared m_bDeKeepAlive As Boolean
    Private Shared m_sDeKeepAliveTme As String
    Private Shared m_bDeAutoRedirect As Boolean

#End Region

    ''' <summary>
    ''' The first call reads Network/ProxyActiv and, if it is on, splits ProxyServer at its last
    ''' colon, e.g. 'host:8080' gives host 'host' and port '8080'. A value with no colon, or with
    ''' the colon at index 0, leaves m_oWebProxy Nothing, and the fallback below is used.
    ''' </summary>
    Public Shared Function GetProxy() As System.Net.IWebProxy


        If bProxyAlreadyRead = False Then
            Dim bProxyActiv As Boolean
            Dim sIniPath As String
            Dim sProxyServer As String
            Dim sProxyUser As String
            Dim sProxyPassword As String
            Dim sProxyPort As String

            sIniPath = GetMsgIni()

            If sIniPath.Length > 0 Then
                Dim oIniFile As New PrivateProfileString(sIniPath)
                bProxyActiv = oIniFile.getValueBool("Network", "ProxyActiv", False)

                If bProxyActiv = True Then
                    'proxy server info
                    sProxyServer = oIniFile.getValueStr("Network", "ProxyServer", "")


                    Dim iPlace As Integer = sProxyServer.LastIndexOf(":")
                    If iPlace > 0 Then
                        sProxyPort = sProxyServer.Substring(iPlace + 1)
                        sProxyServer = sProxyServer.Substring(0, iPlace)

                        ' authorization info
                        sProxyUser = oIniFile.getValueStr("Network", "ProxyUser", "")
                        sProxyPassword = oIniFile.getValueStr("Network", "ProxyPassword", "")

                        Dim oCredentials As New System.Net.NetworkCredential(sProxyUser, sProxyPassword)

                        ' False means local addresses also go through the proxy. The credentials
                        ' come from ProxyUser and ProxyPassword even when both are empty.
                        m_oWebProxy = New System.Net.WebProxy(sProxyServer & ":" & sProxyPort, False, Nothing, oCredentials)
                        System.Net.WebRequest.DefaultWebProxy = m_oWebProxy
                    End If
                End If

            End If
            bProxyAlreadyRead = True
        End If

        ' Fallback: if there is no default proxy, the system proxy is installed as default. On
        ' every call the default proxy is then given the current user's default credentials.
        If m_oWebProxy Is Nothing Then
            If System.Net.WebRequest.DefaultWebProxy Is Nothing Then
                System.Net.WebRequest.DefaultWebProxy = System.Net.WebRequest.GetSystemWebProxy()
            End If
            System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            Return System.Net.WebRequest.DefaultWebProxy
        Else
            System.Net.WebRequest.DefaultWebProxy = m_oWebProxy
            Return m_oWebProxy
        End If


    End Function

    ''' <summary>
    ''' Applies the cached header values to one request and always returns True. On the first call
    ''' the values come from the INI when Network/DeHeader is on, or from the built-in defaults when
    ''' it is off. With no INI path neither branch runs, and the fields keep their initial Nothing
    ''' and False values for good.
    ''' </summary>
    Public Shared Function SetHeader(ByVal oReq As System.Net.HttpWebRequest) As Boolean

        If bHeaderAlreadyRead = False Then

            Dim bHeaderActiv As Boolean
            Dim sIniPath As String

            sIniPath = GetMsgIni()

            If sIniPath.Length > 0 Then
                Dim oIniFile As New PrivateProfileString(sIniPath)
                bHeaderActiv = oIniFile.getValueBool("Network", "DeHeader", False)

                If bHeaderActiv = True Then

                    m_sDeUserAgent = oIniFile.getValueStr("Network", "DeUserAgent", "")
                    m_sDeAccept = oIniFile.getValueStr("Network", "DeAccept", "")
                    m_sDeEncoding = oIniFile.getValueStr("Network", "DeEncoding", "")
                    m_sDeCharset = oIniFile.getValueStr("Network", "DeCharset", "")
                    m_sDeLanguage = oIniFile.getValueStr("Network", "DeLanguage", "")
                    m_bDeKeepAlive = oIniFile.getValueBool("Network", "DeKeepAlive", False)
                    m_sDeKeepAliveTme = oIniFile.getValueStr("Network", "DeKeepAliveTme", "0")
                    m_bDeAutoRedirect = oIniFile.getValueBool("Network", "DeAutoRedirect", False)
                Else
                    m_sDeUserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 6.0)"
                    m_sDeAccept = "text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8"
                    m_sDeEncoding = "gzip,deflate"
                    m_sDeCharset = "ISO-8859-1,utf-8;q=0.7,*;q=0.7"
                    m_sDeLanguage = "de-de,de;q=0.8,en-us;q=0.5,en;q=0.3"
                    m_bDeKeepAlive = False
                    m_sDeKeepAliveTme = "300"
                    m_bDeAutoRedirect = False
                End If
            End If
            bHeaderAlreadyRead = True
        End If

        ' Any failure while setting these is reported and shown in a message box but not rethrown.
        Try
            ' general header information 
            oReq.Accept = m_sDeAccept
            oReq.UserAgent = m_sDeUserAgent
            oReq.KeepAlive = m_bDeKeepAlive
            oReq.AllowAutoRedirect = m_bDeAutoRedirect
            ' detailed header information 
            oReq.Headers.Add(System.Net.HttpRequestHeader.AcceptEncoding, m_sDeEncoding)
            oReq.Headers.Add(System.Net.HttpRequestHeader.AcceptCharset, m_sDeCharset)
            oReq.Headers.Add(System.Net.HttpRequestHeader.AcceptLanguage, m_sDeLanguage)
            oReq.Headers.Add(System.Net.HttpRequestHeader.KeepAlive, m_sDeKeepAliveTme)

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox("NetworkSettings::SetHeader - " & ex.Message)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Looks first under the user's DataPath registry value. If that value is absent or the file is
    ''' not there, it uses the machine-wide install Path, which is not checked for existence. The
    ''' static keeps the first non-empty result. Any exception, such as a missing machine key,
    ''' yields an empty string, which callers treat as no INI.
    ''' </summary>
    Private Shared Function GetMsgIni() As String
        ' 1. check if DataPath in registry is available
        ' 2. get path of the inventionCD - either from registry or through ProgPath
        Static sIniPath As String = ""
        Dim oFT As New FileTools

        If sIniPath = "" Then
            Try
                Dim oUserKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\ValteTor\InventionNavigator")
                If oUserKey IsNot Nothing Then
                    sIniPath = oUserKey.GetValue("DataPath")
                    sIniPath &= "\MessageComp\MessageComp.ini"
                    ' Joining 'D:\data\' and '\MessageComp\...' leaves a doubled backslash, which
                    ' this collapses. The first character is kept out of the replace so that a
                    ' leading UNC double backslash survives.
                    sIniPath = sIniPath.Substring(0, 1) & sIniPath.Substring(1).Replace("\\", "\")
                End If
                If sIniPath = "" OrElse oFT.FileExists(sIniPath) = False Then
                    ' data path information is in the registry and the file not in this directory
                    sIniPath = Registry.LocalMachine.OpenSubKey("Software\ValteTor\InventionNavigator").GetValue("Path")
                    sIniPath &= "\comp\MessageComp\MessageComp.ini"
                    sIniPath = sIniPath.Substring(0, 1) & sIniPath.Substring(1).Replace("\\", "\")
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                sIniPath = ""
            End Try
        End If

        Return (sIniPath)
    End Function


End Class
End Namespace
