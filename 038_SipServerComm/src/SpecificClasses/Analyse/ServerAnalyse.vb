' Requests four kinds of analysis from the server: top classes (overall or per year), top
' countries, legal-status counts and yearly counts. Each public method builds a "par" request with
' XML.Manager, sends it with SimpleInterface.ExecuteProcess under its own process type, and parses
' the reply into typed entries. An optional member id array narrows the analysis: when given, the
' request carries useSelMem True, memCnt and a selMem table with one memId row per id. A False
' from ExecuteProcess makes the public method return False. A reply that XML.Manager reports as
' invalid yields no entries.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml

Imports IxsaLix
Imports IxsaLix.Data
Imports IxsaLix.Types
Imports IxsaLix.Analyse
Imports IxsaLix.Types.Analyse

Namespace SpecificClasses.Analyse

    ''' <summary>
    ''' Both methods use the same process type, AnlTopIpcNew. They are told apart only by the action
    ''' code written into the request.
    ''' </summary>
    Public Class ServerTopClassification
        ''' <summary>
        ''' The per-year reply is parsed with XmlDocument rather than XML.Manager, so malformed XML
        ''' raises an XmlException here instead of yielding an empty result.
        ''' </summary>
        Public Function GetClassesPerYear(ByVal svrTabId As Long, ByVal usrId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Int16, ByVal startYear As Int16, ByVal endYear As Int16, ByRef clsLst As Dictionary(Of Long, ClassPerYearEty), ByVal dteType As AnalyseDate, ByVal range As Long, Optional ByVal memLst As Long() = Nothing) As Boolean
            Dim parXml As String = CreateClassesPerYearXml(svrTabId, usrId, isIpc, memBased, ipcLvl, startYear, endYear, dteType, range, memLst)
            Dim comRes As String = ""
            If Not SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.AnlTopIpcNew, parXml, comRes) Then
                Return False
            End If

            ' An existing dictionary is kept and filled further. An id already present makes
            ' Dictionary.Add throw ArgumentException.
            If clsLst Is Nothing Then clsLst = New Dictionary(Of Long, ClassPerYearEty)
            CreateClassPerYearLst(comRes, clsLst)
            Return True
        End Function
        ''' <summary>
        ''' Appends to the caller's list rather than replacing it, so repeated calls with the same
        ''' list accumulate entries.
        ''' </summary>
        Public Function GetClasses(ByVal svrTabId As Long, ByVal usrId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Int16, ByRef clsLst As List(Of ClassEty), ByVal range As Long, Optional ByVal memLst As Long() = Nothing) As Boolean
            Dim parXml As String = CreateClassesXml(svrTabId, usrId, isIpc, memBased, ipcLvl, range, memLst)
            Dim comRes As String = ""
            If Not SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.AnlTopIpcNew, parXml, comRes) Then
                Return False
            End If

            If clsLst Is Nothing Then clsLst = New List(Of ClassEty)
            CreateClassLst(comRes, clsLst)
            Return True
        End Function


