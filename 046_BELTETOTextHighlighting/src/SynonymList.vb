' Lists the synonyms of one group, with a checkbox bound to "visible" and columns for expression
' and priority. The drop handler casts List to SynonymGroup, so List must hold a group whenever a
' drop handler is requested.
Imports BELTETO.UO

Public Class SynonymList
    Inherits UserListView(Of Synonym)

    Public Sub New()
        m_options = New ListOptions()
        m_options.AllowAdd = True
        m_options.AllowEdit = True
        m_options.ItemsCheckable = True
        m_options.ItemsCheckAttribute = "visible"

        Dim column As ListColumn
        column = New ListColumn()
        column.HeaderText = LngSelect.LocalisationDb.GetLng(2445) ' "Synonym"
        column.HeaderWidth = 120
        column.AttributeName = "expression"
        m_options.AddColumn(column)
        column = New ListColumn()
        column.HeaderText = LngSelect.LocalisationDb.GetLng(2450) ' "Priority"
        column.HeaderWidth = 60
        column.AttributeName = "priority"
        m_options.AddColumn(column)

        ApplyOptions(True)
    End Sub

    Protected Overrides Function GetDropHandler() As DropHandler
        Return New SynonymDropHandler(CType(List, SynonymGroup))
    End Function

    Protected Overrides Function GetDragHandler() As DragHandler
        Return New SynonymDragHandler()
    End Function
End Class
