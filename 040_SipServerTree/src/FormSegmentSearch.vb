' Shows a table of search objects in a dialog and lets the user pick one by double-clicking its
' row. ShowDialog stores the table and a preselected id, Load fills the grid from the table's
' values, and a double-click stores the row's key in SelectedId, sets IsOK and closes, so the
' caller reads both after ShowDialog returns.
Imports SipServerComm
Imports IxsaLix.Types
Imports IxsaLix.Enums
Imports IxsaLix.Handlers
Imports IxsaLix.Controls

Public Class FormSegmentSearch
    Public IsOK As Boolean = False
    Public SelectedId As Long = 0L
    Private meSrchLst As Hashtable = New Hashtable()

    ''' <summary>
    ''' Call this rather than the base ShowDialog, because the Load handler reads meSrchLst and
    ''' SelectedId, which are set only here.
    ''' </summary>
    Public Overloads Sub ShowDialog(inSrchLst As Hashtable, selId As Long)
        meSrchLst = inSrchLst
        SelectedId = selId
        MyBase.ShowDialog()
    End Sub


    Private Sub FormPublicSegmentSearch_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitSearchList(meSrchLst)
    End Sub

    Public Sub Clear()
        ctrlSearchList.Rows.Clear()
    End Sub

    Private Sub InitSearchList(srchLst As Hashtable)
        ' Fills nothing when the form has no window handle yet; Invoke runs the fill on the form's
        ' UI thread.
        If (Me.IsHandleCreated) Then Me.Invoke(New OneParameterHandler(AddressOf INVOKE_InitSearchList), New Object() {srchLst})
    End Sub

    Private Sub INVOKE_InitSearchList(srchLst As Hashtable)
        For Each s As Search.Object In srchLst.Values
            AddSearch(s)
        Next s

        ' Preselects the row whose key equals the id passed to ShowDialog, but only if that id is
        ' in the table.
        If (ctrlSearchList.Rows.ContainsKey(SelectedId)) Then
            ctrlSearchList.Rows(SelectedId).Selected = True
        End If

        ctrlSearchList.Sort(ctrlSearchList.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub AddSearch(sObj As Search.Object)
        If (sObj.id = 0) Then
            ' A search with id 0 gets an empty second cell instead of its lModTme.
            ctrlSearchList.Rows.Add(sObj.id, New Object() {sObj.name, ""})
        Else
            ctrlSearchList.Rows.Add(sObj.id, New Object() {sObj.name, sObj.lModTme})
        End If
    End Sub

    Private Sub Me_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If (Me.Visible) Then
            ' Resets on every show, so IsOK stays True only after a double-click during this
            ' showing.
            IsOK = False
        End If
    End Sub

    Private Sub ctrlSearchList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles ctrlSearchList.CellDoubleClick
        ' RowIndex -1 means the column header was double-clicked, which is ignored.
        If (e.RowIndex > -1) Then
            SelectedId = ctrlSearchList.Rows.ItemByIndex(e.RowIndex).Key
            IsOK = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closing a modal dialog only ends ShowDialog, which keeps the instance, so the caller can
    ''' read IsOK and SelectedId afterwards; any other closing is cancelled and the form hidden.
    ''' </summary>
    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Not Me.Modal
        If e.Cancel Then Me.Hide()
    End Sub
End Class
