' Provides a view model for a segment-selection window. It exposes the shared tree held in
' GlobSegmentTree and forwards toolbar commands to whichever Segment is selected. Selections enter
' through SelectSegment, which refreshes the enabled-state bindings and then raises SegmentSelect
' from a worker thread after lock, search-mode and permission checks. Search-area mode, meaning
' SearchAreaControlsVisibility is Visible, suppresses both selection events and show-on-start
' option writes, and IsOk marks a confirmed close through CloseAction. The constructor subscribes
' to the tree's list and visibility events so the view re-reads SegmentList and TreeVisibility,
' while drag-drop member assignment also runs on a worker thread.
Imports System.ComponentModel
Imports System.Threading
Imports WPFCommon
Imports SipServerComm
Imports IxsaLix
Imports IxsaLix.Diagnostics
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Input
Imports Styling
Imports System.Windows.Forms

Public Class FormSegmentSelectionViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Identifies this window's entry in the "ShowTreeViewLst" option list; every use narrows it
    ''' with CInt, so a key outside Integer range throws OverflowException.
    ''' </summary>
    Private m_Key As Long = 0
    Private m_ShowOnStart As Boolean = False
    Private m_SelectedSegment As Segment = Nothing
    Private m_DisableAll As Boolean = False
    Private m_SearchAreaControlsVisibility As Visibility = Visibility.Collapsed
    Private m_IsLocked As Boolean = False
    ''' <summary>
    ''' Set only by AddToSearch, so after the window closes a caller can tell a confirmed search
    ''' selection from a plain Close.
    ''' </summary>
    Private m_isOk As Boolean = False

#Region "Properties"
    Public ReadOnly Property Title As String
        Get
            ' Text comes from the default Language property of GlobalDeclarations, so Glob(id)
            ' yields the localised string for that id.
            Return Glob(2829)
        End Get
    End Property
    Public ReadOnly Property Icon As ImageSource
        Get
            Return ImageConverter.ConvertImgToImageSource(My.Resources.SimpleFolder)
        End Get
    End Property

    Public ReadOnly Property Key As Long
        Get
            Return m_Key
        End Get
    End Property
    Public Property ShowOnStart As Boolean
        Get
            Return m_ShowOnStart
        End Get
        Set(value As Boolean)
            m_ShowOnStart = value
            ' Persists the choice immediately before notifying; the constructor writes
            ' m_ShowOnStart directly, so loading the initial state does not write it back.
            ChangeShowOnStart(value)
            OnPropertyChanged("ShowOnStart")
        End Set
    End Property
    Public Property SelectedSegment As Segment
        Get
            Return m_SelectedSegment
        End Get
        Set(value As Segment)
            m_SelectedSegment = value
            OnPropertyChanged("SelectedSegment")
        End Set
    End Property
    ''' <summary>
    ''' Each Segment*Enabled property is False with no selection and otherwise mirrors the selected
    ''' segment's flag; none raises its own change notification, SelectSegment does that for all of
    ''' them.
    ''' </summary>
    Public ReadOnly Property SegmentShowOnStartEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.ShowOnStartEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentAddEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.AddEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentDeleteEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.DeleteEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentRenameEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.RenameEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentCopyEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.CopyEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentPasteEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.PasteEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentCopyStructureEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.CopyStructureEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentPasteStructureEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.PasteStructureEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentDetailsEnabled As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.DetailsEnabled
        End Get
    End Property
    Public Property SegmentShowOnStart As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.ShowOnStart
        End Get
        Set(value As Boolean)
            ' With no selection the write is dropped and no notification is raised, so a bound
            ' checkbox keeps showing False.
            If m_SelectedSegment Is Nothing Then Exit Property
            m_SelectedSegment.ShowOnStart = value
            OnPropertyChanged("SegmentShowOnStart")
        End Set
    End Property
    ''' <summary>
    ''' Stored on the shared tree rather than in m_DisableAll, so every view bound to
    ''' GlobSegmentTree sees the same value; SetSegmentSelection runs after the assignment so it
    ''' reads the new value.
    ''' </summary>
    Public Property DisableAll As Boolean
        Get
            Return GlobSegmentTree.SelectDisableAll
        End Get
        Set(value As Boolean)
            GlobSegmentTree.SelectDisableAll = value
            GlobSegmentTree.SetSegmentSelection()
            OnPropertyChanged("DisableAll")
        End Set
    End Property
    Public ReadOnly Property TreeVisibility As Visibility
        Get
            Return GlobSegmentTree.TreeVisibility
        End Get
    End Property
    Public ReadOnly Property SegmentList() As ThreadSafeObservableCollection(Of Segment)
        Get
            ' Returns the shared tree's collection itself; SegmentTree_ListChanged re-raises this
            ' property when the tree signals a new list.
            Return GlobSegmentTree.SegmentList
        End Get
    End Property
    Public Property SearchAreaControlsVisibility As Visibility
        Get
            Return m_SearchAreaControlsVisibility
        End Get
        Set(value As Visibility)
            m_SearchAreaControlsVisibility = value
            OnPropertyChanged("SearchAreaControlsVisibility")
        End Set
    End Property
    Public Property IsLocked As Boolean
        Get
            Return m_IsLocked
        End Get
        Set(value As Boolean)
            m_IsLocked = value
            OnPropertyChanged("IsLocked")
        End Set
    End Property
    Public Property IsOk() As Boolean
        Get
            Return m_isOk
        End Get
        Set(ByVal value As Boolean)
            m_isOk = value
            OnPropertyChanged("IsOk")
        End Set
    End Property
