''' <summary>
''' Orders Segment objects by their Name after converting both names to upper case, so names that
''' differ only in letter case sort together.
''' </summary>
Public Class SegmentComparer
    Implements IComparer(Of Segment)

    Public Function Compare(x As Segment, y As Segment) As Integer Implements IComparer(Of Segment).Compare
        If x.Name.ToUpper > y.Name.ToUpper Then
            Return 1
        ElseIf y.Name.ToUpper > x.Name.ToUpper Then
            Return -1
        Else
            ' Names equal after upper-casing count as equal here.
            Return 0
        End If
    End Function
End Class
