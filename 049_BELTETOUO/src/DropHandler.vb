''' <summary>
''' Base of the drop targets of a UserListView. HandleDrop is called with isDrop False while the
''' mouse moves over the list, and with True on the drop.
''' </summary>
Public MustInherit Class DropHandler
    Implements IUserDropTarget

    Public MustOverride Function HandleDrop(isDrop As Boolean, data As IDataObject, keystate As Integer, ByRef effect As DragDropEffects) As Boolean Implements IUserDropTarget.HandleDrop
End Class
