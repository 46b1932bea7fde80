<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFilter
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFilter))
        Me.txtSrchCC = New System.Windows.Forms.TextBox()
        Me.txtSrchKD = New System.Windows.Forms.TextBox()
        Me.cmsRepresentative = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RepresentativeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtSearchTxt = New System.Windows.Forms.TextBox()
        Me.lstSlctDcmnts = New IxsaLix.Controls.SipExtendedView()
        Me.lstAllDcmnts = New IxsaLix.Controls.SipExtendedView()
        Me.lblFilter = New LngSelect.LocalisedControls.Label()
        Me.lblSelectPatents = New LngSelect.LocalisedControls.Label()
        Me.btnAdd = New LngSelect.LocalisedControls.Button()
        Me.btnRemoveAll = New LngSelect.LocalisedControls.Button()
        Me.btnRemove = New LngSelect.LocalisedControls.Button()
        Me.btnAddAll = New LngSelect.LocalisedControls.Button()
        Me.lblCount = New LngSelect.LocalisedControls.Label()
        Me.btnOk = New LngSelect.LocalisedControls.Button()
        Me.btnCancel = New LngSelect.LocalisedControls.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmsRepresentative.SuspendLayout()
        CType(Me.lstSlctDcmnts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstAllDcmnts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSrchCC
        '
        Me.txtSrchCC.Location = New System.Drawing.Point(12, 30)
        Me.txtSrchCC.Name = "txtSrchCC"
        Me.txtSrchCC.Size = New System.Drawing.Size(60, 20)
        Me.txtSrchCC.TabIndex = 3
        '
        'txtSrchKD
        '
        Me.txtSrchKD.Location = New System.Drawing.Point(73, 30)
        Me.txtSrchKD.Name = "txtSrchKD"
        Me.txtSrchKD.Size = New System.Drawing.Size(60, 20)
        Me.txtSrchKD.TabIndex = 4
        '
        'cmsRepresentative
        '
        Me.cmsRepresentative.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RepresentativeToolStripMenuItem})
        Me.cmsRepresentative.Name = "cmsRepresentative"
        Me.cmsRepresentative.Size = New System.Drawing.Size(152, 26)
        '
        'RepresentativeToolStripMenuItem
        '
        Me.RepresentativeToolStripMenuItem.Name = "RepresentativeToolStripMenuItem"
        Me.RepresentativeToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.RepresentativeToolStripMenuItem.Text = "Representative"
        '
        'txtSearchTxt
        '
        Me.txtSearchTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchTxt.Location = New System.Drawing.Point(134, 30)
        Me.txtSearchTxt.Name = "txtSearchTxt"
        Me.txtSearchTxt.Size = New System.Drawing.Size(437, 20)
        Me.txtSearchTxt.TabIndex = 15
        '
        'lstSlctDcmnts
        '
        Me.lstSlctDcmnts.AllowDrop = True
        Me.lstSlctDcmnts.AllowUserToAddRows = False
        Me.lstSlctDcmnts.AllowUserToDeleteRows = False
        Me.lstSlctDcmnts.AllowUserToResizeColumns = False
        Me.lstSlctDcmnts.AllowUserToResizeRows = False
        Me.lstSlctDcmnts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstSlctDcmnts.AutoResizeCols = True
        Me.lstSlctDcmnts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.lstSlctDcmnts.BackgroundColor = System.Drawing.Color.White
        Me.lstSlctDcmnts.BorderColor = System.Drawing.Color.Gray
        Me.lstSlctDcmnts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstSlctDcmnts.ColorGradientSelection = True
        Me.lstSlctDcmnts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstSlctDcmnts.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstSlctDcmnts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstSlctDcmnts.GridColor = System.Drawing.Color.White
        Me.lstSlctDcmnts.Location = New System.Drawing.Point(3, 327)
        Me.lstSlctDcmnts.Name = "lstSlctDcmnts"
        Me.lstSlctDcmnts.ResizeColumn = -1
        Me.lstSlctDcmnts.RowHeadersVisible = False
        Me.lstSlctDcmnts.RowHeight = 20
        Me.lstSlctDcmnts.ScrollPosition = 0
        Me.lstSlctDcmnts.SelectedKeys = CType(resources.GetObject("lstSlctDcmnts.SelectedKeys"), System.Collections.ArrayList)
        Me.lstSlctDcmnts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstSlctDcmnts.ShowSubText = False
        Me.lstSlctDcmnts.Size = New System.Drawing.Size(556, 299)
        Me.lstSlctDcmnts.SubTextEndColumn = 0
        Me.lstSlctDcmnts.SubTextHeight = 0
        Me.lstSlctDcmnts.SubTextMultiline = False
        Me.lstSlctDcmnts.SubTextPositionY = 0
        Me.lstSlctDcmnts.SubTextStartColumn = 0
        Me.lstSlctDcmnts.TabIndex = 1
        Me.lstSlctDcmnts.VariantRowMarking = False
        '
        'lstAllDcmnts
        '
        Me.lstAllDcmnts.AllowDrop = True
        Me.lstAllDcmnts.AllowUserToAddRows = False
        Me.lstAllDcmnts.AllowUserToDeleteRows = False
        Me.lstAllDcmnts.AllowUserToResizeColumns = False
        Me.lstAllDcmnts.AllowUserToResizeRows = False
        Me.lstAllDcmnts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstAllDcmnts.AutoResizeCols = True
        Me.lstAllDcmnts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.lstAllDcmnts.BackgroundColor = System.Drawing.Color.White
        Me.lstAllDcmnts.BorderColor = System.Drawing.Color.Gray
        Me.lstAllDcmnts.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAllDcmnts.ColorGradientSelection = True
        Me.lstAllDcmnts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstAllDcmnts.DefaultCellStyle = DataGridViewCellStyle2
        Me.lstAllDcmnts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstAllDcmnts.GridColor = System.Drawing.Color.White
        Me.lstAllDcmnts.Location = New System.Drawing.Point(3, 3)
        Me.lstAllDcmnts.Name = "lstAllDcmnts"
        Me.lstAllDcmnts.ResizeColumn = -1
        Me.lstAllDcmnts.RowHeadersVisible = False
        Me.lstAllDcmnts.RowHeight = 20
        Me.lstAllDcmnts.ScrollPosition = 0
        Me.lstAllDcmnts.SelectedKeys = CType(resources.GetObject("lstAllDcmnts.SelectedKeys"), System.Collections.ArrayList)
        Me.lstAllDcmnts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstAllDcmnts.ShowSubText = False
        Me.lstAllDcmnts.Size = New System.Drawing.Size(556, 298)
        Me.lstAllDcmnts.SubTextEndColumn = 0
        Me.lstAllDcmnts.SubTextHeight = 0
        Me.lstAllDcmnts.SubTextMultiline = False
        Me.lstAllDcmnts.SubTextPositionY = 0
        Me.lstAllDcmnts.SubTextStartColumn = 0
        Me.lstAllDcmnts.TabIndex = 0
        Me.lstAllDcmnts.VariantRowMarking = False
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFilter.LngId = 7072
        Me.lblFilter.Location = New System.Drawing.Point(10, 9)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(40, 13)
        Me.lblFilter.TabIndex = 17
        Me.lblFilter.Text = "Filter:"
        '
        'lblSelectPatents
        '
        Me.lblSelectPatents.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectPatents.AutoSize = True
        Me.lblSelectPatents.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSelectPatents.LngId = 7073
        Me.lblSelectPatents.Location = New System.Drawing.Point(3, 311)
        Me.lblSelectPatents.Name = "lblSelectPatents"
        Me.lblSelectPatents.Size = New System.Drawing.Size(131, 13)
        Me.lblSelectPatents.TabIndex = 18
        Me.lblSelectPatents.Text = "Ausgewählte Patente:"
        '
        'btnAdd
        '
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnAdd.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnAdd.LngId = 209
        Me.btnAdd.Location = New System.Drawing.Point(3, 28)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(126, 28)
        Me.btnAdd.TabIndex = 19
        Me.btnAdd.Text = "Hinzufügen"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnRemoveAll.LngId = 7015
        Me.btnRemoveAll.Location = New System.Drawing.Point(3, 62)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(120, 28)
        Me.btnRemoveAll.TabIndex = 20
        Me.btnRemoveAll.Text = "Alles Entfernen"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnRemove.LngId = 1054
        Me.btnRemove.Location = New System.Drawing.Point(3, 28)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(120, 28)
        Me.btnRemove.TabIndex = 21
        Me.btnRemove.Text = "Entfernen"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnAddAll.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnAddAll.LngId = 7014
        Me.btnAddAll.Location = New System.Drawing.Point(3, 63)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(126, 28)
        Me.btnAddAll.TabIndex = 22
        Me.btnAddAll.Text = "Alles Hinzufügen"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCount.AutoSize = True
        Me.lblCount.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblCount.LngId = 7074
        Me.lblCount.Location = New System.Drawing.Point(565, 310)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(54, 14)
        Me.lblCount.TabIndex = 23
        Me.lblCount.Text = "Anzahl:"
        Me.lblCount.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOk.LngId = 122
        Me.btnOk.Location = New System.Drawing.Point(23, 79)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 28)
        Me.btnOk.TabIndex = 24
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnCancel.LngId = 2361
        Me.btnCancel.Location = New System.Drawing.Point(23, 113)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.lblSelectPatents, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstSlctDcmnts, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCount, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstAllDcmnts, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 53)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(700, 629)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnAddAll, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.btnAdd, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(565, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(132, 94)
        Me.TableLayoutPanel2.TabIndex = 19
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel5, 0, 1)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(565, 327)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(132, 299)
        Me.TableLayoutPanel3.TabIndex = 24
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.btnRemoveAll, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.btnRemove, 0, 1)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(126, 141)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btnCancel, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.btnOk, 0, 1)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 152)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(126, 144)
        Me.TableLayoutPanel5.TabIndex = 1
        '
        'FormFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(713, 685)
        Me.Controls.Add(Me.txtSrchCC)
        Me.Controls.Add(Me.txtSrchKD)
        Me.Controls.Add(Me.txtSearchTxt)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblFilter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(713, 633)
        Me.Name = "FormFilter"
        Me.Text = "Filter##"
        Me.cmsRepresentative.ResumeLayout(False)
        CType(Me.lstSlctDcmnts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstAllDcmnts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAllDcmnts As IxsaLix.Controls.SipExtendedView
    Friend WithEvents lstSlctDcmnts As IxsaLix.Controls.SipExtendedView
    Friend WithEvents txtSrchCC As System.Windows.Forms.TextBox
    Friend WithEvents txtSrchKD As System.Windows.Forms.TextBox
    Friend WithEvents cmsRepresentative As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RepresentativeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSearchTxt As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter As LngSelect.LocalisedControls.Label
    Friend WithEvents lblSelectPatents As LngSelect.LocalisedControls.Label
    Friend WithEvents btnAdd As LngSelect.LocalisedControls.Button
    Friend WithEvents btnRemoveAll As LngSelect.LocalisedControls.Button
    Friend WithEvents btnRemove As LngSelect.LocalisedControls.Button
    Friend WithEvents btnAddAll As LngSelect.LocalisedControls.Button
    Friend WithEvents lblCount As LngSelect.LocalisedControls.Label
    Friend WithEvents btnOk As LngSelect.LocalisedControls.Button
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
End Class
