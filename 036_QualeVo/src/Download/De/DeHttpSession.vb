' Holds the cookies of one download session between requests and takes the session id from them.
' Cookies come either from a response's cookie collection or from parsing the raw Set-Cookie
' header text, and each save replaces the stored set. restoreCookies copies the stored cookies
' into a request's container after re-scoping them to that request's host and path. The session id
' is read from the JSESSIONID cookie only while none is known, then kept.
Imports System.Net

Namespace Download.De
    Class DeHttpSession

        Private m_oCookies As CookieCollection

        Private m_sSessionId As String = ""
        Public Property sessionId() As String
            Get
                Return m_sSessionId
            End Get
            Set(ByVal Value As String)
                m_sSessionId = Value
            End Set
        End Property


        Public Sub saveCookies(ByVal oRes As HttpWebResponse)
            'Save Cookies ///////
            If oRes.Cookies Is Nothing Then
                Return
            End If

            m_oCookies = oRes.Cookies

            'Save Session-Id /////////
            If m_sSessionId.Length = 0 Then
                getSessionIdFromCookies()
            End If
        End Sub

        ''' <summary>
        ''' The text after the last space, comma or semicolon is the next cookie's name; the text
        ''' before it is the current value with trailing separators trimmed. Example: "abc; Path"
        ''' gives value "abc" and name "Path". With no separator after position 0, the whole chunk
        ''' is the name and the value is empty.
        ''' </summary>
        Private Sub HELP_SplitCookie(ByVal sStr As String, ByRef sValue As String, ByRef sName As String)
            Dim l1 As Long
            Dim l2 As Long
            l1 = sStr.LastIndexOf(" ")
            l2 = sStr.LastIndexOf(",")
            If l2 > l1 Then l1 = l2
            l2 = sStr.LastIndexOf(";")
            If l2 > l1 Then l1 = l2
            If l1 < 1 Then
                sValue = ""
                sName = sStr
            Else
                sName = sStr.Substring(l1 + 1)
                sValue = sStr.Substring(0, l1).TrimStart(New Char() {}).TrimEnd(New Char() {" "c, ","c, ";"c})
            End If
        End Sub

        'Management of SIP-Cookies (Instead of manipulations of Cookies in WebBrowserControl)
        Public Sub saveCookiesFromHeaders(ByVal oHeaders As Hashtable)
            Dim lPos As Long
            Dim oCk As System.Net.Cookie = Nothing
            Dim sKey As String = ""
            Dim sVal As String = ""
            Dim sStrCks As String
            Dim a_sCks As String() 'It are several cookies
            Dim sCk As String 'It is Only ONE cookie 

            Dim sPrvKey As String = ""

            If Not oHeaders.ContainsKey("set-cookie") Then Return

            'Get whole string with all cookies
            sStrCks = oHeaders("set-cookie")

            'Create new cookie-collection
            m_oCookies = New CookieCollection()

            ' Splitting on "=" leaves each chunk ending with the next pair's name, so the previous
            ' chunk's name pairs with this chunk's value. Example: "A=1; path=/" gives "A", "1;
            ' path", "/"; the second chunk yields cookie A=1 and the third is dropped because its
            ' key is path.
            a_sCks = Split(sStrCks, "=")
            'For each part in array ... 
            For lPos = 0 To a_sCks.Length - 1

                sCk = a_sCks(lPos)

                sPrvKey = sKey
                HELP_SplitCookie(sCk, sVal, sKey)
                ' The last chunk has no following name, so its whole text is the value.
                If lPos = (a_sCks.Length - 1) Then sVal = sKey
                sPrvKey = sPrvKey.Trim
                sVal = sVal.Trim
                If sVal.IndexOf(";") >= 0 Then sVal = sVal.Substring(0, sVal.IndexOf(";")).Trim
                If sPrvKey.Length > 0 And
                    sPrvKey.ToLower.CompareTo("path") <> 0 And
                    sPrvKey.ToLower.CompareTo("expires") <> 0 And
                    sPrvKey.ToLower.CompareTo("max-age") <> 0 And
                    sPrvKey.ToLower.CompareTo("domain") <> 0 Then

                    oCk = New System.Net.Cookie(sPrvKey, sVal)
                    m_oCookies.Add(oCk)

                End If

            Next lPos

            ' The session id is taken only while none is known, so a later header does not change
            ' it.
            If m_sSessionId.Length = 0 Then getSessionIdFromCookies()

        End Sub

        Public Sub restoreCookies(ByVal oReq As HttpWebRequest)

            If oReq.CookieContainer Is Nothing Then oReq.CookieContainer = New CookieContainer

            oReq.CookieContainer.Add(getCookies(oReq))

        End Sub

        Private Sub getSessionIdFromCookies()
            Dim oCK As Cookie
            Dim iDot As Integer
            ' The first JSESSIONID cookie wins and is cut at its first dot, e.g. "ABC123.node1"
            ' gives "ABC123".
            For Each oCK In m_oCookies
                If oCK.Name = "JSESSIONID" Then
                    iDot = oCK.Value.IndexOf(".")
                    If iDot < 0 Then
                        m_sSessionId = oCK.Value
                    Else
                        m_sSessionId = oCK.Value.Substring(0, iDot)
                    End If
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Changes the stored cookies themselves, setting each to the request's host and path and
        ''' turning commas in values into spaces, then returns the same collection.
        ''' </summary>
        Private Function getCookies(ByVal oReq As HttpWebRequest) As CookieCollection

            Dim oCK As Cookie

            If m_oCookies Is Nothing Then Return New CookieCollection()
            For Each oCK In m_oCookies
                oCK.Domain = oReq.Address.DnsSafeHost
                oCK.Path = oReq.Address.AbsolutePath
                oCK.Value = oCK.Value.Replace(",", " ")
            Next
            Return m_oCookies

        End Function

        Private Function getHeaderString() As String

            ' Lists the stored cookies as "name = value" lines joined by CRLF, or an empty string
            ' when none are stored.
            Dim sHS As String = ""
            Dim oCK As Cookie

            If m_oCookies Is Nothing Then Return sHS
            For Each oCK In m_oCookies
                If sHS.Length > 0 Then sHS = sHS & vbCrLf
                sHS = sHS & oCK.Name & " = " & oCK.Value
            Next
            Return sHS

        End Function

    End Class
End Namespace
