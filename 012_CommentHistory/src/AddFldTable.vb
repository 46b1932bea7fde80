Imports SipServerComm
Imports IxsaLix.Types

''' <summary>
''' The additional fields of one document as a table of one row: a column per field, the cell holds
''' the document's value. Edited cells are kept until Save sends them to the server.
''' </summary>
Public Class AddFldTable
    Inherits UserControl

    Public Event SomethingChaged()

    Private WithEvents meGrid As New DataGridView
    Private meChanged As New List(Of String)
    Private meDistinctVal As New Dictionary(Of Int64, List(Of String))
    Private meClearing As Boolean = False

    Public Sub New()
        meGrid.Dock = DockStyle.Fill
        meGrid.AllowUserToAddRows = False
        meGrid.AllowUserToDeleteRows = False
        meGrid.AllowUserToResizeRows = False
        meGrid.RowHeadersVisible = False
        meGrid.BackgroundColor = Color.White
        meGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Controls.Add(meGrid)
    End Sub

    ''' <summary>
    ''' Flat headers are drawn in the grid's own style instead of the system's visual style.
    ''' </summary>
    Public Property MakeHeaderFlat() As Boolean
        Get
            Return Not meGrid.EnableHeadersVisualStyles
        End Get
        Set(ByVal value As Boolean)
            meGrid.EnableHeadersVisualStyles = Not value
        End Set
    End Property

    ''' <summary>
    ''' Loads the values already used in each field of the user, offered while a cell is edited.
    ''' </summary>
    Public Sub InitServer(ByVal usrId As Int64)
        meDistinctVal = InAdditionalField.GetFldDistinctVal(usrId)
    End Sub

    Public Sub AddColumn(ByVal key As String, ByVal name As String, ByVal width As Integer)
        Dim col As New DataGridViewTextBoxColumn
        col.Name = key
        col.HeaderText = name
        col.Width = width
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        meGrid.Columns.Add(col)
    End Sub

    ''' <summary>
    ''' DockStyle.Fill lets the column take the width the others leave.
    ''' </summary>
    Public Sub SetColDock(ByVal key As Int64, ByVal dock As DockStyle)
        If meGrid.Columns.Contains(key.ToString) AndAlso dock = DockStyle.Fill Then
            meGrid.Columns(key.ToString).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If
    End Sub

    ''' <summary>
    ''' Creates the row of values, once the columns are added.
    ''' </summary>
    Public Sub InitItems()
        meGrid.Rows.Clear()
        If meGrid.Columns.Count > 0 Then meGrid.Rows.Add()
    End Sub

    ''' <summary>
    ''' Empties every cell and forgets the edits.
    ''' </summary>
    Public Sub Clear()
        meClearing = True
        For Each row As DataGridViewRow In meGrid.Rows
            For Each cell As DataGridViewCell In row.Cells
                cell.Value = Nothing
            Next
        Next
        meClearing = False
        meChanged.Clear()
    End Sub

    ''' <summary>
    ''' Sends the edited values of the document to the server. chng gets the values sent; the result
    ''' is False when the server refused one of them.
    ''' </summary>
    Public Function Save(ByVal docId As Int64, ByVal memId As Int64, ByVal usrId As Int64, ByRef chng As AdditionalFieldDataList) As Boolean
        Dim ok As Boolean = True
        Dim addFld As New InAdditionalField
        chng = New AdditionalFieldDataList
        For Each key As String In meChanged
            Dim val As String = CStr(meGrid.Rows(0).Cells(key).Value)
            If val Is Nothing Then val = ""
            Dim msg As String = ""
            If addFld.SetFieldValue(usrId, docId, CLng(key), val, msg) Then
                chng.Add(New AdditionalFieldData(CLng(key), val, docId, memId, New User(usrId, ""), Date.Now))
            Else
                ok = False
            End If
        Next
        meChanged.Clear()
        Return ok
    End Function

    Private Sub meGrid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles meGrid.CellValueChanged
        ' Only the user's edits count, not values set by Clear.
        If e.RowIndex < 0 OrElse meClearing Then Return
        Dim key As String = meGrid.Columns(e.ColumnIndex).Name
        If Not meChanged.Contains(key) Then meChanged.Add(key)
        RaiseEvent SomethingChaged()
    End Sub

    Private Sub meGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles meGrid.EditingControlShowing
        Dim txt As TextBox = TryCast(e.Control, TextBox)
        Dim fldId As Int64 = CLng(meGrid.CurrentCell.OwningColumn.Name)
        If txt IsNot Nothing AndAlso meDistinctVal.ContainsKey(fldId) Then
            txt.AutoCompleteCustomSource.Clear()
            txt.AutoCompleteCustomSource.AddRange(meDistinctVal(fldId).ToArray)
            txt.AutoCompleteSource = AutoCompleteSource.CustomSource
            txt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        End If
    End Sub

End Class
