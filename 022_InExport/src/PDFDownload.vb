' Tracks a batch of PDF downloads, with one ImageDownload per patent member, each writing to the
' given folder as FullName plus ".pdf". StartDownload adds to a shared list under a lock on the
' instance. The counting methods and CancelAllDownloads walk that list under the same lock, so
' they can run while downloads are still being added. GetCount counts downloads whose Ready is
' set.
Imports SipImageDownload
Imports SipServerComm

Public Class PDFDownload

    Private mLoaderList As New Generic.List(Of ImageDownload)

    Public Sub StartDownload(ByVal p As SipPatentMember, ByVal path As String)
        SyncLock Me
            Dim tmp_dl As New ImageDownload(p.CC, p.DocNo, p.KD)
            tmp_dl.StartDownloadPDF(IO.Path.Combine(path, p.FullName & ".pdf"), False, False)
            mLoaderList.Add(tmp_dl)
        End SyncLock
    End Sub
    Public Sub CancelAllDownloads()
        SyncLock Me
            For Each dl As ImageDownload In mLoaderList
                dl.Cancel()
            Next
        End SyncLock
    End Sub
    Public Function GetCount() As Integer
        Dim tmp_ct As Integer = 0
        SyncLock Me
            For Each dl As ImageDownload In mLoaderList
                If dl.Ready Then tmp_ct += 1
            Next
        End SyncLock

        Return tmp_ct
    End Function
    Public Function GetFailedCount() As Integer
        Dim tmp_ct As Integer = 0
        SyncLock Me
            For Each dl As ImageDownload In mLoaderList
                If dl.Failed Then tmp_ct += 1
            Next
        End SyncLock

        Return tmp_ct
    End Function
    Public Function GetFailedDocNoList() As String()
        Dim tmp_list As New List(Of String)

        For Each dl As ImageDownload In mLoaderList
            ' Each failure is listed in upper case as "CC DOCNO KD", the text PdfExport shows in
            ' its summary message.
            If dl.Failed Then tmp_list.Add((dl.CC & " " & dl.DocNo & " " & dl.KD).ToUpper)
        Next

        Return tmp_list.ToArray
    End Function
End Class
