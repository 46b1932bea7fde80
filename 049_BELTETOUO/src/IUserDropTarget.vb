''' <summary>
''' Drop-target contract: HandleDrop gets data and key state and sets the effect ByRef.
''' </summary>
Public Interface IUserDropTarget
    Function HandleDrop(isDrop As Boolean, data As IDataObject, keystate As Integer, ByRef effect As DragDropEffects) As Boolean
End Interface
