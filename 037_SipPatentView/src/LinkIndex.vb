''' <summary>
''' Hands out link indices shared by the whole process under a lock. The first call returns 1, and
''' when the counter reaches Long.MaxValue it resets and that call returns 0.
''' </summary>
Public Class LinkIndex

    Private Shared sh_Idx As Long = 0
    Private Shared sh_LockObject As New Object

    Public Shared Function GetNew() As Long

        Dim theIdx As Long = -1

        SyncLock sh_LockObject
            sh_Idx += 1
            If sh_Idx = Long.MaxValue Then
                sh_Idx = 0
            End If
            theIdx = sh_Idx
        End SyncLock

        Return theIdx

    End Function

End Class
