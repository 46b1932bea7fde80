Imports System.Windows.Forms.Application
Imports System.Runtime.InteropServices                     'enable the use of marshalling
Imports IxsaLix.WindowsAPI.Shell32                       'enable the use of the shell32 Windows API Calls
Imports IxsaLix.WindowsAPI.Comctl32                      'enable the use of the Comctl32 Windows API Calls
Imports IxsaLix.WindowsAPI.Structs
Imports IxsaLix.WindowsAPI.Constants
Imports IxsaLix.Diagnostics

Namespace FileSystem
Public Class SipFileSystemItem
    Public Sub New()
        meFullPath = ""
    End Sub

#Region "   variables"
    ''' <summary>
    ''' Public fields that nothing here fills in, except Icon, which SetIcon assigns.
    ''' </summary>
    Public Id As Integer
    Public meFullPath As String
    Public Name As String
    Public Icon As Image
    Public Attributes As IO.FileAttributes
#End Region

    ''' <summary>
    ''' Returns "" when the directory does not exist. Otherwise it keeps drawing keys until it finds
    ''' a name not yet on disk. ext must be given without a dot, because the dot is inserted here.
    ''' For example, the directory "C:\Temp", the ext "dat" and a key of -42 give "C:\Temp\42.dat".
    ''' </summary>
    Public Shared Function GetFreeFileName(ByVal inParDirectory As String, _
                                            ByVal ext As String) As String
        'Haengt eine Nummer an den Parameter an, die Sicherstellt, dass der Dateiname eindeutig wird.
        Dim vKeyFileName As String = ""
        'Falls das Suchkriterium gefunden wurde
        Dim vFound As Boolean = False
        'Lese den Key und prüfe auf Dateiname
        Dim vUniqueKey As Integer = 0

        If IO.Directory.Exists(inParDirectory) = False Then Return vKeyFileName

        ' The loop ends only when File.Exists reports a free name.
        While (vFound = False)
            vUniqueKey = Tools.UniqueKey.CreateKey()

            ' Negative keys are flipped so that the name never starts with a minus sign.
            If (vUniqueKey < 0) Then
                vUniqueKey *= -1
            End If

            If Not IO.File.Exists((inParDirectory + "\" + vUniqueKey.ToString() + "." + ext)) Then
                vFound = True

                vKeyFileName = inParDirectory + "\" + vUniqueKey.ToString() + "." + ext
            End If
        End While

        Return vKeyFileName

    End Function

    ''' <summary>
    ''' The enum value is passed as the icon index into SHELL32.dll. Only the small icon is used,
    ''' but both extracted handles are destroyed after SetIcon has made its own bitmap copy.
    ''' </summary>
    Protected Sub SetIconFromShell32(ByVal icon As SystemIcons)
        Dim hIconSmall As IntPtr
        Dim hIconLarge As IntPtr
        hIconSmall = IntPtr.Zero
        hIconLarge = IntPtr.Zero

        WindowsAPI.Shell32.ExtractIconEx("%SystemRoot%\system32\SHELL32.dll", Convert.ToInt32(icon), hIconLarge, hIconSmall, 1)
        SetIcon(hIconSmall)
        If hIconSmall <> IntPtr.Zero Then WindowsAPI.User32.DestroyIcon(hIconSmall)
        If hIconLarge <> IntPtr.Zero Then WindowsAPI.User32.DestroyIcon(hIconLarge)
    End Sub

    Protected Sub SetIcon(ByVal path As String)
        If path.Trim().ToLower().Equals("file://") Then
            SetIconFromShell32(SystemIcons.Computer)
        Else
            Dim shfi As SHFILEINFO
            shfi = New SHFILEINFO()
            ' SHGFI_SMALLICON together with SHGFI_ICON asks for a small icon handle in shfi.hIcon.
            ' This method owns that handle and destroys it once SetIcon has copied it.
            Call SHGetFileInfo(path, FileAttributes.FILE_ATTRIBUTE_NORMAL, shfi, _
                               CUInt(Marshal.SizeOf(shfi)), _
                               FileInformationFlags.SHGFI_ICON Or FileInformationFlags.SHGFI_SMALLICON)
            SetIcon(shfi.hIcon)
            If shfi.hIcon <> IntPtr.Zero Then WindowsAPI.User32.DestroyIcon(shfi.hIcon)
        End If
    End Sub

    Protected Sub SetIcon(ByVal iconPtr As IntPtr)
        ' A zero handle, meaning the lookup failed, leaves Icon unchanged.
        If (iconPtr.ToInt32() > 0) Then

            Dim ic As System.Drawing.Icon = System.Drawing.Icon.FromHandle(iconPtr)
            Dim tempbitmap As System.Drawing.Bitmap = ic.ToBitmap()
            ' The icon is drawn onto a white bitmap, so transparent areas end up white in the
            ' stored Image.
            Dim bm As System.Drawing.Bitmap = New System.Drawing.Bitmap(tempbitmap.Width, tempbitmap.Height)                   'new bitmap with background
            Dim g As Graphics = Graphics.FromImage(bm)                                                      'graphic of bm
            g.Clear(Color.White)                                                                            'white background
            g.DrawImage(tempbitmap, New Drawing.Point(0, 0))                                                        'overdraw
            g.Dispose()                                                                                     'release
            ' Image.FromHbitmap builds the stored Image, after which the GDI bitmap, the temporary
            ' bitmaps and the icon wrapper are all released. The caller still owns iconPtr.
            Dim hBitmap As IntPtr = bm.GetHbitmap()
            Me.Icon = Image.FromHbitmap(hBitmap)                                                  'apply bitmap
            WindowsAPI.Gdi32.DeleteObject(hBitmap)
            bm.Dispose()
            tempbitmap.Dispose()
            ic.Dispose()

        End If
    End Sub

    Public Overridable ReadOnly Property Parent() As SipFileSystemItem
        Get
            Dim parentPath As String = ""
            If GetParentPath(FullPath, parentPath) Then
                Dim itm As New SipFileSystemItem()
                itm.FullPath = parentPath
                Return itm
            End If
            Return Nothing
        End Get
    End Property

    Protected Overridable Function GetParentPath(ByVal inPath As String, _
                                                 ByRef outPath As String) As Boolean
        Dim success As Boolean
        If inPath Is Nothing Then
            outPath = ""
            Return False
        End If

        If inPath.Trim().ToLower.Equals("file://") Then
            outPath = ""
            Return False
        End If

        Try
            Dim folderSplitter As String = ""
            ' Trailing slashes are stripped first, so "C:\Data\" has the same parent as "C:\Data".
            inPath = inPath.Trim().TrimEnd(New Char() {"\"}).TrimEnd(New Char() {"/"}).Trim()
            If inPath.Contains("/") Then
                folderSplitter = "/"
            ElseIf inPath.Contains("\") Then
                folderSplitter = "\"
            End If

            If folderSplitter.Length > 0 Then
                outPath = inPath.Substring(0, inPath.LastIndexOf(folderSplitter)).Trim()
                ' The backslash is restored after a bare drive letter so that the parent of
                ' "C:\Data" is the root "C:\" and not the drive-relative "C:".
                If outPath.EndsWith(":") Then outPath = outPath.Replace(":", ":\")
                success = True
            Else
                'ok lets see if the inPath has the following structure: <DRIVE_LETTER>:
                outPath = "file://"
                ' A segment with no separator is treated as a drive at the top, so its parent is
                ' the pseudo-root.
                success = True
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            success = False
        End Try

        Return success
    End Function

#Region "   attributes"
    Public Property FullPath() As String
        Get
            ' meFullPath is a public field and can be set to Nothing directly, so the getter also
            ' normalizes it to "".
            If (meFullPath Is Nothing) Then meFullPath = ""
            Return meFullPath
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then
                meFullPath = ""
            Else
                meFullPath = value
            End If
        End Set
    End Property
#End Region

#Region "   overridables"
    Public Overrides Function ToString() As String
        Return FullPath
    End Function
#End Region

#Region "   Constants"
    ''' <summary>
    ''' The members are icon indices passed to ExtractIconEx.
    ''' </summary>
    Enum SystemIcons
        RAM = 6
        CDRom = 11
        Computer = 15
    End Enum
#End Region
End Class
End Namespace