#Region "create xml"
        ''' <summary>
        ''' Builds the request in a fixed order: declare the table and all its fields, add the row,
        ''' then set values. Writing a value before AddNew would have no row to go into.
        ''' </summary>
        Private Shared Function CreateClassesPerYearXml(ByVal svrTabId As Long, ByVal usrId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Int16, ByVal startYear As Int16, ByVal endYear As Int16, ByVal dteType As AnalyseDate, ByVal range As Long, ByVal memLst As Long()) As String
            Dim ix As New XML.Manager
            ix.AddTable("par")
            ix.AddField("svrtabid")
            ix.AddField("usrid")
            ix.AddField("action")
            ix.AddField("useSelMem")
            ix.AddField("memCnt")
            ix.AddField("memBased")
            ix.AddField("clsLvl")
            ix.AddField("startYear")
            ix.AddField("endYear")
            ix.AddField("range")

            ix.AddNew()
            ix.Value("svrtabid") = svrTabId
            ix.Value("usrid") = usrId

            ' Per-year requests use actions 2 and 3, and overall requests use 0 and 1. isIpc picks
            ' the lower of each pair.
            If isIpc Then
                ix.ValNum("action") = 2
            Else
                ix.ValNum("action") = 3
            End If

            ' Count on the array is the LINQ extension, equal to its Length. An empty array still
            ' sets useSelMem True with memCnt 0 and adds a selMem table without rows.
            If (memLst Is Nothing) Then
                ix.ValBool("useSelMem") = False
                ix.ValNum("memCnt") = 0
            Else
                ix.ValBool("useSelMem") = True
                ix.ValNum("memCnt") = memLst.Count
            End If

            ix.ValBool("memBased") = memBased
            ix.ValNum("clsLvl") = ipcLvl

            ix.ValNum("startYear") = startYear
            ix.ValNum("endYear") = endYear
            ix.ValNum("range") = range

            ' The selMem table is started after the par row is complete. Example: ids {7, 9} give
            ' memCnt 2 and two rows, memId 7 and memId 9.
            If (Not memLst Is Nothing) Then
                ix.AddTable("selMem")
                ix.AddField("memId")

                For i As Integer = 0 To memLst.Count - 1
                    ix.AddNew()
                    ix.ValNum("memId") = memLst(i)
                Next
            End If

            ' Applied to the finished manager, after the selMem table when one was added.
            IxsaLix.Analyse.AnalyseTools.SetXmlDate(ix, dteType)
            CreateClassesPerYearXml = ix.Source
        End Function

        ''' <summary>
        ''' Same layout as the per-year request, so the server receives the same fields either way.
        ''' </summary>
        Private Shared Function CreateClassesXml(ByVal svrTabId As Long, ByVal usrId As Long, ByVal isIpc As Boolean, ByVal memBased As Boolean, ByVal ipcLvl As Int16, ByVal range As Long, ByVal memLst As Long()) As String
            Dim ix As New XML.Manager
            ix.AddTable("par")
            ix.AddField("svrtabid")
            ix.AddField("usrid")
            ix.AddField("action")
            ix.AddField("useSelMem")
            ix.AddField("memCnt")
            ix.AddField("memBased")
            ix.AddField("clsLvl")
            ix.AddField("startYear")
            ix.AddField("endYear")
            ix.AddField("range")

            ix.AddNew()
            ix.Value("svrtabid") = svrTabId
            ix.Value("usrid") = usrId

            If isIpc Then
                ix.ValNum("action") = 0
            Else
                ix.ValNum("action") = 1
            End If

            If (memLst Is Nothing) Then
                ix.ValBool("useSelMem") = False
                ix.ValNum("memCnt") = 0
            Else
                ix.ValBool("useSelMem") = True
                ix.ValNum("memCnt") = memLst.Count
            End If

            ix.ValBool("memBased") = memBased
            ix.ValNum("clsLvl") = ipcLvl

            ' Year bounds are sent as 0 because this request has no year range, and no date type
            ' is added.
            ix.ValNum("startYear") = 0
            ix.ValNum("endYear") = 0
            ix.ValNum("range") = range

            If (Not memLst Is Nothing) Then
                ix.AddTable("selMem")
                ix.AddField("memId")

                For i As Integer = 0 To memLst.Count - 1
                    ix.AddNew()
                    ix.ValNum("memId") = memLst(i)
                Next
            End If
            CreateClassesXml = ix.Source
        End Function
#End Region


#Region "create lists"
        ''' <summary>
        ''' An invalid reply or a missing topcls table leaves the list unchanged. Otherwise each row
        ''' adds one entry holding clsid, cnt and maxcnt.
        ''' </summary>
        Private Shared Sub CreateClassLst(ByVal resStr As String, ByRef clsLst As List(Of ClassEty))
            Dim ir As New XML.Manager(resStr)

            If Not ir.IsValid Then Exit Sub
            If ir.SetTable("topcls") Then
                Do While Not ir.EOF
                    Dim cls As New ClassEty
                    cls.IpcId = ir.ValNum("clsid")
                    cls.Cnt = ir.ValNum("cnt")
                    cls.MaxVal = ir.ValNum("maxcnt")
                    clsLst.Add(cls)
                    ir.MoveNext()
                Loop
            End If
        End Sub

        ''' <summary>
        ''' Reads the reply by position, not by tag name. Each child of the root RN is one class,
        ''' and each of its children holds id, count and year as its first three child nodes.
        ''' </summary>
        Private Shared Sub CreateClassPerYearLst(ByVal resStr As String, ByRef clsLst As Dictionary(Of Long, ClassPerYearEty))
            Dim doc As New XmlDocument()
            doc.LoadXml(resStr)


            Dim elem As XmlElement = doc.SelectSingleNode("RN")
            Dim xClsN As XmlNode
            Dim xCnt As XmlNode
            ' Example: an RN child whose two entries read (12, 4, 2010) and (12, 6, 2011) becomes
            ' class 12 with years 2010 and 2011, counts 4 and 6.
            For Each xClsN In elem
                Dim cls As New ClassPerYearEty
                For Each xCnt In xClsN
                    ' Rewritten for every entry, so the class keeps the id of its last entry.
                    cls.id = xCnt.ChildNodes(0).InnerText
                    Dim yp As New ClassPerYearEty.IpcYearEty
                    yp.cnt = xCnt.ChildNodes(1).InnerText
                    yp.year = xCnt.ChildNodes(2).InnerText
                    cls.years.Add(yp)
                Next
                ' Keyed by class id, so a second class with the same id throws ArgumentException.
                clsLst.Add(cls.id, cls)
            Next

        End Sub
#End Region

    End Class


    ''' <summary>
    ''' Sends AnlTopCc. The analysis type picks the server action.
    ''' </summary>
    Public Class ServerTopCountries
        Public Function GetCountries(ByRef ctrLst As List(Of CountrySimple), ByVal svrTabId As Long, ByVal usrId As Long, ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst As Long() = Nothing) As Boolean
            Dim parXml As String = CreateCountriesXml(svrTabId, usrId, anlType, isMemberbased, memLst)

            Dim comRes As String = ""
            If Not SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.AnlTopCc, parXml, comRes) Then
                Return False
            End If
            ' Replaces the caller's list instead of appending to it, unlike the classification
            ' methods.
            ctrLst = CreateCountryLst(comRes)
            Return True
        End Function

        Private Function CreateCountriesXml(ByVal svrTabId As Long, ByVal usrId As Long, ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean, Optional ByVal memLst As Long() = Nothing) As String
            Dim ix As New XML.Manager
            ix.AddTable("par")
            ix.AddField("svrtabid")
            ix.AddField("usrid")
            ix.AddField("actionId")
            ix.AddField("useSelMem")
            ix.AddField("memCnt")
            ix.AddField("memBased")

            ix.AddNew()
            ix.Value("svrtabid") = svrTabId
            ix.Value("usrid") = usrId
            ' byCount, byGrowth and byCountryShare map to 3, 4 and 5. Any other value leaves
            ' actionId unset in the request.
            If anlType = CountryAnalise.byCount Then
                ix.Value("actionId") = 3
            ElseIf anlType = CountryAnalise.byGrowth Then
                ix.Value("actionId") = 4
            ElseIf anlType = CountryAnalise.byCountryShare Then
                ix.Value("actionId") = 5
            End If

            If Not memLst Is Nothing Then
                ix.ValBool("useSelMem") = True
                ix.ValNum("memCnt") = memLst.Count
            Else
                ix.ValBool("useSelMem") = False
                ix.ValNum("memCnt") = 0
            End If

            ix.ValBool("memBased") = isMemberbased

            If (Not memLst Is Nothing) Then
                ix.AddTable("selMem")
                ix.AddField("memId")

                For i As Integer = 0 To memLst.Count - 1
                    ix.AddNew()
                    ix.ValNum("memId") = memLst(i)
                Next
            End If
            CreateCountriesXml = ix.Source
        End Function

        ''' <summary>
        ''' The return variable is created first, so an invalid reply or a missing topCc table
        ''' returns an empty list rather than Nothing.
        ''' </summary>
        Private Function CreateCountryLst(ByVal resStr As String) As List(Of CountrySimple)
            CreateCountryLst = New List(Of CountrySimple)

            Dim ir As New XML.Manager(resStr)

            If Not ir.IsValid Then Exit Function
            If ir.SetTable("topCc") Then
                Do While Not ir.EOF
                    Dim cty As New CountrySimple
                    cty.ccId = ir.ValNum("cc")
                    cty.cnt = ir.ValNum("cnt")
                    CreateCountryLst.Add(cty)
                    ir.MoveNext()
                Loop
            End If
        End Function
    End Class

    ''' <summary>
    ''' Sends AnlTopRs. The reply holds rows of published, granted, dead and utility counts.
    ''' </summary>
    Public Class ServerTopLegalStatus
        ''' <summary>
        ''' Takes usrId before svrTabId, the reverse of the other analysis classes.
        ''' </summary>
        Public Function GetLegalStatus(ByVal usrId As Long, ByVal svrTabId As Long, ByVal isMemberbased As Boolean, ByRef lsLst As List(Of LegalStatusEntry), Optional ByVal memLst As Long() = Nothing) As Boolean
            Dim xmlStr As String = CreateLegalStatusXml(usrId, svrTabId, isMemberbased, memLst)
            Dim comRes As String = ""
            If Not SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.AnlTopRs, xmlStr, comRes) Then
                Return False
            End If
            lsLst = CreateLsLst(comRes)
            Return True
        End Function

