Imports LngSelect

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPermissionManager
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabNetwrk = New LngSelect.LocalisedControls.TabPage()
        Me.dgvNtwrk = New System.Windows.Forms.DataGridView()
        Me.TabUser = New LngSelect.LocalisedControls.TabPage()
        Me.cmdAddUsrPms = New LngSelect.LocalisedControls.Button()
        Me.dgvUsr = New System.Windows.Forms.DataGridView()
        Me.ChckAllUsr = New LngSelect.LocalisedControls.CheckBox()
        Me.TabGrp = New LngSelect.LocalisedControls.TabPage()
        Me.cmdCreateUsrGrp = New LngSelect.LocalisedControls.Button()
        Me.dgvGrp = New System.Windows.Forms.DataGridView()
        Me.ChckAllGrp = New LngSelect.LocalisedControls.CheckBox()
        Me.cmdAddGrpPms = New LngSelect.LocalisedControls.Button()
        Me.TabRating = New System.Windows.Forms.TabControl()
        Me.tbEffective = New LngSelect.LocalisedControls.TabPage()
        Me.lblEffectiveInfo = New LngSelect.LocalisedControls.Label()
        Me.ChckAllUsrEffective = New LngSelect.LocalisedControls.CheckBox()
        Me.dgvEffective = New System.Windows.Forms.DataGridView()
        Me.BtnApply = New LngSelect.LocalisedControls.Button()
        Me.BtnCncl = New LngSelect.LocalisedControls.Button()
        Me.btnOk = New LngSelect.LocalisedControls.Button()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.TabNetwrk.SuspendLayout()
        CType(Me.dgvNtwrk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabUser.SuspendLayout()
        CType(Me.dgvUsr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabGrp.SuspendLayout()
        CType(Me.dgvGrp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabRating.SuspendLayout()
        Me.tbEffective.SuspendLayout()
        CType(Me.dgvEffective, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabNetwrk
        '
        Me.TabNetwrk.Controls.Add(Me.dgvNtwrk)
        Me.TabNetwrk.Location = New System.Drawing.Point(4, 23)
        Me.TabNetwrk.Margin = New System.Windows.Forms.Padding(2)
        Me.TabNetwrk.Name = "TabNetwrk"
        Me.TabNetwrk.Padding = New System.Windows.Forms.Padding(2)
        Me.TabNetwrk.Size = New System.Drawing.Size(531, 254)
        Me.TabNetwrk.TabIndex = 2
        Me.TabNetwrk.Text = "Netzwerkrechte"
        Me.TabNetwrk.UseVisualStyleBackColor = True
        '
        'dgvNtwrk
        '
        Me.dgvNtwrk.AllowUserToAddRows = False
        Me.dgvNtwrk.AllowUserToDeleteRows = False
        Me.dgvNtwrk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvNtwrk.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvNtwrk.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvNtwrk.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNtwrk.Location = New System.Drawing.Point(17, 50)
        Me.dgvNtwrk.Name = "dgvNtwrk"
        Me.dgvNtwrk.RowHeadersVisible = False
        Me.dgvNtwrk.Size = New System.Drawing.Size(504, 153)
        Me.dgvNtwrk.TabIndex = 9
        '
        'TabUser
        '
        Me.TabUser.Controls.Add(Me.cmdAddUsrPms)
        Me.TabUser.Controls.Add(Me.dgvUsr)
        Me.TabUser.Controls.Add(Me.ChckAllUsr)
        Me.TabUser.Location = New System.Drawing.Point(4, 23)
        Me.TabUser.Margin = New System.Windows.Forms.Padding(2)
        Me.TabUser.Name = "TabUser"
        Me.TabUser.Padding = New System.Windows.Forms.Padding(2)
        Me.TabUser.Size = New System.Drawing.Size(531, 254)
        Me.TabUser.TabIndex = 1
        Me.TabUser.Text = "Benutzerrechte"
        Me.TabUser.UseVisualStyleBackColor = True
        '
        'cmdAddUsrPms
        '
        Me.cmdAddUsrPms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddUsrPms.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdAddUsrPms.LngId = CType(209, Long)
        Me.cmdAddUsrPms.Location = New System.Drawing.Point(17, 209)
        Me.cmdAddUsrPms.Name = "cmdAddUsrPms"
        Me.cmdAddUsrPms.Size = New System.Drawing.Size(173, 29)
        Me.cmdAddUsrPms.TabIndex = 9
        Me.cmdAddUsrPms.Text = "Hinzufügen"
        Me.cmdAddUsrPms.UseVisualStyleBackColor = True
        Me.cmdAddUsrPms.Visible = False
        '
        'dgvUsr
        '
        Me.dgvUsr.AllowUserToAddRows = False
        Me.dgvUsr.AllowUserToDeleteRows = False
        Me.dgvUsr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvUsr.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvUsr.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvUsr.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsr.Location = New System.Drawing.Point(17, 50)
        Me.dgvUsr.Name = "dgvUsr"
        Me.dgvUsr.RowHeadersVisible = False
        Me.dgvUsr.Size = New System.Drawing.Size(504, 153)
        Me.dgvUsr.TabIndex = 8
        '
        'ChckAllUsr
        '
        Me.ChckAllUsr.AutoSize = True
        Me.ChckAllUsr.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChckAllUsr.LngId = CType(2698, Long)
        Me.ChckAllUsr.Location = New System.Drawing.Point(17, 26)
        Me.ChckAllUsr.Name = "ChckAllUsr"
        Me.ChckAllUsr.Size = New System.Drawing.Size(148, 18)
        Me.ChckAllUsr.TabIndex = 7
        Me.ChckAllUsr.Text = "Zeige alle Benutzer"
        Me.ChckAllUsr.UseVisualStyleBackColor = True
        '
        'TabGrp
        '
        Me.TabGrp.Controls.Add(Me.cmdCreateUsrGrp)
        Me.TabGrp.Controls.Add(Me.dgvGrp)
        Me.TabGrp.Controls.Add(Me.ChckAllGrp)
        Me.TabGrp.Controls.Add(Me.cmdAddGrpPms)
        Me.TabGrp.Location = New System.Drawing.Point(4, 23)
        Me.TabGrp.Margin = New System.Windows.Forms.Padding(2)
        Me.TabGrp.Name = "TabGrp"
        Me.TabGrp.Padding = New System.Windows.Forms.Padding(2)
        Me.TabGrp.Size = New System.Drawing.Size(531, 254)
        Me.TabGrp.TabIndex = 0
        Me.TabGrp.Text = "Gruppenrechte"
        Me.TabGrp.UseVisualStyleBackColor = True
        '
        'cmdCreateUsrGrp
        '
        Me.cmdCreateUsrGrp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCreateUsrGrp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdCreateUsrGrp.LngId = CType(2710, Long)
        Me.cmdCreateUsrGrp.Location = New System.Drawing.Point(196, 209)
        Me.cmdCreateUsrGrp.Name = "cmdCreateUsrGrp"
        Me.cmdCreateUsrGrp.Size = New System.Drawing.Size(173, 29)
        Me.cmdCreateUsrGrp.TabIndex = 7
        Me.cmdCreateUsrGrp.Text = "Neue Benutzergruppe"
        Me.cmdCreateUsrGrp.UseVisualStyleBackColor = True
        Me.cmdCreateUsrGrp.Visible = False
        '
        'dgvGrp
        '
        Me.dgvGrp.AllowUserToAddRows = False
        Me.dgvGrp.AllowUserToDeleteRows = False
        Me.dgvGrp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvGrp.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvGrp.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvGrp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGrp.Location = New System.Drawing.Point(17, 50)
        Me.dgvGrp.Name = "dgvGrp"
        Me.dgvGrp.RowHeadersVisible = False
        Me.dgvGrp.Size = New System.Drawing.Size(504, 153)
        Me.dgvGrp.TabIndex = 6
        '
        'ChckAllGrp
        '
        Me.ChckAllGrp.AutoSize = True
        Me.ChckAllGrp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChckAllGrp.LngId = CType(2697, Long)
        Me.ChckAllGrp.Location = New System.Drawing.Point(17, 26)
        Me.ChckAllGrp.Name = "ChckAllGrp"
        Me.ChckAllGrp.Size = New System.Drawing.Size(145, 18)
        Me.ChckAllGrp.TabIndex = 5
        Me.ChckAllGrp.Text = "Zeige alle Gruppen"
        Me.ChckAllGrp.UseVisualStyleBackColor = True
        '
        'cmdAddGrpPms
        '
        Me.cmdAddGrpPms.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddGrpPms.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdAddGrpPms.LngId = CType(209, Long)
        Me.cmdAddGrpPms.Location = New System.Drawing.Point(17, 209)
        Me.cmdAddGrpPms.Name = "cmdAddGrpPms"
        Me.cmdAddGrpPms.Size = New System.Drawing.Size(173, 29)
        Me.cmdAddGrpPms.TabIndex = 4
        Me.cmdAddGrpPms.Text = "Hinzufügen"
        Me.cmdAddGrpPms.UseVisualStyleBackColor = True
        Me.cmdAddGrpPms.Visible = False
        '
        'TabRating
        '
        Me.TabRating.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabRating.Controls.Add(Me.TabGrp)
        Me.TabRating.Controls.Add(Me.TabUser)
        Me.TabRating.Controls.Add(Me.TabNetwrk)
        Me.TabRating.Controls.Add(Me.tbEffective)
        Me.TabRating.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabRating.Location = New System.Drawing.Point(4, 49)
        Me.TabRating.Margin = New System.Windows.Forms.Padding(2)
        Me.TabRating.Name = "TabRating"
        Me.TabRating.SelectedIndex = 0
        Me.TabRating.Size = New System.Drawing.Size(539, 281)
        Me.TabRating.TabIndex = 0
        '
        'tbEffective
        '
        Me.tbEffective.Controls.Add(Me.lblEffectiveInfo)
        Me.tbEffective.Controls.Add(Me.ChckAllUsrEffective)
        Me.tbEffective.Controls.Add(Me.dgvEffective)
        Me.tbEffective.Location = New System.Drawing.Point(4, 23)
        Me.tbEffective.Name = "tbEffective"
        Me.tbEffective.Padding = New System.Windows.Forms.Padding(3)
        Me.tbEffective.Size = New System.Drawing.Size(531, 254)
        Me.tbEffective.TabIndex = 3
        Me.tbEffective.Text = "Effective"
        Me.tbEffective.UseVisualStyleBackColor = True
        '
        'lblEffectiveInfo
        '
        Me.lblEffectiveInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEffectiveInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblEffectiveInfo.LngId = CType(2712, Long)
        Me.lblEffectiveInfo.Location = New System.Drawing.Point(17, 207)
        Me.lblEffectiveInfo.Name = "lblEffectiveInfo"
        Me.lblEffectiveInfo.Size = New System.Drawing.Size(504, 44)
        Me.lblEffectiveInfo.TabIndex = 12
        Me.lblEffectiveInfo.Text = "Diese Rechte zeigen die Kombination aus Benutzer-, Gruppen und Netzwerkrechten an." & _
    ""
        Me.lblEffectiveInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChckAllUsrEffective
        '
        Me.ChckAllUsrEffective.AutoSize = True
        Me.ChckAllUsrEffective.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ChckAllUsrEffective.LngId = CType(2698, Long)
        Me.ChckAllUsrEffective.Location = New System.Drawing.Point(17, 26)
        Me.ChckAllUsrEffective.Name = "ChckAllUsrEffective"
        Me.ChckAllUsrEffective.Size = New System.Drawing.Size(148, 18)
        Me.ChckAllUsrEffective.TabIndex = 11
        Me.ChckAllUsrEffective.Text = "Zeige alle Benutzer"
        Me.ChckAllUsrEffective.UseVisualStyleBackColor = True
        '
        'dgvEffective
        '
        Me.dgvEffective.AllowUserToAddRows = False
        Me.dgvEffective.AllowUserToDeleteRows = False
        Me.dgvEffective.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvEffective.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEffective.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvEffective.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEffective.Location = New System.Drawing.Point(17, 50)
        Me.dgvEffective.Name = "dgvEffective"
        Me.dgvEffective.ReadOnly = True
        Me.dgvEffective.RowHeadersVisible = False
        Me.dgvEffective.Size = New System.Drawing.Size(504, 153)
        Me.dgvEffective.TabIndex = 10
        '
        'BtnApply
        '
        Me.BtnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnApply.Enabled = False
        Me.BtnApply.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.BtnApply.LngId = CType(1548, Long)
        Me.BtnApply.Location = New System.Drawing.Point(433, 335)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(106, 29)
        Me.BtnApply.TabIndex = 6
        Me.BtnApply.Text = "Übernehmen"
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'BtnCncl
        '
        Me.BtnCncl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCncl.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCncl.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.BtnCncl.LngId = CType(24, Long)
        Me.BtnCncl.Location = New System.Drawing.Point(321, 335)
        Me.BtnCncl.Name = "BtnCncl"
        Me.BtnCncl.Size = New System.Drawing.Size(106, 29)
        Me.BtnCncl.TabIndex = 6
        Me.BtnCncl.Text = "Abbrechen"
        Me.BtnCncl.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOk.LngId = CType(122, Long)
        Me.btnOk.Location = New System.Drawing.Point(209, 335)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(106, 29)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(5, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(538, 38)
        Me.lblInfo.TabIndex = 7
        Me.lblInfo.Text = "(leer)"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmPermissionManager
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCncl
        Me.ClientSize = New System.Drawing.Size(554, 367)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.BtnApply)
        Me.Controls.Add(Me.BtnCncl)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.TabRating)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(464, 321)
        Me.Name = "FrmPermissionManager"
        Me.Text = "Rating"
        Me.TabNetwrk.ResumeLayout(False)
        CType(Me.dgvNtwrk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabUser.ResumeLayout(False)
        Me.TabUser.PerformLayout()
        CType(Me.dgvUsr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabGrp.ResumeLayout(False)
        Me.TabGrp.PerformLayout()
        CType(Me.dgvGrp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabRating.ResumeLayout(False)
        Me.tbEffective.ResumeLayout(False)
        Me.tbEffective.PerformLayout()
        CType(Me.dgvEffective, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As LngSelect.LocalisedControls.Button
    Friend WithEvents BtnCncl As LngSelect.LocalisedControls.Button
    Friend WithEvents BtnApply As LngSelect.LocalisedControls.Button
    Friend WithEvents TabNetwrk As LngSelect.LocalisedControls.TabPage
    Friend WithEvents TabUser As LngSelect.LocalisedControls.TabPage
    Friend WithEvents ChckAllUsr As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents TabGrp As LngSelect.LocalisedControls.TabPage
    Friend WithEvents ChckAllGrp As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdAddGrpPms As LngSelect.LocalisedControls.Button
    Private WithEvents TabRating As System.Windows.Forms.TabControl
    Friend WithEvents dgvGrp As System.Windows.Forms.DataGridView
    Friend WithEvents dgvNtwrk As System.Windows.Forms.DataGridView
    Friend WithEvents dgvUsr As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAddUsrPms As LngSelect.LocalisedControls.Button
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
    Friend WithEvents cmdCreateUsrGrp As LngSelect.LocalisedControls.Button
    Friend WithEvents tbEffective As LngSelect.LocalisedControls.TabPage
    Friend WithEvents ChckAllUsrEffective As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents dgvEffective As System.Windows.Forms.DataGridView
    Friend WithEvents lblEffectiveInfo As LngSelect.LocalisedControls.Label
End Class
