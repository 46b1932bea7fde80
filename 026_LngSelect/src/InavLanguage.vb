''' <summary>
''' The interface languages that Itf.Language knows.
''' </summary>
Public Enum InavLanguage
    DE
    EN
End Enum
