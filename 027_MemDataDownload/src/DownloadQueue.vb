Imports IxsaLix.Data.XML
Imports IxsaLix.Diagnostics

''' <summary>
''' Queue of the members to load. Added parts are sent on a worker thread, one server request
''' (SBODownloadMemberData) for all members that have parts to load; the answer's tables are put
''' into the members' values and the sent parts set to Ready.
''' </summary>
Public Class DownloadQueue
  ''' <summary>
  ''' MemList is also the lock object that guards the member list, the members' statuses and
  ''' meThread.
  ''' </summary>
  Public MemList As New MemberList
  Private meUsrId As Long = 0
  Private meThread As Threading.Thread = Nothing

  Public Sub New(ByVal usrId As Long)
    meUsrId = usrId
  End Sub

  Public Sub AddMember(ByVal mem() As Integer, ByVal opt As DownloadParameterType, ByVal inAddPar() As AddDownloadPar)
    ' Adding and checking meThread under one lock pairs with the thread's exit at the empty check,
    ' so a member added while the thread ends is either seen by it or starts a new thread.
    SyncLock MemList
      MemList.Add(mem, opt, inAddPar)
      If meThread Is Nothing Then
        meThread = New Threading.Thread(AddressOf THREAD_Download)
        ' A background thread does not keep the process alive when it is closing.
        meThread.IsBackground = True
        meThread.Start()
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' Sends until no member has a part to load. A failed request is reported and its parts are set
  ''' to Ready without values, so that the waiting callers are answered.
  ''' </summary>
  Private Sub THREAD_Download()
    Do
      Dim mem As New List(Of Member)
      Dim opt As New Dictionary(Of Integer, DownloadParameterType)
      Dim xml As String = Nothing
      SyncLock MemList
        For Each m As Member In MemList.Values
          ' Each pass takes every member with a part still to load, so members added during a
          ' request go into the next pass.
          If m.SomeThingToLoad Then mem.Add(m)
        Next
        If mem.Count = 0 Then
          ' Cleared inside the lock so that the next AddMember starts a new thread.
          meThread = Nothing
          Exit Do
        End If
        ' The request names the parts still ToLoad, so it is made before they are set Loading.
        Try
          xml = New XMLCreator().CreateRequestXml(meUsrId, mem.ToArray)
        Catch ex As Exception
          ' If building the request fails, xml stays Nothing. The parts still go through Loading
          ' to Ready, without values.
          ErrorReporting.ReportError(ex)
        End Try
        For Each m As Member In mem
          ' opt records exactly which parts this request covers; SetValues and the Ready step use
          ' it.
          opt.Add(m.Id, m.GetOptions)
          m.SetStatus(opt(m.Id), DownloadParameterStatus.Loading, False)
        Next
      End SyncLock

      If xml IsNot Nothing Then
        Try
          ' The server call runs outside the lock, so AddMember is not blocked while waiting for
          ' the answer.
          Dim res As String = SipServerComm.SimpleInterface.GetServerResponse(SipServerComm.ServerObject.Type.SBODownloadMemberData, xml)
          SetValues(New Manager(res), mem, opt)
        Catch ex As Exception
          ErrorReporting.ReportError(ex)
        End Try
      End If

      SyncLock MemList
        For Each m As Member In mem
          ' Set for the parts in opt whether or not the request worked, so waiting callers are
          ' always released.
          m.SetStatus(opt(m.Id), DownloadParameterStatus.Ready, False)
        Next
      End SyncLock
    Loop
  End Sub

  ''' <summary>
  ''' Each table's rows go to the requested members whose id they name (memId).
  ''' </summary>
  Private Sub SetValues(ByVal x As Manager, ByVal mem As List(Of Member), ByVal opt As Dictionary(Of Integer, DownloadParameterType))
    If Not x.IsValid Then Return
    ' Keyed by member id and value type joined with "_". A key that is seen again is overwritten
    ' for Comment and Biblio and added to for Segment and FullTextLG.
    Dim vals As New Dictionary(Of String, DownloadValue)

    If x.SetTable("Comment") Then
      Do Until x.EOF
        Dim c As New CommentValue
        c.MemId = x.ValNum("memId")
        c.Type = DownloadParameterType.Comment
        c.Comment = x.ValStr("cmt")
        c.UsrId = x.ValNum("usrId")
        c.UsrName = x.ValStr("usrnme")
        c.EMail = x.ValStr("email")
        c.LMod = x.ValDate("lmod")
        vals(c.MemId & "_" & c.Type) = c
        x.MoveNext()
      Loop
    End If

    If x.SetTable("Biblio") Then
      Do Until x.EOF
        Dim b As New BiblioValue(x.ValNum("memId"), x.ValDate("pubDat"), x.ValDate("filed"), x.ValNum("rs"))
        vals(b.MemId & "_" & b.Type) = b
        x.MoveNext()
      Loop
    End If

    If x.SetTable("Segment") Then
      Do Until x.EOF
        Dim key As String = x.ValNum("memId") & "_" & DownloadParameterType.Segment
        If Not vals.ContainsKey(key) Then vals.Add(key, New SegmentValue(x.ValNum("memId")))
        CType(vals(key), SegmentValue).Add(x.ValNum("sgtId"), x.ValNum("famId"))
        x.MoveNext()
      Loop
    End If

    If x.SetTable("FullTextLG") Then
      Do Until x.EOF
        Dim key As String = x.ValNum("memId") & "_" & DownloadParameterType.FullTextLG
        If Not vals.ContainsKey(key) Then vals.Add(key, New FullTextLG(x.ValNum("memId")))
        Dim lg As FullTextLG = vals(key)
        ' Language entries are grouped by the t value of their rows.
        Dim t As Integer = x.ValNum("t")
        If Not lg.LGList.ContainsKey(t) Then lg.LGList.Add(t, New List(Of String))
        lg.LGList(t).Add(x.ValStr("lg"))
        x.MoveNext()
      Loop
    End If

    ' A requested member gets all members of the family that holds a row with its id.
    If x.SetTable("Family") Then
      Dim fam As New Dictionary(Of Long, List(Of Integer))
      Dim rows As New List(Of Object())
      Do Until x.EOF
        rows.Add(New Object() {x.ValNum("famId"), x.ValNum("memId"), x.ValNum("docId"), x.ValStr("cc"), x.ValStr("docNo"), x.ValStr("kd"), x.ValDate("filed"), x.ValDate("pubDat")})
        x.MoveNext()
      Loop
      For Each m As Member In mem
        Dim famId As Long = -1
        For Each r As Object() In rows
          ' If several rows name the member, the last one sets the family.
          If r(1) = m.Id Then famId = r(0)
        Next
        If famId = -1 Then Continue For
        Dim v As New MemberValue(m.Id)
        For Each r As Object() In rows
          ' Example: rows (family 3, member 10) and (family 3, member 11) give member 10 a
          ' MemberValue holding both members.
          If r(0) = famId Then v.Add(r(1), r(2), r(3), r(4), r(5), r(6), r(7))
        Next
        vals(m.Id & "_" & v.Type) = v
      Next
    End If

    Dim fldLst As SipServerComm.AdditionalFieldList = SipServerComm.InAdditionalField.CreateFieldList(x)
    Dim fldDat As SipServerComm.AdditionalFieldDataList = New SipServerComm.InAdditionalField().CreateFiledDataList(x)
    Dim stLst As SipServerComm.DocCmtStatusList = SipServerComm.ServerDocComment.CreateCmtStatusListFromXML(x)
    Dim cmtLst As SipServerComm.DocCommentList = SipServerComm.ServerDocComment.CreateCommentListFromXML(x)
    For Each m As Member In mem
      If (opt(m.Id) And DownloadParameterType.AddFldVal) = DownloadParameterType.AddFldVal Then
        Dim a As New AddFldValue(m.Id)
        ' Every member shares the same field list object; only the field values are filtered per
        ' member.
        a.FieldList = fldLst
        For Each d As SipServerComm.AdditionalFieldData In fldDat
          If d.MemId = m.Id Then a.FieldValues.Add(d)
        Next
        vals(m.Id & "_" & a.Type) = a
      End If
      If (opt(m.Id) And DownloadParameterType.DocCmtStat) = DownloadParameterType.DocCmtStat Then
        Dim s As New DocCmtStatValue(m.Id)
        For Each st As SipServerComm.DocCmtStatus In stLst.Values
          ' Every status in the answer goes to each member; the comment documents below are
          ' limited to the member's family.
          s.AddStatus(st)
        Next
        For Each ck As SipServerComm.DocumentComment In cmtLst.Values
          ' A member that is missing from Glob.MemFamIdLst gets the statuses but no documents.
          If Glob.MemFamIdLst.ContainsKey(m.Id) AndAlso ck.FamId = Glob.MemFamIdLst(m.Id) Then s.AddDocument(ck.FamId, ck.DocId, ck.StatId)
        Next
        vals(m.Id & "_" & s.Type) = s
      End If
    Next

    SyncLock MemList
      For Each v As DownloadValue In vals.Values
        ' A value is kept only if its member is still listed and its type was requested in this
        ' pass. If opt(12) asks only for Comment, a Biblio value for member 12 is dropped.
        If MemList.ContainsKey(v.MemId) AndAlso (opt.ContainsKey(v.MemId) AndAlso (opt(v.MemId) And v.Type) = v.Type) Then
          MemList(v.MemId).Parameters(v.Type).Value = v
        End If
      Next
    End SyncLock
  End Sub

End Class
