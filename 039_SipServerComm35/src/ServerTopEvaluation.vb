' Builds XML parameter requests for the server's top-evaluation process
' (ServerObject.Type.AnlTopEv) and sends them through the SimpleInterface passed to the
' constructor. It then either hands back the raw response or parses it into family ids. The
' Get...Evaluations functions return only the success flag and leave the response in resStr, while
' GetFamYear and GetFam turn a "fams" table into FamYear or Int64 arrays. Those two arrays match
' the inputs that the two CreateUserServerXml overloads serialize, so a caller can fetch families
' first and then request per-user evaluations for them. The constructor must receive a usable
' interface, since every public function calls meSimpleItf without a check.
Imports System.Xml
Imports IxsaLix.Data
Imports IxsaLix.Types
Imports IxsaLix.Types.Analyse
Imports IxsaLix.Analyse


Public Class ServerTopEvaluation

#Region "Private Properties"
    ''' <summary>
    ''' Shared by every request and set only in the constructor.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing
#End Region


#Region "Public Functions"
    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub
    ''' <summary>
    ''' Sends the request with useYears true, the given year range and the date type, and returns
    ''' the ExecuteProcess result; resStr is filled through the interface's ByRef argument.
    ''' </summary>
    Public Function GetServerEvaluationsPerYear(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal treeId As Int64, ByVal startYear As Int16, ByVal endYear As Int16, ByRef resStr As String, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal memLst As Long()) As Boolean
        Dim reqStr As String = ""

        reqStr = CreateEvaluationXml(svrTabId, usrId, treeId, True, dteType, memLst, startYear, endYear)
        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return False Else Return True
    End Function
    Public Function GetServerEvaluations(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal treeId As Int64, ByRef resStr As String, ByVal memLst As Long()) As Boolean
        Dim reqStr As String = ""

        ' Passes Nothing as the date type and lets startYear and endYear default to 0, so the
        ' request carries useYears false and no date block.
        reqStr = CreateEvaluationXml(svrTabId, usrId, treeId, False, Nothing, memLst)
        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return False Else Return True
    End Function
    ''' <summary>
    ''' famPrio must not be Nothing, because CreateUserServerXml reads its Count; each entry is sent
    ''' as one famId/prio row.
    ''' </summary>
    Public Function GetUserServerEvaluationsPerYear(ByVal usrId As Int64, ByVal famPrio As FamYear(), ByRef resStr As String) As Boolean

        Dim reqStr As String = ""
        reqStr = CreateUserServerXml(usrId, famPrio)

        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return False Else Return True

    End Function
    Public Function GetUserServerEvaluations(ByVal usrId As Int64, ByVal fam As Int64(), ByRef resStr As String) As Boolean

        Dim reqStr As String = ""
        ' Resolves to the Int64() overload, which sends isYear false and a fam table holding ids
        ' only.
        reqStr = CreateUserServerXml(usrId, fam)

        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return False Else Return True

    End Function
    Public Function GetFamYear(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal startYear As Int16, ByVal endYear As Int16, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal memLst As Long()) As IxsaLix.Types.Analyse.FamYear()
        Dim reqStr As String = ""
        Dim resStr As String = ""

        reqStr = CreateFamYearXml(svrTabId, usrId, startYear, endYear, dteType, memLst, True)
        ' Nothing signals a failed call, while a successful call whose "fams" table has no rows
        ' yields an empty array, so callers can tell the two apart.
        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return Nothing
        Return BuildFamPrio(resStr)

    End Function
    Public Function GetFam(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal memLst As Long()) As Long()
        Dim reqStr As String = ""
        Dim resStr As String = ""

        ' Years are 0 and the date type is Nothing, so the request has useYears false and no date
        ' block.
        reqStr = CreateFamYearXml(svrTabId, usrId, 0, 0, Nothing, memLst, False)
        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopEv, reqStr, resStr) = False Then Return Nothing
        Return BuildFam(resStr)

    End Function
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Writes one "par" row, then a "selMem" table with one memId row per entry, then the optional
    ''' date block. memCnt always equals the number of selMem rows, or 0 when memLst is Nothing.
    ''' Unlike CreateFamYearXml, getMemIds is fixed to False here.
    ''' </summary>
    Private Function CreateEvaluationXml(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal treeId As Int64, ByVal evalPerYear As Boolean, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal memLst As Long(), Optional ByVal startYear As Int16 = 0, Optional ByVal endYear As Int16 = 0) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("par")
        xmlMan.AddField("usrid")
        xmlMan.AddField("svrtabid")
        xmlMan.AddField("treeId")
        xmlMan.AddField("useYears")
        xmlMan.AddField("startYear")
        xmlMan.AddField("endYear")
        xmlMan.AddField("useSelMem")
        xmlMan.AddField("memCnt")
        xmlMan.AddField("getMemIds")

        xmlMan.AddNew()

        xmlMan.ValNum("usrid") = usrId
        xmlMan.ValNum("svrtabid") = svrTabId
        xmlMan.ValNum("treeId") = treeId
        xmlMan.ValBool("useYears") = evalPerYear
        xmlMan.ValNum("startYear") = startYear
        xmlMan.ValNum("endYear") = endYear
        xmlMan.ValBool("getMemIds") = False

        ' Nothing means no member filter: useSelMem is false and no selMem table is written. An
        ' empty array still sets useSelMem true, with memCnt 0.
        If memLst Is Nothing Then
            xmlMan.ValBool("useSelMem") = False
            xmlMan.ValNum("memCnt") = 0
        Else
            xmlMan.ValBool("useSelMem") = True
            xmlMan.ValNum("memCnt") = memLst.Count
        End If


        ' For memLst {11, 12, 13} this adds three selMem rows, matching the memCnt of 3 set above.
        If memLst IsNot Nothing Then
            xmlMan.AddTable("selMem")
            xmlMan.AddField("memId")

            For i As Integer = 0 To memLst.Count - 1
                xmlMan.AddNew()
                xmlMan.ValNum("memId") = memLst(i)
            Next
        End If

        ' Comparing with Nothing tests for the default value of AnalyseDate, so the date block is
        ' added only for a non-default date type; AnalyseTools.SetXMLDate writes it into the same
        ' manager.
        If dteType <> Nothing Then
            AnalyseTools.SetXMLDate(xmlMan, dteType)
        End If

        Return xmlMan.Source
    End Function
    ''' <summary>
    ''' Same layout as CreateEvaluationXml but without treeId, with getMemIds fixed to True and
    ''' useYears taken from isYear; GetFamYear and GetFam both build their requests here.
    ''' </summary>
    Private Function CreateFamYearXml(ByVal svrTabId As Int64, ByVal usrId As Int64, ByVal startYear As Int16, ByVal endYear As Int16, ByVal dteType As IxsaLix.Types.Analyse.AnalyseDate, ByVal memLst As Long(), ByVal isYear As Boolean) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("par")
        xmlMan.AddField("usrid")
        xmlMan.AddField("svrtabid")
        xmlMan.AddField("getMemIds")
        xmlMan.AddField("startYear")
        xmlMan.AddField("endYear")
        xmlMan.AddField("useSelMem")
        xmlMan.AddField("memCnt")
        xmlMan.AddField("useYears")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = usrId
        xmlMan.ValNum("svrtabid") = svrTabId
        xmlMan.ValBool("getMemIds") = True
        xmlMan.ValNum("startYear") = startYear
        xmlMan.ValNum("endYear") = endYear
        xmlMan.ValBool("useYears") = isYear

        If memLst Is Nothing Then
            xmlMan.ValBool("useSelMem") = False
            xmlMan.ValNum("memCnt") = 0
        Else
            xmlMan.ValBool("useSelMem") = True
            xmlMan.ValNum("memCnt") = memLst.Count
        End If

        If memLst IsNot Nothing Then
            xmlMan.AddTable("selMem")
            xmlMan.AddField("memId")

            For i As Integer = 0 To memLst.Count - 1
                xmlMan.AddNew()
                xmlMan.ValNum("memId") = memLst(i)
            Next
        End If

        If dteType <> Nothing Then
            AnalyseTools.SetXMLDate(xmlMan, dteType)
        End If

        Return xmlMan.Source
    End Function
    ''' <summary>
    ''' Year variant: sends isYear true and a famPrio table of famId/prio pairs, one row per FamYear
    ''' in the given order.
    ''' </summary>
    Private Function CreateUserServerXml(ByVal usrId As Int64, ByVal famPrio As FamYear()) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("par")
        xmlMan.AddField("usrid")
        xmlMan.AddField("isYear")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = usrId
        xmlMan.ValBool("isYear") = True

        xmlMan.AddTable("famPrio")
        xmlMan.AddField("famId")
        xmlMan.AddField("prio")

        For i As Integer = 0 To (famPrio.Count - 1)
            xmlMan.AddNew()
            xmlMan.ValNum("famId") = famPrio(i).FamId
            xmlMan.ValNum("prio") = famPrio(i).PrioYear
        Next

        Return xmlMan.Source
    End Function

    ''' <summary>
    ''' Variant without priorities: sends isYear false and a fam table holding only the ids; an
    ''' empty array sends the table with no rows.
    ''' </summary>
    Private Function CreateUserServerXml(ByVal usrId As Int64, ByVal fam As Int64()) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("par")
        xmlMan.AddField("usrid")
        xmlMan.AddField("isYear")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = usrId
        xmlMan.ValBool("isYear") = False

        xmlMan.AddTable("fam")
        xmlMan.AddField("famId")

        For i As Integer = 0 To (fam.Count - 1)
            xmlMan.AddNew()
            xmlMan.ValNum("famId") = fam(i)
        Next

        Return xmlMan.Source
    End Function

    ''' <summary>
    ''' Walks the response's "fams" table until EOF, copying famid and prio into one FamYear per
    ''' row, in the order the server sent them.
    ''' </summary>
    Private Function BuildFamPrio(ByVal resStr As String) As FamYear()
        Dim xmlMan As New IxsaLix.Data.XML.Manager(resStr)
        Dim lst As New List(Of FamYear)

        xmlMan.SetTable("fams")
        While Not xmlMan.EOF
            Dim fy As New FamYear

            fy.FamId = xmlMan.ValNum("famid")
            fy.PrioYear = xmlMan.ValNum("prio")

            lst.Add(fy)

            xmlMan.MoveNext()
        End While

        Return lst.ToArray
    End Function

    ''' <summary>
    ''' Same walk as BuildFamPrio but keeps only famid, giving a plain id array that
    ''' CreateUserServerXml(Int64()) can send back.
    ''' </summary>
    Private Function BuildFam(ByVal resStr As String) As Int64()
        Dim xmlMan As New IxsaLix.Data.XML.Manager(resStr)
        Dim lst As New List(Of Long)

        xmlMan.SetTable("fams")
        While Not xmlMan.EOF
            lst.Add(xmlMan.ValNum("famid"))
            xmlMan.MoveNext()
        End While

        Return lst.ToArray
    End Function

#End Region
End Class
