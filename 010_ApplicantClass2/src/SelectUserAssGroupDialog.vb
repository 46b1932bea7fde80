' A dialog for choosing groups for a user. The constructor starts a worker thread that loads the
' groups through a UserAssGroupView, and the thread hands control back to the UI thread with
' Invoke, which either builds a Tree with a checkbox column or shows an error label. Checked state
' lives in one GroupSelection, shared by the checkbox column and by SetList, GetList and
' GetSelectedGroupsIds. Callers can therefore preset a selection and read it back after OK. The
' filter and search boxes are enabled only in AfterGroupsLoaded, because their handlers work on
' the tree built there.
Imports ModelInterfaces
Imports LngSelect
Imports SipControls2
Imports IxsaLix
Imports IxsaLix.Diagnostics

Public Class SelectUserAssGroupDialog
    Protected m_groupView As UserAssGroupView
    Protected m_groupTree As Tree
    ''' <summary>
    ''' Set on the worker thread before the Invoke call, so AfterGroupsLoadError can read it on the
    ''' UI thread.
    ''' </summary>
    Protected m_groupsLoadError As Exception

    Private _IsSipStd As Boolean
    Protected m_selectionColumn As CheckBoxColumn
    ''' <summary>
    ''' Created in the constructor before the load thread starts, so SetList can fill it before the
    ''' tree exists; the checkbox column later binds to this same object.
    ''' </summary>
    Protected m_groupSelection As GroupSelection

    Public Sub New(ByVal userid As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        Dim nodeTreeView As New ModelInterfaces.NodeTreeView(False)

        Dim userass As New SipServerComm.UserAss()
        userass.UserId = userid

        m_groupView = New UserAssGroupView(userass)
        m_groupSelection = New GroupSelection
        ' The constructor returns at once and the dialog opens while groups are still loading;
        ' pbGroups stays visible until one of the two completion methods hides it.
        Dim thread As New System.Threading.Thread(AddressOf Me.loadGroupsThread)
        thread.Start()

        Text = LngSelect.LocalisationDb.GetLng(4987)
        Icon = My.Resources.appl
    End Sub

    Public Property IsSipStd() As Boolean
        Get
            Return _IsSipStd
        End Get
        Set(ByVal value As Boolean)
            _IsSipStd = value
        End Set
    End Property

    Public Delegate Sub AfterGroupsLoadedDelegate()

    ''' <summary>
    ''' Runs on the worker thread, so it only loads data and reaches the controls through Invoke, on
    ''' both the success path and the error path.
    ''' </summary>
    Public Sub loadGroupsThread()
        Try
            m_groupView.LoadAssGroups()
            Invoke(New AfterGroupsLoadedDelegate(AddressOf AfterGroupsLoaded))
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            m_groupsLoadError = ex
            Invoke(New AfterGroupsLoadedDelegate(AddressOf AfterGroupsLoadError))
        End Try
    End Sub

    Public Sub AfterGroupsLoaded()
        pbGroups.Visible = False
        txtFilterGroups.Enabled = True
        txtSearchGroups.Enabled = True

        ' Built only after LoadAssGroups has returned, so the tree starts with the loaded data.
        m_groupTree = New Tree(m_groupView)
        m_groupTree.Dock = DockStyle.Fill
        addColumns(m_groupTree)

        panelAssGroups.Controls.Add(m_groupTree)
        m_groupTree.Sort(1, SortingDirection.Asc)
    End Sub

    Public Sub AfterGroupsLoadError()
        pbGroups.Visible = False
        Dim l As New Label
        l.Dock = DockStyle.Fill
        l.Text = "Error "
        If m_groupsLoadError IsNot Nothing Then
            l.Text &= m_groupsLoadError.Message
        End If
        ' The label fills the panel where the tree would go. If no exception is stored, the label
        ' shows just "Error ".
        panelAssGroups.Controls.Add(l)
    End Sub

    Private Sub AddColumns(ByVal tree As Tree)
        ' Bound to m_groupSelection, so ticking a row changes the same selection that GetList and
        ' GetSelectedGroupsIds read.
        m_selectionColumn = New CheckBoxColumn(SipStdNode.Applicant, m_groupSelection)
        m_selectionColumn.Text = ""
        m_selectionColumn.HasHeaderCell = True
        m_selectionColumn.Visible = True
        tree.Columns.AddColumn(m_selectionColumn, -1)

        Dim column As Column

        column = tree.Columns.AddColumn(LocalisationDb.GetLng(2730), SipStdNode.Applicant, 300, True)
        tree.SetColH(column, True)

    End Sub


    Private Sub txtFilterGroups_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilterGroups.TextChanged
        Try
            ' On success the box turns white; any exception from Filter is reported and shown by
            ' turning the box red.
            m_groupTree.Filter(SipStdNode.Applicant, txtFilterGroups.Text, 0)
            txtFilterGroups.BackColor = Color.White
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtFilterGroups.BackColor = Color.Red
        End Try
    End Sub

    Private Sub txtSearchGroups_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchGroups.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim search As String = txtSearchGroups.Text
                Dim l As New List(Of Node)
                ' Matches are loaded into the view first, and RebuildAndReloadRows then shows
                ' them, so SetSelected can find the new nodes in the tree.
                For Each g As UserAssGrpNode In m_groupView.LoadSearch(search)
                    l.Add(g)
                Next
                m_groupTree.RebuildAndReloadRows()
                m_groupTree.SetSelected(l.ToArray)
                ' A blank search removes the filter by passing Nothing; otherwise the Applicant
                ' column is filtered with the typed text.
                If String.IsNullOrWhiteSpace(search) Then
                    m_groupTree.ApplyFilterEnabled(Nothing)
                Else
                    m_groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, search, Integer.MaxValue))
                End If
                Me.txtSearchGroups.BackColor = Color.White
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = Color.Red
        End Try
    End Sub

    Private Sub pictureSearchGrp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pictureSearchGrp.Click
        Try
            Dim search As String = txtSearchGroups.Text
            Dim l As New List(Of Node)
            ' Unlike the Enter key path, a blank search here skips loading and rebuilding, and
            ' SetSelected is given an empty array.
            If Not String.IsNullOrWhiteSpace(search) Then
                For Each g As UserAssGrpNode In m_groupView.LoadSearch(search)
                    l.Add(g)
                Next
                m_groupTree.RebuildAndReloadRows()
            End If
            m_groupTree.SetSelected(l.ToArray)
            If String.IsNullOrWhiteSpace(search) Then
                m_groupTree.ApplyFilterEnabled(Nothing)
            Else
                m_groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, search, Integer.MaxValue))
            End If
            Me.txtSearchGroups.BackColor = Color.White
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' Typing only switches the filter on the rows already loaded; new matches are fetched from the
    ''' view only on Enter or an icon click.
    ''' </summary>
    Private Sub txtSearchGroups_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchGroups.TextChanged
        Try
            Dim search As String = txtSearchGroups.Text
            If String.IsNullOrWhiteSpace(search) Then
                m_groupTree.ApplyFilterEnabled(Nothing)
            Else
                m_groupTree.ApplyFilterEnabled(New StringNodeFilter(SipStdNode.Applicant, search, Integer.MaxValue))
            End If
            Me.txtSearchGroups.BackColor = Color.White
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            txtSearchGroups.BackColor = Color.Red
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' DialogResult is set before Close so the caller of ShowDialog can tell OK from Cancel.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Public Sub SetList(ByVal idLst As List(Of Types.KeyNameType))
        m_groupSelection.SetSelected(idLst)
    End Sub

    ''' <summary>
    ''' Missing names are looked up in the view. Each id that still has no name triggers its own
    ''' message box, and that entry is still returned with Name = Nothing.
    ''' </summary>
    Public Function GetList() As List(Of Types.KeyNameType)
        Dim res As List(Of Types.KeyNameType) = m_groupSelection.GetKntList()
        For Each v As Types.KeyNameType In res
            If v.Name Is Nothing Then
                v.Name = m_groupView.GetGroupName(v.Id)
            End If
            If v.Name Is Nothing Then
                MsgBox("Group # " & v.Id.ToString & " not found")
            End If
        Next
        Return res
    End Function


    Public Sub IsFromSearch(ByVal p1 As Boolean)
    End Sub

    ''' <summary>
    ''' Returns the ids straight from the selection, with no name lookup and no message boxes.
    ''' </summary>
    Public Function GetSelectedGroupsIds() As Generic.List(Of Long)
        Return m_groupSelection.GetSelectedGroupIds
    End Function
End Class
