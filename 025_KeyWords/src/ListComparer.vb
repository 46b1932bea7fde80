' Orders ListViewItem objects by their Text, ascending or descending as fixed at construction,
' through the non-generic IComparer interface.
Imports TextFormatting
Imports Utility
Imports SipMan
Imports INavOptions
Imports LngSelect
Imports StemmersNet
Imports System.Collections.Generic

Public Class ListComparer
    Implements IComparer
    Protected m_invert As Boolean

    Public Sub New(ByVal invert As Boolean)
        m_invert = invert
    End Sub

    ' Compare the item texts, in reverse order if inverted.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item1 As ListViewItem = CType(x, ListViewItem)
        Dim item2 As ListViewItem = CType(y, ListViewItem)
        ' Swapping the operands reverses the order: for "a" and "b", the normal call returns a
        ' negative value, the inverted call a positive one.
        If m_invert Then
            Return item2.Text.CompareTo(item1.Text)
        Else
            Return item1.Text.CompareTo(item2.Text)
        End If
    End Function 'Compare

End Class 'ListComparer
