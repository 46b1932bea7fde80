' Wraps Win32 calls from kernel32, shell32, comdlg32 and shlwapi, plus System.IO, into file and
' folder helpers: existence checks, path splitting, copying, deletion with retries, recursive
' directory creation, folder picking, opening files with their default action, and whole-file
' reads and writes. Several methods build on each other. SysFileExists goes through GetSysDir and
' FindFilePath, KillFile and KillSimpleFile check FileExists first, and IsFile and IsDir route
' through CreateDir and DirExists. The only shared state is the system directory cached by
' GetSysDir. The Declares carry no charset modifier, so strings are marshalled as ANSI, matching
' the A-suffixed entry points.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileSystem
Imports System.IO


Namespace Common
Friend Class FileTools

    ''' <summary>
    ''' Returns the attribute bit mask, or -1 when the path can't be read; fileAttr_Renamed tests
    ''' bits against it.
    ''' </summary>
    Private Declare Function GetFileAttributes Lib "kernel32" Alias "GetFileAttributesA" (ByVal lpFileName As String) As Integer

#Region "CommonDialog API"

    '-- Constants
    Private Const SW_SHOWNORMAL As Short = 1
    Private Const ALLFILES As String = "Alle Dateien"
    ''' <summary>
    ''' OFN_ values are bits for the Win32 OPENFILENAME Flags field.
    ''' </summary>
    Private Const OFN_ALLOWMULTISELECT As Short = &H200
    Private Const OFN_CREATEPROMPT As Short = &H2000
    Private Const OFN_EXPLORER As Integer = &H80000
    Private Const OFN_FILEMUSTEXIST As Short = &H1000
    Private Const OFN_HIDEREADONLY As Short = &H4
    Private Const OFN_NOCHANGEDIR As Short = &H8
    Private Const OFN_NODEREFERENCELINKS As Integer = &H100000
    Private Const OFN_NONETWORKBUTTON As Integer = &H20000
    Private Const OFN_NOREADONLYRETURN As Short = &H8000S
    Private Const OFN_NOVALIDATE As Short = &H100
    Private Const OFN_OVERWRITEPROMPT As Short = &H2
    Private Const OFN_PATHMUSTEXIST As Short = &H800
    Private Const OFN_READONLY As Short = &H1
    Private Const OFN_SHOWHELP As Short = &H10
    ''' <summary>
    ''' FO_DELETE and the FOF_ flags feed SHFILEOPSTRUCT in DelTree; combined there they give
    ''' &amp;H454, which still fits the Short fFlags field.
    ''' </summary>
    Private Const FO_DELETE As Integer = &H3
    Private Const FOF_SILENT As Integer = &H4
    Private Const FOF_NOCONFIRMATION As Integer = &H10
    Private Const FOF_ALLOWUNDO As Integer = &H40
    Private Const FOF_NOERRORUI As Integer = &H400
    ''' <summary>
    ''' MAX_PATH sizes the WIN32_FIND_DATA name buffer and the GetSysDir buffer.
    ''' </summary>
    Private Const MAX_PATH As Short = 260
    Private Const OFS_MAXPATHNAME As Short = 128
    Private Const OF_CREATE As Short = &H1000
    Private Const OF_READ As Short = &H0
    Private Const OF_WRITE As Short = &H1

    ''' <summary>
    ''' BIF_ bits are copied into EnumFolderFlag and end up in BROWSEINFO.ulFlags.
    ''' </summary>
    Private Const BIF_RETURNONLYFSDIRS As Short = 1
    Private Const BIF_RETURNFSANCESTORS As Short = &H8
    Private Const BIF_BROWSEFORCOMPUTER As Short = &H1000
    Private Const BIF_BROWSEFORPRINTER As Short = &H2000

    '-- Types
    Private Structure OPENFILENAME
        ''' <summary>
        ''' Fields follow the native OPENFILENAME order because the whole structure is passed ByRef
        ''' to GetOpenFileNameA and GetSaveFileNameA; reordering or retyping a field shifts every
        ''' later one.
        ''' </summary>
        Dim lStructSize As Integer
        Dim hWndOwner As Integer
        Dim hInstance As Integer
        Dim lpstrFilter As String
        Dim lpstrCustomFilter As Integer
        Dim nMaxCustrFilter As Integer
        Dim nFilterIndex As Integer
        Dim lpstrFile As String
        Dim nMaxFile As Integer
        Dim lpstrFileTitle As String
        Dim nMaxFileTitle As Integer
        Dim lpstrInitialDir As String
        Dim lpstrTitle As String
        Dim FLAGS As Integer
        Dim nFileOffset As Short
        Dim nFileExtension As Short
        Dim lpstrDefExt As String
        Dim lCustrData As Integer
        Dim lpfnHook As Integer
        Dim lpTemplateName As Integer
    End Structure

    ''' <summary>
    ''' Managed-side mirror of the dialog results; OF_to_MSAOF copies the returned path, title and
    ''' offsets from OPENFILENAME into it.
    ''' </summary>
    Private Structure MSA_OPENFILENAME
        Dim strFilter As String
        Dim lngFilterIndex As Integer
        Dim strInitialDir As String
        Dim strInitialFile As String
        Dim strDialogTitle As String
        Dim strDefaultExtension As String
        Dim lngFlags As Integer
        Dim strFullPathReturned As String
        Dim strFileNameReturned As String
        Dim intFileOffset As Short
        Dim intFileExtension As Short
    End Structure

    ''' <summary>
    ''' Passed ByRef to SHFileOperationA; after the call fAnyOperationsAborted tells whether any
    ''' part was cancelled, which DelTree folds into its result.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

    Private Structure OFSTRUCT
        Dim cBytes As Byte
        Dim fFixedDisk As Byte
        Dim nErrCode As Short
        Dim Reserved1 As Short
        Dim Reserved2 As Short
        <VBFixedArray(OFS_MAXPATHNAME)> Dim szPathName() As Byte
        ''' <summary>
        ''' Allocates szPathName with bounds 0 to OFS_MAXPATHNAME, so 129 bytes; until this runs the
        ''' array is Nothing.
        ''' </summary>
        Public Sub Initialize()
            ReDim szPathName(OFS_MAXPATHNAME)
        End Sub
    End Structure

    '-- API Functions
    Private Declare Function GetOpenFileName Lib "comdlg32.dll" _
         Alias "GetOpenFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Boolean

    Private Declare Function GetSaveFileName Lib "comdlg32.dll" _
         Alias "GetSaveFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Boolean

    Private Declare Function ShellExecute Lib "shell32.dll" _
         Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Private Declare Function SHFileOperation Lib "shell32.dll" _
        Alias "SHFileOperationA" (ByRef lpFileOperationData As SHFILEOPSTRUCT) As Integer

    Private Declare Function ShowWindow Lib "user32" ( _
         ByVal hwnd As Integer, _
         ByVal nCmdShow As Integer) As Integer

    Private Declare Function GetSystemDirectory Lib "kernel32" _
         Alias "GetSystemDirectoryA" ( _
         ByVal lpBuffer As String, _
         ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Returns a search handle, or -1 on failure; a successful handle has to be released with
    ''' FindClose, as FindFilePath does.
    ''' </summary>
    Private Declare Function FindFirstFile Lib "kernel32" _
         Alias "FindFirstFileA" ( _
         ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer

    Private Declare Function FindClose Lib "kernel32" _
         (ByVal hFindFile As Integer) As Integer

    Private Declare Function OpenFile Lib "kernel32" _
        (ByVal lpFileName As String, ByRef lpReOpenBuff As OFSTRUCT, ByVal wStyle As Integer) As Integer

    Private Declare Function CloseHandle Lib "kernel32" _
         (ByVal hObject As Integer) As Integer


#End Region

    Private Declare Function GetFileTime Lib "kernel32" (ByVal hFile As Integer, ByRef lpCreationTime As FILETIME, ByRef lpLastAccessTime As FILETIME, ByRef lpLastWriteTime As FILETIME) As Integer

    Private Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Integer

    Private Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Integer
    ''' <summary>
    ''' Writes the path into a caller-supplied string buffer, so SelectFolder pre-fills one and
    ''' trims it at the first null.
    ''' </summary>
    Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer

    ''' <summary>
    ''' Returns nonzero for a directory; the conversion to Boolean in IsDir treats any nonzero value
    ''' as True.
    ''' </summary>
    Private Declare Function PathIsDirectory Lib "shlwapi.dll" Alias "PathIsDirectoryA" (ByVal pszPath As String) As Integer

    ''' <summary>
    ''' A nonzero bFailIfExists makes the copy fail instead of overwriting; the return value is zero
    ''' on failure.
    ''' </summary>
    Private Declare Function CopyFileApi Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Integer) As Integer


    Private Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    Private Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure
    Private Structure WIN32_FIND_DATA
        Dim dwFileAttributes As Integer
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        ''' <summary>
        ''' Inline fixed-length char arrays match the native MAX_PATH and 14-character name buffers,
        ''' so the structure size lines up with what FindFirstFileA writes.
        ''' </summary>
        <VBFixedString(MAX_PATH), MarshalAs(UnmanagedType.ByValArray, SizeConst:=MAX_PATH)> Dim cFileName() As Char
        <VBFixedString(14), MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Dim cAlternate() As Char
    End Structure

    ''' <summary>
    ''' Values go straight into BROWSEINFO.ulFlags in SelectFolder, so they can be combined with Or.
    ''' </summary>
    Public Enum EnumFolderFlag
        BrowseForPrinter = BIF_BROWSEFORPRINTER
        BrowseForComputer = BIF_BROWSEFORCOMPUTER
        BrowseForFolder = BIF_RETURNONLYFSDIRS
        BrowseForLocalFolder = BIF_RETURNFSANCESTORS
    End Enum

    ''' <summary>
    ''' Bit values for the attr argument of fileAttr_Renamed; several can be Or-ed together to test
    ''' for any of them.
    ''' </summary>
    Public Enum en_file_attr
        FILE_ATTRIBUTE_ARCHIVE = &H20
        FILE_ATTRIBUTE_DIRECTORY = &H10
        FILE_ATTRIBUTE_HIDDEN = &H2
        FILE_ATTRIBUTE_NORMAL = &H80
        FILE_ATTRIBUTE_READONLY = &H1
        FILE_ATTRIBUTE_SYSTEM = &H4
        FILE_ATTRIBUTE_TEMPORARY = &H100
    End Enum

    Private Structure BROWSEINFO
        Dim hOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

