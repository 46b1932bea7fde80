Namespace Download
    ''' <summary>
    ''' Orders downloaders. Non-image downloaders come before image downloaders, and image
    ''' downloaders are ordered by descending priority value.
    ''' </summary>
    Friend Class BaseImageDownloadComparer : Implements IComparer(Of BaseDownload)
        Function Compare(ByVal x As BaseDownload, ByVal y As BaseDownload) As Integer Implements System.Collections.Generic.IComparer(Of BaseDownload).Compare
            If TypeOf x Is BaseImageDownload And TypeOf y Is BaseImageDownload Then
                Dim rc As Integer
                Dim oBILX As BaseImageDownload = CType(x, BaseImageDownload)
                Dim oBILY As BaseImageDownload = CType(y, BaseImageDownload)
                rc = Comparer.Default.Compare(oBILX.priority, oBILY.priority)
                ' Equal priorities compare as 0. Two image downloaders with the same
                ' priority are treated as equal.
                If rc = 0 Then Return 0
                Return rc * -1
            ElseIf Not TypeOf x Is BaseImageDownload And Not TypeOf y Is BaseImageDownload Then
                ' Two non-image downloaders always compare as equal.
                Return 0
            ElseIf TypeOf y Is BaseImageDownload Then
                Return -1
            Else
                Return 1
            End If
        End Function
    End Class
End Namespace
