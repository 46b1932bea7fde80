' Provides one search tab, with a text box and a button on top and a two-column tree below, backed
' by its own SipStandardTreeView. Enter or the button calls StartSearch, which retitles and
' resizes the owning tab header, disables the inputs and starts a worker thread on DoSearch. The
' worker fills the view, and then AfterSearch or AfterSearchFailed marshal back through the tree
' to the UI thread to reload rows and re-enable input. m_searchThread acts as a busy marker, and
' the m_searchCanceled flag is shared between the threads to suppress the reload. Selections and
' double-clicks are turned into SipStdTerm values for the owning control.
Imports System.ComponentModel
Imports System.Threading
Imports ApplicantClass2.Common
Imports ApplicantClass2.Common.SipControls
Imports LngSelect.LocalisedControls
Imports IxsaLix
Imports IxsaLix.Controls
Imports IxsaLix.Diagnostics
Imports SipControls2
Imports SipServerComm
Imports SipServerComm.UserAss.SipStdTerm

Public Class SipAssTabPage : Inherits Panel
    Public Delegate Sub ReferenceClickEventHandler(ByVal t As UserAss.SipStdTerm)
    Public Event ReferenceClick As ReferenceClickEventHandler

    Public Delegate Sub ListChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ListChanged As ListChangedEventHandler

    Public Delegate Sub SelectionChangedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event SelectionChanged As SelectionChangedEventHandler

    Private WithEvents mBtnSrch As LngSelect.LocalisedControls.SipSimpleButton
    Private WithEvents mTxtSrch As SipFlatTextBox = New SipFlatTextBox

    Private m_view As SipStandardTreeView
    Private m_viewWithAssigned As SipStandardTreeView
    Protected WithEvents m_tree As Tree

    ''' <summary>
    ''' The header button of the owning tab; StartSearch changes its text and width to match the
    ''' search text.
    ''' </summary>
    Private mTab As IxsaLix.Controls.SipTabHeaderButton

    Private m_searchThread As Thread
    ''' <summary>
    ''' Written by CancelSearch on the UI thread and read by DoSearch on the worker thread once
    ''' ExecuteSearch returns.
    ''' </summary>
    Private m_searchCanceled As Boolean

    Public Sub New(ByVal inTab As IxsaLix.Controls.SipTabHeaderButton, ByVal font As Font)
        MyBase.New()
        mTab = inTab
        Me.Font = font
        Me.Dock = DockStyle.Fill
        AddControls()
    End Sub

    Public Property ViewWithAssigned() As SipStandardTreeView
        Get
            Return m_viewWithAssigned
        End Get
        Set(ByVal value As SipStandardTreeView)
            m_viewWithAssigned = value
        End Set
    End Property
    ''' <summary>
    ''' Counts only the root's direct children, which is one node per distinct AtId found by the
    ''' last search or ShowTerm.
    ''' </summary>
    Public ReadOnly Property ApplicantCount() As Long
        Get
            Return m_view.Root.ChildCount
        End Get
    End Property
    Private Sub AddControls()

        mBtnSrch = New LngSelect.LocalisedControls.SipSimpleButton()
        mBtnSrch.LngId = 113L
        Dim topPan As New Panel
        Dim sepPan As New Panel
        topPan.Height = 22
        topPan.Dock = DockStyle.Top


        sepPan.Height = 2
        sepPan.Dock = DockStyle.Top

        mTxtSrch.Dock = DockStyle.Fill
        mTxtSrch.Multiline = False
        mBtnSrch.Dock = DockStyle.Right
        mBtnSrch.Width = 100
        topPan.Controls.Add(mTxtSrch)
        topPan.Controls.Add(mBtnSrch)


        InitTree()

        ' Added in this order so the fill-docked tree is laid out last and takes the space left
        ' below the top panel and the separator.
        Me.Controls.Add(m_tree)
        Me.Controls.Add(sepPan)
        Me.Controls.Add(topPan)

    End Sub
    Private Sub InitTree()
        m_view = New SipStandardTreeView
        m_tree = New Tree(m_view)

        m_tree.Font = Me.Font
        AddColumns(m_tree)

        m_tree.Width = Me.ClientRectangle.Width
        m_tree.Dock = DockStyle.Fill
    End Sub
    Public Sub SetFocus()
        mTxtSrch.Focus()
    End Sub
    Private Sub AddColumns(ByVal tree As Tree)
        Dim col As Column
        ' The name column is sorted ascending from the start, so search results appear
        ' alphabetically whatever order the server returns them in.
        col = tree.Columns.AddColumn("Name", SipStdNode.Applicant, 300, True)
        tree.SetColH(col, True)
        col.SortDirection = SortingDirection.Asc
        tree.Sort(col.Index, SortingDirection.Asc)

        ' The second column shows each node's FamTotal value through a number-or-progress
        ' renderer, using the tree's font and colour.
        col = New SipControls2.NumberOrProgressColumn(SipStdNode.FamTotal, tree.Font, tree.ForeColor)
        col.Text = "Fam. Count"
        tree.Columns.AddColumn(col, 90)

    End Sub