#Region "First implementations"
    '**************************************************************
    ' File Dialogs
    '
    ' Diese Funktion wandelt einen Filter-String im VBA-Format in die 
    ' Form um, die für die Concommdlg-Dialoge benötigt wird.
    ' Ein VBA-Filter-String hat folgende Form:
    '
    ' <Beschreibung1>|<Filter1>|<Beschreibung2>|<Filter2>...
    '
    ' Die Pipe-Symbole müssen hier durch Nullzeichen ersetzt werden
    Private Function MSA_ConvertFilterString(ByRef strFilterIn As String) As String
        Dim strFilterOut As String = ""
        Dim intCount As Short = 0
        Dim intNull As Short = 1
        Dim intSearchStart As Short = 1

        ' convert all "|" characters to Nulls
        Do
            ' Each pass finds the next pipe from intSearchStart and emits a segment only if it is
            ' non-empty, so leading or doubled pipes as in "a||b" add no empty entry; InStr
            ' returning 0 ends the loop.
            intNull = InStr(intSearchStart, strFilterIn, "|")
            If (intNull > intSearchStart) Then
                strFilterOut = strFilterOut & Mid(strFilterIn, intSearchStart, intNull - intSearchStart) & vbNullChar
                intCount = intCount + 1
                intSearchStart = intNull + 1
            ElseIf (intNull = intSearchStart) Then
                intSearchStart = intNull + 1
            End If
        Loop Until intNull = 0

        ' assume that the last character is a "|" and so the last part of the 
        ' string is a filter specification. If the string does not end in "|" 
        ' then add the last part of the string to the filter string. This 
        ' allows the programmer to be a little sloppy.
        intNull = Len(strFilterIn)
        ' Text after the last pipe becomes its own part; if the input ends in a pipe,
        ' intSearchStart is past the end and nothing is added.
        If intNull >= intSearchStart Then
            strFilterOut = strFilterOut & Mid$(strFilterIn, intSearchStart, intNull - intSearchStart + 1) & vbNullChar
            intCount = intCount + 1
        End If

        ' Add *.* if the filter has an odd number of parts
        If intCount Mod 2 = 1 Then
            strFilterOut = strFilterOut & "*.*" & vbNullChar
        End If

        ' finally, make sure that the filter ends with two null characters.
        If strFilterOut <> "" Then
            strFilterOut = strFilterOut & vbNullChar
        End If

        Return strFilterOut
    End Function

    ' OPENFILENAME_to_MSA_OPENFILENAME
    ' Convert the contents of an OPENFILENAME structure to an
    ' MSA_OPENFILENAME structure.
    ' Code copied from Microsoft Knowledge Base
    Private Sub OF_to_MSAOF(ByRef OF_Renamed As OPENFILENAME, ByRef msaof As MSA_OPENFILENAME)
        ' Keeps lpstrFile up to and including its first null; if no null is present, InStr gives 0
        ' and the result is empty.
        msaof.strFullPathReturned = Left(OF_Renamed.lpstrFile, InStr(OF_Renamed.lpstrFile, vbNullChar))
        msaof.strFileNameReturned = OF_Renamed.lpstrFileTitle
        msaof.intFileOffset = OF_Renamed.nFileOffset
        msaof.intFileExtension = OF_Renamed.nFileExtension
    End Sub
