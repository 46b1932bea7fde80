''' <summary>
''' Object shown in a user list: display name, edit dialog, change notification.
''' </summary>
Public Interface IUserObject
    Function GetDisplayName() As String
    Function ShowDialog(showModal As Boolean) As Windows.Forms.DialogResult

    Event PropertyChanged()

End Interface
