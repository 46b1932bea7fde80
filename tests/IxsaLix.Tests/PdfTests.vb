Imports IxsaLix.Data

Public Class PdfTests

    ''' <summary>
    ''' A one-page PDF whose only image is an 8 x 2 fax (CCITT group 4) stream: each row four white
    ''' pixels, then four black.
    ''' </summary>
    Private Shared Function FaxPdf() As Byte()
        ' These five bytes are the compressed image data, matching the /Length 5 of object 4.
        Dim fax As Byte() = {&H36, &HF0, &H1, &H0, &H10}
        Dim ms As New MemoryStream
        ' The byte count is s.Length, which holds because ASCII writes one byte per character.
        Dim put = Sub(s As String) ms.Write(Text.Encoding.ASCII.GetBytes(s), 0, s.Length)
        put("%PDF-1.4" & vbLf)
        put("1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf)
        put("2 0 obj << /Type /Pages /Kids [3 0 R] /Count 1 >> endobj" & vbLf)
        put("3 0 obj << /Type /Page /Parent 2 0 R /Resources << /XObject << /Im1 4 0 R >> >> /MediaBox [0 0 8 2] >> endobj" & vbLf)
        put("4 0 obj << /Type /XObject /Subtype /Image /Width 8 /Height 2 /BitsPerComponent 1 /Filter /CCITTFaxDecode /DecodeParms << /K -1 /Columns 8 >> /Length 5 >>" & vbLf)
        ' The stream data starts after the end-of-line that follows the stream keyword.
        put("stream" & vbCrLf)
        ms.Write(fax, 0, fax.Length)
        put(vbCr & "endstream" & vbLf & "endobj" & vbLf)
        put("%%EOF" & vbLf)
        Return ms.ToArray
    End Function

    <Fact>
    Public Sub Document_ExtractsTheFaxImageAsTiff()
        Dim tiff As Byte() = New PDF.Document(FaxPdf()).ExtractImage()
        ' The four leading bytes must be the little-endian TIFF header.
        Assert.Equal({&H49, &H49, &H2A, &H0}, tiff.Take(4).ToArray)
        Using img As New Bitmap(New MemoryStream(tiff))
            Assert.Equal(New Size(8, 2), img.Size)
            ' Columns 0 to 3 of each row are white and 4 to 7 black, so pixel 1 falls in the white
            ' half and pixel 6 in the black half.
            Assert.Equal(Color.White.ToArgb, img.GetPixel(1, 1).ToArgb)
            Assert.Equal(Color.Black.ToArgb, img.GetPixel(6, 1).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub Document_WithoutFaxImageGivesNoBytes()
        ' GetTempFileName creates an empty file, which the next line overwrites with a PDF that
        ' has only a catalog.
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllText(path, "%PDF-1.4" & vbLf & "1 0 obj << /Type /Catalog >> endobj" & vbLf & "%%EOF")
            ' A PDF with no fax image must give an empty array, not Nothing or an exception.
            Assert.Empty(New PDF.Document(path).ExtractImage())
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
