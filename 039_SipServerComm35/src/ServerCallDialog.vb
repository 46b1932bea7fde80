''' <summary>
''' Declares an empty Friend class with no members and no behavior.
''' </summary>
Friend Class ServerCallDialog

End Class
