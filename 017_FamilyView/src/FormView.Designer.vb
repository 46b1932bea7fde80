<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormView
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView))
        Me.cmsSelectAllOfFamily = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AllPatentsOfZenvaTec = New System.Windows.Forms.ToolStripMenuItem()
        Me.ttSetToTop = New System.Windows.Forms.ToolTip(Me.components)
        Me.ttFamMembers = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlFmlyCntrl = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClearAll = New LngSelect.LocalisedControls.Button()
        Me.btnReset = New LngSelect.LocalisedControls.Button()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.btnSelAll = New LngSelect.LocalisedControls.Button()
        Me.btnShowAll = New LngSelect.LocalisedControls.Button()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New LngSelect.LocalisedControls.Button()
        Me.btnOK = New LngSelect.LocalisedControls.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdPatNoSelect = New LngSelect.LocalisedControls.Button()
        Me.Button1 = New LngSelect.LocalisedControls.Button()
        Me.btnFamMem = New LngSelect.LocalisedControls.Button()
        Me.FamilyViewCtrl1 = New FamilyViewCtrl()
        Me.cmsSelectAllOfFamily.SuspendLayout()
        Me.pnlFmlyCntrl.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsSelectAllOfFamily
        '
        Me.cmsSelectAllOfFamily.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllPatentsOfZenvaTec})
        Me.cmsSelectAllOfFamily.Name = "cmsRepresentative"
        Me.cmsSelectAllOfFamily.Size = New System.Drawing.Size(68, 26)
        '
        'AllPatentsOfZenvaTec
        '
        Me.AllPatentsOfZenvaTec.Name = "AllPatentsOfZenvaTec"
        Me.AllPatentsOfZenvaTec.Size = New System.Drawing.Size(67, 22)
        '
        'pnlFmlyCntrl
        '
        Me.pnlFmlyCntrl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.pnlFmlyCntrl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFmlyCntrl.AutoScroll = True
        Me.pnlFmlyCntrl.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFmlyCntrl.Controls.Add(Me.FamilyViewCtrl1)
        Me.pnlFmlyCntrl.Location = New System.Drawing.Point(9, 9)
        Me.pnlFmlyCntrl.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFmlyCntrl.Name = "pnlFmlyCntrl"
        Me.pnlFmlyCntrl.Size = New System.Drawing.Size(759, 88)
        Me.pnlFmlyCntrl.TabIndex = 5
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 100)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(768, 110)
        Me.TableLayoutPanel1.TabIndex = 24
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 112.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnClearAll, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnReset, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnSelAll, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnShowAll, 4, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(762, 31)
        Me.TableLayoutPanel2.TabIndex = 6
        '
        'btnClearAll
        '
        Me.btnClearAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnClearAll.LngId = CType(106, Long)
        Me.btnClearAll.Location = New System.Drawing.Point(73, 3)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(106, 25)
        Me.btnClearAll.TabIndex = 22
        Me.btnClearAll.Text = "Löschen"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnReset.LngId = CType(7075, Long)
        Me.btnReset.Location = New System.Drawing.Point(187, 3)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(106, 25)
        Me.btnReset.TabIndex = 25
        Me.btnReset.Text = "Zurücksetzen"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label1.LngId = CType(32, Long)
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Auswahl"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelAll
        '
        Me.btnSelAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnSelAll.LngId = CType(42, Long)
        Me.btnSelAll.Location = New System.Drawing.Point(299, 3)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(54, 25)
        Me.btnSelAll.TabIndex = 27
        Me.btnSelAll.Text = "Alle"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnShowAll
        '
        Me.btnShowAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnShowAll.LngId = CType(7057, Long)
        Me.btnShowAll.Location = New System.Drawing.Point(359, 3)
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.Size = New System.Drawing.Size(183, 25)
        Me.btnShowAll.TabIndex = 23
        Me.btnShowAll.Text = "Ausgewählte anzeigen"
        Me.btnShowAll.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 83.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.btnCancel, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.btnOK, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 78)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(762, 32)
        Me.TableLayoutPanel4.TabIndex = 25
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnCancel.LngId = CType(2361, Long)
        Me.btnCancel.Location = New System.Drawing.Point(672, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 25)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOK.LngId = CType(122, Long)
        Me.btnOK.Location = New System.Drawing.Point(591, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.cmdPatNoSelect, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnFamMem, 3, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 40)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(762, 32)
        Me.TableLayoutPanel3.TabIndex = 27
        '
        'cmdPatNoSelect
        '
        Me.cmdPatNoSelect.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdPatNoSelect.LngId = CType(2847, Long)
        Me.cmdPatNoSelect.Location = New System.Drawing.Point(258, 3)
        Me.cmdPatNoSelect.Name = "cmdPatNoSelect"
        Me.cmdPatNoSelect.Size = New System.Drawing.Size(225, 25)
        Me.cmdPatNoSelect.TabIndex = 27
        Me.cmdPatNoSelect.Text = "Auswahl nach Nummernliste"
        Me.cmdPatNoSelect.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Button1.LngId = CType(2845, Long)
        Me.Button1.Location = New System.Drawing.Point(73, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(179, 25)
        Me.Button1.TabIndex = 26
        Me.Button1.Text = "Auswahl Assistent"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnFamMem
        '
        Me.btnFamMem.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnFamMem.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnFamMem.LngId = CType(2846, Long)
        Me.btnFamMem.Location = New System.Drawing.Point(489, 3)
        Me.btnFamMem.Name = "btnFamMem"
        Me.btnFamMem.Size = New System.Drawing.Size(270, 25)
        Me.btnFamMem.TabIndex = 22
        Me.btnFamMem.Text = "Dokumentenartencode"
        Me.btnFamMem.UseVisualStyleBackColor = True
        '
        'FamilyViewCtrl1
        '
        Me.FamilyViewCtrl1.BackColor = System.Drawing.SystemColors.Control
        Me.FamilyViewCtrl1.Location = New System.Drawing.Point(0, 0)
        Me.FamilyViewCtrl1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FamilyViewCtrl1.Name = "FamilyViewCtrl1"
        Me.FamilyViewCtrl1.ShowFiled = False
        Me.FamilyViewCtrl1.ShowPublished = False
        Me.FamilyViewCtrl1.ShowTitle = False
        Me.FamilyViewCtrl1.Size = New System.Drawing.Size(296, 47)
        Me.FamilyViewCtrl1.TabIndex = 0
        '
        'FormView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 211)
        Me.Controls.Add(Me.pnlFmlyCntrl)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximumSize = New System.Drawing.Size(900, 99999)
        Me.MinimumSize = New System.Drawing.Size(786, 250)
        Me.Name = "FormView"
        Me.cmsSelectAllOfFamily.ResumeLayout(False)
        Me.pnlFmlyCntrl.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmsSelectAllOfFamily As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ttSetToTop As System.Windows.Forms.ToolTip
    Friend WithEvents ttFamMembers As System.Windows.Forms.ToolTip
    Friend WithEvents pnlFmlyCntrl As System.Windows.Forms.Panel
    Friend WithEvents FamilyViewCtrl1 As FamilyViewCtrl
    Friend WithEvents btnFamMem As LngSelect.LocalisedControls.Button
    Friend WithEvents btnOK As LngSelect.LocalisedControls.Button
    Friend WithEvents btnShowAll As LngSelect.LocalisedControls.Button
    Friend WithEvents btnClearAll As LngSelect.LocalisedControls.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnReset As LngSelect.LocalisedControls.Button
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents AllPatentsOfZenvaTec As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents Button1 As LngSelect.LocalisedControls.Button
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdPatNoSelect As LngSelect.LocalisedControls.Button
    Friend WithEvents btnSelAll As LngSelect.LocalisedControls.Button
End Class
