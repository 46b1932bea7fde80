''' <summary>
''' Small helpers for padding a string, probing a keyed collection, changing a window's Z-order,
''' writing a string to a file and reading or setting query-string parameters. All three URL methods
''' rely on FindUrlParam, which accepts "name=" only at the start of the string or right after
''' "&amp;" or "?", so "id" does not match inside "xid=7"; it returns 0 when there is no such match.
''' </summary>
Friend Class IsTools

  Private Declare Function SetWindowPos Lib "user32" ( _
         ByVal hWnd As Integer, _
         ByVal hWndInsertAfter As Integer, _
         ByVal x As Integer, _
         ByVal y As Integer, _
         ByVal cx As Integer, _
         ByVal cy As Integer, _
         ByVal wFlags As Integer) As Integer

  Private Declare Function PathIsDirectory Lib "shlwapi.dll" Alias "PathIsDirectoryA" (ByVal pszPath As String) As Integer

  Private Const SWP_NOMOVE As Short = &H2S
  Private Const SWP_NOSIZE As Short = &H1
  Private Const SWP_NOACTIVATE As Short = &H10
  Private Const SWP_SHOWWINDOW As Short = &H40
  Private Const FLAGS As Short = SWP_NOMOVE Or SWP_NOSIZE
  Private Const HWND_TOPMOST As Short = -1
  Private Const HWND_NOTOPMOST As Short = -2

  ''' <summary>
  ''' Only the first character of fil is used as padding, and an empty fil also becomes "0" in the
  ''' caller's variable because it is ByRef. A string of ln characters or more is returned uncut:
  ''' ("7", 3) gives "007", or "700" with right set.
  ''' </summary>
  Public Function ExtendString(ByVal str_Renamed As String, ByRef ln As Integer, Optional ByRef fil As String = "", Optional ByRef right_Renamed As Boolean = False) As String
    If Len(fil) = 0 Then
      fil = "0"
    End If
    If ln - Len(str_Renamed) <= 0 Then
      ExtendString = str_Renamed
      Exit Function
    End If
    If right_Renamed Then
      ExtendString = str_Renamed.PadRight(ln, CChar(fil))
    Else
      ExtendString = str_Renamed.PadLeft(ln, CChar(fil))
    End If
  End Function


  Public Function InCollection(ByRef clObj As Collection, ByRef keyStr As String, Optional ByRef isObj As Boolean = False) As Boolean
    On Error GoTo L0
    Dim x As Object
    If isObj Then
      x = clObj.Item(keyStr)
    Else
      x = clObj.Item(keyStr)
    End If
    InCollection = True
    Exit Function
L0:
    InCollection = False
  End Function

  ''' <summary>
  ''' The late-bound Item lookup raises for a missing key or any other error, and each such error
  ''' yields False.
  ''' </summary>
  Public Function InListView(ByRef lstitms As Object, ByRef key As String) As Boolean
    On Error GoTo L0
    Dim x As Object
    x = lstitms.Item(key)
    InListView = True
    Exit Function
L0:
    InListView = False
  End Function


  ''' <summary>
  ''' FLAGS keeps the window's position and size, so only its Z-order changes; topWnd is the
  ''' insert-after handle, such as HWND_TOPMOST.
  ''' </summary>
  Public Function SetTopMostWindow(ByRef mainWnd As Integer, ByRef topWnd As Integer) As Integer
    Return SetWindowPos(mainWnd, topWnd, 0, 0, 0, 0, FLAGS)
  End Function

  Public Function ContainsData(ByRef data() As Byte) As Boolean
    If data Is Nothing Then
      Return False
    End If
    ' A one-byte array counts as empty; True needs two bytes or more.
    If data.Length > 1 Then
      Return True
    End If
    Return False
  End Function

  Public Sub SaveToFile(ByRef fName As String, ByRef buf As String)
    Dim i As Short, sName As String
    Dim fileTools As New DataBase.Common.FileTools
    ' Errors of the delete are ignored; a failed open or write is raised to the caller.
    On Error Resume Next
    sName = fName
    ' The file is deleted first because a Binary open does not truncate, so old bytes past the end
    ' of buf would otherwise stay.
    fileTools.KillFile(sName)
    On Error GoTo 0
    i = FreeFile()
    FileOpen(i, sName, OpenMode.Binary, OpenAccess.Write)
    FilePut(i, buf)
    FileClose(i)
  End Sub

  Public Sub ClearLog()
  End Sub

  Public Sub Log(ByRef txt As String)
  End Sub

  Public Function GetUrlParamValueLng(ByRef URL As String, ByRef name As String, Optional ByVal def As Long = 0) As Long
    Dim p As Object
    p = GetUrlParamValue(URL, name)
    If (p.Length > 0) And IsNumeric(p) Then
      Return CLng(p)
    End If
    Return def
  End Function

  Public Function GetUrlParamValue(ByRef URL As String, ByRef name As String) As String
    Dim b As Short
    Dim e As Short
    b = FindUrlParam(URL, name)
    If b > 0 Then
      e = InStr(b, URL, "&")
      If e <= 0 Then
        e = Len(URL) + 1
      End If
      ' For "a.asp?xid=7&id=5" and "id", b is 13 and no "&" follows, so e is 17; b then moves past
      ' "id=" to 16, and Mid returns "5".
      b = b + Len(name) + 1
      Return Mid(URL, b, e - b)
    Else
      Return ""
    End If
  End Function

  Public Function SetUrlParam(ByVal URL As String, ByRef name As String, ByRef value As String) As String
    Dim b As Short
    Dim e As Short
    b = FindUrlParam(URL, name)
    If b > 0 Then
      e = InStr(b, URL, "&")
      If e <= 0 Then
        e = Len(URL) + 1
      End If
      ' b now points at "=", so Left keeps "name=" and Mid keeps the following "&" and everything
      ' after it.
      b = b + Len(name)
      URL = Left(URL, b) & value & Mid(URL, e)
    Else
      URL = URL & "&" & name & "=" & value
      ' This collapses the doubled "&" left when URL already ended in "&", and it applies anywhere
      ' in the string.
      URL = Replace(URL, "&&", "&")
    End If
    Return URL
  End Function

  Private Function FindUrlParam(ByRef URL As String, ByRef name As String) As Integer
    Dim p As Integer = InStr(URL, name & "=")
    Do While p > 1
      If InStr("&?", Mid(URL, p - 1, 1)) > 0 Then Exit Do
      p = InStr(p + 1, URL, name & "=")
    Loop
    Return p
  End Function

End Class
