' Turns a list of image files into one PDF through the native imagetopdf library. Both public
' G4TifToPdf overloads lead into Tiff2PdfWithImageToPdf, which creates the document and then
' handles each image in turn: it makes a page call, optionally adds a section bookmark, fits and
' centres the image inside a 594 by 792 box, and adds the image. The handle returned by ApCreate
' is passed to every native call and closed once after the loop. CleanTempDir then removes
' zero-length temp files created today.
Imports System
Imports System.Runtime.InteropServices
Namespace Common
Public Class Tiff2Pdf
    ''' <summary>
    ''' Declarations of the native entry points; strings use Declare's default ANSI marshaling, and
    ''' the integer handle from ApCreate or ApOpen identifies the document in every later call.
    ''' </summary>
    Private Declare Function ApCreate Lib "imagetopdf.dll" (ByVal lpFileName As String) As Int32
    Private Declare Function ApOpen Lib "imagetopdf.dll" (ByVal lpFileName As String) As Int32
    Private Declare Sub ApClose Lib "imagetopdf.dll" (ByVal id As Int32)
    Private Declare Function ApAddImage Lib "imagetopdf.dll" (ByVal id As Int32, ByVal lpFileName As String) As Int32
    Private Declare Function ApAddImageData Lib "imagetopdf.dll" (ByVal id As Int32, ByVal MemData() As Byte, ByVal width As Int32, ByVal height As Int32, ByVal color As Int32) As Int32
    Private Declare Function ApAddTextEx Lib "imagetopdf.dll" (ByVal id As Int32, ByVal x As Int32, ByVal y As Int32, ByVal str As String, ByVal color As Int32) As Int32
    Private Declare Function ApAddText Lib "imagetopdf.dll" (ByVal id As Int32, ByVal x As Int32, ByVal y As Int32, ByVal width As Int32, ByVal height As Int32, ByVal str As String, ByVal color As Int32, ByVal bkcolor As Int32, ByVal lformat As Int32) As Int32
    Private Declare Function ApAddTxt Lib "imagetopdf.dll" (ByVal id As Int32, ByVal lpFileName As String, ByVal color As Int32, ByVal PageWidth As Int32, ByVal PageHeight As Int32, ByVal AutoNewLine As Int32, ByVal AutoWidthAdjust As Int32, ByVal LeftMargin As Int32, ByVal RightMargin As Int32, ByVal TopMargin As Int32, ByVal BottomMargin As Int32, ByVal TabSize As Int32) As Int32
    Private Declare Function ApAddLine Lib "imagetopdf.dll" (ByVal id As Int32, ByVal sx As Int32, ByVal sy As Int32, ByVal ex As Int32, ByVal ey As Int32, ByVal side_width As Int32, ByVal side_color As Int32) As Int32
    Private Declare Function ApAddRect Lib "imagetopdf.dll" (ByVal id As Int32, ByVal sx As Int32, ByVal sy As Int32, ByVal ex As Int32, ByVal ey As Int32, ByVal side_width As Int32, ByVal side_color As Int32, ByVal flagFill As Int32, ByVal fill_color As Int32) As Int32
    Private Declare Function ApAddInfo Lib "imagetopdf.dll" (ByVal id As Int32, ByVal Title As String, ByVal Subject As String, ByVal Author As String, ByVal Keywords As String, ByVal Creator As String) As Int32
    ''' <summary>
    ''' ApSetFunction and ApGetFunction are generic setter and getter calls chosen by func_code; the
    ''' Ap_Set_ and Ap_Get_ constants below supply those codes.
    ''' </summary>
    Private Declare Function ApSetFunction Lib "imagetopdf.dll" (ByVal id As Int32, ByVal func_code As Int32, ByVal Para1 As Int32, ByVal Para2 As Int32, ByVal szPara3 As String, ByVal szPara4 As String) As Int32
    Private Declare Function ApGetFunction Lib "imagetopdf.dll" (ByVal id As Int32, ByVal func_code As Int32, ByVal Para1 As Int32, ByVal Para2 As Int32, ByVal szPara3 As String, ByVal szPara4 As String) As Int32

    Private Const Ap_Set_MultiPage = 101
    Private Const Ap_Set_ImagePosAndSize = 104
    Private Const Ap_Set_Encrypt = 105
    Private Const Ap_Set_Font = 106
    Private Const Ap_Set_NewOrClosePage = 109
    Private Const Ap_Set_BookMark = 110
    Private Const Ap_Set_ViewerPreferences = 121
    Private Const Ap_Set_Orientation = 122
    Private Const Ap_Set_Recompress = 123
    Private Const Ap_Set_Skewcorrect = 126
    Private Const Ap_Set_JpegQuality = 128

    Private Const Ap_Get_ImagePageCount = 201
    Private Const Ap_Get_ImageSizeW = 202
    Private Const Ap_Get_ImageSizeH = 203
    Private Const Ap_Get_ImageDpiX = 204
    Private Const Ap_Get_ImageDpiY = 205
    Private Const Ap_Get_PdfPageCount = 206
    Private Const Ap_Get_PdfCurrentPageSize = 209
    Private Const Ap_Get_StringWidth = 250
    Private Const Ap_Get_StringHeight = 251

    Private Const Ap_Get_Recomporess = 210
    Private Const Ap_Get_ImageBits = 211

    Private Const Ap_DT_LEFT = 0
    Private Const Ap_DT_CENTER = 1
    Private Const Ap_DT_RIGHT = 2
    Private Const Ap_DT_WORDBREAK = 16
    Private Const Ap_DT_CALCRECT = 1024

    Private Const permission_Print = 1
    Private Const permission_Copy = 2
    Private Const permission_Modify = 4

    ''' <summary>
    ''' Passing 0 for every section page means no bookmark is ever written, because the page numbers
    ''' compared against them start at 1.
    ''' </summary>
    Public Shared Sub G4TifToPdf(ByVal pPdf As String, ByVal pImage() As String, ByVal length As Integer)
        Call G4TifToPdf(pPdf, pImage, length, 0, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Each section argument is a 1-based index into pImage that marks the page receiving that
    ''' section's bookmark; length is how many entries of pImage are converted.
    ''' </summary>
    Public Shared Sub G4TifToPdf(ByVal pPdf As String, ByVal pImage As String(), ByVal length As Integer, ByVal iBib As Integer, ByVal iDsc As Integer, ByVal iClm As Integer, ByVal iFig As Integer, ByVal iRep As Integer)
        Call Tiff2PdfWithImageToPdf(pPdf, pImage, length, iBib, iDsc, iClm, iFig, iRep)
    End Sub
    Private Shared Sub Tiff2PdfWithImageToPdf(ByVal pPdf As String, ByVal pImage() As String, ByVal length As Integer, ByVal iBib As Integer, ByVal iDsc As Integer, ByVal iClm As Integer, ByVal iFig As Integer, ByVal iRep As Integer)

        Dim ratFF As Single
        ' ratio is the aspect of the 594 by 792 target box (594 / 792 = 0.75); images relatively
        ' wider than that are fitted by width, taller ones by height.
        Dim ratio As Single = 0.75
        Dim i As Integer
        Dim w As Integer
        Dim h As Integer
        Dim id As Integer
        Dim ret As Integer
        ' ApCreate yields a positive handle on success, and pages are added and ApClose is called
        ' only in that case.
        id = ApCreate(pPdf)
        ret = ApAddInfo(id, "Original", "", "", "", "Example Imaging")

        If id > 0 Then
            For i = 0 To length - 1
                ' Issued first in every iteration, so the bookmark, position and image calls that
                ' follow apply to the page for this image.
                ret = ApSetFunction(id, Ap_Set_NewOrClosePage, 2, 2, Nothing, Nothing)
                ' The 1-based page number is compared with each section index and the first
                ' matching Case wins, so if two sections name the same page only the earlier one
                ' in this list gets a bookmark.
                Select Case i + 1
                    Case iBib
                        ret = ApSetFunction(id, Ap_Set_BookMark, 0, 0, "Bibliographic Data", Nothing)
                    Case iDsc
                        ret = ApSetFunction(id, Ap_Set_BookMark, 0, 0, "Description", Nothing)
                    Case iClm
                        ret = ApSetFunction(id, Ap_Set_BookMark, 0, 0, "Claims", Nothing)
                    Case iFig
                        ret = ApSetFunction(id, Ap_Set_BookMark, 0, 0, "Figures", Nothing)
                    Case iRep
                        ret = ApSetFunction(id, Ap_Set_BookMark, 0, 0, "Search Report", Nothing)
                End Select

                ' Width and height are read from the image file through the native getter before
                ' the image is added.
                w = ApGetFunction(id, Ap_Get_ImageSizeW, 0, 0, pImage(i), Nothing)
                h = ApGetFunction(id, Ap_Get_ImageSizeH, 0, 0, pImage(i), Nothing)
                ' Worked example: a 1700 by 2200 image gives ratFF of about 0.773, above 0.75, so
                ' w becomes 594 and h becomes 594 / 0.773, about 768.7, stored as 769 in the
                ' Integer.
                ratFF = w / h
                If ratFF > ratio Then
                    w = 594 : h = w / ratFF
                ElseIf ratFF < ratio Then
                    h = 792 : w = h * ratFF
                Else : w = 594 : h = 792
                End If

                ' Centres the image: for the example above the x offset is (594 - 594) / 2 = 0 and
                ' the y offset is (792 - 769) / 2 = 11.5, rounded to 12 on conversion to Int32;
                ' the width and height are passed as strings via Str.
                ret = ApSetFunction(id, Ap_Set_ImagePosAndSize, (594 - w) / 2, (792 - h) / 2, Str(w), Str(h))
                ret = ApAddImage(id, pImage(i))

            Next
            Call ApClose(id)

        End If

        ' Runs whether or not ApCreate succeeded.
        Call CleanTempDir()
    End Sub
    ''' <summary>
    ''' Deletes files from the current user's temp directory only if they are zero bytes long, end
    ''' in .tmp, have an 11-character name and were created today; any exception inside the Try,
    ''' such as a locked file, is swallowed.
    ''' </summary>
    Private Shared Sub CleanTempDir()
        Dim strTempDir As String = System.IO.Path.GetTempPath()
        Dim oTmpDirInfo As System.IO.DirectoryInfo
        Dim oFiles As System.IO.FileInfo()
        Dim oFile As System.IO.FileInfo


        Try
            If System.IO.Directory.Exists(strTempDir) Then
                oTmpDirInfo = New System.IO.DirectoryInfo(strTempDir)
                oFiles = oTmpDirInfo.GetFiles
                For Each oFile In oFiles
                    '  cleanup today's empty temp files (11 chars including extension .tmp)
                    If oFile.Exists() And oFile.Name.Length = 11 And oFile.Extension.ToLower().Trim() = ".tmp" And oFile.CreationTime.Date = Date.Now.Date And oFile.Length = 0 Then
                        ' VB's And does not short-circuit, so every test in the condition above is
                        ' evaluated for each file before Delete.
                        oFile.Delete()
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Shared Sub Tiff2PdfWithItextSharp(ByVal pPdf As String, ByVal pImage() As String, ByVal length As Integer, ByVal iBib As Integer, ByVal iDsc As Integer, ByVal iClm As Integer, ByVal iFig As Integer, ByVal iRep As Integer)
    End Sub
End Class
End Namespace
