''' <summary>
''' Builds the request XML for a batch of members. CreateRequestXml walks each member's flag bits,
''' puts the id of every ToLoad parameter into one list per type, and gathers the matching
''' additional parameter strings for each list. CreateXML then writes an info table with language
''' and user id, followed by one table per list. Each table row carries a member id, or its mapped
''' document id, and the family id when one is known.
''' </summary>
Public Class XMLCreator
  Private Class DownloadIdList
    Inherits List(Of Long)
    ''' <summary>
    ''' Holds the distinct Par strings of this list, joined with no separator.
    ''' </summary>
    Public AddDownloadPar As String = ""
  End Class

  Public Function CreateRequestXml(ByVal usrId As Long, ByVal mem() As Member) As String
    Dim imgLst As New DownloadIdList
    Dim titleLst As New DownloadIdList
    Dim abstLst As New DownloadIdList
    Dim clmLst As New DownloadIdList
    Dim dscLst As New DownloadIdList
    Dim assLst As New DownloadIdList
    Dim invLst As New DownloadIdList
    Dim ipcLst As New DownloadIdList
    Dim memLst As New DownloadIdList
    Dim bibLst As New DownloadIdList
    Dim cmtLst As New DownloadIdList
    Dim sgtRefLst As New DownloadIdList
    Dim docCmtLst As New DownloadIdList
    For Each m As Member In mem
      Dim base As Integer = 1
      Do While base < DownloadParameterType.MaxValue
        ' Every bit from 1 to 16384 exists in Parameters because of Member.Init, so this lookup
        ' does not fail.
        If m.IsToLoad(base) Then
          Dim l As DownloadIdList = Nothing
          If base = DownloadParameterType.Image Then l = imgLst
          If base = DownloadParameterType.Title Then l = titleLst
          If base = DownloadParameterType.Abstract Then l = abstLst
          If base = DownloadParameterType.Claims Then l = clmLst
          If base = DownloadParameterType.Description Then l = dscLst
          If base = DownloadParameterType.Applicant Then l = assLst
          If base = DownloadParameterType.Inventor Then l = invLst
          If base = DownloadParameterType.IPC Then l = ipcLst
          If base = DownloadParameterType.Family Then l = memLst
          If base = DownloadParameterType.Biblio Then l = bibLst
          If base = DownloadParameterType.Comment Then l = cmtLst
          If base = DownloadParameterType.Segment Then l = sgtRefLst
          If base = DownloadParameterType.DocCmtStat Then l = docCmtLst

          ' AddFldVal and FullTextLG have no list, so they are not put in the request even when
          ' ToLoad.
          If l IsNot Nothing Then
            l.Add(m.Id)
            For Each ap As AddDownloadPar In m.AddDownloadParList
              ' A nonzero bitwise result counts as True, so a parameter whose Type combines flags
              ' matches each of its bits.
              If ap.Type And base Then
                ' The new Par is skipped when the joined string already contains it as a
                ' substring. For example, "A" and then "AB" gives "AAB", and a later "B" is then
                ' skipped.
                If l.AddDownloadPar.Contains(ap.Par) = False Then
                  l.AddDownloadPar += ap.Par
                End If
              End If
            Next
          End If
        End If
        base *= 2
      Loop
    Next

    Return CreateXML(usrId, imgLst, titleLst, abstLst, clmLst, dscLst, assLst, invLst, ipcLst, memLst, bibLst, cmtLst, sgtRefLst, docCmtLst, LngSelect.ExtendedInterface.Language)
  End Function

    Private Function CreateXML(ByVal usrId As Long, ByVal imgLst As DownloadIdList, ByVal titleLst As DownloadIdList, ByVal abstLst As DownloadIdList, ByVal clmLst As DownloadIdList, ByVal dscLst As DownloadIdList, ByVal assLst As DownloadIdList, ByVal invLst As DownloadIdList, ByVal ipcLst As DownloadIdList, ByVal memLst As DownloadIdList, ByVal bibLst As DownloadIdList, ByVal cmtLst As DownloadIdList, ByVal sgtRefLst As DownloadIdList, ByVal docCmtLst As DownloadIdList, ByVal lng As String) As String
        Dim x As New IxsaLix.Data.XML.Manager
        ' The info table has a single row holding the language, an empty highlight and the user
        ' id.
        x.AddTable("info")
        x.AddField("language")
        x.AddField("highlight")
        x.AddField("usrId")
        x.AddNew()
        x.ValStr("language") = lng
        x.ValStr("highlight") = ""
        x.ValNum("usrId") = usrId
        AddTab("titleLst", x, titleLst)
        AddTab("abstLst", x, abstLst)
        AddTab("imgLst", x, imgLst)
        AddTab("clmLst", x, clmLst)
        AddTab("dscLst", x, dscLst)
        AddTab("assLst", x, assLst)
        AddTab("invLst", x, invLst)
        AddTab("ipcLst", x, ipcLst)
        AddTab("memLst", x, memLst)
        AddTab("bibLst", x, bibLst)
        AddTab("cmtLst", x, cmtLst)
        AddTab("sgtRefLst", x, sgtRefLst)
        AddTab("docCmtLst", x, docCmtLst)
        Return x.Source
    End Function

    Private Sub AddTab(ByVal tabName As String, ByVal x As IxsaLix.Data.XML.Manager, ByVal mem As DownloadIdList)
        x.AddTable(tabName)
        x.AddField("memId")
        x.AddField("famId")

        ' The addpar attribute passes the table's joined additional parameters to the receiver.
        x.AddTabAttribute("addpar", mem.AddDownloadPar)

        If mem IsNot Nothing Then
            For Each m As Long In mem
                x.AddNew()

                'special handling 
                If mem.AddDownloadPar.Contains("ISDOCID: TRUE") And MeGlob.Glob.MemDocIdLst.ContainsKey(m) Then
                    x.ValNum("memId") = MeGlob.Glob.MemDocIdLst.Item(m)
                Else
                    x.ValNum("memId") = m
                End If

                ' When no family mapping exists, famId is left unset in this row.
                If MeGlob.Glob.MemFamIdLst.ContainsKey(m) Then x.ValNum("famId") = MeGlob.Glob.MemFamIdLst.Item(m)
            Next
        End If
    End Sub

End Class
