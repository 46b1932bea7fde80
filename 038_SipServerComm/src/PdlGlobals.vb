' Declares three enums; SegmentPermission and LSType values above zero, and all NotifyInterval
' values, are powers of two, while SegmentPermission also has negative marker values.
#Region "SegmentPermission"
Public Enum SegmentPermission
    None = 0
    xUserDef = -101
    xVisible = -199
    xMissSgt = -1001
    Read = 1
    Assign = 2
    Write = 4
    Admin = 8
    Super = 16
    ''' <summary>
    ''' Coordinator aliases Admin, so both have the value 8.
    ''' </summary>
    Coordinator = Admin
End Enum
#End Region

#Region "LSType"
Public Enum LSType
    NotSet = 0
    NotSpecified = 1
    Published = 2
    Granted = 4
    Dead = 8
    Utility = 16
End Enum
#End Region

#Region "NotifyInterval"
Public Enum NotifyInterval
    NotSet = 0
    Day = 1
    Week = 2
    Month = 4
    Instantly = 8
End Enum
#End Region
