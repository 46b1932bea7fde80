''' <summary>
''' Contract for objects that report their named attributes to a store.
''' </summary>
Public Interface IASObject
    Sub GetAttributes(store As IAttributeStore)
End Interface
