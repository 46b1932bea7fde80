' Fetches patent family members for a list of member ids and models a single patent member.
' GetZenvaTec builds an action 2 request with tree id, user name, password and one memlst row per
' id. When the call succeeds, it maps each Family row to a SipPatentMember. SipPatentMember holds
' identity, dates, legal status and comment data. It derives display text and colours, computes
' opposition deadlines, and sorts members with the latest publication first.
Imports IxsaLix.Types
Imports IxsaLix.Data.XML
Imports IxsaLix.Search
Imports IxsaLix.Diagnostics

Public Class SipZenvaTec

    Public Function GetZenvaTec(user As User, memids() As Long) As SipPatentMember()
        Dim resStr As String = ""
        Dim reqStr As String = GetZenvaTecReqStr(user, memids)

        ' Returns Nothing when the call fails, and also when the reply has no Family rows.
        If SimpleInterface.ExecuteProcess(ServerObject.Type.SBOGetNetworkInfo, reqStr, resStr) Then
            Return GetZenvaTecResStr(resStr)
        End If

        Return Nothing
    End Function

    Private Function GetZenvaTecResStr(resStr As String) As SipPatentMember()
        Dim resMng As New Manager(resStr)
        Dim tmpFam() As SipPatentMember = Nothing
        Dim tmpIdx As Long = 0

        If resMng.IsValid AndAlso resMng.SetTable("Family") Then
            While Not resMng.EOF
                ' The array grows by one slot per row, copying it each time; after three rows
                ' tmpIdx is 3 and the array has indexes 0 to 2.
                ReDim Preserve tmpFam(tmpIdx)
                tmpFam(tmpIdx) = New SipPatentMember
                tmpFam(tmpIdx).CC = resMng.ValStr("cc")
                tmpFam(tmpIdx).DocNo = resMng.ValStr("docno")
                tmpFam(tmpIdx).KD = resMng.ValStr("kd")
                tmpFam(tmpIdx).MemId = resMng.ValNum("memid")
                tmpFam(tmpIdx).DocId = resMng.ValNum("docid")
                tmpFam(tmpIdx).FamId = resMng.ValNum("famid")
                resMng.MoveNext()
                tmpIdx += 1
            End While
        End If

        ' Nothing, not an empty array, when no row was read, so callers must check before using
        ' Length.
        Return tmpFam
    End Function

    Private Function GetZenvaTecReqStr(user As User, memids() As Long) As String
        Dim reqMng As New Manager

        reqMng.AddTable("info")
        reqMng.AddField("action")
        reqMng.AddField("docid")
        reqMng.AddField("treeid")
        reqMng.AddField("usrnme")
        reqMng.AddField("pw")
        reqMng.AddNew()

        reqMng.ValNum("action") = 2
        reqMng.ValNum("treeid") = user.TreeId
        reqMng.ValStr("usrnme") = user.Name
        reqMng.ValStr("pw") = user.PW

        reqMng.AddTable("memlst")
        reqMng.AddField("memid")

        ' An empty memids array produces a request with a memlst table but no rows.
        For Each tmpMemId As Long In memids
            reqMng.AddNew()
            reqMng.ValNum("memid") = tmpMemId
        Next

        Return reqMng.Source
    End Function

End Class

