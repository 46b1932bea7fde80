<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditGroupDialog
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Friend WithEvents cmdEditPermissions As LngSelect.LocalisedControls.Button

    Friend WithEvents cbPublic As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents lblGroupName As LngSelect.LocalisedControls.Label
    Friend WithEvents txtGroupName As System.Windows.Forms.TextBox
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents cbPublicEdit As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditGroupDialog))
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.txtGroupName = New System.Windows.Forms.TextBox()
        Me.lblGroupName = New LngSelect.LocalisedControls.Label()
        Me.cbPublic = New LngSelect.LocalisedControls.CheckBox()
        Me.cbPublicEdit = New LngSelect.LocalisedControls.CheckBox()
        Me.cmdEditPermissions = New LngSelect.LocalisedControls.Button()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdCancel.LngId = 24L
        Me.cmdCancel.Location = New System.Drawing.Point(277, 135)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(132, 28)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdOk.LngId = 122L
        Me.cmdOk.Location = New System.Drawing.Point(148, 135)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(123, 28)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'txtGroupName
        '
        Me.txtGroupName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGroupName.Location = New System.Drawing.Point(15, 37)
        Me.txtGroupName.MaxLength = 250
        Me.txtGroupName.Name = "txtGroupName"
        Me.txtGroupName.Size = New System.Drawing.Size(394, 22)
        Me.txtGroupName.TabIndex = 0
        '
        'lblGroupName
        '
        Me.lblGroupName.AutoSize = True
        Me.lblGroupName.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblGroupName.LngId = 1480L
        Me.lblGroupName.Location = New System.Drawing.Point(12, 20)
        Me.lblGroupName.Name = "lblGroupName"
        Me.lblGroupName.Size = New System.Drawing.Size(43, 14)
        Me.lblGroupName.TabIndex = 3
        Me.lblGroupName.Text = "Name"
        '
        'cbPublic
        '
        Me.cbPublic.AutoSize = True
        Me.cbPublic.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbPublic.LngId = 2707L
        Me.cbPublic.Location = New System.Drawing.Point(15, 76)
        Me.cbPublic.Name = "cbPublic"
        Me.cbPublic.Size = New System.Drawing.Size(236, 18)
        Me.cbPublic.TabIndex = 4
        Me.cbPublic.Text = "Make group visible in my network"
        Me.cbPublic.UseVisualStyleBackColor = True
        '
        'cbPublicEdit
        '
        Me.cbPublicEdit.AutoSize = True
        Me.cbPublicEdit.Enabled = False
        Me.cbPublicEdit.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbPublicEdit.LngId = 2708L
        Me.cbPublicEdit.Location = New System.Drawing.Point(39, 100)
        Me.cbPublicEdit.Name = "cbPublicEdit"
        Me.cbPublicEdit.Size = New System.Drawing.Size(249, 18)
        Me.cbPublicEdit.TabIndex = 5
        Me.cbPublicEdit.Text = "Allow other users to edit this group"
        Me.cbPublicEdit.UseVisualStyleBackColor = True
        '
        'cmdEditPermissions
        '
        Me.cmdEditPermissions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditPermissions.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdEditPermissions.LngId = 1785L
        Me.cmdEditPermissions.Location = New System.Drawing.Point(15, 135)
        Me.cmdEditPermissions.Name = "cmdEditPermissions"
        Me.cmdEditPermissions.Size = New System.Drawing.Size(123, 28)
        Me.cmdEditPermissions.TabIndex = 6
        Me.cmdEditPermissions.Text = "Set permission"
        Me.cmdEditPermissions.UseVisualStyleBackColor = True
        '
        'EditGroupDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(421, 174)
        Me.Controls.Add(Me.cmdEditPermissions)
        Me.Controls.Add(Me.cbPublicEdit)
        Me.Controls.Add(Me.cbPublic)
        Me.Controls.Add(Me.lblGroupName)
        Me.Controls.Add(Me.txtGroupName)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(437, 213)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(437, 213)
        Me.Name = "EditGroupDialog"
        Me.Text = "CreateGroupDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
