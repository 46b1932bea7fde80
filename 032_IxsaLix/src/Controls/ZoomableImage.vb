Imports IxsaLix.Handlers
Imports IxsaLix.Threading
Imports IxsaLix.Diagnostics


Namespace Controls
Public Class ZoomableImage
    Inherits Panel


    ''' <summary>
    ''' Raised for double-clicks on the panel or the picture, with the clicked control as sender.
    ''' </summary>
    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

    Private WithEvents imgFigure As New PictureBox

    Private mResizeHandler As New MultipleCallHandler(False)
    Private mImage As Image = Nothing
    Private mDown As Boolean = False
    Private mDownX As Integer = 0
    Private mDownY As Integer = 0
    Private mZoomActive As Boolean = False
    Private mCtrlDown As Boolean = False

    Public Sub New()
        imgFigure.SizeMode = PictureBoxSizeMode.Zoom
        Me.Controls.Add(imgFigure)
    End Sub



    'Assumes Picturebox is right on top of the Zoomable images
    'zoomable image control, with a margin of zero.
    Public Sub SetPicture(ByVal inImage As Image)
        DoCreateHandle()
        imgFigure.Location = New Point(0, 0)
        imgFigure.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        mZoomActive = False 'Because imgFigure is a control, the "resize" event occurs in a multithreaded way... so we need to let the threading system know that we don't need to zoom the image as long as its default size.
        mImage = inImage
        SetImage()
    End Sub

    Private Sub SetImage()
        ' While hidden, nothing is rendered until the next call.
        If Visible Then
            Dim setImageThread As System.Threading.Thread
            setImageThread = New System.Threading.Thread(AddressOf THREAD_SetImage)
            setImageThread.Start()
        End If
    End Sub

    Private Sub THREAD_SetImage()
        ' BeginInvoke needs a window handle, which SetPicture creates on the calling thread.
        If Not IsHandleCreated Then
            Return
        End If
        BeginInvoke(New NoParameterHandler(AddressOf INVOKE_SetImage))
    End Sub

    Private Sub DoCreateHandle()
        Try
            If (Not IsHandleCreated) Then
                CreateHandle()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
    Private Sub INVOKE_SetImage()
        ' Resize threads can queue several renders; the lock runs them one at a time.
        SyncLock (Me)
            Try
                If mImage Is Nothing Then
                    imgFigure.Image = Nothing
                    Return
                End If

                Dim oldImage As Image = imgFigure.Image
                'Scale the image if the zoom is less than 1 (or picBox is smaller than image)
                If ((imgFigure.Width <= mImage.Width) And (imgFigure.Height <= mImage.Height)) Then
                    Dim resize As Double = 1
                    Dim newWidth As Integer = 1
                    Dim newHeight As Integer = 1
                    Dim newSize As Integer = 1
                    ' newSize is the shorter client side of the box, capped at the image's
                    ' matching side.
                    If imgFigure.ClientSize.Width < imgFigure.ClientSize.Height Then
                        newSize = imgFigure.ClientSize.Width
                        If newSize > mImage.Width Then
                            newSize = mImage.Width
                        End If
                    Else
                        newSize = imgFigure.ClientSize.Height
                        If newSize > mImage.Height Then
                            newSize = mImage.Height
                        End If
                    End If

                    ' Example: an 800x400 image in a 300x200 box gives newSize 200, resize 4, so a
                    ' 200x100 thumbnail.
                    If mImage.Width > mImage.Height Then
                        resize = mImage.Width / newSize
                        newWidth = newSize
                        newHeight = mImage.Height / resize
                    Else
                        resize = mImage.Height / newSize
                        newWidth = mImage.Width / resize
                        newHeight = newSize
                    End If
                    imgFigure.Image = mImage.GetThumbnailImage(newWidth, newHeight, Nothing, Nothing)
                Else
                    imgFigure.Image = mImage.Clone
                End If
                If oldImage IsNot Nothing Then
                    oldImage.Dispose()
                End If

            Catch exc As Exception
                ErrorReporting.ReportError(exc)
                MsgBox("ZoomableImage::SetImage" & Environment.NewLine & exc.Message)
            End Try
        End SyncLock

    End Sub

    Private Sub ZoomableImage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If mZoomActive = False Then 'We gotta make sure the imgFigure gets back to position when the sizechanged is launched
            'when it was already at the smallest size allowed.
            imgFigure.Location = New Point(0, 0)
            imgFigure.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        End If
    End Sub

    Private Sub pnlImage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgFigure.SizeChanged
        StartImageResize()
    End Sub

    Private Sub StartImageResize()
        Dim resizeThread As System.Threading.Thread
        resizeThread = New System.Threading.Thread(AddressOf THREAD_ResizeImage)
        resizeThread.Start()
    End Sub

    Private Sub THREAD_ResizeImage()
        If mResizeHandler.MayHandle(200) Then
            SetImage()
        End If
    End Sub

    Private Sub ZoomableImage_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick, imgFigure.DoubleClick
        RaiseEvent DoubleClick(sender, e)
    End Sub

    Private Sub imgFigure_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, imgFigure.MouseDown
        mDown = True
        mDownX = e.X
        mDownY = e.Y
        ' Focus lets the picture box receive the Ctrl key combinations.
        imgFigure.Focus()
    End Sub

    Private Sub imgFigure_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, imgFigure.MouseUp
        mDown = False
    End Sub

    Private Sub imgFigure_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, imgFigure.MouseMove
        If mDown Then
            imgFigure.Left = imgFigure.Left + e.X - mDownX
            imgFigure.Top = imgFigure.Top + e.Y - mDownY

            'Coordinates on the panel itself do not move with the picture, so the reference point is updated there.
            If sender Is Me Then
                mDownX = e.X
                mDownY = e.Y
            End If
        End If
    End Sub

    Private Sub ZoomableImage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, imgFigure.KeyDown
        If e.Control Then
            mCtrlDown = True
        End If

        If e.KeyCode = Keys.Add Then
            If mCtrlDown Then
                ZoomImage(1)
            End If
        ElseIf e.KeyCode = Keys.Subtract Then
            If mCtrlDown Then
                ZoomImage(-1)
            End If
        End If
    End Sub

    Private Sub ZoomableImage_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp, imgFigure.KeyUp
        ' Releasing plus or minus keeps Ctrl registered so repeated presses keep zooming; any
        ' other key-up, Ctrl included, clears it.
        If (e.KeyCode = Keys.Add) Or (e.KeyCode = Keys.Subtract) Then
            'Do nothing, as the key is going up.
        Else
            mCtrlDown = False
        End If
    End Sub

    Private Sub ZoomableImage_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel, imgFigure.MouseWheel
        If mCtrlDown Then
            ' One wheel notch reports a delta of 120, so this gives one zoom step per notch.
            Dim steps As Integer = e.Delta / 120
            ZoomImage(steps)
        End If
    End Sub

    Private Sub ZoomImage(ByVal steps As Integer)
        Dim perc As Integer = 30
        ' Step size in pixels grows with the current height: a 400 pixel high picture gives 400 /
        ' 100 + 20 = 24 pixels per step. From 8000 pixels high, perc reaches 100 and zooming
        ' in stops.
        perc = (imgFigure.Height / 100) + 20

        If (perc < 100) Or (steps < 0) Then
            Dim newheight As Integer = imgFigure.Height + (steps * perc)
            Dim newwidth As Integer = imgFigure.Width + (steps * perc)
            ' Both sides must stay above 20 pixels, otherwise this step is ignored.
            If (newheight > 20) And (newwidth > 20) Then
                imgFigure.Height = newheight
                imgFigure.Width = newwidth
                ' Moving by half the growth keeps the centre in place: growing by 24 moves the
                ' picture 12 up and 12 left.
                imgFigure.Top = imgFigure.Top - (steps * (perc / 2))
                imgFigure.Left = imgFigure.Left - (steps * (perc / 2))
            End If
            ' Once set, panel resizes no longer refit the picture box until SetPicture is called
            ' again.
            mZoomActive = True
        End If
    End Sub


End Class
End Namespace
