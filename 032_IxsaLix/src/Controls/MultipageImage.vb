' Shows one page at a time from a keyed image collection and lets the user page through it, rotate
' pages, copy a page or save the pages as a multipage TIFF. Page keys are integer positions.
' SetActImagePosition is the path that changes the shown page: it updates the picture and labels
' and can raise ActiveImageChanged. The collection's Cleared and ImageAdded events keep the
' selection in step: clearing resets it to -1, and the first page added becomes active. Saving
' runs on a background thread that reads the same collection.
Namespace Controls
Public Class MultipageImage

    Public Event ActiveImageChanged(ByVal actImg As Image, ByVal imgPos As Integer)
    Public Event ImageRotationChanged(ByVal newImg As Image, ByVal imgPos As Integer, ByVal rotation As System.Drawing.RotateFlipType)

    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

    Public StandardSaveName As String = ""

    Private WithEvents mImageList As New ImageList
    Public ReadOnly Property Images() As ImageList
        Get
            Return mImageList
        End Get
    End Property

    ''' <summary>
    ''' -1 means no page is selected; UpdateText shows it as "0".
    ''' </summary>
    Private mSelectedImage As Integer = -1
    ''' <summary>
    ''' -1 means the total is unknown, so the counter label falls back to the highest position held
    ''' in the list.
    ''' </summary>
    Private mTotalImageCount As Integer = (-1)

    Public Property TotalImageCount() As Integer
        Get
            Return mTotalImageCount
        End Get
        Set(ByVal value As Integer)
            mTotalImageCount = value
        End Set
    End Property

    Public Property ActImagePosition() As Integer
        Get
            Return mSelectedImage
        End Get
        Set(ByVal value As Integer)
            ' Changes only the index; the picture, labels and event are not updated, unlike
            ' SetActImagePosition.
            mSelectedImage = value
        End Set
    End Property

    Public Sub SetActImagePosition(ByVal pos As Integer)
        SetActImagePosition(pos, True)
    End Sub

    Public Sub SetActImagePosition(ByVal pos As Integer, ByVal bRaiseEvent As Boolean)
        ' Positions the list does not hold are ignored, so Back on the first page or Forward on
        ' the last leaves everything unchanged.
        If mImageList.ContainsKey(pos) Then
            mSelectedImage = pos
            picImage.SetPicture(mImageList.GetPage(pos))
            UpdateText()
            If bRaiseEvent Then
                RaiseEvent ActiveImageChanged(mImageList.GetPage(pos), pos)
            End If
        End If
    End Sub
    Private Sub UpdateText()
        If mSelectedImage < 0 Then
            lblActPos.Text = "0"
        Else
            lblActPos.Text = mSelectedImage.ToString
        End If
        If mTotalImageCount > -1 Then
            lblCount.Text = mTotalImageCount.ToString
        Else
            ' With three pages the counter shows 2, the last zero-based position; an empty list
            ' shows 0.
            If mImageList.Count - 1 < 0 Then
                lblCount.Text = "0"
            Else
                lblCount.Text = (mImageList.Count - 1).ToString
            End If
        End If
    End Sub

    Private Sub mImageList_Cleared() Handles mImageList.Cleared
        picImage.SetPicture(Nothing)
        mSelectedImage = -1
        UpdateText()
    End Sub

    Private Sub mImageList_ImageAdded(ByVal pos As Integer) Handles mImageList.ImageAdded
        ' Only a page added while nothing is selected becomes active; later additions just refresh
        ' the counter.
        If mSelectedImage < 0 Then
            SetActImagePosition(pos)
        End If
        UpdateText()
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        SetActImagePosition(0)
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        SetActImagePosition(mImageList.Count - 1)
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        SetActImagePosition(mSelectedImage - 1)
    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        SetActImagePosition(mSelectedImage + 1)
    End Sub

    Private Sub btnRotateLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotateLeft.Click
        ' Rotate270FlipNone turns the page a quarter turn counterclockwise, Rotate90FlipNone a
        ' quarter turn clockwise.
        RotateImage(mSelectedImage, Drawing.RotateFlipType.Rotate270FlipNone)
    End Sub

    Private Sub btnRotateRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotateRight.Click
        RotateImage(mSelectedImage, Drawing.RotateFlipType.Rotate90FlipNone)
    End Sub
    Private Sub RotateImage(ByVal pos As Integer, ByVal rotation As System.Drawing.RotateFlipType)
        ' The page is rotated inside the list, so the picture is fetched again afterwards to show
        ' the rotated version.
        mImageList.Rotate(mSelectedImage, rotation)
        picImage.SetPicture(mImageList.GetPage(pos))
        RaiseEvent ImageRotationChanged(mImageList.GetPage(mSelectedImage), pos, rotation)
    End Sub

    Private Sub btnSaveTiff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveTiff.Click
        SaveImage()
    End Sub

    Private Sub SaveImage()
        Dim saveBox As New SaveFileDialog
        Dim path As String = ""
        saveBox.DefaultExt = ".tif"
        saveBox.Filter = "Multipage-TIFF | *.tif"
        ' Pre-fills the dialog with the caller's suggested file name.
        saveBox.FileName = StandardSaveName
        If saveBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            path = saveBox.FileName
            CreateTiffFile(path)
        End If
    End Sub

    Private Sub CreateTiffFile(ByVal filePath As String)
        ' Writing happens off the UI thread so the dialog closes at once; failures surface only
        ' through ReportError.
        Dim thread As New System.Threading.Thread(AddressOf THREAD_CreateTiffFile)
        thread.Start(filePath)
    End Sub

    Private Sub THREAD_CreateTiffFile(ByVal filePath As String)
        Try
            Dim myList As New List(Of Image)
            Dim i As Integer
            ' The upper bound Count is inclusive; ContainsKey skips positions the list does not
            ' hold.
            For i = 0 To mImageList.Count
                ' When a page exists at position 1, page 0 is left out of the file; page 0 is
                ' saved only if position 1 is absent.
                If i = 0 And mImageList.ContainsKey(1) Then
                    'do nothing
                Else
                    If mImageList.ContainsKey(i) Then
                        myList.Add(mImageList.GetPage(i))
                    End If
                End If
            Next
            IxsaLix.Imaging.BeltetoMultipageTiffCreator.SaveToFile(myList.ToArray(), filePath)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub btnCopyImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyImg.Click
        Try
            ' Any failure while fetching the page or setting the clipboard is reported instead of
            ' propagating to the UI.
            Clipboard.SetImage(mImageList.GetPage(mSelectedImage))
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub picImage_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.DoubleClick
        ' Re-raised with the control itself as sender rather than the inner picture.
        RaiseEvent DoubleClick(Me, e)
    End Sub
End Class
End Namespace
