''' <summary>
''' Kinds of dialog: _Error, Question, Warning and Info, numbered 0 to 3.
''' </summary>
Public Enum WPFDialogType
    _Error
    Question
    Warning
    Info
End Enum
