Imports IxsaLix.Diagnostics
Imports System.Threading

Namespace Controls

''' <summary>
''' ImageList class. Should be used instead of any TIFF-like object containing more than one image.
''' The class works like a dictionary containing consecutive images, where key are the index in the
''' enclosing TIFF-like object.
''' </summary>
Public Class ImageList

    ''' <summary>
    ''' Keys are page positions; after any Add, every key from 0 up to the highest added position is
    ''' present.
    ''' </summary>
    Private mList As New Dictionary(Of Integer, Image)

    ''' <summary>
    ''' Add an image to the list. It handles so that it is possible to add an image to pos 6, 
    ''' but ensuring that all images from zero to 6 exists (even new empty images)
    ''' </summary>
    Public Sub Add(ByVal pos As Integer, ByVal img As Image)
        SyncLock mList
            ' Gaps below pos get a blank placeholder so positions stay contiguous; a negative pos
            ' adds nothing.
            For j As Integer = 0 To pos
                If j = pos Then     'the real image
                    If mList.ContainsKey(j) Then
                        mList(j) = img
                    Else
                        mList.Add(j, img)
                    End If
                    ' Raised on replace as well, so listeners reload a slot that already existed.
                    RaiseImageAdded(j)
                ElseIf Not mList.ContainsKey(j) Then    'new image (if not existing) for in between images
                    mList.Add(j, CreateEmptyImage)
                    RaiseImageAdded(j)
                End If
            Next
        End SyncLock
    End Sub
    Public Event Cleared()
    Public Event ImageAdded(ByVal pos As Integer)
    Public ReadOnly Property Count() As Integer
        Get
            Return mList.Count
        End Get
    End Property

    ''' <summary>
    ''' Clear the list.
    ''' </summary>
    ''' <remarks>The Image list instance is not the owner of the original object from which 
    ''' the images have come</remarks>
    Public Sub Clear()
        SyncLock mList
            mList.Clear()
        End SyncLock
        RaiseEvent Cleared()
    End Sub
    Public Function ContainsKey(ByVal pos As Integer) As Boolean
        Return mList.ContainsKey(pos)
    End Function
    Public Sub Rotate(ByVal imgPos As Integer, ByVal rotation As RotateFlipType)
        SyncLock mList
            mList(imgPos).RotateFlip(rotation)
        End SyncLock
    End Sub
    Public Function GetPage(ByVal pos As Integer) As Image
        Return GetPage(pos, New Size(0, 0), False)
    End Function
    Public Function GetPage(ByVal pos As Integer, ByVal size As Size) As Image
        Return GetPage(pos, size, True)
    End Function
    Public Function GetPage(ByVal pos As Integer, ByVal size As Size, ByVal bCreateThumbNail As Boolean) As Image
        Dim retImg As Image = Nothing
        SyncLock mList
            If bCreateThumbNail Then
                Dim maxSize As Integer = size.Width
                Dim selImg As Image = mList(pos)

                ' The bound comes from the smaller side of the requested size and is capped at the
                ' image, so a thumbnail is never enlarged. Example: 59x79 requested for a
                ' 2480x3508 page gives 59.
                If size.Width < size.Height Then
                    maxSize = size.Width
                    If maxSize > selImg.Width Then maxSize = selImg.Width
                Else
                    maxSize = size.Height
                    If maxSize > selImg.Height Then maxSize = selImg.Height
                End If
                retImg = CreateValidThumbnail(selImg, maxSize)
            Else
                ' Full-size requests get a copy, so the caller never holds the stored image.
                retImg = mList(pos).Clone
            End If
        End SyncLock
        Return retImg
    End Function

    Private Shared Function CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer) As Image
        'Thumbnail can yield when dealing with huge images.
        'We'll try to reduce huge images in background thread with time limit.
        Dim par() As Object = {iImg, maxSize, Nothing}
        Dim thumbThread As New Thread(AddressOf THREAD_CreateValidThumbnail)
        thumbThread.Start(par)
        ' Waits at most 2000 ms; on timeout par(2) is still Nothing, so Nothing is returned and
        ' the worker is left running.
        thumbThread.Join(2000)
        Return CType(par(2), Image)
    End Function

    Private Shared Sub THREAD_CreateValidThumbnail(ByVal par() As Object)
        Try
            Dim img As Image = CType(par(0), Image)
            Dim maxSize As Integer = CInt(par(1))
            Dim dratio As Double = 1
            Dim desW As Integer = 1
            Dim desH As Integer = 1
            If img.Width > img.Height Then
                ' The longer side becomes maxSize and the other keeps the aspect ratio. Example:
                ' 3508x2480 with maxSize 59 gives 59x42.
                dratio = img.Width / maxSize
                desW = maxSize
                desH = CInt(img.Height / dratio)
            Else
                dratio = img.Height / maxSize
                desW = CInt(img.Width / dratio)
                desH = maxSize
            End If

            par(2) = img.GetThumbnailImage(desW, desH, Nothing, System.IntPtr.Zero)
        Catch exc As Exception
            ' On failure par(2) stays Nothing.
            ErrorReporting.ReportError(exc)
        End Try
    End Sub

    Private Sub RaiseImageAdded(ByVal pos As Integer)
        RaiseEvent ImageAdded(pos)
    End Sub

    Private Function CreateEmptyImage() As Image
        ' Same 59x79 size as the default thumbnail box.
        Dim bmp As New Bitmap(59, 79)
        Dim g As Graphics = System.Drawing.Graphics.FromImage(bmp)
        g.Clear(Color.White)
        g.Dispose()
        Return bmp
    End Function
End Class

End Namespace
