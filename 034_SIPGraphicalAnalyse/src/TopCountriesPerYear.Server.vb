Imports SipServerComm
Imports IxsaLix.Types.Analyse

Partial Public Class TopCountriesPerYear

    ''' <summary>
    ''' Asks the server (AnlTopCc) for the countries of the result set Glob.serverTabId per year,
    ''' startYear to endYear: actionId 1 by country (eCC), 2 by region (eRegion). memLst, when given,
    ''' limits the count to those members. The reply (RN with one "years" element per year, each
    ''' listing country id and count) is left in resStr; False when the request fails.
    ''' </summary>
    Private Function getAnlFromServer(ByRef resStr As String, ByVal startYear As Short, ByVal endYear As Short, ByVal anlType As CountryAnalise, ByVal isMemberbased As Boolean, ByVal dteType As AnalyseDate, ByVal memLst() As Long) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("actionId")
        ix.AddField("useSelMem")
        ix.AddField("memCnt")
        ix.AddField("memBased")
        ix.AddField("startYear")
        ix.AddField("endYear")
        ix.AddNew()
        ix.ValNum("svrtabid") = MeGlob.Glob.serverTabId
        ix.ValNum("usrid") = MeGlob.Glob.User.Id
        If anlType = CountryAnalise.eRegion Then
            ix.ValNum("actionId") = 2
        Else
            ix.ValNum("actionId") = 1
        End If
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
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopCc, ix.Source, resStr)
    End Function

End Class
