' Shows the default schema's synonym groups as a checkable list with a name column and two narrow
' color columns. A click on a color cell opens the color dialog of that group's background or
' foreground color. Drag and drop are handled by synonym-group handlers, and the drop handler is
' bound to the schema this list shows.
Imports BELTETO.UO
Imports BELTETO.TextFormatting

Public Class SynonymGroupList
    Inherits UserListView(Of SynonymGroup)

    ''' <summary>
    ''' Column index of the background color cell. It must match the order in which the constructor
    ''' adds the columns: name 0, BG 1, FC 2.
    ''' </summary>
    Protected m_bgColId As Integer
    Protected m_fcColId As Integer

    Public Sub New()
        m_options = New ListOptions()
        m_options.AllowAdd = True
        m_options.AllowEdit = True
        m_options.ItemsCheckable = True
        m_options.ItemsCheckAttribute = "visible"

        Dim column As ListColumn
        column = New ListColumn()
        column.HeaderText = LngSelect.LocalisationDb.GetLng(2464) ' "Group name"
        column.HeaderWidth = 120
        column.AttributeName = "name"
        m_options.AddColumn(column)

        Dim bgCol As ColorListColumn
        bgCol = New ColorListColumn()
        bgCol.HeaderText = "BG"
        bgCol.HeaderWidth = 25
        bgCol.AttributeName = "backColor"
        m_options.AddColumn(bgCol)

        Dim fgCol As ColorListColumn
        fgCol = New ColorListColumn()
        fgCol.HeaderText = "FC"
        fgCol.HeaderWidth = 25
        fgCol.AttributeName = "foreColor"
        m_options.AddColumn(fgCol)

        List = Schema.Default

        ' These indexes follow the AddColumn order above, so reordering or inserting columns means
        ' updating them too.
        m_bgColId = 1
        m_fcColId = 2
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim pnt As System.Drawing.Point = New System.Drawing.Point(e.X, e.Y)
        Dim hitInfo As ListViewHitTestInfo = Me.HitTest(pnt.X, pnt.Y)

        If (Not hitInfo.Item Is Nothing) Then
            ' Find the index of the column being clicked
            Dim idx As Integer = 0
            ' idx stays 0 when no subitem matches. That case is then treated like the name column
            ' and opens no dialog.
            For i As Integer = 0 To hitInfo.Item.SubItems.Count - 1
                If (hitInfo.Item.SubItems(i).Equals(hitInfo.SubItem)) Then
                    ' i is the index of the column clicked 
                    idx = i
                    Exit For
                End If
            Next

            Dim lvi As UserListViewItem(Of SynonymGroup) = TryCast(hitInfo.Item, UserListViewItem(Of SynonymGroup))

            If (Not lvi Is Nothing) Then
                ' Only the two color cells react. A click on the name cell falls through without a
                ' dialog.
                If (idx = m_bgColId) Then
                    Dim synGrp As SynonymGroup = TryCast(lvi.Obj, SynonymGroup)
                    synGrp.Style.BackColor.ShowDialog()
                End If
                If (idx = m_fcColId) Then
                    Dim synGrp As SynonymGroup = TryCast(lvi.Obj, SynonymGroup)
                    synGrp.Style.ForeColor.ShowDialog()
                End If
            End If
        End If
    End Sub


    Protected Overrides Function GetDropHandler() As DropHandler
        ' The cast to Schema holds because the constructor sets List to Schema.Default.
        Return New SynonymGroupDropHandler(CType(List, Schema))
    End Function

    Protected Overrides Function GetDragHandler() As DragHandler
        Return New SynonymGroupDragHandler()
    End Function
End Class
