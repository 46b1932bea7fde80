Imports System.Runtime.InteropServices

''' <summary>
''' Declarations of the Windows API calls used by the library (SipAeroForm, Screen, SipTreeView,
''' SipFlatTextBox, SipFileSystemItem, RTF). Every caller catches a failing call, so on systems
''' without these DLLs the calls fail and the callers fall back.
''' </summary>
Namespace WindowsAPI

Public Class User32
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)> _
    Private Shared Function NativeSendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As Structs.POINT) As Integer
    End Function

    ''' <summary>
    ''' Mono has no user32, and there the call does nothing. So under Mono the two messages the
    ''' library sends, EM_GETSCROLLPOS and EM_SETSCROLLPOS, read and set the vertical scroll
    ''' position (lParam.y, in pixels) on the scroll bar through which Mono's text box scrolls.
    ''' </summary>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByRef lParam As Structs.POINT) As Integer
        If Type.GetType("Mono.Runtime") Is Nothing Then Return NativeSendMessage(hWnd, msg, wParam, lParam)

        Dim textBox As TextBoxBase = CType(Control.FromHandle(hWnd), TextBoxBase)
        Dim bar As ScrollBar = CType(GetType(TextBoxBase).GetField("vscroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(textBox), ScrollBar)
        If msg = Constants.Misc.EM_GETSCROLLPOS Then
            lParam.y = bar.Value
        ElseIf msg = Constants.Misc.EM_SETSCROLLPOS Then
            ' As on Windows, the position stops where the last page of text is shown.
            bar.Value = Math.Max(bar.Minimum, Math.Min(lParam.y, bar.Maximum - bar.LargeChange + 1))
        End If
        Return 1
    End Function

    <DllImport("user32.dll", EntryPoint:="DestroyIcon")> _
    Private Shared Function NativeDestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Frees an icon handle made by Bitmap.GetHicon. Mono has no user32, and there nothing is freed.
    ''' </summary>
    Public Shared Sub DestroyIcon(ByVal hIcon As IntPtr)
        If Type.GetType("Mono.Runtime") Is Nothing Then NativeDestroyIcon(hIcon)
    End Sub

    ''' <summary>
    ''' nBar 0 is the horizontal and 1 the vertical scroll bar.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function GetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer
    End Function
End Class

Public Class Gdi32
    ''' <summary>
    ''' GetDC lives in user32; it is kept here beside GetDeviceCaps, which needs the DC.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function CreateDIBSection(ByVal hdc As IntPtr, ByRef pbmi As Structs.BITMAPINFO, ByVal iUsage As UInt32, ByRef ppvBits As IntPtr, ByVal hSection As IntPtr, ByVal dwOffset As UInt32) As IntPtr
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function BitBlt(ByVal hdc As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As UInt32) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function

    <DllImport("gdi32.dll")> _
    Public Shared Function DeleteEnhMetaFile(ByVal hemf As IntPtr) As Boolean
    End Function
End Class

Public Class GdiPlus
    ''' <summary>
    ''' Called once with a zero size and no buffer to get the needed size, then with the buffer.
    ''' </summary>
    <DllImport("gdiplus.dll")> _
    Public Shared Function GdipEmfToWmfBits(ByVal hEmf As IntPtr, ByVal cbData16 As Integer, ByVal pData16 As Byte(), ByVal iMapMode As Integer, ByVal eFlags As Constants.EmfToWmfBitsFlags) As Integer
    End Function
End Class

Public Class Shell32
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function ExtractIconEx(ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As Integer
    End Function

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Constants.FileAttributes, ByRef psfi As Structs.SHFILEINFO, ByVal cbFileInfo As UInteger, ByVal uFlags As Constants.FileInformationFlags) As IntPtr
    End Function
End Class

Public Class DWM
    <DllImport("dwmapi.dll")> _
    Public Shared Function DwmExtendFrameIntoClientArea(ByVal hWnd As IntPtr, ByRef pMarInset As Structs.DWM_MARGINS) As Integer
    End Function

    <DllImport("dwmapi.dll")> _
    Private Shared Function DwmIsCompositionEnabled(ByRef pfEnabled As Boolean) As Integer
    End Function

    ''' <summary>
    ''' Glass needs Windows Vista or later (NT 6) with desktop composition switched on. Anywhere
    ''' else, or when dwmapi cannot be called, the answer is False.
    ''' </summary>
    Public Shared Function AeroPossible() As Boolean
        If Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Environment.OSVersion.Version.Major < 6 Then
            Return False
        End If
        Try
            Dim enabled As Boolean = False
            DwmIsCompositionEnabled(enabled)
            Return enabled
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

Public Class UxTheme
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Public Shared Function DrawThemeTextEx(ByVal hTheme As IntPtr, ByVal hdc As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal text As String, ByVal iCharCount As Integer, ByVal dwFlags As Integer, ByRef pRect As Structs.RECT, ByRef pOptions As Structs.S_DTTOPTS) As Integer
    End Function
End Class

Public Class Structs
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure POINT
        Public x As Integer
        Public y As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer

        Public Sub New(ByVal inLeft As Integer, ByVal inTop As Integer, ByVal inRight As Integer, ByVal inBottom As Integer)
            Left = inLeft
            Top = inTop
            Right = inRight
            Bottom = inBottom
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure BITMAPINFOHEADER
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As Integer
        Public biSizeImage As Integer
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER
        Public bmiColors As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure DWM_MARGINS
        Public cxLeftWidth As Integer
        Public cxRightWidth As Integer
        Public cyTopHeight As Integer
        Public cyBottomHeight As Integer

        Public Sub New(ByVal inLeft As Integer, ByVal inRight As Integer, ByVal inTop As Integer, ByVal inBottom As Integer)
            cxLeftWidth = inLeft
            cxRightWidth = inRight
            cyTopHeight = inTop
            cyBottomHeight = inBottom
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure S_DTTOPTS
        Public dwSize As Integer
        Public dwFlags As Integer
        Public crText As Integer
        Public crBorder As Integer
        Public crShadow As Integer
        Public iTextShadowType As Integer
        Public ptShadowOffset As POINT
        Public iBorderSize As Integer
        Public iFontPropId As Integer
        Public iColorPropId As Integer
        Public iStateId As Integer
        Public fApplyOverlay As Integer
        Public iGlowSize As Integer
        Public pfnDrawTextCallback As IntPtr
        Public lParam As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure
End Class

End Namespace

Namespace WindowsAPI.Constants

Public Class Misc
    Public Const EM_GETSCROLLPOS As Integer = &H4DD
    Public Const EM_SETSCROLLPOS As Integer = &H4DE
End Class

Public Enum EmfToWmfBitsFlags As Integer
    EmfToWmfBitsFlagsDefault = 0
    EmfToWmfBitsFlagsEmbedEmf = 1
    EmfToWmfBitsFlagsIncludePlaceable = 2
    EmfToWmfBitsFlagsNoXORClip = 4
End Enum

Public Enum FileAttributes As UInteger
    FILE_ATTRIBUTE_NORMAL = &H80
End Enum

Public Enum FileInformationFlags As UInteger
    SHGFI_SMALLICON = &H1
    SHGFI_ICON = &H100
End Enum

End Namespace
