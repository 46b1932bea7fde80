''' <summary>
''' Appends timestamped lines to one file, locking per instance so concurrent writers take turns.
''' </summary>
Public Class Log
    Private mPath As String = ""
    Public Sub New(ByVal inPath As String)
        mPath = inPath
    End Sub

    Public Sub Write(ByVal inText As String)
        SyncLock Me
            System.IO.File.AppendAllText(mPath, Date.Now.ToString & ": " & inText & Environment.NewLine)
        End SyncLock
    End Sub
End Class
