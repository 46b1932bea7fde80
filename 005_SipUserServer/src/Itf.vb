' Serves MessageComp requests inside this process. ExecuteProcess forwards to SendRequest with the
' database path and user fixed at construction. SendRequest picks a server object by procNo Mod
' 200. If NetworkInfoUpdater says the path needs it, SendRequest first sets up tables and
' refreshes network info, then runs the object's Process on that database.
Imports MessageCompClient
Imports SipServerComm
Imports IxsaLix.Types
Public Class Itf
    Implements MessageCompClient.IMessageComp

    Protected m_dbPath As String
    Protected m_userInfo As User
    Public Sub New(ByVal dbPath As String, ByVal userinfo As User)
        MyBase.New()
        m_dbPath = dbPath
        m_userInfo = userinfo
    End Sub

    Public Function SendRequest(ByVal procNo As Integer, ByVal xml As String, ByRef retCode As Integer, ByVal dbPath As String, ByVal userInfo As IxsaLix.Types.User) As String
        Glob.Log("Send internal request " & CType(procNo, SipServerComm.ServerObject.Type).ToString() & " (" & procNo.ToString() & "); DB-Path: " & dbPath)

        ' -1002 only refreshes network info and returns the string "1", leaving retCode as it came
        ' in.
        If (procNo = -1002) Then
            NetworkInfoUpdater.Update(dbPath, userInfo)
            Return 1
        End If

        ' Request numbers share handlers modulo 200, so 403 and 3 both reach type 3.
        If ServerInterface.GetObjectTypes.ContainsKey(procNo Mod 200) Then
            Dim obj As ServerObject
            obj = ServerInterface.GetObject(procNo Mod 200)
            Dim retString As String = ""
            ' The lock is per Itf instance and covers only the update check and refresh. Opening
            ' the database and Process run after it, outside the lock.
            SyncLock (Me)
                If NetworkInfoUpdater.MustUpdate(dbPath) Then
                    Glob.Log("Start update network info")
                    InitUserDB(dbPath)
                    NetworkInfoUpdater.Update(dbPath, userInfo)
                    Glob.Log("After update network info")
                End If
            End SyncLock
            obj.SetSpecificDBPath(dbPath)
            obj.SetSpecificUserInfo(userInfo)
            obj.OpenDatabase()
            retCode = obj.Process(xml, retString)
            obj.CloseDatabase()
            Return retString
        Else
            Glob.Log("!!! No server object found for :" & procNo.ToString())
        End If
        ' Unknown numbers give return code 0 and an empty string.
        retCode = 0
        Return ""
    End Function

    Public Sub InitUserDB(ByVal dbPath As String)
        Dim servObjTypes As Dictionary(Of Long, Type) = ServerInterface.GetObjectTypes()
        For Each t As Integer In servObjTypes.Keys
            Dim obj As ServerObject = ServerInterface.GetObject(t)
            obj.SetSpecificDBPath(dbPath)
            obj.OpenDatabase()
            obj.InitTables()
            obj.CloseDatabase()
        Next
    End Sub

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompClient.MessageCompResponse Implements MessageCompClient.IMessageComp.ExecuteProcess
        Dim retCode As Long
        Dim retString As String, Response As New MessageCompResponse
        retString = SendRequest(procNo, inXML, retCode, m_dbPath, m_userInfo)
        Response.ReturnId = retCode
        Response.ReturnStr = retString
        Return Response
    End Function

    Public Property UserId As Integer Implements MessageCompClient.IMessageComp.UserId
End Class
