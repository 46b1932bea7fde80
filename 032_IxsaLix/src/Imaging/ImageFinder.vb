' Groups True cells of a Boolean grid indexed (column, row), as GetBooleanArray produces, into
' bounding rectangles over runs of consecutive rows that contain any True cell. Each such row
' widens the current box to its first and last True column. The first row without any True cell
' closes the box, and a box still open after the last row is added at the end.
Namespace Imaging
    Public Class ImageFinder
        Public Shared Function Find(ByVal clrLst(,) As Boolean, ByVal w As Integer, ByVal h As Integer) As Rectangle()
            Dim rects As New List(Of Rectangle)
            Dim iStart As Integer = -1
            Dim iEnd As Integer = -1

            Dim jStart As Integer = -1
            Dim jEnd As Integer = -1

            For i As Integer = 0 To h - 1
                Dim ptXB As Integer = -1
                Dim ptXE As Integer = -1

                For j As Integer = 0 To w - 1
                    If (clrLst(j, i)) Then
                        If ptXB = -1 Then
                            ptXB = j
                        End If
                        If j > ptXE Then
                            ptXE = j
                        End If
                    End If
                Next

                If (ptXB > -1 And ptXE > -1) Then
                    If (iStart = -1) Then
                        iStart = i
                    End If
                    If (i > iEnd) Then
                        iEnd = i
                    End If
                    If (jStart > ptXB Or jStart = -1) Then
                        jStart = ptXB
                    End If
                    If (jEnd < ptXE) Then
                        jEnd = ptXE
                    End If
                Else
                    If (iStart > -1) Then
                        ' E.g. rows 2 to 4 with True cells spanning columns 3 to 7 give
                        ' Rectangle(3, 2, 5, 3); separate shapes that share rows merge into one
                        ' box.
                        rects.Add(New Rectangle(jStart, iStart, jEnd - jStart + 1, iEnd - iStart + 1))
                        iStart = -1
                        iEnd = -1
                        jStart = -1
                        jEnd = -1
                    End If
                End If
            Next

            If (iStart > -1) Then
                rects.Add(New Rectangle(jStart, iStart, jEnd - jStart + 1, iEnd - iStart + 1))
            End If

            Return rects.ToArray()
        End Function
    End Class
End Namespace
