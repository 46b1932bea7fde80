' Builds a context menu for a UserListView whose commands are shown or hidden according to how
' many rows are selected. The constructor fills three groups of menu items (no selection, exactly
' one, one or more), and each SelectedIndexChanged from the list recomputes which items are
' visible. Each command forwards to the list's own method.
Imports System.Windows.Forms
Public Class UserListViewContextMenu(Of t As IUserObject)
    Inherits ContextMenu

    ''' <summary>
    ''' WithEvents wires m_list_SelectedIndexChanged to whichever list is assigned, including a list
    ''' assigned through the List setter.
    ''' </summary>
    Protected WithEvents m_list As UserListView(Of t)
    Protected m_noSelectionItems As List(Of MenuItem)
    Protected m_singleSelectionItems As List(Of MenuItem)
    Protected m_multiSelectionItems As List(Of MenuItem)

    Public Sub New(list As UserListView(Of t))
        m_list = list

        m_noSelectionItems = New List(Of MenuItem)
        m_singleSelectionItems = New List(Of MenuItem)
        m_multiSelectionItems = New List(Of MenuItem)
        CreateMenu()
        SetMenuItemsVisible()
    End Sub

    Public Property List As UserListView(Of t)
        Get
            Return m_list
        End Get
        Set(value As UserListView(Of t))
            m_list = value
        End Set
    End Property

    ''' <summary>
    ''' Labels come from the localisation database by numeric key; each item goes into exactly one
    ''' selection group, and that group decides its visibility.
    ''' </summary>
    Public Sub CreateMenu()


        Dim newItem As String = LngSelect.LocalisationDb.GetLng(333L)
        Dim EditItem As String = LngSelect.LocalisationDb.GetLng(84L)
        Dim RemoveItem As String = LngSelect.LocalisationDb.GetLng(106L)
        Dim RenameItem As String = LngSelect.LocalisationDb.GetLng(1164L)

        Dim mi As MenuItem
        'new
        mi = MenuItems.Add(newItem, AddressOf CreateNewItem)
        mi.Shortcut = Shortcut.Ins
        m_noSelectionItems.Add(mi)

        'edit
        mi = MenuItems.Add(EditItem, AddressOf Edit)
        m_singleSelectionItems.Add(mi)

        'remove
        mi = Me.MenuItems.Add(RemoveItem, AddressOf Delete)
        mi.Shortcut = Shortcut.Del
        m_multiSelectionItems.Add(mi)

        'rename
        mi = Me.MenuItems.Add(RenameItem, AddressOf Rename)
        mi.Shortcut = Shortcut.F2
        m_singleSelectionItems.Add(mi)


    End Sub

    Private Sub m_list_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles m_list.SelectedIndexChanged
        SetMenuItemsVisible()
    End Sub

    ''' <summary>
    ''' Hides everything, then shows the groups that match: 0 selected shows New; 1 shows Edit,
    ''' Rename and Remove; 3 shows only Remove, because Remove is in the one-or-more group.
    ''' </summary>
    Public Sub SetMenuItemsVisible()
        Dim item As MenuItem
        For Each item In MenuItems
            item.Visible = False
        Next
        If m_list.SelectedItems.Count = 0 Then
            For Each item In m_noSelectionItems
                item.Visible = True
            Next
        End If

        If m_list.SelectedItems.Count = 1 Then
            For Each item In m_singleSelectionItems
                item.Visible = True
            Next

        End If

        If m_list.SelectedItems.Count > 0 Then
            For Each item In m_multiSelectionItems
                item.Visible = True
            Next
        End If


    End Sub

    Protected Sub CreateNewItem()
        m_list.CreateNewItem()
    End Sub

    Protected Sub Delete()
        m_list.RemoveSelectedUserItems()
    End Sub

    Protected Sub Rename()
        m_list.EditSelectedItem()
    End Sub

    Protected Sub Edit()
        m_list.ShowEditDialog()
    End Sub

End Class
