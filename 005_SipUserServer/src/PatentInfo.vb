Imports IxsaLix.Data.Database
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics


''' <summary>
''' Answers patent lookups by document, member or family id from the InPatInfo table and fills gaps
''' from the server. GetPatents first loads every family that contains a requested id into a
''' PatentList, striking off the ids it finds. Any ids still open are sent to NetworkInfoUpdater,
''' and the reply rows are returned and stored in InPatInfo through a temporary table, so later
''' lookups can be answered locally. Lookups run one at a time under a shared lock, and StartUpdate
''' empties InPatInfo so that the cache is refilled lookup by lookup.
''' </summary>
Public Class PatentInfo

    ''' <summary>
    ''' Shared by all callers, so temporary tables and transactions from two lookups never
    ''' interleave.
    ''' </summary>
    Private Shared sh_GetPatLock As New Object

    ''' <summary>
    ''' Type code 3 selects famId; the public wrappers use 1 for docId and 2 for memId, the same
    ''' codes PatentList.GetPatent uses.
    ''' </summary>
    Public Shared Function GetPatFromFam(ByVal inDb As Connector, ByVal famIds As Int64(), ByVal usr As User) As PatentList

        Return GetPatents(inDb, usr, famIds, 3)

    End Function

    Public Shared Function GetPatFromMem(ByVal inDb As Connector, ByVal memIds As Int64(), ByVal usr As User) As PatentList

        Return GetPatents(inDb, usr, memIds, 2)

    End Function

    Public Shared Function GetPatFromDoc(ByVal inDb As Connector, ByVal docIds As Int64(), ByVal usr As User) As PatentList

        Return GetPatents(inDb, usr, docIds, 1)

    End Function

    ''' <summary>
    ''' Always checks the local table before asking the server.
    ''' </summary>
    Private Shared Function GetPatents(ByVal inDb As Connector, ByVal usr As User, ByVal ids As Int64(), ByVal type As Int64) As PatentList

        Return GetPatents(inDb, usr, ids, type, True)

    End Function

    ' if we always get entire patent families, which is at the moment the case, this needs to be checkIfAvailable
    Private Shared Function GetPatents(ByVal inDb As Connector, ByVal usr As User, ByVal ids As Int64(), ByVal type As Int64, ByVal checkIfAvailable As Boolean) As PatentList

        ' Holds a copy of the requested ids, duplicates included; after the local query it keeps
        ' only the ids that were not found.
        Dim idList As New List(Of Int64)     ' ids (type) which we want to get from database
        Dim outList As New PatentList        ' outlist, if only family given, the master of family is also added to PatentMember

        Dim field As String = ""

        Dim rSet As RecordSet = Nothing

        SyncLock sh_GetPatLock

            If type = 1 Then field = "docId"
            If type = 2 Then field = "memId"
            If type = 3 Then field = "famId"

            For Each v As Int64 In ids
                idList.Add(v)
            Next

            If checkIfAvailable Then

                Dim tblName As String = CreateIdTable(inDb, ids)

                ' The subquery finds the families of the requested ids through the temporary id
                ' table, and the outer query returns every member of those families. Example:
                ' asking for one docId whose family has three documents returns three rows.
                rSet = Glob.GetRecordSet(inDb, "select i.docId, i.memId, i.famid, i.cc, i.docNo, i.kd from InPatInfo i" _
                                    & " where i.famid in (select i.famid from InPatInfo i, " & tblName & " t" _
                                    & " where i." & field & " = t.id)")

                If rSet.LastQuerySuccessful Then
                    Dim pm As SipServerComm.SipPatentMember
                    While rSet.ReadNext

                        pm = New SipServerComm.SipPatentMember(rSet.ValNum("memId"), rSet.ValNum("docId"), rSet.ValStr("cc"), rSet.ValStr("docno"), rSet.ValStr("kd"))
                        pm.FamId = rSet.ValNum("famId")

                        outList.Add(pm)
                        ' remove from list, so we can check, if all requested ids are filled at the end
                        idList.Remove(rSet.ValNum(field))

                    End While

                End If
                rSet.Close()

                ' The id table exists only for this query and is dropped once the rows are read.
                Glob.ExecuteSQL(inDb, "drop table " & tblName)

            End If

            ' we did not find all requested docIds, so look at server, if existing there
            If idList.Count > 0 Then

                Dim resXml As String = ""

                ' Families are asked for directly. Document and member ids use the whole-family
                ' request, and type = 1 tells it which kind of id is sent.
                If type = 3 Then
                    resXml = NetworkInfoUpdater.GetFamily(idList.ToArray, usr)
                Else
                    resXml = NetworkInfoUpdater.GetWholeFam(idList.ToArray, type = 1, usr)
                End If

                Dim xmlMng As New IxsaLix.Data.XML.Manager(resXml)
                ' try to set table, there can be empty results
                If xmlMng.IsValid AndAlso xmlMng.SetTable("Family") Then

                    Dim tblName As String = ServerObject.GetMemDb() & "tmpPatInfo_" & IxsaLix.Tools.UniqueKey.CreateKey.ToString

                    ' The name is made unique with a new key, and a table left behind under that
                    ' name is dropped first.
                    Glob.ExecuteSQL(inDb, "drop table " & tblName)
                    Glob.ExecuteSQL(inDb, "create table " & tblName & " (docId number, memId number, famId number, cc varchar(2), docno varchar(20), kd varchar(2))")
                    rSet = Glob.GetRecordSet(inDb, "select * from " & tblName)

                    ' The temporary rows and their copy into InPatInfo are written inside one
                    ' transaction.
                    inDb.BeginTransaction()

                    While Not xmlMng.EOF

                        Dim pm As SipServerComm.SipPatentMember = New SipServerComm.SipPatentMember(xmlMng.ValNum("memId"), xmlMng.ValNum("docId"), xmlMng.ValStr("cc"), xmlMng.ValStr("docno"), xmlMng.ValStr("kd"))
                        pm.FamId = xmlMng.ValNum("famId")

                        ' Server rows are returned to the caller even if storing them fails later.
                        outList.Add(pm)
                        ' write the patents in tmp table ...
                        rSet.AddNew()
                        rSet.ValNum("docId") = xmlMng.ValNum("docId")
                        rSet.ValNum("memId") = xmlMng.ValNum("memId")
                        rSet.ValNum("famId") = xmlMng.ValNum("famId")
                        rSet.ValStr("cc") = xmlMng.ValStr("cc")
                        rSet.ValStr("docno") = xmlMng.ValStr("docno")
                        rSet.ValStr("kd") = xmlMng.ValStr("kd")

                        xmlMng.MoveNext()
                    End While

                    Try
                        rSet.Close()
                        ' ... and write all patn info to the user database
                        Glob.ExecuteSQL(inDb, "insert into InPatInfo (docid, memid, famid, cc, docno, kd)" _
                                        & " select docid, memid, famid, cc, docno, kd" _
                                        & " from " & tblName & " where docid not in (select docid from inpatinfo)")

                        Glob.ExecuteSQL(inDb, "drop table " & tblName)

                        inDb.CommitTransaction()

                    Catch ex As Exception
                        ErrorReporting.ReportError(ex)
                        ' On failure the transaction is rolled back, so nothing from this reply
                        ' reaches InPatInfo.
                        inDb.RollbackTransaction()

                    End Try

                End If

            End If

        End SyncLock

        Return outList

    End Function


    ''' <summary>
    ''' Packs the arguments into an object array and calls TH_StartUpdate on the current thread.
    ''' </summary>
    Public Shared Sub StartUpdate(ByVal inDbPath As String, ByVal usr As User)

        Dim par(1) As Object

        par(0) = inDbPath
        par(1) = usr

        TH_StartUpdate(par)

    End Sub

    ''' <summary>
    ''' Expects par(0) to be the database path and par(1) the User. Deleting every InPatInfo row
    ''' forces GetPatents to fetch families from the server again.
    ''' </summary>
    Public Shared Sub TH_StartUpdate(ByVal par As Object())

        Dim inPath As String = CStr(par(0))
        Dim usr As User = CType(par(1), User)

        Dim netInfoDb As New Connector

        If netInfoDb.Connect(inPath) Then

            ' delete InPatInfo
            netInfoDb.Execute("delete from InPatInfo")

        End If

    End Sub


    ''' <summary>
    ''' Returns the name of a temporary table holding each distinct id once; the caller must drop
    ''' it.
    ''' </summary>
    Private Shared Function CreateIdTable(ByVal inDb As Connector, ByVal ids As Int64()) As String

        Dim tblName As String = ServerObject.GetMemDb() & "tmpDocIdTab_" & IxsaLix.Tools.UniqueKey.CreateKey.ToString
        Dim rSet As RecordSet = Nothing

        Dim indList As New List(Of Int64)
        Glob.ExecuteSQL(inDb, "drop table " & tblName)

        Glob.ExecuteSQL(inDb, "create table " & tblName & " (id NUMBER, PRIMARY KEY(id))")
        inDb.BeginTransaction()

        rSet = Glob.GetRecordSet(inDb, "select * from " & tblName)

        If rSet.LastQuerySuccessful Then

            For Each id As Int64 In ids
                ' Duplicates are skipped because id is the primary key. Example: ids {4, 4, 9}
                ' gives rows 4 and 9.
                If Not indList.Contains(id) Then
                    rSet.AddNew()
                    rSet.ValNum("id") = id
                    indList.Add(id)
                End If
            Next

        End If
        rSet.Close()

        inDb.CommitTransaction()
        indList.Clear()

        Return tblName

    End Function

End Class