#End Region


#Region "Commands"
    Private m_RebuildCommand As ICommand
    Public ReadOnly Property RebuildCommand() As ICommand
        Get
            ' Each command is created on first read and cached, so bindings always receive the
            ' same instance.
            If (m_RebuildCommand Is Nothing) Then
                m_RebuildCommand = New RelayCommand(Sub() GlobSegmentTree.RebuildLocalTree)
            End If
            Return m_RebuildCommand
        End Get
    End Property

    Private m_HelpCommand As ICommand
    Public ReadOnly Property HelpCommand() As ICommand
        Get
            If (m_HelpCommand Is Nothing) Then
                m_HelpCommand = New RelayCommand(AddressOf HelpAction)
            End If
            Return m_HelpCommand
        End Get
    End Property

    Private m_SegmentAddCommand As ICommand
    Public ReadOnly Property SegmentAddCommand() As ICommand
        Get
            If (m_SegmentAddCommand Is Nothing) Then
                m_SegmentAddCommand = New RelayCommand(AddressOf SegmentAddAction)
            End If
            Return m_SegmentAddCommand
        End Get
    End Property
    Private m_SegmentDeleteCommand As ICommand
    Public ReadOnly Property SegmentDeleteCommand() As ICommand
        Get
            If (m_SegmentDeleteCommand Is Nothing) Then
                m_SegmentDeleteCommand = New RelayCommand(AddressOf SegmentDeleteAction)
            End If
            Return m_SegmentDeleteCommand
        End Get
    End Property
    Private m_SegmentRenameCommand As ICommand
    Public ReadOnly Property SegmentRenameCommand() As ICommand
        Get
            If (m_SegmentRenameCommand Is Nothing) Then
                m_SegmentRenameCommand = New RelayCommand(AddressOf SegmentRenameAction)
            End If
            Return m_SegmentRenameCommand
        End Get
    End Property
    Private m_SegmentCopyCommand As ICommand
    Public ReadOnly Property SegmentCopyCommand() As ICommand
        Get
            If (m_SegmentCopyCommand Is Nothing) Then
                m_SegmentCopyCommand = New RelayCommand(AddressOf SegmentCopyAction)
            End If
            Return m_SegmentCopyCommand
        End Get
    End Property
    Private m_SegmentPasteCommand As ICommand
    Public ReadOnly Property SegmentPasteCommand() As ICommand
        Get
            If (m_SegmentPasteCommand Is Nothing) Then
                m_SegmentPasteCommand = New RelayCommand(AddressOf SegmentPasteAction)
            End If
            Return m_SegmentPasteCommand
        End Get
    End Property
    Private m_SegmentCopyStructureCommand As ICommand
    Public ReadOnly Property SegmentCopyStructureCommand() As ICommand
        Get
            If (m_SegmentCopyStructureCommand Is Nothing) Then
                m_SegmentCopyStructureCommand = New RelayCommand(AddressOf SegmentCopyStructureAction)
            End If
            Return m_SegmentCopyStructureCommand
        End Get
    End Property
    Private m_SegmentPasteStructureCommand As ICommand
    Public ReadOnly Property SegmentPasteStructureCommand() As ICommand
        Get
            If (m_SegmentPasteStructureCommand Is Nothing) Then
                m_SegmentPasteStructureCommand = New RelayCommand(AddressOf SegmentPasteStructureAction)
            End If
            Return m_SegmentPasteStructureCommand
        End Get
    End Property
    Private m_SegmentDetailsCommand As ICommand
    Public ReadOnly Property SegmentDetailsCommand() As ICommand
        Get
            If (m_SegmentDetailsCommand Is Nothing) Then
                m_SegmentDetailsCommand = New RelayCommand(AddressOf SegmentDetailsAction)
            End If
            Return m_SegmentDetailsCommand
        End Get
    End Property

    Private m_AddToSearchCommand As ICommand
    Public ReadOnly Property AddToSearchCommand() As ICommand
        Get
            If (m_AddToSearchCommand Is Nothing) Then
                m_AddToSearchCommand = New RelayCommand(AddressOf AddToSearch)
            End If
            Return m_AddToSearchCommand
        End Get
    End Property
    Private m_CloseCommand As ICommand
    Public ReadOnly Property CloseCommand() As ICommand
        Get
            If (m_CloseCommand Is Nothing) Then
                m_CloseCommand = New RelayCommand(AddressOf Close)
            End If
            Return m_CloseCommand
        End Get
    End Property
