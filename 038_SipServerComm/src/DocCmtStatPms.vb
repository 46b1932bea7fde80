''' <summary>
''' Comment permission levels from unset to write; max aliases write.
''' </summary>
Public Enum DocCmtStatPms
    notSet = 0
    read = 1
    add = 2
    write = 3
    max = write
End Enum
