' Builds the request for a bibliographic download and sends it. GetXml asks the download request
' object which members need data, reads the member ids out of the first response, and wraps them
' in request XML. That XML holds a member list, user credentials and option flags. It goes through
' the shared server communicator's DownloadBib, and the server's answer comes back in resStr.
Imports IxsaLix.Data
Imports IxsaLix.Data.XML
Imports LngSelect.LsNumbers

''' <summary>
''' downloads the xml data
''' </summary>
Public Class XMLDownload

    ''' <summary>
    ''' Created once in the constructor and reused by every GetXml call.
    ''' </summary>
    Private svrRequest As DownloadServerRequest
    ''' <summary>
    ''' Filled by DetermineDataToDownload; GetXml parses only this first response.
    ''' </summary>
    Private dwnldRsp1 As String
    Private dwnldRsp2 As String

    Public Sub New()
        Me.svrRequest = New DownloadServerRequest
    End Sub

    ''' <summary>
    ''' gets the xml string for the server for a download
    ''' </summary>
    ''' <param name="memids">list of member ids</param>
    Public Sub GetXml(ByVal memids As DownloadMemberList, ByRef resStr As String)

        Dim isUpToDate As Boolean
        Dim statusMsg As String
        Dim idArr() As Long = {}
        Dim xmlStr As String = ""

        statusMsg = ""

        ' The empty second list and the True flag go to the request object as given; nothing in
        ' this class reads them back.
        svrRequest.DetermineDataToDownload(memids, New DownloadMemberList, True, Me.dwnldRsp1, Me.dwnldRsp2)
        Me.parseDownloadMemLst(Me.dwnldRsp1, idArr)

        If CreateDownldXml(DownloadMemberList.FromLongArray(idArr), xmlStr) = True Then
            ' Passing an empty status text lets DownloadBib fall back to its localized default;
            ' the up-to-date flag it sets is not used here.
            Glob.Server.DownloadBib(xmlStr, resStr, statusMsg, isUpToDate)
        End If

    End Sub

    ''' <summary>
    ''' Collects every grandchild of RN/memlst whose element name contains "mid" and converts its
    ''' text to Long. For example,
    ''' &lt;RN&gt;&lt;memlst&gt;&lt;m&gt;&lt;mid&gt;12&lt;/mid&gt;&lt;/m&gt;&lt;/memlst&gt;&lt;/RN&gt;
    ''' yields {12}.
    ''' </summary>
    Private Sub parseDownloadMemLst(ByVal resStr As String, ByRef memList() As Long)

        Dim lres As New List(Of Long)

        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.LoadXml(resStr)

        Dim node As System.Xml.XmlElement = xmlDoc.SelectSingleNode("RN/memlst")
        For Each nodeMemlst As System.Xml.XmlNode In node
            For Each nodeMem As System.Xml.XmlNode In nodeMemlst
                If nodeMem.Name.Contains("mid") Then
                    lres.Add(CLng(nodeMem.InnerText))
                End If
            Next
        Next

        memList = lres.ToArray

    End Sub

    ''' <summary>
    ''' Tables are written in order: memlist, then one info row, then a SelectList table with fields
    ''' but no rows. The function always returns True.
    ''' </summary>
    Private Function CreateDownldXml(ByVal svrMemLst As DownloadMemberList, ByRef xmlStr As String, Optional ByVal iFrom As Long = 0, Optional ByVal iTo As Long = 0) As Boolean

        Dim x As New Manager
        Dim dbLng As New IxsaLix.Data.Database.Connector
        Dim rsMem1 As Database.RecordSet
        Dim rsMem2 As Database.RecordSet
        rsMem1 = Nothing
        rsMem2 = Nothing

        SetXmlMemList(x, svrMemLst, iFrom, iTo)

        x.AddTable("info")
        x.AddField("usrid")
        x.AddField("pw")
        x.AddField("legstat")
        x.AddField("memtab")
        x.AddField("appversion")
        x.AddField("memmiss")
        x.AddField("withccflt")
        x.AddField("ccflt")
        x.AddField("isNetLoad")
        x.AddField("withabst")
        x.AddField("update")
        x.AddField("uminfo")
        x.AddNew()
        x.Value("usrid") = CStr(Glob.User.Id)
        x.Value("pw") = Glob.User.PW
        x.ValBool("legstat") = INavOptions.SimpleInterface.Default.OptionBool("LegStatActive")
        x.Value("memtab") = ""
        x.Value("appversion") = CStr(60000)
        x.Value("memmiss") = "true"
        x.ValBool("withccflt") = INavOptions.SimpleInterface.Default.OptionBool("CCFltActive")
        x.Value("ccflt") = INavOptions.SimpleInterface.Default.OptionText("ccFlt")
        x.ValBool("withabst") = INavOptions.SimpleInterface.Default.OptionBool("AbstractActive")
        x.ValBool("isNetLoad") = svrMemLst.IsNetLoad
        x.ValBool("update") = svrMemLst.IsUpdate
        x.Value("uminfo") = Glob.User.M_Info

        x.AddTable("SelectList")
        x.AddField("tab")
        x.AddField("dst")

        xmlStr = x.Source

        Return True

    End Function

    Private Sub AddXmlRow(ByVal xml As Manager, ByVal attrName As String, ByVal val As String)
        xml.AddNew()
        xml.Value(attrName) = val
    End Sub

    Private Sub SetXmlMemList(ByVal x As Manager, ByVal memLst As DownloadMemberList, Optional ByVal iFrom As Long = 0, Optional ByVal iTo As Long = 0)
        Dim i As Integer
        x.AddTable("memlist")
        x.AddField("mId")
        x.AddField("lmod")
        x.AddField("freelsupd")
        x.AddField("lsdte")
        ' An iTo of 0 means "up to the last member", so the defaults export the whole list. A
        ' count of 5 gives rows 0 to 4. An empty list gives -1, and no rows are written.
        If iTo = 0 Then
            iTo = memLst.Count - 1
        End If
        For i = iFrom To iTo
            x.AddNew()
            x.ValNum("mId") = memLst(i).MemId
            ' The last-modified date is sent only for members whose version date is later than
            ' Never.
            If memLst(i).Version.Date > DownloadMember.MemDate.Never Then
                x.ValDate("lmod") = memLst(i).Version.Date
            End If
            If memLst(i).FreeLsUpdate = True Then
                x.ValBool("freelsupd") = memLst(i).FreeLsUpdate
                x.ValDate("lsdte") = memLst(i).LegStatVersion.Date
            End If
        Next
    End Sub

End Class
