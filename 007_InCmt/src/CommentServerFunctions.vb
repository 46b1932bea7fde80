' Builds XML requests for the comment server with the IxsaLix XML Manager and sends them through
' SipServerComm.SimpleInterface. Each request starts with an "info" table whose single row holds
' the user id and a flag or state naming the operation. Comment uploads add a "netcmt" table with
' one row per comment. SndChngdNetCmt, LockCmt and FreeCmt send at once and ignore both the reply
' and the success result. CreateServerRequset only returns the XML text, with its rows read from
' the local netCmt table through the connector the caller passes in.
Imports IxsaLix.Data.Database

Public Class CommentServerFunctions
    ''' <summary>
    ''' Sends the changed comment to the server.
    ''' </summary>
    ''' <param name="memid">The member id of the patent.</param>
    ''' <param name="svrCmt">The new server comment.</param>
    ''' <param name="lMod">The date of the last modification.</param>
    Public Shared Sub SndChngdNetCmt(ByVal memid As Long, ByVal svrCmt As String, ByVal lMod As Date, _
                                       ByVal usrId As Long)
        ' resStr receives the server reply but is never read.
        Dim xmlMngr As New IxsaLix.Data.XML.Manager, resStr As String = ""
        With xmlMngr
            .AddTable("info")
            .AddField("setnetcmt")
            .AddField("usrid")
            .AddNew()
            ' setnetcmt marks the request as a comment upload.
            .ValBool("setnetcmt") = True
            .ValNum("usrid") = usrId

            .AddTable("netcmt")
            .AddField("famId")
            .AddField("netCmt")
            .AddField("LMod")
            .AddField("memid")
            .AddNew()
            ' famId is sent as 0, so only memid carries the member's identity in this row.
            .ValNum("famId") = 0
            .ValStr("netCmt") = svrCmt
            .ValDate("LMod") = lMod
            .ValNum("memid") = memid
        End With
        SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.comments, xmlMngr.Source, resStr)
    End Sub
    ''' <summary>
    ''' Differs from FreeCmt only in the state value, "lock" versus "unlock"; both go to the
    ''' lockpatent server object.
    ''' </summary>
    Public Shared Sub LockCmt(ByVal memid As Long, ByVal usrId As Long)
        Dim xmlMngr As New IxsaLix.Data.XML.Manager, xmlStr As String = ""
        With xmlMngr
            .AddTable("info")
            .AddField("usrid")
            .AddField("state")
            .AddField("memid")
            .AddNew()
            .ValNum("usrid") = usrId
            .ValStr("state") = "lock"
            .ValNum("memid") = memid
            SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.lockpatent, .Source, xmlStr)
        End With
    End Sub
    Public Shared Sub FreeCmt(ByVal memid As Long, ByVal usrId As Long)
        Dim xmlMngr As New IxsaLix.Data.XML.Manager, xmlStr As String = ""
        With xmlMngr
            .AddTable("info")
            .AddField("usrid")
            .AddField("state")
            .AddField("memid")
            .AddNew()
            .ValNum("usrid") = usrId
            .ValStr("state") = "unlock"
            .ValNum("memid") = memid
            SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.lockpatent, .Source, xmlStr)
        End With
    End Sub
    ''' <summary>
    ''' Returns the upload request that Merge sends. It also changes local rows and commits the
    ''' caller's transaction on db as a side effect.
    ''' </summary>
    Public Shared Function CreateServerRequset(ByVal usrId As Long, db As IxsaLix.Data.Database.Connector) As String
        Dim xmlMngr As New IxsaLix.Data.XML.Manager, rs As RecordSet = Nothing
        With xmlMngr
            .AddTable("info")
            .AddField("setnetcmt")
            .AddField("usrid")
            .AddNew()
            ' These values are set as strings here, whereas SndChngdNetCmt sets them with ValBool
            ' and ValNum.
            .ValStr("setnetcmt") = "true"
            .ValStr("usrid") = usrId

            .AddTable("netcmt")
            .AddField("famId")
            .AddField("netCmt")
            .AddField("LMod")
            .AddField("memid")

            ' Together with the next update, this gives every row with a null or empty svrCmtLMod
            ' a fixed placeholder date, so ValDate below always has a date to read.
            db.Execute("UPDATE netCmt set svrCmtLMod = '1900-01-01' where svrCmtLMod is Null")
            db.Execute("UPDATE netCmt set svrCmtLMod = '1900-01-01' where svrCmtLMod = ''")

            ' Commits the pending transaction on the caller's connector before the flagged rows
            ' are read.
            db.CommitTransaction()
            ' Only rows still flagged for merging are sent. With none, the request carries only
            ' the info row.
            rs = db.GetRecordSet("select * from netCmt where toMerge <> 0")
            While rs.ReadNext
                .AddNew()
                .ValStr("famId") = rs.ValStr("famId")
                .ValStr("netCmt") = rs.ValStr("netCmt")
                ' The stored server modification time is sent as LMod, not the local netCmtLMod.
                .ValDate("LMod") = rs.ValDate("svrCmtLMod")
                .ValStr("memid") = rs.ValStr("memid")
            End While
            rs.Close()
            Return .Source
        End With
    End Function
End Class
