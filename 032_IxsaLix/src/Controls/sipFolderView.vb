' Shows the contents of one file system folder in a two-column grid (icon and name) and lets the
' user navigate it. ShowFolderContent rebuilds a Hashtable keyed by consecutive integers 0..n-1.
' Its entries are a ".." entry first, then subfolders, then files, and each item's Id is set to
' its key. Rows are added under the same Id, and cell clicks map a row back to its item through
' that key. A click raises focus events. A double-click raises selection events, and on a folder
' it also reloads the view with that folder, so double-clicking ".." moves up.
Imports IxsaLix.Diagnostics
Imports IxsaLix.FileSystem

Namespace Controls
Public Class SipFolderView
    Inherits SipExtendedView

#Region "Fields and properties"
    Public Event FileFocused(ByVal file As SipFile)
    Public Event FileSelected(ByVal file As SipFile)

    Public Event FileSystemItemFocused(ByVal item As SipFileSystemItem)
    Public Event FileSystemItemSelected(ByVal item As SipFileSystemItem)

    Public Event FolderFocused(ByVal folder As SipFolder)
    Public Event FolderSelected(ByVal folder As SipFolder)

    Public Event ItemAdded(ByVal row As SipViewRow, ByVal fileSystemItem As SipFileSystemItem)

    Private meActiveFolder As SipFolder
    Private itemList As Hashtable

    ''' <summary>
    ''' Desktop directory of the current user, offered as a default starting folder.
    ''' </summary>
    Public Shared ReadOnly Property StandartPath() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        End Get
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal folder As String)
        MyBase.New()
    End Sub
#End Region

#Region "Public methods"
    Public Overrides Sub Init()
        MyBase.Init()
    End Sub

    Public Sub InitView(ByVal folder As String)
        meActiveFolder = New SipFolder(folder)
        Me.InitView(meActiveFolder)
    End Sub

    ''' <summary>
    ''' A Nothing folder is ignored and leaves the current columns and rows untouched. Otherwise the
    ''' columns are rebuilt before any rows are added.
    ''' </summary>
    Public Sub InitView(ByVal folder As SipFolder)
        If Not (folder Is Nothing) Then
            InitList()
            ShowFolderContent(folder)
        End If
    End Sub
#End Region

#Region "Private methods"
    Private Sub InitList()
        Dim colImg As DataGridViewImageColumn

        Me.Columns.Clear()

        colImg = New DataGridViewImageColumn
        colImg.Name = "colImg"
        colImg.Width = 25
        colImg.HeaderText = ""

        Me.Columns.Clear()
        Me.Columns.Add(colImg)

        ' Columns.Add returns the new column's index, which becomes the column that
        ' SipExtendedView resizes.
        Me.ResizeColumn = Me.Columns.Add("colName", "Name")
    End Sub

    Private Sub ShowFolderContent(ByVal folder As SipFolder)
        meActiveFolder = folder

        ' A fresh table restarts Ids at 0 on every navigation. The order of the three Add calls
        ' fixes the display order.
        itemList = New Hashtable()

        AddBackFolder(itemList)
        AddFolder(itemList)
        AddFiles(itemList)

        AddItemsToList(itemList)
    End Sub

    Private Sub AddItemsToList(ByVal itemList As Hashtable)
        Dim fItem As SipFileSystemItem
        Dim columnData(1) As Object

        Me.Rows.Clear()

        ' Hashtable enumeration order is not insertion order, so the loop reads keys 0..Count-1 to
        ' keep the ".."/folders/files sequence that AddToItemList gave them.
        For i As Integer = 0 To itemList.Count - 1
            fItem = itemList(i)
            columnData(0) = fItem.Icon
            columnData(1) = fItem.Name

            Me.Rows.Add(fItem.Id, columnData)
            ' Rows(fItem.Id) fetches the row just added under that key, so handlers receive both
            ' the row and its item.
            RaiseEvent ItemAdded(Me.Rows(fItem.Id), fItem)
        Next
    End Sub

    Private Sub AddBackFolder(ByRef itemList As Hashtable)
        Dim backFolder As SipFolder
        Dim tmpFolder As SipFolder

        Try
            Log.Write("IxsaLix::AddBackFolder start;")
            If (meActiveFolder Is Nothing) Then
                Log.Write("IxsaLix::AddBackFolder meActiveFolder is nothing")
                Exit Sub
            End If

            ' The ".." label goes on a new SipFolder object, not on meActiveFolder. At a root with
            ' no parent, the entry points to the folder itself, so selecting it just reloads the
            ' same view.
            tmpFolder = New SipFolder(meActiveFolder.FullPath)
            Log.Write("IxsaLix::AddBackFolder 1;")
            If (tmpFolder Is Nothing) Then
                Log.Write("IxsaLix::AddBackFolder tmpFolder is nothing")
            End If

            backFolder = tmpFolder.Parent

            If (backFolder Is Nothing) Then
                tmpFolder.Name = ".."
                Log.Write("IxsaLix::AddBackFolder 2")
                Me.AddToItemList(itemList, tmpFolder)
            Else
                backFolder.Name = ".."
                Log.Write("IxsaLix::AddBackFolder 3")

                Me.AddToItemList(itemList, backFolder)
            End If
            Log.Write("IxsaLix::AddBackFolder 4")
        Catch ex As Exception
            ' A failure here is reported and logged, and no ".." entry is added. AddFolder and
            ' AddFiles still run.
            ErrorReporting.ReportError(ex)
            Log.Write("IxsaLix::AddBackFolder " & ex.Message)
        End Try
    End Sub

    Private Sub AddFolder(ByRef itemList As Hashtable)
        Dim folders() As SipFolder

        folders = meActiveFolder.GetDirectories

        For Each folder As SipFolder In folders
            Me.AddToItemList(itemList, folder)
        Next
    End Sub

    Private Sub AddFiles(ByRef itemList As Hashtable)
        Dim files() As SipFile

        files = meActiveFolder.GetFiles

        For Each file As SipFile In files
            Me.AddToItemList(itemList, file)
        Next
    End Sub

    Private Sub AddToItemList(ByRef itemList As Hashtable, ByVal inItem As SipFileSystemItem)
        ' The next Id equals the current count, which keeps keys dense and in insertion order.
        Dim index As Integer = itemList.Count
        inItem.Id = index

        itemList.Add(index, inItem)
    End Sub

    Protected Overrides Sub OnCellClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellClick(e)

        If (e.RowIndex > -1) Then
            ' The row's key is the item Id given in AddItemsToList, so it indexes itemList
            ' directly.
            Me.OnFileSystemItemFocused(itemList(Convert.ToInt32(Me.Rows.ItemByIndex(e.RowIndex).Key)))
        End If
    End Sub

    Protected Overrides Sub OnCellDoubleClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellDoubleClick(e)

        If (e.RowIndex > -1) Then
            Me.OnFileSystemItemSelected(itemList(Convert.ToInt32(Me.Rows.ItemByIndex(e.RowIndex).Key)))
        End If
    End Sub
#End Region

#Region "File system events"
    ''' <summary>
    ''' The generic event always fires first, then the file- or folder-specific one. A folder
    ''' selection also navigates into that folder.
    ''' </summary>
    Protected Sub OnFileSystemItemSelected(ByVal item As SipFileSystemItem)
        RaiseEvent FileSystemItemSelected(item)

        If (TypeOf (item) Is SipFile) Then
            Me.OnFileSelected(item)
        ElseIf (TypeOf (item) Is SipFolder) Then
            Me.OnFolderSelected(item)
        End If
    End Sub

    Protected Sub OnFolderSelected(ByVal folder As SipFolder)
        RaiseEvent FolderSelected(folder)
        ShowFolderContent(folder)
    End Sub

    Protected Sub OnFileSelected(ByVal file As SipFile)
        RaiseEvent FileSelected(file)
    End Sub

    Protected Sub OnFileSystemItemFocused(ByVal item As SipFileSystemItem)
        RaiseEvent FileSystemItemFocused(item)

        If (TypeOf (item) Is SipFile) Then
            Me.OnFileFocused(item)
        ElseIf (TypeOf (item) Is SipFolder) Then
            Me.OnFolderFocused(item)
        End If
    End Sub

    Protected Sub OnFolderFocused(ByVal folder As SipFolder)
        RaiseEvent FolderFocused(folder)
    End Sub

    Protected Sub OnFileFocused(ByVal file As SipFile)
        RaiseEvent FileFocused(file)
    End Sub
#End Region

#Region "Getters/setters"

    ''' <summary>
    ''' Files are read again from the active folder on each call and compared case-insensitively by
    ''' name. Subfolders are not checked.
    ''' </summary>
    Public Function Contains(ByVal inFileName As String) As Boolean
        Dim files As SipFile()
        Dim retVal As Boolean = False

        files = meActiveFolder.GetFiles()

        For Each inFile As SipFile In files
            If (inFile.Name.ToLower().Equals(inFileName.ToLower())) Then
                retVal = True
                Exit For
            End If
        Next

        Return retVal
    End Function

    Public Property ActiveFolder() As SipFolder
        Get
            Return meActiveFolder
        End Get
        Set(ByVal value As SipFolder)
            ' Assignments made before the base view's initDone flag is set are ignored.
            ' Afterwards, the assignment reloads the view, and ShowFolderContent stores the new
            ' folder.
            If (initDone) Then
                Me.InitView(value)
            End If
        End Set
    End Property
#End Region
End Class
End Namespace