''' <summary>
''' Members are compared by publication date only, through CompareTo; equality by number goes
''' through the three-string Equals overload.
''' </summary>
Public Class SipPatentMember
    Implements IComparable(Of SipPatentMember)

    Public FamId As Long
    Public MemId As Long
    Public DocId As Long
    Public Rank As Long

    Public CC As String
    Public DocNo As String
    Public KD As String

    Public AppCC As String
    Public AppNo As String
    Public AppKD As String

    Public PrioCC As String
    Public PrioAppNo As String
    Public PrioKD As String
    Public PrioFiled As DateTime

    Public Title As String
    Public StatusText As String
    Public Applicant As String
    Public Inventor As String
    Public Clipping As String
    Public [Abstract] As String

    Public Filed As DateTime
    Public Published As DateTime

    Public ServerVersion As DateTime
    Public LocalVersion As DateTime
    Public LegalStatusVersion As DateTime

    Public IsIncorrect As Boolean
    Public LegalStatus As LSType

    Public HasDocLinks As Boolean

    Public AddFldList As AdditionalFieldList
    ''' <summary>
    ''' AddFldData and DocCmtCmtList exist on every instance, while AddFldList and DocCmtStatList
    ''' start as Nothing.
    ''' </summary>
    Public AddFldData As New AdditionalFieldDataList
    Public DocCmtStatList As DocCmtStatusList
    Public DocCmtCmtList As New DocCommentList

    ''' <summary>
    ''' read and notrelevant are tested as bit flags with And, while new, updated and old are
    ''' compared as whole values.
    ''' </summary>
    Public Enum MemberStatus
        [new] = 1
        updated = 2
        old = 3
        read = 8
        notrelevant = 16
    End Enum

    Private meStat As MemberStatus

    Public Sub New()
    End Sub

    Public Sub New(ByVal inMemId As Long, ByVal inDocId As Long, ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        MemId = inMemId
        DocId = inDocId
        CC = inCC
        DocNo = inDocNo
        KD = inKD
    End Sub

    Public ReadOnly Property IsRead() As Boolean
        Get
            ' For example, Status 9 (read Or new) gives 9 And 8 = 8, so IsRead is True.
            Return (Me.Status And MemberStatus.read) = MemberStatus.read
        End Get
    End Property

    Public ReadOnly Property IsNotRel() As Boolean
        Get
            Return (Me.Status And MemberStatus.notrelevant) = MemberStatus.notrelevant
        End Get
    End Property

    Public Property Status() As MemberStatus
        Get
            Return meStat
        End Get
        Set(ByVal value As MemberStatus)
            meStat = value
            ' StatusText changes only for exactly new, updated or old; a combined value such as 9
            ' leaves the previous text in place.
            If meStat = MemberStatus.new Then
                StatusText = "new"
            ElseIf meStat = MemberStatus.updated Then
                StatusText = "updated"
            ElseIf meStat = MemberStatus.old Then
                StatusText = "old"
            End If
        End Set
    End Property

    Public WriteOnly Property StrServerVersion() As String
        Set(value As String)
            Try
                ' Parses yyyyMMdd. A parse failure is reported and leaves
                ' ServerVersion unchanged.
                ServerVersion = DateTime.ParseExact(value, "yyyyMMdd", Nothing)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        End Set
    End Property

    Public WriteOnly Property StrFiled() As String
        Set(value As String)
            Try
                ' Expects yyyyMMdd; on a parse failure the error is reported and Filed keeps its
                ' old value.
                Filed = DateTime.ParseExact(value, "yyyyMMdd", Nothing)
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
            End Try
        End Set
    End Property

    Public ReadOnly Property FullName() As String
        Get
            ' For example, "ep", "1234567" and "b1" give "EP 1234567 B1"; Nothing parts become
            ' empty text.
            Return String.Concat(CC, " ", DocNo, " ", KD).ToUpper
        End Get
    End Property

    Public ReadOnly Property FullAppNo() As String
        Get
            ' Leaves out AppKD; a Nothing part becomes empty through &.
            Return (AppCC & " " & AppNo).ToUpper
        End Get
    End Property

    Public ReadOnly Property Opposition() As Date
        Get
            Return GetOpposition(Published, CC, KD)
        End Get
    End Property

    Public Shared Function GetOpposition(inPubDate As Date, inCC As String, inKD As String) As Date
        ' New Date(0) is DateTime.MinValue and is returned when no country and kind rule matches.
        Dim dtResult As New Date(0)
        ' Matching is case-sensitive, so "ep" or "b1" give no deadline.
        Select Case inCC
            Case "AT"
                If inKD = "B" Or inKD = "B1" Or inKD = "B2" Then
                    dtResult = inPubDate.AddMonths(4)
                End If
            Case "DE"
                If inKD = "B3" Or inKD = "B4" Then
                    Dim dtAktDate As Date
                    ' DE B3/B4 example: published 2014-03-01, which is after the cutoff, gives
                    ' 2014-12-01; published 2013-06-15 gives 2013-09-15.
                    Date.TryParse("2013-12-31", dtAktDate)
                    If inPubDate > dtAktDate Then
                        dtResult = inPubDate.AddMonths(9)
                    Else
                        dtResult = inPubDate.AddMonths(3)
                    End If
                End If
            Case "EP"
                If inKD = "B1" Or inKD = "B2" Then
                    ' AddMonths clamps to the month's end, so 31 May plus nine months gives the
                    ' last day of February.
                    dtResult = inPubDate.AddMonths(9)
                End If
        End Select
        Return dtResult
    End Function

    Public Function Equals(inCC As String, inDocNo As String, inKD As String) As Boolean
        ' Compares after trimming and lowercasing, so " ep" matches "EP". A Nothing argument or
        ' field throws, because And evaluates all three parts.
        Return inCC.Trim.ToLower.Equals(CC.Trim.ToLower) And
            inDocNo.Trim.ToLower.Equals(DocNo.Trim.ToLower) And
            inKD.Trim.ToLower.Equals(KD.Trim.ToLower)
    End Function

    Public ReadOnly Property LegalStatusName() As String
        Get
            Return GetLsName(LegalStatus)
        End Get
    End Property

    Public ReadOnly Property LegalStatusColor() As Color
        Get
            Return GetLsColor(LegalStatus)
        End Get
    End Property

    Public Shared Function GetLsName(ls As LSType) As String
        If ls = LSType.NotSpecified Then
            Return LngSelect.ExtendedInterface.NotSpecified.ToLower()
        ElseIf ls = LSType.Published Then
            Return LngSelect.ExtendedInterface.Published.ToLower()
        ElseIf ls = LSType.Granted Then
            Return LngSelect.ExtendedInterface.Granted.ToLower()
        ElseIf ls = LSType.Dead Then
            Return LngSelect.ExtendedInterface.Dead.ToLower()
        ElseIf ls = LSType.Utility Then
            ' Utility keeps its casing only when the selected language is DE; every other name is
            ' lowercased.
            If LngSelect.LocalisationDb.SelectedLng.ToUpper() = "DE" Then
                Return LngSelect.ExtendedInterface.Utility
            Else
                Return LngSelect.ExtendedInterface.Utility.ToLower()
            End If
        Else
            ' Any value not listed above is shown as NotSpecified.
            Return LngSelect.ExtendedInterface.NotSpecified.ToLower()
        End If
    End Function

    Public Shared Function GetLsColor(ls As LSType) As Color
        If ls = LSType.Published Then
            Return Color.Orange
        ElseIf ls = LSType.Granted Then
            Return Color.Green
        ElseIf ls = LSType.Dead Then
            Return Color.DarkRed
        ElseIf ls = LSType.Utility Then
            Return Color.Blue
        ElseIf ls = LSType.NotSpecified Then
            Return Color.Gray
        End If

        ' Values not listed above also fall back to Gray.
        Return Color.Gray
    End Function

    Public Function CompareTo(other As SipPatentMember) As Integer Implements IComparable(Of SipPatentMember).CompareTo
        ' A member published later than this one returns 1, so sorting places later publications
        ' first. For example, this 2020 and other 2021 puts other before this.
        If other.Published > Published Then
            Return 1
        ElseIf other.Published = Published Then
            Return 0
        End If
        Return -1
    End Function
End Class
