' Opens and tracks the segment tree windows and answers segment queries against the shared
' GlobSegmentTree. The constructor fills the shared Glob state (user, server and local options,
' search area) and creates the server connection that every instance then shares. There is at most
' one selection form, held in m_FormSelect, and any number of assign forms, held in
' m_FormAssignPool under a caller-chosen key. Closed handlers remove closed forms from these
' fields. Each segment query rebuilds the local tree if it is empty and then waits until the tree
' reports ready before reading from it.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Forms.Integration
Imports IxsaLix
Imports IxsaLix.Types
Imports IxsaLix.Diagnostics.ErrorReporting
Imports SipServerComm
Imports WPFControls
Imports WPFCommon
Imports System.ComponentModel
Imports SipServerComm.ServerConst
Imports SIPServerTreeWPF.FormSegmentSelectionViewModel
Imports SipServerComm.GlobData

Public Class Itf


#Region "Private members"

    ''' <summary>
    ''' Set to Nothing by FormSelect_Close when the form closes, so a non-Nothing value means a
    ''' selection form exists, though it may be hidden.
    ''' </summary>
    Private WithEvents m_FormSelect As FormSegmentSelection
    ''' <summary>
    ''' Each entry is removed by the Closed handler that CreateAssignTree attaches, so keys stay
    ''' unique only while their forms are open.
    ''' </summary>
    Private WithEvents m_FormAssignPool As New Dictionary(Of Long, FormSegmentAssign)
    Private WithEvents m_SearchAreaSelectionForm As FormSegmentSelection

#End Region

#Region "Construction and destruction"

    ''' <summary>
    ''' All values go into shared Glob members, so a second instance overwrites the user, options
    ''' and server connection for every other instance.
    ''' </summary>
    Public Sub New(inUserInfo As IxsaLix.Types.User, inSvrOpt As ServerUserOptions, inLclOpt As INavOptions.ExtendedInterface, inSrchArea As Object)

        Glob.User = inUserInfo
        Glob.Options = inSvrOpt
        Glob.LocalOptions = inLclOpt
        Glob.SearchArea = inSrchArea

        Glob.Server = New SipServerComm.ExtendedInterface(inUserInfo.Id)

    End Sub

#End Region

