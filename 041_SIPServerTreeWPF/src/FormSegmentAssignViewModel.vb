' View model for a window that shows the shared segment tree held in GlobSegmentTree and lets the
' user assign or remove member ids on its segments. Most of its state lives in GlobSegmentTree:
' this class passes that tree's events on as property-change notifications and keeps only its key,
' its show-on-start flag and the selected segment. The view must report selection through
' SetSelectedSegment so the context-menu Enabled properties refresh, and the menu commands then
' act on that remembered segment. Each assignment path checks the target's permission before
' calling GlobSegmentTree.AssignOrDeassignToSgt, and segment selection and drag-drop work run on
' new background threads that report back through events.
Imports WPFCommon
Imports SipServerComm
Imports IxsaLix
Imports IxsaLix.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Forms
Imports SIPServerTreeWPF.GlobModule
Imports IxsaLix.Dialogs
Imports Styling
Imports System.Threading

Public Class FormSegmentAssignViewModel
    Inherits BaseViewModel

    ''' <summary>
    ''' Raised only from THREAD_SelectSegment, so handlers run on that worker thread and not on the
    ''' UI thread.
    ''' </summary>
    Public Event SegmentSelect(ByVal sender As FormSegmentAssignViewModel, ByVal sgt As SipServerComm.SipServerSegment)
    ''' <summary>
    ''' Raised by AssignOrDeassignToSgt without changing anything here; the handler gets the
    ''' server-side segment and the Ctrl state and decides what to do.
    ''' </summary>
    Public Event AssignToSegment(ByVal sender As FormSegmentAssignViewModel, ByVal sgt As SipServerComm.SipServerSegment, ByVal ctrlPressed As Boolean)
    ''' <summary>
    ''' Raised on the drag-drop worker thread, and only after the dropped ids were passed to the
    ''' tree for assignment.
    ''' </summary>
    Public Event AfterNodeDragDrop(ByVal mIds As Int64())

    ''' <summary>
    ''' Set once in the constructor; it is the entry this window adds to or removes from the
    ''' "ShowTreeViewLst" server option list.
    ''' </summary>
    Private m_Key As Int64 = 0

#Region "Public properties"
    Public ReadOnly Property Title() As String
        Get
            Return Glob(2830)
        End Get
    End Property
    Public ReadOnly Property Icon() As ImageSource
        Get
            Return ImageConverter.ConvertImgToImageSource(My.Resources.SimpleFolderAssign)
        End Get
    End Property
    Public ReadOnly Property Key() As Int64
        Get
            Return m_Key
        End Get
    End Property

    Private m_ShowOnStart As Boolean = False
    ''' <summary>
    ''' The setter writes the option list at once, before notifying. The constructor fills the field
    ''' directly so that loading the state does not write it back.
    ''' </summary>
    Public Property ShowOnStart() As Boolean
        Get
            Return m_ShowOnStart
        End Get
        Set(ByVal value As Boolean)
            m_ShowOnStart = value
            ChangeShowOnStart(value)
            OnPropertyChanged("ShowOnStart")
        End Set
    End Property


    Private m_SelectedSegment As Segment = Nothing
    Public Property SelectedSegment() As Segment
        Get
            Return m_SelectedSegment
        End Get
        Set(ByVal value As Segment)
            m_SelectedSegment = value
            OnPropertyChanged("SelectedSegment")
        End Set
    End Property

    ''' <summary>
    ''' Opening a folder needs only a selection and has no per-segment flag, unlike the menu entries
    ''' below.
    ''' </summary>
    Public ReadOnly Property SegmentOpenFolderEnabled() As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return True
        End Get
    End Property

