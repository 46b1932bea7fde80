''' <summary>
''' Status kinds: NotSet is zero and each other value is a distinct power of two.
''' </summary>
Public Enum LSType
    NotSet = 0
    NotSpecified = 1
    Published = 2
    Granted = 4
    Dead = 8
    Utility = 16
End Enum
