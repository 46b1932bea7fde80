' Lets the user edit the permission bitmask that users, user groups and networks hold on one
' object, and shows the users' effective permissions read-only. A caller sets ObjectId and
' registers permission types with AddPmsType before calling LoadPms, because RefreshData builds
' one check column per registered type. Ticking a box commits at once, and SetNewPms folds the
' row's boxes into a mask stored as a pending edit keyed by object ID. RefreshData reads these
' pending edits back, so the grids keep them across refreshes, and Apply sends them to the manager
' and the object. BeginUpdate and EndUpdate defer the refresh triggered by setting PmsObject.
Imports System.ComponentModel
Imports SipServerComm

Public Class FrmPermissionManager
    Protected m_pmsManager As Permissions
    Protected m_pmso As Permissions.PmsObject
    Protected m_objectid As Long
    Protected m_pmstypes As New List(Of PermissionType)
    Protected m_update As Boolean

    ''' <summary>
    ''' Row index to permitted object for each editable grid, rebuilt by FillDGV on every refresh so
    ''' that a changed cell can be traced back to the user, group or network it edits.
    ''' </summary>
    Protected m_rowToGrp As New Dictionary(Of Integer, Permissions.IPermittedObject)

    Protected m_rowToUser As New Dictionary(Of Integer, Permissions.IPermittedObject)

    Protected m_rowToNetw As New Dictionary(Of Integer, Permissions.IPermittedObject)

    ''' <summary>
    ''' Pending edits per kind, keyed by object ID and holding Permission objects made by
    ''' m_pmso.CreatePermission; LoadPms and Apply clear them, while RefreshData leaves them in
    ''' place.
    ''' </summary>
    Protected m_userNewPms As New Dictionary(Of Long, Permissions.Permission)
    Protected m_grpNewPms As New Dictionary(Of Long, Permissions.Permission)
    Protected m_treeNewPms As New Dictionary(Of Long, Permissions.Permission)


    Public Sub New(ByVal pmsMngt As Permissions)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_pmsManager = pmsMngt
        Translate()
    End Sub


#Region " Settings "

    Public Property ObjectId() As Long
        Get
            Return m_objectid
        End Get
        Set(ByVal value As Long)
            m_objectid = value
        End Set
    End Property

    Public Property PmsManager() As Permissions
        Get
            Return m_pmsManager
        End Get
        Set(ByVal value As Permissions)
            m_pmsManager = value
        End Set
    End Property

    Public Property PmsObject() As Permissions.PmsObject
        Get
            Return m_pmso
        End Get

        Set(ByVal value As Permissions.PmsObject)
            m_pmso = value
            ' While BeginUpdate is in effect the refresh is skipped; EndUpdate performs it later.
            If Not m_update Then RefreshData()
        End Set
    End Property

    Public Property PmsObjectName() As String
        Get
            Return lblInfo.Text
        End Get
        Set(ByVal value As String)
            lblInfo.Text = value
        End Set
    End Property

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Pending edits are dropped before the object is fetched again, so the grids show only the
    ''' stored state afterwards.
    ''' </summary>
    Public Sub LoadPms()
        m_userNewPms.Clear()
        m_grpNewPms.Clear()
        m_treeNewPms.Clear()

        m_pmso = m_pmsManager.GetPmsObject(m_objectid)

        RefreshData()
    End Sub

    Public Sub AddPmsType(ByVal pmsMask As Integer, ByVal pmsLngId As Long)
        ' This overload takes the column header text from the localisation table and always passes
        ' True as the third PermissionType argument.
        m_pmstypes.Add(New PermissionType(pmsMask, LngSelect.LocalisationDb.GetLng(pmsLngId), True))
    End Sub
    Public Sub AddPmsType(ByVal pmsMask As Integer, ByVal text As String, ByVal pmsincr As Boolean)
        m_pmstypes.Add(New PermissionType(pmsMask, text, pmsincr))
    End Sub

    Public Sub BeginUpdate()
        m_update = True
    End Sub

    Public Sub EndUpdate()
        m_update = False
        RefreshData()
    End Sub

    Protected Sub Translate()
        TabGrp.Text = LngSelect.LocalisationDb.GetLng(2701)
        TabUser.Text = LngSelect.LocalisationDb.GetLng(2702)
        TabNetwrk.Text = LngSelect.LocalisationDb.GetLng(2703)
        tbEffective.Text = LngSelect.LocalisationDb.GetLng(2711)
        Me.Text = LngSelect.LocalisationDb.GetLng(2700)
    End Sub

    ''' <summary>
    ''' The manager is called first, so if it throws, the local object and the pending dictionaries
    ''' stay unchanged; both button handlers then call LoadPms, which discards the edits.
    ''' </summary>
    Public Sub Apply()
        m_pmsManager.ApplyPms(m_objectid, m_userNewPms, m_grpNewPms, m_treeNewPms)
        m_pmso.ApplyPms(m_userNewPms, m_grpNewPms, m_treeNewPms)
        m_userNewPms.Clear()
        m_grpNewPms.Clear()
        m_treeNewPms.Clear()

    End Sub

    Public Sub RefreshColumns()
        CreateColumns(dgvGrp, 2704)
        CreateColumns(dgvUsr, 1649)
        CreateColumns(dgvNtwrk, 2705)
        CreateColumns(dgvEffective, 1649)
    End Sub

    Public Sub RefreshData()
        ' With no permission object the tabs are hidden and the label replaces the object name
        ' with a fixed message.
        If m_pmso Is Nothing Then
            TabRating.Visible = False
            lblInfo.Text = "You are not permitted to view/edit access rights to this resource."

        Else
            TabRating.Visible = True
            RefreshColumns()
            FillDGV(dgvUsr, m_pmso.GetPermissionsUser(ChckAllUsr.Checked), m_userNewPms, m_rowToUser)
            FillDGV(dgvGrp, m_pmso.GetPermissionsUserGrp(ChckAllGrp.Checked), m_grpNewPms, m_rowToGrp)
            FillDGV(dgvNtwrk, m_pmso.GetPermissionsNetwork(True), m_treeNewPms, m_rowToNetw)
            ' The effective grid gets an empty pending dictionary and no row map, so it always
            ' shows stored values and has no row lookup for edits.
            FillDGV(dgvEffective, m_pmso.GetEffectivePermissionsUser(ChckAllUsrEffective.Checked), New Dictionary(Of Long, Permissions.Permission), Nothing)
        End If
    End Sub

    Protected Sub FillDGV(ByVal dgv As DataGridView, ByVal pms() As Permissions.Permission, ByVal newpms As Dictionary(Of Long, Permissions.Permission), ByVal rowToPO As Dictionary(Of Integer, Permissions.IPermittedObject))
        Dim setPO As Boolean = rowToPO IsNot Nothing

        dgv.Rows.Clear()
        If setPO Then rowToPO.Clear()
        For Each pm As Permissions.Permission In pms
            Dim curPms = pm.PMS
            Dim irow As Integer
            ' A pending edit overrides the stored value for display. For example, stored 3 with a
            ' pending 1 renders the row from 1 and marks the difference per cell.
            If newpms.ContainsKey(pm.C.ID) Then curPms = newpms(pm.C.ID).PMS
            ' Rows are added in order and every column is NotSortable, which keeps the index
            ' returned here valid as the key into rowToPO.
            irow = SetRow(dgv, Nothing, pm.C.Name, pm.PMS, curPms)

            If setPO Then rowToPO.Add(irow, pm.C)
        Next
    End Sub

    ''' <summary>
    ''' If an existing row is passed, its cells are replaced. If dgv is Nothing, the row is built
    ''' but not added and -1 is returned.
    ''' </summary>
    Private Function SetRow(ByVal dgv As DataGridView, ByRef row As DataGridViewRow, ByVal name As String, ByVal pms As Long, ByVal newPms As Long) As Integer
        If row Is Nothing Then
            row = New DataGridViewRow
        Else
            row.Cells.Clear()
        End If

        ' Cell 0 holds the name, and cells 1 onward follow m_pmstypes order, matching the columns
        ' from CreateColumns and the icell + 1 indexing in SetNewPms.
        Dim cell As New DataGridViewTextBoxCell
        cell.Value = name
        row.Cells.Add(cell)

        For Each pmst As PermissionType In m_pmstypes
            ' The Long values are narrowed with CInt before each type tests its own bit.
            AddCheckCell(row, pmst.HasPms(CInt(pms)), pmst.HasPms(CInt(newPms)))
        Next

        If Not dgv Is Nothing Then Return dgv.Rows.Add(row)

        Return -1
    End Function

    Private Sub AddCheckCell(ByVal row As DataGridViewRow, ByVal isChecked As Boolean, ByVal isNew As Boolean)
        Dim celli As New DataGridViewCheckBoxCell
        celli.Value = isNew
        ' The box shows the pending state and the colour shows the change. A stored bit that is
        ' now cleared turns red, and an unset bit that is now granted turns green-yellow. For
        ' example, stored 1 with pending 4 gives red for mask 1 and green-yellow for mask 4.
        If isChecked And Not isNew Then celli.Style.BackColor = Color.Red
        If Not isChecked And isNew Then celli.Style.BackColor = Color.GreenYellow
        row.Cells.Add(celli)
    End Sub

    Private Sub CreateColumns(ByVal dgv As DataGridView, ByVal id As Long)
        ' Columns are rebuilt from scratch on each refresh, so types added after the last refresh
        ' appear on the next one.
        dgv.Columns.Clear()
        Dim col As New DataGridViewColumn
        col.Name = "colName"
        col.HeaderText = LngSelect.LocalisationDb.GetLng(id)
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.ReadOnly = True
        ' The name column weighs 15 against 5 for each permission column.
        col.FillWeight = 15

        dgv.Columns.Add(col)

        Dim colIndex = 1
        For Each pmt As PermissionType In m_pmstypes
            col = New DataGridViewColumn
            col.Name = "colr" & colIndex.ToString
            col.HeaderText = pmt.Name
            col.SortMode = DataGridViewColumnSortMode.NotSortable
            col.FillWeight = 5
            dgv.Columns.Add(col)
            colIndex = colIndex + 1
        Next
    End Sub
#End Region

#Region " Events "

    Private Sub BtnCncl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCncl.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub


    Private Sub ChckAllGrp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChckAllGrp.CheckedChanged
        RefreshData()
    End Sub

    Private Sub ChckAllUsr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChckAllUsr.CheckedChanged
        RefreshData()
    End Sub

    Private Sub ChckAllUsrEffective_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChckAllUsrEffective.CheckedChanged
        RefreshData()
    End Sub

    Private Sub dgvUsr_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvUsr.CellValueChanged
        ' The row index comes straight from the event and is looked up in the map filled by the
        ' last FillDGV.
        SetNewPms(dgvUsr.Rows(e.RowIndex), m_rowToUser(e.RowIndex))
    End Sub

    Private Sub dgvGrp_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvGrp.CellValueChanged
        SetNewPms(dgvGrp.Rows(e.RowIndex), m_rowToGrp(e.RowIndex))
    End Sub

    Private Sub dgvNtwrk_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvNtwrk.CellValueChanged
        SetNewPms(dgvNtwrk.Rows(e.RowIndex), m_rowToNetw(e.RowIndex))
    End Sub

    Protected Sub SetNewPms(ByVal row As DataGridViewRow, ByVal po As Permissions.IPermittedObject)
        ' The mask is the OR of the masks of all ticked boxes. With types of mask 1, 2 and 4 and
        ' the first and third ticked, ipms is 5.
        Dim ipms As Integer = 0
        Dim icell As Integer
        For icell = 0 To m_pmstypes.Count - 1
            Dim isChecked As Boolean = CBool(row.Cells(icell + 1).Value)
            Dim pmst As PermissionType = m_pmstypes(icell)

            If isChecked Then
                ipms = ipms Or pmst.PMask
            End If
        Next
        ' Dispatch compares the exact runtime type, so a derived type matches no branch and
        ' throws.
        If po.GetType Is GetType(Permissions.User) Then
            ' A second edit to the same object overwrites the pending mask in place rather than
            ' adding another entry.
            If m_userNewPms.ContainsKey(po.ID) Then
                m_userNewPms(po.ID).PMS = ipms
            Else
                m_userNewPms.Add(po.ID, m_pmso.CreatePermission(po, ipms))
            End If
        ElseIf po.GetType Is GetType(Permissions.UserGroup) Then
            If m_grpNewPms.ContainsKey(po.ID) Then
                m_grpNewPms(po.ID).PMS = ipms
            Else
                m_grpNewPms.Add(po.ID, m_pmso.CreatePermission(po, ipms))
            End If
        ElseIf po.GetType Is GetType(Permissions.Network) Then
            If m_treeNewPms.ContainsKey(po.ID) Then
                m_treeNewPms(po.ID).PMS = ipms
            Else
                m_treeNewPms.Add(po.ID, m_pmso.CreatePermission(po, ipms))
            End If

        Else
            Throw New InvalidOperationException("unknown object")

        End If

        ' Any recorded edit enables Apply; both button handlers disable it again.
        BtnApply.Enabled = True
    End Sub


    Private Sub dgvGrp_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvGrp.CurrentCellDirtyStateChanged
        ' Committing as soon as the cell turns dirty makes a checkbox click raise CellValueChanged
        ' at once rather than when the cell loses focus.
        dgvGrp.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub dgvUsr_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvUsr.CurrentCellDirtyStateChanged
        dgvUsr.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub


    Private Sub dgvNtwrk_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvNtwrk.CurrentCellDirtyStateChanged
        dgvNtwrk.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        ' On failure the error is reported and shown, and the data is reloaded, which drops the
        ' pending edits; Apply is disabled in both outcomes.
        Try
            Apply()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
            LoadPms()
        End Try
        BtnApply.Enabled = False
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        ' The dialog closes with OK only if Apply succeeds; otherwise it stays open showing the
        ' reloaded stored state.
        Try
            Apply()
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            MsgBox(ex.Message, MsgBoxStyle.Information, "")
            LoadPms()
        End Try
        BtnApply.Enabled = False
    End Sub
#End Region

  
End Class
