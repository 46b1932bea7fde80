' Shows each page of an ImageList as a PictureBox in pnlMosaic, named after its page index, and
' keeps the boxes in step with the list's ImageAdded and Cleared events. Clicking a box or calling
' SetActImagePosition highlights it and raises ActiveImageChanged with a full-size clone of the
' page. Ctrl with the wheel or the +/- keys, or the two buttons, resizes every box in steps of 10
' pixels. Each resize starts a background pass that rebuilds the thumbnails at the new size and
' hands each one to the UI thread. A new pass, or clearing the list, first stops the running pass
' through two shared flags.
Imports IxsaLix.Controls.Constants.Colors
Imports IxsaLix.Threading
Imports IxsaLix.Handlers

Namespace Controls
Public Class MosaicView

    Public Event ActiveImageChanged(ByVal actImg As Image, ByVal imgPos As Integer)

    Private WithEvents mImageList As ImageList
    Public ReadOnly Property Images() As ImageList
        Get
            Return mImageList
        End Get
    End Property
    Private meMosaicImageSize As Size
    Private mosImageBackColor As Color
    Private mosImageActiveBackColor As Color
    ''' <summary>
    ''' Set by Ctrl in KeyDown and cleared by KeyUp of any key other than Add or Subtract, so Ctrl
    ''' can stay held while several zoom steps are made.
    ''' </summary>
    Private mMosCtrlDown As Boolean
    Private mMosImgQHndl As MultipleCallHandler
    ''' <summary>
    ''' Set only while a thumbnail pass runs; StopAdjustImgQThread polls it after raising
    ''' mStopMosImgQTh, which the pass checks before and after each box.
    ''' </summary>
    Private mMosImgQThAlive As Boolean
    Private mStopMosImgQTh As Boolean


    Private Sub mImageList_Cleared() Handles mImageList.Cleared
        ' Waits at most one second for a running pass so that it stops touching boxes before they
        ' are disposed.
        StopAdjustImgQThread(1000)

        Dim ctrList As New List(Of PictureBox)

        ' Boxes are copied into a list first because removing them inside a loop over
        ' pnlMosaic.Controls would change the collection being walked.
        For Each pctr As PictureBox In pnlMosaic.Controls
            ctrList.Add(pctr)
        Next

        For Each pctr As PictureBox In ctrList
            pnlMosaic.Controls.Remove(pctr)
            pctr.Image = Nothing
            pctr.Dispose()
        Next
    End Sub

    Private Sub mImageList_ImageAdded(ByVal pos As Integer) Handles mImageList.ImageAdded
        If Not pnlMosaic.Controls.ContainsKey(pos) Then
            pnlMosaic.Controls.Add(CreatePictureBox(pos))
        End If
        ' GetPage with a size builds a thumbnail whose limit is the smaller side of the box,
        ' capped by the image's own size, and gives Nothing if it takes longer than two seconds.
        Dim imgPic As PictureBox = pnlMosaic.Controls(pos.ToString)
        imgPic.Image = Nothing
        imgPic.Image = mImageList.GetPage(pos, meMosaicImageSize)
    End Sub

    Private Function CreatePictureBox(ByVal pos As Integer) As PictureBox
        Dim retPic As PictureBox = Nothing
        Try

            ' Returns Nothing when pos isn't in the image list; the handlers below let zoom keys
            ' and the wheel work while a box has focus.
            If mImageList.ContainsKey(pos) Then

                retPic = New PictureBox
                retPic.Size = meMosaicImageSize
                retPic.SizeMode = PictureBoxSizeMode.Zoom
                retPic.BackColor = mosImageBackColor
                retPic.Name = pos.ToString
                retPic.BorderStyle = BorderStyle.FixedSingle
                AddHandler retPic.Click, AddressOf MosaicImage_Click
                AddHandler retPic.MouseWheel, AddressOf MosaicPanel_MouseWheel
                AddHandler retPic.KeyDown, AddressOf MosaicPanel_KeyDown
                AddHandler retPic.KeyUp, AddressOf MosaicPanel_KeyUp

            End If
        Catch exc As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(exc)
            MsgBox("GetMosaicImageControl: " & exc.Message)
        End Try
        Return retPic
    End Function

    Public Sub RotateImage(ByVal pos As Integer, ByVal rotation As RotateFlipType)
        'reload image acording to size and rotation
        If pnlMosaic.Controls.ContainsKey(pos.ToString) Then
            ' Rotates the stored image itself, so later GetPage calls and thumbnails show the
            ' rotation.
            mImageList.Rotate(pos, rotation)
            Dim imgPic As PictureBox = pnlMosaic.Controls(pos.ToString())
            imgPic.Image = mImageList.GetPage(pos, meMosaicImageSize)
        End If
    End Sub


    Private Sub btnMinus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        SetMosaicImageSize(-10)
    End Sub

    Private Sub btnPlus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        SetMosaicImageSize(10)
    End Sub

    Public Sub SetActImagePosition(ByVal pos As Integer)
        SetActImagePosition(pos, True)
    End Sub
    Public Sub SetActImagePosition(ByVal pos As Integer, ByVal bRaiseEvent As Boolean)
        UnselectAll()
        If pnlMosaic.Controls.ContainsKey(pos.ToString) Then
            pnlMosaic.Controls(pos.ToString).BackColor = mosImageActiveBackColor
            If bRaiseEvent Then
                ' Passing False for bRaiseEvent only moves the highlight, with no event raised.
                RaiseEvent ActiveImageChanged(mImageList.GetPage(pos), pos)
            End If
        End If
    End Sub

    Private Sub MosaicImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        UnselectAll()
        sender.BackColor = mosImageActiveBackColor
        sender.Focus()
        ' The box's Name string is converted to the Integer page index for GetPage and the event.
        RaiseEvent ActiveImageChanged(mImageList.GetPage(sender.Name), sender.Name)
    End Sub

    'ensure the MouseWheel event works even if the focused control isn't the MosaicPanel
    'both (the PictureBox control and the MosaicPanel control) will call this event handler
    Private Sub MosaicPanel_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMosaic.MouseWheel
        If mMosCtrlDown Then
            ' One wheel notch has a Delta of 120, so one notch gives a step of 10 and Delta -240
            ' gives -20; a Delta of 60 rounds to 0.
            Dim delta As Integer = e.Delta / 120
            SetMosaicImageSize(delta * 10)
        End If
    End Sub

    Private Sub MosaicPanel_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pnlMosaic.KeyUp
        If Not (e.KeyCode = Keys.Add Or e.KeyCode = Keys.Subtract) Then
            mMosCtrlDown = False
        End If
    End Sub

    'ensure the MouseWheel event works even if the focused control isn't the MosaicPanel
    'both (the PictureBox control and the MosaicPanel control) will call this event handler
    Private Sub MosaicPanel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pnlMosaic.KeyDown
        If e.Control Then
            mMosCtrlDown = True
        End If
        If e.KeyCode = Keys.Add Then
            If mMosCtrlDown Then
                SetMosaicImageSize(10)
            End If
        ElseIf e.KeyCode = Keys.Subtract Then
            If mMosCtrlDown Then
                SetMosaicImageSize(-10)
            End If
        End If
    End Sub

    Private Sub UnselectAll()
        For Each pic As PictureBox In pnlMosaic.Controls
            pic.BackColor = mosImageBackColor
        Next
    End Sub

    '[Memo] Default image size is 59w X 79h but will differ according to the orientation which you save the image
    Private Sub SetMosaicImageSize(ByVal sizePlus As Integer)
        Dim newSize As Size = New Size(meMosaicImageSize.Width + sizePlus, meMosaicImageSize.Height + sizePlus)
        ' Only the height is checked: a 30-pixel height with -10 would give 20 and is refused,
        ' while 89 with -10 becomes 79.
        If newSize.Height > 20 Then
            meMosaicImageSize = newSize
            For Each pic As PictureBox In pnlMosaic.Controls
                pic.Size = meMosaicImageSize
            Next
            StartAdjustImgQ()
        End If
    End Sub

    Private Sub pnlMosaic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMosaic.Click
        pnlMosaic.Focus()
    End Sub

    Private Sub StartAdjustImgQ()
        Dim thr As New System.Threading.Thread(AddressOf TH_StartAdjustImgQ)
        thr.Start()
    End Sub

    Private Sub TH_StartAdjustImgQ()
        'This function ensure that only one TH_DoAdjustImgQ will call at a time, 
        'with some wait time among calls
        If mMosImgQHndl.MayHandle(300) Then
            ' The lock serialises starts. StopAdjustImgQThread(0) waits without limit for the
            ' previous pass, and the 100 ms sleep spaces new passes.
            SyncLock Me
                StopAdjustImgQThread(0)
                Dim thr As New System.Threading.Thread(AddressOf TH_DoAdjustImgQ)
                thr.Start()
                System.Threading.Thread.Sleep(100)
            End SyncLock
        End If
    End Sub

    Private Sub TH_DoAdjustImgQ()
        mMosImgQThAlive = True
        For Each pic As PictureBox In pnlMosaic.Controls
            If mStopMosImgQTh Then Exit For
            ' The thumbnail is built on this background thread, and only the assignment is posted
            ' to the UI thread.
            Dim selImg As Image = mImageList.GetPage(pic.Name, meMosaicImageSize)
            Try
                pic.BeginInvoke(New TwoParameterHandler(AddressOf SetPicImage), pic, selImg)
            Catch exc As Exception
                IxsaLix.Diagnostics.ErrorReporting.ReportError(exc)
                Exit For
            End Try
            If mStopMosImgQTh Then Exit For
        Next
        mMosImgQThAlive = False
    End Sub

    Private Sub SetPicImage(ByVal pic As PictureBox, ByVal img As Image)
        ' A posted call can run after a Clear has disposed its box, so disposed boxes are skipped.
        If pic.IsDisposed Then Return
        pic.Image = img
    End Sub

    Private Sub StopAdjustImgQThread(ByVal msLimit As Integer)
        Dim inTime As DateTime = DateTime.Now()
        mStopMosImgQTh = True
        ' Polls every 100 ms; msLimit of 0 or less waits with no limit. The stop flag is reset
        ' only once the pass has ended.
        Do While (mMosImgQThAlive)
            System.Threading.Thread.Sleep(100)
            If msLimit > 0 Then
                If (DateTime.Now() - inTime).TotalMilliseconds >= msLimit Then
                    Exit Do
                End If
            End If
        Loop
        If Not mMosImgQThAlive Then mStopMosImgQTh = False
    End Sub

End Class

End Namespace
