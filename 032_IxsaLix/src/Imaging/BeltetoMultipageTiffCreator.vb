' Writes an array of images into one multipage TIFF file using the GDI+ save-flag sequence: the
' first image is saved with MultiFrame, each later image is appended with FrameDimensionPage, and
' a Flush after the last one finishes the file.
Imports System.Drawing.Imaging

Namespace Imaging
  Public Class BeltetoMultipageTiffCreator

    ' *** SaveToFile function ***
    Public Shared Sub SaveToFile(ByVal imgLst() As Image, ByVal filePath As String)
      Dim imgResult As Bitmap = Nothing
      Dim codecInfo As ImageCodecInfo = Nothing
      Dim encoder As Encoder = System.Drawing.Imaging.Encoder.SaveFlag
      Dim encoderParams As New EncoderParameters(1)
      Dim i As Integer = 0

      ' *** Search codec info ***
      For Each codecInfoItem As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
        ' When several encoders report this MIME type the last one wins; if none does, codecInfo
        ' stays Nothing.
        If codecInfoItem.MimeType = "image/tiff" Then
          codecInfo = codecInfoItem
        End If
      Next codecInfoItem

      ' *** For each image do ***
      For Each iItem As Image In imgLst
        If i = 0 Then
          encoderParams.Param(0) = New EncoderParameter(encoder, EncoderValue.MultiFrame)
          imgResult = iItem
          imgResult.Save(filePath, codecInfo, encoderParams)
        Else
          encoderParams.Param(0) = New EncoderParameter(encoder, EncoderValue.FrameDimensionPage)
          imgResult.SaveAdd(iItem, encoderParams)
        End If

        ' *** If it is last image, save ***
        If i = imgLst.Length - 1 Then
          encoderParams.Param(0) = New EncoderParameter(encoder, EncoderValue.Flush)
          imgResult.SaveAdd(encoderParams)
        End If

        i += 1
      Next iItem
    End Sub
  End Class
End Namespace
