' Wraps one file path as a file-system item. Name, icon and attributes are filled from disk only
' when the file exists. Its parent is exposed as a folder item.
Namespace FileSystem
    Public Class SipFile
        Inherits SipFileSystemItem

        Public File As System.IO.FileInfo

        Public Sub New(ByVal inFile As String)
            Me.FullPath = inFile
            If System.IO.File.Exists(inFile) Then
                Me.File = New System.IO.FileInfo(inFile)
                Me.SetIcon(inFile)
                Me.Name = Me.File.Name
                Me.Attributes = Me.File.Attributes
            End If
        End Sub
        ''' <summary>
        ''' Delegates to the path constructor, so both entry points share the same existence check.
        ''' </summary>
        Public Sub New(ByVal inFile As System.IO.FileInfo)
            Me.New(inFile.FullName)
        End Sub

        Public Overrides ReadOnly Property Parent() As SipFileSystemItem
            Get
                Return New SipFolder(MyBase.Parent.FullPath)
            End Get
        End Property
    End Class
End Namespace