#Region "create xml"
        Private Function CreateLegalStatusXml(ByVal usrId As Long, ByVal svrTabId As Long, ByVal isMemberbased As Boolean, Optional ByVal memLst As Long() = Nothing) As String
            Dim xmlMan As New XML.Manager
            xmlMan.AddTable("par")

            xmlMan.AddField("usrid")
            xmlMan.AddField("svrtabid")
            xmlMan.AddField("memBased")
            xmlMan.AddField("useSelMem")
            xmlMan.AddField("memCnt")
            xmlMan.AddNew()

            xmlMan.ValNum("usrid") = usrId
            xmlMan.ValNum("svrtabid") = svrTabId
            xmlMan.ValBool("memBased") = isMemberbased

            ' memCnt is written only when ids are given, and the selMem table is built inside the
            ' same branch.
            If (memLst Is Nothing) Then
                xmlMan.ValBool("useSelMem") = False
            Else
                xmlMan.ValBool("useSelMem") = True
                xmlMan.ValNum("memCnt") = memLst.Count

                xmlMan.AddTable("selMem")
                xmlMan.AddField("memId")

                For i As Integer = 0 To memLst.Count - 1
                    xmlMan.AddNew()
                    xmlMan.ValNum("memId") = memLst(i)
                Next
            End If

            CreateLegalStatusXml = xmlMan.Source
        End Function
