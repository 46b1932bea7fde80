''' <summary>
''' Holds the two stopword lists, a global one and a project one, behind a lazily created shared
''' default instance. The constructor loads each list from the file path in the options. If loading
''' fails, it creates and saves a new project file, and it seeds the global list from the built-in
''' defaults. CopyStopwords and CopyStopwords2 merge the lists into a caller's list, and GetCache
''' turns that merge into a StopWordCache. The other methods open, save, replace or extend either
''' list through file dialogs. Replacing a list through its property moves the IsDefault flag to the
''' new list.
''' </summary>
Public Class WordList
  Private Shared g_defaultList As WordList

  Public Shared Property [Default]() As WordList
    Get
      If g_defaultList Is Nothing Then g_defaultList = New WordList
      Return g_defaultList
    End Get
    Private Set(ByVal value As WordList)
      g_defaultList = value
    End Set
  End Property

  Public Sub New()
    m_projectList = New SubWordList
    m_projectList.IsDefault = True
    m_projectList.FileName = INavOptions.ExtendedInterface.Default.StopWordFileProject
    If m_projectList.CanLoad() Then
      m_projectList.Load()
    Else
      ' Replaces the list built above through the ProjectList setter. The new list gets a fresh
      ' numbered file in the user's application data folder and is saved at once.
      CreateNewProjectList()
    End If

    m_globalList = New SubWordList
    m_globalList.IsDefault = True
    m_globalList.FileName = INavOptions.ExtendedInterface.Default.StopWordFileGlobal
    If m_globalList.CanLoad() Then
      m_globalList.Load()
    Else
      m_globalList.Name = "globlist"
      Dim defaultWords As New List(Of Stopword)
      DefaultWordList.CopyStopWords(defaultWords)
      For Each sw As Stopword In defaultWords
        m_globalList.AddStopWord(sw)
      Next
      ' The seeded defaults are marked clean, so they don't count as unsaved user changes.
      m_globalList.IsDirty = False
    End If
  End Sub

  Protected m_projectList As SubWordList
  Public Property ProjectList() As SubWordList
    Get
      Return m_projectList
    End Get
    Set(ByVal value As SubWordList)
      ' The outgoing list loses IsDefault and the incoming one gains it, so only the list
      ' currently held carries the flag.
      If m_projectList IsNot Nothing Then
        m_projectList.IsDefault = False
      End If
      m_projectList = value
      If (m_projectList IsNot Nothing) Then
        m_projectList.IsDefault = True
      End If

    End Set
  End Property

  Protected m_globalList As SubWordList
  Public Property GlobalList() As SubWordList
    Get
      Return m_globalList
    End Get
    Set(ByVal value As SubWordList)
      If m_globalList IsNot Nothing Then
        m_globalList.IsDefault = False
      End If
      m_globalList = value
      If (m_globalList IsNot Nothing) Then
        m_globalList.IsDefault = True
      End If
    End Set
  End Property

  Protected m_disableStopwords As Boolean
  Public Property DisableStopwords As Boolean
    Get
      Return m_disableStopwords
    End Get
    Set(value As Boolean)
      m_disableStopwords = value
    End Set
  End Property

  Protected m_disbaleGlobalStopwords As Boolean
  Public Property DisableGlobalStopwords As Boolean
    Get
      Return m_disbaleGlobalStopwords
    End Get
    Set(value As Boolean)
      m_disbaleGlobalStopwords = value
    End Set
  End Property

  ''' <summary>
  ''' Appends global words first and then project words to the caller's list. Each flag suppresses
  ''' only its own list here, and the merge itself applies no filtering beyond passing lng on.
  ''' </summary>
  Public Sub CopyStopwords(ByVal list As List(Of Stopword), ByVal lng As String)
    If (m_disbaleGlobalStopwords = False) Then
      If m_globalList IsNot Nothing Then
        m_globalList.CopyStopwords(list, lng)
      End If
    End If

    If m_disableStopwords = False Then
      If m_projectList IsNot Nothing Then
        m_projectList.CopyStopwords(list, lng)
      End If
    End If
  End Sub

  Public Sub CopyStopwords2(ByVal list As List(Of Stopword), ByVal lng As String, ByVal showGlobal As Boolean, ByVal showProject As Boolean)
    ' Unlike CopyStopwords, DisableStopwords here suppresses both lists. The two show flags then
    ' choose which lists to include.
    If m_disableStopwords Then Return
    If m_globalList IsNot Nothing And showGlobal Then
      m_globalList.CopyStopwords(list, lng)
    End If
    If m_projectList IsNot Nothing And showProject Then
      m_projectList.CopyStopwords(list, lng)
    End If
  End Sub

  Public Sub RemoveStopword(ByVal sw As Stopword)
    ' The word's own IsProject flag decides which list it is removed from.
    If sw.IsProject Then
      m_projectList.RemoveStopword(sw)
    Else
      m_globalList.RemoveStopword(sw)
    End If
  End Sub

  Public Sub CreateNewProjectList(ByVal name As String, ByVal fileName As String, ByVal autosave As Boolean)
    Dim newlist As New SubWordList
    newlist.Name = name
    newlist.FileName = fileName
    newlist.AutoSave = autosave
    ProjectList = newlist
  End Sub

  Public Sub EditProjectList()
    Dim dlg As New ManageStopWordDialog(ProjectList)
    dlg.ShowDialog()
  End Sub

  Public Sub SaveProjectList()
    ' A list that can't be saved yet first asks for a path. Cancelling the dialog leaves the list
    ' unsaved and its file name unchanged.
    If ProjectList.CanSave() = False Then
      Dim suggestion As String = ""
      suggestion = SaveSwDlg(suggestion)
      If String.IsNullOrEmpty(suggestion) Then
        Exit Sub
      End If
      ProjectList.FileName = suggestion
    End If
    ProjectList.Save()
  End Sub

  Public Sub SaveProjectListAs(ByVal fileName As String)
    fileName = SaveSwDlg(ProjectList.FileName)
    If String.IsNullOrEmpty(fileName) Then Return
    ProjectList.FileName = fileName
    If ProjectList.CanSave() = False Then
      Return
    End If
    ProjectList.Save()
  End Sub

  Public Sub OpenProjectList(ByVal fileName As String)
    Dim list As New SubWordList
    list.FileName = fileName
    ' A file that can't be loaded is ignored quietly, and the current project list stays in place.
    If list.CanLoad() Then
      list.Load()
      ProjectList = list
    End If
  End Sub


  Public Sub CreateNewGlobalList()
    Dim newList As New SubWordList()
    ' The "%%" placeholder is numbered by GetNewFileName so an existing file is never overwritten.
    newList.FileName = GetNewFileName("global%%.swl")
    Dim newWords As New List(Of Stopword)
    DefaultWordList.CopyStopWords(newWords)
    newList.AddStopWords(newWords)
    newList.Save()
    GlobalList = newList
  End Sub

  Public Sub SaveGlobalListAs()
    Dim fileName As String = SaveSwDlg(GlobalList.FileName)
    If String.IsNullOrEmpty(fileName) = False Then
      GlobalList.FileName = fileName
      GlobalList.Save()
    End If
  End Sub

  Public Sub SaveGlobalList()
    If GlobalList.CanSave = False Then
      GlobalList.FileName = SaveSwDlg(GlobalList.FileName)
      ' CanSave is checked again after the dialog, and the method returns without saving if it
      ' still fails.
      If GlobalList.CanSave = False Then
        Return
      End If
    End If
    GlobalList.Save()
  End Sub

  Public Sub OpenGlobalList()
    Dim fileName As String = Nothing
    fileName = OpenSwDlg(Nothing)
    ' OpenSwDlg returns Nothing both on cancel and when the chosen file does not exist, so neither
    ' case reaches the load.
    If fileName IsNot Nothing Then
      Dim newList As New SubWordList()
      newList.FileName = fileName
      If newList.CanLoad Then
        newList.Load()
        GlobalList = newList
      Else
        MsgBox("Could not load file: " & fileName, MsgBoxStyle.Critical)
      End If
    End If
  End Sub

  Public Sub EditGlobalList()
    Dim dlg As New ManageStopWordDialog(GlobalList)
    dlg.ShowDialog()
  End Sub


  Public Sub CreateNewProjectList()
    Dim newList As New SubWordList()
    newList.FileName = GetNewFileName("project%%.swl")
    newList.IsProject = True
    newList.Save()
    ProjectList = newList
  End Sub

  Public Sub OpenProjectList()
    Dim fileName As String = Nothing
    fileName = OpenSwDlg(fileName)
    If fileName IsNot Nothing Then
      Dim newList As New SubWordList()
      newList.FileName = fileName
      If newList.CanLoad Then
        newList.Load()
        ProjectList = newList
      Else
        MsgBox("Could not load file: " & fileName, MsgBoxStyle.Critical)
      End If
    End If
  End Sub

  Public Sub SaveProjectListAs()
    Dim fileName As String = Nothing
    fileName = SaveSwDlg(fileName)
    If fileName IsNot Nothing Then
      m_projectList.FileName = fileName
      m_projectList.Save()
    End If
  End Sub

  Public Shared Function OpenSwDlg(ByVal fileName As String) As String
    Dim fdlg As New OpenFileDialog
    fdlg.FileName = fileName
    fdlg.Filter = "Stopword List|*.swl|All Files|*.*"
    fdlg.FilterIndex = 0
    ' The dialog must return OK and the file must exist, otherwise the result is Nothing.
    If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
      If IO.File.Exists(fdlg.FileName) Then
        Return fdlg.FileName
      End If
    End If
    Return Nothing
  End Function

  Public Shared Function SaveSwDlg(ByVal fileName As String) As String
    Dim fdlg As New SaveFileDialog
    fdlg.FileName = fileName
    fdlg.Filter = "Stopword List|*.swl|All Files|*.*"
    fdlg.FilterIndex = 0
    If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
      Return fdlg.FileName
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Counts up from 1 until the name is free. For example, with "project%%.swl", if project1.swl
  ''' exists but project2.swl does not, the result is project2.swl in the current user's application
  ''' data folder.
  ''' </summary>
  Private Function GetNewFileName(ByVal suggestion As String) As String
    Dim fileName As String = Nothing
    Dim i As Integer = 1
    Dim path As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData

    Do
      fileName = path & "\" & suggestion.Replace("%%", i.ToString)
      i += 1
    Loop While IO.File.Exists(fileName)

    Return fileName
  End Function

  ''' <summary>
  ''' Returns the default cache
  ''' </summary>
  ''' <param name="lng">The language for which the cache should be generated</param>
  ''' <remarks>a cache should not be generated for every textprofiles, so use the default cache</remarks>
  Public Function GetCache(ByVal lng As String) As StopWordCache
    ' Each call builds a new cache from the merged global and project words, using the same
    ' disable flags as CopyStopwords. The language code is lowercased before filtering.
    Dim cache As New StopWordCache
    Dim swList As New List(Of Stopword)
    CopyStopwords(swList, lng.ToLower)
    cache.SetStopwords(swList)
    Return cache
  End Function

  Public Shared Function GetLngName(ByVal lng As String) As String
    ' Matching is case-sensitive. "EN" falls to Case Else and comes back unchanged, and an empty
    ' code gets its own localised name.
    Select Case lng
      Case "en"
        Return LngSelect.LocalisationDb.GetLng(59)
      Case "es"
        Return LngSelect.LocalisationDb.GetLng(62)
      Case "fr"
        Return LngSelect.LocalisationDb.GetLng(60)
      Case "de"
        Return LngSelect.LocalisationDb.GetLng(61)
      Case "it"
        Return LngSelect.LocalisationDb.GetLng(4998)
      Case ""
        Return LngSelect.LocalisationDb.GetLng(5009)
      Case Else
        Return lng
    End Select
  End Function

  Public Sub AppendToGlobal()
    AppendToList(m_globalList)
  End Sub

  Public Sub AppendToProject()
    AppendToList(m_projectList)
  End Sub

  Public Sub AppendToList(appendTolist As SubWordList)
    Dim suggestion As String = ""
    ' The path chosen in the dialog is loaded into a temporary list, and its words are added to
    ' the target. A cancelled dialog or a file that can't be loaded leaves the target untouched.
    suggestion = OpenSwDlg(suggestion)
    If String.IsNullOrEmpty(suggestion) Then
      Exit Sub
    End If

    Dim list As New SubWordList
    list.FileName = suggestion
    If list.CanLoad() Then
      list.Load()
      appendTolist.AddStopWords(list)
    End If
  End Sub

End Class
