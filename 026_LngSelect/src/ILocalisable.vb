''' <summary>
''' A control whose caption comes from the language database through its word ID.
''' FormLanguage skips such controls, since they translate themselves.
''' </summary>
Public Interface ILocalisable

    Property LngId() As Long

End Interface