#Region "Creator methods"

    ''' <summary>
    ''' If a selection form already exists, it is reused and inKey is ignored. For example, calling
    ''' with key 5 and then key 7 while the first form is open returns the form built with key 5.
    ''' </summary>
    Public Function CreateSelectionTree(inKey As Long) As FormSegmentSelection

        If m_FormSelect Is Nothing Then
            m_FormSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
        End If
        Dim interopHelper = New Interop.WindowInteropHelper(m_FormSelect)
        ' A zero handle means the window has no underlying Win32 window yet, for example because
        ' it was never shown, so a new form and view model are built.
        If interopHelper.Handle = IntPtr.Zero Then
            m_FormSelect = New FormSegmentSelection(New FormSegmentSelectionViewModel(inKey, False))
        End If
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        ' Lets the WPF window receive keyboard input while a Windows Forms message loop drives the
        ' application.
        ElementHost.EnableModelessKeyboardInterop(m_FormSelect)
        ' A visible form is only brought to the front; a hidden or new one is shown.
        If m_FormSelect.Visibility = Visibility.Visible Then
            m_FormSelect.Activate()
        Else
            m_FormSelect.Show()
        End If

        Return m_FormSelect
    End Function

    ''' <summary>
    ''' Always builds a new form. Dictionary.Add throws ArgumentException if inKey is already
    ''' pooled, and this happens after the form is built but before it is shown, so callers should
    ''' check ContainsTree first.
    ''' </summary>
    Public Function CreateAssignTree(inKey As Long) As FormSegmentAssign

        Dim frm = New FormSegmentAssign(New FormSegmentAssignViewModel(inKey))
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        ElementHost.EnableModelessKeyboardInterop(frm)
        m_FormAssignPool.Add(inKey, frm)
        AddHandler frm.Closed, Sub(sender, e)
                                   ' Removes the entry only if it still refers to this form, so
                                   ' closing a stale form never drops another form registered
                                   ' under the same key.
                                   If m_FormAssignPool.ContainsKey(inKey) AndAlso m_FormAssignPool(inKey) Is frm Then
                                       m_FormAssignPool.Remove(inKey)
                                   End If
                               End Sub

        frm.Show()

        Return frm
    End Function

#End Region

#Region "Properties and Methods"

    ''' <summary>
    ''' Refreshes segment list.
    ''' </summary>
    Public Sub Refresh()

        GlobSegmentTree.RebuildLocalTree()

    End Sub

    Public Sub SetSegmentSelection(sgtLst As Long())
        GlobSegmentTree.SetSelList(sgtLst)
        GlobSegmentTree.SetSegmentSelection()
    End Sub

    ''' <summary>
    ''' Counts only visible forms, so the result ranges from zero to the pool size plus one, unlike
    ''' GetTreeCount.
    ''' </summary>
    Public Function GetVisibleFormCount() As Long

        Dim num As Long = 0

        If m_FormSelect IsNot Nothing Then
            If m_FormSelect.Visibility = Visibility.Visible Then
                num += 1
            End If

        End If

        For Each frmAssign In m_FormAssignPool.Values
            If frmAssign.Visibility = Visibility.Visible Then
                num += 1
            End If
        Next

        Return num
    End Function

    Public Sub CloseAllWindows()

        If m_FormSelect IsNot Nothing Then
            If m_FormSelect.Visibility = Visibility.Visible Then
                If m_FormSelect IsNot Nothing Then
                    ' Invoke runs the close synchronously on the form's own dispatcher thread, and
                    ' the Closed handler then clears m_FormSelect.
                    m_FormSelect.Dispatcher.Invoke(New m_CloseSelectionFormHandler(AddressOf DISPATCHER_CloseSelectionForm), m_FormSelect)
                End If
            End If
        End If

        ' The values are copied first because each Close raises Closed, whose handler removes the
        ' form from the dictionary; enumerating the dictionary directly would throw
        ' InvalidOperationException.
        For Each frmAssign In New List(Of FormSegmentAssign)(m_FormAssignPool.Values)
            frmAssign.Dispatcher.Invoke(New m_CloseAssignFormHandler(AddressOf DISPATCHER_CloseAssignForm), frmAssign)
        Next
    End Sub

    Private Delegate Sub m_CloseSelectionFormHandler(frm As FormSegmentSelection)
    Private Delegate Sub m_CloseAssignFormHandler(frm As FormSegmentAssign)

    Private Sub DISPATCHER_CloseSelectionForm(frm As FormSegmentSelection)
        frm.Close()
    End Sub

    Private Sub DISPATCHER_CloseAssignForm(frm As FormSegmentAssign)
        frm.Close()
    End Sub

    ''' <summary>
    ''' True if the key belongs to a pooled assign form or matches the key of the selection form's
    ''' view model.
    ''' </summary>
    Public Function ContainsTree(inKey As Long) As Boolean

        Dim bRes As Boolean = False

        If m_FormAssignPool.ContainsKey(inKey) Then
            bRes = True
        End If

        If m_FormSelect IsNot Nothing Then
            Dim frmDataContext = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
            If frmDataContext IsNot Nothing Then
                If frmDataContext.Key = inKey Then
                    bRes = True
                End If
            End If
        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Return SipServerSegment object whose ID is sgtId
    ''' </summary>
    ''' <param name="sgtId">Segment ID of requested SipServerSegment</param>
    Public Function GetSegment(sgtId As Long) As SipServerSegment

        ' If the tree is empty, a rebuild starts, then the loop polls every 200 ms. DoEvents pumps
        ' Windows Forms messages so the UI keeps responding, but the call does not return until
        ' SegmentTreeReady becomes true. May return Nothing if no segment has the ID.
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSipSvrSegment(sgtId)
    End Function

    ''' <summary>
    ''' Return Segment (UI segment) object whose ID is sgtId
    ''' </summary>
    ''' <param name="sgtId">Segment ID of requested Segment</param>
    Public Function GetWPFSegment(sgtId As Long) As Segment

        ' Uses the same rebuild-and-wait sequence as GetSegment, but returns the UI Segment
        ' instead of the SipServerSegment.
        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        Return GlobSegmentTree.GetSegment(sgtId)
    End Function

    ''' <summary>
    ''' Return SipServerSegment.Name of SipServerSegment object whose ID is sgtId
    ''' </summary>
    ''' <param name="sgtId">Segment ID of requested SipServerSegment</param>
    Public Function GetSegmentTitle(sgtId As Long) As String

        ' Returns an empty string when no segment has the given ID.
        Dim sRes As String = ""

        Dim sgt As SipServerSegment

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        sgt = GlobSegmentTree.GetSipSvrSegment(sgtId)

        If sgt IsNot Nothing Then
            sRes = sgt.Name
        End If

        Return sRes
    End Function

    ''' <summary>
    ''' All four ByRef values are filled by GlobSegmentTree.GetTopSgtId for the current user's ID
    ''' once the tree is ready.
    ''' </summary>
    Public Sub GetTopSgtId(ByRef outPubTopSgt As Long, ByRef outUserDefSgt As Long, ByRef outLclTopSgt As Long, ByRef outMemBasedSgt As Long)

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        GlobSegmentTree.GetTopSgtId(Glob.User.Id, outPubTopSgt, outUserDefSgt, outLclTopSgt, outMemBasedSgt)
    End Sub

    ''' <summary>
    ''' Should be always the same as GetTopSgtId.outPubTopSgt
    ''' </summary>
    Public Function GetTopPubSgtList() As Dictionary(Of Long, SipServerSegment)

        If GlobSegmentTree.SegmentList.Count = 0 Then
            GlobSegmentTree.RebuildLocalTree()
        End If
        While Not GlobSegmentTree.SegmentTreeReady
            Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
        End While

        ' The tree must be ready before this call, so it comes only after the wait loop.
        Return GlobSegmentTree.GetPubNodeList(False)

    End Function

    ''' <summary>
    ''' Returns a copy of the keys, so forms closed later do not change the array the caller holds.
    ''' </summary>
    Public Function GetAssignTreeKeys() As Long()
        Dim keys = New List(Of Long)()
        For Each key As Long In m_FormAssignPool.Keys
            keys.Add(key)
        Next
        Return keys.ToArray()
    End Function

    ''' <summary>
    ''' Return FormSegmentAssign if tree builded over key object exists, otherwise Nothing.
    ''' </summary>
    Public Function GetAssignTree(key As Long) As FormSegmentAssign

        If m_FormAssignPool.ContainsKey(key) Then
            Return m_FormAssignPool(key)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Counts every tracked form, visible or hidden; a hidden selection form still counts as one.
    ''' </summary>
    Public Function GetTreeCount() As Long
        Dim num As Long = 0

        num += m_FormAssignPool.Count

        If m_FormSelect IsNot Nothing Then
            num += 1
        End If

        Return num
    End Function

    ''' <summary>
    ''' Enable or diseable Segment click for SegmentTree control.
    ''' Disable click over segment which has been clicked over. So its necessary lock and unlock segment click.
    ''' </summary>
    ''' <param name="isLock">If true, disable click over segment which has been clicked over so its lock. If false, the segment is unlock and user can click over another segment</param>
    Public Sub LockSegmentClick(isLock As Boolean)

        If m_FormSelect IsNot Nothing Then
            ' The view model belongs to the form's UI thread, so the call is marshalled through
            ' its dispatcher; nothing happens when no selection form exists.
            m_FormSelect.Dispatcher.Invoke(New m_LockSegmentClickHandler(AddressOf DISPATCHER_LockSegmentClick), m_FormSelect, isLock)
        End If
    End Sub

    Private Delegate Sub m_LockSegmentClickHandler(frm As FormSegmentSelection, isLock As Boolean)

    Private Sub DISPATCHER_LockSegmentClick(frm As FormSegmentSelection, isLock As Boolean)

        ' Exceptions are passed to ReportError and never reach the caller of LockSegmentClick.
        Try
            Dim frmDc = TryCast(frm.DataContext, FormSegmentSelectionViewModel)
            If frmDc IsNot Nothing Then
                frmDc.LockSegmentClick(isLock)
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the reference once that form has closed.
    ''' </summary>
    Private Sub SearchAreaSelForm_Close() Handles m_SearchAreaSelectionForm.Closed
        m_SearchAreaSelectionForm = Nothing
    End Sub

    Private Sub FormSelect_Close() Handles m_FormSelect.Closed
        m_FormSelect = Nothing
    End Sub

    ''' <summary>
    ''' For each segment linked to searchId, the details are rewritten with its current name,
    ''' observation flag, comment, description and filter ID, and 0, 0 and an empty string are
    ''' passed as the last three arguments. The tree is refreshed only once, after the loop, and
    ''' only if at least one segment matched.
    ''' </summary>
    Public Sub RemoveSearchFromAllSegments(searchId As Long)
        Dim bRefresh As Boolean = False
        For Each sgt In GlobSegmentTree.GetListOfAllSegments()
            If sgt.SearchId = searchId Then
                Dim id As Long = sgt.Id
                Dim nm As String = sgt.Name
                Dim fltId As Long
                Dim isOb As Boolean = sgt.IsObservated
                Dim cmt As String = sgt.Comment
                Dim desc As String = sgt.Description
                fltId = sgt.FilterId
                GlobSegmentTree.SetSegmentDetails(id, False, False, False, False, True, False, nm, isOb, cmt, desc, fltId, 0, 0, "")
                bRefresh = True
            End If
        Next
        If bRefresh Then
            Refresh()
        End If
    End Sub
