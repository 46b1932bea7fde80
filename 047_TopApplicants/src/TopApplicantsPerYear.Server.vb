Imports SipServerComm
Imports IxsaLix.Types.Analyse

Partial Public Class TopApplicantsPerYear

    ''' <summary>
    ''' Asks the server (AnlTopApp) for the top applicants of the result set Glob.serverTabId in the
    ''' years startYear to endYear: action 0 the automatic classes (IsAtt, each with its total),
    ''' action 1 the user's classes (IsLimt), as TopApplicants' builders ask. memLst, when given,
    ''' limits the count to those members. The reply (RN/topapp) is left in xml; False when the
    ''' request fails.
    ''' </summary>
    Private Function getAnlFromServer(ByRef xml As String, ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As ApplicantAnalise, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst() As Long) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("action")
        ix.AddField("useSelMem")
        ix.AddField("memCnt")
        ix.AddField("memBased")
        ix.AddField("startYear")
        ix.AddField("endYear")
        ix.AddNew()
        ix.ValNum("svrtabid") = MeGlob.Glob.serverTabId
        ix.ValNum("usrid") = MeGlob.Glob.User.Id
        ix.ValNum("action") = CInt(anlType)
        ix.ValBool("useSelMem") = memLst IsNot Nothing
        ix.ValNum("memCnt") = If(memLst Is Nothing, 0, memLst.Length)
        ix.ValBool("memBased") = isMemberbased
        ix.ValNum("startYear") = startYear
        ix.ValNum("endYear") = endYear
        If memLst IsNot Nothing Then
            ix.AddTable("selMem")
            ix.AddField("memId")
            For Each memId As Long In memLst
                ix.AddNew()
                ix.ValNum("memId") = memId
            Next
        End If
        IxsaLix.Analyse.AnalyseTools.SetXMLDate(ix, dteType)
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, ix.Source, xml)
    End Function

    ''' <summary>
    ''' Asks the server (AnlGraphAppPerYear) for the counts per year of the chosen applicants, with
    ''' the years, kind, member basis and date type of the last Start. The reply (RN, one child per
    ''' applicant with one child per year: name, id, year, count) is left in xml; False when the
    ''' request fails.
    ''' </summary>
    Private Function getGraphicalAnlFromServer(ByVal selApps As List(Of Long), ByRef xml As String) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("action")
        ix.AddField("memBased")
        ix.AddField("startYear")
        ix.AddField("endYear")
        ix.AddField("appCnt")
        ix.AddNew()
        ix.ValNum("svrtabid") = MeGlob.Glob.serverTabId
        ix.ValNum("usrid") = MeGlob.Glob.User.Id
        ix.ValNum("action") = CInt(m_AnlType)
        ix.ValBool("memBased") = m_Memberbased
        ix.ValNum("startYear") = m_StartYear
        ix.ValNum("endYear") = m_EndYear
        ix.ValNum("appCnt") = selApps.Count
        ix.AddTable("selApp")
        ix.AddField("atid")
        For Each atId As Long In selApps
            ix.AddNew()
            ix.ValNum("atid") = atId
        Next
        IxsaLix.Analyse.AnalyseTools.SetXMLDate(ix, m_DteType)
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlGraphAppPerYear, ix.Source, xml)
    End Function

End Class
