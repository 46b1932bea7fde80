' Sends a member's comment to the server as an XML request and, if the server accepts it, stores
' the comment locally in the netCmt table keyed by the member's family. SetCmt builds "info" and
' "cmt" tables for ExecuteProcess and takes the family id from the frel table. If the reply is
' XML, the family id and last-modification time are taken from its info table instead. Both values
' then pass to SetCmtToDb, which inserts or updates the row. FreeCmt sends a separate "unlock"
' request for the member.
Imports IxsaLix.Data
Imports IxsaLix.Data.XML
Imports IxsaLix.Data.Database


Public Class SetComment
    Private lckTme As Date
    ''' <summary>
    ''' Stays True until a SetCmt call gets past the server request.
    ''' </summary>
    Public restartDlg As Boolean = True
    Private actCmt As String

    ''' <summary>
    ''' Returns True only when ExecuteProcess succeeds. On failure the error text in err is shown
    ''' and the database is never opened. On success err holds the server reply.
    ''' </summary>
    Public Function SetCmt(ByVal usrId As Int64, ByVal pwDbPath As String, ByVal memId As Int64, ByVal cmt As String) As Boolean

        Dim mng As New IxsaLix.Data.XML.Manager
        Dim err As String = ""
        Dim conct As New IxsaLix.Data.Database.Connector
        Dim rs As Database.RecordSet = Nothing
        Dim svrTmstmp As Date
        Dim svrFamId As Int64
        Dim svrUsrId As Int64
        Dim svrInfo As String
        Dim svrLModTme As Date
        Dim svrLModUsr As Int64
        Dim svrLModInfo As String
        Dim success As Boolean

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("state")
        mng.AddNew()
        mng.ValStr("usrid") = usrId
        mng.ValStr("state") = "wrtcmt"

        mng.AddTable("cmt")
        mng.AddField("cmt")
        mng.AddField("memid")
        mng.AddField("lcktme")
        mng.AddNew()
        mng.ValStr("cmt") = cmt.Trim
        mng.ValStr("memid") = memId
        mng.ValDate("lcktme") = lckTme

        ' The "wrtcmt" state in the info table and the trimmed comment in the cmt table make up
        ' the request.
        If Not SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.Member, _
            mng.Source, err) Then

            '*** Netzwerkkommando nicht korrekt, Fehlermeldung und raus!
            InCmtGlob.Message.ShowOk(err, "Invention Network", InCmtGlob.Message.Images.SipStar)
        Else

            conct.Connect(pwDbPath)

            '*** Familie des Members holen
            rs = conct.GetRecordSet("select famid from frel where memid=" & memId)
            ' With no frel row for the member, svrFamId stays 0 unless the reply supplies one.
            If rs.ReadNext Then
                svrFamId = rs.ValNum("famid")
            End If
            rs.Close()
            '*** End Familie des Members holen

            If Left(err, 1) = "<" Then

                mng.Source = err

                '*** Daten des Servers
                mng.SetTable("info")
                ' The server's famid replaces the value just read from frel.
                svrFamId = mng.ValNum("famid")
                svrTmstmp = mng.ValDate("crtme")
                svrUsrId = mng.ValNum("crusr")
                svrInfo = mng.ValStr("crusrinfo")
                svrLModTme = mng.ValDate("lmodtme")
                svrLModUsr = mng.ValNum("lmodusr")
                svrLModInfo = mng.ValStr("lmodusrinfo")
            Else
                ' A non-XML reply stores the earliest possible date as the modification time.
                svrLModTme = New Date(1, 1, 1)
            End If

            ' The untrimmed comment is stored locally, while the trimmed one went to the server.
            SetCmtToDb(usrId, conct, memId, svrFamId, svrLModTme, cmt)
            conct.Close()

            success = True
            restartDlg = False
        End If
        Return success
    End Function

    Public Sub SetCmtToDb(ByVal usrId As Int64, ByVal db As IxsaLix.Data.Database.Connector, _
        ByVal memId As Int64, ByVal famId As Int64, ByVal dtLMod As Date, ByVal cmt As String)

        '*** Notiz eintragen

        '*** Daten schon vorhanden? Sie werden ev überschrieben.
        Dim netRs As Database.RecordSet
        ' For Int64, Nothing equals 0, so a family id of 0 writes nothing.
        If famId <> Nothing Then
            netRs = db.GetRecordSet("select famid, memid, netCmt, netCmtLMod, svrCmtLMod from netCmt " & _
            "where famid = " & famId)

            ' No row for this family yet, so a new one is inserted with the comment exactly as
            ' passed.
            If Not netRs.HasRows Then
                netRs.AddNew()
                netRs.ValNum("famid") = famId
                netRs.ValNum("memid") = memId
                netRs.ValStr("netCmt") = cmt
                netRs.ValDate("netCmtLMod") = dtLMod
                netRs.ValDate("svrCmtLMod") = dtLMod
                netRs.Update()
                netRs.Close()
                ' On the insert path the passed-in connector is also closed here.
                db.Close()
            Else
                ' Only the first row for the family is changed. Both modification columns get the
                ' same time.
                netRs.ReadNext()
                netRs.ValDate("netCmtLMod") = dtLMod
                netRs.ValDate("svrCmtLMod") = dtLMod

                ' A blank or whitespace-only comment clears the stored value to DB null instead of
                ' saving an empty string.
                If Len(Trim(cmt)) = 0 Then
                    netRs.Value("netCmt") = DBNull.Value
                Else
                    netRs.ValStr("netCmt") = cmt
                End If

                netRs.Update()
                netRs.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the member's family and, if a netCmt row exists, passes it to GetComment.SetCmt.
    ''' With no frel or netCmt row the function returns its default False.
    ''' </summary>
    Private Function SaveLclNetCmt(ByVal pwDbPath As String, ByVal memId As Int64, ByVal cmt As String, _
        ByVal netCmtLMod As Date) As Boolean

        Dim rs As Database.RecordSet = Nothing
        Dim db As New IxsaLix.Data.Database.Connector
        Dim cmtManager As New GetComment
        Dim famId As Int64

        db.Connect(pwDbPath)
        rs = db.GetRecordSet("Select famid from frel where memid = " & memId)
        If rs.ReadNext Then
            famId = rs.ValNum("famid")
            rs.Close()

            rs = db.GetRecordSet("Select famid, netCmt, netCmtLMod, svrCmtLMod from netCmt where famid = " & famId)
            If rs.ReadNext Then
                SaveLclNetCmt = cmtManager.SetCmt(rs, cmt, netCmtLMod)
                rs.Close()
            Else
                rs.Close()
            End If
        Else
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Asks the server to unlock the member. The reply and err are not checked, so nothing shows
    ''' whether it worked.
    ''' </summary>
    Public Sub FreeCmt(ByVal usrId As Int64, ByVal memId As Int64)

        Dim mng As New IxsaLix.Data.XML.Manager
        Dim err As String = ""

        mng.AddTable("info")
        mng.AddField("usrid")
        mng.AddField("state")
        mng.AddField("memid")
        mng.AddNew()
        mng.ValNum("usrid") = usrId
        mng.ValStr("state") = "unlock"
        mng.ValNum("memid") = memId

        SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.Member, _
            mng.Source, err)
    End Sub

End Class
