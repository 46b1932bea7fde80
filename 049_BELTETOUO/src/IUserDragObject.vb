''' <summary>
''' Drag-source contract: add items, fill drag data and effect, handle the result.
''' </summary>
Public Interface IUserDragObject
    Sub AddItem(itm As Object)
    Sub GetDragData(data As DataObject, ByRef effect As DragDropEffects)
    Sub ProcessResult(effect As DragDropEffects)

End Interface
