Imports SipServerComm
Imports IxsaLix.Types.Analyse

Partial Public Class TopSegments

    ''' <summary>
    ''' Asks the server (AnlTopSegmAnl) for the members of the result set Glob.serverTabId in the
    ''' segment segmentId and its sub-segments: withoutYears gives one count per segment with its
    ''' legal states, otherwise counts per year from startYear to endYear by dteType. The reply (RN
    ''' with "topSegm" elements) is left in xml; False when the request fails.
    ''' </summary>
    Private Function getAnlFromServer(ByVal segmentId As Long, ByVal withoutYears As Boolean, ByRef xml As String, ByVal dteType As AnalyseDate) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("sgtId")
        ix.AddField("useYears")
        ix.AddField("startYear")
        ix.AddField("endYear")
        ix.AddNew()
        ix.ValNum("svrtabid") = MeGlob.Glob.serverTabId
        ix.ValNum("usrid") = MeGlob.Glob.User.Id
        ix.ValNum("sgtId") = segmentId
        ix.ValBool("useYears") = Not withoutYears
        ix.ValNum("startYear") = startYear
        ix.ValNum("endYear") = endYear
        IxsaLix.Analyse.AnalyseTools.SetXMLDate(ix, dteType)
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopSegmAnl, ix.Source, xml)
    End Function

End Class