#Region "Internal Processing"

    Private Sub mBtnSrch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mBtnSrch.Click
        Try
            StartSearch()
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mTxtSrch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mTxtSrch.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            ' Marking the key handled keeps Enter from also being processed by the text box.
            e.Handled = True
            StartSearch()
        End If
    End Sub

    Private Sub StartSearch()
        ' Blank or whitespace-only input is ignored, and the inputs stay enabled.
        If (mTxtSrch.Text.Trim.Length > 0) Then
            ' The tab shows the full text, but its width is computed from only the first 15
            ' characters, using the same rule as AddNewTab.
            mTab.Text = mTxtSrch.Text
            Dim newTxt As String = mTxtSrch.Text
            If (newTxt.Length > 15) Then
                newTxt = newTxt.Substring(0, 15)
            End If
            'make tabs smaller so that there is enough space for the labels
            Dim newWidth As Integer = IxsaLix.Tools.Text.GetTextSize(newTxt, Me.Font).Width + 40
            ' Example: with a text width of 70 the result is 110; if the page is only 100 wide it
            ' drops to 90, and the floor then raises it back to 100.
            If newWidth >= Me.Width Then
                newWidth -= 20
            End If
            If newWidth < 100 Then
                newWidth = 100
            End If
            mTab.Width = newWidth

            mTxtSrch.Enabled = False
            mBtnSrch.Enabled = False
            m_searchCanceled = False
            ' A new worker starts only when no thread is referenced; AfterSearch and
            ' AfterSearchFailed clear that reference.
            If m_searchThread Is Nothing Then

                m_searchThread = New Thread(AddressOf DoSearch)
                ' The search text is passed as the thread's start argument and arrives as
                ' DoSearch's parameter.
                m_searchThread.Start(mTxtSrch.Text)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs on the worker thread. The view is filled here, and the tree is only rebuilt
    ''' afterwards on the UI thread. A canceled or failed search never reaches AfterSearch, so
    ''' the tree is not reloaded; a failed search re-enables the inputs through AfterSearchFailed.
    ''' </summary>
    Private Sub DoSearch(ByVal text As String)
        Try
            m_view.ExecuteSearch(text, m_viewWithAssigned)
            If Not m_searchCanceled Then
                AfterSearch()
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex, "SipAssTabPage::DoSearch")
            Try
                ' Wrapped in its own Try so that a failure while marshalling back is reported and
                ' does not escape the worker thread.
                AfterSearchFailed()
            Catch ex2 As Exception
                ErrorReporting.ReportError(ex2, "SipAssTabPage::DoSearch")
            End Try
        End Try
    End Sub

    Private Sub AfterSearchFailed()
        ' Reached from the worker thread; Invoke reruns this method synchronously on the thread
        ' that owns the tree, and the Return skips the body on the worker.
        If (m_tree.InvokeRequired) Then
            m_tree.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf AfterSearchFailed))
            Return
        End If
        SetSearchButtonEnabled(True)
        m_searchThread = Nothing
    End Sub

    Private Sub AfterSearch()
        If (m_tree.InvokeRequired) Then
            m_tree.Invoke(New IxsaLix.Handlers.NoParameterHandler(AddressOf AfterSearch))
            Return

        End If
        ' Rows are rebuilt from the view the worker has just filled, which is safe here because
        ' this line runs on the UI thread.
        m_tree.RebuildAndReloadRows()
        ' Raised because the earlier rows, and any selection among them, have been replaced.
        RaiseEvent SelectionChanged(Me, Nothing)
        mTxtSrch.Enabled = True
        mBtnSrch.Enabled = True
        ' Lets the next StartSearch start a new thread.
        m_searchThread = Nothing
    End Sub
    Public Sub CancelSearch()
        ' Only sets the flag; the worker thread is not interrupted, and the flag is checked once
        ' ExecuteSearch has finished.
        m_searchCanceled = True
    End Sub

#End Region

    Public Sub ShowTerm(ByVal at As UserAss.SipStdTerm)
        ' Runs synchronously on the caller's thread and replaces the whole list with this single
        ' term.
        m_view.ShowAt(at, m_viewWithAssigned)
        m_tree.RebuildAndReloadRows()
    End Sub


    Private Sub SetSearchButtonEnabled(ByVal isEnabled As Boolean)
        mBtnSrch.Enabled = isEnabled
        mTxtSrch.Enabled = isEnabled
    End Sub


    Public Sub SelectAll()
        m_tree.SelectAll()
    End Sub

    ''' <summary>
    ''' Nodes of other types are skipped, so the array can be shorter than the selection; a partner
    ''' child node contributes the AssTerm of its Ref.
    ''' </summary>
    Public Function GetSelected() As UserAss.SipStdTerm()
        Dim lstSelected As New List(Of UserAss.SipStdTerm)
        For Each nde As ModelInterfaces.Node In m_tree.GetSelected()
            Dim asNde As SipStdNode = TryCast(nde, SipStdNode)
            If Not asNde Is Nothing Then
                lstSelected.Add(asNde.Term)
            Else
                Dim subNde As SplittedSipStdPartnerChildNode = TryCast(nde, SplittedSipStdPartnerChildNode)
                If Not subNde Is Nothing Then
                    lstSelected.Add(subNde.Ref.AssTerm)
                End If
            End If
        Next
        Return lstSelected.ToArray()

    End Function
    Public Sub ClearSelection()
        m_tree.ClearSelection()
    End Sub

    ''' <summary>
    ''' Uses the same node-to-term mapping as GetSelected, so a double-click on a partner child
    ''' reports the term from its Ref.
    ''' </summary>
    Private Sub m_tree_NodeDoubleClicked(ByVal nde As ModelInterfaces.Node, ByRef handled As Boolean) Handles m_tree.NodeDoubleClicked
        Dim asNde As SipStdNode = TryCast(nde, SipStdNode)
        If Not asNde Is Nothing Then
            RaiseEvent ReferenceClick(asNde.Term)
        Else
            Dim subNde As SplittedSipStdPartnerChildNode = TryCast(nde, SplittedSipStdPartnerChildNode)
            If Not subNde Is Nothing Then
                RaiseEvent ReferenceClick(subNde.Ref.AssTerm)
            End If
        End If
    End Sub

    Private Sub m_tree_SelectionChanged() Handles m_tree.SelectionChanged
        RaiseEvent SelectionChanged(Me, Nothing)
    End Sub
End Class