#End Region

    Private Function TrimPath(ByRef stringpath As Object) As String
        Dim tmp As String
        ' Drops characters from the end until the last one is a backslash, so "C:\data\a.mdb"
        ' becomes "C:\data\". The parameter is ByRef, so the caller's variable is shortened too.
        If Len(stringpath) > 0 Then
            Do Until Right(stringpath, 1) = "\"
                stringpath = Left(stringpath, Len(stringpath) - 1)
            Loop
        End If
        tmp = stringpath
        Return tmp
    End Function

    ''' <summary>
    ''' searches if the given file can be found in the file system.
    ''' </summary>
    ''' <param name="fPath">file path to search</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function FindFilePath(ByRef fPath As String) As Boolean
        Dim fInfo As WIN32_FIND_DATA
        Dim ret As Boolean
        ' FindFirstFileA accepts wildcards, so a pattern such as "C:\x\*.mdb" gives True when any
        ' match exists.
        Dim h As Integer = FindFirstFile(fPath, fInfo)
        ' A failed search returns -1, which this test treats as not found.
        If h > 0 Then
            ret = True
        Else
            ret = False
        End If
        If h <> -1 Then FindClose(h)
        Return ret
    End Function

    Public Function GetSysDir() As String
        ' Static keeps the directory between calls, so the API is called only until a non-empty
        ' result is cached.
        Static ss As String
        Dim i As Short
        If Len(ss) = 0 Then
            ss = Space(MAX_PATH + 1)
            ' The API returns the number of characters copied; Mid cuts the space padding to that
            ' length. A 0 return leaves ss empty, so the next call tries again.
            i = GetSystemDirectory(ss, MAX_PATH)
            ss = Mid(ss, 1, i)
        End If
        Return ss
    End Function

    ''' <summary>
    ''' searches if the given file can be found in the system directory.
    ''' </summary>
    ''' <param name="fName">the file name to check only</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function SysFileExists(ByRef fName As Object) As Boolean
        Dim s As String
        ' Builds the system directory, a backslash and the bare name, then reuses FindFilePath for
        ' the lookup.
        s = GetSysDir() & "\" + fName
        Return FindFilePath(s)
    End Function

    ''' <summary>
    ''' checks if the file exists in the given directory
    ''' </summary>
    ''' <param name="fName">File Name without a path</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Function FileExists(ByRef fName As String) As Boolean
        ' File.Exists is False for directories, for empty paths and when access fails, and it
        ' resolves relative names against the current directory.
        Return File.Exists(fName)
    End Function

    ''' <summary>
    ''' separates a file path into its name and directory
    ''' </summary>
    ''' <param name="filePath">the complete file path</param>
    ''' <param name="fName">out: file name only</param>
    ''' <param name="pathName">out: path only</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SplitFilePath(ByRef filePath As String, ByRef fName As String, ByRef pathName As String) As Boolean
        On Error GoTo L0
        Dim p As Short
        ' p is a Short, so an input longer than 32767 characters raises an overflow that the
        ' handler turns into False.
        p = Len(filePath)
        ' Scans backward from the end for the last backslash; p stops at 0 when there is none.
        Do Until p < 1 OrElse Mid(filePath, p, 1) = "\"
            p = p - 1
        Loop
        ' For "C:\data\x.mdb", p lands on the backslash at position 8, giving pathName "C:\data\"
        ' and fName "x.mdb".
        If p > 0 Then
            pathName = Mid(filePath, 1, p)
            fName = Mid(filePath, p + 1)
            Return True
        Else
            ' With no backslash, the whole input is returned as the path and False signals that no
            ' split happened.
            pathName = filePath
            fName = ""
            Return False
        End If