#End Region

#Region "Own tree select segment"

    ''' <summary>
    ''' True means only that the request reached the selection form's view model, not that a segment
    ''' with sgtId was found and selected.
    ''' </summary>
    Public Function SelectStandardSegment(sgtId As Long) As Boolean

        Dim nRet As Boolean = False
        If m_FormSelect IsNot Nothing Then
            Dim frmDataContext = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
            If frmDataContext IsNot Nothing Then
                nRet = True
                frmDataContext.SelectStandardSegment(sgtId)
            End If
        End If

        Return nRet
    End Function

    ''' <summary>
    ''' Yields -1 when there is no selection form, when it has no FormSegmentSelectionViewModel, or
    ''' when no segment is selected; otherwise it yields the selected segment's ID.
    ''' </summary>
    Public ReadOnly Property GetSelectedSegmentId() As Long
        Get
            Dim selectedSegmentId As Long = 0

            If m_FormSelect Is Nothing Then selectedSegmentId = -1

            If m_FormSelect IsNot Nothing Then
                Dim frmDataContext = TryCast(m_FormSelect.DataContext, FormSegmentSelectionViewModel)
                If frmDataContext IsNot Nothing Then
                    If frmDataContext.SelectedSegment IsNot Nothing Then
                        selectedSegmentId = frmDataContext.SelectedSegment.Id
                    Else
                        selectedSegmentId = -1
                    End If

                Else
                    selectedSegmentId = -1
                End If

            End If
            Return selectedSegmentId
        End Get
    End Property

    ''' <summary>
    ''' Return handle FormSegmentSelection(selection form) if form is opened, otherwise Nothing.
    ''' </summary>
    Public ReadOnly Property GetSelectionForm() As FormSegmentSelection

        Get

            ' A returned form may be hidden but not yet closed, since the field is cleared only on
            ' Closed.
            If m_FormSelect IsNot Nothing Then
                Return m_FormSelect
            End If

            Return Nothing
        End Get
    End Property

#End Region

End Class
