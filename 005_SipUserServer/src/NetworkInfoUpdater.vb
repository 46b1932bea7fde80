Imports SipServerComm
Imports IxsaLix.Types
Imports IxsaLix.Data.Database
Imports IxsaLix.Diagnostics


''' <summary>
''' Keeps a local SQLite network-info database in step with the server and fetches patent family
''' data from it. Every server request goes through GetXMLData, which sends an XML document built on
''' CreateNetworkXml: one info row with an action code (1, 2 or 3) and the user's tree id, name and
''' password, sometimes followed by a table of ids. Update first empties the cached patent info,
''' then sends action 1; on success XmlToDb clears the tables named in the reply, writes the reply
''' into them and stamps the Init table. MustUpdate reads that stamp to decide whether a refresh is
''' due.
''' </summary>
Public Class NetworkInfoUpdater

    ''' <summary>
    ''' Find out if the last network update is some time back
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MustUpdate(ByVal inDbPath As String) As Boolean

        ' Pooled connections are turned off, so this check opens its own connection to the file.
        Dim netDb As New Connector

        ' DateTime(0) converts to an OA date of 0, so either value left unset sends the check to
        ' the Return True branch below.
        Dim lastDbUpdate As DateTime = New DateTime(0)
        Dim actDbDate As DateTime = New DateTime(0)

        Dim rSet As RecordSet = Nothing

        netDb.UseOpenedConnections = False
        Glob.Log("check must update 1")

        If netDb.Connect(inDbPath) Then

            Glob.Log("check must update 2")
            ' The Init table stores named settings in typed value columns; SetLastUpdate depends
            ' on it existing.
            If Not netDb.TableExists("Init") Then
                Glob.Log("check must update 2.1")
                netDb.Execute("create table Init ([nme] TEXT,[typ] NUMBER,[valN] NUMBER,[valT] TEXT,[valM] TEXT,[valB] Number, [valD] Date, primary key ([nme]))")
            End If

            Glob.Log("check must update 3")
            ' The current time comes from the database clock, the same clock SetLastUpdate uses to
            ' write the stamp, so both sides of the difference are comparable.
            rSet = netDb.GetRecordSet("SELECT datetime() actDate") ' sqlite doesn't provide getdate(), we have to use datetime()
            Glob.Log("check must update 4")
            If rSet.ReadNext Then
                actDbDate = rSet.ValDate("actDate")
            End If
            Glob.Log("check must update 5")
            rSet = netDb.GetRecordSet("Select valD from Init where nme = 'LastDatabaseUpdate'")
            Glob.Log("check must update 6")
            If rSet.ReadNext Then lastDbUpdate = rSet.ValDate("valD")
            Glob.Log("check must update7")
            netDb.Close()
        End If

        ' A failed connect or a missing stamp forces an update. Example: stamp 08:00, database now
        ' 19:00, giving 660 minutes, which is more than 600, so the result is True; at 17:00 it
        ' would be 540 and False.
        If actDbDate.ToOADate > 0 And lastDbUpdate.ToOADate > 0 Then
            Return (actDbDate - lastDbUpdate).TotalMinutes > 600
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Deleting before inserting keeps at most one LastDatabaseUpdate row, because nme is the
    ''' primary key.
    ''' </summary>
    Private Shared Sub SetLastUpdate(ByVal inDbPath As String)

        Dim db As New Connector

        db.UseOpenedConnections = False
        If db.Connect(inDbPath) Then
            db.Execute("delete from Init where nme = 'LastDatabaseUpdate'")
            db.Execute("insert into Init (nme, valD) select 'LastDatabaseUpdate', datetime()")
            db.Close()
        End If

    End Sub

    ''' <summary>
    ''' Create an updaterequest and send it to the server, where the updating process will start
    ''' </summary>
    ''' <param name="inDbPath"></param>
    ''' <remarks></remarks>
    Public Shared Sub Update(ByVal inDbPath As String, ByVal userInfo As User)

        Dim resultXml As String = ""

        ' The log markers trace how far an update got.
        Glob.Log("Network info update 1")
        ' patent info needs to be updated regardless whether network info is available or not
        PatentInfo.StartUpdate(inDbPath, userInfo)

        Glob.Log("Network info update 2")

        ' Action 1 asks for the full network info; if the request fails nothing is written and no
        ' stamp is set, so MustUpdate keeps returning True.
        If GetXMLData(CreateNetworkXml(1, userInfo), resultXml) Then
            Glob.Log("Got network info, length: " & resultXml.Length.ToString)

            ' now write info to database
            XmlToDb(resultXml, inDbPath)

        End If

        Glob.Log("Network info update 3")


    End Sub

    ''' <summary>
    ''' SetLastUpdate is reached only when no exception was thrown, so a failed connect or write
    ''' that carries an exception leaves the old stamp in place.
    ''' </summary>
    Private Shared Sub XmlToDb(ByVal xml As String, ByVal inDbPath As String)

        Try
            Dim db As New Connector
            Dim ex As Exception = Nothing

            ' never take open connections for a local sqlite-database (again the problem that not everybody sees changes!!!)
            db.UseOpenedConnections = False

            If db.Connect(inDbPath, ex) Then
                ' Existing rows are removed first so that the reply replaces the table contents
                ' instead of adding to them.
                ClearTables(xml, db)
                If Not db.WriteXmlToDb(xml, ex) Then
                    If ex IsNot Nothing Then Throw ex
                End If
                db.Close()
            Else
                If ex IsNot Nothing Then Throw ex
            End If

            Glob.Log("Write network info to database OK: " & inDbPath)
            SetLastUpdate(inDbPath)

        Catch ex As Exception
            ' Errors are reported and logged but not passed on, so Update returns normally even
            ' when the write failed.
            ErrorReporting.ReportError(ex)

            Glob.Log("Cannot write network info to database, path: " & inDbPath & Environment.NewLine & ex.Message)

        End Try

    End Sub

    Private Shared Sub ClearTables(ByVal xml As String, ByRef db As Connector)

        Try
            Dim myDoc As New Xml.XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
            ' reply.
            myDoc.XmlResolver = Nothing
            myDoc.LoadXml(xml)

            ' Each child of the root node names a table; all its rows are deleted, so a reply
            ' holding only some tables leaves the other tables untouched.
            For Each xmlChild As Xml.XmlNode In myDoc.FirstChild.ChildNodes
                db.Execute("delete from " & xmlChild.Name)
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)

            Glob.Log("Clear tables failed: " & ex.Message)
            ' Rethrowing makes XmlToDb skip WriteXmlToDb and the stamp when clearing fails.
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Action 3 request; an empty string signals failure, and PatentInfo then finds the XML invalid
    ''' and adds nothing.
    ''' </summary>
    Public Shared Function GetFamily(ByVal famIds As Int64(), ByVal userInfo As User) As String

        Dim resultXml As String = ""

        If GetXMLData(CreateFamilyXml(famIds, userInfo), resultXml) Then
            Glob.Log("Got fam info, length: " & resultXml.Length.ToString)
            Return resultXml
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Action 2 request for whole families, keyed by document ids when isDocId is True and by
    ''' member ids otherwise; returns an empty string on failure.
    ''' </summary>
    Public Shared Function GetWholeFam(ByVal ids As Int64(), ByVal isDocId As Boolean, ByVal userInfo As User) As String

        Dim resultXml As String = ""

        If GetXMLData(CreateWholeFamXML(ids, isDocId, userInfo), resultXml) Then
            Glob.Log("Got fam info, length: " & resultXml.Length.ToString)
            Return resultXml
        Else
            Return ""
        End If

    End Function

    Private Shared Function GetXMLData(ByVal inXml As String, ByRef outXml As String) As Boolean

        Dim t As SipServerComm.ServerObject.Type = SipServerComm.ServerObject.Type.SipServerObject

        ' On failure outXml is added to the log message and returned to the caller unchanged.
        If SimpleInterface.ExecuteProcess(t, inXml, outXml) Then
            Return True
        Else
            Dim msg As String = "Server request failed." & Environment.NewLine & outXml
            Glob.Log(msg)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a one-row info table; later builders start from this XML and append their own id
    ''' table to it.
    ''' </summary>
    Private Shared Function CreateNetworkXml(ByVal action As Int64, ByVal userInfo As User) As String

        Dim xmlManager As New IxsaLix.Data.XML.Manager()

        xmlManager.AddTable("info")
        xmlManager.AddField("action")
        xmlManager.AddField("docid")
        xmlManager.AddField("treeid")
        xmlManager.AddField("usrnme")
        xmlManager.AddField("pw")

        xmlManager.AddNew()
        xmlManager.ValNum("action") = action
        xmlManager.ValNum("treeid") = userInfo.TreeId
        xmlManager.ValStr("usrnme") = DirectCast(userInfo, KeyNameType).Name
        xmlManager.ValStr("pw") = userInfo.PW

        Return xmlManager.Source

    End Function

    ''' <summary>
    ''' Example: ids {5, 7} with isDocId True appends a doclst table with rows docid 5 and docid 7.
    ''' Repeated ids are sent as they are.
    ''' </summary>
    Private Shared Function CreateWholeFamXML(ByVal ids As Int64(), ByVal isDocId As Boolean, ByVal userInfo As User) As String

        Dim xmlManager As New IxsaLix.Data.XML.Manager(CreateNetworkXml(2, userInfo))
        Dim tableName As String = CStr(IIf(isDocId, "doclst", "memlst"))
        Dim fieldName As String = CStr(IIf(isDocId, "docid", "memid"))

        xmlManager.AddTable(tableName)
        xmlManager.AddField(fieldName)

        For Each id As Int64 In ids
            xmlManager.AddNew()
            xmlManager.ValNum(fieldName) = id
        Next

        Return xmlManager.Source

    End Function

    ''' <summary>
    ''' Appends a famlst table with one famid row per entry in famIds, after an info row carrying
    ''' action 3.
    ''' </summary>
    Private Shared Function CreateFamilyXml(ByVal famIds As Int64(), ByVal userInfo As User) As String

        Dim xmlManager As New IxsaLix.Data.XML.Manager(CreateNetworkXml(3, userInfo))

        xmlManager.AddTable("famlst")
        xmlManager.AddField("famid")

        For Each i As Int64 In famIds
            xmlManager.AddNew()
            xmlManager.ValNum("famid") = i
        Next

        Return xmlManager.Source

    End Function

End Class
