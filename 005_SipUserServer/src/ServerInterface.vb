Imports SipServerComm
Imports IxsaLix.Diagnostics
Imports System.ServiceModel.Channels
Imports System.ServiceModel

Public Class ServerInterface
    Implements IServerInterface

    Private Shared m_BadRequests As New System.Collections.Concurrent.ConcurrentDictionary(Of String, Int64) ' bad requests per ip address

    Public Function SendSvrObjMessage(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Int64, ByRef retCode As Int64, ByVal snId As Int32, Optional ByVal svrAdrIn As String = "") As Integer
        ' request network info udpates / patent info updates
        Glob.Log("In: " & procNo.ToString)

        If NetworkInfoUpdater.MustUpdate(Glob.UserDBPath) Then
            NetworkInfoUpdater.Update(Glob.UserDBPath, Glob.GetUserInfo())
        End If

        Glob.Log("In: " & procNo.ToString & " -- 1")

        Dim out As String = ""
        Dim ret As Int32 = -8973   ' default result, if process is not executed

        If procNo = -1002 Then
            ' just update and return with OK
            NetworkInfoUpdater.Update(Glob.UserDBPath, Glob.GetUserInfo())
            ret = 0
        Else

            Glob.Log("In: " & procNo.ToString & " -- 2")
            Dim obj As ServerObject = ServerInterface.GetObject(CInt(procNo))
            Glob.Log("In: " & procNo.ToString & " -- 3")
            obj.OpenDatabase()
            Glob.Log("In: " & procNo.ToString & " -- 4")
            ret = obj.Process(xmlStr, out)
            Glob.Log("In: " & procNo.ToString & " -- 5")
            obj.CloseDatabase()
            Glob.Log("In: " & procNo.ToString & " --6")

        End If

        Glob.Log("Out: " & procNo.ToString)
        xmlStr = out

        ' only OK or NOK allowed
        If ret = 0 Then
            ret = 1
        End If

        Return ret

    End Function

    Public Shared Function GetObject(ByVal t As Int32) As ServerObject
        Dim types As Dictionary(Of Int64, Type) = GetObjectTypes()

        If types.ContainsKey(CType(t, Int64)) Then
            Return CType(Activator.CreateInstance(types.Item(t)), ServerObject)
        Else
            Return New ServerObject
        End If

    End Function

    Public Shared Function GetObjectTypes() As Dictionary(Of Int64, Type)

        Try

            Dim ret As New Dictionary(Of Int64, Type)

            ret.Add(58, GetType(InCmt))
            ret.Add(81, GetType(InSetFields))
            ret.Add(127, GetType(InDocComment))
            ret.Add(134, GetType(InAdditionalField))
            ret.Add(144, GetType(ANLTopEv))
            ret.Add(-10001, GetType(ServerTableCreator))

            Return ret


        Catch ex As Exception
            ErrorReporting.ReportError(ex)

            Return New Dictionary(Of Int64, Type)

        End Try

    End Function

    ' method for clients outside the LAN
    ' should be secured real good
    ' therefore I need to encrypt everything that is transfered (even though with https)
    ' Difference to an insider request (which is SendSvrObject):
    ' Here, the client sends his publickey and the server encrypts the answer with that key
    ' EncryptByKey and DecryptByKey are used for the whole process here, by doing so I can be shure that only the possessor of the private key can encrypt/decrypt the messages
    ' Each Request has to contain a userid of the sender. This is checked, moreover we check if sessionStr matches this userid. 
    ' Furthermore wrong requests are counted per ip address and filtered, therefore no Brute-force attack to find valid userids is possible
    Public Function SyncEncRequestUserServer(ByVal typStr As String, ByRef xmlStr As String, ByVal procNo As Int64, ByRef retCode As Int64, ByVal pubKeyClient As String, ByVal sessionStr As String) As Integer Implements IServerInterface.SyncEncRequestUserServer

        If m_BadRequests.GetOrAdd(GetIpAddress(), 0) >= 10 Then
            Glob.Log("Too many bad requests")
            Return -1006 ' too many bad request hide server from "lost" brute force attacker (this only to save Cpu-Power)
        End If

        xmlStr = DecryptXML(xmlStr)
        Glob.Log(xmlStr)

        pubKeyClient = DecryptXML(pubKeyClient) 'use client public key to make data secure getting transferred

        Dim ret As Int64
        Dim userid As Int64 = 0
        Dim ipaddress As String

        Dim m As New GetUseridBySessnStr           ' Get UserId by sessionStr 
        userid = m.GetUserId(DirectCast(Glob.GetUserInfo(), IxsaLix.Types.KeyNameType).Id, sessionStr)
        ipaddress = GetIpAddress()

        If userid = 0 Then ' check if provided session matches userid
            Glob.Log("Bad Request (Wrong Session)! Ip-Address: " + ipaddress)
            m_BadRequests.AddOrUpdate(ipaddress, 1, Function(ip, n) n + 1)
            xmlStr = "This was a bad request! Probably you try to attack the UserServer! Your Ip-Address is: " + (ipaddress) + ". The Administrator will be informed!!"
            Return -1005
        Else ' if user id provided in xml - check if every one equals userid provided deduced from sessionstr (to check who sends the request)
            If xmlStr.ToLower.Contains("usrid") Then
                If Not xmlStr.ToLower.Contains("<usrid>" & CStr(userid) & "</usrid>") OrElse xmlStr.ToLower.Replace("<usrid>" & CStr(userid) & "</usrid>", "").Contains("<usrid") Then
                    Glob.Log("Bad Request (XML UsrId and Session UsrId do not match)! Ip-Address: " + ipaddress)
                    m_BadRequests.AddOrUpdate(ipaddress, 1, Function(ip, n) n + 1)
                    xmlStr = "This was a bad request! Probably you try to attack the UserServer! Your Ip-Address is: " + (ipaddress) + ". The Administrator will be informed!"
                    Return -1005
                End If
            End If
        End If

        ret = SendSvrObjMessage(typStr, xmlStr, procNo, retCode, 0, "") 'Sends processing message to server object
        xmlStr = EncryptXML(xmlStr, pubKeyClient) ' encrypt with public key of client => only who has the private key of this key pair can decrypt the content

        Return CInt(ret)
    End Function

    Private Function GetIpAddress() As String

        Dim prop As MessageProperties = OperationContext.Current.IncomingMessageProperties
        Dim endpoint As RemoteEndpointMessageProperty = TryCast(prop.Item(RemoteEndpointMessageProperty.Name), RemoteEndpointMessageProperty)

        If endpoint Is Nothing Then
            Return ""
        Else
            Return endpoint.Address
        End If

    End Function

    Private Function DecryptXML(ByVal xml As String) As String
        Dim crypt As New Cryption
        xml = crypt.DecryptByKey(xml, Glob.PrivateKey)

        If xml IsNot Nothing Then
            xml = crypt.DecomprssStrng(xml)
        Else
            Glob.Log("Error in XML Decryption!")
        End If

        Return xml

    End Function

    Private Function EncryptXML(ByVal xml As String, ByVal key As String) As String
        Dim crypt As New Cryption
        xml = crypt.ComprssStrng(xml)
        xml = crypt.EncryptByKey(xml, key)
        If xml Is Nothing Then
            Glob.Log("Error in XML Encryption!")
        End If

        Return xml
    End Function

End Class
