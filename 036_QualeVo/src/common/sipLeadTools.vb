' Converts image bytes into a portrait image in one fixed output format using the LEADTOOLS raster
' codecs. The first constructor in the process unlocks a list of support types and starts the
' codec library, guarded by a mutex with a double check. Each instance then owns its own
' RasterCodecs. ConvertToTiff is the only public method besides the constructor. It inspects the
' header through GetImageInfo and returns matching input untouched; otherwise it loads the image,
' rotates it upright and saves it through the private helpers, all over in-memory streams.
Imports System
Imports Leadtools
Imports Leadtools.Codecs
Imports Leadtools.ImageProcessing
Imports System.IO

Namespace common
Public Class sipLeadTools
#Region "Member variables"
    ''' <summary>
    ''' Guards the one-time library startup. m_bLeadInitialized is checked both before and inside
    ''' the mutex, so only one constructor runs the startup. The mutex is released in Finally, so if
    ''' startup throws, the flag stays False and the next constructor retries.
    ''' </summary>
    Private Shared oLeadInitMutex As New Threading.Mutex(False)
    Private Shared m_bLeadInitialized As Boolean = False
    ' Codec-Objekt zum Speichern und Laden der Bilder
    Private m_oCodecs As RasterCodecs
#End Region

    Public Sub New()
        If m_bLeadInitialized = False Then
            oLeadInitMutex.WaitOne()
            Try
                If m_bLeadInitialized = False Then
                    unlockFileFormats()
                    RasterCodecs.Startup()
                    m_bLeadInitialized = True
                End If
            Finally
                oLeadInitMutex.ReleaseMutex()
            End Try
        End If
        ' new codecs
        m_oCodecs = New RasterCodecs()
    End Sub

    ''' <summary>
    ''' Unlocks each listed support type with an empty key. The constructor runs this before
    ''' RasterCodecs.Startup.
    ''' </summary>
    Protected Shared Sub unlockFileFormats()
        RasterSupport.Unlock(CType(26, RasterSupportType), "")
        RasterSupport.Unlock(CType(32, RasterSupportType), "")
        RasterSupport.Unlock(CType(33, RasterSupportType), "")
        RasterSupport.Unlock(CType(7, RasterSupportType), "")
        RasterSupport.Unlock(CType(29, RasterSupportType), "")
        RasterSupport.Unlock(CType(20, RasterSupportType), "")
        RasterSupport.Unlock(CType(21, RasterSupportType), "")
        RasterSupport.Unlock(CType(10, RasterSupportType), "")
        RasterSupport.Unlock(CType(11, RasterSupportType), "")
        RasterSupport.Unlock(CType(27, RasterSupportType), "")
        RasterSupport.Unlock(CType(28, RasterSupportType), "")
        RasterSupport.Unlock(CType(17, RasterSupportType), "")
        RasterSupport.Unlock(CType(14, RasterSupportType), "")
        RasterSupport.Unlock(CType(15, RasterSupportType), "")
        RasterSupport.Unlock(CType(0, RasterSupportType), "")
        RasterSupport.Unlock(CType(16, RasterSupportType), "")
        RasterSupport.Unlock(CType(47, RasterSupportType), "")
        RasterSupport.Unlock(CType(24, RasterSupportType), "")
        RasterSupport.Unlock(CType(42, RasterSupportType), "")
        RasterSupport.Unlock(CType(13, RasterSupportType), "")
        RasterSupport.Unlock(CType(31, RasterSupportType), "")
        RasterSupport.Unlock(CType(38, RasterSupportType), "")
        RasterSupport.Unlock(CType(22, RasterSupportType), "")
        RasterSupport.Unlock(CType(4, RasterSupportType), "")
        RasterSupport.Unlock(CType(6, RasterSupportType), "")
        RasterSupport.Unlock(CType(30, RasterSupportType), "")
        RasterSupport.Unlock(CType(36, RasterSupportType), "")
        RasterSupport.Unlock(CType(45, RasterSupportType), "")
        RasterSupport.Unlock(CType(46, RasterSupportType), "")
        RasterSupport.Unlock(CType(37, RasterSupportType), "")
        RasterSupport.Unlock(CType(23, RasterSupportType), "")
        RasterSupport.Unlock(CType(3, RasterSupportType), "")
        RasterSupport.Unlock(CType(19, RasterSupportType), "")
        RasterSupport.Unlock(CType(39, RasterSupportType), "")
        RasterSupport.Unlock(CType(40, RasterSupportType), "")
        RasterSupport.Unlock(CType(41, RasterSupportType), "")
        RasterSupport.Unlock(CType(44, RasterSupportType), "")
        RasterSupport.Unlock(CType(51, RasterSupportType), "")
        RasterSupport.Unlock(CType(51, RasterSupportType), "")
        RasterSupport.Unlock(CType(35, RasterSupportType), "")
        RasterSupport.Unlock(CType(34, RasterSupportType), "")
        RasterSupport.Unlock(CType(18, RasterSupportType), "")
        RasterSupport.Unlock(CType(5, RasterSupportType), "")
    End Sub

#Region "Convert Functions"

    'Get imageInfo for raw data
    Private Function GetImageInfo(ByVal bData As Byte()) As CodecsImageInfo
        ' Both readers wrap the caller's array in a read-only stream, so bData is never modified.
        Dim oIn As New MemoryStream(bData, False)
        GetImageInfo = m_oCodecs.GetInformation(oIn, False)

    End Function

    'Get image raw data is loaded
    Private Function loadImage(ByVal bData As Byte()) As RasterImage
        Dim oIn As New MemoryStream(bData, False)
        loadImage = m_oCodecs.Load(oIn)
    End Function

    'Convert loaded image to byteArray
    Private Function saveImage(ByVal oImg As RasterImage, ByVal lFormat As RasterImageFormat, _
                                ByVal iBitsPerPixel As Integer) As Byte()
        Return saveImage(oImg, lFormat, iBitsPerPixel, False)
    End Function

    ''' <summary>
    ''' Writes pages 1 through PageCount at the requested bits per pixel into a new memory stream
    ''' and returns its bytes. The image is disposed afterwards unless bDontDispose is True, so
    ''' callers must not use it again. A Nothing image gives Nothing.
    ''' </summary>
    Private Function saveImage(ByVal oImg As RasterImage, ByVal lFormat As RasterImageFormat, _
                                ByVal iBitsPerPixel As Integer, ByVal bDontDispose As Boolean) As Byte()

        If oImg Is Nothing Then
            Return Nothing
        End If

        Dim oOut As New MemoryStream()
        m_oCodecs.Save(oImg, oOut, lFormat, iBitsPerPixel, 1, oImg.PageCount, 1, CType(2, CodecsSavePageMode))

        ' release image if flag is not set
        If bDontDispose = False Then
            oImg.Dispose()
        End If

        Return oOut.ToArray()

    End Function

    ''' <summary>
    ''' Rotates in place and returns the same image, filling uncovered areas with white. The angle
    ''' is reduced modulo 360 and passed in hundredths of a degree, e.g. 90 gives 9000, and 450 also
    ''' gives 9000.
    ''' </summary>
    Private Function Rotate(ByVal oImg As RasterImage, ByVal fDegree As Single) As RasterImage
        Dim iDegree As Integer
        Dim oRAngle As RotateCommand
        Dim oBGColor As RasterColor

        iDegree = Int32.Parse((fDegree Mod 360.0) * 100.0)
        oBGColor = New RasterColor(255, 255, 255)
        oRAngle = New RotateCommand(iDegree, CType(3, RotateCommandFlags), oBGColor)
        oRAngle.Run(oImg)
        Return oImg
    End Function

    ''' <summary>
    ''' Images that are taller than wide are returned as they are. Square or landscape images are
    ''' turned by 90 degrees.
    ''' </summary>
    Private Function RotateUpright(ByVal oImg As RasterImage) As RasterImage
        If oImg.Width < oImg.Height Then
            Return oImg
        Else
            Return Rotate(oImg, 90)
        End If

    End Function

    ''' <summary>
    ''' Returns bData unchanged, with no re-encoding, when its format is one of the two accepted
    ''' formats, it is portrait, and it is not flagged as rotated. Otherwise the image is loaded,
    ''' made upright and saved at 1 bit per pixel in the target format, which drops all colour and
    ''' gray levels.
    ''' </summary>
    Public Overloads Function ConvertToTiff(ByVal bData As Byte()) As Byte()

        Dim oInfo As CodecsImageInfo = New CodecsImageInfo()
        Dim oImg As RasterImage

        oInfo = GetImageInfo(bData)

        ' Keine Konvertierung durchführen, da bereits das erwünschte Dateiformat vorliegt 
        If (oInfo.Format = CType(273, RasterImageFormat) Or oInfo.Format = CType(29, RasterImageFormat)) _
        And oInfo.Width < oInfo.Height And oInfo.IsRotated = False Then
            oInfo.Dispose()
            Return bData
        End If

        ' Disposed before loading because only its header values were needed.
        oInfo.Dispose()

        ' Datei einlesen
        oImg = loadImage(bData)

        ' Dokument um 90 Grad drehen, wenn nicht im Hochformat
        oImg = RotateUpright(oImg)

        ' Image abspeichern
        Return saveImage(oImg, CType(29, RasterImageFormat), 1)

    End Function

#End Region
End Class
End Namespace
