' Sends classification statistics requests to the server as AnlTopIpcNew processes and hands back
' the raw reply string. GetClasses and GetClassesPerYear each build a one-row 'par' table (table
' id, user, action, level, year bounds, range), plus an optional 'selMem' table of chosen member
' ids, and pass it to ExecuteProcess. The action code tells the two request kinds and the IPC flag
' apart. Only the per-year variant adds date settings through AnalyseTools.SetXMLDate. Both return
' whether the server call succeeded; parsing the reply is left to the caller.
Imports IxsaLix.Types

''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Kommunikation zur Entgegennahme und Weiterleitung von Classification-Aufträgen zum Server</summary>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerTopClassification
    ''' <summary>
    ''' Either the caller's SimpleInterface or a new one from the parameterless constructor.
    ''' </summary>
    Private meSimpleItf As SimpleInterface = Nothing

    Public Sub New(ByVal inSimpleItf As SimpleInterface)
        meSimpleItf = inSimpleItf
    End Sub

    Public Sub New()
        meSimpleItf = New SimpleInterface()
    End Sub

    Public Function GetClassesPerYear( _
                                    ByVal svrTabId As Long, _
                                    ByVal usrId As Long, _
                                    ByVal isIpc As Boolean, _
                                    ByVal memBased As Boolean, _
                                    ByVal ipcLvl As Short, _
                                    ByVal startYear As Short, _
                                    ByVal endYear As Short, _
                                    ByRef resStr As String, _
                                    ByVal dteType As Analyse.AnalyseDate, ByVal range As Long, _
                                    Optional ByVal memLst() As Long = Nothing _
                                    ) As Boolean
        Dim inXml As String = ""

        inXml = CreateClassesPerYearXml(svrTabId, usrId, isIpc, memBased, ipcLvl, startYear, endYear, dteType, range, memLst)

        ' resStr is handed through to ExecuteProcess unchanged, and the Boolean result only
        ' mirrors that call's success.
        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopIpcNew, inXml, resStr) = False Then
            Return False
        End If
        Return True
    End Function

    Public Function GetClasses( _
                                ByVal svrTabId As Long, _
                                ByVal usrId As Long, _
                                ByVal isIpc As Boolean, _
                                ByVal memBased As Boolean, _
                                ByVal ipcLvl As Short, _
                                ByRef resStr As String, ByVal range As Long, _
                                Optional ByVal memLst() As Long = Nothing _
                                ) As Boolean

        Dim inXml As String = ""

        ' Same request as GetClassesPerYear, but without year bounds or date settings; the action
        ' code is 0 or 1 instead of 2 or 3.
        inXml = CreateClassesXml(svrTabId, usrId, isIpc, memBased, ipcLvl, range, memLst)

        If meSimpleItf.ExecuteProcess(ServerObject.Type.AnlTopIpcNew, inXml, resStr) = False Then
            Return False
        End If
        Return True
    End Function

    Private Function CreateClassesPerYearXml( _
                                    ByVal svrTabId As Long, _
                                    ByVal usrId As Long, _
                                    ByVal isIpc As Boolean, _
                                    ByVal memBased As Boolean, _
                                    ByVal ipcLvl As Short, _
                                    ByVal startYear As Short, _
                                    ByVal endYear As Short, _
                                    ByVal dteType As Analyse.AnalyseDate, ByVal range As Long, _
                                    ByVal memLst() As Long _
                                    ) As String
        ' With memLst Nothing, useSelMem is False and memCnt is 0; otherwise a selMem table gets
        ' one row per id in array order. Example: memLst {11, 12} gives useSelMem True, memCnt 2
        ' and two selMem rows.
        Dim xml As New IxsaLix.Data.XML.Manager
        xml.AddTable("par")
        xml.AddField("svrtabid")
        xml.AddField("usrid")
        xml.AddField("action")
        xml.AddField("useSelMem")
        xml.AddField("memCnt")
        xml.AddField("memBased")
        xml.AddField("clsLvl")
        xml.AddField("startYear")
        xml.AddField("endYear")
        xml.AddField("range")
        xml.AddNew()
        ' Table and user ids are written as text through Value, while the other numbers go through
        ' ValNum.
        xml.Value("svrtabid") = CStr(svrTabId)
        xml.Value("usrid") = CStr(usrId)
        ' Action 2 for IPC, 3 otherwise.
        If isIpc Then
            xml.ValNum("action") = 2
        Else
            xml.ValNum("action") = 3
        End If
        If memLst Is Nothing Then
            xml.ValBool("useSelMem") = False
            xml.ValNum("memCnt") = 0
        Else
            xml.ValBool("useSelMem") = True
            xml.ValNum("memCnt") = memLst.Count
        End If
        xml.ValBool("memBased") = memBased
        xml.ValNum("clsLvl") = ipcLvl
        xml.ValNum("startYear") = startYear
        xml.ValNum("endYear") = endYear
        xml.ValNum("range") = range

        ' An empty but non-Nothing array still sets useSelMem True with memCnt 0 and adds a selMem
        ' table without rows.
        If Not memLst Is Nothing Then
            xml.AddTable("selMem")
            xml.AddField("memId")
            For i As Integer = 0 To memLst.Count - 1
                xml.AddNew()
                xml.ValNum("memId") = memLst(i)
            Next
        End If
        ' Date settings for the chosen AnalyseDate are added after both tables.
        IxsaLix.Analyse.AnalyseTools.SetXMLDate(xml, dteType)
        Return xml.Source
    End Function

    Private Function CreateClassesXml( _
                                    ByVal svrTabId As Long, _
                                    ByVal usrId As Long, _
                                    ByVal isIpc As Boolean, _
                                    ByVal memBased As Boolean, _
                                    ByVal ipcLvl As Short, _
                                    ByVal range As Long, _
                                    ByVal memLst() As Long _
                                    ) As String
        ' Same 'par' layout as CreateClassesPerYearXml, with startYear and endYear sent as 0 and
        ' no date settings.
        Dim xml As New IxsaLix.Data.XML.Manager
        Dim x As New SimpleInterface()

        xml.AddTable("par")
        xml.AddField("svrtabid")
        xml.AddField("usrid")
        xml.AddField("action")
        xml.AddField("useSelMem")
        xml.AddField("memCnt")
        xml.AddField("memBased")
        xml.AddField("clsLvl")
        xml.AddField("startYear")
        xml.AddField("endYear")
        xml.AddField("range")
        xml.AddNew()
        xml.Value("svrtabid") = CStr(svrTabId)
        xml.Value("usrid") = CStr(usrId)
        ' Action 0 for IPC, 1 otherwise.
        If isIpc Then
            xml.ValNum("action") = 0
        Else
            xml.ValNum("action") = 1
        End If
        If memLst Is Nothing Then
            xml.ValBool("useSelMem") = False
            xml.ValNum("memCnt") = 0
        Else
            xml.ValBool("useSelMem") = True
            xml.ValNum("memCnt") = memLst.Count
        End If
        xml.ValBool("memBased") = memBased
        xml.ValNum("clsLvl") = ipcLvl
        xml.ValNum("startYear") = 0
        xml.ValNum("endYear") = 0
        xml.ValNum("range") = range

        ' Same selMem handling as the per-year request: one row per id, and an empty array gives a
        ' table without rows.
        If Not memLst Is Nothing Then
            xml.AddTable("selMem")
            xml.AddField("memId")
            For i As Integer = 0 To memLst.Count - 1
                xml.AddNew()
                xml.ValNum("memId") = memLst(i)
            Next
        End If
        Return xml.Source
    End Function

End Class
