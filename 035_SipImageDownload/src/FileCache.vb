Option Explicit On

Public Class FileCache
    ''' <summary>
    ''' Upper bound used by DeleteFiles; because trimming runs before each insertion, the list
    ''' settles at MAX_FILE_COUNT + 1 entries. For example, at 10000 entries an add makes 10001, and
    ''' every later add first removes one entry and then adds one.
    ''' </summary>
    Private Const MAX_FILE_COUNT As Integer = 10000
    Private Shared meImagePath As String = ""
    ''' <summary>
    ''' Maps an ever-increasing insertion number to the path of a written file, so the smallest key
    ''' belongs to the oldest file still tracked.
    ''' </summary>
    Private Shared meFileList As New Dictionary(Of Integer, String)
    Private Shared meFileIndex As Integer = 0

    Public Shared Sub AddPage(ByVal doc As Document, page As Integer, ByVal data() As Byte)
        Try
            ' Writes the page under a name built from the document fields and the page number,
            ' replacing any earlier file for the same page, and records it for trimming only after
            ' the write. Errors are reported and swallowed, so a failed write leaves the page
            ' unavailable.
            Dim v_FilePath As String = GetFilePath(doc, page)
            IO.File.WriteAllBytes(v_FilePath, data)
            AddFileToList(v_FilePath)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' True only when every page in the inclusive range exists on disk; the scan stops at the first
    ''' missing page, and a range with pgFrom greater than pgTo returns True.
    ''' </summary>
    Public Shared Function PagesAvailable(doc As Document, ByVal pgFrom As Integer, ByVal pgTo As Integer) As Boolean
        Dim bAvailable As Boolean = True
        For i As Integer = pgFrom To pgTo
            If Not IsPageAvailable(doc, i) Then
                bAvailable = False
                Exit For
            End If
        Next i
        Return bAvailable
    End Function

    ''' <summary>
    ''' Returns one entry per page in the inclusive range, with an empty array for a missing page,
    ''' so index k always holds page pgFrom + k.
    ''' </summary>
    Public Shared Function GetPages(doc As Document, ByVal pgFrom As Integer, ByVal pgTo As Integer) As Byte()()
        Dim lstPages As New List(Of Byte())
        For i As Integer = pgFrom To pgTo
            lstPages.Add(GetPage(doc, i))
        Next i
        Return lstPages.ToArray
    End Function

    Public Shared Function GetPage(doc As Document, ByVal page As Integer) As Byte()
        If IsPageAvailable(doc, page) Then
            Return IO.File.ReadAllBytes(GetFilePath(doc, page))
        Else
            Return New Byte() {}
        End If
    End Function

    ''' <summary>
    ''' The memory stream stays open because an image made by Image.FromStream needs its stream for
    ''' the image's lifetime; decoding errors are reported and give Nothing, the same as a missing
    ''' page.
    ''' </summary>
    Public Shared Function GetPageImage(doc As Document, ByVal page As Integer) As Image
        Try
            If IsPageAvailable(doc, page) Then
                Return Image.FromStream(New IO.MemoryStream(GetPage(doc, page)))
            Else
                Return Nothing
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks the disk rather than meFileList, so any matching file in the image directory counts,
    ''' whether or not this process wrote it.
    ''' </summary>
    Public Shared Function IsPageAvailable(doc As Document, ByVal page As Integer) As Boolean
        Return IO.File.Exists(GetFilePath(doc, page))
    End Function

    ''' <summary>
    ''' For example, CC "EP", DocNo "123", KD "A1" and page 4 give ImagePath\EP123A1_4, with the
    ''' three fields joined without separators.
    ''' </summary>
    Private Shared Function GetFilePath(doc As Document, ByVal page As Integer) As String
        Return ImagePath & "\" & doc.CC & doc.DocNo & doc.KD & "_" & page.ToString
    End Function

    Private Shared ReadOnly Property ImagePath() As String
        Get
        ' Resolved on first use and reused afterwards; an empty string marks it as not yet
        ' resolved.
        If meImagePath.Length = 0 Then
            Dim v_TmpDir As New INavOptions.TempDirectory
            meImagePath = v_TmpDir.ImageDirectory
        End If
        Return meImagePath
        End Get
    End Property
    
    Private Shared Sub AddFileToList(ByVal f As String)
        DeleteFiles()
        meFileIndex += 1
        meFileList.Add(meFileIndex, f)
    End Sub

    Private Shared Sub DeleteFiles()
        Try
            ' n is how many entries exceed MAX_FILE_COUNT. Each pass deletes the file with the
            ' smallest, oldest key and drops it from the list, stopping when n reaches zero or
            ' GetFirstIndex returns -1 for an empty list.
            Dim n As Integer = meFileList.Count - MAX_FILE_COUNT
            If n > 0 Then
                Dim indx As Integer
                indx = CInt(GetFirstIndex())
                While (n > 0) And indx > -1
                    n -= 1
                    DeleteFile(meFileList.Item(indx))
                    meFileList.Remove(indx)
                    indx = CInt(GetFirstIndex())
                End While
            End If
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub
    
    Private Shared Sub DeleteFile(ByVal f As String)
        Try
            If IO.File.Exists(f) Then IO.File.Delete(f)
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan for the smallest key; returns -1 when the list is empty, which works because
    ''' keys start at 1.
    ''' </summary>
    Private Shared Function GetFirstIndex()
        Dim iRet As Integer = -1
        For Each f As Integer In meFileList.Keys
            If f < iRet Or iRet = -1 Then iRet = f
        Next
        Return iRet
    End Function

End Class