#End Region

#Region "crate lists"
        ''' <summary>
        ''' Empty list on an invalid reply or a missing topRs table. Otherwise one entry per row, in
        ''' reply order.
        ''' </summary>
        Private Function CreateLsLst(ByVal xml As String) As List(Of LegalStatusEntry)
            CreateLsLst = New List(Of LegalStatusEntry)

            Dim xmlMan As New XML.Manager(xml)

            If Not xmlMan.IsValid Then Exit Function
            If xmlMan.SetTable("topRs") Then
                Do While Not xmlMan.EOF
                    Dim lsEntry As New LegalStatusEntry
                    lsEntry.Published = xmlMan.ValNum("Published")
                    lsEntry.Granted = xmlMan.ValNum("Granted")
                    lsEntry.Dead = xmlMan.ValNum("Dead")
                    lsEntry.Utility = xmlMan.ValNum("Utility")


                    CreateLsLst.Add(lsEntry)
                    xmlMan.MoveNext()
                Loop
            End If
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Sends AnlTopMemPerYear with a year range and a date type, and returns one count per year.
    ''' </summary>
    Public Class ServerTopPatentsPerYear
        Public Function GetPatentsPerYear(ByVal svrTabId As Long, ByVal usrId As Long, ByVal memBased As Boolean, ByVal startYear As Long, ByVal endYear As Long, ByRef patLst As List(Of YearAnaliseEntry), ByVal dteType As AnalyseDate, Optional ByVal memLst As Long() = Nothing) As Boolean
            ' The builder takes the year bounds before the member flag, so the arguments are
            ' reordered here.
            Dim xmlStr As String = CreatePatentsPerYearXml(svrTabId, usrId, startYear, endYear, memBased, dteType, memLst)
            Dim comRes As String = ""
            If Not SimpleInterface.ExecuteProcess(SipServerComm.ServerObject.Type.AnlTopMemPerYear, xmlStr, comRes) Then
                Return False
            End If
            patLst = CreatePatentsPerYearLst(comRes)
            Return True
        End Function

#Region "create xml"
        Private Function CreatePatentsPerYearXml(ByVal svrTabId As Long, ByVal usrId As Long, ByVal startYear As Long, ByVal endYear As Long, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, Optional ByVal memLst As Long() = Nothing) As String
            Dim xmlMan As New XML.Manager
            xmlMan.AddTable("par")
            xmlMan.AddField("svrtabid")
            xmlMan.AddField("usrid")
            xmlMan.AddField("useSelMem")
            xmlMan.AddField("memCnt")
            xmlMan.AddField("startYear")
            xmlMan.AddField("endYear")
            xmlMan.AddField("memBased")


            xmlMan.AddNew()
            xmlMan.Value("svrtabid") = svrTabId
            xmlMan.Value("usrid") = usrId

            If (memLst Is Nothing) Then
                xmlMan.ValBool("useSelMem") = False
                xmlMan.ValNum("memCnt") = 0
            Else
                xmlMan.ValBool("useSelMem") = True
                xmlMan.ValNum("memCnt") = memLst.Count
            End If

            ' Year bounds are written as strings through Value, while the flags and counts use
            ' ValBool and ValNum.
            xmlMan.Value("startYear") = startYear.ToString
            xmlMan.Value("endYear") = endYear.ToString

            xmlMan.ValBool("memBased") = isMemberbased

            If (Not memLst Is Nothing) Then
                xmlMan.AddTable("selMem")
                xmlMan.AddField("memId")

                For i As Integer = 0 To memLst.Count - 1
                    xmlMan.AddNew()
                    xmlMan.ValNum("memId") = memLst(i)
                Next
            End If

            IxsaLix.Analyse.AnalyseTools.SetXmlDate(xmlMan, dteType)

            CreatePatentsPerYearXml = xmlMan.Source
        End Function
#End Region

#Region "create list"
        ''' <summary>
        ''' Empty list on an invalid reply or a missing topYears table. Otherwise one year and count
        ''' pair per row.
        ''' </summary>
        Private Function CreatePatentsPerYearLst(ByVal xml As String) As List(Of YearAnaliseEntry)
            CreatePatentsPerYearLst = New List(Of YearAnaliseEntry)

            Dim xmlMan As New XML.Manager(xml)

            If Not xmlMan.IsValid Then Exit Function
            If xmlMan.SetTable("topYears") Then
                Do While Not xmlMan.EOF
                    Dim yearEntry As New YearAnaliseEntry
                    yearEntry.year = xmlMan.ValNum("year")
                    yearEntry.cnt = xmlMan.ValNum("cnt")

                    CreatePatentsPerYearLst.Add(yearEntry)
                    xmlMan.MoveNext()
                Loop
            End If
        End Function
#End Region

    End Class
End Namespace
