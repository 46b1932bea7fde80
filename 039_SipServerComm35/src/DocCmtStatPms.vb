' Ordered comment permission levels: notSet is 0, write is 3, and max is an alias for write.
Imports System.Enum

Public Enum DocCmtStatPms
    notSet
    read
    add
    write
    max = write
End Enum
