''' <summary>
''' Gives a list entry a typed Obj property holding its object.
''' </summary>
Public Interface IListItem(Of t)
    Property Obj As t
End Interface
