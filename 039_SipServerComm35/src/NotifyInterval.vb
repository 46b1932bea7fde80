''' <summary>
''' Interval choices: NotSet is zero and each other value is a distinct power of two.
''' </summary>
Public Enum NotifyInterval
    NotSet = 0
    Day = 1
    Week = 2
    Month = 4
End Enum
