''' <summary>
''' Translation status codes: NONE is zero and the others are distinct powers of two.
''' </summary>
Public Enum DocTranslationStat
    NONE = 0
    OK = 1
    PROGRESS = 2
    FAILED = 4
End Enum