#End Region


#Region "Events"
    ''' <summary>
    ''' Raised from a worker thread by THREAD_SelectSegment and synchronously by
    ''' SelectStandardSegment, so handlers cannot assume they run on the UI thread.
    ''' </summary>
    Public Event SegmentSelect(sender As FormSegmentSelectionViewModel, sgt As SipServerSegment)
    ''' <summary>
    ''' Raised on the drag-drop worker thread after the dropped member ids were assigned to the
    ''' target segment.
    ''' </summary>
    Public Event AfterNodeDragDrop(mIds As Long())
#End Region


    ''' <summary>
    ''' Supplied by the view; AddToSearch and Close invoke it without a null check, so it must be
    ''' set before either command can run.
    ''' </summary>
    Private m_Close As Action
    Public Property CloseAction() As Action
        Get
            Return m_Close
        End Get
        Set(ByVal value As Action)
            m_Close = value
        End Set
    End Property


#Region "actions"

    'event handler beim click auf die checkbox von show on start
    Private Sub ChangeShowOnStart(newCheckState As Boolean)
        Dim options As New ServerOptionList(Glob.Options, "ShowTreeViewLst")
        ' In search-area mode the option list is built but left untouched, so the checkbox only
        ' changes the in-memory property.
        If SearchAreaControlsVisibility = Visibility.Visible Then Exit Sub
        If newCheckState Then
            ' Adds the key with value 0; RemoveOption uses the same CInt(m_Key), so add and remove
            ' target the same entry.
            options.AddOption(CInt(m_Key), 0)            'hinzufügen
        Else
            options.RemoveOption(CInt(m_Key))            'löschen
        End If
    End Sub

    Private Sub HelpAction()
        Try
            ' A failure is reported and shown in a dialog instead of propagating out of the
            ' command.
            HelpLink.OpenHelp("G_Lnk_Help_SegmentSelect_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            WPFDialog.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each segment action does nothing without a selection and otherwise runs the selected
    ''' segment's own command with a Nothing parameter; only rename calls RenameFolder(False)
    ''' directly.
    ''' </summary>
    Private Sub SegmentAddAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.AddCommand.Execute(Nothing)
        End If
    End Sub

    Private Sub SegmentRenameAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.RenameFolder(False)
        End If
    End Sub
    Private Sub SegmentDeleteAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.DeleteCommand.Execute(Nothing)
        End If
    End Sub
    Private Sub SegmentCopyAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.CopyCommand.Execute(Nothing)
        End If
    End Sub
    Private Sub SegmentPasteAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.PasteCommand.Execute(Nothing)
        End If
    End Sub
    Private Sub SegmentCopyStructureAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.CopyStructureCommand.Execute(Nothing)
        End If
    End Sub
    Private Sub SegmentPasteStructureAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.PasteStructureCommand.Execute(Nothing)
        End If
    End Sub
    Private Sub SegmentDetailsAction()
        If m_SelectedSegment IsNot Nothing Then
            m_SelectedSegment.DetailsCommand.Execute(Nothing)
        End If
    End Sub

#End Region

#Region "constructor"
    ''' <summary>
    ''' isSearchAreaSelection switches to search-area mode before anything else, which later blocks
    ''' SegmentSelect events and show-on-start writes for this instance.
    ''' </summary>
    Public Sub New(inKey As Long, isSearchAreaSelection As Boolean)
        MyBase.New()
        m_Key = inKey
        If isSearchAreaSelection Then SearchAreaControlsVisibility = Visibility.Visible
        Dim options As New ServerOptionList(Glob.Options, "ShowTreeViewLst")

        ' Assigned to the field rather than the property so the constructor does not call
        ' ChangeShowOnStart and rewrite the option it just read.
        m_ShowOnStart = options.ContainsOption(CInt(inKey))
        AddHandler GlobSegmentTree.SegmentListChanged, AddressOf SegmentTree_ListChanged
        AddHandler GlobSegmentTree.VisiblityChanged, AddressOf VisiblityChanged
    End Sub


#End Region

    Private Sub SegmentTree_ListChanged()
        OnPropertyChanged("SegmentList")
        ' After the tree delivers a new list, the path to the user's default segment is expanded
        ' again.
        ExpandStandardSegment()
    End Sub
    Private Sub VisiblityChanged()
        OnPropertyChanged("TreeVisibility")
    End Sub
    ''' <summary>
    ''' Sets the field without notification; while locked, THREAD_SelectSegment drops selections,
    ''' but SelectedSegment and the enabled flags still update.
    ''' </summary>
    Public Sub LockSegmentClick(lock As Boolean)
        m_IsLocked = lock
    End Sub
    Public Sub AddTreeCheck(sgtIds As Long)
        ' Only switches the view into search-area mode; the tree's check state is left as it is.
        SearchAreaControlsVisibility = Visibility.Visible
    End Sub
    Public Sub SetTreeCheck(ids As Long())
        SearchAreaControlsVisibility = Visibility.Visible
        ' Enters search-area mode first so the checks are made in the mode that shows them, then
        ' marks the given ids on the shared tree.
        GlobSegmentTree.CheckAllIds(ids)
    End Sub

    Public Function GetCheckedSegments() As List(Of Segment)
        ' Reads the check state from the shared tree, which holds the result after AddToSearch
        ' sets IsOk.
        Return GlobSegmentTree.GetCheckedSegments
    End Function
    ''' <summary>
    ''' Order matters: the selection is stored first because every *Enabled getter reads
    ''' m_SelectedSegment, then their notifications are raised, then the event is handed to a worker
    ''' thread.
    ''' </summary>
    Public Sub SelectSegment(sgt As Segment)
        SelectedSegment = sgt
        OnPropertyChanged("SegmentShowOnStartEnabled")
        OnPropertyChanged("SegmentAddEnabled")
        OnPropertyChanged("SegmentDeleteEnabled")
        OnPropertyChanged("SegmentRenameEnabled")
        OnPropertyChanged("SegmentCopyEnabled")
        OnPropertyChanged("SegmentPasteEnabled")
        OnPropertyChanged("SegmentCopyStructureEnabled")
        OnPropertyChanged("SegmentPasteStructureEnabled")
        OnPropertyChanged("SegmentDetailsEnabled")
        ' The segment is packed into a one-element Object array because the thread start passes a
        ' single argument, which THREAD_SelectSegment unpacks.
        Dim args(0) As Object
        args(0) = sgt
        ' The worker re-reads m_IsLocked and the search-area visibility when it runs, not when
        ' SelectSegment was called, and SelectSegment returns before any SegmentSelect handler
        ' runs.
        Dim tNode As New Thread(AddressOf THREAD_SelectSegment)
        tNode.Name = "SelectSegment"
        tNode.Start(args)
    End Sub

    Public Sub SelectStandardSegment(sgtId As Long)
        ' Raised synchronously with a SipServerSegment built from the id alone, 0 and empty
        ' strings, skipping the lock, search-mode and permission checks.
        RaiseEvent SegmentSelect(Me, New SipServerSegment(sgtId, 0, "", ""))
    End Sub
    ''' <summary>
    ''' Marks the default segment and all its ancestors expanded; e.g. default 42 with ParId 7,
    ''' whose parent is not found, expands 42 and 7 and stops.
    ''' </summary>
    Public Sub ExpandStandardSegment()

        Dim sgtId As Long = ServerUserOptions.UserOptions.DefaultPublicSegment
        ' Ids of zero or less are treated as no default segment.
        If sgtId <= 0 Then Exit Sub
        Dim sgt As Segment = GlobSegmentTree.GetSegment(sgtId)
        If sgt Is Nothing Then Exit Sub
        sgt.SelectExpanded = True
        Dim parent As Segment = GlobSegmentTree.GetSegment(sgt.ParId)
        While parent IsNot Nothing
            parent.SelectExpanded = True
            parent = GlobSegmentTree.GetSegment(parent.ParId)
        End While
    End Sub
    Private Sub THREAD_SelectSegment(obj As Object())
        Try
            ' The lock is checked first, so a locked view never raises SegmentSelect from here.
            If m_IsLocked Then Exit Sub
            Dim sgt As Segment = CType(obj(0), Segment)
            If SearchAreaControlsVisibility = Visibility.Visible Then Exit Sub
            ' Segments below Read permission are never reported.
            If sgt.Pms < SegmentPermission.Read Then Exit Sub
            If Not sgt.IsMyFolder Then
                ' For segments that are not the user's own folder, any found directly in
                ' GlobSegmentTree.SegmentList are skipped; own-folder segments are always reported
                ' once they pass the checks above.
                If GlobSegmentTree.SegmentList.Contains(sgt) Then Exit Sub
                RaiseEvent SegmentSelect(Me, sgt.ServerSegment)
            Else
                RaiseEvent SegmentSelect(Me, sgt.ServerSegment)
            End If
        Catch ex As Exception
            ' Reported rather than rethrown, since an unhandled exception on a worker thread ends
            ' the process.
            ErrorReporting.ReportError(ex)
        End Try

    End Sub
    Private Sub AddToSearch()
        ' IsOk is set before closing so whatever runs in CloseAction already sees the confirmed
        ' result.
        IsOk = True
        m_Close.Invoke()
    End Sub
    Private Sub Close()
        m_Close.Invoke()
    End Sub
    Public Sub AssignMemidsDragDrop(e As System.Windows.DragEventArgs, targetSegment As Segment)
        ' The drag arguments and target travel to the worker as one Object array, in that order,
        ' as THREAD_AssignMemidsDragDrop expects.
        Dim args(1) As Object
        args(0) = e
        args(1) = targetSegment
        Dim threadAssign As New Thread(AddressOf THREAD_AssignMemidsDragDrop)
        threadAssign.Name = "SelectSegment"
        threadAssign.Start(args)
    End Sub
    Public Sub THREAD_AssignMemidsDragDrop(obj As Object())

        ' TryCast makes a wrong or missing argument end the call quietly instead of throwing.
        Dim e As System.Windows.DragEventArgs = TryCast(obj(0), System.Windows.DragEventArgs)
        If e Is Nothing Then Return
        Dim targetSegment As Segment = TryCast(obj(1), Segment)
        If targetSegment Is Nothing Then Return
        ' Assignment needs permission strictly above Read; Read or lower shows the localised
        ' refusal message instead.
        If targetSegment.Pms > SegmentPermission.Read Then
            If e.Data.GetDataPresent("memIdList") Then
                ' The drag data under "memIdList" is expected to be a Long array of member ids;
                ' AfterNodeDragDrop follows only after the tree has processed them.
                Dim draggedMemIds As Long() = CType(e.Data.GetData("memIdList"), Long())
                If draggedMemIds IsNot Nothing Then
                    GlobSegmentTree.AssignOrDeassignToSgt(targetSegment, draggedMemIds, True, True)
                    RaiseEvent AfterNodeDragDrop(draggedMemIds)
                End If
            End If
        Else
        IxsaLix.Dialogs.SipDialog.Show(Glob(2849)) 'DragDropNotAllowedOn(Right) 

        End If
    End Sub

End Class
