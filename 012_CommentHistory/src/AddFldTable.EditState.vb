''' <summary>
''' The members of AddFldTable that frmCmt uses: the values of the document shown in the row, and
''' the state of the user's edits.
''' </summary>
Partial Public Class AddFldTable

    ''' <summary>
    ''' True while an edit is waiting for Save.
    ''' </summary>
    Public ReadOnly Property SomethingChanged() As Boolean
        Get
            Return meChanged.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' False forgets the edits, so the next Save sends nothing.
    ''' </summary>
    Public Sub SetChanged(ByVal changed As Boolean)
        If Not changed Then meChanged.Clear()
    End Sub

    ''' <summary>
    ''' Shows the value of a field; this is no edit of the user.
    ''' </summary>
    Public Sub SetText(ByVal key As String, ByVal txt As String)
        If meGrid.Rows.Count = 0 OrElse Not meGrid.Columns.Contains(key) Then Return
        meClearing = True
        meGrid.Rows(0).Cells(key).Value = txt
        meClearing = False
    End Sub

End Class
