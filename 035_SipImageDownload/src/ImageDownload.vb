Option Explicit On

Public Class ImageDownload
    ''' <summary>
    ''' Raised once per batch after all its pages pass the checks, with the batch's first and last
    ''' page numbers. Like the other events it is raised on the download thread, so UI handlers must
    ''' marshal to their own thread.
    ''' </summary>
    Public Event PagesLoaded(ByVal pgFrom As Integer, ByVal pgTo As Integer, ByVal img()() As Byte)
    ''' <summary>
    ''' Raised for each page, right after the progress update and before its batch's PagesLoaded.
    ''' </summary>
    Public Event PageLoaded(ByVal page As Integer, ByVal img() As Byte)
    Public Event DocumentAvailable(ByVal isAvailable As Boolean)
    ''' <summary>
    ''' isCancel is True when the progress window is cancelled or closed, and False when the server
    ''' returns no data for a batch or a page.
    ''' </summary>
    Public Event DocumentAbort(ByVal isCancel As Boolean)

    ''' <summary>
    ''' Set by the window handlers and by Cancel, and polled by the download thread between requests
    ''' and pages; each download run resets it to False at its start.
    ''' </summary>
    Private isCancelled As Boolean = False
    Private isFailed As Boolean = False
    Private isReady As Boolean = False
    Private mImageLoader As Document = Nothing
    ''' <summary>
    ''' Nothing unless StartDownloadPDF was asked for a progress window, and StartDownloadFigures
    ''' never creates one; without it SetProgress and SetError do nothing.
    ''' </summary>
    Private WithEvents mWindow As FormPDFProgress = Nothing

    Public Sub New(ByVal inCC As String, _
                   ByVal inDocNo As String, _
                   ByVal inKD As String)
        mImageLoader = New Document(inCC, inDocNo, inKD)
    End Sub

    Public ReadOnly Property CC() As String
        Get
            Return mImageLoader.CC
        End Get
    End Property

    Public ReadOnly Property DocNo() As String
        Get
            Return mImageLoader.DocNo
        End Get
    End Property

    Public ReadOnly Property KD() As String
        Get
            Return mImageLoader.KD
        End Get
    End Property

    Public ReadOnly Property Failed() As Boolean
        Get
            Return isFailed
        End Get
    End Property

    Public ReadOnly Property Ready() As Boolean
        Get
            Return isReady
        End Get
    End Property

    Public Sub StartDownloadPDF(ByVal pdfPath As String, ByVal openPdf As Boolean)
        StartDownloadPDF(pdfPath, openPdf, True)
    End Sub

    Public Sub StartDownloadPDF(ByVal pdfPath As String, ByVal openPdf As Boolean, ByVal showProgressWindow As Boolean)
        If showProgressWindow Then
            mWindow = New FormPDFProgress
            mWindow.Show(mImageLoader.CC, mImageLoader.DocNo, mImageLoader.KD)
        End If
        ' create thread that downloads PDF
        Dim thr As New Threading.Thread(AddressOf DownloadPDF)
        ' The thread start takes a single Object, so the path and the open flag travel as an array
        ' whose order must match the unpacking in DownloadPDF.
        thr.Start(New Object() {pdfPath, openPdf})
    End Sub

    Public Sub StartDownloadFigures()
        ' create thread that downloads figures
        Dim thr As New Threading.Thread(AddressOf DownloadFigures)
        thr.Start()
    End Sub

    Public Function GetFigureCount() As Integer
        ' Inclusive page count of the figure section; for example, Figure 5 and a section end of 8
        ' give 4.
        Return mImageLoader.GetEndOfSection(mImageLoader.Figure) - mImageLoader.Figure + 1
    End Function

    Private Sub DownloadPDF(ByVal par() As Object)
        Dim v_Err As String
        Dim sPdfPath As String = CStr(par(0))
        Dim bOpenPdf As Boolean = CBool(par(1))

        v_Err = ""
        isCancelled = False
        ' check if document is available by downloading the first page
        If mImageLoader.CheckAvailable(v_Err) Then
            RaiseEvent DocumentAvailable(True)
            ' A count of zero creates no PDF, leaves isFailed False and still sets isReady.
            If mImageLoader.Count > 0 Then
                ' document is available - start download
                If DownloadPages(1, mImageLoader.Count, GetStep(False)) Then
                    ' download complete - create pdf
                    mImageLoader.CreatePDF(sPdfPath)
                    ' The window is hidden only after the PDF is written; on a failed download it
                    ' stays open to show the error set by DownloadPages.
                    If mWindow IsNot Nothing Then
                        mWindow.Hide(False)
                    End If
                    If bOpenPdf Then ExecuteFile(sPdfPath)
                Else
                    ' download failed
                    isFailed = True
                End If
            End If
        Else
            ' document is not available
            isFailed = True
            ' Any error text from CheckAvailable is shown only as a generic message; an empty text
            ' maps to "Document not found".
            If v_Err.Trim.Length > 0 Then
                SetError("Unknown error")
            Else
                SetError("Document not found")
            End If
            RaiseEvent DocumentAvailable(False)
        End If
        ' Set on every path, including failure and cancel, so Ready means finished rather than
        ' succeeded, and Failed must be checked as well.
        isReady = True
    End Sub

    ''' <summary>
    ''' Unlike DownloadPDF, it never sets isFailed or isReady, so callers learn the outcome only
    ''' from the events.
    ''' </summary>
    Private Sub DownloadFigures()
        Dim v_Err As String
        v_Err = ""
        isCancelled = False
        ' check if document is available by downloading the first page
        If mImageLoader.CheckAvailable(v_Err) Then
            RaiseEvent DocumentAvailable(True)
            ' document is available - start download
            If mImageLoader.Figure > 0 Then
                ' Skipped when Figure is zero or less; otherwise the range runs from Figure to the
                ' end of its section.
                DownloadPages(mImageLoader.Figure, mImageLoader.GetEndOfSection(mImageLoader.Figure), GetStep(True))
            End If
        Else
            ' document is not available
            If v_Err.Trim.Length > 0 Then
                SetError("Unknown error")
            Else
                SetError("Document not found")
            End If
            RaiseEvent DocumentAvailable(False)
        End If
    End Sub

    Private Function DownloadPages(ByVal pgStart As Integer, ByVal pgEnd As Integer, ByVal iStep As Integer) As Boolean
        Dim v_Err As String = ""
        Dim i As Integer
        Dim bRet As Boolean = True

        ' Pages are fetched in batches of iStep, with the last batch clipped to pgEnd; for
        ' example, pgStart 1, pgEnd 23 and step 10 request 1-10, 11-20 and 21-23.
        i = pgStart
        While i <= pgEnd
            Dim pgTo As Integer = i + iStep - 1
            If pgTo > pgEnd Then pgTo = pgEnd
            If isCancelled Then
                bRet = False
                Exit While
            End If
            ' get images
            Dim v_Data()() As Byte = mImageLoader.DownloadPages(i, pgTo)
            If v_Data Is Nothing Then
                SetError("Unknown error")
                RaiseEvent DocumentAbort(False)
                bRet = False
                Exit While
            End If
            ' verify length of received data
            Dim v_Len As Integer = v_Data.GetLength(0)

            ' Cancellation is checked before each request, after it returns and before each page,
            ' so a cancel issued during a request takes effect once that request returns.
            If isCancelled Then
                bRet = False
                Exit While
            End If

            Dim k As Integer
            For k = 0 To v_Len - 1
                If isCancelled Then
                    bRet = False
                    ' Exit While leaves both loops, so PagesLoaded is not raised for a cancelled
                    ' batch or one with a missing page, although its earlier pages already raised
                    ' PageLoaded.
                    Exit While
                End If
                If v_Data(k) Is Nothing Then
                    SetError("Unknown error")
                    RaiseEvent DocumentAbort(False)
                    bRet = False
                    Exit While
                End If
                ' Progress counts pages from the range start; for example, pgStart 5, pgEnd 24, i
                ' 15 and k 2 show 13 of 20.
                SetProgress(i + k - pgStart + 1, pgEnd - pgStart + 1)
                RaiseEvent PageLoaded(i + k, v_Data(k))
            Next k
            RaiseEvent PagesLoaded(i, i + v_Len - 1, v_Data)
            i = i + v_Len
        End While
        ' Returns False on cancel or on missing data; a cancel raises no DocumentAbort here,
        ' because that event comes from the window handlers.
        Return bRet
    End Function

    Private Function GetStep(ByVal figures As Boolean) As Integer
        Dim v_ItemCnt As Integer
        Dim v_Complete As Boolean
        Dim v_Step As Integer = 1
        v_Complete = False
        v_ItemCnt = 0

        If figures Then
            v_Complete = mImageLoader.AllFiguresComplete
            v_ItemCnt = mImageLoader.FigureCount
        Else
            v_Complete = mImageLoader.AllPagesComplete
            v_ItemCnt = mImageLoader.Count
        End If
        ' When the loader reports all items complete, sets of up to 15 are fetched in one request
        ' and larger sets in steps of 10 (12 pages take one request, 40 pages take four);
        ' otherwise each request fetches a single page.
        If v_Complete Then
            ' this is a little faster - download image larger step
            If v_ItemCnt <= 15 Then v_Step = v_ItemCnt Else v_Step = 10
        Else
            Return 1
        End If
        Return v_Step
    End Function

    Private Sub SetProgress(ByVal inVal As Integer, ByVal inMax As Integer)
        If mWindow Is Nothing Then Exit Sub
        ' Calls are ignored when the window is absent or hidden, so downloads without a visible
        ' window report nothing.
        If mWindow.IsVisble Then
            mWindow.SetProgress(inVal, inMax)
        End If
    End Sub

    Private Sub SetError(ByVal msg As String)
        If mWindow Is Nothing Then Exit Sub
        If mWindow.IsVisble Then
            ' Only the identifier prefix is uppercased, giving for example "EP 123 A1: Document
            ' not found", while msg keeps its own case.
            mWindow.SetError((mImageLoader.CC & " " & mImageLoader.DocNo & " " & mImageLoader.KD).ToUpper & ": " & msg, Nothing)
        End If
    End Sub

    Private Sub ExecuteFile(ByVal f As String)
        Try
            ' Opens the PDF through the shell with its associated application; a failure is shown
            ' in the progress window instead of being thrown.
            Process.Start(f)
        Catch ex As Exception
            SetError(ex.Message)
        End Try
    End Sub

    Private Sub mWindow_CancelDownload() Handles mWindow.CancelDownload
        isCancelled = True
        ' Raised on the window's thread, while the download thread stops at its next cancellation
        ' check.
        RaiseEvent DocumentAbort(True)
    End Sub

    Private Sub mWindow_FormClosing(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                    Handles mWindow.FormClosing
        ' Closing the window is handled the same way as pressing cancel.
        isCancelled = True
        RaiseEvent DocumentAbort(True)
    End Sub

    Public Sub Cancel()
        ' Sets the polled flag and also closes the Document; unlike the window handlers, it raises
        ' no DocumentAbort.
        isCancelled = True
        mImageLoader.Close()
    End Sub

End Class
