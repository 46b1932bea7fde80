Option Strict Off

Imports IxsaLix.Diagnostics
Imports System.IO

Namespace FileSystem
    Public Class SipFolder
        Inherits SipFileSystemItem

        Public Folder As DirectoryInfo
        Public IsComputer As Boolean = False
        Public IsDrive As Boolean = False

        Public Sub New(ByVal inFolder As String)
            MyBase.New()
            Me.FullPath = inFolder
            Try
                If inFolder.Trim.ToLower.Equals("file://") Then
                    IsComputer = True
                    Me.Name = "Computer"
                    Me.SetIcon(inFolder)
                    Me.Attributes = 0
                Else
                    IsComputer = False
                    ' For a missing directory Folder stays Nothing, so the enumeration methods
                    ' later fail inside their Try blocks and return empty arrays.
                    If Directory.Exists(inFolder) Then
                        Me.Folder = New DirectoryInfo(inFolder)
                        Me.SetIcon(inFolder)
                        Me.Name = Folder.Name
                        Me.Attributes = Me.Folder.Attributes
                    End If
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Log.Write("IxsaLix::SipFile::New " & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Name and FullPath are both the drive name, which is its root path.
        ''' </summary>
        Public Sub New(ByVal inDrive As DriveInfo)
            MyBase.New()
            Me.Name = inDrive.Name
            Me.FullPath = inDrive.Name
            Me.Attributes = 0
            Me.IsDrive = True
            ' CD-ROM and RAM drives get fixed shell icons; every other type takes its icon from
            ' the root path.
            If DriveTypeContains(inDrive.DriveType, DriveType.CDRom) Then
                Me.SetIconFromShell32(SystemIcons.CDRom)
            ElseIf DriveTypeContains(inDrive.DriveType, DriveType.Ram) Then
                Me.SetIconFromShell32(SystemIcons.RAM)
            Else
                Me.SetIcon(inDrive.Name)
            End If
            ' Folder is assigned only when the root is reachable, which enumeration of this drive
            ' depends on.
            If Directory.Exists(Me.FullPath) Then
                Me.Folder = New DirectoryInfo(Me.FullPath)
            End If
        End Sub

        Public Overrides ReadOnly Property Parent() As SipFileSystemItem
            Get
                Log.Write("IxsaLix::SipFile::Parent 1")
                ' Returns Nothing at the top of the hierarchy rather than wrapping a missing
                ' parent.
                If MyBase.Parent Is Nothing Then Return Nothing
                Log.Write("IxsaLix::SipFile::Parent 2")
                Return New SipFolder(MyBase.Parent.FullPath)
            End Get
        End Property

        ''' <summary>
        ''' Bitwise subset test on the enum values: Fixed (3) And CDRom (5) gives 1, not 5, so
        ''' False; CDRom (5) And CDRom (5) gives 5, so True.
        ''' </summary>
        Private Function DriveTypeContains(ByVal inType1 As DriveType, ByVal inType2 As DriveType) As Boolean
            If (inType1 And inType2) = inType2 Then Return True
            Return False

        End Function

#Region "Public Methods"

        Public Function GetDirectories() As SipFolder()
            Try
                ' Each drive the system reports becomes a child through the drive constructor.
                If IsComputer Then
                    Dim drives As DriveInfo() = DriveInfo.GetDrives()
                    Dim outDirectories As New List(Of SipFolder)
                    For Each d As DriveInfo In drives
                        outDirectories.Add(New SipFolder(d))
                    Next
                    Return outDirectories.ToArray()
                Else
                    Dim dirInfos As DirectoryInfo() = Me.Folder.GetDirectories()
                    Dim outDirectories As New List(Of SipFolder)
                    For Each dirInfo As DirectoryInfo In dirInfos
                        ' Children are built from full paths, so each goes through the path
                        ' constructor's existence check.
                        outDirectories.Add(New SipFolder(dirInfo.FullName))
                    Next
                    Return outDirectories.ToArray()
                End If
            Catch ex As Exception
                ' Any failure, such as denied access or a Nothing Folder, is reported and yields
                ' an empty array, so callers can always iterate the result.
                ErrorReporting.ReportError(ex)
                Return New SipFolder() {}
            End Try

        End Function
        Public Function GetFiles() As SipFile()
            Try
                If IsComputer Then
                    ' The computer root holds drives only, never files directly.
                    Return New SipFile() {}
                Else
                    Dim fileInfos As FileInfo() = Me.Folder.GetFiles()
                    Dim outFiles As New List(Of SipFile)
                    For Each fileInfo As FileInfo In fileInfos
                        ' Each file is wrapped by path, getting its own name, icon and attributes.
                        outFiles.Add(New SipFile(fileInfo.FullName))
                    Next
                    Return outFiles.ToArray()
                End If
            Catch ex As Exception
                ErrorReporting.ReportError(ex)
                Return New SipFile() {}
            End Try

        End Function

#End Region

    End Class
End Namespace
