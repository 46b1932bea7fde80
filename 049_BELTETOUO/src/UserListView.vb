''' <summary>
''' A list view of the objects of an IUserObjectList, one UserListViewItem per object, with the
''' columns of its ListOptions. Rows follow the list's ItemAdded and ItemRemoved events; a click on
''' a column header sorts by it, a second click reverses the order.
''' </summary>
Public Class UserListView(Of t As IUserObject)
    Inherits ListView

    Protected m_options As ListOptions
    Protected WithEvents m_list As IUserObjectList(Of t)
    Protected m_sortColumn As Integer = -1
    Protected m_sortOrder As Integer = 1

    Public Sub New()
        View = System.Windows.Forms.View.Details
        FullRowSelect = True
        HideSelection = False
        AllowDrop = True
    End Sub

    Public Property Options As ListOptions
        Get
            Return m_options
        End Get
        Set(value As ListOptions)
            ' The designer writes only the flags of the options, so the columns set by the list's
            ' own constructor are carried over.
            If value IsNot Nothing AndAlso m_options IsNot Nothing AndAlso value.GetColumns().Length = 0 Then
                For Each col As ListColumn In m_options.GetColumns()
                    value.AddColumn(col)
                Next
            End If
            m_options = value
            ApplyOptions(True)
        End Set
    End Property

    Public Property List As IUserObjectList(Of t)
        Get
            Return m_list
        End Get
        Set(value As IUserObjectList(Of t))
            m_list = value
            ApplyOptions(True)
        End Set
    End Property

    ''' <summary>
    ''' Sets up columns, checkboxes, label editing and the context menu from the options; with
    ''' refreshItems the rows are built anew from the list.
    ''' </summary>
    Public Sub ApplyOptions(refreshItems As Boolean)
        Columns.Clear()
        If m_options IsNot Nothing Then
            For Each col As ListColumn In m_options.GetColumns()
                Columns.Add(col.HeaderText, col.HeaderWidth)
            Next
            CheckBoxes = m_options.ItemsCheckable
            LabelEdit = m_options.AllowEdit
        End If
        If ContextMenu Is Nothing Then
            ContextMenu = New UserListViewContextMenu(Of t)(Me)
        End If
        If refreshItems Then
            Me.RefreshItems()
        End If
    End Sub

    Public Sub RefreshItems()
        BeginUpdate()
        Items.Clear()
        If m_list IsNot Nothing Then
            For Each obj As t In m_list.GetAllItems()
                AddRow(obj)
            Next
        End If
        EndUpdate()
    End Sub

    Protected Function AddRow(obj As t) As UserListViewItem(Of t)
        Dim itm As New UserListViewItem(Of t)(obj)
        Items.Add(itm)
        ' Refresh needs the row to be in the list, as it reads the options from there.
        itm.Refresh()
        Return itm
    End Function

    Protected Function FindRow(obj As t) As UserListViewItem(Of t)
        For Each itm As UserListViewItem(Of t) In Items
            If itm.Obj.Equals(obj) Then
                Return itm
            End If
        Next
        Return Nothing
    End Function

    Private Sub m_list_ItemAdded(item As t) Handles m_list.ItemAdded
        If FindRow(item) Is Nothing Then
            AddRow(item)
        End If
    End Sub

    Private Sub m_list_ItemRemoved(item As t) Handles m_list.ItemRemoved
        Dim itm As UserListViewItem(Of t) = FindRow(item)
        If itm IsNot Nothing Then
            Items.Remove(itm)
        End If
    End Sub

    ''' <summary>
    ''' The list creates and adds the new object; its row is then opened for renaming.
    ''' </summary>
    Public Sub CreateNewItem()
        If m_list Is Nothing OrElse m_options Is Nothing OrElse Not m_options.AllowAdd Then
            Return
        End If
        Dim itm As UserListViewItem(Of t) = FindRow(m_list.CreateNewItem())
        If itm IsNot Nothing AndAlso LabelEdit Then
            itm.BeginEdit()
        End If
    End Sub

    Public Sub RemoveSelectedUserItems()
        If m_list Is Nothing Then
            Return
        End If
        Dim objs As New List(Of t)
        For Each itm As UserListViewItem(Of t) In SelectedItems
            objs.Add(CType(itm.Obj, t))
        Next
        For Each obj As t In objs
            m_list.RemoveItem(obj)
        Next
    End Sub

    ''' <summary>
    ''' Opens the selected row for renaming.
    ''' </summary>
    Public Sub EditSelectedItem()
        If SelectedItems.Count = 1 AndAlso LabelEdit Then
            SelectedItems(0).BeginEdit()
        End If
    End Sub

    Public Sub ShowEditDialog()
        If SelectedItems.Count = 1 AndAlso m_options IsNot Nothing AndAlso m_options.AllowEdit Then
            CType(CType(SelectedItems(0), UserListViewItem(Of t)).Obj, t).ShowDialog(True)
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        ShowEditDialog()
    End Sub

    Protected Overrides Sub OnAfterLabelEdit(e As LabelEditEventArgs)
        MyBase.OnAfterLabelEdit(e)
        ' A label of Nothing means the edit was cancelled.
        If e.CancelEdit OrElse e.Label Is Nothing Then
            Return
        End If
        Dim itm As UserListViewItem(Of t) = TryCast(Items(e.Item), UserListViewItem(Of t))
        If itm IsNot Nothing Then
            itm.Rename(e.Label)
        End If
    End Sub

    ''' <summary>
    ''' A checkbox clicked by the user is written into the object's check attribute; checks set by
    ''' the row's Refresh are left out.
    ''' </summary>
    Protected Overrides Sub OnItemChecked(e As ItemCheckedEventArgs)
        MyBase.OnItemChecked(e)
        Dim itm As UserListViewItem(Of t) = TryCast(e.Item, UserListViewItem(Of t))
        If itm Is Nothing OrElse itm.CheckEventDisabled OrElse m_options Is Nothing Then
            Return
        End If
        Dim attr As IASObject = TryCast(itm.Obj, IASObject)
        If attr IsNot Nothing Then
            attr.GetAttributes(New AttributeChanger(m_options.ItemsCheckAttribute, itm.Checked))
        End If
    End Sub

    Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
        MyBase.OnColumnClick(e)
        If e.Column = m_sortColumn Then
            m_sortOrder = -m_sortOrder
        Else
            m_sortOrder = 1
        End If
        m_sortColumn = e.Column
        ' Setting the sorter sorts the rows.
        ListViewItemSorter = New UserListViewSorter(Of t)(e.Column, m_sortOrder, True)
    End Sub

    Protected Overridable Function GetDragHandler() As DragHandler
        Return Nothing
    End Function

    Protected Overridable Function GetDropHandler() As DropHandler
        Return Nothing
    End Function

    Protected Overrides Sub OnItemDrag(e As ItemDragEventArgs)
        MyBase.OnItemDrag(e)
        Try
            Dim handler As DragHandler = GetDragHandler()
            If handler Is Nothing Then
                Return
            End If
            For Each itm As UserListViewItem(Of t) In SelectedItems
                handler.AddItem(itm.Obj)
            Next
            Dim data As New DataObject()
            Dim effect As DragDropEffects = DragDropEffects.None
            handler.GetDragData(data, effect)
            If effect <> DragDropEffects.None Then
                handler.ProcessResult(DoDragDrop(data, effect))
            End If
        Catch ex As System.Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        e.Effect = GetDropEffect(False, e)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        e.Effect = GetDropEffect(False, e)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        e.Effect = GetDropEffect(True, e)
    End Sub

    Private Function GetDropEffect(isDrop As Boolean, e As DragEventArgs) As DragDropEffects
        Try
            Dim handler As DropHandler = GetDropHandler()
            Dim effect As DragDropEffects = e.AllowedEffect
            If handler IsNot Nothing AndAlso handler.HandleDrop(isDrop, e.Data, e.KeyState, effect) Then
                Return effect
            End If
        Catch ex As System.Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        Return DragDropEffects.None
    End Function
End Class
