Imports System.Threading
Imports IxsaLix
Imports SipServerComm

''' <summary>
''' this class contains functions to communicate with the server
''' </summary>
Public Class ServerCommunicator

    ''' <summary>
    ''' Raised with the process number, the request and result XML and the success flag of a server
    ''' call.
    ''' </summary>
    Public Event ProcessExecuted(ByVal procNo As Long, ByVal requestXml As String, ByVal resultXml As String, ByVal success As Boolean)

    Private svrExt As ExtendedInterface
    Private readList As ServerMemStat
    Private cmtList As ServerFamCmtList
    Private optLst As ServerOptions

    Private mtx As Mutex

    ' is used to indicate that all public segments should be returned
    Private Const PUBLIC_SEGMENTS_GET_ALL As Long = -999

    ''' <summary>
    ''' Every helper is bound to Glob.User.Id at construction, so the user must be set before this
    ''' object is created. A later user change is not picked up.
    ''' </summary>
    Public Sub New()
        svrExt = New ExtendedInterface(Glob.User.Id)
        readList = New ServerMemStat(Glob.User.Id)
        cmtList = New ServerFamCmtList(Glob.User.Id)
        optLst = New ServerOptions(Glob.User.Id)
        mtx = New Mutex
    End Sub

    ''' <summary>
    ''' Executes a server process.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByRef outResult As String) As Boolean
        ' A plain call goes through ExecuteProcess, not the forced ExecuteProcessF.
        Return ExecuteProcess(procNo, inXML, False, outResult)
    End Function

    ''' <summary>
    ''' Executes a server process.
    ''' </summary>
    Public Function ExecuteProcess(ByVal procNo As ServerObject.Type, ByVal inXML As String, ByVal forceServerCall As Boolean, ByRef outResult As String) As Boolean

        ' The read list, comment list and options are uploaded before every process, in this
        ' order, so each server call runs after them.
        readList.Upload()
        cmtList.Upload()
        optLst.Upload()

        ' forceServerCall only picks between ExecuteProcessF and ExecuteProcess. The uploads above
        ' happen either way.
        If forceServerCall = True Then
            Dim retId As Long
            Return SipServerComm.SimpleInterface.ExecuteProcessF(procNo, inXML, outResult, retId)
        Else
            Return SipServerComm.SimpleInterface.ExecuteProcess(procNo, inXML, outResult)
        End If


    End Function

    ''' <summary>
    ''' executes an advanced search on the server
    ''' </summary>
    Public Function ExecuteSearch(ByVal inXML As String, ByRef outResult As String, Optional ByVal isSubSearch As Boolean = False) As Boolean
        ' Process 0 is the advanced search. The request gets the info, select and par tables
        ' appended.
        Return ExecuteProcess(ServerObject.Type.SBODbSearch, AddInfoValues(inXML, isSubSearch), outResult)
    End Function

    ''' <summary>
    ''' Executes a Patent Number Search.
    ''' </summary>
    Public Function ExecutePatNoSearch(ByVal inXML As String, ByRef outResult As String) As Boolean
        Return ExecutePatNoSearch(inXML, 0, outResult)
    End Function

    ''' <summary>
    ''' Executes a Patent Number search with the specified search options.
    ''' </summary>
    Public Function ExecutePatNoSearch(ByVal inXML As String, ByVal searchOptions As Integer, ByRef outResult As String) As Boolean

        ' Determine the correct search process/functionality to use.
        Dim p As ServerObject.Type = Nothing

        ' Only 0 selects the plain number search. Any other value, negative included, selects the
        ' comma search.
        If searchOptions = 0 Then
            p = ServerObject.Type.PATENT_NUMBER_SEARCH
        Else
            p = ServerObject.Type.PATENT_NUMBER_COMMA_SEARCH
        End If

        ' Patent number searches always force the server call.
        Return ExecuteProcess(p, AddInfoValues(inXML, False), True, outResult)
    End Function

    ''' <summary>
    ''' Used when needing to extract some content from the server, such as the language files.
    ''' </summary>
    Public Function GetServerResult(ByVal procNo As Long, ByVal inXML As String, ByRef outResult As String) As Boolean
        ' This goes straight to SimpleInterface, so the read list, comments and options are not
        ' uploaded first.
        Dim b As Boolean = SipServerComm.SimpleInterface.ExecuteProcess(procNo, inXML, outResult)
        ' Callers get "" instead of Nothing. The success flag is returned unchanged.
        If outResult Is Nothing Then
            outResult = ""
        End If
        Return b
    End Function

    ''' <summary>
    ''' returns a list of all public segments that are available for this user
    ''' </summary>
    ''' <returns>returns the list or an empty string if an error occurred</returns>
    Public Function GetPublicSegmentList() As String
        Dim res As String = ""
        ' On failure any partial server output is dropped, so "" means error or empty list.
        If ExecuteProcess(ServerObject.Type.GET_PUBSEGMENT, AddInfoValues(""), res) = False Then
            res = ""
        End If
        Return res
    End Function

    ''' <summary>
    ''' Sets the member ids of a public segment
    ''' </summary>
    Public Function SetMemIdToPublicSegment(ByVal sgtId As Long, ByVal mIds As Long()) As Boolean
        ' Builds one row per member: (sgtId, member id). Example: sgtId 7, mIds {3, 9} gives
        ' {{7,3},{7,9}}. An empty mIds gives zero rows, so no member rows are sent.
        Dim ids(mIds.Length - 1, 1) As Long
        For i As Long = 0 To mIds.Length - 1
            ids(i, 0) = sgtId
            ids(i, 1) = mIds(i)
        Next
        Return SetMemIdToPublicSegment(ids)
    End Function

    ''' <summary>
    ''' Creates a XML string from the array.
    ''' ids.GetLength(1) must be 2.
    ''' </summary>
    ''' <param name="ids">A 2D array containing public segment ids and member ids.</param>
    ''' <returns>True/false.</returns>
    Public Function SetMemIdToPublicSegment(ByVal ids(,) As Long) As Boolean

        Dim x As New IxsaLix.Data.XML.Manager
        Dim b As String = ""
        x.AddTable("famsgt")
        x.AddField("s")
        x.AddField("m")
        ' ids.Length / 2 is the row count only when the second dimension is 2. Example: 3 rows
        ' give Length 6, so the loop runs 0 To 2.
        For i As Long = 0 To CLng((ids.Length / 2) - 1)
            x.AddNew()
            x.ValNum("s") = ids(i, 0)
            x.ValNum("m") = ids(i, 1)
        Next
        Return ExecuteProcess(ServerObject.Type.SET_MEMID_TO_PUBSEGMENT, AddInfoValues(x.Source), b)
    End Function

    ''' <summary>
    ''' downloads all results in a CSV file
    ''' </summary>
    ''' <param name="svrTabId">id of the server table</param>
    ''' <param name="strSep">separator string</param>
    Public Function DownloadCSV(ByVal svrTabId As Long, Optional ByVal strSep As String = ",") As String
        ' complRes = True asks for the complete server table. This request is sent without the
        ' info values that AddInfoValues would add.
        Dim x As New IxsaLix.Data.XML.Manager
        Dim strRes As String
        Dim isOK As Boolean
        strRes = ""
        x.AddTable("info")
        x.AddField("usrId")
        x.AddField("complRes")
        x.AddField("svrTabId")
        x.AddField("separator")
        x.AddNew()
        x.ValBool("complRes") = True
        x.ValNum("usrId") = Glob.User.Id
        x.ValNum("svrTabId") = svrTabId
        x.ValStr("separator") = strSep

        isOK = ExecuteProcess(ServerObject.Type.RESULT_AS_CSV, x.Source, strRes)

        If isOK = False Then
            strRes = ""
        End If

        Return strRes

    End Function

    ''' <summary>
    ''' downloads all given results in a CSV file
    ''' </summary>
    ''' <param name="mIds">array containing the member ids</param>
    ''' <param name="strSep">separator string</param>
    Public Function DownloadCSV(ByVal mIds() As Long, Optional ByVal strSep As String = ",") As String
        ' complRes = False makes the server use the memlist rows instead of a server table. No
        ' usrId is sent here.
        Dim x As New IxsaLix.Data.XML.Manager
        Dim strRes As String
        Dim isOK As Boolean
        strRes = ""
        x.AddTable("info")
        x.AddField("complRes")
        x.AddField("separator")
        x.AddNew()
        x.ValBool("complRes") = False
        x.ValStr("separator") = strSep

        x.AddTable("memlist")
        x.AddField("mid")

        For Each id As Long In mIds
            x.AddNew()
            x.ValNum("mid") = id
        Next

        isOK = ExecuteProcess(ServerObject.Type.RESULT_AS_CSV, x.Source, strRes)

        If isOK = False Then
            strRes = ""
        End If

        Return strRes

    End Function

    ''' <summary>
    ''' compares two results sets
    ''' </summary>
    ''' <returns>returns the list or an empty string if an error occurred</returns>
    Public Function CompareResultSet(ByVal id1 As String, ByVal id2 As String, ByVal op As String) As String
        Dim x As New IxsaLix.Data.XML.Manager
        Dim strRes As String
        Dim isOK As Boolean
        strRes = ""
        x.AddTable("info")
        x.AddField("svrtab1")
        x.AddField("svrtab2")
        x.AddField("compare")
        x.AddNew()
        x.Value("svrtab1") = id1
        x.Value("svrtab2") = id2
        ' The operator goes between the two set names unchecked. Example: op "-" gives "A-B".
        x.Value("compare") = "A" & op & "B"

        isOK = ExecuteProcess(ServerObject.Type.COMPARE_RESULT_SETS, x.Source, strRes)
        If isOK = False Then
            strRes = ""
        End If
        Return strRes
    End Function

    ''' <summary>
    ''' returns the number of the boolean value (1 = true, 0 = false)
    ''' </summary>
    Private Function BoolToNum(ByVal inVal As Boolean) As Integer
        If inVal = True Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' returns a string containing all details to all public segments that are available for this user
    ''' </summary>
    ''' <returns>returns the string or an empty string if an error occurred</returns>
    Public Function GetPublicSegmentDetails() As String
        Return GetPublicSegmentPatents(PUBLIC_SEGMENTS_GET_ALL)
    End Function

    ''' <summary>
    ''' returns the details of a public segment
    ''' </summary>
    ''' <param name="sgtId">id of the public segment</param>
    ''' <returns>returns the xml string containing the details</returns>
    Public Function GetPublicSegmentPatents(ByVal sgtId As Long) As String

        ' This bypasses ExecuteProcess, so the same three uploads are done here before the segment
        ' XML is fetched.
        optLst.Upload()
        readList.Upload()
        cmtList.Upload()

        Return svrExt.SipServerSegmentPatXML(sgtId)
    End Function

    Public ReadOnly Property ExtendedItf() As SipServerComm.ExtendedInterface
        Get
            Return svrExt
        End Get
    End Property

    Public ReadOnly Property Options() As ServerOptions
        Get
            Return optLst
        End Get
    End Property

    ''' <summary>
    ''' Uploads the mIds to a temporary table.
    ''' </summary>
    Public Function UploadMember(memLst As System.Collections.ArrayList, ByRef outResult As String) As Boolean
        ' Each ArrayList element is converted to Integer in the loop, so an element that cannot
        ' become an Integer throws. An empty list sends a memlist table with no rows.
        Dim x As New IxsaLix.Data.XML.Manager
        x.AddTable("memlist")
        x.AddField("mid")

        For Each mid As Integer In memLst

            x.AddNew()
            x.ValNum("mid") = mid
        Next

        Return ExecuteProcess(ServerObject.Type.UPLOAD_MEM_BY_LIST, AddInfoValues(x.Source), outResult)
    End Function

    ''' <summary>
    ''' Returns the corresponding member ids from a server table.
    ''' </summary>
    Public Function GetResultSetMemIds(ByVal svrTabId As Long) As String

        ' Sent as is, without AddInfoValues. The user id travels in the par table instead.
        Dim x As New IxsaLix.Data.XML.Manager
        Dim strRes As String
        Dim isOK As Boolean
        strRes = ""
        x.AddTable("par")
        x.AddField("svrtabid")
        x.AddField("usrid")
        x.AddNew()
        x.ValNum("svrtabid") = svrTabId
        x.ValNum("usrid") = Glob.User.Id


        isOK = ExecuteProcess(ServerObject.Type.GET_MEM_BY_RESULT_SET, x.Source, strRes)
        If isOK = False Then
            strRes = ""
        End If
        Return strRes

    End Function

    ''' <summary>
    ''' clears all duplicates in the word list
    ''' </summary>
    ''' <param name="inWords">word list</param>
    ''' <returns>filtered words</returns>
    Private Function ClearWordList(ByVal inWords As String) As String
        ' Splits on commas and drops duplicates, compared after removing "*" and trimming. The
        ' first spelling is kept with its asterisks. Example: "abc*, abc, def" gives "abc*,def".
        ' Comparison is case-sensitive. Blank input returns "", and Nothing throws at Trim.
        Dim outRes As String = ""
        Dim words() As String = {}
        Dim valList As New List(Of String)
        Dim builder As New System.Text.StringBuilder
        Dim clearStr As String
        If inWords.Trim().Length > 0 Then
            words = inWords.Split(","c)
            If Not (words Is Nothing) Then
                For Each word As String In words
                    If word.Trim().Length > 0 Then
                        clearStr = word.Replace("*", "").Trim()
                        If Not (valList.Contains(clearStr)) Then
                            valList.Add(clearStr)
                            builder.Append(word.Trim & ",")
                        End If
                    End If
                Next
                outRes = builder.ToString().Trim().Trim(","c)
            End If
        End If
        Return outRes
    End Function

    ''' <summary>
    ''' Adds info values to the xml (legislative status, language).
    ''' </summary>
    Private Function AddInfoValues(ByVal inStr As String, Optional ByVal isSubSearch As Boolean = False) As String

        ' Input that is not valid XML, including "", is replaced by an empty document. In that
        ' case only the tables added below are sent.
        Dim x As New IxsaLix.Data.XML.Manager
        x.Source = inStr
        If x.IsValid = False Then
            x = New IxsaLix.Data.XML.Manager
        End If
        x.AddTable("info")
        x.AddField("nsts")
        x.AddField("usrid")
        x.AddField("pw")
        x.AddField("lic")
        x.AddField("content")
        x.AddField("extrst")
        x.AddField("image")
        x.AddField("abst")
        x.AddField("rtf")
        x.AddField("staticresult")
        x.AddField("language")
        x.AddField("isSubSearch")
        x.AddNew()
        ' The user id, password and license travel in every request built here.
        x.ValNum("usrid") = Glob.User.Id
        x.ValStr("pw") = Glob.User.PW
        x.ValNum("lic") = Glob.User.License
        x.ValBool("nsts") = False
        x.ValBool("extrst") = True
        x.ValBool("content") = True
        x.ValBool("image") = False
        x.ValBool("abst") = False
        x.ValBool("rtf") = False
        x.ValBool("staticresult") = True
        x.ValBool("issubsearch") = isSubSearch

        ' The fixed set of member columns the server is asked to return.
        x.AddTable("select")
        x.AddField("val")

        x.AddNew()
        x.Value("val") = "famid"
        x.AddNew()
        x.Value("val") = "memid"
        x.AddNew()
        x.Value("val") = "cc"
        x.AddNew()
        x.Value("val") = "docno"
        x.AddNew()
        x.Value("val") = "mufiled"
        x.AddNew()
        x.Value("val") = "muvsn"
        x.AddNew()
        x.Value("val") = "mutitle"
        x.AddNew()
        x.Value("val") = "muass"
        x.AddNew()
        x.Value("val") = "muinv"

        ' A par table with one row and no value set.
        x.AddTable("par")
        x.AddField("cnt")
        x.AddNew()
        Return x.Source

    End Function

    ''' <summary>
    ''' Creates and runs a thread
    ''' </summary>
    ''' <param name="inThread">thread object to create</param>
    ''' <param name="methodToRun">delegate which runs in the thread</param>
    Private Sub SetThread(ByRef inThread As Thread, ByVal methodToRun As ParameterizedThreadStart)
        ' A previous thread that is still alive is aborted before its reference is replaced.
        If Not (inThread Is Nothing) Then
            If inThread.IsAlive = True Then
                inThread.Abort()
            End If
            inThread = Nothing
        End If
        inThread = New Thread(methodToRun)
    End Sub

    ''' <summary>
    ''' downloads Bib-Data
    ''' </summary>
    ''' <param name="srchStr">xml string</param>
    ''' <param name="resStr">returns the result string</param>
    ''' <param name="statMsg">status text ID</param>
    ''' <param name="isUpTodate">is set to true if nothing must be updated</param>
    Public Function DownloadBib(ByVal srchStr As String, ByRef resStr As String, ByVal statMsg As String, ByRef isUpTodate As Boolean) As Boolean

        ' An empty status text is replaced by localized text 1124.
        If Len(statMsg) = 0 Then statMsg = LngSelect.LocalisationDb.GetLng(1124)
        DownloadBib = Glob.Server.ExecuteProcess(ServerObject.Type.RETR_DOWN_ALL1, srchStr, resStr)

        Dim errNo As Long
        ' isUpTodate is written on every path, so callers never see a stale value.
        If DownloadBib = False Then
            If errNo = -5117 Then
                isUpTodate = True
            Else
                isUpTodate = False
            End If
        Else
            isUpTodate = False
        End If

    End Function

    ''' <summary>
    ''' Initiates a document ordering.
    ''' </summary>
    Public Function OrderFamPre(ByVal srchStr As String, ByRef resStr As String) As Boolean
        Return Glob.Server.ExecuteProcess(ServerObject.Type.ORDER_FAMPRE, srchStr, resStr)
    End Function

End Class
