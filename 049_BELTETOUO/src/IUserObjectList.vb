''' <summary>
''' Typed collection contract with indexed access, item creation, and events raised when items are
''' added or removed.
''' </summary>
Public Interface IUserObjectList(Of t)

    Event ItemAdded(item As t)
    Event ItemRemoved(item As t)

    Function CreateNewItem() As t
    Function GetAllItems() As t()
    Default Property Item(i As Integer) As t
    Sub ClearItems()
    ReadOnly Property Count As Integer

    Sub AddItem(item As t)
    Sub RemoveItem(item As t)
End Interface
