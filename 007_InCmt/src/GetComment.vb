' Downloads comments that changed on the server and stores them in the local netCmt table. GetCmt
' asks the server for comments changed since the last load. GetNewCmtLst turns that reply into the
' member ids of the affected families, leaving out families still flagged toMerge. DownloadCmt
' then requests those comments and writes one netCmt row per family, using SetCmt for rows that
' already exist. The methods share the scratch tables updFam, updMem and updDoc, which are dropped
' and recreated between steps, so the call order matters. The last-load value is saved only when
' nothing was listed or the download succeeded, so a failed run starts again from the same point.
Imports IxsaLix.Data.XML
Imports IxsaLix.Data.Database
Imports System.Xml
Imports System.Windows.Forms
Imports IxsaLix.Diagnostics

Public Class GetComment
    ''' <summary>
    ''' Riefert Comments from server and saves them to db
    ''' </summary>
    Public Function GetCmt(usrId As Long, pwDbPath As String) As Boolean
        ' Returns True only when DownloadCmt ran and succeeded. A failed call, an empty or invalid
        ' reply, an empty list or an exception all return False.
        Dim mngr As New Manager, svrResStr As String = "", db As IxsaLix.Data.Database.Connector, lstAcc As String
        Dim memIdLst As Collection, downloaded As Boolean
        db = New IxsaLix.Data.Database.Connector()
        db.Connect(pwDbPath)
        Try
            lstAcc = GetLastAccess(db)
            mngr = New Manager()
            mngr.AddTable("info")
            mngr.AddField("usrid")
            mngr.AddField("getnewcmt")
            mngr.AddField("lstacc")
            mngr.AddNew()

            mngr.ValStr("usrid") = usrId
            mngr.ValStr("getnewcmt") = "true"
            If lstAcc = "" Then
                mngr.ValDate("lstacc") = Nothing
            Else
                mngr.ValStr("lstacc") = lstAcc
            End If

            ' A failed server call closes the database, and Exit Function returns the default
            ' value False.
            If Not SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.newComments, mngr.Source, svrResStr) Then db.Close() : Exit Function
            If Len(svrResStr) = 0 Then db.Close() : Return False
            mngr.Source = svrResStr
            If Not mngr.IsValid Then db.Close() : Return False

            ' The reply's result row carries the new last-access value. Without it the previous
            ' value is saved again unchanged.
            mngr.SetTable("result")
            If Not mngr.EOF Then
                lstAcc = mngr.ValStr("lstacc")
            End If
            ' Reconnects in case the connection was closed while waiting for the server.
            If db.ConnectionState = ConnectionState.Closed Then db.Connect(pwDbPath)
            'drop the temp tables
            Call db.Execute("drop table updFam")
            Call db.Execute("drop table updMem")
            Call db.Execute("drop table updDoc")
            'Create the the tables again
            Call db.Execute("create table updFam (famid integer)")
            Call db.Execute("create table updMem (memid integer)")
            Call db.Execute("create table updDoc (docid integer)")
            memIdLst = GetNewCmtLst(db, svrResStr)
            ' Nothing to download still advances the last-access value, since the server listed
            ' nothing usable.
            If memIdLst.Count = 0 Then
                downloaded = False
                SetLastAccess(db, lstAcc)
            Else
                downloaded = DownloadCmt(db, pwDbPath, usrId, memIdLst)
                ' Only a successful download advances the stored value; after a failure the next
                ' run asks from the old point again.
                If downloaded Then
                    SetLastAccess(db, lstAcc)
                End If
            End If
            ' The scratch tables exist only during this run.
            Call db.Execute("drop table updFam")
            Call db.Execute("drop table updMem")
            Call db.Execute("drop table updDoc")
        Catch ex As Exception
            ' Exceptions are reported, not rethrown, and downloaded keeps the value it had.
            Call ErrorReporting.ReportError(ex)
        End Try
        db.Close()
        Return downloaded
    End Function
    ''' <summary>
    ''' Stores the xml-list of new comments in the updMem table
    ''' and extracts the famId into updFam 
    ''' </summary>
    ''' <param name="resStr">List of new comments in form of the
    ''' xml-string received from the server.</param>
    Private Function GetNewCmtLst(db As IxsaLix.Data.Database.Connector, resStr As String) As Collection
        ' Fills updMem with the listed member ids, derives their distinct families into updFam
        ' through FRel, and then expands those families back to their members. Each member id is a
        ' key, so it appears once in the result.
        Dim mngr As New Manager, rs As RecordSet = Nothing, sqlStr As String, memIdLst As New Collection
        mngr.Source = resStr
        mngr.SetTable("cmtlst")
        ' An empty cmtlst returns an empty collection without touching the scratch tables, and
        ' GetCmt then treats the run as having nothing to download.
        If mngr.EOF Then Return memIdLst
        Call db.Execute("delete from updmem")
        rs = db.GetRecordSet("select * from updMem")
        While Not mngr.EOF
            rs.AddNew()
            rs.ValNum("memId") = mngr.ValNum("memid")
            rs.Update()
            mngr.MoveNext()
        End While
        rs.Close()
        Call db.Execute("delete from updFam")
        sqlStr = "INSERT INTO UpdFam ( FamId ) SELECT DISTINCT FRel.FamId FROM UpdMem INNER JOIN FRel ON UpdMem.MemId = FRel.MemId"
        Call db.Execute(sqlStr)

        'Delete the famId´s which are in the BackGround
        sqlStr = "delete from updFam where famid in (select famid from netCmt where toMerge<>0)"
        Call db.Execute(sqlStr)

        ' Expands each family to all of its members through fam and docrel. For example, if member
        ' 5 is listed and its family also holds member 6, both 5 and 6 are requested.
        rs = db.GetRecordSet("select d.memid from updFam u, fam f, docrel d where u.famid=f.famid and f.docid=d.docid")
        While rs.ReadNext
            memIdLst.Add(rs.ValStr("memid"), rs.ValStr("memid"))
        End While
        rs.Close()
        Return memIdLst
    End Function

    Private Sub SetLastAccess(db As IxsaLix.Data.Database.Connector, lstAcc As String)
        Call InCmtGlob.SetInitPar(db, "lastCmtLoad", lstAcc)
    End Sub
    ''' <summary>
    ''' Downloads the comments of the patents defined by the list memIdLst
    ''' </summary>
    ''' <returns>True if successful, otherwise False</returns>
    Public Function DownloadCmt(db As IxsaLix.Data.Database.Connector, pwDbPath As String, usrId As Long, memIdLst As Object) As Boolean
        ' memIdLst is used late bound with 1-based indexes, as a Collection supplies them. Each
        ' Exit Function below returns False.
        Dim cmtInfo As TypeCmt, cmtLst As Collection, famId As Long, memId As Long, itm As Integer
        Dim svrResStr As String = "", mngr As New Manager, famLst As Collection, rs As RecordSet, sqlStr As String
        Dim rsPat As RecordSet
        cmtLst = New Collection()
        mngr = New Manager()
        mngr.AddTable("info")
        mngr.AddField("usrid")
        mngr.AddField("getcmt")
        mngr.AddNew()
        mngr.ValStr("usrid") = usrId
        mngr.ValStr("getcmt") = "true"
        mngr.AddTable("memlst")
        mngr.AddField("memid")
        For itm = 1 To memIdLst.Count
            mngr.AddNew()
            mngr.ValNum("memid") = memIdLst(itm)
        Next
        If Not SipServerComm.SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.newComments, mngr.Source, svrResStr) Then Exit Function
        If Len(svrResStr) = 0 Then Exit Function
        mngr.Source = svrResStr
        If Not mngr.IsValid Then Exit Function
        mngr.SetTable("cmtlst")

        If mngr.EOF Then Exit Function
        If db.ConnectionState = ConnectionState.Closed Then db.Connect(pwDbPath)
        ' Maps each returned memid to its famid, with the memid string as the key. It also
        ' rebuilds updMem.
        famLst = GetMemFamLst(db, svrResStr)
        ' updFam is rebuilt empty so that it ends up holding only the families that received a
        ' comment in this reply.
        db.Execute("drop table updFam")
        db.Execute("create table updFam (famid integer)")
        rs = db.GetRecordSet("select * from updFam")
        While Not mngr.EOF
            ' Reply rows whose member has no frel row are skipped.
            If famLst.Contains(mngr.ValStr("memid")) Then
                Try
                    famId = famLst.Item(mngr.ValStr("memid"))
                    rs.AddNew()
                    rs.ValNum("famid") = famLst.Item(mngr.ValStr("memid"))
                    rs.Update()
                    cmtInfo = New TypeCmt()
                    cmtInfo.famId = famId
                    cmtInfo.lMod = mngr.ValDate("lmod")
                    cmtInfo.lModUsr = mngr.ValNum("lmodusr")
                    cmtInfo.cmt = mngr.ValStr("cmt")
                    ' Keyed by famId, so a family keeps its first comment. A second comment for
                    ' the same family makes Add raise an error, which the Catch reports.
                    cmtLst.Add(cmtInfo, famId)
                Catch ex As Exception
                    ErrorReporting.ReportError(ex)
                End Try
            End If
            mngr.MoveNext()
        End While
        rs.Close()
        ' The join keeps only families that exist locally in fam.
        sqlStr = "select f.famid from fam f, updFam u where u.famid=f.famid"
        rs = db.GetRecordSet(sqlStr)
        While rs.ReadNext
            famId = rs.ValNum("famid")
            rsPat = db.GetRecordSet("select * from frel where famid = " & famId)
            If rsPat.ReadNext Then memId = rsPat.ValNum("memid")
            rsPat.Close()
            rsPat = db.GetRecordSet("select * from netcmt where famid= " & famId)
            ' CStr matches the key form given to cmtLst.Add above.
            cmtInfo = cmtLst.Item(CStr(famId))
            ' A family without a netCmt row gets a new row, with both dates set to the server's
            ' lMod.
            If Not rsPat.ReadNext Then
                rsPat.AddNew()
                rsPat.ValNum("famid") = famId
                rsPat.ValNum("memid") = memId
                rsPat.ValStr("netCmt") = cmtInfo.cmt
                rsPat.ValDate("netCmtLMod") = cmtInfo.lMod
                rsPat.ValDate("svrCmtLMod") = cmtInfo.lMod
                rsPat.Update()
            Else
                ' If SetCmt fails, the whole download stops and returns False, so GetCmt does not
                ' advance the last-access value. Rows written before this point stay written.
                If Not SetCmt(rsPat, cmtInfo.cmt, cmtInfo.lMod) Then
                    rsPat.Close()
                    rs.Close()
                    Return False
                End If
            End If
            rsPat.Close()
        End While
        rs.Close()
        Return True
    End Function
    ''' <summary>
    ''' Sets comment date and modification date of a comment
    ''' </summary>
    ''' <param name="rs">Must contain the comment record set pointing to the correct record.</param>
    ''' <param name="netCmt">The new comment combined from comment and quotation list.</param>
    ''' <param name="netCmtLMod">time of last modification of comment.</param>
    ''' <returns>True if successful, otherwise False</returns>
    Public Function SetCmt(rs As RecordSet, netCmt As String, netCmtLMod As DateTime) As Boolean
        ' A comment of only whitespace is stored as DBNull rather than as text. Both dates get the
        ' same value.
        Try
            If Trim(netCmt) = "" Then
                rs.Value("netCmt") = DBNull.Value
            Else
                rs.ValStr("netCmt") = netCmt
            End If
            rs.ValDate("svrCmtLMod") = netCmtLMod
            rs.ValDate("netCmtLMod") = netCmtLMod
            rs.Update()
            Return True
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            ' Discards the pending edits of the failed record so the record set is not left
            ' mid-edit.
            rs.CancelUpdate()
            Return False
        End Try
    End Function
    Private Function GetMemFamLst(db As IxsaLix.Data.Database.Connector, xmlStr As String) As Collection
        Dim mngr As New Manager, rs As RecordSet = Nothing
        Dim patLst As New Collection
        mngr.Source = xmlStr
        mngr.SetTable("cmtlst")
        If mngr.EOF Then Return patLst
        db.Execute("drop table updMem")
        db.Execute("create table updMem (memid integer)")
        rs = db.GetRecordSet("select * from updMem")
        While Not mngr.EOF
            rs.AddNew()
            rs.ValNum("memid") = mngr.ValNum("memid")
            rs.Update()
            mngr.MoveNext()
        End While
        rs.Close()
        rs = db.GetRecordSet("select f.famid, f.memid from updMem m, frel f where m.memid=f.memid")
        While rs.ReadNext
            ' The value is the famid string under the memid key; DownloadCmt converts it to Long
            ' when reading it.
            patLst.Add(rs.ValStr("famid"), rs.ValStr("memId"))
        End While
        rs.Close()
        Return patLst
    End Function
    Private Function GetLastAccess(db As IxsaLix.Data.Database.Connector) As String
        ' Uses the stored lastCmtLoad parameter when present. Otherwise it uses the newest
        ' lastLoad in mem.
        Dim lastAcc As String = InCmtGlob.GetInitPar(db, "lastCmtLoad", True)
        Dim accDate As String, rs As RecordSet, sqlStr As String
        If Len(lastAcc) = 0 Then
            ' Formats the date as a 14-character timestamp; nn means minutes in this Format
            ' pattern.
            sqlStr = "SELECT Format (Max(lastLoad),'yyyymmddhhnnss') AS lMod FROM mem"
            rs = db.GetRecordSet(sqlStr)
            If rs.ReadNext Then accDate = rs.ValStr("lmod")
            rs.Close()
            ' An empty mem table gives no value, so a fixed fallback timestamp in the same format
            ' is used.
            If Len(accDate) = 0 Then accDate = "20120101205825"
            lastAcc = accDate
        End If
        Return lastAcc
    End Function
End Class
