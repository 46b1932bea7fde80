''' <summary>
''' The rights of a permission as bits of its PMS mask, as the applicant groups (010) send them to
''' the server: read 1, write 4, admin 64.
''' </summary>
Partial Public Class Permissions
    Partial Public Class Permission
        Public Const pread As Long = 1
        Public Const pwrite As Long = 4
        Public Const padmin As Long = 64
    End Class
End Class
