''' <summary>
''' Sorts an IPCItem array in place by key parts, passing a private comparer to Array.Sort. The
''' comparer checks parts 1 to 10 in order and returns the first non-zero result. Items that differ
''' only in parts 11 to 15 therefore compare as equal, and their order after sorting is not fixed.
''' </summary>
Public Class IPCItemSorter

  Private Class IPCItemComparer
    Inherits Comparer(Of IPCItem)

    Public Overrides Function Compare(ByVal x As IPCItem, _
      ByVal y As IPCItem) As Int32

      Return CompareItems(x, y)

    End Function

    Private Function CompareItems(ByVal itm1 As IPCItem, _
      ByVal itm2 As IPCItem) As Int32
      Dim ret As Integer = 0
      Dim c As Int32
      For c = 1 To 10
        ret = CompareIPCClass(c, itm1, itm2)
        If ret <> 0 Then
          Exit For
        End If
      Next
      Return ret
    End Function

    ''' <summary>
    ''' Numeric parts 2, 4, 5, 7 and 9 compare as integers, so an absent -1 sorts before 0 and every
    ''' positive value. Text parts 1, 3, 6, 8 and 10 use String.CompareTo, which is
    ''' culture-sensitive.
    ''' </summary>
    Private Function CompareIPCClass(ByVal c As Int32, ByVal itm1 As IPCItem, _
                            ByVal itm2 As IPCItem) As Int32
      Dim ret As Integer = 0
      If c = 2 Or c = 4 Or c = 5 Or c = 7 Or c = 9 Then
        Dim i1, i2 As Int32
        i1 = -1
        i2 = -1
        If c = 2 Then
          i1 = itm1.C2
          i2 = itm2.C2
        End If
        If c = 4 Then
          i1 = itm1.C4
          i2 = itm2.C4
        End If
        If c = 5 Then
          i1 = itm1.C5
          i2 = itm2.C5
        End If
        If c = 7 Then
          i1 = itm1.C7
          i2 = itm2.C7
        End If
        If c = 9 Then
          i1 = itm1.C9
          i2 = itm2.C9
        End If
        Return i1.CompareTo(i2)
      Else
        Dim s1, s2 As String
        s1 = ""
        s2 = ""
        If c = 1 Then
          s1 = itm1.C1
          s2 = itm2.C1
        End If
        If c = 3 Then
          s1 = itm1.C3
          s2 = itm2.C3
        End If
        If c = 6 Then
          s1 = itm1.C6
          s2 = itm2.C6
        End If
        If c = 8 Then
          s1 = itm1.C8
          s2 = itm2.C8
        End If
        If c = 10 Then
          s1 = itm1.C10
          s2 = itm2.C10
        End If

        Return s1.CompareTo(s2)
      End If
    End Function

  End Class

  Public Sub New()
  End Sub

  Public Sub SortIPCList(ByRef ipcList() As IPCItem)
    Array.Sort(ipcList, New IPCItemComparer)
  End Sub

End Class