#Region "Right Click Context Menus"

    ''' <summary>
    ''' Each Enabled property is False with no selection and otherwise reads a flag from the
    ''' segment. Nothing is cached, so bindings only re-read these after SetSelectedSegment or
    ''' SelectSegment raises their change notifications.
    ''' </summary>
    Public ReadOnly Property SegmentShowOnStartEnabled() As Boolean
        Get
            If m_SelectedSegment Is Nothing Then Return False
            Return m_SelectedSegment.ShowOnStartEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentAddEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.AddEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentDeleteEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.DeleteEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentRenameEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.RenameEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentCopyEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.CopyEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentPasteEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.PasteEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentCopyStructureEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.CopyStructureEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentPasteStructureEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.PasteStructureEnabled
        End Get
    End Property
    Public ReadOnly Property SegmentDetailsEnabled() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.DetailsEnabled
        End Get
    End Property

    ''' <summary>
    ''' This is the selected segment's own flag, separate from the window-level ShowOnStart. Setting
    ''' it with no selection is ignored and raises no notification.
    ''' </summary>
    Public Property SegmentShowOnStart() As Boolean
        Get
            If m_selectedSegment Is Nothing Then Return False
            Return m_selectedSegment.ShowOnStart
        End Get
        Set(ByVal value As Boolean)
            If m_selectedSegment IsNot Nothing Then
                m_selectedSegment.ShowOnStart = value
                OnPropertyChanged("SegmentShowOnStart")
            End If
        End Set
    End Property

#End Region

    Private m_DisableAll As Boolean = False
    ''' <summary>
    ''' The value is stored on the shared GlobSegmentTree, so every reader of AssignDisableAll sees
    ''' the change. The setter reapplies the tree's segment selection before notifying.
    ''' </summary>
    Public Property DisableAll() As Boolean
        Get
            Return GlobSegmentTree.AssignDisableAll
        End Get
        Set(ByVal value As Boolean)
            GlobSegmentTree.AssignDisableAll = value
            GlobSegmentTree.SetSegmentSelection()
            OnPropertyChanged("DisableAll")
        End Set
    End Property
    ''' <summary>
    ''' Both properties pass straight through to GlobSegmentTree; their notifications come from the
    ''' handlers attached in the constructor.
    ''' </summary>
    Public ReadOnly Property TreeVisibility() As Visibility
        Get
            Return GlobSegmentTree.TreeVisibility
        End Get
    End Property
    Public ReadOnly Property SegmentList() As ThreadsafeObservableCollection(Of Segment)
        Get
            Return GlobSegmentTree.SegmentList
        End Get
    End Property
#End Region

    ' Commands
    Private m_RebuildCommand As ICommand
    ''' <summary>
    ''' Commands are built on first read and cached, so bindings get the same instance each time.
    ''' Rebuild runs on the calling thread.
    ''' </summary>
    Public ReadOnly Property RebuildCommand() As ICommand
        Get
            If m_RebuildCommand Is Nothing Then
                m_RebuildCommand = New RelayCommand(Sub(x) GlobSegmentTree.RebuildLocalTree())
            End If
            Return m_RebuildCommand
        End Get
    End Property
    Private m_HelpCommand As ICommand
    Public ReadOnly Property HelpCommand() As ICommand
        Get
            If m_HelpCommand Is Nothing Then
                m_HelpCommand = New RelayCommand(Sub(x) HelpAction())
            End If
            Return m_HelpCommand
        End Get
    End Property

#Region "RightClick Context menu"
    ''' <summary>
    ''' Each context-menu command calls an Action method that does nothing when no segment is
    ''' selected.
    ''' </summary>
    Private m_SegmentOpenFolder As ICommand
    Public ReadOnly Property SegmentOpenFolder() As ICommand
        Get
            If m_SegmentOpenFolder Is Nothing Then
                m_SegmentOpenFolder = New RelayCommand(Sub(x) SegmentOpenFolderAction())
            End If
            Return m_SegmentOpenFolder
        End Get
    End Property
    Private m_SegmentAddCommand As ICommand
    Public ReadOnly Property SegmentAddCommand() As ICommand
        Get
            If m_SegmentAddCommand Is Nothing Then
                m_SegmentAddCommand = New RelayCommand(Sub(x) SegmentAddAction())
            End If
            Return m_SegmentAddCommand
        End Get
    End Property
    Private m_SegmentDeleteCommand As ICommand
    Public ReadOnly Property SegmentDeleteCommand() As ICommand
        Get
            If m_SegmentDeleteCommand Is Nothing Then
                m_SegmentDeleteCommand = New RelayCommand(Sub(x) SegmentDeleteAction())
            End If
            Return m_SegmentDeleteCommand
        End Get
    End Property
    Private m_SegmentRenameCommand As ICommand
    Public ReadOnly Property SegmentRenameCommand() As ICommand
        Get
            If m_SegmentRenameCommand Is Nothing Then
                m_SegmentRenameCommand = New RelayCommand(Sub(x) SegmentRenameAction())
            End If
            Return m_SegmentRenameCommand
        End Get
    End Property
    Private m_SegmentCopyCommand As ICommand
    Public ReadOnly Property SegmentCopyCommand() As ICommand
        Get
            If m_SegmentCopyCommand Is Nothing Then
                m_SegmentCopyCommand = New RelayCommand(Sub(x) SegmentCopyAction())
            End If
            Return m_SegmentCopyCommand
        End Get
    End Property
    Private m_SegmentPasteCommand As ICommand
    Public ReadOnly Property SegmentPasteCommand() As ICommand
        Get
            If m_SegmentPasteCommand Is Nothing Then
                m_SegmentPasteCommand = New RelayCommand(Sub(x) SegmentPasteAction())
            End If
            Return m_SegmentPasteCommand
        End Get
    End Property
    Private m_SegmentCopyStructureCommand As ICommand
    Public ReadOnly Property SegmentCopyStructureCommand() As ICommand
        Get
            If m_SegmentCopyStructureCommand Is Nothing Then
                m_SegmentCopyStructureCommand = New RelayCommand(Sub(x) SegmentCopyStructureAction())
            End If
            Return m_SegmentCopyStructureCommand
        End Get
    End Property
    Private m_SegmentPasteStructureCommand As ICommand
    Public ReadOnly Property SegmentPasteStructureCommand() As ICommand
        Get
            If m_SegmentPasteStructureCommand Is Nothing Then
                m_SegmentPasteStructureCommand = New RelayCommand(Sub(x) SegmentPasteStructureAction())
            End If
            Return m_SegmentPasteStructureCommand
        End Get
    End Property
    Private m_SegmentDetailsCommand As ICommand
    Public ReadOnly Property SegmentDetailsCommand() As ICommand
        Get
            If m_SegmentDetailsCommand Is Nothing Then
                m_SegmentDetailsCommand = New RelayCommand(Sub(x) SegmentDetailsAction())
            End If
            Return m_SegmentDetailsCommand
        End Get
    End Property
#End Region

    ''' <summary>
    ''' CType from Int64 to Integer throws OverflowException when the key is outside the Integer
    ''' range. For key 42, checking the box calls AddOption(42, Number_Integer) and clearing it
    ''' calls RemoveOption(42).
    ''' </summary>
    Private Sub ChangeShowOnStart(ByVal newCheckState As Boolean)
        Dim optionList As New ServerOptionList(Glob.Options, "ShowTreeViewLst")
        If newCheckState Then
            optionList.AddOption(CType(m_Key, Integer), ValueTypeEnum.Number_Integer)
        Else
            optionList.RemoveOption(CType(m_Key, Integer))
        End If
    End Sub

    ''' <summary>
    ''' Failures to open help are reported and shown in a dialog instead of being thrown to the
    ''' command caller.
    ''' </summary>
    Private Sub HelpAction()
        Try
            HelpLink.OpenHelp("G_Lnk_Help_SegmentAssign_")
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            WPFDialog.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Does not open anything itself: SelectSegment refreshes the menu flags and raises
    ''' SegmentSelect from a worker thread.
    ''' </summary>
    Private Sub SegmentOpenFolderAction()
        If m_selectedSegment Is Nothing Then Return
        SelectSegment(m_selectedSegment)
    End Sub

    ''' <summary>
    ''' Most actions run the segment's own command with a Nothing parameter; rename instead calls
    ''' RenameFolder(True) directly.
    ''' </summary>
    Private Sub SegmentAddAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.AddCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentRenameAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.RenameFolder(True)
    End Sub

    Private Sub SegmentDeleteAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.DeleteCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentCopyAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.CopyCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentPasteAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.PasteCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentCopyStructureAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.CopyStructureCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentPasteStructureAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.PasteStructureCommand.Execute(Nothing)
    End Sub

    Private Sub SegmentDetailsAction()
        If m_selectedSegment Is Nothing Then Return
        m_selectedSegment.DetailsCommand.Execute(Nothing)
    End Sub

    ''' <summary>
    ''' Reads the initial show-on-start state straight into the field, without the setter, so the
    ''' option list is not rewritten. Then it subscribes to the shared tree's list and visibility
    ''' events.
    ''' </summary>
    Public Sub New(ByVal inKey As Int64)
        m_Key = inKey

        Dim optionList As New ServerOptionList(Glob.Options, "ShowTreeViewLst")
        m_ShowOnStart = optionList.ContainsOption(CType(inKey, Integer))

        AddHandler GlobSegmentTree.SegmentListChanged, AddressOf SegmentTree_ListChanged
        AddHandler GlobSegmentTree.VisiblityChanged, AddressOf VisiblityChanged
    End Sub

    ''' <summary>
    ''' Turns the tree's visibility event into a TreeVisibility change so bindings read it again.
    ''' </summary>
    Private Sub VisiblityChanged()
        OnPropertyChanged("TreeVisibility")
    End Sub

    ''' <summary>
    ''' Any change to the shared list is announced as a SegmentList change, so bindings read the
    ''' collection again.
    ''' </summary>
    Private Sub SegmentTree_ListChanged()
        OnPropertyChanged("SegmentList")

    End Sub

    ''' <summary>
    ''' Use this and not the SelectedSegment setter when selection changes, because only this method
    ''' announces the Enabled properties, including SegmentOpenFolderEnabled, which SelectSegment
    ''' does not raise.
    ''' </summary>
    Public Sub SetSelectedSegment(ByVal inSegment As Segment)
        SelectedSegment = inSegment

#Region "Right Click Context Menus"

        OnPropertyChanged("SegmentShowOnStartEnabled")
        OnPropertyChanged("SegmentAddEnabled")
        OnPropertyChanged("SegmentDeleteEnabled")
        OnPropertyChanged("SegmentRenameEnabled")
        OnPropertyChanged("SegmentCopyEnabled")
        OnPropertyChanged("SegmentPasteEnabled")
        OnPropertyChanged("SegmentCopyStructureEnabled")
        OnPropertyChanged("SegmentPasteStructureEnabled")
        OnPropertyChanged("SegmentDetailsEnabled")
        OnPropertyChanged("SegmentOpenFolderEnabled")

#End Region

    End Sub

#Region "assign mem-ids to segment"
    ''' <summary>
    ''' inSgt must not be Nothing: its ServerSegment is read before the event is raised.
    ''' </summary>
    Public Sub AssignOrDeassignToSgt(ByVal inSgt As Segment, ByVal ctrlIsPressed As Boolean)
        RaiseEvent AssignToSegment(Me, inSgt.ServerSegment, ctrlIsPressed)
    End Sub

    ' assign method for mem ids
    Public Sub AssignMemIds(ByVal ids As Int64(), ByVal sgtId As Int64, ByVal isFromThread As Boolean)
        ' A segment id that is not in the tree ends the call before the permission check, so no
        ' dialog appears.
        Dim sgt As Segment = GlobSegmentTree.GetSegment(sgtId)
        If sgt Is Nothing Then Return
        ' Assignment goes ahead only when Pms exceeds 1. Otherwise the user sees the
        ' Glob(2849) error. If ids is Nothing, assignment is skipped without a message.
        If sgt.Pms > SegmentPermission.Read Then
            If ids IsNot Nothing Then
                ' True tells the tree to assign; isFromThread is passed through unchanged.
                GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, True, isFromThread)
            End If
        Else
            SipDialog.Show(Glob(2849), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Same lookup, permission and Nothing rules as AssignMemIds, but passes False so the ids are
    ''' removed from the segment.
    ''' </summary>
    Public Sub DeAssignFamIds(ByVal sgtId As Int64, ByVal ids As Int64(), ByVal isFromThread As Boolean)
        Dim sgt As Segment = GlobSegmentTree.GetSegment(sgtId)
        If sgt Is Nothing Then Return
        If sgt.Pms > SegmentPermission.Read Then
            If ids IsNot Nothing Then
                GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, False, isFromThread)
            End If
        Else
            SipDialog.Show(Glob(2849), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Same checks as DeAssignFamIds; False selects removal of these member ids.
    ''' </summary>
    Public Sub DeAssignMemIds(ByVal sgtId As Int64, ByVal ids As Int64(), ByVal isFromThread As Boolean)
        Dim sgt As Segment = GlobSegmentTree.GetSegment(sgtId)
        If sgt Is Nothing Then Return
        If sgt.Pms > SegmentPermission.Read Then
            If ids IsNot Nothing Then
                GlobSegmentTree.AssignOrDeassignToSgt(sgt, ids, False, isFromThread)
            End If
        Else
            SipDialog.Show(Glob(2849), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Returns at once. Thread.Start takes one object, so the arguments are packed as index 0 event
    ''' args and index 1 segment, the order THREAD_AssignMemidsDragDrop unpacks.
    ''' </summary>
    Public Sub AssignMemidsDragDrop(ByVal e As System.Windows.DragEventArgs, ByVal targetSegment As Segment)
        'Run in Thread
        Dim t As New Thread(AddressOf THREAD_AssignMemidsDragDrop)
        t.Name = "SelectSegment"
        t.Start(New Object() {e, targetSegment})

    End Sub

    ''' <summary>
    ''' If either array slot holds the wrong type, the method ends silently. Permission is checked
    ''' before the drop data is read, and the data is used only when the "memIdList" format holds an
    ''' Int64 array. Any other payload does nothing.
    ''' </summary>
    Public Sub THREAD_AssignMemidsDragDrop(ByVal obj As Object())
        Dim e As System.Windows.DragEventArgs = TryCast(obj(0), System.Windows.DragEventArgs)
        If e Is Nothing Then Exit Sub
        Dim targetSegment As Segment = TryCast(obj(1), Segment)
        If targetSegment Is Nothing Then Exit Sub

        If targetSegment.Pms > SegmentPermission.Read Then
            If e.Data.GetDataPresent("memIdList") Then

                Dim mIds As Int64() = TryCast(e.Data.GetData("memIdList"), Int64())
                If mIds IsNot Nothing Then
                    ' The final True marks the call as coming from a worker thread, which holds
                    ' here because this method runs on the thread started above.
                    GlobSegmentTree.AssignOrDeassignToSgt(targetSegment, mIds, True, True)
                    RaiseEvent AfterNodeDragDrop(mIds)
                End If


            End If
        Else
            ' A denied drop shows its dialog from the worker thread, not the UI thread.
            SipDialog.Show(Glob(2849), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    ''' <summary>
    ''' Refreshes the nine menu flags on the calling thread, then starts a worker thread that
    ''' decides whether to raise SegmentSelect.
    ''' </summary>
    Private Sub SelectSegment(ByVal sgt As Segment)

#Region "Right Click Context Menus"

        OnPropertyChanged("SegmentShowOnStartEnabled")
        OnPropertyChanged("SegmentAddEnabled")
        OnPropertyChanged("SegmentDeleteEnabled")
        OnPropertyChanged("SegmentRenameEnabled")
        OnPropertyChanged("SegmentCopyEnabled")
        OnPropertyChanged("SegmentPasteEnabled")
        OnPropertyChanged("SegmentCopyStructureEnabled")
        OnPropertyChanged("SegmentPasteStructureEnabled")
        OnPropertyChanged("SegmentDetailsEnabled")

#End Region

        'Run in Thread
        Dim t As New Thread(AddressOf THREAD_SelectSegment)
        t.Name = "SelectSegment"
        t.Start(New Object() {sgt})

    End Sub
    Private Sub THREAD_SelectSegment(ByVal obj As Object())
        Try
            ' CType throws when the slot is not a Segment; that error, like any other here, is
            ' reported and not rethrown, because an unhandled exception on a worker thread would
            ' end the process.
            Dim sgt As Segment = CType(obj(0), Segment)
            ' A segment whose IsMyFolder is True always raises the event. Any other segment raises
            ' it only when it is not itself an item of GlobSegmentTree.SegmentList: a child found
            ' only under a list entry raises it, and a segment held directly in the list does not.
            If Not sgt.IsMyFolder Then
                If Not GlobSegmentTree.SegmentList.Contains(sgt) Then
                    RaiseEvent SegmentSelect(Me, sgt.ServerSegment)
                End If
            Else
                RaiseEvent SegmentSelect(Me, sgt.ServerSegment)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

End Class
