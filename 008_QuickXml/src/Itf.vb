' Loads XML, given either as a file path or as XML text, into a database by running an MSXML SAX
' reader whose content handler is given the database path and options. Init prepares the target
' database and sets the module-level password. Each load method sets pfx, isOra or both of the
' shared globals, checks the root element with isOldXml, opens the database on the handler,
' parses, and closes it. SetSource adds retries and a rebuild of table ipc on a connection held in
' the field db, which SetTable later reads from.
Imports IxsaLix.Data.Database
Imports IxsaLix.Diagnostics
Public Class Itf
    ' Variables for the connection object
    Private db As New Connector
    ''' <summary>
    ''' Keeps its value between calls: Init and the load methods overwrite it, and XmlToDb and
    ''' SetSource fall back to it when no path is passed.
    ''' </summary>
    Public dbPath As String
    ' Variables for the recordset object
    Private rs As RecordSet = Nothing

    Public Sub Init(Optional ByVal xmlDbPath As String = "")
        dbPath = INavOptions.ExtendedInterface.Default.QuickXmlDbPath
        ' Resets the table prefix so names carry none until a load method sets one.
        pfx = ""
        ' An explicit path is used as it is, with its contents kept. Otherwise the default
        ' database is replaced by a copy of the empty template from ConstPath. If deleting or
        ' copying throws, the existing file is kept and its tables are emptied instead.
        If Len(Trim(xmlDbPath)) > 0 Then
            dbPath = xmlDbPath
        Else
            Try
                System.IO.File.Delete(dbPath)
                FileCopy(INavOptions.ExtendedInterface.Default.ConstPath & "\QuickXmlEmpty.db", dbPath)
            Catch ex As Exception
                ClearTabs(dbPath)
            End Try
        End If

        ' Runs on every path through Init, so pwDbPw is set afterwards.
        SetDbPw()
    End Sub
    Public Sub ClearTabs(ByVal dbPath As String)
        ' This local connection hides the field db, which stays untouched.
        Dim db As New Connector
        db.Connect(dbPath)
        ' There is no handler, so a failing delete leaves the transaction uncommitted and the
        ' connection open, and the error reaches the caller. When called from Init's Catch, that
        ' means Init itself fails.
        db.BeginTransaction()
        db.Execute("delete from abst")
        db.Execute("delete from ass")
        db.Execute("delete from assuni")
        db.Execute("delete from bib")
        db.Execute("delete from docrel")
        db.Execute("delete from fmRelAll")
        db.Execute("delete from fmrel")
        db.Execute("delete from frel")
        db.Execute("delete from incmt")
        db.Execute("delete from inv")
        db.Execute("delete from invUni")
        db.Execute("delete from ipc")
        db.Execute("delete from ipcTerm")
        db.Execute("delete from ipchry")
        db.Execute("delete from mDsgCC")
        db.Execute("delete from mem")
        db.Execute("delete from memmiss")
        db.Execute("delete from prio")
        db.Execute("delete from prioDat")
        db.Execute("delete from prs")
        db.Execute("delete from rs")
        db.Execute("delete from rsDsgCC")
        db.Execute("delete from title")
        db.Execute("delete from updDoc")
        db.Execute("delete from updFam")
        db.CommitTransaction()
        db.Close()
    End Sub
    Public Function XmlToDb(ByRef xmlPath As String, _
               Optional ByVal statLab As Object = Nothing, _
               Optional ByVal iDbPath As String = "", _
               Optional ByVal closeDatabase As Boolean = False, _
               Optional ByVal tblPfx As String = "") As Boolean

        Dim reader As MSXML2.SAXXMLReader60
        Dim contentHandlerImpl As ContentHandlerImpl
        Dim errorHandlerImpl As ErrorHandlerImpl
        reader = New MSXML2.SAXXMLReader60
        contentHandlerImpl = New ContentHandlerImpl
        errorHandlerImpl = New ErrorHandlerImpl
        contentHandlerImpl.statLab = statLab
        reader.contentHandler = contentHandlerImpl
        reader.errorHandler = errorHandlerImpl
        pfx = tblPfx

        If Len(iDbPath) > 0 Then
            dbPath = iDbPath
        End If
        ' A leading backslash gets a dot in front, so "\data\q.db" becomes ".\data\q.db", relative
        ' to the current directory.
        If dbPath.StartsWith("\") Then
            dbPath = "." & dbPath
        End If
        ' isOldXml and OpenDb run before On Error, so their exceptions reach the caller. Only
        ' parse and close errors show the message box.
        contentHandlerImpl.isOld = isOldXml(xmlPath)
        contentHandlerImpl.OpenDb(dbPath)

        On Error GoTo ErrorExit

        ' An existing file path is parsed from the file; anything else is parsed as XML text
        ' itself. isOldXml uses the same rule.
        If System.IO.File.Exists(xmlPath) Then
            reader.parseURL(xmlPath)
        Else
            reader.parse(xmlPath)
        End If
        contentHandlerImpl.CloseDb()
        Return True
        Exit Function

ErrorExit:
        ' After the message the function ends without a Return, so it yields False.
        MsgBox("Error parsing Server String. " & vbCrLf & "Reason:" & vbCrLf & Err.Description)
    End Function

    Public Function SetSource( _
    ByRef xmlPath As String, _
               Optional ByVal statLab As Object = Nothing, _
               Optional ByVal iDbPath As String = "", _
               Optional ByVal closeDatabase As Boolean = False, _
               Optional ByVal uncriticalTabLst As Collection = Nothing, _
               Optional ByVal tblPfx As String = "", _
               Optional ByVal isOraDb As Boolean = False) As Boolean
        Dim reader As MSXML2.SAXXMLReader60
        Dim contentHandlerImpl As ContentHandlerImpl
        Dim errorHandlerImpl As ErrorHandlerImpl
        reader = New MSXML2.SAXXMLReader60
        contentHandlerImpl = New ContentHandlerImpl
        errorHandlerImpl = New ErrorHandlerImpl
        Dim intErrStep As Integer = 0
        Dim errEx As Exception = Nothing
        Log.LogDirectory = INavOptions.ExtendedInterface.Default.TempPath
        contentHandlerImpl.statLab = statLab
        contentHandlerImpl.uncriticalTabLst = uncriticalTabLst
        reader.contentHandler = contentHandlerImpl
        reader.errorHandler = errorHandlerImpl
        pfx = tblPfx
        isOra = isOraDb
        ' Up to four attempts (i = 0 to 3) reuse the same reader and handler, and a successful
        ' attempt returns True at once.
        Dim i As Integer = 0
        For i = 0 To 3
            Try

                If Len(iDbPath) > 0 Then
                    dbPath = iDbPath
                End If
                ' intErrStep records the step reached, so the log and the final message can name
                ' where an attempt failed.
                intErrStep = 1
                contentHandlerImpl.isOld = isOldXml(xmlPath)
                intErrStep = 2
                contentHandlerImpl.OpenDb(dbPath)
                If i > 0 Then
                    Log.Write("QuickXml::Try insert xml to db after error; try No.:" + i.ToString)
                End If
                If System.IO.File.Exists(xmlPath) Then
                    intErrStep = 3
                    reader.parseURL(xmlPath)
                Else
                    intErrStep = 4
                    reader.parse(xmlPath)
                End If
                If i > 0 Then
                    Log.Write("QuickXml::insert xml to db after error SUCCESSFULL; try No.:" + i.ToString)
                End If
                intErrStep = 5
                contentHandlerImpl.CloseDb()
                intErrStep = 6
                'Special treatment neede to handle double inserts:
                db.Connect(dbPath)
                db.BeginTransaction()
                If Not statLab Is Nothing Then
                    intErrStep = 7
                    ' statLab is late-bound and must expose Panels(1).text and Refresh.
                    statLab.Panels(1).text = "prepare done"
                    intErrStep = 8
                    statLab.Refresh()
                End If


                intErrStep = 9
                ' These four statements rebuild ipc so that each (icd, ici) pair keeps one row
                ' with its largest ict. For example, rows (A,1,2), (A,1,5) and (B,1,3) become
                ' (A,1,5) and (B,1,3), and the new ipc has only these three columns.
                db.Execute("drop table ipc_h1")
                intErrStep = 10
                db.Execute("create table ipc_h1 as SELECT icd, ici, Max(ict) AS [maxict] From ipc GROUP BY icd, ici")
                intErrStep = 11
                db.Execute("DROP TABLE ipc")
                intErrStep = 12
                db.Execute("CREATE TABLE ipc AS SELECT icd, ici, maxict as ict FROM ipc_h1")
                db.CommitTransaction()
                ' With closeDatabase False the connection stays open, and SetTable reads through
                ' it.
                If closeDatabase Then
                    db.Close()
                End If
                Return True
            Catch ex As Exception
                errEx = ex
                Log.Write("QuickXml::Error parsing Server String. " _
                             & vbCrLf & "Tab-Name: " & contentHandlerImpl.LastTableName _
                             & ";XML-Error:" & contentHandlerImpl.LastErrorId.ToString _
                             & ";Error-Id: " & intErrStep.ToString _
                             & ";Reason:;" & ex.Message)
                ' Waits three seconds, then rolls back the handler's work and closes both
                ' connections before the next attempt.
                System.Threading.Thread.Sleep(3000)

                If Not contentHandlerImpl Is Nothing Then
                    contentHandlerImpl.Rollback()
                    contentHandlerImpl.CloseDb()
                End If
                db.Close()
            End Try
        Next
        ' After four failed attempts, only the last exception is shown, and the function returns
        ' False.
        If Not errEx Is Nothing Then
            MsgBox("Error parsing Server String. " _
                         & vbCrLf & "Tab-Name: " & contentHandlerImpl.LastTableName _
                         & vbCrLf & "XML-Error:" & contentHandlerImpl.LastErrorId.ToString _
                         & vbCrLf & "Error-Id: " & intErrStep.ToString _
                         & vbCrLf & "Reason:" & vbCrLf & errEx.Message)
        End If
        Return False
    End Function
    Public Function SetTable(ByVal tabNme As String) As Boolean
        On Error GoTo ErrorExit
        ' Uses the field db, which only SetSource connects, and prefixes the name with the global
        ' pfx from the last load. Any error returns False.
        rs = db.GetRecordSet(pfx & tabNme)
        Return True
        Exit Function
ErrorExit:
        Return False
    End Function

    Public Function XmlTableToDb(ByVal xmlPath As String, ByVal iDbPath As String, _
                                 ByVal statLab As Object, ByVal iDbTblNme As String, _
                                 ByVal iXmlTblNme As String, _
                                 Optional ByVal isOraDb As Boolean = False) As Boolean
        Dim xrdr As MSXML2.SAXXMLReader60
        Dim contentHandlerImpl As ContentHandlerImpl
        Dim errorHandlerImpl As ErrorHandlerImpl

        xrdr = New MSXML2.SAXXMLReader60
        contentHandlerImpl = New ContentHandlerImpl
        errorHandlerImpl = New ErrorHandlerImpl
        contentHandlerImpl.statLab = statLab
        ' The handler receives both table names. Unlike the other loads, this method neither
        ' updates dbPath nor sets pfx, so a prefix from an earlier call stays in force.
        contentHandlerImpl.xmlTblNme = iXmlTblNme
        contentHandlerImpl.dbTblNme = iDbTblNme
        xrdr.contentHandler = contentHandlerImpl
        xrdr.errorHandler = errorHandlerImpl
        isOra = isOraDb
        ' As in XmlToDb, isOldXml and OpenDb run before On Error, and a parse error shows a
        ' message and returns False.
        contentHandlerImpl.isOld = isOldXml(xmlPath)
        contentHandlerImpl.OpenDb(iDbPath)

        On Error GoTo ErrorExit

        If System.IO.File.Exists(xmlPath) Then
            xrdr.parseURL(xmlPath)
        Else
            xrdr.parse(xmlPath)
        End If
        contentHandlerImpl.CloseDb()
        Return True

        Exit Function

ErrorExit:
        MsgBox("Error parsing Server String. " & vbCrLf & "Reason:" + vbCrLf + Err.Description)
    End Function
    ''' <summary>
    ''' True when the root element has no SipVersion attribute. Any load or access error returns
    ''' False. The document is parsed here once more before the SAX pass.
    ''' </summary>
    Private Function isOldXml(ByVal xmlPath As String)
        Dim xDoc As MSXML2.DOMDocument60
        Dim attr As MSXML2.IXMLDOMNode
        Dim preSetVal As String
        xDoc = New MSXML2.DOMDocument60
        On Error GoTo ErrorExit
        If System.IO.File.Exists(xmlPath) Then
            xDoc.load(xmlPath)
        Else
            xDoc.loadXML(xmlPath)
        End If
        attr = xDoc.documentElement
        If attr.attributes.getNamedItem("SipVersion") Is Nothing Then
            Return True
        Else
            Return False
        End If
        Exit Function

ErrorExit:
        Return False
    End Function

End Class
