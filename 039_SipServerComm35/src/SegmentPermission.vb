' Segmentpermissions, wie sie auch im Server definiert sind (Types.cpp)
Public Enum SegmentPermission
    None = &H0
    Read = &H1
    Assign = &H2
    Write = &H4
    Admin = &H8
    Super = &H10
    ''' <summary>
    ''' Negative markers are not bits; Or-ing them with a permission yields another number.
    ''' </summary>
    xMissSgt = -1001
    xVisible = -199
    xUserDef = -101
End Enum
