''' <summary>
''' Returns the family members as an array ordered by PatentComparer for the given column and
''' direction, copied from the dictionary's values so the dictionary itself is not reordered.
''' </summary>
Public Class FamilySorter

    Public Shared Function Sort(ByVal patLst As Dictionary(Of Long, SipServerComm.SipPatentMember), _
    ByVal sortId As Integer, _
    ByVal order As System.Windows.Forms.SortOrder) As SipServerComm.SipPatentMember()
        Dim pArr() As SipServerComm.SipPatentMember = DictToArr(patLst)

        ' Array.Sort is not stable, so members with equal keys may come out in any order.
        Array.Sort(pArr, New PatentComparer(sortId, order))
        Return pArr
    End Function

    Private Shared Function DictToArr(ByVal patLst As Dictionary(Of Long, SipServerComm.SipPatentMember)) As SipServerComm.SipPatentMember()
        Dim patValLst As New List(Of SipServerComm.SipPatentMember)

        For Each v As SipServerComm.SipPatentMember In patLst.Values
            patValLst.Add(v)
        Next

        Return patValLst.ToArray
    End Function
End Class