L0:     Return False
    End Function

    Public Sub ExecuteFile(ByRef fName As String)
        ' A null verb runs the file's default action, the working directory is fixed at C:\, and
        ' the returned status is discarded, so failures are not reported.
        ShellExecute(0, vbNullString, fName, vbNullString, "C:\", SW_SHOWNORMAL)
    End Sub


#Region "conversion get dates"
    Private Function FileTimeToDate(ByRef fTme As FILETIME) As Date
        Dim ret As Date
        Dim s As Integer
        Dim sTme As SYSTEMTIME
        FileTimeToSystemTime(fTme, sTme)
        ' The date part comes from year, month and day; the time of day is then added as a count
        ' of seconds.
        ret = DateSerial(sTme.wYear, sTme.wMonth, sTme.wDay)
        s = (sTme.wHour + 1) * 3600 + sTme.wMinute * 60 + sTme.wSecond
        ret = DateAdd(DateInterval.Second, s, ret)
        Return ret
    End Function
#End Region

    Public Function fileAttr_Renamed(ByRef fName As String, ByRef attr As Integer) As Boolean
        Dim ret As Boolean
        Dim a As Integer = GetFileAttributes(fName)
        ' True when any bit of attr is set; -1 means the attributes could not be read and gives
        ' False. For attr &H12 (directory Or hidden), any directory or hidden file passes.
        If a <> -1 AndAlso (a And attr) <> 0 Then ret = True Else ret = False
        Return ret
    End Function

    Public Function CreateDir(ByVal path As String) As Boolean
        On Error GoTo L0
        ' Recursion walks up through Directory.GetParent until an existing ancestor or an empty
        ' path stops it, then creates each level on the way back down.
        If Not DirExists(path) AndAlso path.Length > 0 Then
            'parent directory
            Dim dir As String = Directory.GetParent(path).FullName
            'if not exists => create parent before
            CreateDir(dir)
            'create directory
            Directory.CreateDirectory(path)
        End If
        ' The recursive call's result is ignored, and Directory.CreateDirectory also creates any
        ' missing ancestors. A root has no parent, so GetParent returns Nothing, and the resulting
        ' error lands at L0 with False.
        Return True
L0:     Return False
    End Function

    Public Function DirExists(ByVal path As String) As Boolean
        On Error GoTo L0
        Dim info As DirectoryInfo
        ' The DirectoryInfo constructor throws for empty or malformed paths and the handler maps
        ' that to False; a path naming a file also gives False.
        info = New DirectoryInfo(path)
        Return info.Exists
L0:     Return False
    End Function

    Public Function KillSimpleFile(ByRef fPath As String) As Boolean
        ' delete file even if it is a read only file
        If Not FileExists(fPath) Then Return True
        ' Clearing the attributes lets Kill remove read-only files; this runs before the error
        ' handler is set, so a failure here propagates to the caller.
        SetAttr(fPath, FileAttribute.Normal)
        On Error GoTo L0
        Kill(fPath)
        Return True
L0:     Return False
    End Function


    ''' <summary>
    ''' selects a folder
    ''' </summary>
    ''' <param name="hwnd">window handle</param>
    ''' <param name="title">dialog title</param>
    ''' <param name="dwFlag">flag</param>
    ''' <returns>selected folder</returns>
    ''' <remarks></remarks>
    Public Function SelectFolder(ByVal hwnd As Integer, ByRef title As String, Optional ByRef dwFlag As EnumFolderFlag = EnumFolderFlag.BrowseForFolder) As String
        Dim b As String, lngDir As Integer
        Dim pathname As String
        Dim bi As BROWSEINFO
        ' 255 nulls form the output buffer; the text before the first null is the chosen path.
        pathname = New String(CChar(vbNullChar), 255)
        bi.hOwner = hwnd
        bi.ulFlags = dwFlag
        ' A zero root starts the browse at the desktop.
        bi.pidlRoot = 0
        bi.lpszTitle = title
        ' Cancelling returns 0, which SHGetPathFromIDList rejects, so the method then returns
        ' Nothing.
        lngDir = SHBrowseForFolder(bi)
        ' IIf evaluates both branches, so Left runs even on failure; with an untouched buffer
        ' InStr is 1 and Left yields an empty string, which is then discarded.
        b = IIf(SHGetPathFromIDList(lngDir, pathname), Left(pathname, InStr(pathname, vbNullChar) - 1), Nothing)
        Return b
    End Function

    Public Function KillFile(ByRef fPath As String) As Boolean
        ' delete file even if it is a read only file
        Dim bRet As Boolean
        Dim iCount As Short
        If Not FileExists(fPath) Then Return True
        SetAttr(fPath, FileAttribute.Normal)
        ' Up to five attempts with a 500 ms pause after each failure, so a locked file is retried
        ' for about 2.5 seconds before False is returned.
        While iCount < 5
            On Error GoTo L0
            Kill(fPath)
            Return True
' On Error GoTo -1 clears the active error so the handler can catch the next attempt's failure;
' without it a second failure would go to the caller instead of L0.
L0:         On Error GoTo -1
            Threading.Thread.Sleep(500)
            iCount = iCount + 1
        End While
        ' bRet is never assigned, so reaching this line gives False.
        Return bRet

    End Function

    Public Function CopyFile(ByRef srcFile As String, ByRef tarFile As String, Optional ByRef msg As Object = Nothing, Optional ByRef cancelIfExist As Boolean = False) As Boolean
        On Error GoTo L0
        Dim nCancelIfExist As Integer
        ' cancelIfExist maps to CopyFileA's bFailIfExists, so True leaves an existing target
        ' untouched and the method returns False.
        If cancelIfExist Then
            nCancelIfExist = 1
        Else
            nCancelIfExist = 0
        End If
        ' An API failure returns False without filling msg; msg is set only when an exception
        ' reaches L0.
        If CopyFileApi(srcFile, tarFile, nCancelIfExist) = 0 Then Return False
        Return True
L0:     msg = Err.Description
        Return False
    End Function

    Public Function IsFile(ByRef pth As String) As Boolean
        ' Anything that isn't a directory counts as a file, including paths that CreateDir failed
        ' to create.
        Return Not IsDir(pth)
    End Function
    Public Function IsDir(ByRef pth As String) As Boolean
        Dim ret As Boolean
        'par kann eine Datei oder ein Verzeichnis sein => wenn nicht vorhanden, erzeuge nun als DIR
        CreateDir(pth)
        ret = PathIsDirectory(pth)
        Return ret
    End Function

    Public Function GetParentFolder(ByRef pth As String) As String
        ' "C:\a\b.txt" gives "C:\a\"; a root path has no parent, so GetParent returns Nothing and
        ' the call throws.
        Return Directory.GetParent(pth).FullName + "\"
    End Function

    Public Function DelTree(ByVal path As String) As Boolean
        Dim fileOp As SHFILEOPSTRUCT
        fileOp.wFunc = FO_DELETE
        ' SHFileOperation reads pFrom as a list of null-terminated names closed by an extra null,
        ' hence the two trailing nulls.
        fileOp.pFrom = path & vbNullChar & vbNullChar
        ' Undo sends items to the Recycle Bin where possible; the other flags suppress the
        ' progress, error and confirmation dialogs, so the call runs unattended.
        fileOp.fFlags = FOF_ALLOWUNDO Or FOF_SILENT Or FOF_NOERRORUI Or FOF_NOCONFIRMATION
        ' Success needs both a zero return and no aborted operation; And evaluates both sides
        ' without short-circuiting.
        Return SHFileOperation(fileOp) = 0 And fileOp.fAnyOperationsAborted = 0
    End Function

    Public Function setFileContent(ByVal path As String, ByVal sContent As String) As Boolean
        ' FileMode.Create truncates an existing file or makes a new one, and StreamWriter writes
        ' UTF-8 without a byte order mark. Errors propagate, so True only means the write
        ' finished.
        Dim f As New StreamWriter(File.Open(path, FileMode.Create, FileAccess.Write))
        f.Write(sContent)
        f.Close()
        Return True
    End Function
    Public Function appendToFile(ByVal path As String, ByVal sContent As String) As Boolean
        ' FileMode.Append creates the file if it is missing and starts writing at the end.
        Dim f As New StreamWriter(File.Open(path, FileMode.Append, FileAccess.Write))
        f.Write(sContent)
        f.Close()
        Return True
    End Function

    Public Function getFullContent(ByVal path As String) As String
        ' File.OpenText reads the file as UTF-8 and honours a byte order mark if one is present.
        Dim f As StreamReader = File.OpenText(path)
        Dim s As String = f.ReadToEnd()
        f.Close()
        Return s
    End Function

    Public Function getExtension(ByRef pth As String) As String
        Dim f As FileInfo = New FileInfo(pth)
        ' The extension includes the dot and is empty when there is none, so "Report.MDB" gives
        ' ".mdb".
        Return f.Extension.ToLower()
    End Function

    Public Function GetFileName(ByRef pth As String) As String
        Dim f As FileInfo = New FileInfo(pth)
        ' Only the last path segment is returned, e.g. "C:\a\b.txt" gives "b.txt"; the file does
        ' not need to exist.
        Return f.Name
    End Function

    Public Function GetFileSize(ByRef fn As String) As Integer
        Dim fInfo As FileInfo = My.Computer.FileSystem.GetFileInfo(fn)
        ' -1 marks a missing file; Length is a Long, so a file of 2 GiB or more overflows the
        ' Integer conversion and throws.
        If Not fInfo.Exists Then Return -1
        Return fInfo.Length
    End Function
End Class
End Namespace
