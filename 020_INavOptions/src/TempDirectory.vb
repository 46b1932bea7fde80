''' <summary>
''' class for maintenance of TEMP dir
''' </summary>
''' <remarks></remarks>
Public Class TempDirectory
    Private meDirectory As String = ""
    Private meImageDirectory As String = ""

    ''' <summary>
    ''' CONSTUCTOR
    ''' sets directory to %TEMP%\INAV_TEMP
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        meDirectory = My.Computer.FileSystem.SpecialDirectories.Temp & "\INAV_TEMP"
        meImageDirectory = meDirectory & "\IMAGE"
    End Sub

    ''' <summary>
    ''' returns the temp dir
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Directory() As String
        Get
            Return meDirectory
        End Get
    End Property

    Public ReadOnly Property ImageDirectory() As String
        Get
            Return meImageDirectory
        End Get
    End Property

    ''' <summary>
    ''' [re]creates the temp dir
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateDirectory()
        DeleteDirectory()
        CreatePath(meDirectory)
        CreateImageDirectory()
    End Sub

    Public Sub CreateImageDirectory()
        DeleteImageDirectory()
        CreatePath(meImageDirectory)
    End Sub

    ''' <summary>
    ''' deletes tempdir and all files in it
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteDirectory()
        DeletePath(meDirectory)
    End Sub

    Public Sub DeleteImageDirectory()
        DeletePath(meImageDirectory)
    End Sub

    Private Sub DeletePath(ByVal inPath As String)
        Try
            If System.IO.Directory.Exists(inPath) Then
                System.IO.Directory.Delete(inPath, True)
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub CreatePath(ByVal inPath As String)
        Try
            If Not System.IO.Directory.Exists(inPath) Then
                System.IO.Directory.CreateDirectory(inPath)
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
End Class
