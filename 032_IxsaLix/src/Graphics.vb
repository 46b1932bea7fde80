' Static image helpers that split OLE colour integers into RGB, redraw images into new bitmaps at
' a given size, and convert images to and from PNG bytes and base64 text. CreateValidThumbnail
' works out a size and hands it to CreateThumbnail. The base64 and file paths both go through
' ImageToByte and ImageFromByte. Decoding failures are passed to ErrorReporting and returned as
' Nothing, an empty string or False rather than thrown.
Imports System.Drawing.Drawing2D
Imports System.IO

Imports IxsaLix.Diagnostics

Namespace Imaging
Public Class Graphics
  Public Shared Sub OleToRgb(ByVal inOLE As Long, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
    ' The OLE value holds red in the low byte, green in the next and blue in the third; e.g.
    ' &H00FF8040 gives r=64, g=128, b=255, and bits above the third byte are ignored.
    r = inOLE And 255
    g = (inOLE And 65280) \ 256
    b = (inOLE And 16711680) \ 65536
  End Sub

  Public Shared Function OleToColor(ByVal inOle As Long) As Color
    Dim r As Integer = 0
    Dim g As Integer = 0
    Dim b As Integer = 0
    OleToRgb(inOle, r, g, b)
    Return Color.FromArgb(r, g, b)
  End Function

  '*** Create thumbnail with original size ***
  Public Shared Function CreateThumbnail(ByVal iImg As Image) As Image
    ' Passing the source's own dimensions yields a same-size copy redrawn into a new Bitmap.
    Return Graphics.CreateThumbnail(iImg, iImg.Width, iImg.Height)
  End Function

  '*** Create thumbnail of the specified image with defined dimensions ***
  Public Shared Function CreateThumbnail(ByVal iImg As Image, ByVal w As Integer, ByVal h As Integer) As Image
    ' *** Create bitmap ***
    Dim oBitmap As Bitmap = New Bitmap(w, h)
    Dim oGraphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(oBitmap)

    ' *** Define graphics quality ***
    oGraphic.InterpolationMode = InterpolationMode.HighQualityBicubic
    oGraphic.SmoothingMode = SmoothingMode.HighQuality
    oGraphic.PixelOffsetMode = PixelOffsetMode.HighQuality
    oGraphic.CompositingQuality = CompositingQuality.HighQuality

    ' *** Draw image to bitmap ***
    oGraphic.DrawImage(iImg, New Rectangle(0, 0, w, h))
    ' Only the drawing surface is disposed here; the returned bitmap belongs to the caller.
    oGraphic.Dispose()

    ' *** Return bitmap ***
    Return DirectCast(oBitmap, Image)
  End Function

  ' *** Create thumbnail with max size ***
  Public Shared Function CreateValidThumbnail(ByVal iImg As Image, ByVal maxSize As Integer) As Image
    Dim ratio As Double = 1
    Dim oW As Integer = 1
    Dim oH As Integer = 1

    ' *** Calculate size ***
    If iImg.Width > iImg.Height Then
      ratio = (iImg.Width / maxSize)
      oW = maxSize
      oH = iImg.Height / ratio
    Else
      ratio = (iImg.Height / maxSize)
      oW = iImg.Width / ratio
      oH = maxSize
    End If

    ' *** Call CreateThumbnail method ***
    Return CreateThumbnail(iImg, oW, oH)
  End Function

  '*** Convert image to base64 string ***
  Public Shared Function ImageToBase64(ByVal img As Image) As String
    Try
      ' Nothing yields an empty string; any encoding error is reported and also yields an empty
      ' string.
      If (img Is Nothing) Then
        Return ""
      End If
      Return (System.Convert.ToBase64String(ImageToByte(img)))
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      Return ""
    End Try
  End Function

  '*** Create image from base64 string ***
  Public Shared Function ImageFromBase64(ByVal imgStr As String) As System.Drawing.Image
    Dim bytes As Byte()
    Dim retImg As Image = Nothing
    Try
      ' An empty string skips decoding and returns Nothing; a Nothing string throws on Length
      ' inside the Try, so it is reported and also returns Nothing.
      If imgStr.Length > 0 Then
        bytes = System.Convert.FromBase64CharArray(imgStr.ToCharArray(), 0, imgStr.Length)
        retImg = ImageFromByte(bytes)
      End If
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      retImg = Nothing
    End Try

    Return retImg
  End Function

  Public Shared Function ImageToByte(ByVal img As Image) As Byte()
    Dim stream As New MemoryStream()
    ' Encodes as PNG whatever the source format was; exceptions from Save reach the caller, which
    ' ImageToBase64 catches.
    img.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
    Return stream.ToArray()
  End Function

  Public Shared Function ImageFromByte(ByVal b As Byte()) As Image
    Dim retImg As Image
    Try
      ' The stream is left open for the image to read from; the flags turn on embedded colour
      ' management and turn off image data validation.
      retImg = System.Drawing.Image.FromStream(New System.IO.MemoryStream(b), True, False)
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      retImg = Nothing
    End Try

    Return retImg
  End Function

  Public Shared Function GetImageFromFile(ByVal fName As String, ByRef outImg As Image) As Boolean
    Try
      ' Read errors are reported and shown in a message box; undecodable bytes are already
      ' reported in ImageFromByte and give False with outImg left unchanged.
      Dim cImgB() As Byte = System.IO.File.ReadAllBytes(fName)
      Dim img As Image = ImageFromByte(cImgB)
      If img Is Nothing Then
        Return False
      End If
      outImg = img

      Return True
    Catch ex As Exception
      ErrorReporting.ReportError(ex)
      MsgBox(ex.Message)
      Return False
    End Try
  End Function
End Class
End Namespace
