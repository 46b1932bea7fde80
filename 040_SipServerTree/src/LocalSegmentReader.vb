Imports System.Text
Imports System.Collections.Generic
Imports SipServerComm

''' <summary>
''' Reads and edits segments in a local database file; every call opens and closes its own
''' connection.
''' </summary>
Public Class LocalSegmentReader
    Private meDbPath As String = ""

    Public Sub New(ByVal inDbPath As String)
        meDbPath = inDbPath
    End Sub

    ''' <summary>
    ''' Vollständige Segmentliste.
    ''' </summary>
    Public Function GetSegmentList() As Dictionary(Of Long, SipServerSegment)
        ' An empty id array selects the full-list filter below, not an empty result.
        Return GetSegmentList(New Long() {})
    End Function

    Public Function GetSegmentList(ByVal ids() As Long) As Dictionary(Of Long, SipServerSegment)
        ' Aktuelles Segment
        Dim segments As New Dictionary(Of Long, SipServerSegment)
        Dim db As New IxsaLix.Data.Database.Connector
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim sql = ""

        ' Listenbegrenzung aufbereiten
        Dim strBldr As New System.Text.StringBuilder
        Dim strLst As String = ""

        For Each idItm As Long In ids
            strBldr.Append(idItm.ToString & ",")
        Next
        ' Example: ids {5, 7} build "5,7," and the trim leaves "5,7".
        strLst = strBldr.ToString.Trim.Trim(","c)

        ' If the connection fails, an empty dictionary is returned, the same as when nothing
        ' matches.
        If db.Connect(meDbPath) = True Then

            ' Segment Information aufbauen
            sql = "select h.parid, t.id, t.txt, t.dsc " & _
                  "from sgtterm t, sgthry h " & _
                  "where t.id = h.id "

            ' Individuelle oder Vollliste?
            If ids.Length > 0 Then
                sql &= "and t.id in (" & strLst & ")"
            Else
                ' The full list is main segment 50 plus ids 10000000 to 99999999.
                sql &= "and ((t.id = 50) or (t.id > 9999999 and t.id < 100000000))"
            End If

            rs = db.GetRecordSet(sql)

            If rs.LastQuerySuccessful = True Then
                Dim sgt As SipServerSegment

                While rs.ReadNext
                    sgt = New SipServerSegment(rs.ValNum("id"), rs.ValNum("parId"), rs.ValStr("txt"), rs.ValStr("dsc"))

                    ' 50 = Hauptsegment, sonst Segment, hart kodiert
                    ' Pms Wert ist eigentlich der FamilyLidId, bei uns global, nach thriAcId
                    ' Hauptsegment lässt Änderungen auf der Familie zu, Gliederungslogik
                    If sgt.Id = 50 Then
                        ' AddSegment also sets 8, so new segments match those read here.
                        sgt.Pms = 1
                    Else
                        sgt.Pms = 8
                    End If

                    ' An id with several hierarchy rows appears more than once; only the first row
                    ' read is kept.
                    If segments.ContainsKey(sgt.Id) = False Then
                        segments.Add(sgt.Id, sgt)
                    End If
                End While

                rs.Close()
            End If

            ' Anzahl der Familien für das Segment aufbauen
            sql = "select fs.sgtId, count(fs.famId) "

            ' Als Name wird ein Field Fehler bei Access vermutet
            If db.DatabaseType = IxsaLix.Data.Database.SipConnection.ConnectionType.MsAccess2007 Then
                ' Both branches name the count column famCount, which is read by that name below.
                sql &= "as famCount "
            Else
                sql &= "famCount "
            End If

            sql &= "from famSgt fs where "

            ' Individuelle oder Vollliste?
            If ids.Length > 0 Then
                sql &= "fs.sgtId in (" & strLst & ") "
            Else
                sql &= "((fs.sgtId = 50) or (fs.sgtId > 9999999 and fs.sgtId < 100000000)) "
            End If

            sql &= "group by fs.sgtId"

            rs = db.GetRecordSet(sql)

            If rs.LastQuerySuccessful = True Then
                Dim sgtId As Long

                While rs.ReadNext
                    sgtId = rs.ValNum("sgtId")

                    ' Counts for ids not read above are dropped; segments without family rows keep
                    ' their default count.
                    If segments.ContainsKey(sgtId) = True Then
                        ' Anzahl abfragen und in Segmentobjekten aktualisieren
                        segments(sgtId).FamilyCount = rs.ValNum("famCount")
                    End If
                End While

                rs.Close()
            End If

            db.Close()
        End If

        Return segments
    End Function

    ''' <summary>
    ''' Gliederungssparte löschen.
    ''' </summary>
    ''' <param name="sgtId">Klassische Gliederung wie 442</param>
    ''' <returns>Erfolg</returns>
    Public Function DeleteSegments(ByVal sgtId() As Long) As Boolean
        ' Aktuelles Segment
        Dim db As New IxsaLix.Data.Database.Connector
        Dim sql As String
        Dim success As Boolean = False

        ' Listenbegrenzung aufbereiten
        Dim strBldr As New System.Text.StringBuilder
        Dim strLst As String = ""

        For Each idItm As Long In sgtId
            ' The comma leads here; Trim(","c) drops it, e.g. {3, 4} gives ",3,4" and then "3,4".
            strBldr.Append("," & idItm.ToString)
        Next
        strLst = strBldr.ToString.Trim.Trim(","c)

        If db.Connect(meDbPath) = True Then
            db.BeginTransaction()
            sql = "delete from SgtTerm where id in (" & strLst & ")"
            success = db.Execute(sql)

            ' Löschen der ID in der Hierarchie
            If success = True Then
                sql = "delete from SgtHry where id in (" & strLst & ")"
                success = db.Execute(sql)
            End If

            ' Löschen der ParentId in der Hierarchie
            If success = True Then
                sql = "delete from SgtHry where parId in (" & strLst & ")"
                success = db.Execute(sql)
            End If


            ' Löschen alle Familien, Gliederungsbezüge
            If success = True Then
                sql = "delete from FamSgt where sgtId in (" & strLst & ")"
                success = db.Execute(sql)
            End If

            If success = True Then
                db.CommitTransaction()
            Else
                db.RollbackTransaction()
            End If

            db.Close()
        End If

        Return success
    End Function

    Public Function SetSegmentDetails(ByVal sgtId As Long, ByVal userChanged As Boolean, ByVal titleChanged As Boolean, ByVal cmtDscChanged As Boolean, ByVal filterChanged As Boolean, ByVal searchChanged As Boolean, ByVal title As String, ByVal cmt As String, ByVal dsc As String, ByVal filterId As Long, ByVal searchId As Long) As Boolean
        Dim db As New IxsaLix.Data.Database.Connector
        Dim sql As String
        Dim success As Boolean = False

        sql = "update SgtTerm set"

        ' Titel wurde verändert
        If titleChanged = True Then
            ' Quotes are doubled for the SQL literal, e.g. it's becomes it''s.
            sql &= " txt = '" & Replace(title, "'", "''") & "',"
        End If

        ' Kommentar und Beschreibung in einer Feld
        If cmtDscChanged = True Then
            sql &= " dsc = '" & Replace(dsc, "'", "''") & "',cmt = '" & Replace(cmt, "'", "''") & "',"
        End If

        ' Letztes Komma entfernen
        sql = sql.Trim.Trim(","c)
        sql &= " where id = " & sgtId.ToString

        If db.Connect(meDbPath) = True Then
            ' Row updaten
            success = db.Execute(sql)

            db.Close()
        End If

        Return success
    End Function

    ''' <summary>
    ''' Neues Segment erzeugen.
    ''' </summary>
    Public Function AddSegment(ByVal parId As Long, ByVal txt As String, ByRef outNewSgt As SipServerSegment) As Boolean
        Dim db As New IxsaLix.Data.Database.Connector
        Dim success As Boolean = False

        If db.Connect(meDbPath) = True Then
            Dim newId As Long = GetNewSgtId(db)

            ' -1 from a failed SEQ read skips the insert and returns False.
            If newId > 0 Then
                db.BeginTransaction()

                ' Segment anlegen
                success = db.Execute(String.Format("insert into sgtTerm (id, txt, type, dsc, cmt) values({0},'{1}',{2},'{3}','{4}')", newId, Replace(txt, "'", "''"), 2, "", ""))
                If success = True Then
                    success = db.Execute("insert into sgthry (parId, id) values(" & parId.ToString & ", " & newId.ToString & ")")
                End If

                If success = True Then
                    ' Segmentreferenz anlegen, Anzahl auf erstmal 0
                    outNewSgt = New SipServerSegment(newId, parId, txt, "")
                    outNewSgt.Pms = 8

                    ' Next take current new Id + 1
                    UpdateSeqTab(db, newId + 1)
                    db.CommitTransaction()
                Else
                    db.RollbackTransaction()
                End If
            End If

            db.Close()
        End If

        Return success
    End Function

    Public Function DeAssignPatents(ByVal sgtid As Long, ByVal ids()() As Long) As Boolean
        Return AssignPatents(sgtid, ids, False)
    End Function

    Public Function AssignPatents(ByVal sgtid As Long, ByVal ids()() As Long) As Boolean
        Return AssignPatents(sgtid, ids, True)
    End Function

    ''' <summary>
    ''' Familien einem Segmentknoten zuordnen oder wieder entfernen sofern bereits vorhanden.
    ''' </summary>
    ''' <param name="sgtid">Segmentknoten</param>
    ''' <param name="ids">Reihe von Familien, Mitglied Kombinationen 1973783(DE)</param>
    Private Function AssignPatents(ByVal sgtId As Long, ByVal ids()() As Long, ByVal isAssign As Boolean) As Boolean
        Dim db As New IxsaLix.Data.Database.Connector
        Dim success As Boolean = False

        If db.Connect(meDbPath) = True Then
            ' Arbeitstabelle
            CreateTempIdTab(db, ids)

            PrepareFamSgtTable(db, sgtId)

            db.BeginTransaction()

            ' Remove any earlier assignment
            success = db.Execute("delete from FamSgt where (famId) in (select famId from tmpFamMemIdTab) and sgtId = " & sgtId.ToString)

            If isAssign = True Then
                If success = True Then
                    success = db.Execute("insert into FamSgt (famId, memId, sgtId, delFlag) select famId, memId, " & sgtId.ToString & ", 0 from tmpFamMemIdTab")
                End If
            End If

            If success = True Then
                db.CommitTransaction()
            Else
                db.RollbackTransaction()
            End If

            db.Close()
        End If

        Return success
    End Function

    Private Sub CreateTempIdTab(ByVal db As IxsaLix.Data.Database.Connector, ByVal ids()() As Long)
        Dim valLst As New List(Of IxsaLix.Data.Database.RSValueList)

        ' Temporäre Tabelle mit Arbeitswerten anlegen
        db.Execute("drop table tmpFamMemIdTab")
        db.Execute("create table tmpFamMemIdTab (famId number, memId number)")

        For Each itm As Long() In ids
            ' Neuen Wertesatz erstellen und das Delta merken
            Dim rslKVLst As New IxsaLix.Data.Database.RSValueList
            ' Every entry needs at least two elements; a shorter array throws
            ' IndexOutOfRangeException.
            rslKVLst.Add("famId", New IxsaLix.Data.Database.RSKeyValue("famId", itm(0)))
            rslKVLst.Add("memId", New IxsaLix.Data.Database.RSKeyValue("memId", itm(1)))

            ' Array mehrerer Objekte
            valLst.Add(rslKVLst)
        Next

        Dim rs As IxsaLix.Data.Database.RecordSet = db.GetRecordSet("select famId, memId from tmpFamMemIdTab")
        rs.ArrayInsert("tmpFamMemIdTab", valLst.ToArray)

        rs.Close()
    End Sub

    Public Function GetSegmentMemIds(ByVal sgtId As Long) As Long()
        Dim db As New IxsaLix.Data.Database.Connector
        Dim rs As IxsaLix.Data.Database.RecordSet = Nothing
        Dim outLst As New List(Of Long)

        If db.Connect(meDbPath) = True Then
            ' Adds the MemId column to older files before it is queried.
            PrepareFamSgtTable(db, sgtId)
            rs = db.GetRecordSet("Select fs.memId from FamSgt fs where fs.sgtId = " & sgtId.ToString)

            If rs.LastQuerySuccessful Then
                Do While rs.ReadNext = True
                    outLst.Add(rs.ValNum("memId"))
                Loop

                rs.Close()
            End If

            db.Close()
        End If

        Return outLst.ToArray
    End Function

    ''' <summary>
    ''' Prepare Additional MemId feature.
    ''' If table already has column MemId:True, then simply return, else create column.
    ''' </summary>
    Private Function PrepareFamSgtTable(ByVal db As IxsaLix.Data.Database.Connector, ByVal sgtId As Long) As Boolean
        Dim success As Boolean = False

        If db.TableHasColumn("FamSgt", "MemId") = True Then
            ' Yep, you are all set
            success = True
        Else
            ' Create column
            success = db.Execute("alter table FamSgt add MemId number")
        End If

        Return success
    End Function

    Private Sub UpdateSeqTab(ByVal db As IxsaLix.Data.Database.Connector, ByVal sgtId As Long)
        ' Counter der vorhanden Sparten aktualisieren
        Dim affected As Integer = 0
        db.Execute("update SEQ set seqNo = " & sgtId.ToString & " where seqName = 'default'", affected)
        ' A file without the default row gets it, so the next add does not reuse this id.
        If affected = 0 Then db.Execute("insert into SEQ (seqName, seqNo) values('default', " & sgtId.ToString & ")")
    End Sub

    ''' <summary>
    ''' The stored seqNo itself becomes the new id; AddSegment writes id + 1 afterwards. No SEQ row
    ''' gives 10000001, the first id of the local range, a failed query -1.
    ''' </summary>
    Private Function GetNewSgtId(ByVal db As IxsaLix.Data.Database.Connector) As Long
        ' Get current id and add 1
        Dim rs = db.GetRecordSet("select seqNo from SEQ where seqName = 'default'")
        Dim outVal As Long = -1

        If rs.LastQuerySuccessful = True Then
            If rs.ReadNext = True Then
                outVal = rs.ValNum("seqNo")
            Else
                ' Es gibt keine Gliederungssparte => Segmentnummern beginnen später, bei Tablename
                outVal = 10000001
            End If

            rs.Close()
        End If

        Return outVal
    End Function
End Class
