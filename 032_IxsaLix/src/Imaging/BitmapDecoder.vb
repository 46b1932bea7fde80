' Reads pixels by saving a bitmap as BMP bytes and walking the pixel data backwards four bytes at
' a time, tracking a column th and a row tv. GetPixelArray and GetBooleanArray record pixels whose
' three colour bytes are all below 255, and ReplaceColor edits matching pixels in the byte array
' and decodes the result. The four-byte step matches 32-bit pixel data.
Imports System.IO

Namespace Imaging
  Public Class BitmapDecoder
    Public Shared Function GetPixelArray(ByVal bmp As Bitmap) As Integer(,,)
      ' VB array bounds are inclusive, so the array is one cell larger than the bitmap in each
      ' dimension; the last index holds alpha, red, green and blue in that order.
      Dim color(bmp.Width, bmp.Height, 3) As Integer
      Dim bytes As Byte()
      bytes = BitmapToByte(bmp)

      ' Bytes 10 to 13 of the BMP file header give the offset where pixel data starts.
      Dim pixelDataOffset As Integer = GetBinaryValue(bytes, 10, 4)

      Dim th As Integer = bmp.Width - 1
      Dim tv As Integer = 0

      ' BMP rows are stored bottom-up, so walking from the last byte yields the top row first,
      ' each row right to left, which is why th starts at the right edge and tv at 0.
      For i = bytes.Length - 1 To pixelDataOffset Step -4
        Dim alpha As Integer = bytes(i)
        Dim red As Integer = bytes(i - 1)
        Dim green As Integer = bytes(i - 2)
        Dim blue As Integer = bytes(i - 3)

        ' Pixels with any colour byte equal to 255, such as pure white or pure red, stay zero.
        If red < 255 And green < 255 And blue < 255 Then
          color(th, tv, 0) = alpha
          color(th, tv, 1) = red
          color(th, tv, 2) = green
          color(th, tv, 3) = blue
        End If
        th -= 1
        If th = -1 Then
          th = bmp.Width - 1
          tv += 1
        End If
      Next

      Return color
    End Function

    Public Shared Function GetBooleanArray(ByVal bmp As Bitmap) As Boolean(,)
      Dim color(bmp.Width, bmp.Height) As Boolean
      Dim bytes As Byte()
      bytes = BitmapToByte(bmp)

      Dim pixelDataOffset As Integer = GetBinaryValue(bytes, 10, 4)

      Dim th As Integer = bmp.Width - 1
      Dim tv As Integer = 0

      For i = bytes.Length - 1 To pixelDataOffset Step -4
        Dim alpha As Integer = bytes(i)
        Dim red As Integer = bytes(i - 1)
        Dim green As Integer = bytes(i - 2)
        Dim blue As Integer = bytes(i - 3)

        If red < 255 And green < 255 And blue < 255 Then
          ' True marks a kept pixel; ImageFinder.Find reads this grid as (column, row).
          color(th, tv) = True
        End If
        th -= 1
        If th = -1 Then
          th = bmp.Width - 1
          tv += 1
        End If
      Next

      Return color
    End Function

    Public Shared Function ReplaceColor(ByVal bmp As Bitmap, ByVal src As Color, ByVal newClr As Color) As Bitmap
      Dim bytes As Byte()
      bytes = BitmapToByte(bmp)

      Dim pixelDataOffset As Integer = GetBinaryValue(bytes, 10, 4)

      Dim th As Integer = bmp.Width - 1
      Dim tv As Integer = 0

      For i = bytes.Length - 1 To pixelDataOffset Step -4
        Dim alpha As Integer = bytes(i)
        Dim red As Integer = bytes(i - 1)
        Dim green As Integer = bytes(i - 2)
        Dim blue As Integer = bytes(i - 3)

        ' Pixels whose three colour bytes match src are replaced. In a 32-bit BMP,
        ' i-1, i-2 and i-3 hold red, green and blue, so newClr lands in matching channels and the
        ' fourth byte is kept.
        If red = src.R And green = src.G And blue = src.B Then
          red = newClr.R
          green = newClr.G
          blue = newClr.B
          bytes(i - 1) = red
          bytes(i - 2) = green
          bytes(i - 3) = blue
        End If
        th -= 1
        If th = -1 Then
          th = bmp.Width - 1
          tv += 1
        End If
      Next

      ' The edited bytes are decoded into a new image, so the source bitmap is left unchanged.
      Return Drawing.Image.FromStream(New MemoryStream(bytes))
    End Function

    Private Shared Function GetBinaryValue(ByVal b As Byte(), ByVal start As Integer, ByVal length As Integer) As Integer
      ' tmp gets length+1 slots because of inclusive bounds, and ToInt32 reads only its first four
      ' bytes.
      Dim tmp(length) As Byte
      Array.Copy(b, start, tmp, 0, length)
      Return BitConverter.ToInt32(tmp, 0)
    End Function

    Public Shared Function BitmapToByte(ByVal bmp As Bitmap) As Byte()
      Dim ms As New MemoryStream()
      bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
      Return ms.ToArray()
    End Function
  End Class
End Namespace
