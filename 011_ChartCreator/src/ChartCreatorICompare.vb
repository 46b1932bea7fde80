' Holds comparers that sort chart data. Three of them put entries with the larger cumulated total
' over all years first. The year comparer sorts years in ascending order instead.
Imports IxsaLix.Types.Analyse
Public Class ChartCreatorICompare

    Public Class SegmentEntryComparer
        Implements IComparer(Of SegmentEntry)

        ''' <summary>
        ''' Sorts in descending order of the all-years total. Equal totals return 0, so ties keep no
        ''' guaranteed order under an unstable sort such as List.Sort.
        ''' </summary>
        Public Function Compare(x As SegmentEntry, y As SegmentEntry) As Integer Implements IComparer(Of SegmentEntry).Compare

            ' For example, if x totals 5 and y totals 3, the result is -1, so x sorts ahead of y.
            If (x.GetAllYearsCummulated > y.GetAllYearsCummulated) Then
                Return -1
            End If

            If (y.GetAllYearsCummulated > x.GetAllYearsCummulated) Then
                Return 1
            End If

            Return 0
        End Function
    End Class

    Public Class AppEtyComparer
        Implements IComparer(Of AppPerYearAppEntry)

        ''' <summary>
        ''' Uses the same descending total rule as SegmentEntryComparer, here for per-year app
        ''' entries.
        ''' </summary>
        Public Function Compare(x As AppPerYearAppEntry, y As AppPerYearAppEntry) As Integer Implements IComparer(Of AppPerYearAppEntry).Compare

            If (x.GetAllYearsCummulated > y.GetAllYearsCummulated) Then
                Return -1
            End If

            If (y.GetAllYearsCummulated > x.GetAllYearsCummulated) Then
                Return 1
            End If

            Return 0
        End Function
    End Class

    Public Class EvEtyYearComparer
        Implements IComparer(Of EvEntry.EvEntryYears)

        ''' <summary>
        ''' Sorts ascending by year, so with years 2 and 1, y comes first.
        ''' </summary>
        Public Function Compare(x As EvEntry.EvEntryYears, y As EvEntry.EvEntryYears) As Integer Implements IComparer(Of EvEntry.EvEntryYears).Compare

            If x.year < y.year Then
                Return -1
            End If

            If y.year < x.year Then
                Return 1
            End If

            Return 0
        End Function
    End Class

    Public Class EvEntryComparer
        Implements IComparer(Of EvEntry)

        ''' <summary>
        ''' Sorts descending by total, like the other entry comparers.
        ''' </summary>
        Public Function Compare(x As EvEntry, y As EvEntry) As Integer Implements IComparer(Of EvEntry).Compare
            If x.GetAllYearsCummulated > y.GetAllYearsCummulated Then
                Return -1
            End If

            If y.GetAllYearsCummulated > x.GetAllYearsCummulated Then
                Return 1
            End If

            Return 0
        End Function
    End Class

End Class
