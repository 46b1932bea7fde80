''' <summary>
''' Base of the drag sources of a UserListView: it collects the dragged objects, and subclasses put
''' them into the drag data and handle the effect the drop ended with.
''' </summary>
Public MustInherit Class DragHandler
    Implements IUserDragObject

    Protected m_items As New List(Of Object)

    Public Sub AddItem(itm As Object) Implements IUserDragObject.AddItem
        m_items.Add(itm)
    End Sub

    Public MustOverride Sub GetDragData(data As DataObject, ByRef effect As DragDropEffects) Implements IUserDragObject.GetDragData

    Public MustOverride Sub ProcessResult(effect As DragDropEffects) Implements IUserDragObject.ProcessResult
End Class
