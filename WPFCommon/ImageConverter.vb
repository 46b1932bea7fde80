Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' Turns the Windows Forms bitmaps of My.Resources into WPF image sources.
''' </summary>
Public Class ImageConverter

    ''' <summary>
    ''' The image is copied as PNG, so the source keeps no link to the bitmap; it is frozen and may
    ''' be used on any thread.
    ''' </summary>
    Public Shared Function ConvertImgToImageSource(ByVal img As System.Drawing.Image) As ImageSource
        Using ms As New MemoryStream()
            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ms.Position = 0

            Dim bmp As New BitmapImage()
            bmp.BeginInit()
            bmp.CacheOption = BitmapCacheOption.OnLoad
            bmp.StreamSource = ms
            bmp.EndInit()
            bmp.Freeze()
            Return bmp
        End Using
    End Function
End Class
