Imports SipUserServer.ANLTopEv

''' <summary>
''' Handles a family evaluation count request. Both modes run the same three temporary-table steps
''' and differ only in the year stored for each family.
''' </summary>
Public Class ANLTopEv
    Inherits ServerObject


#Region "Overrides"

    ''' <summary>
    ''' processes the request
    ''' </summary>
    ''' <param name="inXML"></param>
    ''' <param name="outStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Process(ByVal inXML As String, ByRef outStr As String) As Integer
        Dim xml As New IxsaLix.Data.XML.Manager(inXML)
        Dim res As Integer
        Dim id As Long
        Dim usrid As Long
        Dim isYear As Boolean
        Dim famPrio As New List(Of IxsaLix.Types.Analyse.FamYear)
        Dim fam As New List(Of Long)
        id = 0
        usrid = 0

        isYear = False

        ' An invalid request returns -8470 and leaves outStr unset.
        If Not xml.IsValid Then Return -8470

        ' ... lets look if we got the correct XML
        If xml.SetTable("par") Then
            usrid = xml.ValNum("usrid")
            isYear = xml.ValBool("isYear")
        End If

        ' When "par" is missing, isYear stays False and the request is read as a plain family
        ' list.
        If isYear Then
            xml.SetTable("famPrio")
            While Not xml.EOF
                Dim famPrioEntry As New IxsaLix.Types.Analyse.FamYear
                famPrioEntry.FamId = xml.ValNum("famId")
                ' CShort throws an OverflowException for a prio outside -32768 to 32767.
                famPrioEntry.PrioYear = CShort(xml.ValNum("prio"))
                famPrio.Add(famPrioEntry)
                xml.MoveNext()
            End While

            DoYearAnalyse(famPrio.ToArray, outStr)
        Else
            xml.SetTable("fam")
            While Not xml.EOF
                fam.Add(xml.ValNum("famId"))
                xml.MoveNext()
            End While
            DoAnalyse(fam.ToArray, outStr)
        End If


        Return res

    End Function

#End Region


#Region "Public"

    ''' <summary>
    ''' does a year analyse
    ''' </summary>
    ''' <param name="famPrio"></param>
    ''' <param name="resStr"></param>
    ''' <remarks></remarks>
    Private Sub DoYearAnalyse(ByVal famPrio() As IxsaLix.Types.Analyse.FamYear, ByRef resStr As String)
        ' The temporary tables carry User.Id in their names so requests from different users do
        ' not share them. They are dropped first because a run that stopped early leaves them in
        ' place, and CREATE TABLE would then fail.
        Dim rs As IxsaLix.Data.Database.RecordSet
        Dim sql As String



        ' delete old tmp tabs...
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "1")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "2")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "3")


        ' let's create a first temporary table with the current RP as target date...
        DB.Execute("CREATE TABLE tmpEvAnl" & User.Id & "1 (famId number, year number)")
        rs = Glob.GetRecordSet(DB, "SELECT * FROM tmpEvAnl" & User.Id & "1")

        ' ... and fill it with family data...
        DB.BeginTransaction()
        ' All inserts run inside one transaction, so the family list is written in a single
        ' commit.
        For Each fm In famPrio
            rs.AddNew()
            rs.Value("famId") = fm.FamId
            rs.Value("year") = fm.PrioYear
        Next
        rs.Close()
        DB.CommitTransaction()


        ' ... then count per member the number of incomming documents with document status!
        sql = "CREATE TABLE tmpEvAnl" & User.Id & "2 AS SELECT t.famid famid, t.year year, MAX(s.val) val "
        sql &= "FROM tmpEvAnl" & User.Id & "1 t "
        sql &= "LEFT JOIN InPatInfo i ON t.famid=i.famid "
        sql &= "LEFT JOIN indoccmt d ON i.memid=d.memid "
        sql &= "LEFT JOIN indoccmtstat s ON d.statid=s.statid "
        sql &= "GROUP BY t.famid, t.year"
        DB.Execute(sql)

        ' if there is no document Value, we set it to -1 = "No Evaluation"!
        DB.Execute("UPDATE tmpEvAnl" & User.Id & "2 SET val = -1 WHERE val IS NULL")

        ' ...and get the results by document status!
        sql = "CREATE TABLE tmpEvAnl" & User.Id & "3 AS SELECT COUNT(t.val) AS Anzahl, t.year year, s.txt txt "
        sql &= "FROM tmpEvAnl" & User.Id & "2 t "
        ' A val of -1 with no matching status row leaves txt NULL, which the next update turns
        ' into 'No Evaluation'.
        sql &= "LEFT JOIN indoccmtstat s ON t.val=s.val "
        sql &= "GROUP BY t.year, t.val, s.txt "
        sql &= "ORDER BY t.year DESC"
        DB.Execute(sql)

        ' if there is no document status text, we set it to "No Evaluation"!
        DB.Execute("UPDATE tmpEvAnl" & User.Id & "3 SET txt = 'No Evaluation' WHERE txt IS NULL")

        ' return the result...
        rs = Glob.GetRecordSet(DB, "SELECT * FROM tmpEvAnl" & User.Id & "3")

        Dim res As New System.Text.StringBuilder
        res.Append("<RN SipVersion=""1""><topEv>")
        While rs.ReadNext
            res.Append("<row><anzahl>")
            res.Append(rs.Value("Anzahl"))
            res.Append("</anzahl><year>")
            res.Append(rs.Value("year"))
            res.Append("</year><txt>")
            res.Append(rs.Value("txt"))
            res.Append("</txt></row>")
        End While
        rs.Close()
        res.Append("</topEv></RN>")
        resStr = res.ToString

        ' delete tmp tabs...
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "1")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "2")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "3")
    End Sub

    ''' <summary>
    ''' does a normal analyse
    ''' </summary>
    ''' <param name="fam"></param>
    ''' <param name="resStr"></param>
    ''' <remarks></remarks>
    Private Sub DoAnalyse(ByVal fam() As Long, ByRef resStr As String)
        ' Same steps as DoYearAnalyse, but without a priority year.
        Dim rs As IxsaLix.Data.Database.RecordSet
        Dim sql As String



        ' delete old tmp tabs...
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "1")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "2")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "3")


        ' let's create a first temporary table with the current RP as target date...
        DB.Execute("CREATE TABLE tmpEvAnl" & User.Id & "1 (famId number, year number)")
        rs = Glob.GetRecordSet(DB, "SELECT * FROM tmpEvAnl" & User.Id & "1")

        ' ... and fill it with family data...
        DB.BeginTransaction()
        For Each fm In fam
            rs.AddNew()
            rs.Value("famId") = fm
            ' Every family gets year 0, so the result has one row per status, all with year 0.
            rs.Value("year") = 0
        Next
        rs.Close()
        DB.CommitTransaction()


        ' ... then count per member the number of incomming documents with document status!
        sql = "CREATE TABLE tmpEvAnl" & User.Id & "2 AS SELECT t.famid famid, t.year year, MAX(s.val) val "
        sql &= "FROM tmpEvAnl" & User.Id & "1 t "
        sql &= "LEFT JOIN InPatInfo i ON t.famid=i.famid "
        sql &= "LEFT JOIN indoccmt d ON i.memid=d.memid "
        sql &= "LEFT JOIN indoccmtstat s ON d.statid=s.statid "
        sql &= "GROUP BY t.famid, t.year"
        DB.Execute(sql)

        ' if there is no document Value, we set it to -1 = "No Evaluation"!
        DB.Execute("UPDATE tmpEvAnl" & User.Id & "2 SET val = -1 WHERE val IS NULL")

        ' ...and get the results by document status!
        sql = "CREATE TABLE tmpEvAnl" & User.Id & "3 AS SELECT COUNT(t.val) AS Anzahl, t.year year, s.txt txt "
        sql &= "FROM tmpEvAnl" & User.Id & "2 t "
        sql &= "LEFT JOIN indoccmtstat s ON t.val=s.val "
        sql &= "GROUP BY t.year, t.val, s.txt "
        sql &= "ORDER BY t.year DESC"
        DB.Execute(sql)

        ' if there is no document status text, we set it to "No Evaluation"!
        DB.Execute("UPDATE tmpEvAnl" & User.Id & "3 SET txt = 'No Evaluation' WHERE txt IS NULL")

        ' return the result...
        rs = Glob.GetRecordSet(DB, "SELECT * FROM tmpEvAnl" & User.Id & "3")

        Dim res As New System.Text.StringBuilder
        res.Append("<RN SipVersion=""1""><topEv>")
        While rs.ReadNext
            res.Append("<row><anzahl>")
            res.Append(rs.Value("Anzahl"))
            res.Append("</anzahl><year>")
            res.Append(rs.Value("year"))
            res.Append("</year><txt>")
            res.Append(rs.Value("txt"))
            res.Append("</txt></row>")
        End While
        rs.Close()
        res.Append("</topEv></RN>")
        resStr = res.ToString

        ' delete tmp tabs...
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "1")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "2")
        DB.Execute("DROP TABLE tmpEvAnl" & User.Id & "3")
    End Sub


#End Region


End Class
