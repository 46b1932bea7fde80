Imports IxsaLix.Data

''' <summary>
''' Creates the server schema and stores a key pair when none exists.
''' </summary>
Public Class ServerTableCreator
    Inherits ServerObject

    ''' <summary>
    ''' The Execute results are not checked, and only InDocFieldDataHstr uses IF NOT EXISTS, so the
    ''' key step below runs whether or not the creates succeed.
    ''' </summary>
    Public Overrides Sub InitTables()

        DB.Execute("create table InSeq(nme varchar(50), seqno number, " _
                   & "primary key(nme))")

        DB.Execute("create table InUsrGrp(usrgrpid number, grpterm varchar(250), " _
                   & "tid number, owner number, crtme date, crusr number, lmod date, lmodusr number, " _
                   & "primary key(usrgrpid))")

        DB.Execute("create table InUsrGrpRel(usrgrpid number, usrid number, " _
                   & "crtme date, crusr number, lmod date, lmodusr number, " _
                   & "primary key(usrgrpid, usrid))")

        DB.Execute("create table InUsrTree(usrid number, treeid number, issuperadmin number, " _
                   & "crtme date, crusr number, lmod date, lmodusr number, " _
                   & "primary key(usrid, treeid))")

        DB.Execute("create table Usr(usrnme varchar(60), usrid number, usrtype number, cmpid number, " _
                   & "male varchar(10), nme varchar(80), prenme varchar(80), " _
                   & "phone varchar(60), fax varchar(60), email varchar(150), sndflag number, " _
                   & "crtme number, cashid number, locked number, firstlogintme number, inavtype number, " _
                   & "inavvalid date, inavstat number, stdlang varchar(2), infoflag number, " _
                   & "nascusrid varchar(50), " _
                   & "primary key (usrid))")

        DB.Execute("create table InPatInfo(docId number, memId number, famId number, " _
                   & "cc varchar(2), docno varchar(20), kd varchar(2), " _
                   & "primary key(docId, memId, famId))")

        ' History rows for document field values; the table has no primary key, so one field of
        ' one document can hold many rows.
        DB.Execute("CREATE TABLE IF NOT EXISTS InDocFieldDataHstr (FldId NUMBER, DocId NUMBER, Val TEXT, LModTime DATE, LModUser NUMBER)")

        ' Server key pair: Cryption decrypts requests with pvtKey, clients encrypt with pubKey. A
        ' pair is made only when none is stored.
        DB.Execute("create table Keys(pvtKey clob, pubKey clob)")

        ' Reading Keys right after creating it decides whether a pair must be generated.
        Dim rs As Database.RecordSet = Glob.GetRecordSet(DB, "select pvtKey, pubKey from Keys")
        ' A failed query skips generation, and so does any stored row, so an existing pair is
        ' never replaced here.
        If rs.LastQuerySuccessful AndAlso Not rs.HasRows Then
            Dim pubKey As String = "", pvtKey As String = ""
            Dim crypt As New Cryption
            crypt.CrteKeyPair(pubKey, pvtKey)
            ' An empty private key stores nothing, so a later InitTables tries again.
            If pvtKey.Length > 0 Then
                rs.AddNew()
                rs.ValStr("pvtKey") = pvtKey
                rs.ValStr("pubKey") = pubKey
                ' Update writes the single new row to Keys.
                rs.Update()
            End If
        End If
        ' Runs on every path, including when the query failed.
        rs.Close()

    End Sub
End Class
