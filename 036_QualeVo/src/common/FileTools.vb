Imports System.runtime.InteropServices
Imports System
Imports System.Threading.Thread


Namespace Common
    ''' <summary>
    ''' Declarations use the ANSI "A" entry points, so paths are passed as ANSI strings. Handles and
    ''' pointers are declared as Integer, which assumes a 32-bit process.
    ''' </summary>
    Friend Class FileTools

        'Function for Calling the "Öffnen" Dialog
        Private Declare Function GetOpenFileName Lib "comdlg32.dll" Alias "GetOpenFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Boolean

        Private Declare Function GetSaveFileName Lib "comdlg32.dll" Alias "GetSaveFileNameA" (ByRef pOpenfilename As OPENFILENAME) As Boolean

        Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

        'Constants for the Calling the "Öffnen" Dialog
        Const MAX_PATH As Short = 260
        Const ALLFILES As String = "Alle Dateien"
        Const OFS_MAXPATHNAME As Short = 128
        Const OF_CREATE As Short = &H1000S
        Const OF_READ As Short = &H0S
        Const OF_WRITE As Short = &H1S
        Const OFN_ALLOWMULTISELECT As Short = &H200S
        Const OFN_CREATEPROMPT As Short = &H2000S
        Const OFN_EXPLORER As Integer = &H80000
        'new look commdlg
        Const OFN_FILEMUSTEXIST As Short = &H1000S
        Const OFN_HIDEREADONLY As Short = &H4S
        Const OFN_NOCHANGEDIR As Short = &H8S
        Const OFN_NODEREFERENCELINKS As Integer = &H100000
        Const OFN_NONETWORKBUTTON As Integer = &H20000
        Const OFN_NOREADONLYRETURN As Short = &H8000S
        Const OFN_NOVALIDATE As Short = &H100S
        Const OFN_OVERWRITEPROMPT As Short = &H2S
        Const OFN_PATHMUSTEXIST As Short = &H800S
        Const OFN_READONLY As Short = &H1S
        Const OFN_SHOWHELP As Short = &H10S

        'Constants for the Copying a File with a ProgressBar and Cancel Button
        Const FOF_ALLOWUNDO As Integer = &H40
        Const FOF_NOCONFIRMATION As Integer = &H10
        Const FOF_SILENT As Integer = &H4
        Const FOF_NOERRORUI As Integer = &H400
        Const FO_DELETE As Integer = &H3

        Enum en_file_attr
            FILE_ATTRIBUTE_ARCHIVE = &H20
            FILE_ATTRIBUTE_DIRECTORY = &H10
            FILE_ATTRIBUTE_HIDDEN = &H2
            FILE_ATTRIBUTE_NORMAL = &H80
            FILE_ATTRIBUTE_READONLY = &H1
            FILE_ATTRIBUTE_SYSTEM = &H4
            FILE_ATTRIBUTE_TEMPORARY = &H100
        End Enum

        'Constants for Browse fo Folder Function
        Const BIF_RETURNONLYFSDIRS As Short = 1
        Const BIF_RETURNFSANCESTORS As Short = 8
        Const BIF_BROWSEFORCOMPUTER As Short = &H1000S
        Const BIF_BROWSEFORPRINTER As Short = &H2000S
        Enum EnumFolderFlag
            BrowseForPrinter = BIF_BROWSEFORPRINTER
            BrowseForComputer = BIF_BROWSEFORCOMPUTER
            BrowseForFolder = BIF_RETURNONLYFSDIRS
            BrowseForLocalFolder = BIF_RETURNFSANCESTORS
        End Enum
        'Structure with information about the Folder to be selected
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
        'funktion for Browse Dialog
        Private Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Integer
        Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
        'Constants for Retrieving the User's "Windows" Directory
        Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

        Private Declare Function PathIsDirectory Lib "shlwapi.dll" Alias "PathIsDirectoryA" (ByVal pszPath As String) As Integer
        Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
        Private Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Integer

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

        Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOperationData As SHFILEOPSTRUCT) As Integer

        Private Declare Function GetFileAttributes Lib "kernel32" Alias "GetFileAttributesA" (ByVal lpFileName As String) As Integer

        Private Declare Function GetFileTime Lib "kernel32" (ByVal hFile As Integer, ByRef lpCreationTime As FILETIME, ByRef lpLastAccessTime As FILETIME, ByRef lpLastWriteTime As FILETIME) As Integer
        Private Declare Function OpenFile Lib "kernel32" (ByVal lpFileName As String, ByRef lpReOpenBuff As OFSTRUCT, ByVal wStyle As Integer) As Integer
        Private Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
        Private Declare Function FindClose Lib "kernel32" (ByVal hFindFile As Integer) As Integer

        Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
        Private Declare Function CopyFileApi Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Integer) As Integer
        'functions for copying a file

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
            ''' The fixed 260-char array keeps the managed layout matching the native one, so
            ''' FindFirstFile can fill it.
            ''' </summary>
            <VBFixedString(260), MarshalAs(UnmanagedType.ByValArray, sizeconst:=260)> Dim cFileName() As Char '' MAX_PATH
            <VBFixedString(14), MarshalAs(UnmanagedType.ByValArray, sizeconst:=14)> Dim cAlternate() As Char
        End Structure

        Private Structure FILETIME
            Dim dwLowDateTime As Integer
            Dim dwHighDateTime As Integer
        End Structure

        Private Structure OFSTRUCT
            Dim cBytes As Byte
            Dim fFixedDisk As Byte
            Dim nErrCode As Short
            Dim Reserved1 As Short
            Dim Reserved2 As Short
            <VBFixedArray(OFS_MAXPATHNAME)> Dim szPathName() As Byte
            Public Sub Initialize()
                ' ReDim with 128 gives 129 bytes, because VB arrays take an upper bound.
                ReDim szPathName(OFS_MAXPATHNAME)
            End Sub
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

        ''' <summary>
        ''' Caches the system directory after the first successful GetSysDir call.
        ''' </summary>
        Private f As String
        Private Structure OPENFILENAME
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
        ''' Example: "Text|*.txt|Pictures" gives "Text\0*.txt\0Pictures\0*.*\0\0". Empty input gives
        ''' "". The Short counters make inputs over 32767 characters throw OverflowException.
        ''' </summary>
        Private Function MSA_ConvertFilterString( _
        ByRef strFilterIn As String) As String

            ' Input params:
            '   strFilterIn:  A string composed of simple matched pairs separated
            '                 with a bar character (|).
            ' Returns:  An API-compatible filter string.
            '
            ' This function converts a simple visible filter string to an
            ' invisibly delimited double-null terminated string needed
            ' by the API. If the original incoming filter string contained
            ' an odd number of strings, one is added to the end of the string
            ' indicating all files.
            ' If the string is an empty string, no conversion is done.

            Dim intCount As Short
            Dim intI As Short
            Dim intLast As Short
            Dim strTemp As String

            ' Initialize to Null String
            strTemp = ""

            ' Initialize your counting variables:
            intCount = 0
            intI = 1
            intLast = 1

            Do
                ' Find the next separator.  Must be contained "inside" the string.
                intLast = CShort(InStr(CInt(intI), strFilterIn, "|"))
                ' A bar at the start or right after another bar adds no entry, so empty entries
                ' drop out and later pairs shift.
                If intLast > intI Then
                    strTemp = strTemp & _
                    Mid(strFilterIn, CInt(intI), CInt(intLast - intI)) & vbNullChar
                    intCount = intCount + 1
                    intI = intLast + 1
                ElseIf intLast = intI Then
                    ' This would only happen with a "||" in the string.
                    intI = intLast + 1
                End If
            Loop Until intLast = 0
            ' The text after the last bar becomes the final entry.
            intLast = CShort(Len(strFilterIn))
            If intLast >= intI Then
                strTemp = strTemp & _
                Mid(strFilterIn, CInt(intI), CInt(intLast - intI) + 1) & vbNullChar
                intCount = intCount + 1
            End If
            If intCount Mod 2 = 1 Then
                ' Add in a "Show All Files" pair.
                strTemp = strTemp & "*.*" & vbNullChar
            End If
            If strTemp <> "" Then
                ' Add an extra vbNullChar to the end of the string
                strTemp = strTemp & vbNullChar
            End If
            ' Return the result.
            MSA_ConvertFilterString = strTemp
        End Function
        Private Sub OF_to_MSAOF(ByRef OF_Renamed As OPENFILENAME, ByRef msaof As MSA_OPENFILENAME)

            ' Output:
            '   msaof:  The simplified structure
            ' Copy the output parameters back into the msa_openfilename structure.
            msaof.strFullPathReturned = Left(OF_Renamed.lpstrFile, InStr(OF_Renamed.lpstrFile, Chr(0)))
            msaof.strFileNameReturned = OF_Renamed.lpstrFileTitle
            msaof.intFileOffset = OF_Renamed.nFileOffset
            msaof.intFileExtension = OF_Renamed.nFileExtension
        End Sub

        ''' <summary>
        ''' Example: "C:\a\b.txt" gives "C:\a\".
        ''' </summary>
        Private Function TrimPath(ByRef stringpath As Object) As String
            If Len(stringpath) > 0 Then
                Do While Right(CStr(stringpath), 1) <> "\"
                    stringpath = Left(CStr(stringpath), Len(stringpath) - 1)
                Loop
            End If
            TrimPath = CStr(stringpath)
        End Function
        Public Function FindFilePath(ByRef fPath As String) As Boolean
            Dim tmpFFData As WIN32_FIND_DATA

            tmpFFData = New WIN32_FIND_DATA

            ' INVALID_HANDLE_VALUE is -1, so any positive handle means at least one match.
            ' Wildcards in fPath match any fitting file.
            Dim hFind As Integer = FindFirstFile(fPath, tmpFFData)
            If hFind > 0 Then '' File Exists
                FindClose(hFind)
                FindFilePath = True
            Else
                FindFilePath = False
            End If
        End Function
        Public Function GetSysDir() As String
            If Len(f) = 0 Then
                f = Space(MAX_PATH + 1)
                ' The return value is the length without the terminator, for example 19 for
                ' "C:\Windows\System32". It is 0 on failure, which leaves f empty so the next call
                ' tries again.
                Dim t As Short = CShort(GetSystemDirectory(f, MAX_PATH))
                f = Mid(f, 1, t)
            End If
            GetSysDir = f
        End Function

        'returns True if sysfile is found, False if not found

        '    fName - file to check

        ' returns - If the file was found or not
        Public Function SysFileExists(ByRef fName As Object) As Boolean
            ' fName is an Object joined with "+", so it must convert to a string.
            SysFileExists = FindFilePath(GetSysDir() & "\" + fName)
        End Function

        Public Function FileExists(ByRef fName As String) As Boolean
            Return System.IO.File.Exists(fName)
        End Function

        'splits filepath to pathname and filename

        '    filePath - file (including path) to split
        '    fName - name of the file
        '    pathName - path containing the file

        '   Returns -  Whether the path could be split
        Public Function SplitFilePath(ByRef filePath As String, ByRef fName As String, ByRef pathName As String) As Boolean
            ' Example: "C:\a\b.txt" gives pathName "C:\a\", keeping the backslash, and fName
            ' "b.txt". With no backslash, pathName is the whole input, fName is "" and the result
            ' is False.
            On Error GoTo L0
            Dim ct As Short = CShort(Len(filePath))
            Do While (ct > 0) AndAlso Not (Mid(filePath, ct, 1) = "\")
                ct = CShort(ct - 1)
            Loop
            If ct > 0 Then
                pathName = Mid(filePath, 1, ct)
                fName = Mid(filePath, ct + 1)
                Return True
            Else
                pathName = filePath
                fName = ""
                Return False
            End If
            Exit Function
L0:
            Return False
        End Function

        'executes a file

        '    fName - file to be executed

        Public Sub ExecuteFile(ByRef fName As String)
            ' A null operation runs the file's default verb with "C:\" as working directory.
            ShellExecute(0, vbNullString, fName, vbNullString, "C:\", SW_SHOWNORMAL)
        End Sub

        Private Const SW_SHOWNORMAL As Short = 1

        Private Function FileTimeToDate(ByRef fTme As FILETIME) As Date
            Dim st As SYSTEMTIME
            Dim wSecs As Integer

            'load date part of date time
            FileTimeToSystemTime(fTme, st)
            FileTimeToDate = DateSerial(st.wYear, st.wMonth, st.wDay)

            'load the time into the date
            wSecs = st.wHour * 3600 + st.wMinute * 60 + st.wSecond

            FileTimeToDate = DateAdd(Microsoft.VisualBasic.DateInterval.Second, wSecs, FileTimeToDate)

        End Function

        'function to test if specific file attributes are set

        '    fName - file to test
        '    attr - attributes

        '    returns -  Whether the file attribute(s) are set
        Public Function fileAttr_Renamed(ByRef fName As String, ByRef attr As Integer) As Boolean
            ' True when any bit of attr is set, not all; attr 0 gives False. For a path that
            ' cannot be read GetFileAttributes returns -1 with all bits set, and the result is
            ' then False.
            Dim fa As Integer = GetFileAttributes(fName)
            If fa <> -1 AndAlso (fa And attr) <> 0 Then
                fileAttr_Renamed = True
            Else
                fileAttr_Renamed = False
            End If
        End Function

        'creates a directory

        '    path - path to be created

        '   Returns -  Whether the path could be created
        Public Function CreateDir(ByVal path As String) As Boolean
            ' Any exception ends in False. Directory.CreateDirectory creates missing parents
            ' itself.
            On Error GoTo L0
            If DirExists(path) = False Then
                ' An empty path is not an existing directory, so it reaches here and returns True
                ' without creating anything.
                If path.Length > 0 Then
                    CreateDir(System.IO.Directory.GetParent(path).FullName)
                    System.IO.Directory.CreateDirectory(path)
                End If
            End If

            Return True
            Exit Function
L0:
            Return False
        End Function

        'Returns True if directory was found

        '    path - path to check

        '   Returns - Whether the directory exists
        Public Function DirExists(ByVal path As String) As Boolean
            On Error GoTo L0
            Return System.IO.Directory.Exists(path)
            Exit Function
L0:
            Return False
        End Function

        'Deletes a file

        '    fPath - path of file to delete

        '   Returns -  Whether the file could be deleted
        Public Function KillSimpleFile(ByRef fPath As String) As Boolean

            ' A missing file counts as deleted.
            If Not FileExists(fPath) Then Return True

            ' Clears read-only so Kill can remove the file. This line sits before On Error, so a
            ' failure here propagates as an exception.
            SetAttr(fPath, Microsoft.VisualBasic.FileAttribute.Normal)

            On Error GoTo L0
            Kill(fPath)
            Return True
            Exit Function

L0:
            Return False
        End Function

        'Lets the user select a folder

        '    hwnd - parent window
        '    title - dialog title
        '    dwFlag - kind of folder to browse for

        'Returns -  The selected path
        Public Function SelectFolder(ByVal hwnd As Integer, ByRef title As String, Optional ByRef dwFlag As EnumFolderFlag = EnumFolderFlag.BrowseForFolder) As String
            Dim rslt As Integer
            Dim path As String
            Dim strPath As New String(Chr(0), 255)
            Dim bInfo As BROWSEINFO

            With bInfo
                .hOwner = hwnd
                .ulFlags = CInt(dwFlag)
                .pidlRoot = 0
                .lpszTitle = title
            End With
            rslt = SHBrowseForFolder(bInfo)
            ' Cancel gives a zero id list, so SHGetPathFromIDList fails and Nothing is returned.
            ' IIf evaluates both branches. The null-filled buffer keeps the Left length at 0 or
            ' more even then.
            path = CStr(IIf(SHGetPathFromIDList(rslt, strPath) <> 0, Left(strPath, InStr(strPath, Chr(0)) - 1), Nothing))
            Marshal.FreeCoTaskMem(New IntPtr(rslt))

            Return path
        End Function

        'Deletes a file

        '    fPath - path of file to delete

        '   Returns -  Whether the file could be deleted
        Public Function KillFile(ByRef fPath As String) As Boolean
            ' A missing file counts as deleted; read-only is cleared before deleting.
            If Not FileExists(fPath) Then Return True

            SetAttr(fPath, Microsoft.VisualBasic.FileAttribute.Normal)

            For ct As Short = 0 To 5 - 1
                On Error GoTo L0
                Kill(fPath)
                Return True
                Exit Function
L0:
                ' A failed Kill lands here and waits 500 ms before the loop goes on. Leaving the
                ' loop returns the default False.
                On Error GoTo -1
                Sleep(500)


            Next

        End Function

        'Copies a file to another location.

        '    srcFile - file to copy
        '    tarFile - target of the copy operation
        '    cancelIfExist - True if the operation should fail when the target file exists

        'Returns  - msg Error message

        Public Function CopyFile(ByRef srcFile As String, ByRef tarFile As String, Optional ByRef msg As Object = Nothing, Optional ByRef cancelIfExist As Boolean = False) As Boolean

            Dim ifExist As Integer

            On Error GoTo L0

            ' With 1, CopyFileA fails when tarFile exists and the function returns False.
            If cancelIfExist Then
                ifExist = 1
            Else
                ifExist = 0
            End If

            If CopyFileApi(srcFile, tarFile, ifExist) = 0 Then
                Return False
            Else
                Return True
            End If

            Exit Function

L0:
            ' msg is set only when an exception occurs, not when CopyFileA returns 0.
            msg = Err.Description
            Return False

        End Function

        'checks if a path is a filepath (not a directory)

        '    pth - path to be checked

        '   Returns -  Whether the path is a filepath (not a directory)
        Public Function IsFile(ByRef pth As String) As Boolean
            Return Not IsDir(pth)
        End Function

        'checks if a path is a directory (not a filepath)

        '    pth - path to be checked

        '    returns -  Whether the path is a directory
        Public Function IsDir(ByRef pth As String) As Boolean
            ' A path that does not exist is first created as a folder. IsDir then returns True for
            ' it, and IsFile returns False and leaves the new folder behind.
            CreateDir(pth)
            Return PathIsDirectory(pth) <> 0
        End Function

        'Get the parent folder

        '    pth - path to be checked

        '   Returns -  The full path of the parent folder
        Public Function GetParentFolder(ByRef pth As String) As String
            ' Example: "C:\a\b" gives "C:\a\". For a root, GetParent gives Nothing and .FullName
            ' throws.
            GetParentFolder = System.IO.Directory.GetParent(pth).FullName
            GetParentFolder = GetParentFolder & "\"
        End Function

        'Deletes a directory and all subdirectories

        '    path - Path to be deleted

        '    returns - Whether the directory could be deleted
        Public Function DelTree(ByVal path As String) As Boolean
            Dim result As SHFILEOPSTRUCT
            result = New SHFILEOPSTRUCT
            With result
                .wFunc = FO_DELETE
                ' SHFileOperation reads pFrom as a null-separated list ended by an empty entry, so
                ' the path needs two trailing nulls.
                .pFrom = path & vbNullChar & vbNullChar
                ' FOF_ALLOWUNDO sends the items to the Recycle Bin where the volume supports it.
                ' The other flags suppress dialogs and progress.
                .fFlags = FOF_SILENT Or FOF_NOCONFIRMATION Or FOF_ALLOWUNDO Or FOF_NOERRORUI
            End With
            ' Success needs both a zero return and no aborted operation.
            DelTree = (SHFileOperation(result) = 0) And Not result.fAnyOperationsAborted

        End Function

        Public Function setFileContent(ByVal path As String, ByVal sContent As String) As Boolean
            ' FileMode.Create truncates an existing file. StreamWriter writes UTF-8 without a byte
            ' order mark.
            Dim FILE_NAME As New System.IO.StreamWriter(System.IO.File.Open(path, System.IO.FileMode.Create, System.IO.FileAccess.Write))
            FILE_NAME.Write(sContent)
            FILE_NAME.Close()
            Return True
        End Function

        Public Function appendToFile(ByVal path As String, ByVal sContent As String) As Boolean
            ' FileMode.Append creates the file when it is missing.
            Dim FILE_NAME As New System.IO.StreamWriter(System.IO.File.Open(path, System.IO.FileMode.Append, System.IO.FileAccess.Write))
            FILE_NAME.Write(sContent)
            FILE_NAME.Close()
        End Function

        Public Function getFullContent(ByVal path As String) As String
            Dim sReturn As String

            Dim FILE_NAME As System.IO.StreamReader
            ' OpenText reads UTF-8, switching encoding if a byte order mark is found.
            FILE_NAME = System.IO.File.OpenText(path)

            sReturn = FILE_NAME.ReadToEnd()
            FILE_NAME.Close()

            Return sReturn
        End Function

        Public Function getExtension(ByRef pth As String) As String
            Dim myFile As New System.IO.FileInfo(pth)
            ' Example: "A.TIF" gives ".tif", dot included. A name without extension gives "".
            Return myFile.Extension.ToLower
        End Function

        Public Function GetFileName(ByRef pth As String) As String
            Dim myFile As New System.IO.FileInfo(pth)
            Return myFile.Name
        End Function

        Public Function GetFileSize(ByRef fn As String) As Long
            ' -1 marks a missing file, so it differs from a zero-byte file.
            Dim tmp As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(fn)
            If tmp.Exists = False Then
                Return -1
            Else
                Return tmp.Length
            End If
        End Function

    End Class
End Namespace
