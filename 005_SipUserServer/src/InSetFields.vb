Imports IxsaLix.Data
Imports IxsaLix.Types
Imports IxsaLix.Logging

''' <summary>
''' Applies network comments sent in an XML request to the caller's tree, through the InCmt and
''' InCmtHstr tables.
''' </summary>
Public Class InSetFields
    Inherits ServerObject

    ''' <summary>
    ''' Returns -47 when inXML does not parse, -3000 without an "info" table, 3001 when the user has
    ''' no tree, and otherwise 0 whatever SetNetCmt returned.
    ''' </summary>
    Public Overrides Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
        Dim doSetNetCmt As Boolean = False

        Dim x = New XML.Manager(inXML)
        If Not x.IsValid Then
            outStr = "xml parameter load failed"
            Return -47
        End If

        Dim usrId As Long
        Dim treeId As Long
        Dim result As Long

        Dim isSuperAdm As Long = 0

        If x.SetTable("info") Then
            usrId = x.ValNum("usrid")
            doSetNetCmt = x.ValBool("setnetcmt")

            ' GetTreeId yields 0 both when its query fails and when inUsrTree has no row for the
            ' user, so either case ends with 3001.
            result = GetTreeId(usrId, isSuperAdm)
            If result <= 0 Then
                CloseDatabase()
                Return 3001
            End If
            treeId = result
        Else
            CloseDatabase()
            Return -3000
        End If

        ' Nothing is written unless the info row sets setnetcmt.
        If doSetNetCmt Then SetNetCmt(usrId, treeId, x, outStr)

        CloseDatabase()
        Return 0
    End Function

    '-------------------------------------------------------------------------------------------------------------------

    Private Function SetNetCmt(ByVal usrId As Long, ByVal treeId As Long, ByVal x As XML.Manager, ByVal outStr As String)

        Dim lastMod As DateTime = DateTime.Now
        Dim resultVal As Long

        Dim rs As Database.RecordSet = Nothing
        Dim xMemIds As New List(Of Long)
        Dim xPat As New PatentList

        Dim rsInCmt As Database.RecordSet = Nothing
        Dim rsFam As Database.RecordSet = Nothing
        Dim rsIns As Database.RecordSet = Nothing

        Dim tmpTab As String
        Dim sql As String

        Dim x2 As New XML.Manager
        Dim tmpPats() As SipServerComm.SipPatentMember

        ' The table lives in the attached in-memory database and is named per object: with Sid 42
        ' it is memdb.tmpnetcmt_42 with key constraint pk_tmpnetcmt_42.
        tmpTab = MemDb & "tmpnetcmt_" & Sid.ToString
        ' Any leftover table of that name is dropped first so the create below can succeed; the
        ' drop's own result is ignored.
        Glob.ExecuteSQL(DB, "drop table " & tmpTab)
        sql = "create table " & tmpTab & " (treeid number, famid number, memid number, " _
            & "netcmt clob, netcmtlmod date, lmodusr number, flag number, " _
            & "constraint pk_tmpnetcmt_" & Sid.ToString & " primary key (memid))"
        resultVal = Glob.ExecuteSQL(DB, sql)

        ' An ExecuteSQL result of 0 is taken as a failed create.
        If resultVal = 0 Then Return -3301

        ' An empty netcmt table ends the method here, before any transaction is opened or any row
        ' is written.
        x.SetTable("netcmt")
        If x.EOF Then
            outStr = ""
            resultVal = 0
            Return 0
        End If
        Do While Not x.EOF
            xMemIds.Add(x.ValNum("memid"))
            x.MoveNext()
        Loop

        ' All member ids are looked up in one call and matched per row below.
        xPat = PatentInfo.GetPatFromMem(DB, xMemIds.ToArray, User)

        ' The transaction spans filling the temp table and all InCmt and InCmtHstr writes, up to
        ' CommitTransaction.
        DB.BeginTransaction()
        rs = Glob.GetRecordSet(DB, "select treeid, famid, memid, netcmt, netcmtlmod, lmodusr, flag from " & tmpTab)
        ' Rewinds the XML cursor, which the id-collecting loop left at EOF.
        x.MoveFirst()

        While Not x.EOF
            rs.AddNew()

            rs.ValNum("treeid") = treeId
            rs.ValNum("flag") = 0
            rs.ValNum("memid") = x.ValNum("memid")
            rs.ValNum("lmodusr") = usrId
            rs.ValDate("netcmtlmod") = x.ValDate("lmod")
            rs.ValStr("netcmt") = x.ValStr("netcmt")

            ' A member with patents takes the family of the first one; a member with none gets
            ' famid 0.
            tmpPats = xPat.GetFromMemId(x.ValNum("memId"))
            If tmpPats.Length > 0 Then
                rs.ValNum("famid") = tmpPats(0).FamId
            Else
                rs.ValNum("famid") = 0
            End If
            x.MoveNext()
        End While

        rs.Close()
        ' famId -1 selects no rows; the set serves only to append history rows.
        rsInCmt = Glob.GetRecordSet(DB, "select treeId, famId, cmt, crtme, crusr, lmod, lmodusr from InCmtHstr where famId = -1")

        ' Existing comments of this tree whose family occurs in the temp table; these are
        ' overwritten in place.
        rsFam = Glob.GetRecordSet(DB, "select treeId, famId, cmt, crtme, crusr, lmod, lmodusr" _
                                                                         & " from InCmt where treeId = " & treeId.ToString _
                                                                         & " and famId in (select famId from " & tmpTab & ")")
        While rsFam.ReadNext()
            '-----------------------------------------------------------------------------------------------------------------
            '1. INSERT Into InCmtHstr
            rsIns = Glob.GetRecordSet(DB, "select netcmt, netcmtlmod, lmodusr from " & tmpTab & " where famId = " & rsFam.ValStr("famId"))
            ' Several members of one family give several temp rows, and only the row read first
            ' supplies the comment and the user.
            rsIns.MoveFirst()
            rsFam.ValStr("cmt") = rsIns.ValStr("netCmt")
            rsFam.ValDate("lmod") = DateTime.Now
            rsFam.ValNum("lmodusr") = rsIns.ValNum("lmodusr")
            ' Each overwritten comment also gets a history row holding the new text, the original
            ' creation time and creator, and the caller as last modifier.
            rsInCmt.AddNew()
            rsInCmt.ValNum("treeId") = rsFam.ValNum("treeId")
            rsInCmt.ValNum("famId") = rsFam.ValNum("famId")
            rsInCmt.ValStr("cmt") = rsFam.ValStr("cmt")
            rsInCmt.ValDate("crtme") = rsFam.ValDate("crtme")
            rsInCmt.ValDate("lmod") = DateTime.Now
            rsInCmt.ValNum("crusr") = rsFam.ValNum("crusr")
            rsInCmt.ValNum("lmodusr") = usrId
            rsIns.Close()
        End While
        ' Update is called once, after every rsFam row has been edited.
        rsFam.Update()
        rsFam.Close()

        ' This is again an empty selection, used to append new InCmt rows.
        rsFam = Glob.GetRecordSet(DB, "select treeId, famId, cmt, crtme, crusr, lmod, lmodusr" _
                                                       & " from InCmt where famId = -1")

        ' Every temp row carries this treeId, so this keeps the families that have no InCmt row at
        ' all; each one gets a new comment and a matching history row.
        rs = Glob.GetRecordSet(DB, "select treeid, famId, netcmt, netcmtlmod, lmodusr from " & tmpTab _
                                     & " where NOT (treeId = " & treeId.ToString _
                                     & " and famId in (select famId from InCmt))")

        While rs.ReadNext()
            rsFam.AddNew()
            rsFam.ValNum("treeId") = rs.ValNum("treeId")
            rsFam.ValNum("famId") = rs.ValNum("famId")
            rsFam.ValStr("cmt") = rs.ValStr("netCmt")
            rsFam.ValDate("crtme") = DateTime.Now
            rsFam.ValDate("lmod") = DateTime.Now
            rsFam.ValNum("crusr") = usrId
            rsFam.ValNum("lmodusr") = usrId

            rsInCmt.AddNew()
            rsInCmt.ValNum("treeId") = rs.ValNum("treeId")
            rsInCmt.ValNum("famId") = rs.ValNum("famId")
            rsInCmt.ValStr("cmt") = rs.ValStr("netCmt")
            rsInCmt.ValDate("crtme") = DateTime.Now
            rsInCmt.ValDate("lmod") = DateTime.Now
            rsInCmt.ValNum("crusr") = usrId
            rsInCmt.ValNum("lmodusr") = usrId
        End While
        rsInCmt.Close()
        rsFam.Close()
        rs.Close()

        DB.CommitTransaction()

        ' Records one NetCmt change for the whole tree after the commit, not one per family.
        InDocComment.AddCommentChange(DB, treeId, InDocComment.InDocCommentType.NetCmt)
        Return 0
    End Function
End Class
