' Holds one patent family member as received from the server: identifiers, document, application
' and priority numbers, texts, dates and legal status, plus comment and extra-field lists. Setting
' Status keeps StatusText in step, and the string setters parse server dates. The shared helpers
' compute an opposition deadline and the display name and colour for a legal status. CompareTo
' orders members newest publication first, so sorting a list puts the latest documents at the top.
Imports IxsaLix.Types


Public Class SipPatentMember
    Implements IComparable(Of SipPatentMember)
    Public FamId As Int64
    Public MemId As Int64
    Public DocId As Int64
    Public Rank As Int64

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
    Public Abstract As String
    Public Filed As DateTime
    Public Published As DateTime
    Public ServerVersion As DateTime
    Public LocalVersion As DateTime
    Public LegalStatusVersion As DateTime
    Public IsRead As Boolean
    Public IsIncorrect As Boolean
    Public LegalStatus As LSType
    Public HasDocLinks As Boolean

    Public AddFldList As AdditionalFieldList
    Public AddFldData As AdditionalFieldDataList

    Public DocCmtStatList As DocCmtStatusList
    Public DocCmtCmtList As DocCommentList

    Private meStat As MemberStatus


#Region "Public Properties"
    Public Enum MemberStatus
        [new] = 1
        updated = 2
        old = 3
    End Enum

    ''' <summary>
    ''' Only the three enum values set StatusText; any other value changes meStat but leaves
    ''' StatusText as it was.
    ''' </summary>
    Public Property Status() As MemberStatus
        Get
            Return meStat
        End Get
        Set(ByVal value As MemberStatus)
            meStat = value
            If meStat = MemberStatus.[new] Then
                StatusText = "new"
            ElseIf meStat = MemberStatus.updated Then
                StatusText = "updated"
            ElseIf meStat = MemberStatus.old Then
                StatusText = "old"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Expects eight digits for year, month and day. Text that does not parse leaves ServerVersion
    ''' unchanged, and the error is discarded.
    ''' </summary>
    Public WriteOnly Property StrServerVersion() As String
        Set(ByVal value As String)
            Dim ex As Exception
            Dim exTxt As String

            Try
                ServerVersion = DateTime.ParseExact(value, "yyyyMMdd", Nothing)
            Catch ex
                exTxt = ex.Message
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same parsing as StrServerVersion, applied to Filed.
    ''' </summary>
    Public WriteOnly Property StrFiled() As String
        Set(ByVal value As String)
            Dim ex As Exception
            Dim exTxt As String

            Try
                Filed = DateTime.ParseExact(value, "yyyyMMdd", Nothing)
            Catch ex
                exTxt = ex.Message
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Joins the parts with single spaces and upper-cases them, so "ep", "1234567" and "b1" become
    ''' "EP 1234567 B1".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return (CC & " " & DocNo & " " & KD).ToUpper
        End Get
    End Property

    Public ReadOnly Property FullAppNo() As String
        Get
            Return (AppCC & " " & AppNo).ToUpper
        End Get
    End Property

    Public ReadOnly Property Opposition() As DateTime
        Get
            Return GetOpposition(Published, CC, KD)
        End Get

    End Property
    ''' <summary>
    ''' For the listed country and kind codes, returns the publication date shifted by a fixed
    ''' number of months; otherwise returns DateTime(0), which is DateTime.MinValue. Codes are
    ''' compared case-sensitively. For example, an EP B1 published in March gives December of the
    ''' same year.
    ''' </summary>
    Public Shared Function GetOpposition(ByVal inPubDate As DateTime, ByVal inCC As String, ByVal inKD As String) As DateTime
        Dim dteOpposition As New DateTime(0)
        Select Case inCC
            Case "AT"
                If inKD = "B" Or inKD = "B1" Or inKD = "B2" Then
                    dteOpposition = inPubDate.AddMonths(4)
                End If

            Case "DE"
                ' For DE B3 and B4 the period depends on the publication date: nine months after
                ' the fixed cutoff date, three months on or before it.
                If inKD = "B3" Or inKD = "B4" Then
                    Dim dteDate As DateTime
                    DateTime.TryParse("2013-12-31", dteDate)
                    If inPubDate > dteDate Then
                        dteOpposition = inPubDate.AddMonths(9)
                    Else
                        dteOpposition = inPubDate.AddMonths(3)
                    End If
                End If
            Case "EP"
                If inKD = "B1" Or inKD = "B2" Then
                    dteOpposition = inPubDate.AddMonths(9)
                End If
        End Select

        Return dteOpposition
    End Function
    ''' <summary>
    ''' Compares trimmed, lower-cased country, number and kind code; every argument and the three
    ''' fields must be non-null. All three comparisons run because And does not short-circuit.
    ''' </summary>
    Public Function Equals(ByVal inCC As String,
                            ByVal inDocNo As String,
                            ByVal inKD As String) As Boolean

        Return (inCC.Trim.ToLower.Equals(CC.Trim.ToLower) And
                inDocNo.Trim.ToLower.Equals(DocNo.Trim.ToLower) And
                inKD.Trim.ToLower.Equals(KD.Trim.ToLower))

    End Function

    Public ReadOnly Property LegalStatusName() As String
        Get
            Return GetLsName(LegalStatus)
        End Get
    End Property

    Public ReadOnly Property LegalStatusColor() As System.Drawing.Color
        Get
            Return GetLsColor(LegalStatus)
        End Get
    End Property

    ''' <summary>
    ''' Maps a legal status to its localised name, lower-cased except for the utility-model name
    ''' when the selected language is DE; an unknown status falls back to the not-specified text.
    ''' </summary>
    Public Shared Function GetLsName(ByVal ls As LSType) As String
        If ls = LSType.notspecified Then Return LngSelect.ExtendedInterface.NotSpecified.ToLower
        If ls = LSType.published Then Return LngSelect.ExtendedInterface.Published.ToLower
        If ls = LSType.granted Then Return LngSelect.ExtendedInterface.Granted.ToLower
        If ls = LSType.dead Then Return LngSelect.ExtendedInterface.Dead.ToLower
        If ls = LSType.Utility Then
            If LngSelect.LocalisationDb.SelectedLng.ToUpper = "DE" Then
                Return LngSelect.ExtendedInterface.Utility
            Else
                Return LngSelect.ExtendedInterface.Utility.ToLower
            End If
        End If
        Return LngSelect.ExtendedInterface.NotSpecified.ToLower
    End Function

    ''' <summary>
    ''' Unmatched statuses get Gray, the same colour as notspecified.
    ''' </summary>
    Public Shared Function GetLsColor(ByVal ls As LSType) As System.Drawing.Color
        If ls = LSType.published Then Return System.Drawing.Color.Orange
        If ls = LSType.granted Then Return System.Drawing.Color.Green
        If ls = LSType.dead Then Return System.Drawing.Color.DarkRed
        If ls = LSType.Utility Then Return System.Drawing.Color.Blue
        If ls = LSType.notspecified Then Return System.Drawing.Color.Gray
        Return System.Drawing.Color.Gray
    End Function
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Ordering is reversed on Published: a member published later than other returns -1 and so
    ''' sorts before it, and equal dates give 0. other must not be Nothing.
    ''' </summary>
    Public Function CompareTo(ByVal other As SipPatentMember) As Integer Implements System.IComparable(Of SipPatentMember).CompareTo
        Dim res As Integer
        If other.Published > Me.Published Then
            res = 1
        ElseIf other.Published = Me.Published Then
            res = 0
        Else
            res = -1
        End If
        Return res
    End Function

#End Region
End Class
