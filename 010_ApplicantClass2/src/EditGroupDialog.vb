' Collects a group's name and its network visibility, either to create a group or to update one,
' and opens the permission manager for a group that already has an ID. The caller reads GroupName,
' IsPublic, IsPublicEdit or NetwPms after the dialog closes with OK, which is only set once the
' name is non-empty. The edit box can only be toggled while the public box is ticked.
Imports LngSelect.LocalisationDb
Imports SipServerComm
Imports Rating

Public Class EditGroupDialog

    Protected m_edit As EditOption
    Protected m_agid As Long
    Protected m_userId As Long


    Public Enum EditOption
        create = 1
        update = 2
    End Enum


    Public Sub New(ByVal userId As Long, ByVal edit As EditOption, Optional ByVal agid As Long = 0)
        m_edit = edit
        m_agid = agid
        m_userId = userId

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Translate()

        ' An ID of zero or less means no saved group exists yet, so there is nothing to attach
        ' permissions to.
        If m_agid <= 0 Then
            Me.cmdEditPermissions.Visible = False
        End If
    End Sub

    Protected Sub Translate()
        If m_edit = EditOption.create Then
            Me.Text = GetLng(2706)
        Else
            Me.Text = GetLng(2739)
        End If

        Me.Icon = My.Resources.Resources.appl
    End Sub

    Public Property IsPublic() As Boolean
        Get
            Return Me.cbPublic.Checked
        End Get
        Set(value As Boolean)
            cbPublic.Checked = value
        End Set
    End Property

    Public Property IsPublicEdit() As Boolean
        Get
            Return Me.cbPublicEdit.Checked
        End Get
        Set(value As Boolean)
            cbPublicEdit.Checked = value
        End Set
    End Property
    Public Property GroupName() As String
        Get
            Return Me.txtGroupName.Text
        End Get
        Set(value As String)
            txtGroupName.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Folds the checkboxes into permission bits. Public with edit gives pread Or pwrite, and
    ''' public alone gives pread. An unticked public box gives 0, whatever the edit box shows.
    ''' </summary>
    Public Property NetwPms() As Long
        Get
            If Me.cbPublic.Checked Then
                If Me.cbPublicEdit.Checked Then
                    Return Permissions.Permission.pread Or Permissions.Permission.pwrite
                Else
                    Return Permissions.Permission.pread
                End If
            Else
                Return 0
            End If
        End Get
        Set(value As Long)
            ' A value with pwrite but not pread ticks the edit box and leaves the public box
            ' unticked, so the getter would then return 0.
            cbPublicEdit.Checked = (value And Permissions.Permission.pwrite) = Permissions.Permission.pwrite
            cbPublic.Checked = (value And Permissions.Permission.pread) = Permissions.Permission.pread
        End Set
    End Property

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If String.IsNullOrEmpty(txtGroupName.Text) Then
            MsgBox(GetLng(1718))
            txtGroupName.Focus()
            Return
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub cbPublic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPublic.CheckedChanged
        ' Skips the update while either checkbox is still Nothing, which can occur if the event
        ' fires during InitializeComponent.
        If Me.cbPublicEdit IsNot Nothing And Me.cbPublic IsNot Nothing Then
            Me.cbPublicEdit.Enabled = Me.cbPublic.Checked
        End If
    End Sub

    Private Sub cmdEditPermissions_Click(sender As System.Object, e As System.EventArgs) Handles cmdEditPermissions.Click
        Dim pms As New Permissions(ServerObject.Type.ClassAssGroup)
        pms.UserId = m_userId
        Dim pmsmgr As New FrmPermissionManager(pms)
        pmsmgr.Show()
        ' The form is shown first. ObjectId is then set, and the LoadPms and AddPmsType calls run
        ' between BeginUpdate and EndUpdate.
        pmsmgr.ObjectId = m_agid
        pmsmgr.BeginUpdate()
        pmsmgr.PmsObjectName = ""
        pmsmgr.LoadPms()
        pmsmgr.AddPmsType(Permissions.Permission.pread, 2722L)
        pmsmgr.AddPmsType(Permissions.Permission.pwrite, 2723L)
        pmsmgr.AddPmsType(Permissions.Permission.padmin, 2724L)
        pmsmgr.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills only the name and the public box; the edit box keeps its current state.
    ''' </summary>
    Public Sub SetGroup(userAssGroup As UserAss.UserAssGroup)
        GroupName = userAssGroup.Name
        IsPublic = userAssGroup.IsPublic
    End Sub
End Class
