' Exports patent PDFs: it asks for a folder, starts one download per non-null member, then polls
' once a second and shows progress in a FormLoading window until all are ready or the user
' cancels. On cancel it cancels the downloads; otherwise it lists any failures. The folder is
' remembered for next time and then opened in Explorer.
Imports SipServerComm
Imports SipImageDownload
Imports LngSelect

Public Class PdfExport

    Private Shared lastPth As String

    Public Sub Start(ByVal pat() As SipPatentMember, ByVal usrId As Long)
        Dim tmp_pDn As New PDFDownload
        Dim tmp_d As FormLoading = New FormLoading

        Dim tmp_pth As String = GetFilePath()

        ' GetFilePath returns an empty string when the dialog is cancelled, so the export ends
        ' here before any download starts.
        If tmp_pth.Trim = "" OrElse Not IO.Directory.Exists(tmp_pth) Then MsgBox("folder not found!") : Return

        Dim tmp_n As Integer = 0
        For Each pm As SipPatentMember In pat
            If Not pm Is Nothing Then tmp_pDn.StartDownload(pm, tmp_pth) : tmp_n += 1
        Next

        tmp_d.Text = "PDF export"
        tmp_d.Show()
        Application.DoEvents()

        ' With no non-null members tmp_n is 0 and the loop is skipped, so the percentage division
        ' never runs; otherwise 3 of 4 ready gives CInt(300 / 4) = 75.
        Do Until tmp_pDn.GetCount >= tmp_n Or tmp_d.Cancelled
            tmp_d.lblMsg.Text = "export: " & tmp_pDn.GetCount & "/" & tmp_n & vbCrLf & "failed: " & tmp_pDn.GetFailedCount
            tmp_d.SetProgress(CInt((tmp_pDn.GetCount * 100) / tmp_n))
            ' DoEvents lets the form handle the cancel click on this same thread between polls;
            ' the one-second sleep sets the refresh rate.
            Application.DoEvents()
            Threading.Thread.Sleep(1000)
        Loop

        If tmp_d.Cancelled Then
            tmp_pDn.CancelAllDownloads()
            MsgBox(LocalisationDb.GetLng(2081), vbOKOnly, "PDF Export")
        Else
            If tmp_pDn.GetFailedCount > 0 Then
                Dim tmp_fls() As String = tmp_pDn.GetFailedDocNoList
                Dim tmp_mtxt As String = ""
                For i As Integer = 0 To tmp_fls.Length - 1
                    tmp_mtxt &= vbCrLf & tmp_fls(i)
                Next

                MsgBox(LocalisationDb.GetLng(7016) & vbCrLf & tmp_mtxt)
            End If
        End If

        tmp_d.Close()

        ' Stored after both finished and cancelled runs, so GetFilePath preselects it next time if
        ' the folder still exists.
        lastPth = tmp_pth
        OpenFolder(tmp_pth)
    End Sub

    Private Function GetFilePath() As String
        Dim ofd As New FolderBrowserDialog
        ofd.Description = "Export PDF files to:"
        ofd.RootFolder = Environment.SpecialFolder.Desktop
        If Not lastPth Is Nothing Then
            If IO.Directory.Exists(lastPth) Then ofd.SelectedPath = lastPth
        End If

        If ofd.ShowDialog() <> DialogResult.OK Then Return ""

        Return ofd.SelectedPath
    End Function

    Private Sub OpenFolder(ByVal path As String)
        Try
            Process.Start("explorer", path)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
End Class
