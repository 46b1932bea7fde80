' Orders patent family members by one column for Array.Sort in FamilySorter. Each built-in column
' compares its own member value. Any other sort id is treated as an additional field id, and the
' members' string values for that field are compared.
Imports System.Windows.Forms
Imports SipServerComm
Public Class PatentComparer
    Implements IComparer(Of SipPatentMember)

    Private mSortId As Integer = 1
    Private mOrder As SortOrder = SortOrder.Ascending


    Public Sub New(ByVal sortId As Integer, ByVal order As SortOrder)
        mSortId = sortId
        mOrder = order
    End Sub

    Public Function Compare(ByVal x As SipServerComm.SipPatentMember, ByVal y As SipServerComm.SipPatentMember) As Integer Implements System.Collections.Generic.IComparer(Of SipServerComm.SipPatentMember).Compare
        ' Descending order swaps the operands instead of negating the result, so every branch
        ' below serves both directions.
        Dim px As SipPatentMember = IIf(mOrder = SortOrder.Ascending, x, y), py As SipPatentMember = IIf(mOrder = SortOrder.Ascending, y, x)

        If mSortId = Column.Doc Then
            Return px.FullName.CompareTo(py.FullName)
        ElseIf mSortId = Column.AppNo Then
            Return px.AppNo.CompareTo(py.AppNo)
        ElseIf mSortId = Column.LS Then
            Return px.LegalStatus.CompareTo(py.LegalStatus)
        ElseIf mSortId = Column.Pub Then
            Return px.Published.CompareTo(py.Published)
        ElseIf mSortId = Column.Filed Then
            Return px.Filed.CompareTo(py.Filed)
        Else
            ' A member without the field compares as an empty string, so it sorts first in
            ' ascending order.
            Return GetPatAddFldVal(px).CompareTo(GetPatAddFldVal(py))
        End If
    End Function

    ''' <summary>
    ''' Returns the first entry for the sort field id. Unlike GetFieldData in FamilyRTFTable, it
    ''' does not filter by document id.
    ''' </summary>
    Private Function GetPatAddFldVal(ByVal pat As SipPatentMember) As String
        For Each v As AdditionalFieldData In pat.AddFldData
            If v.FldId = mSortId Then
                Return v.Value
            End If
        Next
        Return ""
    End Function

End Class
