Namespace Types.Analyse
    ''' <summary>
    ''' A named, id-tagged entry whose per-year counts are kept in years and totalled on demand by
    ''' the property below.
    ''' </summary>
    Public Class AppPerYearAppEntry
        Public nme As String
        Public atid As Long
        ''' <summary>
        ''' Created empty with each instance, so the total reads 0 until entries are added.
        ''' </summary>
        Public years As New List(Of AppPerYearYearEntry)
        ''' <summary>
        ''' Sums the year counts again on every read. An empty list gives 0.
        ''' </summary>
        Public ReadOnly Property GetAllYearsCummulated() As Long
            Get
                Dim cnt As Long = 0
                Dim yrEty As AppPerYearAppEntry.AppPerYearYearEntry
                For Each yrEty In years
                    cnt = cnt + yrEty.cnt
                Next
                Return cnt
            End Get
        End Property
        Public Class AppPerYearYearEntry
            Public year As Long
            Public cnt As Long
        End Class
    End Class
    ''' <summary>
    ''' Holds one year's country counts; maximum stays 0 until findMax runs, so call findMax only
    ''' after ccLst is filled and the wanted entries have use set.
    ''' </summary>
    Public Class CountriesPerYearsYear
        Public year As Integer
        Public ccLst As New List(Of CountriesPerYearCountry)
        Public maximum As Integer
        ''' <summary>
        ''' Counts only entries with use set. maximum is not reset here: it starts from its current
        ''' value (0 for a new object) and only rises.
        ''' </summary>
        Public Sub findMax()
            Dim ety As CountriesPerYearCountry
            For Each ety In ccLst
                If ety.use Then
                    ' Example: entries with cnt 5 (use True) and 9 (use False) leave maximum at 5;
                    ' a later call after adding cnt 3 keeps 5.
                    If maximum < ety.cnt Then maximum = ety.cnt
                End If
            Next
        End Sub
        Public Class CountriesPerYearCountry
            Public ccId As Short
            Public cnt As Integer
            Public ccNme As String
            ''' <summary>
            ''' Defaults to False, so a new country is ignored by findMax until use is set True.
            ''' </summary>
            Public use As Boolean = False
        End Class
    End Class
    ''' <summary>
    ''' Has the same three fields as CountriesPerYearCountry but no use flag, so it carries no
    ''' selection state.
    ''' </summary>
    Public Class CountrySimple
        Public ccId As Short
        Public cnt As Integer
        Public ccNme As String
    End Class
    Public Class LegalStatusEntry
        Public Published As Long
        Public Granted As Long
        Public Dead As Long 'revoked + null
        Public Utility As Long
    End Class
    Public Class YearAnaliseEntry
        Public year As Short
        Public cnt As Long
    End Class
    ''' <summary>
    ''' Holds a segment total beside its status counts; nothing here keeps cnt equal to the sum of
    ''' dead, granted, pub and utility.
    ''' </summary>
    Public Class SegmentEntryWithRs
        Public sgtId As Long
        Public sgtNme As String
        Public cnt As Long
        Public dead As Long
        Public granted As Long
        Public pub As Long
        Public utility As Long
    End Class
    Public Class SegmentEntry
        Public sgtId As Long
        Public sgtNme As String
        ''' <summary>
        ''' Created empty, so GetAllYearsCummulated returns 0 for a new segment.
        ''' </summary>
        Public years As New List(Of SegmentEntryYearCnt)
        Public Class SegmentEntryYearCnt
            Public year As Short
            Public cnt As Integer
        End Class
        ''' <summary>
        ''' Adds Integer year counts into a Long, so the total may exceed the Integer range.
        ''' </summary>
        Public ReadOnly Property GetAllYearsCummulated() As Long
            Get
                Dim cnt As Long = 0
                Dim yrEty As SegmentEntry.SegmentEntryYearCnt
                For Each yrEty In years
                    ' Example: two years of 2,000,000,000 give 4,000,000,000, above the Integer
                    ' maximum but valid in the Long total.
                    cnt = cnt + yrEty.cnt
                Next
                Return cnt
            End Get
        End Property
    End Class
    Public Class EvEntry
        Public nme As String
        Public cnt As Long
        ''' <summary>
        ''' Separate from cnt above; GetAllYearsCummulated reads only this list.
        ''' </summary>
        Public years As New List(Of EvEntryYears)
        ''' <summary>
        ''' Reads only the year entries, not the separate cnt field, so the two values can differ.
        ''' </summary>
        Public ReadOnly Property GetAllYearsCummulated() As Long
            Get
                Dim cnt As Long = 0
                Dim yrEty As EvEntry.EvEntryYears
                For Each yrEty In years
                    cnt = cnt + yrEty.cnt
                Next
                Return cnt
            End Get
        End Property
        Public Class EvEntryYears
            Public cnt As Long
            Public year As Long
        End Class
    End Class
    Public Class ClassPerYearEty
        Public id As Long
        Public years As New List(Of IpcYearEty)
        ''' <summary>
        ''' Defaults to False, like the country entries, so a class counts as unselected until use
        ''' is set True.
        ''' </summary>
        Public use As Boolean = False
        Public Class IpcYearEty
            Public year As Short
            Public cnt As Long
        End Class
        ''' <summary>
        ''' Walks years on each read and adds the counts; an empty list gives 0, and adding years
        ''' changes the next result.
        ''' </summary>
        Public ReadOnly Property GetAllYearsCummulated() As Long
            Get
                Dim cnt As Long = 0
                Dim yrEty As IpcYearEty
                For Each yrEty In years
                    cnt = cnt + yrEty.cnt
                Next
                Return cnt
            End Get
        End Property
    End Class
    ''' <summary>
    ''' A flat class record; Cnt, MaxVal and Use are only stored here and are set by callers, not
    ''' derived in this type.
    ''' </summary>
    Public Class ClassEty
        Public IpcId As Long
        Public IpcText As String
        Public IpcName As String
        Public Cnt As Long
        Public MaxVal As Long
        Public Use As Boolean
    End Class
    Public Class FamYear
        Public FamId As Long
        Public PrioYear As Short
    End Class
    Public Class ClassificationExport
        Public Cls As String
        Public Dsc As String
        Public Cnt As Long
        ''' <summary>
        ''' TotalCnt is text while Cnt is a Long, so no arithmetic or conversion links the two
        ''' inside this class.
        ''' </summary>
        Public TotalCnt As String
    End Class
    Public Class Options
        Public nme As String
        Public id As Long
        Public hex As String
    End Class
End Namespace
