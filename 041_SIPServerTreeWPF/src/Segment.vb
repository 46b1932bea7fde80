' A WPF view model for one folder node of a segment tree that is shown in two views, Assign and
' Select. It is filled from a SipServerSegment and can be turned back into a new one. Its setters
' raise property-change notifications, and some also refresh the icon properties. The permission
' value Pms, the global GlobSegmentTree state and the default-segment option together decide
' colours, visibility, the enabled flags for menu entries and the icon. Menu commands are created
' lazily and either open modal dialogs or pass this node to GlobSegmentTree, which keeps the
' shared lists for expansion, copy and paste.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows
Imports SipServerComm
Imports WPFCommon
Imports Styling

''' <summary>
''' Each instance keeps its children in SegmentList, so the tree is built from nested Segment
''' objects. State shared across nodes, such as the expanded-id lists, the copy sources and the root
''' list, lives in GlobSegmentTree, not here.
''' </summary>
Public Class Segment
    Inherits BaseViewModel

    ''' <summary>
    ''' True while this node's context menu is open. The setter also sets the select border, so the
    ''' node is outlined in black exactly while the menu is open.
    ''' </summary>
    Private m_SelectionMenuOpen As Boolean
    Public Property SelectionMenuOpen As Boolean
        Get
            Return m_SelectionMenuOpen
        End Get
        Set(value As Boolean)
            m_SelectionMenuOpen = value
            If value = True Then
                SelectBorderBrush = Brushes.Black
            Else
                SelectBorderBrush = Brushes.Transparent
            End If

            OnPropertyChanged("SelectionMenuOpen")
        End Set
    End Property


    ''' <summary>
    ''' Id is the key this node uses in GlobSegmentTree's expanded lists and in the default-segment
    ''' comparison of IsStandard. Changing it after those lists have been filled leaves the old key
    ''' behind in them.
    ''' </summary>
    Private m_Id As Long
    Public Property Id As Long
        Get
            Return m_Id
        End Get
        Set(value As Long)
            m_Id = value
            OnPropertyChanged("Id")
        End Set
    End Property


    Private m_ParId As Long
    Public Property ParId As Long
        Get
            Return m_ParId
        End Get
        Set(value As Long)
            m_ParId = value
            OnPropertyChanged("ParId")
        End Set
    End Property

    ''' <summary>
    ''' Pms is compared against SegmentPermission levels throughout this class. The checks are of
    ''' two kinds: strictly above Assign, or at least Write, for changes, and below Assign or Read
    ''' for greying out and hiding the node.
    ''' </summary>
    Private m_Pms As Long
    Public Property Pms As Long
        Get
            Return m_Pms
        End Get
        Set(value As Long)
            m_Pms = value
            OnPropertyChanged("Pms")
        End Set
    End Property

    Private m_Name As String
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Private m_FamilyCount As Long
    Public Property FamilyCount As Long
        Get
            Return m_FamilyCount
        End Get
        Set(value As Long)
            m_FamilyCount = value
            OnPropertyChanged("FamilyCount")
        End Set
    End Property

    Private m_LastModUserId As Long
    Public Property LastModUserId As Long
        Get
            Return m_LastModUserId
        End Get
        Set(value As Long)
            m_LastModUserId = value
            OnPropertyChanged("LastModUserId")
        End Set
    End Property

    Private m_LastModTime As Date
    Public Property LastModTime As Date
        Get
            Return m_LastModTime
        End Get
        Set(value As Date)
            m_LastModTime = value
            OnPropertyChanged("LastModTime")
        End Set
    End Property

    Private m_Comment As String
    Public Property Comment As String
        Get
            Return m_Comment
        End Get
        Set(value As String)
            m_Comment = value
            OnPropertyChanged("Comment")
        End Set
    End Property

    Private m_Description As String
    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
            OnPropertyChanged("Description")
        End Set
    End Property

    Private m_FilterId As Long
    ''' <summary>
    ''' Changing FilterId, SearchId or IsObservated also raises AssignIcon and SelectIcon, so both
    ''' views fetch a fresh icon from GetSegmentIcon.
    ''' </summary>
    Public Property FilterId As Long
        Get
            Return m_FilterId
        End Get
        Set(value As Long)
            m_FilterId = value
            OnPropertyChanged("FilterId")
            AssignIconChanged()
            SelectIconChanged()
        End Set
    End Property

    Private m_SearchId As Long
    Public Property SearchId As Long
        Get
            Return m_SearchId
        End Get
        Set(value As Long)
            m_SearchId = value
            OnPropertyChanged("SearchId")
            AssignIconChanged()
            SelectIconChanged()
        End Set
    End Property

    Private m_IsObservated As Boolean
    Public Property IsObservated As Boolean
        Get
            Return m_IsObservated
        End Get
        Set(value As Boolean)
            m_IsObservated = value
            OnPropertyChanged("IsObservated")
            AssignIconChanged()
            SelectIconChanged()
        End Set
    End Property

    ''' <summary>
    ''' A node flagged this way has every action disabled, and the guard checks in the action
    ''' methods reject it as well.
    ''' </summary>
    Private m_IsGarbageCollector As Boolean
    Public Property IsGarbageCollector As Boolean
        Get
            Return m_IsGarbageCollector
        End Get
        Set(value As Boolean)
            m_IsGarbageCollector = value
            OnPropertyChanged("IsGarbageCollector")
        End Set
    End Property

    Private m_IsTopLevel As Boolean
    Public Property IsTopLevel As Boolean
        Get
            Return m_IsTopLevel
        End Get
        Set(value As Boolean)
            m_IsTopLevel = value
            OnPropertyChanged("IsTopLevel")
        End Set
    End Property

    Private m_IsMyFolder As Boolean
    Public Property IsMyFolder As Boolean
        Get
            Return m_IsMyFolder
        End Get
        Set(value As Boolean)
            m_IsMyFolder = value
            OnPropertyChanged("IsMyFolder")
        End Set
    End Property

    Private m_IsMemBased As Boolean
    Public Property IsMemBased As Boolean
        Get
            Return m_IsMemBased
        End Get
        Set(value As Boolean)
            m_IsMemBased = value
            OnPropertyChanged("IsMemBased")
        End Set
    End Property

    Private m_AssignExpanded As Boolean
    ''' <summary>
    ''' Besides storing the flag, the setter records this node's Id in
    ''' GlobSegmentTree.AssignExpandedList when it expands and removes it when it collapses. The
    ''' Contains checks stop duplicates from piling up. While AssignDisableAll is set, the list is
    ''' left untouched, so the stored flag can be changed without the global record following it.
    ''' </summary>
    Public Property AssignExpanded As Boolean
        Get
            Return m_AssignExpanded
        End Get
        Set(value As Boolean)
            m_AssignExpanded = value
            If Not GlobSegmentTree.AssignDisableAll Then
                If value Then
                    If Not GlobSegmentTree.AssignExpandedList.Contains(Id) Then
                        GlobSegmentTree.AssignExpandedList.Add(Id)
                    End If
                Else
                    If GlobSegmentTree.AssignExpandedList.Contains(Id) Then
                        GlobSegmentTree.AssignExpandedList.Remove(Id)
                    End If
                End If
            End If
            OnPropertyChanged("AssignExpanded")
        End Set
    End Property

    Private m_SelectExpanded As Boolean
    ''' <summary>
    ''' Mirrors AssignExpanded for the Select view, using SelectExpandedList and SelectDisableAll.
    ''' </summary>
    Public Property SelectExpanded As Boolean
        Get
            Return m_SelectExpanded
        End Get
        Set(value As Boolean)
            m_SelectExpanded = value
            If Not GlobSegmentTree.SelectDisableAll Then
                If value Then
                    If Not GlobSegmentTree.SelectExpandedList.Contains(Id) Then
                        GlobSegmentTree.SelectExpandedList.Add(Id)
                    End If
                Else
                    If GlobSegmentTree.SelectExpandedList.Contains(Id) Then
                        GlobSegmentTree.SelectExpandedList.Remove(Id)
                    End If
                End If
            End If
            OnPropertyChanged("SelectExpanded")
        End Set
    End Property

    Private m_AssignForeColor As SolidColorBrush
    ''' <summary>
    ''' Below Assign permission the stored brush is replaced on read. A stored Brushes.Blue, matched
    ''' by reference, becomes LightSkyBlue, and any other brush becomes LightSlateGray. For example,
    ''' Pms below Assign with Blue stored yields LightSkyBlue, while Pms at Assign or above returns
    ''' the stored brush unchanged.
    ''' </summary>
    Public Property AssignForeColor As SolidColorBrush
        Get
            If Pms < SegmentPermission.Assign And m_AssignForeColor Is Brushes.Blue Then Return Brushes.LightSkyBlue
            If Pms < SegmentPermission.Assign Then Return Brushes.LightSlateGray
            Return m_AssignForeColor
        End Get
        Set(value As SolidColorBrush)
            m_AssignForeColor = value
            OnPropertyChanged("AssignForeColor")
        End Set
    End Property

    Private m_SelectForeColor As Brush
    ''' <summary>
    ''' Greys the text in the Select view when Pms is below Read. Otherwise the stored brush is
    ''' returned.
    ''' </summary>
    Public Property SelectForeColor As Brush
        Get
            If Pms < SegmentPermission.Read Then Return Brushes.LightSlateGray
            Return m_SelectForeColor
        End Get
        Set(value As Brush)
            m_SelectForeColor = value
            OnPropertyChanged("SelectForeColor")
        End Set
    End Property

    Private m_AssignVisibility As Visibility
    ''' <summary>
    ''' A node lacking Assign permission is collapsed in the Assign view unless some descendant is
    ''' visible there, so folders stay reachable when they lead to assignable children. For example,
    ''' if the parent's Pms is below Assign and a child with Assign permission has Visible stored,
    ''' the parent returns its stored value instead of Collapsed.
    ''' </summary>
    Public Property AssignVisibility As Visibility
        Get
            If Pms < SegmentPermission.Assign And Not IsOneSubSegmentsVisible() Then Return Visibility.Collapsed
            Return m_AssignVisibility
        End Get
        Set(value As Visibility)
            m_AssignVisibility = value
            OnPropertyChanged("AssignVisibility")
        End Set
    End Property

    Private m_SelectVisibility As Visibility
    Public Property SelectVisibility As Visibility
        Get
            Return m_SelectVisibility
        End Get
        Set(value As Visibility)
            m_SelectVisibility = value
            OnPropertyChanged("SelectVisibility")
        End Set
    End Property

    Private m_IsChecked As Boolean
    Public Property IsChecked As Boolean
        Get
            Return m_IsChecked
        End Get
        Set(value As Boolean)
            m_IsChecked = value
            OnPropertyChanged("IsChecked")
        End Set
    End Property

    Private m_ServerSeg As SipServerSegment
    Public Property ServerSegment As SipServerSegment
        Get
            Return m_ServerSeg
        End Get
        Set(value As SipServerSegment)
            m_ServerSeg = value
            OnPropertyChanged("ServerSegment")
        End Set
    End Property

    Private m_SegmentList As ThreadsafeObservableCollection(Of Segment)
    ''' <summary>
    ''' The child nodes. IsOneSubSegmentsVisible walks this collection recursively whenever
    ''' AssignVisibility is read.
    ''' </summary>
    Public Property SegmentList As ThreadsafeObservableCollection(Of Segment)
        Get
            Return m_SegmentList
        End Get
        Set(value As ThreadsafeObservableCollection(Of Segment))
            m_SegmentList = value
            OnPropertyChanged("SegmentList")
        End Set
    End Property

    Private m_LoadingVisiblity As Visibility
    Public Property LoadingVisibility As Visibility
        Get
            Return m_LoadingVisiblity
        End Get
        Set(value As Visibility)
            m_LoadingVisiblity = value
            OnPropertyChanged("LoadingVisibility")
        End Set
    End Property

    Private m_AssignBorderBrush As Brush
    ''' <summary>
    ''' AssignBorderBrush and SelectBorderBrush outline the node in each view. The dialog methods
    ''' below set the select border to black while they run and reset it to transparent afterwards.
    ''' </summary>
    Public Property AssignBorderBrush As Brush
        Get
            Return m_AssignBorderBrush
        End Get
        Set(value As Brush)
            m_AssignBorderBrush = value
            OnPropertyChanged("AssignBorderBrush")
        End Set
    End Property

    Private m_SelectBorderBrush As Brush
    Public Property SelectBorderBrush As Brush
        Get
            Return m_SelectBorderBrush
        End Get
        Set(value As Brush)
            m_SelectBorderBrush = value
            OnPropertyChanged("SelectBorderBrush")
        End Set
    End Property

    ''' <summary>
    ''' Not stored. Each read builds a new ImageSource through GetSegmentIcon. Since there is no
    ''' backing field, AssignIconChanged and SelectIconChanged must be raised whenever an input to
    ''' the icon changes.
    ''' </summary>
    Public ReadOnly Property AssignIcon As ImageSource
        Get
            Return GetSegmentIcon(Me, True)
        End Get
    End Property

    Public ReadOnly Property SelectIcon As ImageSource
        Get
            Return GetSegmentIcon(Me, False)
        End Get
    End Property

    ''' <summary>
    ''' Each enabled flag starts True and is cleared by its conditions. Delete is refused for the
    ''' garbage-collector node, for nodes held directly in GlobSegmentTree.SegmentList, and for Pms
    ''' at Assign or below. None of these flags raises its own change notification, except
    ''' PasteEnabled and PasteStructureEnabled through PasteChanged and PasteStructChanged.
    ''' </summary>
    Public ReadOnly Property DeleteEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Adding a child is allowed on root-list nodes too; only the garbage-collector flag and
    ''' permission are checked.
    ''' </summary>
    Public ReadOnly Property AddEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property DetailsEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property ShowOnStartEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property CopyEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property PasteEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentToCopy Is Nothing Or GlobSegmentTree.SegmentToCopy Is Me Then Result = False
            If GlobSegmentTree.SegmentToCopy IsNot Nothing Then
                If Not GlobSegmentTree.SegmentToCopy.IsMemBased And IsMemBased Then Result = False
            End If
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property RenameEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property CopyStructureEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property PasteStructureEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentStructToCopy Is Nothing Or GlobSegmentTree.SegmentStructToCopy Is Me Then Result = False
            If Pms <= SegmentPermission.Assign Then Result = False
            Return Result
        End Get
    End Property

    Public ReadOnly Property EditEnabled As Boolean
        Get
            Dim Result = True
            If IsGarbageCollector Then Result = False
            If GlobSegmentTree.SegmentList.Contains(Me) Then Result = False
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' The getter reports whether this node is the configured default segment. The setter ignores
    ''' the value passed in and toggles: it clears the default with 0 when this node is the default,
    ''' and otherwise makes this Id the default. Both icon notifications are raised because the
    ''' Standard state changes the icon.
    ''' </summary>
    Public Property ShowOnStart As Boolean
        Get
            Return IsStandard()
        End Get
        Set(value As Boolean)
            If IsStandard() Then
                GlobSegmentTree.SetDefaultSegment(0) ' Remove
            Else
                GlobSegmentTree.SetDefaultSegment(Id) ' Set
            End If
            OnPropertyChanged("ShowOnStart")
            AssignIconChanged()
            SelectIconChanged()
        End Set
    End Property

    ''' <summary>
    ''' Chooses between the Assign and Deassign icon variants in the Assign view. The setter raises
    ''' only its own notification, so callers must call AssignIconChanged to refresh the icon.
    ''' </summary>
    Private m_AssignControlPressed As Boolean
    Public Property AssignControlPressed As Boolean
        Get
            Return m_AssignControlPressed
        End Get
        Set(value As Boolean)
            m_AssignControlPressed = value
            OnPropertyChanged("AssignControlPressed")
        End Set
    End Property

    ''' <summary>
    ''' The Edit/Text visibility pairs switch a view between an inline editor and plain text for
    ''' renaming. RenameFolder shows the editor and collapses the text.
    ''' </summary>
    Private m_AssignEditVisibility As Visibility
    Public Property AssignEditVisibility As Visibility
        Get
            Return m_AssignEditVisibility
        End Get
        Set(value As Visibility)
            m_AssignEditVisibility = value
            OnPropertyChanged("AssignEditVisibility")
        End Set
    End Property

    Private m_AssignTextVisibility As Visibility
    Public Property AssignTextVisibility As Visibility
        Get
            Return m_AssignTextVisibility
        End Get
        Set(value As Visibility)
            m_AssignTextVisibility = value
            OnPropertyChanged("AssignTextVisibility")
        End Set
    End Property

    Private m_SelectEditVisibility As Visibility
    Public Property SelectEditVisibility As Visibility
        Get
            Return m_SelectEditVisibility
        End Get
        Set(value As Visibility)
            m_SelectEditVisibility = value
            OnPropertyChanged("SelectEditVisibility")
        End Set
    End Property

    Private m_SelectTextVisibility As Visibility
    Public Property SelectTextVisibility As Visibility
        Get
            Return m_SelectTextVisibility
        End Get
        Set(value As Visibility)
            m_SelectTextVisibility = value
            OnPropertyChanged("SelectTextVisibility")
        End Set
    End Property

    Private m_DetailCommand As System.Windows.Input.ICommand
    ''' <summary>
    ''' Each command is created once on first read and then cached, so bindings keep getting the
    ''' same instance.
    ''' </summary>
    Public ReadOnly Property DetailsCommand As System.Windows.Input.ICommand
        Get
            If m_detailCommand Is Nothing Then
                m_detailCommand = New RelayCommand(sub() ShowDetails())
            End If
            Return m_detailCommand
        End Get
    End Property

    Private m_AddSegmentCommand As System.Windows.Input.ICommand
    Public ReadOnly Property AddCommand As System.Windows.Input.ICommand
        Get
            If m_AddSegmentCommand Is Nothing Then
                m_AddSegmentCommand = New RelayCommand(Sub() AddSegment())
            End If
            Return m_AddSegmentCommand
        End Get
    End Property

    Private m_RenameCommand As System.Windows.Input.ICommand
    Public ReadOnly Property RenameCommand As System.Windows.Input.ICommand
        Get
            If m_RenameCommand Is Nothing Then
                ' The command parameter chooses which view's editor to open. It is converted with
                ' CBool, so it must be convertible to Boolean, such as True, False or "True".
                m_RenameCommand = New RelayCommand(Sub(AssignFlag) RenameFolder(CBool(AssignFlag)))
            End If
            Return m_RenameCommand
        End Get
    End Property

    Private m_DeleteSegmentCommand As System.Windows.Input.ICommand
    Public ReadOnly Property DeleteCommand As System.Windows.Input.ICommand
        Get
            If m_DeleteSegmentCommand Is Nothing Then
                m_DeleteSegmentCommand = New RelayCommand(sub() DeleteSegment())
            End If
            Return m_DeleteSegmentCommand
        End Get
    End Property

    Private m_CopyCommand As System.Windows.Input.ICommand
    Public ReadOnly Property CopyCommand As System.Windows.Input.ICommand
        Get
            If m_CopyCommand Is Nothing Then
                m_CopyCommand = New RelayCommand(sub() CopyAction())
            End If
            Return m_CopyCommand
        End Get
    End Property

    Private m_PasteCommand As System.Windows.Input.ICommand
    Public ReadOnly Property PasteCommand As System.Windows.Input.ICommand
        Get
            If m_PasteCommand Is Nothing Then
                m_PasteCommand = New RelayCommand(sub() PasteAction())
            End If
            Return m_PasteCommand
        End Get
    End Property

    Private m_CopyStructCommand As System.Windows.Input.ICommand
    Public ReadOnly Property CopyStructureCommand As System.Windows.Input.ICommand
        Get
            If m_CopyStructCommand Is Nothing Then
                m_CopyStructCommand = New RelayCommand(sub() CopyStructAction())
            End If
            Return m_CopyStructCommand
        End Get
    End Property

    Private m_PasteStructCommand As System.Windows.Input.ICommand
    Public ReadOnly Property PasteStructureCommand As System.Windows.Input.ICommand
        Get
            If m_PasteStructCommand Is Nothing Then
                m_PasteStructCommand = New RelayCommand(sub() PasteStructAction())
            End If
            Return m_PasteStructCommand
        End Get
    End Property

    ''' <summary>
    ''' The backing field is set directly, without a ServerSegment notification. The remaining
    ''' fields go through their setters, so each raises its change notification. The FilterId,
    ''' SearchId and IsObservated assignments each also raise both icon notifications.
    ''' </summary>
    Public Sub FromSipServerSegment(seg As SipServerSegment)
        m_ServerSeg = seg

        Id = seg.Id
        ParId = seg.ParId
        Pms = seg.Pms
        Name = seg.Name
        FamilyCount = seg.FamilyCount
        LastModUserId = seg.LastModUserId
        LastModTime = seg.LastModTime
        Comment = seg.Comment
        Description = seg.Description
        FilterId = seg.FilterId
        SearchId = seg.SearchId
        IsObservated = seg.IsObservated
        IsGarbageCollector = seg.IsGarbageCollector
        IsTopLevel = seg.IsTopLevel
        IsMyFolder = seg.IsMyFolder
        IsMemBased = seg.IsMemBased
    End Sub

    ''' <summary>
    ''' Compares against the option value on every call, so the result follows the option as soon as
    ''' it changes. Other nodes learn of a change only through StandardChanged.
    ''' </summary>
    Private Function IsStandard() As Boolean
        Return GlobModule.Glob.Options.DefaultPublicSegment = Id
    End Function

    Private Function HasFilter() As Boolean
        Return FilterId > 0
    End Function

    Private Function HasSearch() As Boolean
        Return SearchId > 0
    End Function

    ''' <summary>
    ''' The details dialog edits this instance directly through its model view. Name, Description,
    ''' SearchId, FilterId and IsObservated are copied into a scratch Segment first, and they are
    ''' restored if the dialog does not report IsOk. Any other field changed by the dialog is kept
    ''' either way.
    ''' </summary>
    Private Sub ShowDetails()
        SelectBorderBrush = Brushes.Black
        Dim DlgSegDetails As New FormSegmentDetails
        Dim OldSegment As New Segment
        OldSegment.Name = Name
        OldSegment.Description = Description
        OldSegment.SearchId = SearchId
        OldSegment.FilterId = FilterId
        OldSegment.IsObservated = IsObservated
        Dim DlgMV As New FormSegmentDetailsModelView(Me)
        DlgMV.CloseAction = New Action(AddressOf DlgSegDetails.Close)
        DlgSegDetails.DataContext = DlgMV
        ' ShowDialog blocks until the dialog closes, which is why the restore check can follow it
        ' directly.
        DlgSegDetails.ShowDialog()
        If Not DlgMV.IsOk Then
            Name = OldSegment.Name
            Description = OldSegment.Description
            SearchId = OldSegment.SearchId
            FilterId = OldSegment.FilterId
            IsObservated = OldSegment.IsObservated
        End If
        SelectBorderBrush = Brushes.Transparent
    End Sub

    Private Sub DeleteSegment()
        ' The same guards as DeleteEnabled are repeated here, so running the command while
        ' disabled still does nothing.
        If IsGarbageCollector Then Exit Sub
        If GlobSegmentTree.SegmentList.Contains(Me) Then Exit Sub
        SelectBorderBrush = Brushes.Black
        If Pms > SegmentPermission.Assign Then
            ' The confirmation text is put together from indexed entries of GlobModule.Glob around
            ' the node's name. Deletion is passed to GlobSegmentTree only when the user answers
            ' Yes.
            Dim Result = Styling.WPFDialog.Show(GlobModule.Glob(686) & Name & GlobModule.Glob(687) & vbCrLf & vbCrLf & GlobModule.Glob(2857), "", Forms.MessageBoxButtons.YesNo, Forms.MessageBoxIcon.Exclamation)
            If Result = Forms.DialogResult.Yes Then
                GlobSegmentTree.DeleteServerSegmentAsync(Me)
            End If
            SelectBorderBrush = Brushes.Transparent
        Else
            WPFDialog.Show(GlobModule.Glob(2849), "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
            SelectBorderBrush = Brushes.Transparent
        End If
    End Sub

    ''' <summary>
    ''' Unlike the menu flag, this method does not check the garbage-collector flag. When the user
    ''' lacks permission it shows an error dialog and does not open the add dialog.
    ''' </summary>
    Private Sub AddSegment()
        SelectBorderBrush = Brushes.Black
        If Pms > SegmentPermission.Assign Then
            Dim DlgAddSegment As New FormAddSegment
            Dim DlgMV As New FormAddSegmentModelView(IsMemBased, Me)
            DlgMV.CloseAction = New Action(AddressOf DlgAddSegment.Close)
            DlgAddSegment.DataContext = DlgMV
            DlgAddSegment.ShowDialog()
            If DlgMV.IsOK Then
                ' Both views are expanded before the child is added, so the new node is visible
                ' and this Id is recorded in both expanded lists.
                AssignExpanded = True
                SelectExpanded = True
                GlobSegmentTree.AddSegment(Me, DlgMV.Name, DlgMV.IsMemberbased)
            End If
        Else
            Styling.WPFDialog.Show(GlobModule.Glob(2849), "Error", Forms.MessageBoxButtons.OK, Forms.MessageBoxIcon.Error)
        End If
        SelectBorderBrush = Brushes.Transparent
    End Sub

    ''' <summary>
    ''' Moving requires at least Write permission. Without it the call does nothing and shows no
    ''' message.
    ''' </summary>
    Public Sub MoveSegment(sgtId As Long)
        If Pms >= SegmentPermission.Write Then
            GlobSegmentTree.MoveSegment(Me, sgtId)
        End If
    End Sub

    ''' <summary>
    ''' For callers outside this node after the default segment changes elsewhere. It refreshes
    ''' ShowOnStart and both icons without toggling anything.
    ''' </summary>
    Public Sub StandardChanged()
        OnPropertyChanged("ShowOnStart")
        AssignIconChanged()
        SelectIconChanged()
    End Sub

    Public Sub AssignIconChanged()
        OnPropertyChanged("AssignIcon")
    End Sub

    Public Sub SelectIconChanged()
        OnPropertyChanged("SelectIcon")
    End Sub

    ''' <summary>
    ''' Called when the copy source changes, because PasteEnabled depends on it but has no setter to
    ''' raise the notification. PasteStructChanged does the same for the structure copy.
    ''' </summary>
    Public Sub PasteChanged()
        OnPropertyChanged("PasteEnabled")
    End Sub

    Private Sub CopyAction()
        GlobSegmentTree.SetCopySegment(Me)
    End Sub

    Private Sub PasteAction()
        GlobSegmentTree.PasteSegment(Me)
    End Sub

    ''' <summary>
    ''' Builds a new SipServerSegment from the current view-model values instead of returning the
    ''' one held in ServerSegment, so edits made here are included in the result.
    ''' </summary>
    Public Function CloneServerSegment() As SipServerSegment
        Dim svrSgt As New SipServerSegment
        svrSgt.Id = Id
        svrSgt.ParId = ParId
        svrSgt.Pms = Pms
        svrSgt.Name = Name
        svrSgt.Description = Description
        svrSgt.FamilyCount = FamilyCount
        svrSgt.LastModUserId = LastModUserId
        svrSgt.LastModTime = LastModTime
        svrSgt.Comment = Comment
        svrSgt.SearchId = SearchId
        svrSgt.FilterId = FilterId
        svrSgt.IsGarbageCollector = IsGarbageCollector
        svrSgt.IsObservated = IsObservated
        svrSgt.IsMyFolder = IsMyFolder
        svrSgt.IsMemBased = IsMemBased
        Return svrSgt
    End Function

    Private Sub PasteStructAction()
        GlobSegmentTree.PasteStructSegment(Me)
    End Sub

    Private Sub CopyStructAction()
        GlobSegmentTree.SetCopyStructSegment(Me)
    End Sub

    Public Sub PasteStructChanged()
        OnPropertyChanged("PasteStructureEnabled")
    End Sub

    ''' <summary>
    ''' The branches are checked in priority order: Standard with Observated and Search, Standard
    ''' with Search, Standard with Observated, Search with Observated, Search, Observated, Standard,
    ''' member-based, and plain. In the Assign view, AssignControlPressed selects the Deassign or
    ''' Assign variant. IsMemBased changes the image only in the branches that test it. For example,
    ''' a default node with a search, not observated, member-based, in the Select view gets
    ''' SearchStandardFolderApp.
    ''' </summary>
    Public Shared Function GetSegmentIcon(s As Segment, isAssign As Boolean) As ImageSource
        ' this property will contain the right icon for segment
        Dim ImageToReturn As System.Drawing.Bitmap = My.Resources.SimpleFolder

        ' Cases where Observated combines with Standard or Search ignore IsMemBased, so those
        ' icons are the same for member-based and other nodes.
        If s.IsStandard() And s.IsObservated And s.HasSearch() Then
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.SearchFilterStandardFolderDeassign
                Else
                    ImageToReturn = My.Resources.SearchFilterStandardFolderAssign
                End If
            Else
                ImageToReturn = My.Resources.SearchFilterStandardFolder
            End If

        ElseIf s.IsStandard() And s.HasSearch() Then
            If isAssign Then
                If s.AssignControlPressed Then
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.SearchStandardFolderAppDeassign
                    Else
                        ImageToReturn = My.Resources.SearchStandardFolderDeassign
                    End If
                Else
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.SearchStandardFolderAppAssign
                    Else
                        ImageToReturn = My.Resources.SearchStandardFolderAssign
                    End If
                End If
            Else
                If s.IsMemBased Then
                    ImageToReturn = My.Resources.SearchStandardFolderApp
                Else
                    ImageToReturn = My.Resources.SearchStandardFolder
                End If
            End If

        ElseIf s.IsStandard() And s.IsObservated Then
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.FilterStandardFolderDeassign
                Else
                    ImageToReturn = My.Resources.FilterStandardFolderAssign
                End If
            Else
                ImageToReturn = My.Resources.FilterStandardFolder
            End If

        ElseIf s.HasSearch() And s.IsObservated Then
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.SearchFilterFolderDeassign
                Else
                    ImageToReturn = My.Resources.SearchFilterFolderAssign
                End If
            Else
                ImageToReturn = My.Resources.SearchFilterFolder
            End If

        ElseIf s.HasSearch() Then
            If isAssign Then
                If s.AssignControlPressed Then
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.SearchFolderAppDeassign
                    Else
                        ImageToReturn = My.Resources.SearchFolderDeassign
                    End If
                Else
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.SearchFolderAppAssign
                    Else
                        ImageToReturn = My.Resources.SearchFolderAssign
                    End If
                End If
            Else
                If s.IsMemBased Then
                    ImageToReturn = My.Resources.SearchFolderApp
                Else
                    ImageToReturn = My.Resources.SearchFolder
                End If
            End If

        ElseIf s.IsObservated Then
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.FilterFolderDeassign
                Else
                    ImageToReturn = My.Resources.FilterFolderAssign
                End If
            Else
                ImageToReturn = My.Resources.FilterFolder
            End If
        ElseIf s.IsStandard Then
            ' Reached only when the node is the default without a search and without observation.
            If isAssign Then
                If s.AssignControlPressed Then
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.DefaultFolderAppDeassign
                    Else
                        ImageToReturn = My.Resources.DefaultFolderDeassign
                    End If
                Else
                    If s.IsMemBased Then
                        ImageToReturn = My.Resources.DefaultFolderAppAssign
                    Else
                        ImageToReturn = My.Resources.DefaultFolderAssign
                    End If
                End If
            Else
                If s.IsMemBased Then
                    ImageToReturn = My.Resources.DefaultFolderApp
                Else
                    ImageToReturn = My.Resources.DefaultFolder
                End If
            End If
        ElseIf s.IsMemBased Then
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.SimpleFolderAppDeassign
                Else
                    ImageToReturn = My.Resources.SimpleFolderAppAssign
                End If
            Else
                ImageToReturn = My.Resources.SimpleFolderApp
            End If
        Else
            If isAssign Then
                If s.AssignControlPressed Then
                    ImageToReturn = My.Resources.SimpleFolderDeassign
                Else
                    ImageToReturn = My.Resources.SimpleFolderAssign
                End If
            Else
                ImageToReturn = My.Resources.SimpleFolder
            End If
        End If


        ' The Bitmap resource is converted to a WPF ImageSource on every call, so each read of
        ' AssignIcon or SelectIcon produces a new image object.
        Return ImageConverter.ConvertImgToImageSource(ImageToReturn)
    End Function

    ''' <summary>
    ''' Opens the inline editor of the Select view only, using the same guards as the public
    ''' overload.
    ''' </summary>
    Private Sub RenameFolder()
        If IsGarbageCollector Then Exit Sub
        If GlobSegmentTree.SegmentList.Contains(Me) Then Exit Sub
        If Pms > SegmentPermission.Assign Then
            SelectEditVisibility = Visibility.Visible
            SelectTextVisibility = Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' Only shows the editor. The new name is committed later through SetNewName. The
    ''' garbage-collector, root-list and permission checks match RenameEnabled.
    ''' </summary>
    Public Sub RenameFolder(isFromAssign As Boolean)
        If IsGarbageCollector Then Exit Sub
        If GlobSegmentTree.SegmentList.Contains(Me) Then Exit Sub
        If Pms > SegmentPermission.Assign Then
            If isFromAssign Then
                Me.AssignEditVisibility = Visibility.Visible
                Me.AssignTextVisibility = Visibility.Collapsed
            Else
                Me.SelectEditVisibility = Visibility.Visible
                Me.SelectTextVisibility = Visibility.Collapsed
            End If
        End If
    End Sub

    ''' <summary>
    ''' The guards repeat those of RenameEnabled. The Name property is not assigned here; the new
    ''' name goes to GlobSegmentTree.SetSegmentDetails together with the current Comment and
    ''' Description. The remaining flag, number and string arguments are passed as fixed positional
    ''' values.
    ''' </summary>
    Public Sub SetNewName(ByVal newNme As String)
        If Pms <= SegmentPermission.Assign Then
            Exit Sub
        End If
        If IsGarbageCollector Then Exit Sub
        If GlobSegmentTree.SegmentList.Contains(Me) Then Exit Sub
        GlobSegmentTree.SetSegmentDetails(Id, False, True, False, False, False, False, newNme, False, Comment, Description, 0, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Checks this node's direct children and all deeper levels. It scans every child without
    ''' stopping at the first match. Reading a child's AssignVisibility applies that child's own
    ''' rule, which recurses again.
    ''' </summary>
    Private Function IsOneSubSegmentsVisible() As Boolean
        Dim Result = False
        For Each sg In SegmentList
            If IsSubSegmentVisible(sg.SegmentList) Then Result = True ' if first subsegment found set result to true
            If sg.AssignVisibility = Visibility.Visible Then Result = True
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Recursive helper that does the same for one list. An empty list returns False, which ends
    ''' the recursion at leaf nodes.
    ''' </summary>
    Private Function IsSubSegmentVisible(lst As ThreadsafeObservableCollection(Of Segment)) As Boolean
        Dim Result = False
        For Each sg In lst
            If IsSubSegmentVisible(sg.SegmentList) Then Result = True ' check next level recusively 
            If sg.AssignVisibility = Visibility.Visible Then Result = True
        Next
        Return Result
    End Function

End Class
