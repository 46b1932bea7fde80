''' <summary>
''' Decides which members of a download need their data: the answers list them as the server
''' writes member lists (RN/memlst, a row per member with its id in "mid").
''' </summary>
Public Class DownloadServerRequest

    ''' <summary>
    ''' dataRsp gets the members of dataLst whose data is to be downloaded: all of them with
    ''' allMembers, else those never downloaded. lsRsp gets the members of lsLst whose legal status
    ''' is to be brought up to date.
    ''' </summary>
    Public Sub DetermineDataToDownload(ByVal dataLst As DownloadMemberList, ByVal lsLst As DownloadMemberList, ByVal allMembers As Boolean, ByRef dataRsp As String, ByRef lsRsp As String)
        Dim dataIds As New List(Of Long)
        Dim lsIds As New List(Of Long)

        For Each m As DownloadMember In dataLst
            If allMembers OrElse m.Version.Date = DownloadMember.MemDate.Never Then dataIds.Add(m.MemId)
        Next
        For Each m As DownloadMember In lsLst
            If m.FreeLsUpdate Then lsIds.Add(m.MemId)
        Next

        dataRsp = CreateMemLst(dataIds)
        lsRsp = CreateMemLst(lsIds)
    End Sub

    Private Function CreateMemLst(ByVal ids As List(Of Long)) As String
        Dim x As New Xml.XmlDocument
        Dim lst As Xml.XmlElement = x.AppendChild(x.CreateElement("RN")).AppendChild(x.CreateElement("memlst"))
        For Each id As Long In ids
            lst.AppendChild(x.CreateElement("row")).AppendChild(x.CreateElement("mid")).InnerText = CStr(id)
        Next
        Return x.OuterXml
    End Function

End Class
