''' <summary>
''' Field kinds read from the SrchType type column; SearchField maps each one to a condition maker.
''' </summary>
Public Enum FieldType As Integer
    ipc = 0
    phrase = 1
    period = 2
    inventor = 3
    applicant = 4
    eval = 5
    country = 6
    ls = 7
    comment = 8
    rs = 9
    kd = 10
    sgt = 11
    lseval = 12
    field = 13
    nested = 14
End Enum
