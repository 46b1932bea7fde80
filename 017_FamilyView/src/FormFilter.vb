' Lets the user pick documents from a full grid (lstAllDcmnts) into a selection grid
' (lstSlctDcmnts) and reports the picked document ids through sendDocIds. At Load each row of the
' full grid is bound to the id at the same position in the constructor's list. Adding a document
' hides that original row and inserts a text copy into the selection grid; removing it deletes the
' copy and shows the original again. Two dictionaries keyed by document id link the pair,
' m_dic_InitRowsSet to the originals and m_dic_InitRowsTop to the copies, and every move must keep
' them in step. Buttons, double-clicks and drag and drop all run the same hide-copy or show-delete
' sequence.
Imports IxsaLix.Diagnostics
Imports IxsaLix.Forms
Public Class FormFilter

    ''' <summary>
    ''' Raised by OK with the ids of every row in the selection grid (lst) and the ids
    ''' GetRepresentative finds among them (rprsnt_lst).
    ''' </summary>
    Event sendDocIds(ByVal lst As List(Of Long), ByVal rprsnt_lst As List(Of Long))

    Dim frmView As FormView
    ''' <summary>
    ''' Document ids in the same order as the rows of lstAllDcmnts, since Load pairs them by
    ''' position.
    ''' </summary>
    Dim m_docid_lst As New List(Of Long)
    ''' <summary>
    ''' Id to original row of lstAllDcmnts, filled once at Load and only read afterwards; removals
    ''' use it to find which row to show again.
    ''' </summary>
    Dim m_dic_InitRowsSet As New Dictionary(Of Long, DataGridViewRow)
    ''' <summary>
    ''' Id to the copied row now in lstSlctDcmnts. InsertRows adds entries, RemoveRows and
    ''' RemoveRowsButton drop them, and its keys are what OK reports.
    ''' </summary>
    Dim m_dic_InitRowsTop As New Dictionary(Of Long, DataGridViewRow)
    ''' <summary>
    ''' One "CC,KD,text" string per add action, holding the search boxes as they were at that
    ''' moment, read back by GetRepresentative.
    ''' </summary>
    Dim m_representative As New List(Of String)
    ''' <summary>
    ''' Snapshot of the selection grid's dragged rows, taken in its PreDragDrop and used when they
    ''' land on the full grid.
    ''' </summary>
    Dim m_topLstSelRows As InitGridRowManager
    ''' <summary>
    ''' Snapshot of the full grid's dragged rows, taken in its PreDragDrop and inserted when they
    ''' land on the selection grid.
    ''' </summary>
    Dim m_ccListSelRows As InitGridRowManager
    Dim m_topListMaxId As Long
    Dim m_srchCC As TextBox
    Dim m_srchKd As TextBox
    Dim m_srchTxt As TextBox
    Dim m_srchTitle As TextBox
    Dim Control As Object
    ''' <summary>
    ''' lst must list one id per row that lstAllDcmnts will hold at Load, in the same order.
    ''' </summary>
    Public Sub New(ByVal lst As List(Of Long))

        InitializeComponent()
        m_docid_lst = lst
       
    End Sub

    Private Sub formFilter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim idx As Integer = 0

        lstAllDcmnts.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        lstAllDcmnts.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        ' Column 2 takes the remaining width, while columns 0 and 1 keep the fixed width of 60 set
        ' below.
        lstAllDcmnts.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        lstSlctDcmnts.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        lstSlctDcmnts.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        lstSlctDcmnts.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Me.Text = LngSelect.LocalisationDb.GetLng(7003)

        lstAllDcmnts.Columns(0).Width = 60
        lstAllDcmnts.Columns(1).Width = 60
        lstSlctDcmnts.Columns(0).Width = 60
        lstSlctDcmnts.Columns(1).Width = 60
       
        Try
            ' The Count check fills the map only once. Row n is keyed by m_docid_lst(n), e.g. ids
            ' {7, 3} map the first row to 7 and the second to 3.
            If m_dic_InitRowsSet.Count = 0 Then
                For Each row As DataGridViewRow In lstAllDcmnts.RowsOrg
                    row.Visible = False
                    m_dic_InitRowsSet.Add(m_docid_lst(idx), row)
                    row.Visible = True
                    idx += 1
                Next
            End If
        Catch ex As Exception
            ' If the id list is shorter than the row list, the indexer throws here, and the map
            ' keeps only the rows paired before that point.
            ErrorReporting.ReportError(ex)
            
        End Try
        
    End Sub

    Private Sub txtSrchCC_TextChanged(sender As Object, e As EventArgs) Handles txtSrchCC.TextChanged
        SetVisible()
    End Sub

    Private Sub txtSrchKD_TextChanged(sender As Object, e As EventArgs) Handles txtSrchKD.TextChanged
        SetVisible()
    End Sub

    Private Sub txtSearchTxt_TextChanged(sender As Object, e As EventArgs) Handles txtSearchTxt.TextChanged
        SetVisible()
    End Sub

    Private Sub txtSrchTitle_TextChanged(sender As Object, e As EventArgs)
        SetVisible()
    End Sub

    ''' <summary>
    ''' Recomputes which rows of the full grid are shown from scratch: rows already copied to the
    ''' selection grid are hidden, then rows failing any search box are hidden.
    ''' </summary>
    Private Sub SetVisible()

        Dim KeyValuePair_DicInitRowsTop As KeyValuePair(Of Long, DataGridViewRow)
        Dim KeyValuePair_DicInitRowsSet As KeyValuePair(Of Long, DataGridViewRow)
        Dim searchBoxes As New List(Of TextBox)
        Dim cellIdx As Integer = 0
        Dim rowIdx As Integer = 0

        searchBoxes.Add(txtSrchCC)
        searchBoxes.Add(txtSrchKd)
        searchBoxes.Add(txtSearchTxt)

        ' Showing every row first lets a row hidden by an earlier, longer search reappear when the
        ' text is shortened.
        For Each row As DataGridViewRow In lstAllDcmnts.RowsOrg
            row.Visible = True
        Next

        Try
            ' rowIdx counts map entries in the order Load added them and serves as the row
            ' position for the text test. The already-selected test instead uses the row's own
            ' Index.
            For Each KeyValuePair_DicInitRowsSet In m_dic_InitRowsSet
                'Hide rows that are already selected
                For Each KeyValuePair_DicInitRowsTop In m_dic_InitRowsTop
                    If KeyValuePair_DicInitRowsSet.Key.Equals(KeyValuePair_DicInitRowsTop.Key) Then
                        lstAllDcmnts.RowsOrg(KeyValuePair_DicInitRowsSet.Value.Index).Visible = False
                    End If
                Next

                'Set string search results invisible
                For Each searchBox As TextBox In searchBoxes
                    ' Box n is tested against column n: CC against 0, KD against 1, free text
                    ' against 2, so searchBoxes must keep this order. The test is a case-insensitive
                    ' substring, an empty box passes every row, and failing any box hides the row.
                    ' For example, "ep" keeps both "EP" and "SEP".
                    If InStr(lstAllDcmnts.RowsOrg(rowIdx).Cells(cellIdx).Value, searchBox.Text, CompareMethod.Text) > 0 Or searchBox.Text = "" Then
                    Else
                        lstAllDcmnts.RowsOrg(rowIdx).Visible = False
                    End If
                    cellIdx += 1
                Next
                ' Reset so the next row starts again with the CC box against column 0.
                cellIdx = 0
                rowIdx += 1
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
        
    End Sub

    ''' <summary>
    ''' Returns the id-to-row pairs of m_dic_InitRowsSet whose row is one of slctRows, matched by
    ''' reference. Order follows the map, not slctRows, and rows not in the map are dropped.
    ''' </summary>
    Private Function InitSlctRowsSet(ByVal slctRows) As Object
        Dim dict As New Dictionary(Of Long, DataGridViewRow)
        For Each initBase As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsSet
            For Each initRow In slctRows
                If initBase.Value.Equals(initRow) Then
                    dict.Add(initBase.Key, initBase.Value)
                End If
            Next
        Next
        Return dict
    End Function

    ''' <summary>
    ''' Same matching as InitSlctRowsSet, but against the copied rows in m_dic_InitRowsTop.
    ''' </summary>
    Private Function InitSlctRowsTop(ByVal slctRows) As Object
        Dim dict As New Dictionary(Of Long, DataGridViewRow)
        For Each initBase As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
            For Each initRow In slctRows
                If initBase.Value.Equals(initRow) Then
                    dict.Add(initBase.Key, initBase.Value)
                End If
            Next
        Next
        Return dict
    End Function

    ''' <summary>
    ''' Deselects selected rows that the search has hidden, so add actions act only on rows the user
    ''' can see.
    ''' </summary>
    Private Function GetVisibleRows()

        For Each row As DataGridViewRow In lstAllDcmnts.SelectedRows
            If row.Visible = False Then
                row.Selected = False
            End If
        Next

        Return lstAllDcmnts.SelectedRows
    End Function

    ''' <summary>
    ''' Selects every visible row of dgv and returns the selection, so the "all" actions mean all
    ''' rows the current filter shows.
    ''' </summary>
    Private Function GetVisibleRowsOrg(ByVal dgv As IxsaLix.Controls.SipExtendedView)

        For Each row As DataGridViewRow In dgv.RowsOrg
            If row.Visible = True Then
                row.Selected = True
            End If
        Next
        Return dgv.SelectedRows
    End Function

    Private Sub lstAllDcmnts_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstAllDcmnts.CellClick
        ' Clicking in one grid clears the other grid's selection, so only one grid holds a
        ' selection at a time.
        If lstAllDcmnts.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In lstSlctDcmnts.RowsOrg
                row.Selected = False
            Next
        End If
    End Sub
    'Doubleclick elements of the all document list and copy it in the selection list
    Private Sub lstAllDcmnts_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstAllDcmnts.CellDoubleClick
        Dim slctRows As New ArrayList

        ' Hides the chosen visible originals, maps them to their ids, appends text copies at the
        ' end of the selection grid and selects those copies.
        slctRows = SetRowsVisible(lstAllDcmnts.RowsOrg, GetVisibleRows(), False)
        setSelection(lstSlctDcmnts, InsertRows(lstSlctDcmnts, New InitGridRowManager(InitSlctRowsSet(slctRows)), lstSlctDcmnts.Rows.Count, True))
        ' Records the search that produced this add for GetRepresentative. Three boxes joined by
        ' two commas always give at least three parts when split.
        m_representative.Add(txtSrchCC.Text + "," + txtSrchKD.Text + "," + txtSearchTxt.Text)
        lstAllDcmnts.ClearSelection()
    End Sub

    Private Sub lstAllDcmnts_DragDrop(sender As Object, e As DragEventArgs) Handles lstAllDcmnts.DragDrop

        Try
            ' Acts whenever the selection grid has set a drag snapshot. It shows the originals
            ' again, then deletes the copies and their ids.
            If m_topLstSelRows IsNot Nothing Then
                SetRowsVisibleTop(m_topLstSelRows.Rows)
                RemoveRows(lstSlctDcmnts.RowsOrg, m_topLstSelRows.Rows)
            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        ' Shown rows come back in column 0 order rather than where they were.
        lstAllDcmnts.Sort(lstAllDcmnts.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    Private Sub lstAllDcmnts_DragEnter(sender As Object, e As DragEventArgs) Handles lstAllDcmnts.DragEnter
        ' Accepting every effect lets drops from either grid reach DragDrop.
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub lstAllDcmnts_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects, control As Boolean, shift As Boolean, alt As Boolean) Handles lstAllDcmnts.PreDragDrop
        ' The "sender" tag tells the selection grid's drop that the data came from this grid.
        CType(data, DataObject).SetData("sender", "ctrlDgvSet")
        m_ccListSelRows = New InitGridRowManager(InitSlctRowsSet(GetVisibleRows))
    End Sub

    Private Sub lstSlctDcmnts_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstSlctDcmnts.CellClick
        If lstSlctDcmnts.SelectedRows.Count > 0 Then
            For Each row As DataGridViewRow In lstAllDcmnts.RowsOrg
                row.Selected = False
            Next
        End If
    End Sub

    Private Sub lstSlctDcmnts_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles lstSlctDcmnts.CellDoubleClick
        setSelection(lstAllDcmnts, SetRowsVisibleTopButton(lstSlctDcmnts.SelectedRows))
        RemoveRowsButton(lstSlctDcmnts.RowsOrg, lstSlctDcmnts.SelectedRows)
        lstAllDcmnts.ClearSelection()
    End Sub

    Private Sub lstSlctDcmnts_DragDrop(sender As Object, e As DragEventArgs) Handles lstSlctDcmnts.DragDrop
        Try
            Dim rowIdx As Integer
            Dim p As Point
            p = lstSlctDcmnts.PointToClient(New Point(e.X, e.Y))
            rowIdx = GetRowsFromPoint(p.X, p.Y)
            ' Only drags tagged "ctrlDgvSet" by the full grid's PreDragDrop are inserted; anything
            ' else still gets the sort in Finally.
            If e.Data.GetDataPresent("sender") AndAlso e.Data.GetData("sender").ToString.ToLower.Equals("ctrldgvset") Then

                ' A drop below the last row, or away from any row, gives -1 and appends at the
                ' end. A drop on row 2 inserts before it.
                If rowIdx = -1 Then rowIdx = lstSlctDcmnts.Rows.Count

                SetRowsVisible(lstAllDcmnts.RowsOrg, lstAllDcmnts.SelectedRows, False)
                ' Inserts copies of the snapshot taken at drag start, placed from the drop
                ' position onwards.
                setSelection(lstSlctDcmnts, InsertRows(lstSlctDcmnts, m_ccListSelRows, rowIdx, True))

                m_representative.Add(txtSrchCC.Text + "," + txtSrchKD.Text + "," + txtSearchTxt.Text)

                lstAllDcmnts.ClearSelection()

            End If

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        Finally
            ' Runs even when the drop was rejected or failed, so the full grid always ends sorted
            ' by column 0.
            lstAllDcmnts.Sort(lstAllDcmnts.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the row index under the client point in lstSlctDcmnts, or -1 if no row is there.
    ''' </summary>
    Private Function GetRowsFromPoint(ByVal x As Integer, ByVal y As Integer)

        Dim hit As DataGridView.HitTestInfo
        hit = lstSlctDcmnts.HitTest(x, y)
        Return hit.RowIndex
    End Function

    Private Sub lstSlctDcmnts_DragEnter(sender As Object, e As DragEventArgs) Handles lstSlctDcmnts.DragEnter
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub lstSlctDcmnts_PreDragDrop(ByRef data As Object, ByRef allowedEffects As DragDropEffects, control As Boolean, shift As Boolean, alt As Boolean) Handles lstSlctDcmnts.PreDragDrop
        CType(data, DataObject).SetData("sender", "ctrlDgvTop")
        ' Snapshot of the dragged copies with their ids, used by the full grid's DragDrop to show
        ' the originals and delete the copies.
        m_topLstSelRows = New InitGridRowManager(InitSlctRowsTop(lstSlctDcmnts.SelectedRows))
    End Sub

    ''' <summary>
    ''' Replaces ctrl's selection with exactly the given rows; rows must yield DataGridViewRow
    ''' items.
    ''' </summary>
    Public Sub setSelection(ByVal ctrl, ByVal rows)
        ctrl.ClearSelection()
        For Each row As DataGridViewRow In rows
            row.Selected = True
        Next
    End Sub

    Public Sub TopSetSelection(ByVal ctrl, ByVal rows)
        ctrl.ClearSelection()
        For Each rowItem In rows.values
            rowItem.value.Selected = True
        Next

    End Sub

    ''' <summary>
    ''' Sets Visible on each row of setRows that is one of rowToSet (by reference) and returns those
    ''' rows in rowToSet order. No row of setRows stays selected on return. On an exception the rows
    ''' matched so far are returned.
    ''' </summary>
    Public Function SetRowsVisible(ByVal setRows As DataGridViewRowCollection, ByVal rowToSet As Object, ByVal isVisible As Boolean) As ArrayList
        Dim visibleSelRows As New ArrayList
        Try

            For Each allRow As DataGridViewRow In setRows
                allRow.Selected = True
            Next
            For Each row As DataGridViewRow In rowToSet
                For Each allRow As DataGridViewRow In setRows
                    If allRow.Equals(row) Then
                        allRow.Visible = isVisible
                        visibleSelRows.Add(allRow)
                    End If
                Next
            Next
            For Each allRow As DataGridViewRow In setRows
                allRow.Selected = False
            Next
            Return visibleSelRows

        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return visibleSelRows
        End Try
        
    End Function

    ''' <summary>
    ''' For each dragged copy, finds its id in m_dic_InitRowsTop and shows the original row of that
    ''' id. It must run before RemoveRows deletes those ids. The search boxes are not reapplied, so
    ''' the row shows even if the current search would hide it.
    ''' </summary>
    Private Sub SetRowsVisibleTop(ByVal selectedRows)
        For Each row In selectedRows.values
            For Each ctrlRow As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                If ctrlRow.Value.Equals(row.value) Then
                    For Each slctRow As DataGridViewRow In lstAllDcmnts.RowsOrg()
                        If slctRow.Equals(m_dic_InitRowsSet(ctrlRow.Key)) Then
                            slctRow.Visible = True
                        End If
                    Next

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same lookup as SetRowsVisibleTop for a plain row collection, returning the shown originals
    ''' so the caller can select them.
    ''' </summary>
    Private Function SetRowsVisibleTopButton(ByVal selectedRows) As ArrayList
        Dim visRows As New ArrayList
        For Each row In selectedRows
            For Each ctrlRow As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                If ctrlRow.Value.Equals(row) Then
                    For Each slctRow As DataGridViewRow In lstAllDcmnts.RowsOrg()
                        If slctRow.Equals(m_dic_InitRowsSet(ctrlRow.Key)) Then
                            slctRow.Visible = True
                            visRows.Add(slctRow)
                        End If
                    Next

                End If
            Next
        Next
        Return visRows
    End Function

    ''' <summary>
    ''' Deletes the snapshot's copies from the grid and drops their ids from m_dic_InitRowsTop.
    ''' </summary>
    Public Sub RemoveRows(ByVal rows As DataGridViewRowCollection, ByVal rowsToDel As Object)
        Dim deleteIds As New List(Of Long)

        Try

            For Each row In rowsToDel.values
                rows.Remove(row.value)
                For Each InitRowTop As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                    If InitRowTop.Value.Equals(row.value) Then
                        deleteIds.Add(InitRowTop.Key)
                    End If
                Next
            Next

            ' Ids are gathered first and removed after the loop because a Dictionary cannot change
            ' while it is enumerated.
            For Each id As Long In deleteIds
                m_dic_InitRowsTop.Remove(id)
            Next

        Catch ex As Exception
            ErrorReporting.ReportError(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Same as RemoveRows but takes plain rows, such as a grid's selected rows, instead of a
    ''' snapshot.
    ''' </summary>
    Public Sub RemoveRowsButton(ByVal rows As DataGridViewRowCollection, ByVal rowsToDel As Object)
        Dim deleteIds As New List(Of Long)

        For Each row In rowsToDel
            rows.Remove(row)
            For Each InitRowTop As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                If InitRowTop.Value.Equals(row) Then
                    deleteIds.Add(InitRowTop.Key)
                End If
            Next
        Next

        For Each id As Long In deleteIds
            m_dic_InitRowsTop.Remove(id)
        Next
    End Sub

    ''' <summary>
    ''' Inserts the snapshot's rows into ctrl starting at pos and records each id in
    ''' m_dic_InitRowsTop. It returns the inserted rows in order.
    ''' </summary>
    Public Function InsertRows(ByVal ctrl As IxsaLix.Controls.SipExtendedView, ByVal rowsToInsert As InitGridRowManager, ByVal pos As Integer, Optional ByVal makeCopy As Boolean = False) As ArrayList
        Dim sipRow As DataGridViewRow
        Dim slctRows As ArrayList
        Dim m_copyBaseDict As Dictionary(Of Long, DataGridViewRow)
        Dim row As DataGridViewRow
        Try

            slctRows = New ArrayList
            m_copyBaseDict = New Dictionary(Of Long, DataGridViewRow)
            For idx As Long = 0 To rowsToInsert.Rows.Count - 1
                row = rowsToInsert.Rows(idx).value

                ' A copy is needed because a row already in the full grid cannot also be added to
                ' another grid. The copy gets one text cell per source cell holding the same
                ' value.
                If makeCopy = True Then
                    m_topListMaxId += 1
                    sipRow = New IxsaLix.Controls.SipViewRow()
                    For idy As Integer = 0 To row.Cells.Count - 1
                        sipRow.Cells.Add(New DataGridViewTextBoxCell)
                        sipRow.Cells(idy).Value = row.Cells(idy).Value
                    Next
                    ' The id comes from the snapshot, so copy and original share a key. An id
                    ' already present makes Add throw.
                    m_dic_InitRowsTop.Add(rowsToInsert.Rows(idx).Key, sipRow)
                    ctrl.Rows.Insert(pos, sipRow)
                    ' Advancing pos keeps the batch in snapshot order: three rows at pos 2 land at
                    ' 2, 3 and 4.
                    pos += 1
                    slctRows.Add(sipRow)
                Else
                    m_dic_InitRowsTop.Add(rowsToInsert.Rows(idx).Key, row)
                    slctRows.Add(row)
                    ctrl.Rows.Insert(pos, row)
                    pos += 1
                End If

            Next

            Return slctRows

        Catch ex As Exception
            ' Rows inserted before the failure stay in the grid and in m_dic_InitRowsTop, and the
            ' caller receives Nothing.
            ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
     
    End Function

    Private Sub ReInitializer(ByVal slctRows As DataGridViewSelectedRowCollection)
        Dim deleteIds As New List(Of Long)

        For Each InitRowTop As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
            For Each row In slctRows
                If InitRowTop.Value.Equals(row) Then
                    deleteIds.Add(InitRowTop.Key)
                End If
            Next
        Next

        For Each id As Long In deleteIds
            m_dic_InitRowsTop.Remove(id)
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim dlgBox As New DialogBox

        ' With an empty selection grid an error box is shown and the form stays open.
        If lstSlctDcmnts.RowsOrg.Count = 0 Then
            dlgBox.ShowError(LngSelect.LocalisationDb.GetLng(7067).ToString)
        Else

            Dim filterObj As New List(Of Long)
            Dim rprsntObj As New List(Of Long)

            For Each initRow As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                filterObj.Add(initRow.Key)
            Next

            rprsntObj = GetRepresentative()

            RaiseEvent sendDocIds(filterObj, rprsntObj)
            Me.DialogResult = DialogResult.OK
            ' Hiding rather than closing keeps the form alive.
            Me.Hide()
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        Dim slctRows As New ArrayList
        slctRows = SetRowsVisible(lstAllDcmnts.RowsOrg, GetVisibleRows(), False)
        setSelection(lstSlctDcmnts, InsertRows(lstSlctDcmnts, New InitGridRowManager(InitSlctRowsSet(slctRows)), lstSlctDcmnts.Rows.Count, True))
        m_representative.Add(txtSrchCC.Text + "," + txtSrchKD.Text + "," + txtSearchTxt.Text)
        lstAllDcmnts.ClearSelection()
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        ' Originals are shown first because RemoveRowsButton deletes the ids this lookup needs.
        setSelection(lstAllDcmnts, SetRowsVisibleTopButton(lstSlctDcmnts.SelectedRows))
        RemoveRowsButton(lstSlctDcmnts.RowsOrg, lstSlctDcmnts.SelectedRows)
        lstAllDcmnts.ClearSelection()
    End Sub

    'Remove visible Rows

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        ' Shows the originals of every copied row, then deletes the copies that are visible.
        setSelection(lstAllDcmnts, SetRowsVisibleTopButton(lstSlctDcmnts.RowsOrg))
        RemoveRowsButton(lstSlctDcmnts.RowsOrg, GetVisibleRowsOrg(lstSlctDcmnts))
        lstAllDcmnts.ClearSelection()

    End Sub

    Private Sub btnAddAll_Click(sender As Object, e As EventArgs) Handles btnAddAll.Click

        Dim slctRows As New ArrayList
        ' Adds every row the current search shows, not just the selected ones.
        slctRows = SetRowsVisible(lstAllDcmnts.RowsOrg, GetVisibleRowsOrg(lstAllDcmnts), False)
        setSelection(lstSlctDcmnts, InsertRows(lstSlctDcmnts, New InitGridRowManager(InitSlctRowsSet(slctRows)), lstSlctDcmnts.Rows.Count, True))
        m_representative.Add(txtSrchCC.Text + "," + txtSrchKD.Text + "," + txtSearchTxt.Text)
        lstAllDcmnts.ClearSelection()
    End Sub

    ''' <summary>
    ''' Returns the ids of selected rows that match any recorded search. A row matching several
    ''' searches is added once per search, so ids can repeat.
    ''' </summary>
    Private Function GetRepresentative() As List(Of Long)
        Dim docId As Long
        Dim rprsnt As New List(Of Long)
        Dim bAddCCNmbr As Boolean = False
        Dim bAddKd As Boolean = False
        Dim bAddSerchStr As Boolean = False
        Dim bAddTitle As Boolean = False
        Dim vals(3) As Boolean
        Dim words() As String

        For Each text As String In m_representative

            ' Part 0 is the CC text, part 1 the KD text and part 2 the free text. Any further
            ' parts come from commas typed in the boxes and only set vals(3), which the decision
            ' ignores.
            words = text.Split(",")
            For Each elm As String In words
                elm.Replace(" ", "")
                elm.Replace(vbTab, "")
            Next

            ' All three flags are rewritten for each row, since every recorded string has at least
            ' three parts. For "EP,,pump", a row is added when one of its cells equals "ep"
            ' ignoring case and its column 2 contains "pump".
            For Each InitRow As KeyValuePair(Of Long, DataGridViewRow) In m_dic_InitRowsTop
                For i As Integer = 0 To words.Count - 1
                    If words.Count > 2 And i = 2 Then
                        vals(2) = GetSearchResultText(vals(2), i, words(i), InitRow)
                    ElseIf words.Count > 3 And i > 2 Then
                        vals(3) = GetSearchResultText(vals(3), i, words(i), InitRow)
                    Else
                        If i = 0 Then
                            vals(0) = GetSearchResult(vals(0), i, words(i), InitRow)
                        ElseIf i = 1 Then
                            vals(1) = GetSearchResult(vals(1), i, words(i), InitRow)
                        End If
                    End If
                Next
                If vals(0) And vals(1) And vals(2) Then
                    rprsnt.Add(InitRow.Key)
                End If
            Next

        Next

        Return rprsnt
    End Function

    ''' <summary>
    ''' True when txt is empty or equals, ignoring case, the whole value of any cell of the row. The
    ''' incoming flag is overwritten on both branches, so it never affects the result.
    ''' </summary>
    Private Function GetSearchResult(ByVal addDocId As Boolean, ByVal idx As Integer, ByVal txt As String, ByVal Initrow As KeyValuePair(Of Long, DataGridViewRow)) As Boolean
        If txt <> "" Then
            addDocId = False
            For i As Integer = 0 To lstSlctDcmnts.Columns.Count - 1
                If txt.ToLower.Equals(Initrow.Value.Cells(i).Value.ToString.ToLower) Then addDocId = True
            Next
        Else
            addDocId = True
        End If
        Return addDocId
    End Function

    ''' <summary>
    ''' True when txt is empty or is a case-insensitive substring of column 2 of the row. The loop
    ''' repeats that same test, so the column count does not change the result.
    ''' </summary>
    Private Function GetSearchResultText(ByVal addDocId As Boolean, ByVal idx As Integer, ByVal txt As String, ByVal initrow As KeyValuePair(Of Long, DataGridViewRow)) As Boolean
        If txt <> "" Then
            addDocId = False
            For i As Integer = 0 To lstSlctDcmnts.Columns.Count - 1
                If InStr(initrow.Value.Cells(2).Value.ToString.ToLower, txt.ToLower, CompareMethod.Text) > 0 Then addDocId = True
            Next
        Else
            addDocId = True
        End If
        Return addDocId
    End Function
    ''' <summary>
    ''' Updates the count label after rows are added to the selection grid, using the localized
    ''' caption and the total row count.
    ''' </summary>
    Private Sub lstSlctDcmnts_RowsAdded(ByVal sender As Object, _
                                        ByVal e As DataGridViewRowsAddedEventArgs) Handles lstSlctDcmnts.RowsAdded
        ' e.RowIndex = index of inserted row
        lblCount.Text = LngSelect.LocalisationDb.GetLng(1050) & ": " & lstSlctDcmnts.RowsOrg.Count
    End Sub

    ''' <summary>
    ''' Hides the form without raising sendDocIds.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub
End Class
